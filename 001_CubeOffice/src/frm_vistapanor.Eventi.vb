' Runs a small overview window where dragging on PicView either pans the main view's frame (modo
' 1) or draws a zoom rectangle (modo 2). MouseDown records the start point in PosPrec and sets md.
' MouseMove repaints the temporary buffer through RefreshScreenVP, draws the frame or rectangle on
' it and copies it to PicView. MouseUp or DoubleClick then stores offsets (dxVP, dyVP) or zoom
' bounds in shared fields and calls rito.ExternalCommand with a command number picked by
' ThpFinCAD. DisegnaRaster3D separately outlines raster images projected into a 3D view.
Imports CubeDoc

Partial Public Class frm_vistapanor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes each raster's four corners at height Elevazione, relative to the view origin
    ''' OrigineVista3D, and projects them through From3Dto2DX/Y with DistPtoVis and s1, s2, c1, c2.
    ''' It then draws the resulting quadrilateral as a gray outline.
    ''' </summary>
    Private Sub DisegnaRaster3D(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal s1 As Single, ByVal s2 As Single, ByVal c1 As Single, ByVal c2 As Single)
        ' Disegna le immagini raster
        Dim dwg As CubeDocument = getActiveDocument()
        Dim Laygroup As CubeLayers = dwg.GetLayers()
        Dim collRaster As CubeEntRaster = dwg.GetEntRaster()

        Dim rett As Rectangle

        Dim pen As New Pen(Brushes.Gray)

        Dim PointsPar(2) As Point
        Dim Points(3) As Point

        ' The collection is read with indices 1 through GetCount.
        For j As Integer = 1 To collRaster.GetCount()
            Dim rast As Types.RasterImage = collRaster.EntRasterByIndex(j)
            ' A raster whose layer index is zero or negative is never drawn, and the others are
            ' drawn only if their layer is visible.
            If rast.Layer > 0 Then
                If Laygroup.LayerByIndex(rast.Layer).visibile = True Then
                    ' If projecting or drawing one image throws, that image is skipped and the
                    ' loop goes on with the rest.
                    Try
                        PointsPar(2).X = RealToScreenX(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, rast.origine.x - OrigineVista3DX, rast.origine.y - OrigineVista3DY, Elevazione - OrigineVista3DZ))
                        PointsPar(2).Y = RealToScreenY(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, rast.origine.x - OrigineVista3DX, rast.origine.y - OrigineVista3DY, Elevazione - OrigineVista3DZ))

                        ' The far corner is the origin plus the bitmap size scaled per axis: a
                        ' 200-pixel-wide bitmap with FattScalaX 0.5 spans 100 drawing units in X.
                        PointsPar(1).X = RealToScreenX(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, rast.origine.x + rast.Bmp.Width * rast.FattScalaX - OrigineVista3DX, rast.origine.y + rast.Bmp.Height * rast.FattScalaY - OrigineVista3DY, Elevazione - OrigineVista3DZ))
                        PointsPar(1).Y = RealToScreenY(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, rast.origine.x + rast.Bmp.Width * rast.FattScalaX - OrigineVista3DX, rast.origine.y + rast.Bmp.Height * rast.FattScalaY - OrigineVista3DY, Elevazione - OrigineVista3DZ))

                        PointsPar(0).X = RealToScreenX(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, rast.origine.x - OrigineVista3DX, rast.origine.y + rast.Bmp.Height * rast.FattScalaY - OrigineVista3DY, Elevazione - OrigineVista3DZ))
                        PointsPar(0).Y = RealToScreenY(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, rast.origine.x - OrigineVista3DX, rast.origine.y + rast.Bmp.Height * rast.FattScalaY - OrigineVista3DY, Elevazione - OrigineVista3DZ))

                        ' The corners are ordered top-left, top-right, bottom-right, bottom-left
                        ' (the origin), so the polygon runs around the edge without crossing
                        ' itself.
                        Points(0) = PointsPar(0)
                        Points(1) = PointsPar(1)
                        Points(2).X = RealToScreenX(From3Dto2DX(DistPtoVis, s1, s2, c1, c2, rast.origine.x + rast.Bmp.Width * rast.FattScalaX - OrigineVista3DX, rast.origine.y - OrigineVista3DY, Elevazione - OrigineVista3DZ))
                        Points(2).Y = RealToScreenY(From3Dto2DY(DistPtoVis, s1, s2, c1, c2, rast.origine.x + rast.Bmp.Width * rast.FattScalaX - OrigineVista3DX, rast.origine.y - OrigineVista3DY, Elevazione - OrigineVista3DZ))
                        Points(3) = PointsPar(2)

                        rett.X = 0
                        rett.Y = 0
                        rett.Width = rast.Bmp.Width
                        rett.Height = rast.Bmp.Height

                        BufferGraphic.DrawPolygon(pen, Points)

                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
        ' One pen serves every image and is released after the loop.
        pen.Dispose()
    End Sub
    ''' <summary>
    ''' Opens in pan mode and records the ThpFinCAD value current at load time in ThpFinCadAtt.
    ''' </summary>
    Private Sub frm_vistapanor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ApplicaMessaggi
        ApplicaMessaggi()
        VistaPanoramica = True
        modo = 1
        ThpFinCadAtt = ThpFinCAD
    End Sub


    ''' <summary>
    ''' Clears VistaPanoramica and stores the window position and size in My.Settings.
    ''' </summary>
    Private Sub frm_vistapanor_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        VistaPanoramica = False
        My.Settings.VPanorLocation = Me.Location
        My.Settings.VPanorSize = Me.Size
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Places PicView 1 pixel right of the toolstrip and fills the rest of the client area: a
    ''' client width of 400 with a 30-pixel toolstrip gives Left 31 and Width 369.
    ''' </summary>
    Private Sub frm_vistapanor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.PicView.Left = ToolStripVista.Width + 1
        Me.PicView.Top = 0
        Me.PicView.Width = Me.ClientRectangle.Width - Me.PicView.Left
        Me.PicView.Height = Me.ClientRectangle.Height
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub BtnVistaLimiti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVistaLimiti.Click
        DisegnaVistaPanoramica(True)
    End Sub

    ''' <summary>
    ''' The pan and zoom buttons exclude each other, and each click unchecks the other button.
    ''' </summary>
    Private Sub BtnPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPan.Click
        modo = 1
        Me.BtnZoom.Checked = False
    End Sub

    Private Sub BtnZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnZoom.Click
        modo = 2
        Me.BtnPan.Checked = False
    End Sub

    ''' <summary>
    ''' Only the left button starts a drag. In pan mode the frame bounds at drag start are copied to
    ''' the *Pan fields, so each move offsets from that snapshot instead of adding up.
    ''' </summary>
    Private Sub PicView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicView.MouseDown
        If modo = 1 Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                md = True

                PosPrec.X = e.X
                PosPrec.Y = e.Y

                MinXPan = MinRiqX
                MaxXPan = MaxRiqX
                MinYPan = MinRiqY
                MaxYPan = MaxRiqY

            End If
        ElseIf modo = 2 Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                md = True

                PosPrec.X = e.X
                PosPrec.Y = e.Y

            End If
        End If
    End Sub
    Private Sub PicView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicView.MouseMove
        ' The window takes focus on every pointer move, drag or not.
        Me.Focus()
        If modo = 1 Then
            If md Then
                ' Nothing is drawn unless RefreshScreenVP returns True.
                If RefreshScreenVP() = True Then
                    ' Dividing the pixel delta by FattScreenVP gives drawing units. With
                    ' FattScreenVP 2, dragging 20 px right gives dxVP -10 and the X bounds grow by
                    ' 10. Dragging 20 px down gives dyVP 10 and the Y bounds shrink by 10, because
                    ' screen Y grows downward and drawing Y grows upward.
                    dxVP = (PosPrec.X - e.X) / FattScreenVP
                    dyVP = (e.Y - PosPrec.Y) / FattScreenVP

                    MinRiqX = MinXPan - dxVP
                    MaxRiqX = MaxXPan - dxVP
                    MinRiqY = MinYPan - dyVP
                    MaxRiqY = MaxYPan - dyVP

                    Dim BrushPic As New SolidBrush(Color.FromArgb(192, 0, 192, 0))

                    ' The fill starts at (MinRiqX, MaxRiqY) because the largest drawing Y maps to
                    ' the top of the screen.
                    BufferGraphicVPTemp.FillRectangle(BrushPic, RealToScreenX(MinRiqX), RealToScreenY(MaxRiqY), Convert.ToSingle((MaxRiqX - MinRiqX) * FattScreenVP), Convert.ToSingle((MaxRiqY - MinRiqY) * FattScreenVP))
                    If BufferBitmapVPTemp IsNot Nothing Then
                        Using gPic As Graphics = PicView.CreateGraphics()
                            gPic.DrawImage(BufferBitmapVPTemp, 0, 0)
                        End Using
                    End If
                    BrushPic.Dispose()
                End If
            End If
        ElseIf modo = 2 Then
            If md Then
                If RefreshScreenVP() = True Then

                    Dim BrushPic As New SolidBrush(Color.FromArgb(128, 0, 128, 0))
                    ' Min and Abs turn the start and current points into a proper rectangle, so
                    ' the user can drag in any direction.
                    BufferGraphicVPTemp.FillRectangle(BrushPic, Math.Min(PosPrec.X, e.X), Math.Min(PosPrec.Y, e.Y), Math.Abs(e.X - PosPrec.X), Math.Abs(e.Y - PosPrec.Y))
                    If BufferBitmapVPTemp IsNot Nothing Then
                        Using gPic As Graphics = PicView.CreateGraphics()
                            gPic.DrawImage(BufferBitmapVPTemp, 0, 0)
                        End Using
                    End If
                    BrushPic.Dispose()
                End If
            End If
        End If

    End Sub
    Private Sub PicView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicView.MouseUp
        If modo = 1 Then
            If md Then
                dxVP = (PosPrec.X - e.X) / FattScreenVP
                dyVP = (e.Y - PosPrec.Y) / FattScreenVP

                ' Only ThpFinCAD values 1, 2 and 3 send a command (28, 32 or 30 for pan). Any
                ' other value just ends the drag.
                If ThpFinCAD = 1 Then
                    rito.ExternalCommand(28, 0)
                ElseIf ThpFinCAD = 2 Then
                    rito.ExternalCommand(32, 0)
                ElseIf ThpFinCAD = 3 Then
                    rito.ExternalCommand(30, 0)
                End If
                md = False

            End If
        ElseIf modo = 2 Then
            If md = True Then
                ' A drag with zero width or height sends no zoom command.
                If Not (e.X = PosPrec.X Or e.Y = PosPrec.Y) Then
                    If e.X < PosPrec.X Then
                        MinXZoom = ScreenToRealX(e.X)
                        MaxXZoom = ScreenToRealX(PosPrec.X)
                    Else
                        MinXZoom = ScreenToRealX(PosPrec.X)
                        MaxXZoom = ScreenToRealX(e.X)
                    End If

                    ' The smaller screen Y is the higher drawing Y. A drag from y=50 to y=120
                    ' takes MinYZoom from 120 and MaxYZoom from 50.
                    If e.Y < PosPrec.Y Then
                        MinYZoom = ScreenToRealY(PosPrec.Y)
                        MaxYZoom = ScreenToRealY(e.Y)
                    Else
                        MinYZoom = ScreenToRealY(e.Y)
                        MaxYZoom = ScreenToRealY(PosPrec.Y)
                    End If

                    ' Zoom sends 29, 33 or 31 for ThpFinCAD 1, 2 or 3.
                    If ThpFinCAD = 1 Then
                        rito.ExternalCommand(29, 0)
                    ElseIf ThpFinCAD = 2 Then
                        rito.ExternalCommand(33, 0)
                    ElseIf ThpFinCAD = 3 Then
                        rito.ExternalCommand(31, 0)
                    End If
                    md = False
                End If
            End If
        End If
    End Sub
    Private Sub ToolStripVista_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripVista.MouseMove
        Me.Focus()
    End Sub
    ''' <summary>
    ''' In pan mode, a double-click centres the frame on the clicked point. With a frame spanning X
    ''' 0 to 100 and a click at X 80, dxVP is 50 - 80 = -30, the same sign a 30-unit pan to the
    ''' right produces. The pan command numbers are reused.
    ''' </summary>
    Private Sub PicView_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicView.DoubleClick
        If modo = 1 Then
            dxVP = MinRiqX + (MaxRiqX - MinRiqX) / 2 - ScreenToRealX(e.X)
            dyVP = MinRiqY + (MaxRiqY - MinRiqY) / 2 - ScreenToRealY(e.Y)
            If ThpFinCAD = 1 Then
                rito.ExternalCommand(28, 0)
            ElseIf ThpFinCAD = 2 Then
                rito.ExternalCommand(32, 0)
            ElseIf ThpFinCAD = 3 Then
                rito.ExternalCommand(30, 0)
            End If
            md = False

        End If
    End Sub

    ''' <summary>
    ''' Fills the tooltips and window title from numbered MsgLoader messages, so the text follows
    ''' the loaded message set.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        BtnClose.ToolTipText = MsgLoader.GetMsg(1422)
        BtnVistaLimiti.ToolTipText = MsgLoader.GetMsg(1423)
        BtnPan.ToolTipText = MsgLoader.GetMsg(1424)
        BtnZoom.ToolTipText = MsgLoader.GetMsg(1425)

        Me.Text = MsgLoader.GetMsg(1426)
    End Sub

    ''' <summary>
    ''' Pairs a floating-point position with a colour.
    ''' </summary>
    Private Structure NuvOutGraf
        Public Pos As PointF
        Public Colore As Color
    End Structure
End Class
