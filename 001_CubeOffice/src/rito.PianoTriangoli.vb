' Geometry helpers for the form: a dot product of two co3d vectors, the coefficients of the plane
' z = c1*x + c2*y + c3 through three points, and an ascending sort of Tri3D triangles by
' DistBaric. The routines share no state: plane coefficients return through ByRef arguments, and
' the sort reorders the caller's array in place.
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    Private Function DotProduct(a As CubeDoc.Types.co3d, b As CubeDoc.Types.co3d) As Double
        DotProduct = a.x * b.x + a.y * b.y + a.z * b.z
    End Function

    Private Sub Piano3Pti(ByVal p1 As CubeDoc.Types.co3d, ByVal p2 As CubeDoc.Types.co3d, ByVal p3 As CubeDoc.Types.co3d, ByRef c1 As Double, ByRef c2 As Double, ByRef c3 As Double)
        Dim a As Double, b As Double
        ' Solves for the slopes with Cramer's rule on edge vectors from p1; e.g. p1=(0,0,0),
        ' p2=(1,0,2), p3=(0,1,3) gives c1=-2/-1=2, c2=3, c3=0, so z=2x+3y.
        a = (p3.z - p1.z) * (p2.y - p1.y) - (p2.z - p1.z) * (p3.y - p1.y)
        b = (p3.x - p1.x) * (p2.y - p1.y) - (p2.x - p1.x) * (p3.y - p1.y)
        ' A zero denominator means the points are collinear when seen from above, so no such plane
        ' exists and a huge sentinel slope is returned instead of dividing.
        If b <> 0 Then
            c1 = a / b
        Else
            c1 = 1.0E+30 'solo per evitare overflow problem
            c2 = 0
            c3 = 0
            Exit Sub
        End If
        a = (p3.z - p1.z) * (p2.x - p1.x) - (p2.z - p1.z) * (p3.x - p1.x)
        b = (p3.y - p1.y) * (p2.x - p1.x) - (p2.y - p1.y) * (p3.x - p1.x)
        If b <> 0 Then
            c2 = a / b
        Else
            c1 = 0
            c2 = 1.0E+30 'solo per evitare overflow problem
            c3 = 0
            Exit Sub
        End If
        c3 = p1.z - c1 * p1.x - c2 * p1.y

    End Sub

    Private Sub QuickSort(ByRef Triangoli3D() As CubeDoc.Types.Tri3D, ByVal plngLeft As Integer, ByVal plngRight As Integer)
        ' A right bound of zero asks for the whole array.
        If plngRight = 0 Then
            plngLeft = Triangoli3D.GetLowerBound(0)
            plngRight = Triangoli3D.GetUpperBound(0)
        End If

        Dim lngFirst As Long = plngLeft
        Dim lngLast As Long = plngRight
        ' The middle element's value is the pivot, and the partition swaps elements around it;
        ' each side is then sorted recursively.
        Dim dblMidValue As Double = Triangoli3D(((plngLeft + plngRight) \ 2)).DistBaric

        Do
            Do While Triangoli3D(lngFirst).DistBaric < dblMidValue And lngFirst < plngRight
                lngFirst = lngFirst + 1
            Loop

            Do While dblMidValue < Triangoli3D(lngLast).DistBaric And lngLast > plngLeft
                lngLast = lngLast - 1
            Loop

            If lngFirst <= lngLast Then
                Dim strTemp As CubeDoc.Types.Tri3D = Triangoli3D(lngFirst)
                Triangoli3D(lngFirst) = Triangoli3D(lngLast)
                Triangoli3D(lngLast) = strTemp
                lngFirst = lngFirst + 1
                lngLast = lngLast - 1
            End If
        Loop Until lngFirst > lngLast

        If plngLeft < lngLast Then QuickSort(Triangoli3D, plngLeft, lngLast)
        If lngFirst < plngRight Then QuickSort(Triangoli3D, lngFirst, plngRight)
    End Sub

End Class
