' Drives the 3D view panel of the form and traces a closed boundary around a point in the plan
' view. The 3D handlers share form-level state: the world window MinX3D..MaxX3D / MinY3D..MaxY3D,
' the pixels-per-unit factor FattScreen3D derived from it and the panel size FinX3D/FinY3D, and
' the SelFin/Orbita3D/PanDin mode flags that MouseUp ends. CostruisceContorno casts a leftward ray
' from the click to find a starting segment, then walks connected segments point by point, storing
' each vertex in the shared ListaContorno. ElementoNonFatto keeps segments from being reused, and
' CreaEntitàContorno turns the list into a document contour that DisegnaSingoloContornoProvvisorio
' previews.
Option Strict Off
Option Explicit On

Imports CubeDoc.Types
Imports AppShared.GlobalObjects
Imports CubeDoc
Imports CubeDoc.MySettings
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Drawing.Drawing2D
Imports AppShared
Imports RefSystemDatum.Geodesia
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Controlli Passivi"


#End Region

    ''' <summary>
    ''' Releasing the button ends whichever 3D interaction is active: a window selection if SelFin
    ''' is set, otherwise an orbit, otherwise a pan. Ending an orbit or a pan restores the default
    ''' cursor and redraws.
    ''' </summary>
    Private Sub PicCAD3D_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseUp
        If SelFin Then
            SelFin = False
            Dim obSelezione As CubeDoc.CubeEntDisPianta
            Dim myCube As CubeDocument = getActiveDocument()
            obSelezione = myCube.GetEntDisPianta()
            P2Click.x = ScreenToRealX3D(e.X)
            P2Click.y = ScreenToRealY3D(e.Y)
            Dim appoggio As Double
            ' A drag narrower or shorter than Teta world units selects nothing. SelFin is already
            ' cleared at this point, so the next press starts a fresh selection.
            If Math.Abs(P1Click.x - P2Click.x) < Teta Or Math.Abs(P1Click.y - P2Click.y) < Teta Then
                SelFin = False
                Exit Sub
            End If
            Dim est_ll As Boolean
            ' The corners are sorted so P1Click is the lower-left and P2Click the upper-right,
            ' which SelezioneConFinestra3D receives through the shared fields. est_ll records
            ' whether the drag went right to left before the swap. Example: P1 x 8 and P2 x 3
            ' become P1 x 3 and P2 x 8, with est_ll True.
            If P1Click.x > P2Click.x Then
                appoggio = P1Click.x
                P1Click.x = P2Click.x
                P2Click.x = appoggio
                est_ll = True
            Else
                est_ll = False
            End If
            ' The y values are swapped too, but the vertical drag direction is not recorded
            ' anywhere.
            If P1Click.y > P2Click.y Then
                appoggio = P1Click.y
                P1Click.y = P2Click.y
                P2Click.y = appoggio
            End If
            SelezioneConFinestra3D(obSelezione, est_ll)
        Else
            If Orbita3D Then
                PicCAD3D.Cursor = Cursors.Default
                Orbita3D = False
                RigeneraGrafica(False)
            Else
                If PanDin Then
                    PicCAD3D.Cursor = Cursors.Default
                    PanDin = False
                    RigeneraGrafica(False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zooms the 3D window about the mouse position. Each edge of the world window moves by
    ''' FattZoom pixels converted to world units, then the window is shifted so the world point that
    ''' was under the cursor stays under it.
    ''' </summary>
    Private Sub PicCAD3D_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseWheel
        If ThpFinCAD = CAD_3D Then
            ContIntelliList = 0
            
            ' The anchor point is captured only while MouseStop is False. Successive wheel notches
            ' therefore keep zooming about the same world point until MouseStop is cleared.
            If Not MouseStop Then
                WZCenterX = ScreenToRealX3D(e.X)
                WZCenterY = ScreenToRealY3D(e.Y)
                MouseStop = True
            End If
            ' A positive delta shrinks the window by the step on every side, which zooms in.
            ' Example: FattZoom 50 and FattScreen3D 10 give a step of 5 units, so a window 0..100
            ' becomes 5..95.
            If e.Delta > 0 Then
                MaxY3D = MaxY3D - (FattZoom / FattScreen3D)
                MaxX3D = MaxX3D - (FattZoom / FattScreen3D)
                MinY3D = MinY3D + (FattZoom / FattScreen3D)
                MinX3D = MinX3D + (FattZoom / FattScreen3D)
                ' If shrinking collapses or inverts an axis, that axis is put back to its pre-zoom
                ' extent. The window therefore never reaches zero or negative size on this path.
                If MinY3D >= MaxY3D Then
                    MinY3D = MinY3D - (FattZoom / FattScreen3D)
                    MaxY3D = MaxY3D + (FattZoom / FattScreen3D)
                End If
                If MinX3D >= MaxX3D Then
                    MinX3D = MinX3D - (FattZoom / FattScreen3D)
                    MaxX3D = MaxX3D + (FattZoom / FattScreen3D)
                End If
            End If
            ' A negative delta grows every side by the same step, which zooms out; there is no
            ' upper limit.
            If e.Delta < 0 Then
                MaxY3D = MaxY3D + (FattZoom / FattScreen3D)
                MaxX3D = MaxX3D + (FattZoom / FattScreen3D)
                MinY3D = MinY3D - (FattZoom / FattScreen3D)
                MinX3D = MinX3D - (FattZoom / FattScreen3D)
            End If
            ' The new scale is the smaller of the two axis scales, keeping a 10-pixel margin, so
            ' the whole window fits in both directions. Example: a 510 x 310 panel and a 100 x 100
            ' window give 5 and 3 pixels per unit, so FattScreen3D becomes 3.
            If (((FinX3D - 10) / (MaxX3D - MinX3D)) >= ((FinY3D - 10) / (MaxY3D - MinY3D))) Then
                FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
            Else
                FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
            End If
            ' With the new scale the cursor maps to a different world point. Subtracting that
            ' drift from both bounds of each axis moves the cursor back onto WZCenterX/WZCenterY.
            ' Example: anchor x 40 and post-zoom x 43 move both x bounds down by 3.
            Dim obPuntoMousePostZoom As co2d
            obPuntoMousePostZoom.x = ScreenToRealX3D(e.X)
            obPuntoMousePostZoom.y = ScreenToRealY3D(e.Y)
            MaxX3D = MaxX3D - (obPuntoMousePostZoom.x - WZCenterX)
            MinX3D = MinX3D - (obPuntoMousePostZoom.x - WZCenterX)
            MaxY3D = MaxY3D - (obPuntoMousePostZoom.y - WZCenterY)
            MinY3D = MinY3D - (obPuntoMousePostZoom.y - WZCenterY)
            RigeneraGrafica(True)
            RefreshScreen()
        End If
    End Sub
    ''' <summary>
    ''' Keyboard input for the 3D panel is forwarded only while the 3D view is the active CAD view.
    ''' </summary>
    Private Sub PicCAD3D_PreviewKeyDown(ByVal sender As Object, ByVal e As Windows.Forms.PreviewKeyDownEventArgs) Handles PicCAD3D.PreviewKeyDown
        If ThpFinCAD = CAD_3D Then
            EventiTastiera3D(e)
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the panel size and scale, reallocates the off-screen buffers at the new size,
    ''' then redraws. It does nothing while the form is minimised or when the 3D view is not active.
    ''' </summary>
    Private Sub PicCAD3D_Resize(sender As Object, e As EventArgs) Handles PicCAD3D.Resize
        If Me.WindowState <> FormWindowState.Minimized Then
            If ThpFinCAD = CAD_3D Then
                FinX3D = PicCAD3D.Width
                FinY3D = PicCAD3D.Height
                ' A zero or negative size returns before the scale and buffers are touched,
                ' leaving the previous ones in place.
                If (FinX3D <= 0 Or FinY3D <= 0) Then
                    Exit Sub
                End If
                ' This uses the same fit rule as the wheel handler: the smaller axis scale with a
                ' 10-pixel margin.
                If ((FinX3D - 10) / (MaxX3D - MinX3D)) >= ((FinY3D - 10) / (MaxY3D - MinY3D)) Then
                    FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                Else
                    FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                End If
                ' Both buffer bitmaps are recreated at the panel size, with the panel's graphics
                ' as reference, and BufferGraphic3D is rebound to the new 3D buffer. A failure
                ' shows a message and returns before the redraw.
                Try
                    'prepariamo su memoria il disegno in alta definizione
                    Using grPanel As Graphics = PicCAD3D.CreateGraphics()
                        BufferBitmap3D = New Bitmap(PicCAD3D.Size.Width, PicCAD3D.Size.Height, grPanel)
                        BufferBitmapTemp = New Bitmap(PicCAD3D.Size.Width, PicCAD3D.Size.Height, grPanel)
                    End Using
                    BufferGraphic3D = Graphics.FromImage(BufferBitmap3D)
                    SetGDIPerformance(BufferGraphic3D, 0)

                Catch ex As Exception
                    MessageBox.Show(ex.Message + vbCrLf + MsgLoader.GetMsg(1880), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try
                RigeneraGrafica(False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Paints the 16-pixel title strip of the 3D container as two 8-pixel vertical gradients
    ''' meeting in the darkest colour, outlines it and writes the caption from message 561. It then
    ''' draws the two view-mode icons in the 25-pixel column left of the 3D panel: one at a fixed y
    ''' of 41 and one just below BarraProsp.
    ''' </summary>
    Private Sub PicCAD3DCont_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicCAD3DCont.Paint
        Dim azzeramentoRettangle As Rectangle
        azzeramentoRettangle.Height = 8
        azzeramentoRettangle.Width = PicCAD3DCont.Width
        azzeramentoRettangle.X = 0
        azzeramentoRettangle.Y = 0
        Dim myLGBrush As New LinearGradientBrush(azzeramentoRettangle, SystemColors.ControlDark, SystemColors.ControlDarkDark, 90, False)
        e.Graphics.FillRectangle(myLGBrush, azzeramentoRettangle)
        azzeramentoRettangle.Height = 8
        azzeramentoRettangle.Width = PicCAD3DCont.Width
        azzeramentoRettangle.X = 0
        azzeramentoRettangle.Y = 8
        myLGBrush.Dispose()
        myLGBrush = New LinearGradientBrush(azzeramentoRettangle, SystemColors.ControlDarkDark, SystemColors.ControlDark, 90, False)
        e.Graphics.FillRectangle(myLGBrush, azzeramentoRettangle)
        azzeramentoRettangle.Height = 16
        azzeramentoRettangle.Width = PicCAD3DCont.Width
        azzeramentoRettangle.X = 0
        azzeramentoRettangle.Y = 0
        Dim myPen As New Pen(SystemColors.ActiveBorder)
        myPen.Width = 1
        e.Graphics.DrawRectangle(myPen, azzeramentoRettangle)
        Using myFont As New Font("Microsoft Sans Serif", 9, FontStyle.Regular), myTextBrush As New SolidBrush(SystemColors.ControlLightLight)
            e.Graphics.DrawString(MsgLoader.GetMsg(561), myFont, myTextBrush, 3, 0)
        End Using
        ' Each icon sits on a 23 x 20 patch that is first filled with the control colour. The
        ' second patch follows BarraProsp, whose position is set in the container's Resize
        ' handler.
        Dim myBrush As New SolidBrush(SystemColors.Control)
        e.Graphics.FillRectangle(myBrush, 1, 39, 23, 20)
        e.Graphics.FillRectangle(myBrush, 1, BarraProsp.Top + BarraProsp.Height, 23, 20)
        e.Graphics.DrawImage(My.Resources.assonometria, 5, 41, 16, 16)
        e.Graphics.DrawImage(My.Resources.prospettiva, 5, BarraProsp.Top + BarraProsp.Height + 1, 16, 16)
        myBrush.Dispose()
        myPen.Dispose()
        myLGBrush.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out the container: the 16-pixel title strip, the view toolbar under it across the full
    ''' width, the 3D panel from x 25 to 2 pixels short of the right and bottom edges, and
    ''' BarraProsp in the left column. The Paint handler draws its icons around these positions, so
    ''' the numbers must change together. timeToRedraw marks a pending redraw for code that reads
    ''' it.
    ''' </summary>
    Private Sub PicCAD3DCont_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicCAD3DCont.Resize
        timeToRedraw = True
        PicCAD3D.Left = 25
        PicCAD3D.Top = 16 + tb_vista3d.Height
        PicCAD3D.Height = PicCAD3DCont.Height - 18 - tb_vista3d.Height
        PicCAD3D.Width = PicCAD3DCont.Width - 27
        tb_vista3d.Left = 0
        tb_vista3d.Top = 16
        tb_vista3d.Width = PicCAD3DCont.Width

        ' BarraProsp starts 20 pixels below the toolbar and ends 22 pixels above the container
        ' bottom, leaving room for the 16-pixel icon painted just under it.
        BarraProsp.Top = 16 + tb_vista3d.Height + 20
        BarraProsp.Height = PicCAD3DCont.Height - 58 - tb_vista3d.Height
        ' The full-screen button is right-aligned with the 3D panel.
        btnFullScreen3D.Left = PicCAD3D.Left + PicCAD3D.Width - btnFullScreen3D.Width
        btnFullScreen3D.Height = 16
    End Sub
    ''' <summary>
    ''' In tablet mode, a double click sends one of two message-text commands depending on PanDin. A
    ''' middle-button double click sends a third. The two checks are independent, so in tablet mode
    ''' a middle double click sends two commands.
    ''' </summary>
    Private Sub PicCADPianta_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPianta.MouseDoubleClick
        If TabletMode Then
            If Not PanDin Then
                InviaComando(MsgLoader.GetMsg(1095), True)
            Else
                InviaComando(MsgLoader.GetMsg(1380), True)
            End If
        End If

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            InviaComando(MsgLoader.GetMsg(1088), True)
        End If
    End Sub
    '-----------------------------------------------------------------------
    Public Sub EquazioneRetta(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef emme As Double, ByRef enne As Double, ByRef coef As Boolean)
        If y2 <> y1 Then
            emme = (x2 - x1) / (y2 - y1)
            enne = x1 - (y1 * emme)
            coef = True
        Else
            coef = False
        End If
    End Sub
    '-----------------------------------------------------------------------
    Public Function ElementoNonFatto(ByVal IndAttuale_1 As Integer, ByVal IndAttuale_2 As Integer, ByVal ContaContorno As Integer) As Boolean
        For Cont As Integer = ContaContorno To 1 Step -1
            If ListaContorno(Cont - 1).ind_1 = IndAttuale_1 And ListaContorno(Cont - 1).ind_2 = IndAttuale_2 Then
                ElementoNonFatto = False
                Exit Function
            End If
        Next
        ElementoNonFatto = True
    End Function
    '-----------------------------------------------------------------------
    Public Sub CreaEntitàContorno(ByVal contacontorni As Integer)
        Dim myCube As CubeDocument = getActiveDocument()
        Dim obLayer As CubeLayers = myCube.GetLayers()
        Dim PuntiTopo As CubePuntiTopo = myCube.GetPuntiTopo()
        Dim obContorno As CubeContorni = myCube.GetContorni()
        Dim App_Contorno As CubeDoc.Contorno = obContorno.AddNewContorno()
        App_Contorno.Nome = "***"
        App_Contorno.Tipo = 1
        App_Contorno.Sel = True
        App_Contorno.Ditta = 0
        App_Contorno.layer = LayerByName("Area", True)
        App_Contorno.NumV = contacontorni
        App_Contorno.RA = 0
        App_Contorno.RD = 0
        App_Contorno.Qualita = ""
        App_Contorno.Classe = 0
        App_Contorno.SupCens = 0
        App_Contorno.idLibretto = 0
        App_Contorno.StriPunti = ""
        App_Contorno.Madre = ""
        App_Contorno.AreeInterne = ""
        ' ReDim gives upper bound contacontorni, so index 0 exists but stays unfilled. The loops
        ' here and in the drawing routine all start at 1.
        ReDim App_Contorno.vertex(contacontorni)
        ReDim App_Contorno.ColTl(contacontorni)
        App_Contorno.Perimetro = 0
        App_Contorno.PerimetroInclinato = 0
        Dim stringa As String
        For i As Integer = 1 To contacontorni
            App_Contorno.vertex(i).x = ListaContorno(i - 1).Coord.x
            App_Contorno.vertex(i).y = ListaContorno(i - 1).Coord.y
            App_Contorno.vertex(i).z = ListaContorno(i - 1).Coord.z
            App_Contorno.ColTl(i) = 1
            ' The vertex is formatted as "x,y" text with a dot as the decimal separator whatever
            ' the culture, then looked up with SelezionaSingoloPuntoTopo. Each match with a
            ' positive index appends that point's name and a bar to StriPunti, so the string lists
            ' the named points met along the boundary in vertex order.
            stringa = App_Contorno.vertex(i).x.ToString.Replace(",", ".") + "," + App_Contorno.vertex(i).y.ToString.Replace(",", ".")
            Dim appo_coord As CubeDoc.Types.co3d
            Dim intero As Short
            Dim Indice As Integer
            If SelezionaSingoloPuntoTopo(stringa, appo_coord, intero, Indice) Then
                If Indice > 0 Then
                    Dim appoggioPuntoTopo As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(Indice)
                    App_Contorno.StriPunti = App_Contorno.StriPunti + appoggioPuntoTopo.Nome + "|"
                End If
            End If
            ' SupCens sums the trapezoid terms (x_i − x_{i−1})(y_i + y_{i−1})/2 over consecutive
            ' vertices, with no closing edge added. It is the polygon area when the last vertex
            ' repeats the first, as it does when CostruisceContorno closes a loop. Example:
            ' (0,0),(1,0),(1,1),(0,1),(0,0) gives terms 0, 0, −1, 0, a total of −1.
            If i > 1 Then
                App_Contorno.SupCens += (((App_Contorno.vertex(i).x - App_Contorno.vertex(i - 1).x) * (App_Contorno.vertex(i).y + App_Contorno.vertex(i - 1).y)) / 2)
                ' Perimetro uses only x and y, while PerimetroInclinato adds the z difference, so
                ' PerimetroInclinato is never smaller than Perimetro.
                App_Contorno.Perimetro += Math.Sqrt(((App_Contorno.vertex(i).x - App_Contorno.vertex(i - 1).x) * (App_Contorno.vertex(i).x - App_Contorno.vertex(i - 1).x)) + ((App_Contorno.vertex(i).y - App_Contorno.vertex(i - 1).y) * (App_Contorno.vertex(i).y - App_Contorno.vertex(i - 1).y)))
                App_Contorno.PerimetroInclinato += Math.Sqrt(((App_Contorno.vertex(i).x - App_Contorno.vertex(i - 1).x) * (App_Contorno.vertex(i).x - App_Contorno.vertex(i - 1).x)) + ((App_Contorno.vertex(i).y - App_Contorno.vertex(i - 1).y) * (App_Contorno.vertex(i).y - App_Contorno.vertex(i - 1).y)) + ((App_Contorno.vertex(i).z - App_Contorno.vertex(i - 1).z) * (App_Contorno.vertex(i).z - App_Contorno.vertex(i - 1).z)))
            End If
        Next
        ' The sign depends only on the walking direction, so taking the absolute value gives the
        ' area either way; the square above becomes 1.
        If App_Contorno.SupCens < 0 Then
            App_Contorno.SupCens *= -1
        End If
    End Sub
    '-----------------------------------------------------------------------
    Public Sub DisegnaSingoloContornoProvvisorio(ByVal Numero As Integer, ByVal vv As Boolean)
        Dim myCube As CubeDocument = getActiveDocument()
        Dim obLayer As CubeLayers = myCube.GetLayers()
        Dim obContorni As CubeContorni = myCube.GetContorni()
        Dim myPen As New Pen(GlobalColorTable.GlobalColorTable.ColorTable(40))
        Dim myContorno As Contorno = obContorni.ContornoByIndex(Numero)
        With myContorno
            Dim X1 As Single
            Dim Y1 As Single
            Dim X2 As Single
            Dim Y2 As Single
            ' The loop stops at NumV−1 because each pass draws the edge to vertex i+1. A closed
            ' outline therefore needs its last vertex to repeat the first, as CostruisceContorno
            ' arranges.
            For i As Integer = 1 To .NumV - 1
                Select Case .ColTl(i)
                    Case 1
                        myPen.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                        myPen.DashStyle = DashStyle.Solid
                    Case 2
                        myPen.Color = Color.Red
                        myPen.DashStyle = DashStyle.Solid
                    Case 3
                        myPen.Color = Color.Lime
                        myPen.DashStyle = DashStyle.Solid
                    Case 4
                        myPen.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                        myPen.DashStyle = DashStyle.Custom
                        Dim dashValues As Single() = {8, 8}
                        myPen.DashPattern = dashValues
                    Case 5
                        myPen.Color = Color.Red
                        myPen.DashStyle = DashStyle.Custom
                        Dim dashValues As Single() = {8, 8}
                        myPen.DashPattern = dashValues
                    Case 6
                        myPen.Color = Color.Lime
                        myPen.DashStyle = DashStyle.Custom
                        Dim dashValues As Single() = {8, 8}
                        myPen.DashPattern = dashValues
                    Case 7
                        myPen.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                        myPen.DashStyle = DashStyle.Custom
                        Dim dashValues As Single() = {3, 8}
                        myPen.DashPattern = dashValues
                    Case 8
                        myPen.Color = Color.Red
                        myPen.DashStyle = DashStyle.Custom
                        Dim dashValues As Single() = {3, 8}
                        myPen.DashPattern = dashValues
                    Case 9
                        myPen.Color = Color.Lime
                        myPen.DashStyle = DashStyle.Custom
                        Dim dashValues As Single() = {3, 8}
                        myPen.DashPattern = dashValues
                    Case 10
                        myPen.Color = Color.Blue
                        myPen.DashStyle = DashStyle.Solid
                    Case 11
                        myPen.Color = Color.Magenta
                        myPen.DashStyle = DashStyle.Solid
                    Case Else
                        myPen.Color = GlobalColorTable.GlobalColorTable.ColorTable(7)
                        myPen.DashStyle = DashStyle.Solid
                End Select
                X1 = RealToScreenX(.vertex(i).x)
                Y1 = RealToScreenY(.vertex(i).y)
                X2 = RealToScreenX(.vertex(i + 1).x)
                Y2 = RealToScreenY(.vertex(i + 1).y)
                ' When vv is set, a 5-pixel dotted line in the background colour is drawn over
                ' each visible edge, giving it a broken look. A 6-pixel marker square is drawn at
                ' the start vertex of every visible edge.
                Dim PenBack As New Pen(PicCADPianta.BackColor)
                PenBack.Width = 5
                PenBack.DashStyle = DashStyle.Dot
                ' Edges that OutOfScreen reports as off screen are skipped entirely, marker
                ' included.
                If Not OutOfScreen(X1, Y1, X2, Y2, True) Then
                    BufferGraphicPianta.DrawLine(myPen, X1, Y1, X2, Y2)
                    BufferGraphicPianta.DrawRectangle(myPen, RealToScreenX(.vertex(i).x) - 3, RealToScreenY(.vertex(i).y) - 3, 6, 6)
                    If vv Then
                        If Not OutOfScreen(X1, Y1, X2, Y2, True) Then
                            BufferGraphicPianta.DrawLine(PenBack, X1, Y1, X2, Y2)
                        End If
                    End If
                End If
                PenBack.Dispose()
            Next
        End With
        myPen.Dispose()
        ' The buffer is copied straight to the control only if it exists.
        If Not BufferBitmapPianta Is Nothing Then
            Using grPianta As Graphics = PicCADPianta.CreateGraphics()
                grPianta.DrawImage(BufferBitmapPianta, 0, 0)
            End Using
        End If
    End Sub
    '-----------------------------------------------------------------------
    Public Sub CostruisceContorno(ByVal Est As Double, ByVal Nord As Double)
        Dim myCube As CubeDocument = getActiveDocument()
        Dim obLayer As CubeLayers = myCube.GetLayers()
        Dim obContorno As CubeContorni = myCube.GetContorni()
        Dim obDisegni As CubeEntDisPianta = myCube.GetEntDisPianta()
        Dim NumeroDisegni As Integer = obDisegni.GetCount()
        Dim App_disegno As Disegno
        Dim Ind As Integer
        Dim Ind2 As Integer
        Dim X1 As Double
        Dim Y1 As Double
        Dim Z1 As Double
        Dim X2 As Double
        Dim Y2 As Double
        Dim Z2 As Double
        Dim App_Em As Double
        Dim App_En As Double
        Dim App_Coef As Boolean
        Dim App_Nord As Double
        Dim App_Est As Double
        Dim App_Z As Double
        Dim App_Dist As Double
        Dim N_IntEnt As Integer = 0
        Dim App_DistMin As Double
        Dim App_DiffMin As Double
        Dim Azimut_Succ As Double
        Dim Succ_x As Double
        Dim Succ_y As Double
        Dim Succ_z As Double
        Dim ind_Entita As Integer = 0
        'trovo l'entità su cui si è cliccato
        Dim ind_Vertex As Integer = 0
        ' Each visible entity is tested against the horizontal line through the click, and
        ' ind_Entita and ind_Vertex record the nearest crossing. ind_Vertex is 0 for a plain line
        ' and, for a polyline, the index of the segment's end vertex. Horizontal segments never
        ' count because EquazioneRetta gives coef False for them, so the chosen segment always has
        ' distinct end y values.
        For Ind = 1 To NumeroDisegni
            App_disegno = obDisegni.EntDisPiantaByIndex(Ind)
            If obLayer.LayerByIndex(CType(App_disegno.Layer, Integer)).visibile And App_disegno.Tipo > 0 Then
                Try
                    Select Case App_disegno.Tipo
                        Case 1
                            X1 = App_disegno.Vertex(1).x
                            Y1 = App_disegno.Vertex(1).y
                            X2 = App_disegno.Vertex(2).x
                            Y2 = App_disegno.Vertex(2).y
                            EquazioneRetta(X1, Y1, X2, Y2, App_Em, App_En, App_Coef)
                            If App_Coef Then
                                ' EquazioneRetta gives x as a function of y, so App_Nord here is
                                ' the segment's x at the click's y; Nord is used as y and Est as
                                ' x. App_Dist > 0 keeps crossings at smaller x than the click. The
                                ' product test keeps only crossings between the segment's end y
                                ' values, and the nearest one becomes the start. Example: segment
                                ' (0,0)-(0,10), click (5,3): crossing x 0, distance 5.
                                App_Nord = (Nord * App_Em) + App_En
                                App_Dist = (Est - App_Nord)
                                If App_Dist > 0 Then
                                    If (Nord - Y1) * (Nord - Y2) <= 0 Then
                                        N_IntEnt = N_IntEnt + 1
                                        If N_IntEnt = 1 Then
                                            ind_Entita = Ind
                                            ind_Vertex = 0
                                            App_DistMin = App_Dist
                                        Else
                                            If App_Dist < App_DistMin Then
                                                ind_Entita = Ind
                                                ind_Vertex = 0
                                                App_DistMin = App_Dist
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        ' Types 3 and 4 are tested but change nothing, so they neither block the
                        ' ray nor join the boundary.
                        Case 3, 4
                            If App_disegno.Vertex(2).x > Teta Then
                            End If
                        Case 8
                            ' Polyline segments run from vertex Ind2−1 to Ind2. X1/Y1 hold the
                            ' previous vertex, so the first pass only primes them and testing
                            ' starts at Ind2 = 2.
                            For Ind2 = 1 To App_disegno.Num
                                X2 = App_disegno.Vertex(Ind2).x
                                Y2 = App_disegno.Vertex(Ind2).y
                                If Ind2 > 1 Then
                                    EquazioneRetta(X1, Y1, X2, Y2, App_Em, App_En, App_Coef)
                                    If App_Coef Then
                                        App_Nord = (Nord * App_Em) + App_En
                                        App_Dist = (Est - App_Nord)
                                        If App_Dist > 0 Then
                                            If (Nord - Y1) * (Nord - Y2) <= 0 Then
                                                N_IntEnt = N_IntEnt + 1
                                                If N_IntEnt = 1 Then
                                                    ind_Entita = Ind
                                                    ind_Vertex = Ind2
                                                    App_DistMin = App_Dist
                                                Else
                                                    If App_Dist < App_DistMin Then
                                                        ind_Entita = Ind
                                                        ind_Vertex = Ind2
                                                        App_DistMin = App_Dist
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                X1 = X2
                                Y1 = Y2
                            Next
                    End Select
                Catch ex As System.OutOfMemoryException

                End Try
            End If
        Next
        ' With no crossing to the left of the point, message 2515 is shown and nothing is created.
        If ind_Entita = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2515), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Else
            App_disegno = obDisegni.EntDisPiantaByIndex(ind_Entita)

            ' ind_Vertex 0 selects the line's two vertices; any other value selects the polyline
            ' segment ending at ind_Vertex.
            If ind_Vertex = 0 Then
                X1 = App_disegno.Vertex(1).x
                Y1 = App_disegno.Vertex(1).y
                Z1 = App_disegno.Vertex(1).z
                X2 = App_disegno.Vertex(2).x
                Y2 = App_disegno.Vertex(2).y
                Z2 = App_disegno.Vertex(2).z
            Else
                X1 = App_disegno.Vertex(ind_Vertex - 1).x
                Y1 = App_disegno.Vertex(ind_Vertex - 1).y
                Z1 = App_disegno.Vertex(ind_Vertex - 1).z
                X2 = App_disegno.Vertex(ind_Vertex).x
                Y2 = App_disegno.Vertex(ind_Vertex).y
                Z2 = App_disegno.Vertex(ind_Vertex).z
            End If

            'intanto costruiamo lo start del contorno
            Dim min_x As Double = X1
            Dim min_y As Double = Y1
            Dim min_Z As Double = Z1
            Dim Max_x As Double = X2
            Dim Max_Y As Double = Y2
            Dim Max_Z As Double = Z2
            ' The ends are ordered by y so min_* is the lower end and Max_* the upper one. The y
            ' values always differ because the segment is not horizontal.
            If Y2 < Y1 Then
                min_x = X2
                min_y = Y2
                min_Z = Z2
                Max_x = X1
                Max_Y = Y1
                Max_Z = Z1
            End If
            ' Azimut is the direction ThDir gives for the vector from the lower end to the upper
            ' end, that is, from the current point back along the segment already used. Each
            ' candidate's direction is measured from it and wrapped into 0 to 2π.
            Dim Azimut As Double
            Dim tepo As Double
            App_Dist = Max_x - min_x
            tepo = Max_Y - min_y
            ThDir(Azimut, App_Dist, tepo)

            'iniziamo la caccia al contorno
            Dim ind_contorno As Integer = 2
            ' Entries 0 and 1 are the upper and lower ends of the hit segment, both tagged with
            ' its ids, so ElementoNonFatto keeps that segment out of the search. Tracing starts from
            ' the lower end and closes when it comes back to entry 0.
            ReDim Preserve ListaContorno(0)
            ListaContorno(0).Coord.x = Max_x
            ListaContorno(0).Coord.y = Max_Y
            ListaContorno(0).Coord.z = Max_Z
            ListaContorno(0).ind_1 = ind_Entita
            ListaContorno(0).ind_2 = ind_Vertex
            ReDim Preserve ListaContorno(1)
            ListaContorno(1).Coord.x = min_x
            ListaContorno(1).Coord.y = min_y
            ListaContorno(1).Coord.z = min_Z
            ListaContorno(1).ind_1 = ind_Entita
            ListaContorno(1).ind_2 = ind_Vertex

            ' Each pass collects every unused segment with an end exactly equal to the current
            ' point (min_x, min_y). It keeps the one with the smallest App_Em − Azimut, with 2π
            ' added when negative, so every step turns by the same rule relative to the incoming
            ' direction. Each pass either ends the procedure or adds a segment not yet in
            ' ListaContorno, so there are at most as many passes as segments.
            Do
                Dim ind_Entita_precedente As Integer = 0
                Dim ind_Ver_precedente As Integer = 0
                ' indVerQuanti counts the candidates met in this pass. The first sets the running
                ' minimum, and later ones replace it only when strictly smaller, so on a tie the
                ' entity scanned first wins.
                Dim indVerQuanti As Integer = 0
                'intersechiamo ogni singolo elemento presente a video
                For Ind = 1 To NumeroDisegni
                    App_disegno = obDisegni.EntDisPiantaByIndex(Ind)
                    If obLayer.LayerByIndex(CType(App_disegno.Layer, Integer)).visibile = True And App_disegno.Tipo > 0 Then
                        Try
                            Select Case App_disegno.Tipo
                                Case 1
                                    If ElementoNonFatto(Ind, 0, ind_contorno) Then
                                        Dim myTrovato As Boolean = False
                                        X1 = App_disegno.Vertex(1).x
                                        Y1 = App_disegno.Vertex(1).y
                                        Z1 = App_disegno.Vertex(1).z
                                        X2 = App_disegno.Vertex(2).x
                                        Y2 = App_disegno.Vertex(2).y
                                        Z2 = App_disegno.Vertex(2).z
                                        'per primo vertice
                                        If X1 = min_x And Y1 = min_y Then
                                            indVerQuanti += 1
                                            App_Dist = X2 - X1
                                            tepo = Y2 - Y1
                                            ThDir(App_Em, App_Dist, tepo)
                                            App_Nord = X2
                                            App_Est = Y2
                                            App_Z = Z2
                                            myTrovato = True
                                        End If
                                        'inversa
                                        If X2 = min_x And Y2 = min_y Then
                                            indVerQuanti += 1
                                            App_Dist = X1 - X2
                                            tepo = Y1 - Y2
                                            ThDir(App_Em, App_Dist, tepo)
                                            App_Nord = X1
                                            App_Est = Y1
                                            App_Z = Z1
                                            myTrovato = True
                                        End If
                                        If myTrovato Then
                                            ' Example: with Azimut 1.0, a candidate at 0.5 gives
                                            ' 0.5 − 1.0 + 2π ≈ 5.78, while a candidate at 1.5
                                            ' gives 0.5, so the latter is preferred.
                                            App_DistMin = App_Em - Azimut
                                            If App_DistMin < 0 Then
                                                App_DistMin += Math.PI * 2
                                            End If
                                            If indVerQuanti = 1 Then
                                                App_DiffMin = App_DistMin
                                                Succ_x = App_Nord
                                                Succ_y = App_Est
                                                Succ_z = App_Z
                                                Azimut_Succ = App_Em
                                                ind_Entita_precedente = Ind
                                                ind_Ver_precedente = 0
                                            Else
                                                If App_DistMin < App_DiffMin Then
                                                    App_DiffMin = App_DistMin
                                                    Succ_x = App_Nord
                                                    Succ_y = App_Est
                                                    Succ_z = App_Z
                                                    Azimut_Succ = App_Em
                                                    ind_Entita_precedente = Ind
                                                    ind_Ver_precedente = 0
                                                End If
                                            End If
                                        End If

                                    End If
                                Case 3, 4
                                    If App_disegno.Vertex(2).x > Teta Then
                                    End If
                                Case 8
                                    ' X1/Y1/Z1 carry the previous polyline vertex, so segment
                                    ' Ind2−1 to Ind2 is tested and recorded with vertex index
                                    ' Ind2. This is the same identification the ray search uses.
                                    For Ind2 = 1 To App_disegno.Num
                                        X2 = App_disegno.Vertex(Ind2).x
                                        Y2 = App_disegno.Vertex(Ind2).y
                                        Z2 = App_disegno.Vertex(Ind2).z
                                        If Ind2 > 1 Then
                                            If ElementoNonFatto(Ind, Ind2, ind_contorno) Then
                                                Dim myTrovato As Boolean = False
                                                'per primo vertice
                                                If X1 = min_x And Y1 = min_y Then
                                                    indVerQuanti += 1
                                                    App_Dist = X2 - X1
                                                    tepo = Y2 - Y1
                                                    ThDir(App_Em, App_Dist, tepo)
                                                    App_Nord = X2
                                                    App_Est = Y2
                                                    App_Z = Z2
                                                    myTrovato = True
                                                End If
                                                'inversa
                                                If X2 = min_x And Y2 = min_y Then
                                                    indVerQuanti += 1
                                                    App_Dist = X1 - X2
                                                    tepo = Y1 - Y2
                                                    ThDir(App_Em, App_Dist, tepo)
                                                    App_Nord = X1
                                                    App_Est = Y1
                                                    App_Z = Z1
                                                    myTrovato = True
                                                End If
                                                If myTrovato Then
                                                    App_DistMin = App_Em - Azimut
                                                    If App_DistMin < 0 Then
                                                        App_DistMin += Math.PI * 2
                                                    End If
                                                    If indVerQuanti = 1 Then
                                                        App_DiffMin = App_DistMin
                                                        Succ_x = App_Nord
                                                        Succ_y = App_Est
                                                        Succ_z = App_Z
                                                        Azimut_Succ = App_Em
                                                        ind_Entita_precedente = Ind
                                                        ind_Ver_precedente = Ind2
                                                    Else
                                                        If App_DistMin < App_DiffMin Then
                                                            App_DiffMin = App_DistMin
                                                            Succ_x = App_Nord
                                                            Succ_y = App_Est
                                                            Succ_z = App_Z
                                                            Azimut_Succ = App_Em
                                                            ind_Entita_precedente = Ind
                                                            ind_Ver_precedente = Ind2
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        X1 = X2
                                        Y1 = Y2
                                        Z1 = Z2
                                    Next
                            End Select
                        Catch ex As System.OutOfMemoryException

                        End Try
                    End If
                Next
                ' When no unused segment leaves the current point, the chain is open. The partial
                ' list becomes a contour and is previewed, and message 2516 is shown. That contour
                ' is then removed again with DeleteAllContorniAfterIndex(GetCount − 1) and the
                ' view redrawn.
                If ind_Entita_precedente = 0 Then
                    CreaEntitàContorno(ind_contorno)
                    DisegnaSingoloContornoProvvisorio(obContorno.GetCount, True)
                    MessageBox.Show(MsgLoader.GetMsg(2516), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    obContorno.DeleteAllContorniAfterIndex(obContorno.GetCount - 1)
                    RigeneraGrafica(False)
                    Exit Sub
                Else
                    ' The chosen far end is appended together with the ids of the segment that
                    ' reached it, which marks that segment as used for the next ElementoNonFatto
                    ' calls.
                    ind_contorno = ind_contorno + 1
                    ReDim Preserve ListaContorno(ind_contorno - 1)
                    ListaContorno(ind_contorno - 1).Coord.x = Succ_x
                    ListaContorno(ind_contorno - 1).Coord.y = Succ_y
                    ListaContorno(ind_contorno - 1).Coord.z = Succ_z
                    ListaContorno(ind_contorno - 1).ind_1 = ind_Entita_precedente
                    ListaContorno(ind_contorno - 1).ind_2 = ind_Ver_precedente
                    ' Reaching the upper end of the first segment closes the loop, and that end is
                    ' then stored as both the first and last entry, which the area sum and the
                    ' drawing loop need. The user confirms the previewed contour via message 2517.
                    ' Declining removes it the same way as an open chain.
                    If Succ_x = Max_x And Succ_y = Max_Y Then
                        CreaEntitàContorno(ind_contorno)
                        DisegnaSingoloContornoProvvisorio(obContorno.GetCount, True)
                        If MessageBox.Show(MsgLoader.GetMsg(2517), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            Exit Do
                        Else
                            obContorno.DeleteAllContorniAfterIndex(obContorno.GetCount - 1)
                            RigeneraGrafica(False)
                            Exit Sub
                        End If
                    Else
                        ' Otherwise the far end becomes the current point, and the incoming
                        ' direction is reversed by adding π so the next search is measured from
                        ' the way back along the segment just walked. Example: Azimut_Succ 4.0
                        ' gives 7.14, wrapped to about 0.86.
                        min_x = Succ_x
                        min_y = Succ_y
                        Azimut = Azimut_Succ + Math.PI
                        If Azimut > Math.PI * 2 Then
                            Azimut -= Math.PI * 2
                        End If
                    End If
                End If
            Loop
            ' Only a confirmed contour reaches this point: VarCmdS is set to 2, ProprietaContorni
            ' is called with message 601, and then AggiornaAutoGestioneProgetto runs.
            VarCmdS = 2
            ProprietaContorni(MsgLoader.GetMsg(601))
            AggiornaAutoGestioneProgetto()
        End If
    End Sub

End Class
