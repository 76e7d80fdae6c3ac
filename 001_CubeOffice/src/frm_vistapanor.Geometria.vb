' Geometry helpers for the panoramic view form. SortMappa reorders the shared MappaDTM array in
' place, so that polygons whose vertex centroids lie farther from a view point come first.
' Piano3Pti fits a plane of the form z = c1*x + c2*y + c3 through three points. Pressing Esc
' closes the form.
Option Strict Off
Option Explicit On
Imports CubeDoc.Types
Imports System.Math

Partial Public Class frm_vistapanor
    Inherits System.Windows.Forms.Form

    Private Function DotProduct(ByVal a As co3d, ByVal b As co3d) As Double

        DotProduct = a.x * b.x + a.y * b.y + a.z * b.z

    End Function


    ''' <summary>
    ''' Element 0 is skipped. Centroids are shifted by OrigineVista3DX/Y, so v_point must be in that
    ''' same origin-relative frame.
    ''' </summary>
    Private Sub SortMappa(ByVal v_point As co2d)
        Dim i As Integer
        Dim j As Short
        Dim baric As co2d
        Dim elenco(var_global.MappaDTM.GetUpperBound(0)) As Double


        For i = 1 To MappaDTM.GetUpperBound(0)
            baric.x = 0
            baric.y = 0
            For j = 1 To MappaDTM(i).NumV
                baric.x = baric.x + MappaDTM(i).Vertex(j).x - OrigineVista3DX
                baric.y = baric.y + MappaDTM(i).Vertex(j).y - OrigineVista3DY
            Next

            baric.x = baric.x / MappaDTM(i).NumV
            baric.y = baric.y / MappaDTM(i).NumV

            elenco(i) = Sqrt((v_point.x - baric.x) * (v_point.x - baric.x) + (v_point.y - baric.y) * (v_point.y - baric.y))

        Next i


        ' This sorts the polygons together with their distance keys, ascending. Reversing then
        ' gives farthest first: distances 5,2,9 sort to 2,5,9 and end as 9,5,2.
        Array.Sort(elenco, MappaDTM, 1, MappaDTM.GetUpperBound(0))
        Array.Reverse(MappaDTM, 1, MappaDTM.GetUpperBound(0))


    End Sub

    ''' <summary>
    ''' For example, (0,0,0),(1,0,1),(0,1,2) gives c1=1, c2=2, c3=0. A zero denominator returns
    ''' 1.0E+30 in c1 or c2 as the result.
    ''' </summary>
    Private Sub Piano3Pti(ByVal p1 As co3d, ByVal p2 As co3d, ByVal p3 As co3d, _
                ByRef c1 As Double, ByRef c2 As Double, ByRef c3 As Double)

        'c1=At, c2=Bt, c3=Ct delle coordinate parametriche del piano cercato.

        Dim At, Bt As Double

        At = (p3.z - p1.z) * (p2.y - p1.y) - (p2.z - p1.z) * (p3.y - p1.y)
        Bt = (p3.x - p1.x) * (p2.y - p1.y) - (p2.x - p1.x) * (p3.y - p1.y)
        If Bt <> 0 Then
            c1 = At / Bt
        Else
            c1 = 1.0E+30
            c2 = 0.0#
            c3 = 0.0#
            Exit Sub
        End If

        At = (p3.z - p1.z) * (p2.x - p1.x) - (p2.z - p1.z) * (p3.x - p1.x)
        Bt = (p3.y - p1.y) * (p2.x - p1.x) - (p2.y - p1.y) * (p3.x - p1.x)
        If Bt <> 0 Then
            c2 = At / Bt
        Else
            c1 = 0.0#
            c2 = 1.0E+30
            c3 = 0.0#
            Exit Sub
        End If

        c3 = p1.z - c1 * p1.x - c2 * p1.y

    End Sub

    Private Sub frm_vistapanor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(27) Then 'Esc
            Me.Close()
        End If
    End Sub
End Class
