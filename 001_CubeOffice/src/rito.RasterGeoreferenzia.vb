' Runs three raster commands of the drawing form. Each call passes one user input and advances the
' shared step counter VarCmdS. Georeferencing picks the image under a clicked point and reads a
' percentage value. It then collects pairs of source and target coordinates into parallel shared
' arrays and hands them to frm_trasf_coord for review; the dialog's TipoOp sends control back to
' the matching editing step. Export saves a picked image in the chosen format with a world file
' built from its scale and origin. Deletion asks for confirmation, stores undo data, releases the
' bitmap and removes its temporary copy.
Imports System.IO
Imports CubeDoc.Types
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    'OGGETTO GRAFICO-------------------------------
    '----------------------------------------------
    '-----------------------------------VAR. COMANDI------------NON SUBIRE VariabileLibero!!!!------
    'TASTIERINO NUMERICO

    '----------------------------------VETTORI COMUNI A TUTTE LE OPERAZIONI------------------------

    '---------------------------SUBROUTINE "GEOREFERENZIA RASTER"--------------------------------------
    Private Sub RasterGeoreferenzia(ByVal StriCmd As String)
        Dim cc As New co3d
        ' RifM receives from EstraiCoordinate how the input was given; step 3 relies on value 2 to
        ' recognise a point entered by name.
        Dim RifM As Short
        '
        Dim Pm As CubeDoc.CubeEntRaster
        Pm = getActiveDocument.GetEntRaster
        ' Step 1 converts the picked real point to screen coordinates because IndiceImmagine finds
        ' the image by screen position. A result of -1 means no image lies there, and the command
        ' stays at step 1.
        If VarCmdS = 1 Then
            '
            If Me.EstraiCoordinate(StriCmd, cc, RifM) Then
                Dim xx, yy As Single
                Dim II_r As Short
                xx = RealToScreenX(cc.x)
                yy = RealToScreenY(cc.y)
                II_r = IndiceImmagine(xx, yy)
                If II_r <> -1 Then
                    Dim xImg As CubeDoc.Types.RasterImage
                    xImg = Pm.EntRasterByIndex(II_r)
                    ' A scale other than 1 on either axis only triggers a warning; the command
                    ' goes on regardless.
                    If xImg.FattScalaX <> 1 Or xImg.FattScalaY <> 1 Then
                        MessageBox.Show(MsgLoader.GetMsg(1725), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    ' The index is kept in LocalVarInteger(0) because later steps run in separate
                    ' calls and read it back for the undo data, the transparency reset and the
                    ' dialog.
                    LocalVarInteger(0) = II_r
                    EvidenziaRaster(II_r, BufferGraphicPianta)
                    '
                    LblIstruz.Text = MsgLoader.GetMsg(1730)
                    VarCmdS = 7
                    ' The default answer offered for step 7 is 100, as the comment's percentage
                    ' suggests.
                    VarCmdOpDef = "100" '100%
                End If
            End If
        ElseIf VarCmdS = 7 Then 'GGG
            ' The "do not apply" answer forces the value to 0. Otherwise a parsed number is kept
            ' only if positive: 100 stays 100, while 0 or -5 become 0.
            If StriCmd = MsgLoader.GetMsg(1731) Then 'Non applicare
                LocalVarSingle(0) = 0
            End If
            If Me.EstraiCoordinate(StriCmd, cc, RifM, LocalVarDouble(0)) Then
                If LocalVarDouble(0) > 0 Then
                    LocalVarSingle(0) = LocalVarDouble(0)
                Else
                    LocalVarSingle(0) = 0
                End If
                LblIstruz.Text = MsgLoader.GetMsg(1732)
                VarCmdS = 3
                VarCmdOpDef = MsgLoader.GetMsg(1733)
                '
                NumVC = 0
                ' With NumVC at 0 each array gets a single slot at index 0, which stays unused.
                ' Point input increments NumVC before writing, so the first pair lands at index 1.
                ReDim CoordAssX(NumVC) '------------ASSOLUTE X-----------------
                ReDim CoordAssY(NumVC) '------------ASSOLUTE Y-----------------
                ReDim CoordAssZ(NumVC) '------------ASSOLUTE Z-----------------
                ReDim CoordRelX(NumVC) '------------RELATIVE X-----------------
                ReDim CoordRelY(NumVC) '------------RELATIVE Y-----------------
                ReDim CoordRelZ(NumVC) '------------RELATIVE Z-----------------
                ReDim PesiPti(NumVC)   '-------PESO DEI PUNTI-----------
                ReDim VettPuntiCont(NumVC) '--------PUNTIcont-------
            End If
        ElseIf VarCmdS = 3 Then      'GGG
            ' Either exit word ends point input and opens the coordinate dialog with all collected
            ' pairs; once it closes, TipoOp decides which step follows.
            If StriCmd = MsgLoader.GetMsg(825) Or StriCmd = MsgLoader.GetMsg(1733) Then 'Esci
                Cursor.Current = Cursors.WaitCursor
                '
                frm_trasf_coord.CaricaCoordinate(CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                ' The georeference button and the image id are given to the dialog only when the
                ' running command matches message 1262.
                If VarCmdP = MsgLoader.GetMsg(1262) Then  '
                    frm_trasf_coord.BtnGeoref.Visible = True
                    frm_trasf_coord.idImg = LocalVarInteger(0)
                    frm_trasf_coord.Text = MsgLoader.GetMsg(1735)
                End If
                '
                With New undo
                    ' Undo data for the image is stored only if the last undo entry is not already
                    ' code 22. Reopening the dialog after editing a point therefore does not add
                    ' the same entry again.
                    If .LastCodeUndo <> 22 Then
                        MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 22)
                    End If
                End With
                '
                With New CalcRaster
                    Dim ximg As CubeDoc.Types.RasterImage
                    ximg = Pm.EntRasterByIndex(LocalVarInteger(0))
                    ' Transparency is switched off and the alpha channel removed from the bitmap
                    ' before the dialog opens.
                    If ximg.TraspON = True Then
                        'annullo la trasparenza
                        ximg.TraspON = False
                        .RemoveAlphaChannel(ximg.Bmp, ximg.TraspColor)
                    End If
                End With
                Cursor.Current = Cursors.Default
                '
                frm_trasf_coord.idPto = 0
                frm_trasf_coord.TipoOp = 0 ' a default
                frm_trasf_coord.GeorefFast = My.Settings.GeorefFast
                ' Annulla is cleared before the dialog is shown. A True value afterwards stops the
                ' command with the arrays untouched and VarCmdS still at 3.
                Annulla = False
                frm_trasf_coord.ShowDialog()

                If Annulla Then
                    Annulla = False
                    frm_trasf_coord.Dispose()
                    NZTri = 0
                    Exit Sub
                End If
                '
                If frm_trasf_coord.TipoOp = 1 Then
                    ' TipoOp 1 copies the dialog's arrays back and keeps the chosen pair index in
                    ' LocalVarInteger(1). It zooms to that pair's source point and moves to step 5
                    ' to wait for a new source position.
                    LocalVarInteger(1) = frm_trasf_coord.idPto
                    LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & LocalVarInteger(1).ToString.Trim & " " & MsgLoader.GetMsg(1063)
                    VarCmdS = 5
                    VarCmdOpDef = ""
                    '
                    NZTri = 0
                    '
                    frm_trasf_coord.RitornaCoordinate(NumVC, CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                    frm_trasf_coord.Dispose()
                    '
                    ZoomSuCoordinate(CoordRelX(LocalVarInteger(1)), CoordRelY(LocalVarInteger(1)), CoordRelZ(LocalVarInteger(1)))
                    '
                    Exit Sub
                ElseIf frm_trasf_coord.TipoOp = 2 Then
                    ' TipoOp 2 works like TipoOp 1 but for the target point of the chosen pair,
                    ' which step 6 replaces.
                    LocalVarInteger(1) = frm_trasf_coord.idPto
                    LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & LocalVarInteger(1).ToString.Trim & " " & MsgLoader.GetMsg(1063)
                    VarCmdS = 6
                    VarCmdOpDef = ""
                    '
                    NZTri = 0
                    '
                    frm_trasf_coord.RitornaCoordinate(NumVC, CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                    frm_trasf_coord.Dispose()
                    '
                    ZoomSuCoordinate(CoordAssX(LocalVarInteger(1)), CoordAssY(LocalVarInteger(1)), CoordAssZ(LocalVarInteger(1)))
                    Exit Sub
                ElseIf frm_trasf_coord.TipoOp = 3 Then 'aggiungi coordinate da file
                    '
                    frm_trasf_coord.RitornaCoordinate(NumVC, CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                    '
                    LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoader.GetMsg(1065)
                    ' TipoOp 3 reloads the arrays, which may now hold points added from a file,
                    ' and stays in step 3 with NumVC as returned by the dialog.
                    VarCmdS = 3
                    VarCmdOpDef = MsgLoader.GetMsg(825) 'Esci
                    NZTri = 0
                    frm_trasf_coord.Dispose()
                    Exit Sub
                ElseIf frm_trasf_coord.TipoOp = 4 Then 'chiudi poligono
                    '
                    frm_trasf_coord.RitornaCoordinate(NumVC, CoordRelX, CoordRelY, CoordRelZ, CoordAssX, CoordAssY, CoordAssZ, PesiPti, VettPuntiCont)
                    '
                    LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoader.GetMsg(1065)
                    ' TipoOp 4 also reloads the arrays and stays in step 3 for further pairs.
                    VarCmdS = 3
                    VarCmdOpDef = MsgLoader.GetMsg(825) 'Esci
                    '
                    '----------
                    Dim VettCoordAsX() As Double
                    Dim VettCoordAsY() As Double
                    Dim II_p As Short
                    ReDim VettCoordAsX(0)
                    ReDim VettCoordAsY(0)
                    If NZTri > 0 Then
                        ReDim VettCoord(NZTri * 3)
                        For II_p = 1 To NZTri * 3
                            VettCoord(II_p).x = VettCoordAsX(II_p)
                            VettCoord(II_p).y = VettCoordAsY(II_p)
                        Next
                    End If
                    Erase VettCoordAsX
                    Erase VettCoordAsY
                    '----------

                    frm_trasf_coord.Dispose()
                    Return
                Else 'annullato
                    ' Any other TipoOp ends georeferencing. The drawing is rebuilt, the command
                    ' returns to step 1 and every shared array is erased, so the next image starts
                    ' from an empty list.
                    AggiornaAutoGestioneProgetto()
                    RigeneraGrafica(False)
                    LblIstruz.Text = MsgLoader.GetMsg(1263)
                    VarCmdS = 1
                    VarCmdOpDef = ""
                    '
                    NumVC = 0
                    NZTri = 0
                    Erase CoordAssX
                    Erase CoordAssY
                    Erase CoordAssZ
                    Erase CoordRelX
                    Erase CoordRelY
                    Erase CoordRelZ
                    Erase PesiPti
                    Erase VettPuntiCont
                    Erase VettCoord
                    frm_trasf_coord.Dispose()
                End If
            ElseIf StriCmd = MsgLoader.GetMsg(1064) AndAlso NumVC >= 1 Then
                ' The undo word drops the last pair only while at least one exists. ReDim Preserve
                ' keeps the values of the remaining pairs.
                NumVC = NumVC - 1
                ReDim Preserve CoordAssX(NumVC) '------------ASSOLUTE X-----------------
                ReDim Preserve CoordAssY(NumVC) '------------ASSOLUTE Y-----------------
                ReDim Preserve CoordAssZ(NumVC) '------------ASSOLUTE Z-----------------
                ReDim Preserve CoordRelX(NumVC) '------------RELATIVE X-----------------
                ReDim Preserve CoordRelY(NumVC) '-------------RELATIVE Y-----------------
                ReDim Preserve CoordRelZ(NumVC) '-------------RELATIVE Z-----------------
                ReDim Preserve PesiPti(NumVC)         '------PESO DEI PUNTI----
                ReDim Preserve VettPuntiCont(NumVC)   '-------PUNTIcont-------
                LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoader.GetMsg(1065)
                VarCmdS = 3
                VarCmdOpDef = MsgLoader.GetMsg(825) 'Esci
            Else 'COORDINATA/NOME PUNTO
                '
                Dim StrPtC As String = ""
                ' Any other text is read as a new source point, and StrPtC receives the point name
                ' when one is given.
                If Me.EstraiCoordinate(StriCmd, cc, RifM, , StrPtC) Then
                    NumVC = NumVC + 1
                    ReDim Preserve CoordAssX(NumVC) '------------ASSOLUTE X-----------------
                    ReDim Preserve CoordAssY(NumVC) '------------ASSOLUTE Y-----------------
                    ReDim Preserve CoordAssZ(NumVC) '------------ASSOLUTE Z-----------------
                    ReDim Preserve CoordRelX(NumVC) '------------RELATIVE X-----------------
                    ReDim Preserve CoordRelY(NumVC) '------------RELATIVE Y-----------------
                    ReDim Preserve CoordRelZ(NumVC) '------------RELATIVE Z-----------------
                    ReDim Preserve PesiPti(NumVC)   '-------PESO DEI PUNTI----
                    ReDim Preserve VettPuntiCont(NumVC)   '-------PUNTIcont-------
                    '--TRATTAMENTO INPUT RELATIVE--
                    CoordRelX(NumVC) = cc.x
                    CoordRelY(NumVC) = cc.y
                    CoordRelZ(NumVC) = cc.z
                    ' A point given by name keeps that name in VettPuntiCont, so step 4 can look
                    ' the same name up in the point archive. Other inputs get a generated label:
                    ' the third pair becomes GENERICO3.
                    If RifM = 2 Then
                        VettPuntiCont(NumVC) = StrPtC
                    Else
                        VettPuntiCont(NumVC) = "GENERICO" & NumVC.ToString.Trim
                    End If
                    ' Every new pair starts with weight 1.
                    PesiPti(NumVC) = 1
                    '----NUOVA
                    P1Click.x = CoordRelX(NumVC)
                    P1Click.y = CoordRelY(NumVC)
                    P1Click.z = CoordRelZ(NumVC)
                    '----------
                    VarCmdS = 4
                    '
                    With New CalcRaster
                        ' NuoveCoordinateProposte receives the pairs collected so far and the
                        ' value from step 7. When it returns True, the prompt also shows cc.x and
                        ' cc.y as they stand after the call, formatted with dec_coord.
                        If .NuoveCoordinateProposte(cc.x, cc.y, CoordRelX, CoordRelY, CoordAssX, CoordAssY, NumVC, LocalVarSingle(0)) Then
                            LblIstruz.Text = MsgLoader.GetMsg(1736) & " " & NumVC.ToString.Trim & " / " & MsgLoader.GetMsg(1737) & " / [" & _
                                MyOutFormat(cc.x, dec_coord) & "," & MyOutFormat(cc.y, dec_coord) & "]"
                        Else
                            LblIstruz.Text = MsgLoader.GetMsg(1736) & " " & NumVC.ToString.Trim & " / " & MsgLoader.GetMsg(1737)
                        End If
                        ' The default answer leads step 4 to take the target from the point
                        ' archive.
                        VarCmdOpDef = MsgLoader.GetMsg(1738) 'ANCORA A PUNTI
                    End With
                End If
            End If
        ElseIf VarCmdS = 4 Then 'GGG
            If StriCmd = MsgLoader.GetMsg(1738) Then 'ANCORA A PUNTI
                ' The name stored for the current pair is looked up in the point archive with mode
                ' 2. If the lookup fails, the command stays at step 4 so a target can be typed
                ' instead.
                If Me.CoordinateDaArchivioPunti(VettPuntiCont(NumVC), cc, 2) Then 'INPUT ASSOLUTE
                    '
                Else
                    Exit Sub
                End If
                '
            ElseIf StriCmd = MsgLoader.GetMsg(1064) Then 'ANNULLA
                ' The arrays are shrunk as in the step-3 undo, so ending the input hands over
                ' only the points kept.
                NumVC = NumVC - 1
                ReDim Preserve CoordAssX(NumVC), CoordAssY(NumVC), CoordAssZ(NumVC), CoordRelX(NumVC), CoordRelY(NumVC), CoordRelZ(NumVC), PesiPti(NumVC), VettPuntiCont(NumVC)
                LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoader.GetMsg(1065)
                VarCmdS = 3
                VarCmdOpDef = MsgLoader.GetMsg(825) 'Esci
                Exit Sub
            ElseIf Me.EstraiCoordinate(StriCmd, cc, RifM) Then
            Else
                Exit Sub
            End If
            '
            CoordAssX(NumVC) = cc.x
            CoordAssY(NumVC) = cc.y
            CoordAssZ(NumVC) = cc.z
            LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoader.GetMsg(1065)
            VarCmdS = 3
            VarCmdOpDef = MsgLoader.GetMsg(825) 'Esci
            '----------------------------TTTTTTTTTT
            Exit Sub
            '----------------------------TTTTTTTTTT
        ElseIf VarCmdS = 5 Then   'GGG
            Dim StrPtC5 As String = ""
            ' Step 5 replaces the source point of pair LocalVarInteger(1); a failed parse leaves
            ' the command waiting in step 5.
            If Me.EstraiCoordinate(StriCmd, cc, RifM, , StrPtC5) Then 'INPUT RELATIVE
                ' When the parse succeeds on the undo word, the stored source point stays as it
                ' was; either way input returns to step 3.
                If StriCmd <> MsgLoader.GetMsg(1064) Then
                    CoordRelX(LocalVarInteger(1)) = cc.x
                    CoordRelY(LocalVarInteger(1)) = cc.y
                    CoordRelZ(LocalVarInteger(1)) = cc.z
                End If
            Else
                Exit Sub
            End If
            LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoader.GetMsg(1065)
            VarCmdS = 3
            VarCmdOpDef = MsgLoader.GetMsg(825) 'Esci
        ElseIf VarCmdS = 6 Then   'GGG
            ' Step 6 mirrors step 5 for the target point of pair LocalVarInteger(1).
            If Me.EstraiCoordinate(StriCmd, cc, RifM) Then  'INGRESSO ASSOLUTO
                If StriCmd <> MsgLoader.GetMsg(1064) Then
                    CoordAssX(LocalVarInteger(1)) = cc.x
                    CoordAssY(LocalVarInteger(1)) = cc.y
                    CoordAssZ(LocalVarInteger(1)) = cc.z
                End If
                LblIstruz.Text = MsgLoader.GetMsg(1062) & " " & (NumVC + 1).ToString.Trim & " " & MsgLoader.GetMsg(1065)
                VarCmdS = 3
                VarCmdOpDef = MsgLoader.GetMsg(825) 'Esci
            End If
        End If
    End Sub
    '---------------------------SUBROUTINE "ESPORTA RASTER"--------------------------------------
    Private Sub RasterEsporta(ByVal StriCmd As String)
        Dim Pm As CubeDoc.CubeEntRaster
        Pm = getActiveDocument.GetEntRaster

        ' This is a single-step command. The clicked point is mapped to screen coordinates to find
        ' the image, which is highlighted before the save dialog opens.
        If VarCmdS = 1 Then
            Dim cc As New co3d
            Dim RifM As Short
            '
            If Me.EstraiCoordinate(StriCmd, cc, RifM) Then
                Dim xx, yy As Single
                Dim II_r As Short
                '
                xx = RealToScreenX(cc.x)
                yy = RealToScreenY(cc.y)
                '
                II_r = IndiceImmagine(xx, yy)
                If II_r <> -1 Then
                    Dim FileImg As String
                    Dim ExtWorldFile As String
                    EvidenziaRaster(II_r, BufferGraphicPianta)
                    Dim OF_img As New SaveFileDialog

                    OF_img.FileName = ""
                    OF_img.Filter = MsgLoader.GetMsg(1404) & " (*.bmp)|*.bmp|" & MsgLoader.GetMsg(1405) & " (*.gif)|*.gif|" & _
                        MsgLoader.GetMsg(1406) & " (*.exif)|*.exif|" & MsgLoader.GetMsg(1407) & " (*.jpg)|*.jpg|" & _
                        MsgLoader.GetMsg(1408) & " (*.png)|*.png|" & MsgLoader.GetMsg(1409) & " (*.tif)|*.tif"
                    ' FilterIndex is 1-based. After OK, its value from 1 to 6 selects the format
                    ' in the Select Case below.
                    OF_img.FilterIndex = 0

                    If OF_img.ShowDialog() = DialogResult.OK Then
                        FileImg = OF_img.FileName

                        ExtWorldFile = ""
                        With Pm.EntRasterByIndex(II_r)


                            Select Case OF_img.FilterIndex
                                Case 1
                                    ' The extension is appended only when the typed name lacks it.
                                    ' The world file name then replaces the last three characters,
                                    ' so plan.bmp gives plan.bpw.
                                    If Not FileImg.ToLower.EndsWith(".bmp") Then FileImg += ".bmp"
                                    .Bmp.Save(FileImg, Imaging.ImageFormat.Bmp)
                                    '
                                    ExtWorldFile = FileImg.Substring(0, FileImg.Length - 3) + "bpw"

                                Case 2
                                    If Not FileImg.ToLower.EndsWith(".gif") Then FileImg += ".gif"
                                    .Bmp.Save(FileImg, Imaging.ImageFormat.Gif)
                                    '
                                    ExtWorldFile = FileImg.Substring(0, FileImg.Length - 3) + "gfw"

                                ' The four-letter extension needs four characters cut: photo.exif
                                ' gives photo.exw.
                                Case 3
                                    If Not FileImg.ToLower.EndsWith(".exif") Then FileImg += ".exif"
                                    .Bmp.Save(FileImg, Imaging.ImageFormat.Exif)
                                    '
                                    ExtWorldFile = FileImg.Substring(0, FileImg.Length - 4) + "exw"

                                Case 4
                                    If Not FileImg.ToLower.EndsWith(".jpg") Then FileImg += ".jpg"
                                    .Bmp.Save(FileImg, Imaging.ImageFormat.Jpeg)
                                    '
                                    ExtWorldFile = FileImg.Substring(0, FileImg.Length - 3) + "jgw"

                                ' Here three characters are replaced by four, so map.png gives
                                ' map.pngw.
                                Case 5
                                    If Not FileImg.ToLower.EndsWith(".png") Then FileImg += ".png"
                                    .Bmp.Save(FileImg, Imaging.ImageFormat.Png)
                                    '
                                    ExtWorldFile = FileImg.Substring(0, FileImg.Length - 3) + "pngw"

                                Case 6
                                    If Not FileImg.ToLower.EndsWith(".tif") Then FileImg += ".tif"
                                    .Bmp.Save(FileImg, Imaging.ImageFormat.Tiff)
                                    '
                                    ExtWorldFile = FileImg.Substring(0, FileImg.Length - 3) + "tfw"

                            End Select

                            ' The world file is created beside the image, or overwritten if it
                            ' already exists.
                            Dim sw As New StreamWriter(ExtWorldFile)

                            ' Line order: x pixel size, two rotation terms written as zero, y
                            ' pixel size (negative, as the reference point is the top edge),
                            ' then the x and y of the reference point.
                            sw.WriteLine(MyOutFormat(.FattScalaX, "0.0000000000"))
                            sw.WriteLine("0.0000000000")
                            sw.WriteLine("0.0000000000")
                            sw.WriteLine(MyOutFormat(-.FattScalaY, "0.0000000000"))
                            sw.WriteLine(MyOutFormat(.Origine.x, "0.0000000000"))
                            ' Example: with origin y at 1000, a height of 500 pixels and a scale
                            ' of 0.5, the top edge is at 1250. Origine is thus used as the
                            ' lower-left corner.
                            sw.WriteLine(MyOutFormat(.Origine.y + (.Bmp.Height * .FattScalaY), "0.0000000000"))
                            sw.Close()
                            sw.Dispose()
                        End With
                    End If
                    '
                    OF_img.Dispose()
                    '
                End If
            End If
        End If
    End Sub
    '---------------------------SUBROUTINE "ELIMINA RASTER"--------------------------------------
    Private Sub RasterElimina(ByVal StriCmd As String)
        Dim Pm As CubeDoc.CubeEntRaster
        Pm = getActiveDocument.GetEntRaster

        ' The image under the clicked point is picked as in the other raster commands, and
        ' confirmation is asked; any answer other than No goes ahead.
        If VarCmdS = 1 Then
            Dim cc As New co3d
            Dim RifM As Short
            '
            If Me.EstraiCoordinate(StriCmd, cc, RifM) Then
                Dim xx, yy As Single
                Dim II_r As Short
                xx = RealToScreenX(cc.x)
                yy = RealToScreenY(cc.y)
                II_r = IndiceImmagine(xx, yy)
                If II_r <> -1 Then

                    Dim xImgRaster As CubeDoc.Types.RasterImage
                    xImgRaster = Pm.EntRasterByIndex(II_r)
                    LocalVarInteger(0) = II_r
                    EvidenziaRaster(II_r, BufferGraphicPianta)
                    If MessageBox.Show(MsgLoader.GetMsg(1739), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.No Then
                        Cursor.Current = Cursors.WaitCursor
                        ' Undo data is saved with code 15 before the image is changed, so the
                        ' deletion can be reverted.
                        MemorizzaDatiUndoRaster(LocalVarInteger(0), True, 15)
                        ' Deletion consists of setting the layer to 0 and releasing the bitmap;
                        ' Bmp must not be used after this point.
                        xImgRaster.Layer = 0
                        xImgRaster.Bmp.Dispose()
                        ' The temporary copy's name is the length of the stored path followed by
                        ' the file name. For example, C:\maps\a.tif has 13 characters and gives
                        ' 13a.tif in ThpTempDir.
                        Dim FileRasterOld As String = IO.Path.Combine(ThpTempDir, xImgRaster.FileRaster.Length.ToString.Trim & IO.Path.GetFileName(xImgRaster.FileRaster))
                        ' The copy is deleted only when FileReady reports the file available.
                        If FileReady(FileRasterOld) Then
                            File.Delete(FileRasterOld)
                        End If
                        ' The drawing is regenerated so the removed image disappears, and the
                        ' command returns to step 1 for another pick.
                        RigeneraGrafica(False)
                        AggiornaAutoGestioneProgetto()
                        Cursor.Current = Cursors.Default
                        '
                        LblIstruz.Text = MsgLoader.GetMsg(1268)
                        VarCmdS = 1
                        VarCmdOpDef = ""
                    End If
                    '
                End If
            End If
        End If
    End Sub
End Class
