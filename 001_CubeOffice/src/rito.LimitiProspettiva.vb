' Screen-bound tests for the 3D perspective view. OutOfScreen3D decides whether a projected
' segment falls outside the viewport spanning 0 to FinX3D and 0 to FinY3D, optionally clipping it.
' OutOfLimit3D projects a 3D point and flags screen coordinates of extreme magnitude.
Imports System.Math
Imports CubeDoc.Types.co2d
Imports CubeDoc.Types.co3d
Imports System.xml
Imports System.Data.SQLite


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    Private Function OutOfScreen3D(ByVal xpar As Single, ByVal Ypar As Single, ByVal Xfin As Single, ByVal Yfin As Single, ByVal Clip As Boolean) As Boolean
        ' Quick rejection: both endpoints lie beyond the same viewport edge.
        If xpar < 0 And Xfin < 0 Or Ypar < 0 And Yfin < 0 Or xpar > FinX3D And Xfin > FinX3D Or Ypar > FinY3D And Yfin > FinY3D Then Return True
        If xpar < 0 Or xpar > FinX3D Or Xfin < 0 Or Xfin > FinX3D Or Ypar < 0 Or Ypar > FinY3D Or Yfin < 0 Or Yfin > FinY3D Then
            ' When an endpoint is off-screen, the segment counts as visible only if it crosses the
            ' top, right, bottom or left border.
            If Not ScreenIntersection(xpar, Ypar, Xfin, Yfin, 0, 0, FinX3D, 0) And Not ScreenIntersection(xpar, Ypar, Xfin, Yfin, FinX3D, 0, FinX3D, FinY3D) And Not ScreenIntersection(xpar, Ypar, Xfin, Yfin, FinX3D, FinY3D, 0, FinY3D) And Not ScreenIntersection(xpar, Ypar, Xfin, Yfin, 0, FinY3D, 0, 0) Then
                Return True
            End If
        End If
        If Clip Then ClipLine(xpar, Ypar, Xfin, Yfin)
        Return False
    End Function

    Private Function OutOfLimit3D(ByVal PosX As Double, ByVal PosY As Double, ByVal PosZ As Double) As Boolean

        Dim pt2D As CubeDoc.Types.co2d
        Dim senaz, senalt, cosaz, cosalt As Double
        ' Angles are in gradians (400 per turn), so AngOriz = 100 gives sine 1.
        senaz = Sin(AngOriz * PI / 200)
        cosaz = Cos(AngOriz * PI / 200)
        senalt = Sin(AngVert * PI / 200)
        cosalt = Cos(AngVert * PI / 200)

        ' The point is taken relative to OrigineVista3D before projection.
        pt2D.x = RealToScreenX3D(From3Dto2DX(DistPtoVis, senaz, senalt, cosaz, cosalt, PosX - OrigineVista3D.x, PosY - OrigineVista3D.y, PosZ - OrigineVista3D.z))
        pt2D.y = RealToScreenY3D(From3Dto2DY(DistPtoVis, senaz, senalt, cosaz, cosalt, PosX - OrigineVista3D.x, PosY - OrigineVista3D.y, PosZ - OrigineVista3D.z))
        ' Any coordinate beyond ±9999999 screen units is treated as out of limit.
        If pt2D.x < -9999999 Or pt2D.x > 9999999 Or pt2D.y < -9999999 Or pt2D.y > 9999999 Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
