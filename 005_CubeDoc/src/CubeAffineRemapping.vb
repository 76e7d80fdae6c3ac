Option Strict On
Option Explicit On

''' <summary>
''' Applica una trasformazione affine 2D calcolata da CubeAffineRemappingSolver.
''' Diretta: dst = dstBarycenter + [a b; d e] * (src - srcBarycenter) + (c, f).
''' Con 1 o 2 coppie i baricentri restano a zero e i parametri legano coordinate assolute.
''' </summary>
Public Class CubeAffineRemapping

    Public Class AffineParameters
        Public a As Double
        Public b As Double
        Public c As Double
        Public d As Double
        Public e As Double
        Public f As Double
        Public srcBarycenter As Types.co2d
        Public dstBarycenter As Types.co2d
    End Class

    Private mParams As AffineParameters

    Public Sub New(params As AffineParameters)
        mParams = params
    End Sub

    Public Function GetParameters() As AffineParameters
        Return mParams
    End Function

    Public Function ApplyDirect(src As Types.co2d) As Types.co2d
        Dim p = mParams
        Dim xs As Double = src.x - p.srcBarycenter.x
        Dim ys As Double = src.y - p.srcBarycenter.y
        Dim out As Types.co2d
        out.x = p.a * xs + p.b * ys + p.c + p.dstBarycenter.x
        out.y = p.d * xs + p.e * ys + p.f + p.dstBarycenter.y
        Return out
    End Function

    ''' <summary>
    ''' Inversa della diretta; con matrice singolare (det = 0) restituisce coordinate NaN.
    ''' </summary>
    Public Function ApplyInverse(dst As Types.co2d) As Types.co2d
        Dim p = mParams
        Dim out As Types.co2d
        Dim det As Double = p.a * p.e - p.b * p.d
        If det = 0 Then
            out.SetAllNaNs()
            Return out
        End If
        Dim xd As Double = dst.x - p.dstBarycenter.x - p.c
        Dim yd As Double = dst.y - p.dstBarycenter.y - p.f
        out.x = (p.e * xd - p.b * yd) / det + p.srcBarycenter.x
        out.y = (-p.d * xd + p.a * yd) / det + p.srcBarycenter.y
        Return out
    End Function
End Class
