' Handles mouse, wheel, keyboard and resize events for the plan picture box and its container, and
' arranges the plan and 3D containers for the layout the user picks. The handlers share form
' fields: the world window MinX/MaxX/MinY/MaxY, the box size FinX/FinY and the scale FattScreen,
' each with a 3D twin. Zoom, resize and layout code rewrites these fields before calling
' RigeneraGrafica. GestioneViste sets LayoutFin and the active view ThpFinCAD, and
' SistemaLayoutFin positions the containers from LayoutFin. The container mouse handlers move the
' split while RidimFin is set, from a press until the next release. Most plan handlers return
' early unless ThpFinCAD is CAD_PIANTA.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.IO
Imports ICSharpCode
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports CubeOffice.ModConvFunzionale
Imports CubeOffice.Pregeo
Imports CubeDoc
Imports CubeDoc.GnuplotModule
Imports CubeDoc.Linux


Partial Public Class rito
    Inherits RibbonForm

#Region "GESTIONE GRAFICHE"

#Region "EVENTI PICCADPIANTA"
    ''' <summary>
    ''' Completes a pending window selection when SelFin is set, then ends any dynamic pan. Nothing
    ''' happens unless the plan is the active CAD view.
    ''' </summary>
    Private Sub PicCADPianta_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPianta.MouseUp
        Dim tDisPianta As CubeEntDisPianta

        If ThpFinCAD <> CAD_PIANTA Then Exit Sub

        tDisPianta = getActiveDocument.GetEntDisPianta

        If SelFin = True Then
            P2Click.x = ScreenToRealX(e.X)
            P2Click.y = ScreenToRealY(e.Y)

            ' A drag thinner than Teta on either world axis counts as a plain click: the flag is
            ' cleared and nothing is selected. E.g. with Teta 0.01, corners (2,3) and (2.005,8)
            ' cancel because the X gap is only 0.005.
            If Math.Abs(P1Click.x - P2Click.x) < Teta Or Math.Abs(P1Click.y - P2Click.y) < Teta Then
                SelFin = False
                Exit Sub
            End If

            Dim temp As Double
            Dim selwin As Boolean
            ' The corners are normalised so P1Click holds the minimum and P2Click the maximum on
            ' each axis. selwin records only whether the X values had to be swapped, i.e. whether
            ' the first click had the larger real X; a Y swap does not change it.
            If P1Click.x > P2Click.x Then
                temp = P1Click.x
                P1Click.x = P2Click.x
                P2Click.x = temp
                selwin = True
            Else
                selwin = False
            End If
            If P1Click.y > P2Click.y Then
                temp = P1Click.y
                P1Click.y = P2Click.y
                P2Click.y = temp
            End If
            SelezioneConFinestra(tDisPianta, selwin)
            SelFin = False
        End If
        ' Ends a dynamic pan started by the command whose text is message 1095, whichever button
        ' was released, and redraws with RigeneraGrafica(False).
        If VarCmdP = GetMsg(1095) And PanDin = True Then
            PanDin = False
            RigeneraGrafica(False)
            Exit Sub
        End If

        ' A middle-button release also ends a pan, restoring the cursor built from the sel_norm
        ' resource before the redraw.
        If (e.Button = MouseButtons.Middle And PanDin = True) Then
            'Eseguo il pan dinamico se è selezionato il tasto centrale del mouse
            PicCADPianta.Cursor = New Cursor(New IO.MemoryStream(My.Resources.sel_norm))
            PanDin = False
            RigeneraGrafica(False)
        End If

    End Sub

    ''' <summary>
    ''' Wheel zoom around an anchor point. Each notch moves all four window edges by
    ''' FattZoom/FattScreen world units, then shifts the window by the cursor's drift from the
    ''' anchor.
    ''' </summary>
    Private Sub PicCADPianta_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPianta.MouseWheel
        Dim P1 As CubeDoc.Types.co2d

        If ThpFinCAD <> CAD_PIANTA Then Exit Sub
        ContIntelliList = 0

        'Identificazione del punto di partenza e del punto di arrivo del pan

        If MouseStop = False Then
            ' The anchor is captured once, in world coordinates under the current scale. Later
            ' wheel events reuse it until MouseStop is cleared elsewhere.
            WZCenterX = ScreenToRealX(e.X)
            WZCenterY = ScreenToRealY(e.Y)
            MouseStop = True 'Prima dell'uso della rotellina del mouse necessario fare clic col tasto centrale per azzerare tutto
        End If

        ' Zoom in narrows each axis by twice the step. E.g. FattZoom 20 and FattScreen 4 give a
        ' step of 5, so X 0..100 becomes 5..95. If an axis would collapse or invert, as 0..8 would
        ' become 5..3, the step on that axis is undone and it keeps its previous extent.
        If e.Delta > 0 Then
            'ZOOM IN
            MaxY -= FattZoom / FattScreen
            MaxX -= FattZoom / FattScreen
            MinY += FattZoom / FattScreen
            MinX += FattZoom / FattScreen
            If MinY >= MaxY Then
                MinY -= FattZoom / FattScreen
                MaxY += FattZoom / FattScreen
            End If
            If MinX >= MaxX Then
                MinX -= FattZoom / FattScreen
                MaxX += FattZoom / FattScreen
            End If
        End If

        ' Zoom out widens each axis by the same step with no upper limit. Only the sign of Delta
        ' is used, so a large delta still counts as one notch.
        If e.Delta < 0 Then
            'ZOOM OUT
            MaxY += FattZoom / FattScreen
            MaxX += FattZoom / FattScreen
            MinY -= FattZoom / FattScreen
            MinX -= FattZoom / FattScreen
        End If


        'ridefinisco la scala minima
        If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
            ' The scale is recomputed before the pan correction, so the cursor's world position
            ' below is measured in the zoomed window.
            FattScreen = (FinY - 10) / (MaxY - MinY)
        Else
            FattScreen = (FinX - 10) / (MaxX - MinX)
        End If

        '################################################################################
        'Faccio uno ZOOM Progetto utilizzando la rotellina del mouse con effetto PAN
        '################################################################################
        P1.x = ScreenToRealX(e.X)
        ' The cursor is mapped again under the new scale. Subtracting its offset from the anchor
        ' on all four edges translates the window without changing its size.
        P1.y = ScreenToRealY(e.Y)

        'Applico al finestra di lavoro il pan accumulato 
        MaxX -= (P1.x - WZCenterX)
        MinX -= (P1.x - WZCenterX)
        MaxY -= (P1.y - WZCenterY)
        MinY -= (P1.y - WZCenterY)
        '#############################################################################

        RigeneraGrafica(True)
        RefreshScreen()
    End Sub

    ''' <summary>
    ''' Keyboard input is forwarded to EventiTastieraPianta only while the plan is the active view.
    ''' </summary>
    Private Sub PicCADPianta_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles PicCADPianta.PreviewKeyDown
        If ThpFinCAD <> CAD_PIANTA Then Exit Sub
        Call EventiTastieraPianta(e)
    End Sub

    Private Sub PicCADPianta_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicCADPianta.Resize
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ' Nothing is recomputed while the form is minimized. When another view is active, the
        ' resize only sets timeToRedraw and leaves the buffers and scale untouched.
        If ThpFinCAD <> CAD_PIANTA Then
            timeToRedraw = True
            Exit Sub
        End If
        FinX = PicCADPianta.Width
        FinY = PicCADPianta.Height
        ' A zero-size box is skipped before the scale and bitmaps are rebuilt; a Bitmap cannot
        ' have a zero dimension.
        If FinX <= 0 Or FinY <= 0 Then Exit Sub

        'ridefinisco la scala minima
        If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
            FattScreen = (FinY - 10) / (MaxY - MinY)
        Else
            FattScreen = (FinX - 10) / (MaxX - MinX)
        End If

        Try
            ' References to the current buffer and its Graphics are taken first and disposed only
            ' after the new ones are assigned. This way the fields never hold a disposed object.
            Dim oldPianta As IDisposable = BufferBitmapPianta
            Dim oldGraphic As IDisposable = BufferGraphicPianta
            Using g As Graphics = PicCADPianta.CreateGraphics
                ' Both bitmaps are created from the control's screen Graphics, so they take its
                ' resolution. BufferBitmapTemp gets the same size as the plan buffer.
                BufferBitmapPianta = New Bitmap(PicCADPianta.Size.Width, PicCADPianta.Size.Height, g)
                BufferBitmapTemp = New Bitmap(PicCADPianta.Size.Width, PicCADPianta.Size.Height, g)
            End Using
            BufferGraphicPianta = Graphics.FromImage(BufferBitmapPianta)
            Call SetGDIPerformance(BufferGraphicPianta, 0)
            If oldGraphic IsNot Nothing Then oldGraphic.Dispose()
            If oldPianta IsNot Nothing Then oldPianta.Dispose()
        Catch ex As Exception
            ' On failure the exception text is shown as a warning and the redraw is skipped.
            MessageBox.Show(ex.Message & vbCrLf & GetMsg(470), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        Call RigeneraGrafica(False)
    End Sub

#End Region

#Region "GESTIONE PICCADPIANTA CON FUNZIONE RIDIMENSIONAMENTO"
    ''' <summary>
    ''' A press within 4 pixels of the shared edge starts a splitter drag by setting RidimFin: the
    ''' right edge in layouts 4 and 11, the bottom edge in 5 and 12. Presses elsewhere only reset
    ''' the cursor, and other layouts ignore the press.
    ''' </summary>
    Private Sub PicCADPiantaCont_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPiantaCont.MouseDown
        '################################### Gerarchia seguita per condizioni ###########################################
        'PIANTA(4), VIOLA(11) GESTIONE DESTRA-SINISTRA
        'SEZIONE(5), BLU NAVY(12) GESTIONE ALTO-BASSO 
        '###############################################################################################################
        Select Case LayoutFin
            Case 4, 11
                If e.X > PicCADPiantaCont.Width - 4 Then
                    PicCADPiantaCont.Cursor = System.Windows.Forms.Cursors.SizeWE
                    RidimFin = True
                Else
                    PicCADPiantaCont.Cursor = System.Windows.Forms.Cursors.Default
                End If
            Case 5, 12
                If e.Y > PicCADPiantaCont.Height - 4 Then
                    PicCADPiantaCont.Cursor = System.Windows.Forms.Cursors.SizeNS
                    RidimFin = True
                Else
                    PicCADPiantaCont.Cursor = System.Windows.Forms.Cursors.Default
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Shows the resize cursor near the edge and, while RidimFin is set, moves the split. Only
    ''' layouts 4 and 5 are handled here, so a drag started in layout 11 or 12 does not change any
    ''' size.
    ''' </summary>
    Private Sub PicCADPiantaCont_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPiantaCont.MouseMove
        '################################### Gerarchia seguita per condizioni ###########################################
        'PIANTA(4), VIOLA(11) GESTIONE DESTRA-SINISTRA
        'SEZIONE(5), BLU NAVY(12) GESTIONE ALTO-BASSO 
        '###############################################################################################################
        Select Case LayoutFin
            Case 4
                'PIANTA-VISTA 3D
                If e.X > PicCADPiantaCont.Width - 4 Then
                    PicCADPiantaCont.Cursor = System.Windows.Forms.Cursors.SizeWE
                Else
                    PicCADPiantaCont.Cursor = System.Windows.Forms.Cursors.Default
                End If
                If RidimFin = True Then
                    ' The split is clamped to 50 pixels from either side of the content panel. e.X
                    ' works as a panel coordinate because the plan container sits at Left 0 in
                    ' this layout. E.g. with content width 1000, e.X 700 gives plan 700 and 3D at
                    ' Left 700 with width 300, while e.X 980 is ignored.
                    If e.X >= 50 And e.X <= ToolStripContainer1.ContentPanel.Width - 50 Then
                        PicCADPiantaCont.Width = e.X
                        PicCAD3DCont.Left = e.X
                        PicCAD3DCont.Width = ToolStripContainer1.ContentPanel.Width - e.X
                    End If
                End If
            Case 5
                'SEZIONE-SEZIONE 3D ORIZZONTALE
                If e.Y > PicCADPiantaCont.Height - 4 Then
                    PicCADPiantaCont.Cursor = System.Windows.Forms.Cursors.SizeNS
                Else
                    PicCADPiantaCont.Cursor = System.Windows.Forms.Cursors.Default
                End If
                If RidimFin = True Then
                    ' Same rule vertically: the plan container starts at Top 0, and positions
                    ' within 50 pixels of the top or bottom are ignored.
                    If e.Y >= 50 And e.Y <= ToolStripContainer1.ContentPanel.Height - 50 Then
                        PicCADPiantaCont.Height = e.Y
                        PicCAD3DCont.Top = e.Y
                        PicCAD3DCont.Height = ToolStripContainer1.ContentPanel.Height - e.Y
                    End If
                End If
        End Select
    End Sub

    Private Sub PicCADPiantaCont_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCADPiantaCont.MouseUp
        ' Releasing the button ends any splitter drag, whatever the layout.
        RidimFin = False
    End Sub

    Private Sub PicCADPiantaCont_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicCADPiantaCont.Resize
        ' The inner plan box is inset 2 pixels on the left, right and bottom and 16 at the top,
        ' below the 16-pixel title band drawn in the Paint handler: Height - 18 = 16 + 2 and Width
        ' - 4 = 2 + 2. The full-screen button is right-aligned with the box and as tall as the
        ' band.
        timeToRedraw = True
        PicCADPianta.Left = 2
        PicCADPianta.Top = 16
        PicCADPianta.Height = PicCADPiantaCont.Height - 18
        PicCADPianta.Width = PicCADPiantaCont.Width - 4
        btnFullScreenPianta.Left = PicCADPianta.Left + PicCADPianta.Width - btnFullScreenPianta.Width
        btnFullScreenPianta.Height = 16
    End Sub

    Private Sub PicCADPiantaCont_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicCADPiantaCont.Paint
        Dim ttrect As Rectangle
        Dim lineGradientBrush As System.Drawing.Drawing2D.LinearGradientBrush
        Dim ttpen As Pen
        ' A zero-width container is skipped, since the gradient brush needs a non-empty rectangle.
        If PicCADPiantaCont.Width = 0 Then Exit Sub

        ' Two 8-pixel gradients form the 16-pixel title band: dark to darker, then darker to dark.
        ' The 90 degree angle runs each gradient top to bottom.
        ttrect.Height = 8
        ttrect.Width = PicCADPiantaCont.Width
        ttrect.X = 0
        ttrect.Y = 0
        lineGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(ttrect, SystemColors.ControlDark, SystemColors.ControlDarkDark, 90, False)
        e.Graphics.FillRectangle(lineGradientBrush, ttrect)
        lineGradientBrush.Dispose()

        ttrect.Height = 8
        ttrect.Width = PicCADPiantaCont.Width
        ttrect.X = 0
        ttrect.Y = 8
        lineGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(ttrect, SystemColors.ControlDarkDark, SystemColors.ControlDark, 90, False)
        e.Graphics.FillRectangle(lineGradientBrush, ttrect)

        ' A border around the band and the text of message 558 complete the header.
        ttrect.Height = 16
        ttrect.Width = PicCADPiantaCont.Width
        ttrect.X = 0
        ttrect.Y = 0
        ttpen = New Pen(SystemColors.ActiveBorder)
        ttpen.Width = 1
        e.Graphics.DrawRectangle(ttpen, ttrect)
        Using ttfont As New Font("Microsoft Sans Serif", 9, FontStyle.Regular), ttbrush As New SolidBrush(SystemColors.ControlLightLight)
            e.Graphics.DrawString(GetMsg(558), ttfont, ttbrush, 3, 0)
        End Using

        'Segnalo la possibilità del ridimensionamento se presente VIOLA(11) o BLU NAVY(12)
        Select Case LayoutFin
            Case 4, 11
                ' In the split layouts a dashed 3-pixel line marks the grip: 80 pixels long and
                ' centred on the draggable edge, the right edge for 4 and 11 and the bottom edge
                ' for 5 and 12.
                ttpen.Color = SystemColors.ControlDarkDark
                ttpen.Width = 3
                ttpen.DashStyle = Drawing2D.DashStyle.Dash
                e.Graphics.DrawLine(ttpen, PicCADPiantaCont.Width - 1, CInt(PicCADPiantaCont.Height / 2 - 40), PicCADPiantaCont.Width - 1, CInt(PicCADPiantaCont.Height / 2 + 40))
            Case 5, 12
                ttpen.Color = SystemColors.ControlDarkDark
                ttpen.Width = 3
                ttpen.DashStyle = Drawing2D.DashStyle.Dash
                e.Graphics.DrawLine(ttpen, CInt(PicCADPiantaCont.Width / 2 - 40), PicCADPiantaCont.Height - 1, CInt(PicCADPiantaCont.Width / 2 + 40), PicCADPiantaCont.Height - 1)
        End Select

        ttpen.Dispose()
        lineGradientBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Syncs FinX/FinY with the plan box and picks the smaller of the two pixel-per-unit ratios,
    ''' keeping a 10-pixel margin, so the whole window fits on both axes. E.g. FinX 810, FinY 610
    ''' and a 100 by 50 window give 800/100 = 8 and 600/50 = 12; since 8 &lt; 12 the Else branch
    ''' sets FattScreen to 8.
    ''' </summary>
    Private Sub FattoreGraficaPianta()
        FinX = PicCADPianta.Width
        FinY = PicCADPianta.Height
        If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
            FattScreen = (FinY - 10) / (MaxY - MinY)
        Else
            FattScreen = (FinX - 10) / (MaxX - MinX)
        End If
    End Sub

    ''' <summary>
    ''' Same scale rule for the 3D box. It uses the box's own size and limit fields, so the two
    ''' views keep independent scales.
    ''' </summary>
    Private Sub FattoreGraficaVista3D()
        FinX3D = PicCAD3D.Width
        FinY3D = PicCAD3D.Height
        If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
            FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
        Else
            FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
        End If
    End Sub

    ''' <summary>
    ''' StriCmd is compared with localised message texts, so it must match one of them exactly; any
    ''' other string does nothing. Choosing the layout already active does nothing as well.
    ''' </summary>
    Private Sub GestioneViste(ByVal StriCmd As String)
        Select Case StriCmd
            Case GetMsg(1383)       'Solo pianta
                ' Single-view layouts dock the chosen container to fill the panel and bring it to
                ' the front; the other container stays behind it.
                If LayoutFin <> 1 Then
                    LayoutFin = 1
                    ThpFinCAD = CAD_PIANTA
                    Call InizializzaVista(0)
                    ' NoRegenGr is raised while the dock change and DoEvents let pending resize
                    ' and paint messages run. It is lowered again before one explicit
                    ' regeneration.
                    NoRegenGr = True
                    PicCADPiantaCont.BringToFront()
                    PicCADPiantaCont.Dock = DockStyle.Fill
                    Application.DoEvents()
                    NoRegenGr = False
                    Call RigeneraGrafica(False)
                    TabTree.SelectedTab = TabProgetto

                End If


            Case GetMsg(1384)       'Solo 3D
                If LayoutFin <> 3 Then
                    LayoutFin = 3
                    ThpFinCAD = CAD_3D
                    ' TrovaEstremiReali runs on every switch. TrovaMaxMin runs only while the
                    ' Limiti3DCalc setting is still False, and the setting is then set True so
                    ' later switches skip it.
                    Call TrovaEstremiReali()
                    If My.Settings.Limiti3DCalc = False Then
                        Call TrovaMaxMin(ThpFinCAD)
                        My.Settings.Limiti3DCalc = True
                    End If
                    Call InizializzaVista(0)
                    NoRegenGr = True
                    PicCAD3DCont.BringToFront()
                    PicCAD3DCont.Dock = DockStyle.Fill
                    Application.DoEvents()
                    NoRegenGr = False
                    Call RigeneraGrafica(False)
                    TabTree.SelectedTab = TabProgetto
                End If

            Case GetMsg(1418)       'ORIZZONTALE(SEZIONE-VISTA 3D)
                If LayoutFin = 4 Then Exit Sub

                'Controllo dello stato della finestra quando l'utente sceglie viste diverse
                If (ThpFinCAD <> CAD_PIANTA) And (ThpFinCAD <> CAD_3D) Then
                    MessageBox.Show(GetMsg(1895), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                LayoutFin = 4
                ' SistemaLayoutFin positions the containers before any scale is computed, so the
                ' FinX3D and FinX reads below see the new split sizes.
                NoRegenGr = True
                Call SistemaLayoutFin()
                Application.DoEvents()
                NoRegenGr = False

                'se try a pianta...solo pianta...gestione grafiche
                'Controllo dello stato della finestra
                If ThpFinCAD = CAD_PIANTA Then
                    ' Both views are regenerated, the inactive one first. InizializzaVista and
                    ' RigeneraGrafica take no view argument, so ThpFinCAD is set to each view in
                    ' turn. This block ends with ThpFinCAD back at CAD_PIANTA, so the CAD_3D block
                    ' after it does not run; starting from CAD_3D, only that block runs.
                    ThpFinCAD = CAD_3D
                    Call TrovaEstremiReali()
                    If My.Settings.Limiti3DCalc = False Then
                        Call TrovaMaxMin(ThpFinCAD)
                        My.Settings.Limiti3DCalc = True
                    End If
                    FinX3D = PicCAD3D.Width
                    FinY3D = PicCAD3D.Height
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                    Call InizializzaVista(0)
                    Call RigeneraGrafica(False)
                    ThpFinCAD = CAD_PIANTA
                    FinX = PicCADPianta.Width
                    FinY = PicCADPianta.Height
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                    Call InizializzaVista(0)
                    Call RigeneraGrafica(False)
                End If

                'se try a vista 3d...solo 3d...gestione grafiche
                'Controllo dello stato della finestra
                If ThpFinCAD = CAD_3D Then
                    ' Mirror of the block above for a 3D start: the plan is rescaled and redrawn
                    ' first, then the 3D view, whose limits are refreshed the same way.
                    ThpFinCAD = CAD_PIANTA
                    FinX = PicCADPianta.Width
                    FinY = PicCADPianta.Height
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                    Call InizializzaVista(0)
                    Call RigeneraGrafica(False)
                    ThpFinCAD = CAD_3D
                    Call TrovaEstremiReali()
                    If My.Settings.Limiti3DCalc = False Then
                        Call TrovaMaxMin(ThpFinCAD)
                        My.Settings.Limiti3DCalc = True
                    End If
                    FinX3D = PicCAD3D.Width
                    FinY3D = PicCAD3D.Height
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                    Call InizializzaVista(0)
                    Call RigeneraGrafica(False)
                End If
                ' The project tab is selected again after the layout change.
                TabTree.SelectedTab = TabProgetto

            Case GetMsg(1419)       'VERTICALE(SEZIONE-VISTA 3D)
                ' Same sequence as the side-by-side case but for layout 5, where SistemaLayoutFin
                ' stacks the plan above the 3D view.
                If LayoutFin = 5 Then Exit Sub

                'Controllo dello stato della finestra quando l'utente sceglie viste diverse
                If (ThpFinCAD <> CAD_PIANTA) And (ThpFinCAD <> CAD_3D) Then
                    MessageBox.Show(GetMsg(1895), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                LayoutFin = 5
                NoRegenGr = True
                Call SistemaLayoutFin()
                Application.DoEvents()
                NoRegenGr = False

                'se try a pianta...solo pianta...gestione grafiche
                'Controllo dello stato della finestra
                If ThpFinCAD = CAD_PIANTA Then
                    ThpFinCAD = CAD_3D
                    Call TrovaEstremiReali()
                    If My.Settings.Limiti3DCalc = False Then
                        Call TrovaMaxMin(ThpFinCAD)
                        My.Settings.Limiti3DCalc = True
                    End If
                    FinX3D = PicCAD3D.Width
                    FinY3D = PicCAD3D.Height
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                    Call InizializzaVista(0)
                    Call RigeneraGrafica(False)
                    ThpFinCAD = CAD_PIANTA
                    FinX = PicCADPianta.Width
                    FinY = PicCADPianta.Height
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                    Call InizializzaVista(0)
                    Call RigeneraGrafica(False)
                End If

                'se try a vista 3d...solo 3d...gestione grafiche
                'Controllo dello stato della finestra
                If ThpFinCAD = CAD_3D Then
                    ThpFinCAD = CAD_PIANTA
                    FinX = PicCADPianta.Width
                    FinY = PicCADPianta.Height
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                    Call InizializzaVista(0)
                    Call RigeneraGrafica(False)
                    ThpFinCAD = CAD_3D
                    Call TrovaEstremiReali()
                    If My.Settings.Limiti3DCalc = False Then
                        Call TrovaMaxMin(ThpFinCAD)
                        My.Settings.Limiti3DCalc = True
                    End If
                    FinX3D = PicCAD3D.Width
                    FinY3D = PicCAD3D.Height
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                    Call InizializzaVista(0)
                    Call RigeneraGrafica(False)
                End If
                TabTree.SelectedTab = TabProgetto
        End Select
    End Sub

#End Region

#End Region

#Region "RESIZE FORM TOTALE"
    ''' <summary>
    ''' Every form resize runs the layout again so the containers follow the new client size.
    ''' </summary>
    Private Sub rito_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call SistemaLayoutFin()
    End Sub

    ''' <summary>
    ''' Places the graphics container below the ribbon and above the status bar, then splits it for
    ''' layouts 4 and 5. Other layouts keep whatever Dock the caller set.
    ''' </summary>
    Private Sub SistemaLayoutFin()
        'Dimensionamento e posizionamento ToolStripContainer1 che contiene tutte le grafiche
        ToolStripContainer1.Left = Ribbon1.Left
        ' The horizontal margins equal the ribbon's Left offset on both sides. The height removes
        ' the ribbon, twice its Top offset, the status bar and one pixel.
        ToolStripContainer1.Width = Me.ClientRectangle.Width - Ribbon1.Left * 2
        ToolStripContainer1.Top = Ribbon1.Top + Ribbon1.DisplayRectangle.Height
        ToolStripContainer1.Height = Me.ClientRectangle.Height - Ribbon1.DisplayRectangle.Height - Ribbon1.Top * 2 - BarraStato.Height - 1

        Select Case LayoutFin
            Case 4
                'Pianta - Vista 3D affiancate
                'Azzero il dock 3D
                PicCAD3DCont.Dock = DockStyle.None
                ' Docking is cleared first so the explicit bounds below take effect.
                PicCADPiantaCont.Dock = DockStyle.None

                'Pianta a sinistra
                PicCADPiantaCont.Top = 0
                PicCADPiantaCont.Left = 0
                ' The plan gets half the width plus 3 pixels and the 3D view the rest. E.g. a
                ' 1000-pixel panel gives 503 and 497, with the 3D view at Left 503.
                PicCADPiantaCont.Width = CInt(ToolStripContainer1.ContentPanel.Width / 2 + 3)
                PicCADPiantaCont.Height = ToolStripContainer1.ContentPanel.Height
                PicCADPiantaCont.BringToFront()

                'Vista 3D a destra
                PicCAD3DCont.Top = 0
                PicCAD3DCont.Left = PicCADPiantaCont.Width
                PicCAD3DCont.Width = ToolStripContainer1.ContentPanel.Width - PicCADPiantaCont.Width
                PicCAD3DCont.Height = ToolStripContainer1.ContentPanel.Height
                PicCAD3DCont.BringToFront()

            Case 5
                'Pianta - Vista 3D sovrapposte
                'Azzero il dock 3D
                PicCAD3DCont.Dock = DockStyle.None
                PicCADPiantaCont.Dock = DockStyle.None

                'Pianta in alto
                PicCADPiantaCont.Top = 0
                PicCADPiantaCont.Left = 0
                PicCADPiantaCont.Width = ToolStripContainer1.ContentPanel.Width
                ' Stacked version: the plan takes half the height plus 3 pixels, e.g. 603 of 1200.
                ' The 3D view starts at that Top with the remaining 597.
                PicCADPiantaCont.Height = CInt(ToolStripContainer1.ContentPanel.Height / 2 + 3)
                PicCADPiantaCont.BringToFront()

                'Vista 3D in basso
                PicCAD3DCont.Top = PicCADPiantaCont.Height
                PicCAD3DCont.Left = 0
                PicCAD3DCont.Width = ToolStripContainer1.ContentPanel.Width
                PicCAD3DCont.Height = ToolStripContainer1.ContentPanel.Height - PicCADPiantaCont.Height
                PicCAD3DCont.BringToFront()
        End Select

        '#######################################################################################
        'ridimensiona anche tree project control se visibile altrimenti se è fluttuante
        '#######################################################################################
        If tbProject.Visible = True Then
            Try
                ' The tree panel is sized only when tbProject's parent is named "sinistra" or
                ' "destra". Any exception is caught with no message and stops the sizing where it
                ' occurred; controls already moved keep their new place.
                If tbProject.Parent.AccessibleName = "sinistra" Or tbProject.Parent.AccessibleName = "destra" Then
                    TabTree.Dock = DockStyle.Fill
                    tbTree.Parent = TabProgetto
                    tbTree.Visible = True

                    '#############################################################################################
                    'Maggiorazione dimensioni TabTree per visualizzare Nuova interfaccia relativa allo zoom
                    If ToolStripContainer1.ContentPanel.Height - tbProject.GripRectangle.Height > 25 Then
                        ' Sizing needs more than 25 pixels left after the grip. TabTree is fixed
                        ' at 220 wide and tbTree at 212.
                        TabTree.Width = 220
                        TabTree.Height = ToolStripContainer1.ContentPanel.Height - tbProject.GripRectangle.Height - 8
                        tbTree.Top = 20
                        tbTree.Left = 0
                        tbTree.Width = 212
                        TreeProject.Left = 1
                        TreeProject.Top = tbTree.Top + tbTree.Height + 1
                        TreeProject.Height = ToolStripContainer1.ContentPanel.Height - tbProject.GripRectangle.Height - TabProgetto.Top - tbTree.Top - tbTree.Height - 12

                        'Gestione controlli strumenti zoom
                        LblStrumZoom.Width = TabTree.ClientRectangle.Width
                        BtnStrumZoomLim.Top = LblStrumZoom.Top + LblStrumZoom.Height + 2
                        BtnStrumZoomFin.Top = LblStrumZoom.Top + LblStrumZoom.Height + 2
                        BtnStrumPanDin.Top = LblStrumZoom.Top + LblStrumZoom.Height + 2

                        ' The three zoom buttons share the client width minus 15, with 2-pixel
                        ' gaps. A client width of 210 gives 65 each, at Lefts 0, 67 and 134.
                        BtnStrumZoomLim.Width = CInt((TabTree.ClientRectangle.Width - 15) / 3)
                        BtnStrumZoomFin.Width = CInt((TabTree.ClientRectangle.Width - 15) / 3)
                        BtnStrumPanDin.Width = CInt((TabTree.ClientRectangle.Width - 15) / 3)

                        BtnStrumZoomLim.Left = 0
                        BtnStrumZoomFin.Left = BtnStrumZoomLim.Left + BtnStrumZoomLim.Width + 2
                        BtnStrumPanDin.Left = BtnStrumZoomFin.Left + BtnStrumZoomFin.Width + 2

                        'Gestione controlli strumenti snap
                        LblStrumSnap.Width = TabTree.ClientRectangle.Width
                        LblStrumSnap.Top = BtnStrumZoomLim.Top + BtnStrumZoomLim.Height + 2

                        OpOsnap1.Top = LblStrumSnap.Top + LblStrumSnap.Height + 2
                        OpOsnap2.Top = LblStrumSnap.Top + LblStrumSnap.Height + 2
                        OpOsnap3.Top = LblStrumSnap.Top + LblStrumSnap.Height + 2
                        OpOsnap4.Top = LblStrumSnap.Top + LblStrumSnap.Height + 2

                        ' The snap options form two rows of four. CInt rounds halves to even, so a
                        ' client width of 210 gives the first row CInt(48.75) = 49 and the second
                        ' CInt(48.5) = 48.
                        OpOsnap1.Width = CInt((TabTree.ClientRectangle.Width - 15) / 4)
                        OpOsnap2.Width = CInt((TabTree.ClientRectangle.Width - 15) / 4)
                        OpOsnap3.Width = CInt((TabTree.ClientRectangle.Width - 15) / 4)
                        OpOsnap4.Width = CInt((TabTree.ClientRectangle.Width - 15) / 4)

                        OpOsnap1.Left = 0
                        OpOsnap2.Left = OpOsnap1.Left + OpOsnap1.Width + 2
                        OpOsnap3.Left = OpOsnap2.Left + OpOsnap2.Width + 2
                        OpOsnap4.Left = OpOsnap3.Left + OpOsnap3.Width + 2

                        OpOsnap5.Top = OpOsnap1.Top + OpOsnap1.Height + 2
                        OpOsnap6.Top = OpOsnap1.Top + OpOsnap1.Height + 2
                        OpOsnap7.Top = OpOsnap1.Top + OpOsnap1.Height + 2
                        OpOsnap8.Top = OpOsnap1.Top + OpOsnap1.Height + 2

                        OpOsnap5.Width = CInt((TabTree.ClientRectangle.Width - 16) / 4)
                        OpOsnap6.Width = CInt((TabTree.ClientRectangle.Width - 16) / 4)
                        OpOsnap7.Width = CInt((TabTree.ClientRectangle.Width - 16) / 4)
                        OpOsnap8.Width = CInt((TabTree.ClientRectangle.Width - 16) / 4)

                        OpOsnap5.Left = 0
                        OpOsnap6.Left = OpOsnap5.Left + OpOsnap5.Width + 2
                        OpOsnap7.Left = OpOsnap6.Left + OpOsnap6.Width + 2
                        OpOsnap8.Left = OpOsnap7.Left + OpOsnap7.Width + 2

                        'Gestione controlli strumenti principali
                        LblStrumPrinc.Width = TabTree.ClientRectangle.Width
                        LblStrumPrinc.Top = OpOsnap5.Top + OpOsnap5.Height + 2
                        BtnStrumReset.Top = LblStrumPrinc.Top + LblStrumPrinc.Height + 2
                        BtnStrumAnnulla.Top = LblStrumPrinc.Top + LblStrumPrinc.Height + 2

                        ' Reset and Annulla split the width minus 12 in two, e.g. 99 each for a
                        ' width of 210, placed at Lefts 0 and 101.
                        BtnStrumReset.Width = CInt((TabTree.ClientRectangle.Width - 12) / 2)
                        BtnStrumAnnulla.Width = CInt((TabTree.ClientRectangle.Width - 12) / 2)

                        BtnStrumReset.Left = 0
                        BtnStrumAnnulla.Left = BtnStrumReset.Left + BtnStrumReset.Width + 2
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
#End Region


End Class
