' Handles several command-driven actions of the main form: exporting the plan or 3D view to an
' image file at a width the user types, periodic autosave to a backup path, sending selected
' entities or a picked raster through CAD_DDE, importing DEM files and extracting a DTM from a
' closed polyline, and picking topographic points or CAD entities. The multi-step handlers share
' the form-level step counter VarCmdS, advancing or resetting it as each command string arrives,
' while LblIstruz and VarCmdOpDef set the next prompt and default answer. ThpFinCAD chooses
' between plan (CAD_PIANTA), 3D (CAD_3D) and photo (CAD_FOTO) behaviour throughout. Picking turns
' a typed or clicked position into screen coordinates, searches points before entities where both
' apply, extends a hit to its whole block, clears selection when ShiftPress is set, and on a miss
' stores P1Click and raises SelFin.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


#Region "Variabili Private 3D"

#End Region
#Region "bitmap"


    ''' <summary>
    ''' Renders the current view off screen at a new width, keeps the old aspect ratio, saves it in
    ''' the format chosen in the dialog, then rebuilds the on-screen view. The plan and 3D branches
    ''' follow the same steps with their own size, extent, scale and buffer fields.
    ''' </summary>
    Private Sub EsportaBitMap()
        Dim FattoreImg As Single
        Dim nuovaX As Integer
        Dim StriError As String

        ' Val reads only the leading numeric part of the reply, so "1500px" gives 1500, while an
        ' empty reply from Cancel or text starting with a letter gives 0. The result is clamped to
        ' the Integer range before Convert.ToInt32, so a huge number becomes Integer.MaxValue and
        ' is then rejected by the range check, not by an overflow.
        nuovaX = Convert.ToInt32(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, _
                        Val(InputBox(MsgLoader.GetMsg(1401), MsgLoader.GetMsg(1402), _
                        FinX.ToString.Trim)))))

        ' A width of 0 stands for cancel or unreadable input and ends the export without any
        ' message.
        If nuovaX = 0 Then
            Exit Sub
        End If

        ' Only widths from 100 to 32000 pixels are accepted; anything outside gets a warning and
        ' the export stops.
        If nuovaX < 100 Or nuovaX > 32000 Then
            MessageBox.Show(MsgLoader.GetMsg(1403), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If ThpFinCAD = CAD_PIANTA Then

            ' Leaves before the ratio below would divide by a zero width.
            If FinX = 0 Then
                Exit Sub
            End If

            ' The height follows the width through the old ratio; for example, 800 x 600 gives
            ' 0.75, so a new width of 2000 gives a height of 1500.
            FattoreImg = FinY / FinX

            FinX = nuovaX
            FinY = FinX * FattoreImg

            ' Fit rule: each axis ratio leaves a 10-pixel margin, and the smaller ratio becomes
            ' the scale, so the whole drawing extent fits. For example, 2000 x 1500 pixels over an
            ' extent of 400 x 100 gives 1990/400 = 4.975 against 1490/100 = 14.9, so the Else
            ' branch sets 4.975.
            If ((FinX - 10) / (MaxX - MinX)) >= ((FinY - 10) / (MaxY - MinY)) Then

                FattScreen = (FinY - 10) / (MaxY - MinY)
            Else
                FattScreen = (FinX - 10) / (MaxX - MinX)
            End If

            Try
                ' The control's Graphics only supplies the resolution for the new bitmap and is
                ' disposed at once. The bitmap replaces the shared plan buffer that the drawing
                ' code uses.
                Using grafControllo As Graphics = PicCADPianta.CreateGraphics
                    BufferBitmapPianta = New Bitmap(FinX, FinY, grafControllo)
                End Using

                ' From here on the shared plan Graphics draws into the export-size bitmap, so
                ' DisegnaGrafica fills the image that gets saved.
                BufferGraphicPianta = Graphics.FromImage(BufferBitmapPianta)
                SetGDIPerformance(BufferGraphicPianta, 1)

                BufferGraphicPianta.Clear(PicCADPianta.BackColor)
                DisegnaGrafica(BufferGraphicPianta, False, True)

                Using sdg As New SaveFileDialog
                    sdg.FileName = ""
                    sdg.Filter = MsgLoader.GetMsg(1404) + " (*.bmp)|*.bmp|" + _
                            MsgLoader.GetMsg(1405) + " (*.gif)|*.gif|" + _
                            MsgLoader.GetMsg(1406) + " (*.exif)|*.exif|" + _
                            MsgLoader.GetMsg(1407) + " (*.jpg)|*.jpg|" + _
                            MsgLoader.GetMsg(1408) + " (*.png)|*.png|" + _
                            MsgLoader.GetMsg(1409) + " (*.tif)|*.tif"
                    ' FilterIndex counts from 1, and a 0 here opens on the first filter. The Case
                    ' values 1 to 6 match the order of the six pairs in the filter string.
                    sdg.FilterIndex = 0
                    If sdg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        StriError = sdg.FileName
                        ' An extension is appended only when the lowercased name lacks the one for
                        ' the chosen format. For example, "Rilievo.PNG" with filter 5 is kept as
                        ' typed, while "rilievo.jpeg" with filter 4 becomes "rilievo.jpeg.jpg".
                        Select Case sdg.FilterIndex
                            Case 1
                                If Not StriError.ToLower.EndsWith(".bmp") Then
                                    StriError = StriError & ".bmp"
                                End If
                                BufferBitmapPianta.Save(StriError, ImageFormat.Bmp)
                            Case 2
                                If Not StriError.ToLower.EndsWith(".gif") Then
                                    StriError = StriError & ".gif"
                                End If
                                BufferBitmapPianta.Save(StriError, ImageFormat.Gif)
                            Case 3
                                If Not StriError.ToLower.EndsWith(".exif") Then
                                    StriError = StriError & ".exif"
                                End If
                                BufferBitmapPianta.Save(StriError, ImageFormat.Exif)
                            Case 4
                                If Not StriError.ToLower.EndsWith(".jpg") Then
                                    StriError = StriError & ".jpg"
                                End If
                                BufferBitmapPianta.Save(StriError, ImageFormat.Jpeg)
                            Case 5
                                If Not StriError.ToLower.EndsWith(".png") Then
                                    StriError = StriError & ".png"
                                End If
                                BufferBitmapPianta.Save(StriError, ImageFormat.Png)
                            Case 6
                                If Not StriError.ToLower.EndsWith(".tif") Then
                                    StriError = StriError & ".tif"
                                End If
                                BufferBitmapPianta.Save(StriError, ImageFormat.Tiff)
                        End Select

                    End If
                End Using

            Catch ex As Exception

                ' Errors from allocating a large bitmap, drawing or saving end here.
                MessageBox.Show(MsgLoader.GetMsg(1410) + vbCrLf + ex.Message, _
                                MsgLoader.GetMsg(1411), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End Try

            ' These run after the dialog whether or not a file was saved or an error came, so
            ' the view is reinitialised and redrawn either way.
            FattoreScalaPixel()

            ' Runs after FattoreScalaPixel, so the view is set up again from the scale that call
            ' leaves for the control, and is then drawn again with the screen buffers.
            InizializzaVista(0)
            RigeneraGrafica(False)

        ElseIf ThpFinCAD = CAD_3D Then
            ' Same zero-width guard as in the plan branch, using the 3D size fields.
            If FinX3D = 0 Then Exit Sub

            FattoreImg = FinY3D / FinX3D

            FinX3D = nuovaX
            FinY3D = FinX3D * FattoreImg

            ' Same margin-and-smaller-ratio fit as the plan branch, using the 3D extents and
            ' storing the result in FattScreen3D.
            If ((FinX3D - 10) / (MaxX3D - MinX3D)) >= ((FinY3D - 10) / (MaxY3D - MinY3D)) Then

                FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
            Else
                FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
            End If

            Try
                Using grafControllo3D As Graphics = PicCAD3D.CreateGraphics
                    BufferBitmap3D = New Bitmap(FinX3D, FinY3D, grafControllo3D)
                End Using

                BufferGraphic3D = Graphics.FromImage(BufferBitmap3D)
                SetGDIPerformance(BufferGraphic3D, 1)

                BufferGraphic3D.Clear(PicCAD3D.BackColor)
                DisegnaGrafica3D(BufferGraphic3D, False, True)

                Using sdg3D As New SaveFileDialog
                    sdg3D.FileName = ""
                    sdg3D.Filter = MsgLoader.GetMsg(1404) + " (*.bmp)|*.bmp|" + _
                            MsgLoader.GetMsg(1405) + " (*.gif)|*.gif|" + _
                            MsgLoader.GetMsg(1406) + " (*.exif)|*.exif|" + _
                            MsgLoader.GetMsg(1407) + " (*.jpg)|*.jpg|" + _
                            MsgLoader.GetMsg(1408) + " (*.png)|*.png|" + _
                            MsgLoader.GetMsg(1409) + " (*.tif)|*.tif"
                    sdg3D.FilterIndex = 0
                    If sdg3D.ShowDialog = Windows.Forms.DialogResult.OK Then
                        StriError = sdg3D.FileName
                        ' Uses the same index-to-format mapping and extension rule as the plan
                        ' export.
                        Select Case sdg3D.FilterIndex
                            Case 1
                                If Not StriError.ToLower.EndsWith(".bmp") Then
                                    StriError = StriError & ".bmp"
                                End If
                                BufferBitmap3D.Save(StriError, ImageFormat.Bmp)
                            Case 2
                                If Not StriError.ToLower.EndsWith(".gif") Then
                                    StriError = StriError & ".gif"
                                End If
                                BufferBitmap3D.Save(StriError, ImageFormat.Gif)
                            Case 3
                                If Not StriError.ToLower.EndsWith(".exif") Then
                                    StriError = StriError & ".exif"
                                End If
                                BufferBitmap3D.Save(StriError, ImageFormat.Exif)
                            Case 4
                                If Not StriError.ToLower.EndsWith(".jpg") Then
                                    StriError = StriError & ".jpg"
                                End If
                                BufferBitmap3D.Save(StriError, ImageFormat.Jpeg)
                            Case 5
                                If Not StriError.ToLower.EndsWith(".png") Then
                                    StriError = StriError & ".png"
                                End If
                                BufferBitmap3D.Save(StriError, ImageFormat.Png)
                            Case 6
                                If Not StriError.ToLower.EndsWith(".tif") Then
                                    StriError = StriError & ".tif"
                                End If
                                BufferBitmap3D.Save(StriError, ImageFormat.Tiff)
                        End Select

                    End If
                End Using

            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(1410) + vbCrLf + ex.Message, _
                                MsgLoader.GetMsg(1411), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            ' The 3D view is returned to the control's size and its scale is recomputed with
            ' the same fit rule before redrawing, also after an error.
            FinX3D = PicCAD3D.Width
            FinY3D = PicCAD3D.Height

            If ((FinX3D - 10) / (MaxX3D - MinX3D)) >= ((FinY3D - 10) / (MaxY3D - MinY3D)) Then

                FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
            Else
                FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
            End If

            ' Here the 3D size and scale are restored directly above, while the plan branch relies
            ' on FattoreScalaPixel for the same step.
            InizializzaVista(0)
            RigeneraGrafica(False)
        End If

    End Sub
    '"bitmap"
#End Region

#Region "Salvataggi"
    ''' <summary>
    ''' Works out the backup path and saves the work to it. With no open file, or a name under 4
    ''' characters, the path is backup.&lt;backupExtens&gt; in ThpResDir. Otherwise the last three
    ''' characters are cut off and backupExtens is added in their place, so "rilievo.thp" becomes
    ''' "rilievo." followed by backupExtens, and the backup sits next to the open file.
    ''' </summary>
    Private Sub SalvaLavoroAuto()
        Dim StriOutput As String

        If FileThpAperto = "" Or FileThpAperto.Length < 4 Then
            StriOutput = ThpResDir + "\backup." + backupExtens
        Else
            StriOutput = FileThpAperto.Substring(0, FileThpAperto.Length - 3) + backupExtens
        End If

        SalvaLavoro(StriOutput, True, 1)

    End Sub

#End Region

#Region "Timer"

    ''' <summary>
    ''' Each tick adds one to the form counter MinAutosave, which is separate from the setting of
    ''' the same name. The save runs when the counter reaches the setting, and then the counter
    ''' restarts. A setting of 0 turns autosave off. Ticks are counted only while this form is the
    ''' only open form and the progress bar is hidden, so time spent in a dialog or a long task does
    ''' not count. With a setting of 5, the save happens on the fifth such tick.
    ''' </summary>
    Private Sub TimerAutosave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutosave.Tick
        'Salvataggio automatico del progetto
        Dim nMinuti As Short
        nMinuti = My.Settings.MinAutosave
        If nMinuti <> 0 And My.Application.OpenForms.Count <= 1 And ProgBar.Visible = False Then
            MinAutosave += 1
            If MinAutosave >= nMinuti Then
                SalvaLavoroAuto()
                MinAutosave = 0
            End If
        End If
    End Sub

#End Region

#Region "Trasmissione Dati"

    ''' <summary>
    ''' Steps through a command with VarCmdS. Step 1 either switches to picking a raster by hand
    ''' (step 3) or passes the input to SelezioneGenerale. Step 2 accepts only the confirm string,
    ''' message 601, and then sends the selected entities. Step 3 reads a coordinate and sends the
    ''' raster under it. Any other pairing of step and input is ignored.
    ''' </summary>
    Private Sub TrasmettiToCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        'Si è scelta l'opzione << Trasmetti >>
        'La trasmissione può riguardare una singola entità o un raster


        If VarCmdS = 1 Then

            'Si aspetta la selezione (diretta m o genarale)

            If StriCmd = MsgLoader.GetMsg(1138) Then
                'manuale
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1856)
                VarCmdOpDef = ""
            Else
                'generale
                SelezioneGenerale(StriCmd)
            End If

        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then

            'Si sta attendendo la conferma
            If SelezioneAttiva(3) = False Then
                ' The warning text depends on the view: one message in photo view, another
                ' elsewhere.
                If ThpFinCAD = CAD_FOTO Then
                    MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                ' Goes back to step 1, so the next input is treated as a selection again and not
                ' as a second confirmation.
                VarCmdS = VarCmdS - 1
            Else
                'utilizzo le istruzioni contenute in DDE, non possono creare problemi allo svolgimento
                'come istruzioni di generale
                Dim objDDE As New CAD_DDE
                ' After entities are sent, the view is redrawn and the command returns to step 1
                ' with the confirm string as its default.
                objDDE.TrasmettiEntita()
                RigeneraGrafica(False)
                MessageBox.Show(MsgLoader.GetMsg(1857), MsgLoader.GetMsg(1858), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Text = MsgLoader.GetMsg(1137)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
            End If

        ElseIf VarCmdS = 3 Then

            Dim Coord As New co3d
            Dim ValTipoSnap As Short

            ' When the input can't be read as a coordinate, nothing changes and the command waits
            ' in step 3 for another point.
            If EstraiCoordinate(StriCmd, Coord, ValTipoSnap, 0, "") = True Then
                ' Uses the plan-view conversion whatever view is active, because the raster search
                ' works on plan screen positions.
                Dim ScreenX As Single = RealToScreenX(Coord.x)
                Dim ScreenY As Single = RealToScreenY(Coord.y)

                'ricerca del raster
                Dim RetVal As Short = IndiceImmagine(ScreenX, ScreenY)

                ' IndiceImmagine returns -1 when no raster lies under the point, and then the
                ' command stays in step 3.
                If RetVal <> -1 Then
                    ' The raster is highlighted in the shared plan buffer before it is sent.
                    EvidenziaRaster(RetVal, BufferGraphicPianta)
                    Dim objDDE As New CAD_DDE
                    objDDE.TrasmettiRaster(RetVal)
                    'Pronto per il nuovo comando.
                    LblIstruz.Text = MsgLoader.GetMsg(1137)
                    VarCmdS = 1
                    VarCmdOpDef = MsgLoader.GetMsg(601)

                End If

            End If

        End If


    End Sub


#End Region

#Region "Importazione"

    ''' <summary>
    ''' Only step 1 does anything: the input is the name for the new DEM, and a blank input is
    ''' ignored. The name is trimmed and limited to 30 characters, then kept in LocalVarString(0)
    ''' for the importer. After the file is chosen, an undo record is written, the importer matching
    ''' the filter index runs, and the commands are refreshed.
    ''' </summary>
    Private Sub ImportaDEM(ByVal StriCmd As String)

        If VarCmdS = 1 Then
            If StriCmd.Trim = "" Then
                Exit Sub
            Else
                If StriCmd.Trim.Length > 30 Then
                    MessageBox.Show(MsgLoader.GetMsg(1859), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    ' Each "|" in the name becomes "_", so the stored name never contains that
                    ' character.
                    StriCmd = StriCmd.Replace("|", "_")
                    LocalVarString(0) = StriCmd.Trim
                    Dim StrFileInput As String
                    Dim frd As New OpenFileDialog
                    frd.FileName = ""
                    frd.Filter = MsgLoader.GetMsg(1860) + " (asc)|*.asc|" + _
                                  MsgLoader.GetMsg(1861) + " (asc)|*.asc|" + _
                                  MsgLoader.GetMsg(1862) + " (*.asc)|*.asc|" + _
                                  MsgLoader.GetMsg(1863) + " (*.xyz)|*.xyz|" + _
                                  MsgLoader.GetMsg(1864) + " " + _
                                  GetSetting(ChiaveRegistroN, "generale", "nomeprg", NomeProdotto) + " (*.tde)|*.tde"
                    ' FilterIndex counts from 1 and 0 opens on the first filter. Filters 1 to 3
                    ' all read .asc files and go to the same importer; 4 is .xyz and 5 is .tde.
                    frd.FilterIndex = 0

                    If frd.ShowDialog = DialogResult.OK Then
                        StrFileInput = frd.FileName
                        If System.IO.File.Exists(StrFileInput) Then

                            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            Dim ObjInOut As New InOutData
                            ' The current upper bound of ThpDEM is read before the import and
                            ' passed to the importer and to the save step, so both use the same
                            ' number.
                            Dim idDEM As Short = CShort(ThpDEM.GetUpperBound(0))
                            ' ReindirFileUndo runs before MemUndo is written. The record holds
                            ' code 112, the current view and the DEM number, and it is closed
                            ' before the import changes anything.
                            ReindirFileUndo()

                            MemUndo.Write(Convert.ToInt16(112))
                            MemUndo.Write(ThpFinCAD)
                            MemUndo.Write(idDEM)
                            MemUndo.Close()

                            Select Case frd.FilterIndex
                                Case 1, 2, 3
                                    ' This path always reports success and offers to save the DEM
                                    ' as .tde. The .xyz path does so only when its importer
                                    ' returns True, and the .tde path neither reports nor offers a
                                    ' save.
                                    ObjInOut.ImportaDEMascPuglia(StrFileInput, LocalVarString(0), idDEM)
                                    MessageBox.Show(MsgLoader.GetMsg(1865), MsgLoader.GetMsg(1866), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    SalvaDEMtde(idDEM)

                                Case 4
                                    If ObjInOut.ImportaDEMXYZ(StrFileInput, LocalVarString(0), idDEM) = True Then
                                        MessageBox.Show(MsgLoader.GetMsg(1865), MsgLoader.GetMsg(1866), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        SalvaDEMtde(idDEM)
                                    End If
                                Case 5
                                    ObjInOut.ImportaTDE(StrFileInput, LocalVarString(0))

                            End Select
                            ObjInOut = Nothing
                            frd.Dispose()

                            ' After any import the command for message 1088 is sent and the
                            ' project and command state are refreshed. The wait cursor is put back
                            ' only inside this file-exists branch.
                            InviaComando(MsgLoader.GetMsg(1088), True)
                            AggiornaAutoGestioneProgetto()
                            ResettaComandi()

                            System.Windows.Forms.Cursor.Current = Cursors.Default
                        End If
                    End If
                    frd.Dispose()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for a .tde path and writes DEM idD there through SalvaDEMbin. If the dialog is
    ''' cancelled nothing is written. An error is shown as a warning, and the cursor is put back in
    ''' Finally either way.
    ''' </summary>
    Private Sub SalvaDEMtde(ByVal idD As Short)
        Using frd As New System.Windows.Forms.SaveFileDialog
            frd.FileName = ""
            frd.Filter = MsgLoader.GetMsg(1867) + _
                          GetSetting(ChiaveRegistroN, "generale", "nomeprg", NomeProdotto) + " (*.tde)|*.tde"

            If frd.ShowDialog = DialogResult.OK Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Dim StrFileOut As String
                StrFileOut = frd.FileName
                Try
                    Dim ObjInOut As New InOutData
                    ObjInOut.SalvaDEMbin(idD, StrFileOut)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Finally
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                End Try

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Only step 2 acts: it picks an entity, checks it and runs DTMdaDEM on it. If the pick can't
    ''' be read, finds nothing or fails a check, the step stays at 2 so another entity can be
    ''' picked.
    ''' </summary>
    Private Sub EstraiDTMdaDEM(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        If VarCmdS = 2 Then
            Dim Coordinate As co3d
            Dim ValTipoSnap As Short
            Dim Snap_i, Snap_Sub_i As Integer

            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, ValTipoSnap, Snap_i, Snap_Sub_i, Coordinate) Then
                ' An index of 0 means no entity was hit; entity indices start at 1.
                If Snap_i > 0 Then
                    Dim retDisegno As Disegno = entGrafiche.EntDisPiantaByIndex(Snap_i)

                    ' The entity must be a polyline, have Flag equal to 1 and have at least 3
                    ' vertices in Num. Each failed check has its own message and changes no state.
                    If retDisegno.Tipo <> EntityTypeEnum.Polyline Then
                        MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    ElseIf retDisegno.Flag <> 1 Then
                        MessageBox.Show(MsgLoader.GetMsg(1868), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    ElseIf retDisegno.Num < 3 Then
                        MessageBox.Show(MsgLoader.GetMsg(1687), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' An upper bound of 0 for ThpDEM is treated as no DEM loaded, which matches
                    ' the import code that uses the upper bound as the DEM number.
                    If ThpDEM.GetUpperBound(0) = 0 Then
                        MessageBox.Show(MsgLoader.GetMsg(1871), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    Dim RetObjEL As New ElabDEM
                    ' LocalVarInteger(0) must fit in a Short, or CShort throws an
                    ' OverflowException.
                    RetObjEL.DTMdaDEM(Snap_i, CShort(LocalVarInteger(0)))
                    RigeneraGrafica(False)
                    System.Windows.Forms.Cursor.Current = Cursors.Default

                    LblIstruz.Text = MsgLoader.GetMsg(1305)
                    VarCmdS = 1
                    VarCmdOpDef = ""
                End If
            End If

        End If

    End Sub

#End Region
#Region "Selezione"

    ''' <summary>
    ''' Opens the shared selection dialog on the topographic-points tab. When the dialog sets
    ''' Annulla, the flag is reset here so the next dialog starts clear, and the redraw is skipped.
    ''' </summary>
    Private Sub SelezioneConFiltro()
        frm_selezione.TabControl.SelectedTab = frm_selezione.TabPuntiTopo
        frm_selezione.ShowDialog()
        If Annulla = True Then
            Annulla = False
            Exit Sub
        End If
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Same as SelezioneConFiltro but opens on the CAD tab.
    ''' </summary>
    Private Sub SelezioneConProprieta()
        frm_selezione.TabControl.SelectedTab = frm_selezione.TabCAD
        frm_selezione.ShowDialog()
        If Annulla = True Then
            Annulla = False
            Exit Sub
        End If

        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Selects at the last click position ScrClick, not at a typed coordinate. The properties and
    ''' filter commands open their dialogs first. Otherwise a topographic point under the click
    ''' wins, and entities are searched only when no point is hit.
    ''' </summary>
    Private Sub SelezioneGenerale(ByVal StriCmd As String)
        'In questa proc. si accede in seguito i selezione << generale >>
        'o << manuale >> (in questo caso non si eseguono controlli)

        Dim obj_doc As CubeDocument = getActiveDocument()
        obj_doc.GetLayers()

        Dim entPuntiTopo As CubePuntiTopo = obj_doc.GetPuntiTopo()
        Dim entGrafiche As CubeEntDisPianta = obj_doc.GetEntDisPianta()

        'Proprietà
        If StriCmd = MsgLoader.GetMsg(1134) Then
            SelezioneConProprieta()
            Exit Sub
        End If

        'Selezione con filtro
        If StriCmd = MsgLoader.GetMsg(1141) Then
            SelezioneConFiltro()
            Exit Sub
        End If

        Dim Snap_i, Snap_Sub_i As Integer
        ' In any view other than plan or 3D neither search runs, so Snap_i stays 0.
        If ThpFinCAD = CAD_PIANTA Then
            RicercaPuntiTopo2D(ScrClick.X, ScrClick.Y, Snap_i)
        ElseIf ThpFinCAD = CAD_3D Then
            RicercaPuntiTopo3D(ScrClick.X, ScrClick.Y, Snap_i)
        End If

        If Snap_i > 0 Then
            Dim retPuntiTopo As CubeDoc.CubePuntoTopo = entPuntiTopo.PointByIndex(Snap_i)

            ' Selecting only highlights the point. Deselecting also sets TipoGrips to 0 and
            ' redraws everything, because a highlight can't be taken back by drawing over it.
            If Not ShiftPress Then
                retPuntiTopo.Sel = True
                EvidenziaPuntoTopo(Snap_i)
            Else
                retPuntiTopo.Sel = False
                TipoGrips = 0
                RigeneraGrafica(False)
            End If
            Exit Sub
        End If

        If ThpFinCAD = CAD_PIANTA Then
            SelezioneCAD(ScrClick.X, ScrClick.Y, Snap_i, Snap_Sub_i, 0)
        ElseIf ThpFinCAD = CAD_3D Then
            SelezioneCAD3D(ScrClick.X, ScrClick.Y, Snap_i, Snap_Sub_i, 0)
        End If

        If Snap_i > 0 Then

            Dim retEntDIS As Disegno = entGrafiche.EntDisPiantaByIndex(Snap_i)
            If Not ShiftPress Then
                retEntDIS.Sel = True
                ' A hit on an entity with a block number above 0 selects, or below clears, every
                ' member of that block on visible and unlocked layers.
                If retEntDIS.NumBlocco > 0 Then SelezionaBlocco(entGrafiche, retEntDIS.NumBlocco)
                EvidenziaSelezione()
            Else
                retEntDIS.Sel = False
                If retEntDIS.NumBlocco > 0 Then ToglieSelezioneBlocco(entGrafiche, retEntDIS.NumBlocco)
                RigeneraGrafica(False)
            End If
        Else
            ' On a miss the click is turned back into real coordinates in P1Click with the
            ' converter for the current view, and SelFin is set for the code that carries on with
            ' the selection.
            If ThpFinCAD = CAD_PIANTA Then
                P1Click.x = ScreenToRealX(ScrClick.X)
                P1Click.y = ScreenToRealY(ScrClick.Y)
            ElseIf ThpFinCAD = CAD_3D Then
                P1Click.x = ScreenToRealX3D(ScrClick.X)
                P1Click.y = ScreenToRealY3D(ScrClick.Y)
            End If

            SelFin = True
        End If

    End Sub

    ''' <summary>
    ''' Picks one CAD entity at a typed coordinate. TipoEnt 0 accepts any type. Any other value
    ''' rejects an entity of a different type with a warning and leaves the selection unchanged.
    ''' </summary>
    Private Sub SelezionaSoloCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta, Optional ByVal TipoEnt As Short = 0)
        'In questa proc. si accede in seguito i selezione << singola >>

        If StriCmd = MsgLoader.GetMsg(1134) Then
            SelezioneConProprieta()
            Exit Sub
        Else
            Dim Coord As New co3d
            Dim ValTipoSnap As Short

            If EstraiCoordinate(StriCmd, Coord, ValTipoSnap, 0, "") = True Then
                Dim Snap_i, Snap_Sub_i As Integer


                If ThpFinCAD = CAD_PIANTA Then
                    Dim ScreenX As Single = RealToScreenX(Coord.x)
                    Dim ScreenY As Single = RealToScreenY(Coord.y)
                    'ricerca entità
                    SelezioneCAD(ScreenX, ScreenY, Snap_i, Snap_Sub_i, 0)

                ElseIf ThpFinCAD = CAD_3D Then
                    ' In 3D, OrigineVista3D is taken off the coordinate before the screen
                    ' conversion. The same offset applies to P1Click on a miss, so in 3D P1Click
                    ' holds view-relative x and y, while in plan it holds the coordinate as read.
                    Dim ScreenX As Single = RealToScreenX3D(Coord.x - OrigineVista3D.x)
                    Dim ScreenY As Single = RealToScreenY3D(Coord.y - OrigineVista3D.y)
                    'ricerca entità

                    SelezioneCAD3D(ScreenX, ScreenY, Snap_i, Snap_Sub_i, 0)

                End If

                If Snap_i > 0 Then
                    Dim retEntgrafiche As Disegno = entGrafiche.EntDisPiantaByIndex(Snap_i)

                    If TipoEnt > 0 Then
                        If retEntgrafiche.Tipo <> TipoEnt Then
                            MessageBox.Show(MsgLoader.GetMsg(1872), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    End If

                    If Not ShiftPress Then
                        retEntgrafiche.Sel = True
                        If retEntgrafiche.NumBlocco > 0 Then SelezionaBlocco(entGrafiche, retEntgrafiche.NumBlocco)
                        EvidenziaSelezione()
                    Else
                        retEntgrafiche.Sel = False
                        If retEntgrafiche.NumBlocco > 0 Then ToglieSelezioneBlocco(entGrafiche, retEntgrafiche.NumBlocco)
                        RigeneraGrafica(False)
                    End If
                Else

                    If ThpFinCAD = CAD_PIANTA Then
                        P1Click = Coord
                    ElseIf ThpFinCAD = CAD_3D Then
                        P1Click.x = Coord.x - OrigineVista3D.x
                        P1Click.y = Coord.y - OrigineVista3D.y
                    End If

                    SelFin = True
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads a coordinate from StriCmd and looks for the entity under it, handing back the
    ''' coordinate, snap type, entity index and sub-index through ByRef. It returns False only when
    ''' the coordinate can't be read. A miss still returns True, so callers must check that Snap_i
    ''' is above 0.
    ''' </summary>
    Private Function SelezionaSingolaEntCAD(ByVal entGrafiche As CubeEntDisPianta, ByVal StriCmd As String, ByRef ValTipoSnap As Short, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CoordImp As co3d) As Boolean
        'In questa proc. si accede in seguito i selezione << singola >>


        If EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, 0, "") = False Then

            Return False

        Else
            Dim ScreenX As Single
            Dim ScreenY As Single
            If ThpFinCAD = CAD_PIANTA Then
                ScreenX = RealToScreenX(CoordImp.x)
                ScreenY = RealToScreenY(CoordImp.y)
                'ricerca entità
                SelezioneCAD(ScreenX, ScreenY, Snap_i, Snap_Sub_i, 0)

            ElseIf ThpFinCAD = CAD_3D Then
                ScreenX = RealToScreenX3D(CoordImp.x - OrigineVista3D.x)
                ScreenY = RealToScreenY3D(CoordImp.y - OrigineVista3D.y)
                'ricerca entità
                SelezioneCAD3D(ScreenX, ScreenY, Snap_i, Snap_Sub_i, 0)
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Same flow as SelezioneGenerale, but only topographic points are searched, at a typed
    ''' coordinate. On a miss P1Click is set with the 3D origin offset applied, as in
    ''' SelezionaSoloCAD, and SelFin is raised.
    ''' </summary>
    Private Sub SelezionePuntiTopo(ByVal StriCmd As String)
        'In questa proc. si accede in seguito i selezione << singola >>

        Dim obj_doc As CubeDocument = getActiveDocument()
        obj_doc.GetLayers()

        Dim entPuntiTopo As CubePuntiTopo = obj_doc.GetPuntiTopo()

        'Selezione con filtro
        If StriCmd = MsgLoader.GetMsg(1141) Then
            SelezioneConFiltro()
            Exit Sub
        Else
            Dim Coord As New co3d
            Dim ValTipoSnap As Short

            If EstraiCoordinate(StriCmd, Coord, ValTipoSnap, 0, "") = True Then
                Dim Snap_i As Integer
                Dim ScreenX As Single
                Dim ScreenY As Single

                If ThpFinCAD = CAD_PIANTA Then
                    ScreenX = RealToScreenX(Coord.x)
                    ScreenY = RealToScreenY(Coord.y)
                    'ricerca entità
                    RicercaPuntiTopo2D(ScreenX, ScreenY, Snap_i)
                ElseIf ThpFinCAD = CAD_3D Then
                    ScreenX = RealToScreenX3D(Coord.x - OrigineVista3D.x)
                    ScreenY = RealToScreenY3D(Coord.y - OrigineVista3D.y)
                    'ricerca entità
                    RicercaPuntiTopo3D(ScreenX, ScreenY, Snap_i)
                End If

                If Snap_i > 0 Then
                    Dim retPuntiTopo As CubeDoc.CubePuntoTopo = entPuntiTopo.PointByIndex(Snap_i)
                    If Not ShiftPress Then
                        retPuntiTopo.Sel = True
                        EvidenziaPuntoTopo(Snap_i)
                    Else
                        retPuntiTopo.Sel = False
                        TipoGrips = 0
                        RigeneraGrafica(False)
                    End If
                    Exit Sub
                End If

                If ThpFinCAD = CAD_PIANTA Then
                    P1Click = Coord
                ElseIf ThpFinCAD = CAD_3D Then
                    P1Click.x = Coord.x - OrigineVista3D.x
                    P1Click.y = Coord.y - OrigineVista3D.y
                End If
                SelFin = True

            End If

        End If

    End Sub

    ''' <summary>
    ''' Scans every entity from index 1 to the count and marks the members of block CodeBlocco as
    ''' selected. Members on hidden or locked layers keep their state, and so do entities outside
    ''' the block. ToglieSelezioneBlocco below follows the same rule to clear the selection.
    ''' </summary>
    Private Sub SelezionaBlocco(ByVal entGrafiche As CubeEntDisPianta, ByVal CodeBlocco As Short)
        Dim objLay As CubeLayers = getActiveDocument().GetLayers()

        Dim cEnt As Integer = entGrafiche.GetCount()
        For i As Integer = 1 To cEnt
            Dim retObj As Disegno = entGrafiche.EntDisPiantaByIndex(i)
            ' The entity's Layer value is used directly as the index into the layer collection.
            Dim retLayer As Layer = objLay.LayerByIndex(retObj.Layer)

            If retLayer.visibile = True And retLayer.bloccato = False Then
                If retObj.NumBlocco = CodeBlocco Then
                    retObj.Sel = True
                End If
            End If

        Next
    End Sub

    Private Sub ToglieSelezioneBlocco(ByVal entGrafiche As CubeEntDisPianta, ByVal CodeBlocco As Short)
        Dim objLay As CubeLayers = getActiveDocument().GetLayers()

        Dim cEnt As Integer = entGrafiche.GetCount()
        For i As Integer = 1 To cEnt
            Dim retObj As Disegno = entGrafiche.EntDisPiantaByIndex(i)
            Dim retLayer As Layer = objLay.LayerByIndex(retObj.Layer)

            If retLayer.visibile = True And retLayer.bloccato = False Then
                If retObj.NumBlocco = CodeBlocco Then
                    retObj.Sel = False
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns the lowest block number from 1 up that no entity uses and no NewBlock entry from
    ''' index 1 to the upper bound holds; index 0 of NewBlock is never checked. For example, if
    ''' entities use 1 and 2 and NewBlock(1) is 3, the result is 4. Every candidate rescans all
    ''' entities.
    ''' </summary>
    Private Function FreeFreeBlock(ByRef NewBlock() As Short) As Short
        'Funzione che ritorna il primo blocco libero (0 se non ce ne sono)
        Dim FreeBlock As Short
        Dim generale As CubeEntDisPianta = getActiveDocument().GetEntDisPianta()

        ' Only plan and 3D views search; the photo view, and any other value of ThpFinCAD, returns
        ' 0.
        If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
            FreeBlock = 1
            Do
                'ricerca nel file
                For i As Integer = 1 To generale.GetCount()
                    If generale.EntDisPiantaByIndex(i).NumBlocco = FreeBlock Then GoTo No_free_blocco
                Next

                'ricerca in memoria
                For i As Integer = 1 To NewBlock.GetUpperBound(0)
                    If NewBlock(i) = FreeBlock Then GoTo No_free_blocco
                Next

                'se arriva qua è definitivo
                Return FreeBlock
No_free_blocco:
                ' Candidates run from 1 to 32760. After 32760 fails, the counter becomes 32761 and
                ' the loop ends, so the value stays within Short and the function returns 0.
                FreeBlock += 1
            Loop Until FreeBlock > 32760

        ElseIf ThpFinCAD = CAD_FOTO Then
            Return 0
        End If
        'raggiunto il limite del foglio non ci sono blocchi disponibili
        Return 0

    End Function


#End Region

End Class
