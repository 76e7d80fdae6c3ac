' Handles the interactive raster and layer editing commands of the main form. Each command routine
' is called once per user input with the input string, and the shared VarCmdS counter records
' which step comes next, so a command runs as a small state machine that goes back to step 1 when
' it finishes. Input is turned into world coordinates by EstraiCoordinate and then into screen
' units, so IndiceImmagine can find the clicked image. The chosen index is kept in
' LocalVarInteger(0) between calls, and picked points are kept in P1Click and P2Click. Before
' changing an image, each editing command writes an undo record through MemorizzaDatiUndoRaster,
' which can also save the bitmap to a temporary PNG through SalvaRasterUndo, and afterwards it
' redraws with RigeneraGrafica. The layer routines at the end lock or hide the layers of selected
' objects after storing every layer's visible and locked flags in one undo record.
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Raster"
    ''' <summary>
    ''' Crops an image in three steps: pick the image, pick one corner, then pick the opposite
    ''' corner. A rejected corner exits without changing VarCmdS, so the same step is asked for
    ''' again.
    ''' </summary>
    Private Sub RasterRitaglia(ByVal StriCmd As String)
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster

        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim Xcr As Single
        Dim Ycr As Single
        Dim Pt1 As Point
        Dim Pt2 As Point
        Dim ClickTmp As Double
        Dim Rimg As RasterImage

        If VarCmdS = 1 Then
            'Operazione indicazione immagine e ricava punto 1
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ' The click is converted to screen units because IndiceImmagine looks images up by
                ' screen position. A result of -1 means no image is there, and the command stays
                ' at step 1.
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID = -1 Then Exit Sub
                LocalVarInteger(0) = ImgID
                EvidenziaRaster(ImgID, BufferGraphicPianta)
                LblIstruz.Text = MsgLoader.GetMsg(435) 'Ricava il primo punto del ritaglio
                VarCmdS = 2
            End If
        ElseIf VarCmdS = 2 Then
            'Operazione ritaglio e ricava punto 1
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                P1Click = P3D
                Rimg = MemRaster.EntRasterByIndex(LocalVarInteger(0))
                ' The image spans from Origine to Origine plus its pixel size times the scale
                ' factor on each axis. For example, Origine.x 100, a width of 400 px and
                ' FattScalaX 0.5 accept x from 100 to 300.
                If (P1Click.x < Rimg.Origine.x) Or (P1Click.x > (Rimg.Origine.x + (Rimg.Bmp.Width * Rimg.FattScalaX))) Or
                   (P1Click.y < Rimg.Origine.y) Or (P1Click.y > (Rimg.Origine.y + (Rimg.Bmp.Height * Rimg.FattScalaY))) Then
                    MessageBox.Show(MsgLoader.GetMsg(1740), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                LblIstruz.Text = MsgLoader.GetMsg(834) 'Ricava il secondo punto del ritaglio
                VarCmdS = 3
            End If
        ElseIf VarCmdS = 3 Then
            'Operazione ritaglio e ricava punto 2
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                P2Click = P3D
                ' Corners closer than Teta on either axis would give a crop with no width or
                ' height. They are refused, and the second corner is asked for again.
                If Math.Abs(P1Click.x - P2Click.x) < Teta Or Math.Abs(P1Click.y - P2Click.y) < Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1741), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                ' Rimg is fetched again because locals do not survive between calls. The first
                ' corner was checked against the same image at step 2.
                Rimg = MemRaster.EntRasterByIndex(LocalVarInteger(0))
                If (P2Click.x < Rimg.Origine.x) Or (P2Click.x > (Rimg.Origine.x + (Rimg.Bmp.Width * Rimg.FattScalaX))) Or
                   (P2Click.y < Rimg.Origine.y) Or (P2Click.y > (Rimg.Origine.y + (Rimg.Bmp.Height * Rimg.FattScalaY))) Then
                    MessageBox.Show(MsgLoader.GetMsg(1740), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                'Verifica il corretto ordine del 1^ e 2^ punto
                If P1Click.x > P2Click.x Then
                    ClickTmp = P1Click.x
                    P1Click.x = P2Click.x
                    P2Click.x = ClickTmp
                End If
                If P1Click.y < P2Click.y Then
                    ClickTmp = P1Click.y
                    P1Click.y = P2Click.y
                    P2Click.y = ClickTmp
                End If
                'Ricava i punti in Pixel da ritagliare
                Pt1.X = (P1Click.x - Rimg.Origine.x) / Rimg.FattScalaX
                ' Pixel rows grow downward while world y grows upward, so y is flipped against the
                ' bitmap height. With Origine (100,200), scale 0.5, height 400 and P1Click
                ' (110,350), Pt1 becomes (20, 400 - 300 = 100).
                Pt1.Y = Rimg.Bmp.Height - ((P1Click.y - Rimg.Origine.y) / Rimg.FattScalaY)
                Pt2.X = (P2Click.x - Rimg.Origine.x) / Rimg.FattScalaX
                Pt2.Y = Rimg.Bmp.Height - ((P2Click.y - Rimg.Origine.y) / Rimg.FattScalaY)

                Cursor.Current = Cursors.WaitCursor
                'Copia i dati nel File di Undo
                MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 15)
                'Ritaglia immagine
                Dim ClassRaster As New CalcRaster
                ' Transparency is switched off and the alpha channel is removed using the
                ' transparent colour before cropping, so the edited bitmap is stored without
                ' transparency.
                If Rimg.TraspON Then
                    Rimg.TraspON = False
                    ClassRaster.RemoveAlphaChannel(Rimg.Bmp, Rimg.TraspColor)
                End If
                ClassRaster.RitagliaImmagine(Rimg.Bmp, Pt1, Pt2, PicCADPianta.BackColor)
                ClassRaster = Nothing
                ' The new origin is the crop's left x and lower y, because the bounds test treats
                ' Origine as the lower-left corner of the image.
                Rimg.Origine.x = P1Click.x
                Rimg.Origine.y = P2Click.y
                AggiornaAutoGestioneProgetto()
                RigeneraGrafica(False)       'Corregge eventuali immagini sozze
                Cursor.Current = Cursors.Default
                LblIstruz.Text = MsgLoader.GetMsg(1266) 'Indica immagine da ritagliare 
                ' The command returns to step 1 with an empty default, so another image can be
                ' cropped straight away.
                VarCmdS = 1
                VarCmdOpDef = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resizes an image by a percentage in two steps: pick the image, then type the percentage. The
    ''' default of 50 is put in VarCmdOpDef, matching the braces in the prompt.
    ''' </summary>
    Private Sub RasterRidimensiona(ByVal StriCmd As String)
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster

        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim Xcr As Single
        Dim Ycr As Single
        Dim FattRidim As Double             'Valore % di ridimensionamento

        If VarCmdS = 1 Then
            'Operazione indicazione immagine e ridimensiona
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID = -1 Then Exit Sub
                LocalVarInteger(0) = ImgID
                EvidenziaRaster(ImgID, BufferGraphicPianta)
                LblIstruz.Text = MsgLoader.GetMsg(1742) & " {50}% / [75]% / [25]%" 'Indica valore % di ridimensionamento
                VarCmdS = 2
                VarCmdOpDef = "50"
            End If
        ElseIf VarCmdS = 2 Then
            'Operazione ridimensiona
            EstraiCoordinate(StriCmd, P3D, Cmd, FattRidim)
            ' The typed percentage becomes a ratio, so 75 becomes 0.75. A value of 0 or less,
            ' including the 0 that FattRidim starts with if nothing is read, is refused, and step
            ' 2 repeats.
            FattRidim = FattRidim / 100
            If FattRidim <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1743), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            'Copia i dati nel File di Undo
            MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 15)

            Dim Rimg As RasterImage = MemRaster.EntRasterByIndex(LocalVarInteger(0))
            'Ridimensiona immagine
            Dim ClassRaster As New CalcRaster
            ' Transparency is dropped before resizing, as in the crop command.
            If Rimg.TraspON Then
                Rimg.TraspON = False
                ClassRaster.RemoveAlphaChannel(Rimg.Bmp, Rimg.TraspColor)
            End If
            ClassRaster.RidimensionaImmagine(Rimg.Bmp, FattRidim, PicCADPianta.BackColor)
            ClassRaster = Nothing
            ' Dividing the scale by the ratio keeps the world size whenever the pixel size changes
            ' by that ratio. For example, 800 px at 0.25 spans 200 units, and 400 px at 0.25 / 0.5
            ' = 0.5 still spans 200.
            Rimg.FattScalaX /= FattRidim
            Rimg.FattScalaY /= FattRidim
            AggiornaAutoGestioneProgetto()
            RigeneraGrafica(False)       'Corregge eventuali immagini sozze
            Cursor.Current = Cursors.Default
            LblIstruz.Text = MsgLoader.GetMsg(1267) 'Indica immagine da ridimensionare
            VarCmdS = 1
            VarCmdOpDef = ""
        End If
    End Sub
    ''' <summary>
    ''' Rotates an image about a picked point in three steps: pick the image, pick the pivot (stored
    ''' in P1Click), then give an angle or a second point.
    ''' </summary>
    Private Sub RasterRuota(ByVal StriCmd As String)
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster

        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim Xcr As Single
        Dim Ycr As Single
        Dim NewOriginX As Integer
        Dim NewOriginY As Integer
        Dim IncX As Double
        Dim IncY As Double
        Dim AnglPt As Double
        Dim Dist As Double
        Dim AnglImg As Double
        Dim Rimg As RasterImage

        If VarCmdS = 1 Then
            'Operazione ricava punto di rotazione
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID <> -1 Then
                    Rimg = MemRaster.EntRasterByIndex(ImgID)
                    'Verifica che immagine sia proporzionale
                    If Rimg.FattScalaX = Rimg.FattScalaY Then
                        LocalVarInteger(0) = ImgID
                        EvidenziaRaster(ImgID, BufferGraphicPianta)
                        LblIstruz.Text = MsgLoader.GetMsg(1745) 'Indica punto per angolo rotazione
                        VarCmdOpDef = ""
                        VarCmdS = 2
                    Else
                        If MessageBox.Show(MsgLoader.GetMsg(1744), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
                        LocalVarInteger(0) = ImgID
                        EvidenziaRaster(ImgID, BufferGraphicPianta)
                        LblIstruz.Text = MsgLoader.GetMsg(1745) 'Indica punto per angolo rotazione
                        VarCmdOpDef = ""
                        VarCmdS = 2
                    End If
                End If
            End If
        ElseIf VarCmdS = 2 Then
            'Operazione ricava primo punto rotazione
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                P1Click = P3D
                LblIstruz.Text = MsgLoader.GetMsg(1746) 'Indica angolo di rotazione immagine
                VarCmdOpDef = ""
                VarCmdS = 3
            End If
        ElseIf VarCmdS = 3 Then
            'Operazione ruota immagine
            If Not EstraiCoordinate(StriCmd, P3D, Cmd, AnglImg) Then Exit Sub
            ' When Cmd is 0, the picked point is passed to ControlloDirezione together with the
            ' pivot before it is used.
            If Cmd = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P3D.x, P3D.y, P3D.z, 0)
            ' An angle of 0 is taken to mean no angle was typed, so the direction from the pivot
            ' to the picked point supplies it through Azimut; a typed 0 is handled the same way. A
            ' non-zero angle is converted to radians by UAngToRad.
            If AnglImg = 0 Then
                'Acquisisce punto invece che angolo
                IncX = P3D.x - P1Click.x
                IncY = P3D.y - P1Click.y
                ' If both offsets are under Teta, the point lies on the pivot and gives no
                ' direction, so the step is asked for again.
                If Math.Abs(IncX) < Teta And Math.Abs(IncY) < Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1747), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                fCAD.Azimut(IncX, IncY, AnglImg)
            Else
                AnglImg = UAngToRad(AnglImg)
            End If
            Cursor.Current = Cursors.WaitCursor

            'Copia i dati nel File di Undo
            MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 22)

            ' The undo record uses code 22, the same code as the flip command, and saves the
            ' bitmap as it was before rotation.
            Rimg = MemRaster.EntRasterByIndex(LocalVarInteger(0))
            'Ruota immagine (eventuale sfondo trasparente perso)
            Dim ClassRaster As New CalcRaster
            If Rimg.TraspON Then
                Rimg.TraspON = False
                ClassRaster.RemoveAlphaChannel(Rimg.Bmp, Rimg.TraspColor)
            End If
            ' RuotaImmagine returns a pixel offset through NewOriginX and NewOriginY. That offset
            ' is scaled and taken off the new origin below.
            ClassRaster.RuotaImmagine(Rimg.Bmp, AnglImg, PicCADPianta.BackColor, NewOriginX, NewOriginY)
            ClassRaster = Nothing
            'Calcola (e aggiorna) nuova posizione origine
            IncX = Rimg.Origine.x - P1Click.x
            IncY = Rimg.Origine.y - P1Click.y
            fCAD.Azimut(IncX, IncY, AnglPt)
            Dist = Math.Sqrt(IncX * IncX + IncY * IncY)
            AnglPt = AnglPt + AnglImg
            ' Only one full turn is removed above 2π, which is enough here because sine and cosine
            ' give the same point either way.
            If AnglPt > 2 * Math.PI Then AnglPt = AnglPt - 2 * Math.PI
            ' The rebuild treats the bearing as x = Dist·sin and y = Dist·cos. With pivot (0,0),
            ' origin (0,10) and a quarter turn, the bearing goes from 0 to π/2 and the origin
            ' moves to (10,0), minus the scaled offset.
            Rimg.Origine.x = P1Click.x + Dist * Math.Sin(AnglPt) - (NewOriginX * Rimg.FattScalaX)
            Rimg.Origine.y = P1Click.y + Dist * Math.Cos(AnglPt) - (NewOriginY * Rimg.FattScalaY)
            AggiornaAutoGestioneProgetto()
            RigeneraGrafica(False)       'Corregge eventuali immagini sozze
            Cursor.Current = Cursors.Default
            LblIstruz.Text = MsgLoader.GetMsg(1265) 'Indica immagine da ruotare
            VarCmdS = 1
            VarCmdOpDef = ""
        End If
    End Sub
    ''' <summary>
    ''' Moves an image by the vector between two picked points: pick the image, then the base point,
    ''' then the target point.
    ''' </summary>
    Private Sub RasterSposta(ByVal StriCmd As String)
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster

        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim Xcr As Single
        Dim Ycr As Single

        If VarCmdS = 1 Then
            'Operazione indicazione immagine e ricava punto spostamento
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID = -1 Then Exit Sub
                LocalVarInteger(0) = ImgID
                EvidenziaRaster(ImgID, BufferGraphicPianta)
                LblIstruz.Text = MsgLoader.GetMsg(1524) 'Indica punto di spostamento immagine
                VarCmdOpDef = ""
                VarCmdS = 2
            End If
        ElseIf VarCmdS = 2 Then
            'Operazione ricava punto 1
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                P1Click = P3D
                LblIstruz.Text = MsgLoader.GetMsg(1525) 'Indica nuova posizione immagine
                VarCmdOpDef = ""
                VarCmdS = 3
            End If
        ElseIf VarCmdS = 3 Then
            'Operazione sposta immagine e ricava punto 2
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                If Cmd = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P3D.x, P3D.y, P3D.z, 0)
                ' P2Click minus P1Click is the displacement; going from (5,5) to (8,1) shifts the
                ' origin by (3,-4).
                P2Click = P3D
                'Copia i dati nel File di Undo
                MemorizzaDatiUndoRaster(LocalVarInteger(0), False, 14)
                ' The undo record keeps the old origin. No bitmap is saved (SiSalva is False)
                ' because a move leaves the pixels unchanged.
                Dim Rimg As RasterImage = MemRaster.EntRasterByIndex(LocalVarInteger(0))
                Rimg.Origine.x = Rimg.Origine.x + P2Click.x - P1Click.x
                Rimg.Origine.y = Rimg.Origine.y + P2Click.y - P1Click.y
                RigeneraGrafica(False)       'Corregge eventuali immagini sozze
                LblIstruz.Text = MsgLoader.GetMsg(1264)
                VarCmdS = 1
                VarCmdOpDef = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Edits an image's file, layer, origin and scale through the options form in a single step.
    ''' The image index is stored in PubInteger(0) before the form opens.
    ''' </summary>
    Private Sub RasterProprieta(ByVal StriCmd As String)
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster

        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim Xcr As Single
        Dim Ycr As Single
        Dim Rimg As RasterImage

        If VarCmdS = 1 Then
            'Operazione modifica proprieta' immagine
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID = -1 Then Exit Sub
                LocalVarInteger(0) = ImgID
                EvidenziaRaster(ImgID, BufferGraphicPianta)
                PubInteger(0) = LocalVarInteger(0)
                'Invoca form opzioni di calcolo
                If OpzioniDiCalcolo(2, MsgLoader.GetMsg(1748), MsgLoader.GetMsg(1749), 0, Nothing) Then
                    ' Val reads only a dot as a decimal separator, so commas are replaced first:
                    ' "1,5" would give 1, while "1.5" gives 1.5. Scales of 0 or less are refused
                    ' before any undo record is written, and the form is closed and disposed on
                    ' both paths.
                    If (Val(frm_OpCalc.txt_ras_scalaX.Text.Replace(",", ".")) <= 0) Or (Val(frm_OpCalc.txt_ras_scalaY.Text.Replace(",", ".")) <= 0) Then
                        MessageBox.Show(MsgLoader.GetMsg(1750), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        frm_OpCalc.Close()
                        frm_OpCalc.Dispose()
                        Exit Sub
                    End If

                    'Copia i dati nel File di Undo
                    MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 53)

                    Rimg = MemRaster.EntRasterByIndex(LocalVarInteger(0))

                    Cursor.Current = Cursors.WaitCursor
                    'Imposta nuovi valori
                    Rimg.FileRaster = frm_OpCalc.lbl_file_img.Text
                    Rimg.Layer = LayerByName(frm_OpCalc.lbl_layer_ras.Text, False)
                    Rimg.Origine.x = Val(frm_OpCalc.txt_ras_orig_x.Text.Replace(",", "."))
                    Rimg.Origine.y = Val(frm_OpCalc.txt_ras_orig_y.Text.Replace(",", "."))
                    Rimg.FattScalaX = Val(frm_OpCalc.txt_ras_scalaX.Text.Replace(",", "."))
                    Rimg.FattScalaY = Val(frm_OpCalc.txt_ras_scalaY.Text.Replace(",", "."))
                    Rimg.TraspON = False
                    Rimg.PaletteByLayer = False
                    frm_OpCalc.Close()
                    frm_OpCalc.Dispose()
                    RigeneraGrafica(False)       'Corregge eventuali immagini sozze
                    AggiornaAutoGestioneProgetto()
                    Cursor.Current = Cursors.Default
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Project state and graphics are refreshed only when the GIS import reports success.
    ''' </summary>
    Private Sub ImportaRasterGIS()
        Dim InOut As New InOutData
        If InOut.ImportaFileRasterGIS() Then
            AggiornaAutoGestioneProgetto()
            RigeneraGrafica(False)
        End If
    End Sub

    ''' <summary>
    ''' Moves the clicked image in the drawing order according to Ordine. No undo record is written
    ''' and VarCmdS stays at 1, so each further click repeats the command.
    ''' </summary>
    Private Sub RasterCambiaOrdine(ByVal StriCmd As String, ByVal Ordine As Short)
        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim Xcr As Single
        Dim Ycr As Single

        If VarCmdS = 1 Then
            'Operazione cambia ordine immagine
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID = -1 Then Exit Sub
                Dim ClassRast As New CalcRaster
                ClassRast.CambiaOrdineRaster(ImgID, Ordine)
                RigeneraGrafica(False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Flips the clicked image with a single click and stays at step 1, ready for the next image.
    ''' </summary>
    Private Sub RasterFlip(ByVal StriCmd As String, ByVal Tipo As Short)
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster

        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim Xcr As Single
        Dim Ycr As Single
        Dim Rimg As RasterImage

        If VarCmdS = 1 Then
            'Operazione flip immagini
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID = -1 Then Exit Sub
                LocalVarInteger(0) = ImgID
                EvidenziaRaster(ImgID, BufferGraphicPianta)
                Cursor.Current = Cursors.WaitCursor

                'Copia i dati nel File di Undo
                MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 22)

                ' Rimg is read after the undo record is written, so the PNG saved for undo holds
                ' the bitmap as it was before the flip.
                Rimg = MemRaster.EntRasterByIndex(ImgID)

                ' Tipo 1 flips horizontally and 2 vertically. Any other value still writes an undo
                ' record but leaves the bitmap as it is. The size does not change, so Origine
                ' stays valid. libgdiplus ignores a flip in place of a bitmap already drawn, so
                ' a copy is flipped and takes its place.
                Dim BmpOld As Bitmap = Rimg.Bmp
                Rimg.Bmp = CType(BmpOld.Clone, Bitmap)
                BmpOld.Dispose()
                Select Case Tipo
                    Case 1
                        Rimg.Bmp.RotateFlip(RotateFlipType.RotateNoneFlipX)
                    Case 2
                        Rimg.Bmp.RotateFlip(RotateFlipType.RotateNoneFlipY)
                End Select
                RigeneraGrafica(False)       'Corregge eventuali immagini sozze
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub
    ''' <summary>
    ''' Merges two images in two steps. The first index stays in LocalVarInteger(0) between calls,
    ''' while the second is held only for the call that uses it.
    ''' </summary>
    Private Sub RasterUnisci(ByVal StriCmd As String)
        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim ImgID2 As Short
        Dim Xcr As Single
        Dim Ycr As Single

        If VarCmdS = 1 Then
            'Operazione indicazione immagine e ricava punto 1
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID = -1 Then Exit Sub
                LocalVarInteger(0) = ImgID
                EvidenziaRaster(ImgID, BufferGraphicPianta)
                LblIstruz.Text = MsgLoader.GetMsg(1751)
                VarCmdS = 2
            End If
        ElseIf VarCmdS = 2 Then
            'Indica immagine da unire
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID2 = IndiceImmagine(Xcr, Ycr)
                If ImgID2 = -1 Then Exit Sub
                EvidenziaRaster(ImgID2, BufferGraphicPianta)
                Cursor.Current = Cursors.WaitCursor

                'Copia i dati nel File di Undo
                MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 138)

                ' Only the first image's data and bitmap go into the undo record. UnisciImmagini
                ' receives both indices and the plan background colour.
                Dim ClassRaster As New CalcRaster
                ClassRaster.UnisciImmagini(LocalVarInteger(0), ImgID2, PicCADPianta.BackColor)

                AggiornaAutoGestioneProgetto()
                RigeneraGrafica(False)       'Corregge eventuali immagini sozze
                Cursor.Current = Cursors.Default
                LblIstruz.Text = MsgLoader.GetMsg(1280) 'Indica immagine da unire
                VarCmdS = 1
                VarCmdOpDef = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one undo record for an image: a command code, ThpFinCAD, the index, origin, scales,
    ''' layer, palette and transparency flags, the transparent colour as ARGB and the file name. An
    ''' Int16 flag comes last and tells whether a saved PNG path follows; whatever reads this record
    ''' must take the fields in the same order.
    ''' </summary>
    Private Sub MemorizzaDatiUndoRaster(ByVal idImg As Integer, ByVal SiSalva As Boolean, ByVal CodeUndo As Short)
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster

        Dim Rimg As RasterImage = MemRaster.EntRasterByIndex(idImg)
        'Memorizza i dati nel File di Undo
        ReindirFileUndo()
        ' Every undo writer in this file calls ReindirFileUndo before writing to MemUndo and
        ' closes MemUndo once its record is complete.
        MemUndo.Write(CodeUndo)
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(idImg)
        MemUndo.Write(Rimg.Origine.x)
        MemUndo.Write(Rimg.Origine.y)
        MemUndo.Write(Rimg.FattScalaX)
        MemUndo.Write(Rimg.FattScalaY)
        MemUndo.Write(Rimg.Layer)
        MemUndo.Write(Rimg.PaletteByLayer)
        MemUndo.Write(Rimg.TraspON)
        MemUndo.Write(Rimg.TraspColor.ToArgb)
        MemUndo.Write(Rimg.FileRaster)
        ' SalvaRasterUndo takes the image from LocalVarInteger(0), not from idImg. Every caller
        ' here passes LocalVarInteger(0), so both refer to the same image.
        If SiSalva Then
            MemUndo.Write(Convert.ToInt16(1))
            'Salva immagine
            SalvaRasterUndo()
        Else
            MemUndo.Write(Convert.ToInt16(0))
        End If
        MemUndo.Close()
    End Sub
    ''' <summary>
    ''' Saves the current bitmap of the image in LocalVarInteger(0) as a PNG under ThpTempDir, then
    ''' writes its path right after the flag written by the caller.
    ''' </summary>
    Private Sub SalvaRasterUndo()
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster
        Dim viswork As Short

        Try
            Dim ImgShort As RasterImage = MemRaster.EntRasterByIndex(LocalVarInteger(0))
            ' If all 2000 names already exist, no path is written after the flag of 1. If the save
            ' throws, the flag is set back to 0.
            For viswork = 1 To 2000
                ' Names join "pngtemp", the index and a counter from 1 to 2000 with no separator,
                ' so image 1 try 12 and image 11 try 2 both give pngtemp112.png. The File.Exists
                ' test takes the first free name, so no existing file is overwritten.
                If Not (File.Exists(IO.Path.Combine(ThpTempDir, "pngtemp" & LocalVarInteger(0).ToString.Trim & viswork.ToString.Trim & ".png"))) Then
                    ImgShort.Bmp.Save(IO.Path.Combine(ThpTempDir, "pngtemp" & LocalVarInteger(0).ToString.Trim & viswork.ToString.Trim & ".png"), System.Drawing.Imaging.ImageFormat.Png)
                    MemUndo.Write(IO.Path.Combine(ThpTempDir, "pngtemp" & LocalVarInteger(0).ToString.Trim & viswork.ToString.Trim & ".png"))
                    Exit For
                End If
            Next viswork
        Catch ex As Exception
            'Nessun percorso scritto: riporta a 0 il flag appena scritto
            MemUndo.Seek(-2, SeekOrigin.Current)
            ' Seek(-2) steps back over the two-byte Int16 flag. This lands on the flag only while
            ' nothing else is written between the flag and the save.
            MemUndo.Write(Convert.ToInt16(0))
            MessageBox.Show(MsgLoader.GetMsg(1752) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'Errore durante il salvataggio dell'immagine
        End Try
    End Sub

    'Vettorizza immagini
    Private Sub VettorizzaRaster(ByVal StriCmd As String)
        ' Converts a black-and-white image into drawing entities. After the image is picked and
        ' the options form is confirmed, VettorizzaImmagine adds the entities on the chosen layer
        ' at Elevazione.
        Dim MemRaster As CubeEntRaster = getActiveDocument.GetEntRaster

        Dim P3D As co3d
        Dim Cmd As Short                    'Verifica se il punto e' stato ricavato 
        Dim ImgID As Short
        Dim Xcr As Single
        Dim Ycr As Single
        Dim LastID As Integer

        If VarCmdS = 1 Then
            'Operazione seleziona immagine
            If EstraiCoordinate(StriCmd, P3D, Cmd) Then
                Xcr = RealToScreenX(P3D.x)
                Ycr = RealToScreenY(P3D.y)
                ImgID = IndiceImmagine(Xcr, Ycr)
                If ImgID = -1 Then Exit Sub
                EvidenziaRaster(ImgID, BufferGraphicPianta)

                Dim Rimg As RasterImage = MemRaster.EntRasterByIndex(ImgID)
                ' Only 1-bit indexed bitmaps are accepted; any other pixel format stops here,
                ' before an undo record is written.
                If Rimg.Bmp.PixelFormat <> Imaging.PixelFormat.Format1bppIndexed Then
                    MessageBox.Show(MsgLoader.GetMsg(1756), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation) 'L'immagine selezionata non e' bianco/nero
                    Exit Sub
                End If

                Dim ClassVett As New ras_vect
                'Memorizza i dati nel File di Undo
                LastID = getActiveDocument.GetEntDisPianta.GetCount
                ReindirFileUndo()
                MemUndo.Write(Convert.ToInt16(129))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(LastID)
                MemUndo.Close()

                'Invoca form opzioni di calcolo
                If OpzioniDiCalcolo(14, MsgLoader.GetMsg(1753), MsgLoader.GetMsg(1754) & vbCrLf & MsgLoader.GetMsg(1755), 0, Nothing) Then
                    'Converte immagine
                    Dim layerid As Short = LayerByName(frm_OpCalc.lbl_layer_vettras.Text, True)
                    Dim LinPoly As Boolean
                    If frm_OpCalc.op_poli_rasvett.Checked Then LinPoly = True Else LinPoly = False
                    ' The approximation is the typed value divided by 10, so 5 gives 0.5. Here Val
                    ' receives the text without its commas being replaced.
                    Dim Approssim As Single = Val(frm_OpCalc.txt_aprox_rasvett.Text) / 10
                    frm_OpCalc.Close()
                    frm_OpCalc.Dispose()
                    ClassVett.VettorizzaImmagine(ImgID, Approssim, LinPoly, layerid, Elevazione)
                End If
                ClassVett = Nothing
                RigeneraGrafica(False)
            End If
        End If
    End Sub
#End Region

#Region "Blocco/Accendi/Spegni Layer Selezionati"
    ''' <summary>
    ''' Writes undo code 20, followed by the layer count and then the visible and locked flags of
    ''' every layer, each preceded by its layer id counted from 1.
    ''' </summary>
    Private Sub MemUndoPropLayer()
        Dim MemLayers As CubeLayers = getActiveDocument.GetLayers

        Dim LayerCount As Integer
        Dim VarInteger As Integer 'Puntatore di uso generico

        'Memorizza i dati dei Layer nel File di Undo
        ReindirFileUndo()
        MemUndo.Write(Convert.ToInt16(20))
        MemUndo.Write(ThpFinCAD)
        'N.B.: Salta lo spazio del numero di Layer, successivamente lo aggiorna
        MemUndo.Seek(4, SeekOrigin.Current)
        ' Four bytes are skipped for the count, which is known only after the loop. The write-back
        ' at offset 4 lands in that slot only if the code and ThpFinCAD together take 4 bytes, so
        ' any change to this header means changing both Seek calls.
        LayerCount = 0

        ' LayerCount ends equal to GetCount, since every layer from 1 upward is written.
        For VarInteger = 1 To MemLayers.GetCount
            LayerCount = LayerCount + 1

            MemUndo.Write(VarInteger)            'ID del Layer
            Dim Lay As Layer = MemLayers.LayerByIndex(VarInteger)
            MemUndo.Write(Lay.visibile)       'Visibile
            MemUndo.Write(Lay.bloccato)        'Bloccato
        Next VarInteger
        'Aggiorna in memoria il numero di Layer
        MemUndo.Seek(4, SeekOrigin.Begin)
        MemUndo.Write(LayerCount)
        MemUndo.Close()
    End Sub
    ''' <summary>
    ''' Locks the layers of every selected plan entity and topographic point. Step 1 passes input to
    ''' SelezioneGenerale, and pressing Enter (message 601) at step 2 applies the change.
    ''' </summary>
    Private Sub BloccaLayerSelezionati(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim cdoc As CubeDocument = getActiveDocument()

        Dim MemLayers As CubeLayers = cdoc.GetLayers
        Dim MemPtopog As CubePuntiTopo = cdoc.GetPuntiTopo

        Dim VarInteger As Integer 'Puntatore di uso generico

        If VarCmdS = 1 Then
            'Richiama funzione selezione generale
            SelezioneGenerale(StriCmd)
            Exit Sub
        End If
        If VarCmdS = 2 And (StriCmd = MsgLoader.GetMsg(601)) Then 'Modalita' generale e comandi dopo che si e' dato Invio
            ' With nothing selected, the user is told and the command drops back to step 1 so a
            ' selection can be made.
            If SelezioneAttiva(3) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS -= 1
                Exit Sub
            End If
            VarCmdS = 2

            'MemUndo PropLayer
            MemUndoPropLayer()
            'Blocco Oggetti Grafici
            For VarInteger = 1 To entGrafiche.GetCount

                ' Several selected objects on one layer simply lock that layer again. Each
                ' object's selection is cleared as it is handled.
                Dim GrDisPianta As Disegno = entGrafiche.EntDisPiantaByIndex(VarInteger)
                If GrDisPianta.Sel Then
                    Dim LayT As Layer = MemLayers.LayerByIndex(GrDisPianta.Layer)
                    LayT.bloccato = True
                    GrDisPianta.Sel = False
                End If
            Next VarInteger
            'Blocco Punti Topografici
            For VarInteger = 1 To MemPtopog.GetCount

                Dim PvertGeo As CubeDoc.CubePuntoTopo = MemPtopog.PointByIndex(VarInteger)
                If PvertGeo.Sel Then
                    Dim LayT As Layer = MemLayers.LayerByIndex(PvertGeo.Layer)
                    LayT.bloccato = True
                    PvertGeo.Sel = False
                End If
            Next VarInteger

            ' PopolaListaLayer and RigeneraGrafica run only after all flags are set, and then the
            ' command returns to step 1.
            PopolaListaLayer()
            RigeneraGrafica(False)
            VarCmdS = 1
        End If
    End Sub
    ''' <summary>
    ''' Hides the layers of selected objects using the same steps, undo record and selection
    ''' handling as BloccaLayerSelezionati, but sets visibile to False instead of setting bloccato
    ''' to True.
    ''' </summary>
    Private Sub SpegniLayerSelezionati(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim cdoc As CubeDocument = getActiveDocument()

        Dim MemLayers As CubeLayers = cdoc.GetLayers
        Dim MemPtopog As CubePuntiTopo = cdoc.GetPuntiTopo

        Dim VarInteger As Integer 'Puntatore di uso generico

        If VarCmdS = 1 Then
            'Richiama funzione selezione generale
            SelezioneGenerale(StriCmd)
            Exit Sub
        End If
        If VarCmdS = 2 And (StriCmd = MsgLoader.GetMsg(601)) Then
            'Modalita' generale e comandi dopo che si e' dato Invio
            If SelezioneAttiva(3) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS -= 1
                Exit Sub
            End If
            VarCmdS = 2

            'MemUndo PropLayer
            MemUndoPropLayer()
            'Spegnimento Oggetti Grafici
            For VarInteger = 1 To entGrafiche.GetCount

                Dim GrDisPianta As Disegno = entGrafiche.EntDisPiantaByIndex(VarInteger)
                ' Only the layer flag changes; the objects stay in the document, and the old flag
                ' is kept in the undo record written above.
                If GrDisPianta.Sel Then
                    Dim LayT As Layer = MemLayers.LayerByIndex(GrDisPianta.Layer)
                    LayT.visibile = False
                    GrDisPianta.Sel = False
                End If
            Next VarInteger
            'Spegnimento Punti Topografici
            For VarInteger = 1 To MemPtopog.GetCount

                Dim PvertGeo As CubeDoc.CubePuntoTopo = MemPtopog.PointByIndex(VarInteger)
                If PvertGeo.Sel Then
                    Dim LayT As Layer = MemLayers.LayerByIndex(PvertGeo.Layer)
                    LayT.visibile = False
                    PvertGeo.Sel = False
                End If
            Next VarInteger

            PopolaListaLayer()
            RigeneraGrafica(False)
            VarCmdS = 1
        End If
    End Sub
#End Region

End Class
