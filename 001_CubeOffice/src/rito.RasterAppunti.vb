' Implements the raster-image commands of the drawing window: pasting a clipboard image as a new
' raster or over an existing one, inserting an image obtained through CalcRaster, copying a raster
' to the clipboard, and rescaling a raster by typed factors or by a reference distance. Each
' command is a step machine driven by repeated calls with the latest user input in StriCmd.
' VarCmdS holds the current step, LblIstruz shows the next prompt and VarCmdOpDef the default
' answer. Values needed by a later step are kept between calls in P1Click, P2Click,
' LocalVarInteger(0) and LocalVarDouble(0). Every change to a raster writes an undo record through
' ReindirFileUndo and MemUndo, and a successful change ends with AggiornaAutoGestioneProgetto and
' RigeneraGrafica.
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region " Dichiarazioni Variabili "

#End Region

#Region " Procedure Immagini Raster "

    ''' <summary>
    ''' Step 1 pastes the clipboard image as a new raster at a picked point, after saving it to a
    ''' file the user chooses. When rasters already exist the user may switch to step 2 instead,
    ''' which replaces the bitmap of the raster under a picked point.
    ''' </summary>
    Private Sub RasterIncollaAppunti(ByVal StriCmd As String)
        Dim objCollRaster As CubeEntRaster = getActiveDocument.GetEntRaster(), Origine As CubeDoc.Types.co3d, Pex As Short
        Dim NomeFileRaster As String, NomeFileRasterTemp As String, IndexR As Short, Idx As Short
        Dim Oggetto As CubeDoc.Types.RasterImage, Bmp As Drawing.Bitmap
        Dim PuntoScreen As Drawing.PointF, SaveFileDialogG23 As SaveFileDialog
        ' The clipboard is checked first so the user is not asked for a point or a file name when
        ' there is nothing to paste.
        If VarCmdS = 1 Then 'Chiede percorso immagine bmp da incollare
            If Not Clipboard.ContainsImage Then
                MessageBox.Show(MsgLoader.GetMsg(1710), MsgLoader.GetMsg(458), _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' The add-or-replace question is asked only when the drawing already holds at least
            ' one raster. Answering Yes returns without using the input, so the next point is read
            ' by step 2 as the raster to replace.
            If objCollRaster.GetCount > 0 Then
                If MessageBox.Show(MsgLoader.GetMsg(1711), _
                        MsgLoader.GetMsg(1712), MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    LblIstruz.Text = MsgLoader.GetMsg(1713)
                    VarCmdS = 2
                    VarCmdOpDef = ""
                    Exit Sub
                End If
            End If
            ' When EstraiCoordinate returns False nothing happens and VarCmdS stays 1, so the same
            ' prompt applies to the next input.
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                P1Click = Origine
                DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                MessageBox.Show(MsgLoader.GetMsg(1714), _
                    MsgLoader.GetMsg(1715), MessageBoxButtons.OK, MessageBoxIcon.Information)
                SaveFileDialogG23 = New SaveFileDialog
                SaveFileDialogG23.FileName = ""
                ' The order of the six filters fixes the FilterIndex values 1 to 6 tested below,
                ' so adding or reordering a filter means changing both Select Case blocks.
                SaveFileDialogG23.Filter = MsgLoader.GetMsg(1404) & " (*.bmp)|*.bmp|" & _
                    MsgLoader.GetMsg(1405) & " (*.gif)|*.gif|" & _
                    MsgLoader.GetMsg(1406) & " (*.exif)|*.exif|" & _
                    MsgLoader.GetMsg(1407) & " (*.jpg)|*.jpg|" & _
                    MsgLoader.GetMsg(1408) & " (*.png)|*.png|" & _
                    MsgLoader.GetMsg(1409) & " (*.tif)|*.tif"
                SaveFileDialogG23.FilterIndex = 0
                If SaveFileDialogG23.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    NomeFileRaster = SaveFileDialogG23.FileName
                    Idx = SaveFileDialogG23.FilterIndex
                    ' Appends the chosen filter's extension when the typed name lacks it, compared
                    ' case-insensitively; e.g. "plan" with the PNG filter becomes "plan.png",
                    ' while "PLAN.PNG" is kept as typed.
                    Select Case Idx
                        Case 1
                            If Not NomeFileRaster.ToLower.EndsWith(".bmp") Then
                                NomeFileRaster = NomeFileRaster & ".bmp"
                            End If
                        Case 2
                            If Not NomeFileRaster.ToLower.EndsWith(".gif") Then
                                NomeFileRaster = NomeFileRaster & ".gif"
                            End If
                        Case 3
                            If Not NomeFileRaster.ToLower.EndsWith(".exif") Then
                                NomeFileRaster = NomeFileRaster & ".exif"
                            End If
                        Case 4
                            If Not NomeFileRaster.ToLower.EndsWith(".jpg") Then
                                NomeFileRaster = NomeFileRaster & ".jpg"
                            End If
                        Case 5
                            If Not NomeFileRaster.ToLower.EndsWith(".png") Then
                                NomeFileRaster = NomeFileRaster & ".png"
                            End If
                        Case 6
                            If Not NomeFileRaster.ToLower.EndsWith(".tif") Then
                                NomeFileRaster = NomeFileRaster & ".tif"
                            End If
                    End Select
                    Cursor.Current = Cursors.WaitCursor
                    ' The entity is created before the image is saved, and its paste undo record
                    ' (code 12, with the new index) only after the bitmap has loaded. The Catch
                    ' below has to remove the entity again if the save or load fails.
                    Oggetto = objCollRaster.AddNewEntRaster
                    ' AddNewEntRaster appends at the end, so the new raster's index is the count
                    ' minus one; e.g. with three rasters already present the new one gets index 3.
                    IndexR = objCollRaster.GetCount - 1
                    Try
                        ' The clipboard image is copied into a separate Bitmap and the Using block
                        ' disposes the clipboard Image, so only Bmp has to be released later.
                        Using ImgAppunti As Drawing.Image = Clipboard.GetImage
                            Bmp = New Drawing.Bitmap(ImgAppunti)
                        End Using
                        ' Saves with the encoder of the chosen filter, so the file's content
                        ' matches the extension added above.
                        Select Case Idx
                            Case 1
                                Bmp.Save(NomeFileRaster, System.Drawing.Imaging.ImageFormat.Bmp)
                            Case 2
                                Bmp.Save(NomeFileRaster, System.Drawing.Imaging.ImageFormat.Gif)
                            Case 3
                                Bmp.Save(NomeFileRaster, System.Drawing.Imaging.ImageFormat.Exif)
                            Case 4
                                Bmp.Save(NomeFileRaster, System.Drawing.Imaging.ImageFormat.Jpeg)
                            Case 5
                                Bmp.Save(NomeFileRaster, System.Drawing.Imaging.ImageFormat.Png)
                            Case 6
                                Bmp.Save(NomeFileRaster, System.Drawing.Imaging.ImageFormat.Tiff)
                        End Select
                        ' The raster is loaded from a copy in ThpTempDir rather than from the
                        ' saved file, because a Bitmap built from a file keeps that file open. The
                        ' copy's name is the full path length followed by the file name; e.g.
                        ' "C:\img\a.png" (12 characters) gives "12a.png".
                        NomeFileRasterTemp = IO.Path.Combine(ThpTempDir, NomeFileRaster.Length.ToString.Trim & _
                            IO.Path.GetFileName(NomeFileRaster))
                        File.Copy(NomeFileRaster, NomeFileRasterTemp, True)
                        Oggetto.Bmp = New Drawing.Bitmap(NomeFileRasterTemp, True)
                        ' FileRaster records the path the user saved to, not the temporary copy.
                        Oggetto.FileRaster = NomeFileRaster
                        ' A new raster starts unscaled, with its origin at the picked point, on
                        ' the active layer, with transparency off and the transparency colour
                        ' preset to white.
                        Oggetto.FattScalaX = 1
                        Oggetto.FattScalaY = 1
                        Oggetto.Origine.x = Origine.x
                        Oggetto.Origine.y = Origine.y
                        Oggetto.Layer = LayerActive
                        Oggetto.PaletteByLayer = False
                        Oggetto.TraspON = False
                        Oggetto.TraspColor = Drawing.Color.White
                        ' Undo record 12 holds the record code, ThpFinCAD and the new raster's
                        ' index; it is reached only if saving and loading succeeded.
                        ReindirFileUndo()
                        MemUndo.Write(Convert.ToInt16(12))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(IndexR)
                        MemUndo.Close()
                        Bmp.Dispose()
                        SaveFileDialogG23.Dispose()
                        AggiornaAutoGestioneProgetto()
                        RigeneraGrafica(False)
                        Cursor.Current = Cursors.Default
                    Catch ex As Exception
                        MessageBox.Show(MsgLoader.GetMsg(1716) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        If Bmp IsNot Nothing Then Bmp.Dispose()
                        ' After the decrement, IndexR is the index just before the new raster, so
                        ' deleting everything after it removes only the raster added above; e.g. 3
                        ' becomes 2 and the entry at 3 is removed.
                        IndexR -= 1
                        objCollRaster.DeleteAllEntRasterAfterIndex(IndexR)
                        SaveFileDialogG23.Dispose()
                        Cursor.Current = Cursors.Default
                    End Try
                End If
            End If
        ElseIf VarCmdS = 2 Then
            ' IndiceImmagine works in screen coordinates, so the picked world point is converted
            ' first. It returns -1 when no raster is found there, and VarCmdS then stays 2 so the
            ' user can pick again.
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                PuntoScreen.X = RealToScreenX(Origine.x) : PuntoScreen.Y = RealToScreenY(Origine.y) 'Converte in coordinate schermo
                IndexR = IndiceImmagine(PuntoScreen.X, PuntoScreen.Y)
                If IndexR <> -1 Then
                    EvidenziaRaster(IndexR, BufferGraphicPianta)
                    Oggetto = objCollRaster.EntRasterByIndex(IndexR)
                    ' Checked again because the clipboard may have changed since step 1.
                    If Not Clipboard.ContainsImage Then
                        MessageBox.Show(MsgLoader.GetMsg(1710), MsgLoader.GetMsg(458), _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Cursor.Current = Cursors.WaitCursor
                    ' Undo record 49 stores the raster's state before the bitmap is replaced:
                    ' index, origin, scale factors, layer, palette flag, transparency flag, colour
                    ' as ARGB and file path. These are followed by the Int16 1 and by what
                    ' SalvaRasterUndo writes, all before MemUndo is closed.
                    ReindirFileUndo()
                    MemUndo.Write(Convert.ToInt16(49))
                    MemUndo.Write(ThpFinCAD)
                    ' The index is written through LocalVarInteger(0), so it takes that element's
                    ' type, which whatever reads record 49 has to match.
                    LocalVarInteger(0) = IndexR
                    MemUndo.Write(LocalVarInteger(0))
                    MemUndo.Write(Oggetto.Origine.x)
                    MemUndo.Write(Oggetto.Origine.y)
                    MemUndo.Write(Oggetto.FattScalaX)
                    MemUndo.Write(Oggetto.FattScalaY)
                    MemUndo.Write(Oggetto.Layer)
                    MemUndo.Write(Oggetto.PaletteByLayer)
                    MemUndo.Write(Oggetto.TraspON)
                    MemUndo.Write(Oggetto.TraspColor.ToArgb)
                    MemUndo.Write(Oggetto.FileRaster)
                    MemUndo.Write(Convert.ToInt16(1))
                    SalvaRasterUndo()
                    MemUndo.Close()
                    ' Only the bitmap changes: the old one is disposed first, and FileRaster still
                    ' names the previous file.
                    Oggetto.Bmp.Dispose()
                    Oggetto.Bmp = New Drawing.Bitmap(Clipboard.GetImage)
                    AggiornaAutoGestioneProgetto()
                    RigeneraGrafica(False)
                    Cursor.Current = Cursors.Default
                    LblIstruz.Text = MsgLoader.GetMsg(1260)
                    ' Returns to step 1 with prompt 1260, so another paste can follow.
                    VarCmdS = 1
                    VarCmdOpDef = ""
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts a new raster at a picked point in a single step. CalcRaster.ImmagineDaPeriferica has
    ''' to return True and leave in NomeFileRaster the path of an existing file. Otherwise the
    ''' prompt is reset and nothing is added.
    ''' </summary>
    Private Sub RasterScan(ByVal StriCmd As String)
        Dim objCollRaster As CubeEntRaster = getActiveDocument.GetEntRaster(), Origine As CubeDoc.Types.co3d, Pex As Short
        Dim NomeFileRaster As String = "", NomeFileRasterTemp As String = "", IndexR As Short
        Dim Oggetto As CubeDoc.Types.RasterImage, CalcoloRaster As CalcRaster = New CalcRaster
        If VarCmdS = 1 Then 'Chiede immagine raster/bmp da inserire con layer attivo
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                P1Click = Origine
                DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                LblIstruz.Text = MsgLoader.GetMsg(1717)
                If CalcoloRaster.ImmagineDaPeriferica(NomeFileRaster) Then
                    If File.Exists(NomeFileRaster) Then
                        Try
                            Cursor.Current = Cursors.WaitCursor
                            ' Same insertion sequence as the clipboard paste, without the save
                            ' step: the image is loaded from a temporary copy, given default
                            ' properties, and recorded with undo code 12.
                            Oggetto = objCollRaster.AddNewEntRaster
                            IndexR = objCollRaster.GetCount - 1
                            NomeFileRasterTemp = IO.Path.Combine(ThpTempDir, NomeFileRaster.Length.ToString.Trim & IO.Path.GetFileName(NomeFileRaster))
                            File.Copy(NomeFileRaster, NomeFileRasterTemp, True)
                            Oggetto.Bmp = New Drawing.Bitmap(NomeFileRasterTemp, True)
                            Oggetto.FileRaster = NomeFileRaster
                            Oggetto.FattScalaX = 1
                            Oggetto.FattScalaY = 1
                            Oggetto.Origine.x = Origine.x
                            Oggetto.Origine.y = Origine.y
                            Oggetto.Layer = LayerActive
                            Oggetto.PaletteByLayer = False
                            Oggetto.TraspON = False
                            Oggetto.TraspColor = Drawing.Color.White
                            ReindirFileUndo()
                            MemUndo.Write(Convert.ToInt16(12))
                            MemUndo.Write(ThpFinCAD)
                            MemUndo.Write(IndexR)
                            MemUndo.Close()
                            Cursor.Current = Cursors.Default
                        Catch ex As Exception
                            MessageBox.Show(MsgLoader.GetMsg(1597) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ' Removes the raster added above by deleting everything after the
                            ' index before it. Exit Sub then skips the redraw, since the drawing
                            ' is unchanged.
                            IndexR -= 1
                            objCollRaster.DeleteAllEntRasterAfterIndex(IndexR)
                            Cursor.Current = Cursors.Default
                            LblIstruz.Text = MsgLoader.GetMsg(1260)
                            CalcoloRaster = Nothing
                            Exit Sub
                        End Try
                        ' Reached only on success. VarCmdS stays 1 because the command has one
                        ' step.
                        RigeneraGrafica(False)
                        AggiornaAutoGestioneProgetto()
                        LblIstruz.Text = MsgLoader.GetMsg(1260)
                        CalcoloRaster = Nothing
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(1707), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        CalcoloRaster = Nothing
                        Cursor.Current = Cursors.Default : Cursor.Show()
                        LblIstruz.Text = MsgLoader.GetMsg(1260)
                    End If
                Else
                    CalcoloRaster = Nothing
                    Cursor.Current = Cursors.Default : Cursor.Show()
                    LblIstruz.Text = MsgLoader.GetMsg(1260)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the bitmap of the raster at the picked point to the clipboard. Nothing in the drawing
    ''' changes, so no undo is written, and VarCmdS stays 1 so each new pick copies again.
    ''' </summary>
    Private Sub RasterCopiaAppunti(ByVal StriCmd As String)
        Dim objCollRaster As CubeEntRaster = getActiveDocument.GetEntRaster(), Origine As CubeDoc.Types.co3d, Pex As Short, PuntoScreen As Drawing.PointF, IndexR As Short
        If VarCmdS = 1 Then 'Chiede punto di base dell'immagine raster da copiare
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                PuntoScreen.X = RealToScreenX(Origine.x) : PuntoScreen.Y = RealToScreenY(Origine.y) 'Converte in coordinate schermo
                IndexR = IndiceImmagine(PuntoScreen.X, PuntoScreen.Y)
                If IndexR <> -1 Then
                    EvidenziaRaster(IndexR, BufferGraphicPianta)
                    Clipboard.Clear()
                    Clipboard.SetImage(objCollRaster.EntRasterByIndex(IndexR).Bmp)
                    MessageBox.Show(MsgLoader.GetMsg(1718), _
                        MsgLoader.GetMsg(1719), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rescales a raster so that a distance measured on it gets a typed length. Step 1 picks the
    ''' raster, steps 2 and 3 pick the reference points, and step 4 reads the new length. Both axes
    ''' are multiplied by the same ratio, so the aspect ratio is kept.
    ''' </summary>
    Private Sub RasterScalaDist(ByVal StriCmd As String)
        Dim objCollRaster As CubeEntRaster = getActiveDocument.GetEntRaster(), Origine As CubeDoc.Types.co3d, Pex As Short
        Dim PuntoScreen As Drawing.PointF, IndexR As Short, Risp As Double
        If VarCmdS = 1 Then 'Chiede punto di base dell'immagine raster da modificare
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                PuntoScreen.X = RealToScreenX(Origine.x) : PuntoScreen.Y = RealToScreenY(Origine.y) 'Converte in coordinate schermo
                IndexR = IndiceImmagine(PuntoScreen.X, PuntoScreen.Y)
                If IndexR <> -1 Then
                    ' The raster index is kept in LocalVarInteger(0) because it is used again in
                    ' step 4, in a later call.
                    LocalVarInteger(0) = IndexR
                    EvidenziaRaster(IndexR, BufferGraphicPianta)
                    LblIstruz.Text = MsgLoader.GetMsg(435)
                    VarCmdS = 2
                    VarCmdOpDef = ""
                End If
            End If
        ElseIf VarCmdS = 2 Then 'Chiede primo punto di riferimento distanza
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                P1Click = Origine
                DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                LblIstruz.Text = MsgLoader.GetMsg(834)
                VarCmdS = 3 : VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 3 Then 'Chiede secondo punto di riferimento distanza
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                P2Click = Origine
                DisegnaCrocetta(P2Click.x, P2Click.y, BufferGraphicPianta)
                ' Plane distance between the two reference points in world units; e.g. (0,0) and
                ' (30,40) give 50.
                LocalVarDouble(0) = Math.Sqrt(((P2Click.x - P1Click.x) ^ 2) + ((P2Click.y - P1Click.y) ^ 2))
                ' Coincident points would make step 4 divide by zero, so the command stays in step
                ' 3 and waits for another point.
                If LocalVarDouble(0) = 0 Then Exit Sub
                LblIstruz.Text = MsgLoader.GetMsg(1720) & " " & MyOutFormat(LocalVarDouble(0), dec_mis, 0) & _
                    ", " & MsgLoader.GetMsg(1721) & " {" & MyOutFormat(LocalVarDouble(0), dec_mis, 0) & "}"
                VarCmdS = 4
                ' The measured distance becomes the default answer, so accepting it gives a ratio
                ' of 1 and leaves the scale unchanged.
                VarCmdOpDef = MyOutFormat(LocalVarDouble(0), dec_mis, 0)
            End If
        ElseIf VarCmdS = 4 Then
            ' The typed length arrives in Risp through EstraiCoordinate's fourth argument, and the
            ' return value is ignored. Risp starts at 0 on each call, so input that yields no
            ' value falls into the check below.
            Call EstraiCoordinate(StriCmd, Origine, Pex, Risp, "") : VarCmdOpDef = ""
            ' Zero or negative lengths are refused and step 4 repeats with no default answer.
            If Risp <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1722), MsgLoader.GetMsg(458), _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' The raster's state is stored for undo with code 13 before the factors change.
            MemorizzaDatiUndoRaster(LocalVarInteger(0), False, 13)
            Dim Oggetto As CubeDoc.Types.RasterImage = objCollRaster.EntRasterByIndex(LocalVarInteger(0))
            ' Existing factors are multiplied rather than replaced; e.g. factor 1.5, measured 50,
            ' typed 100 gives 1.5 × 100 / 50 = 3.
            Oggetto.FattScalaX = Oggetto.FattScalaX * Risp / LocalVarDouble(0)
            Oggetto.FattScalaY = Oggetto.FattScalaY * Risp / LocalVarDouble(0)
            AggiornaAutoGestioneProgetto()
            RigeneraGrafica(False)
            LblIstruz.Text = MsgLoader.GetMsg(1261)
            VarCmdS = 1
            VarCmdOpDef = ""
        End If
    End Sub

    ''' <summary>
    ''' Sets a raster's scale factors directly. Step 1 picks the raster and offers its current
    ''' factors, "x,y", as the default answer. Step 2 reads the new pair.
    ''' </summary>
    Private Sub RasterScala(ByVal StriCmd As String)
        Dim objCollRaster As CubeEntRaster = getActiveDocument.GetEntRaster(), Origine As CubeDoc.Types.co3d, Pex As Short, PuntoScreen As Drawing.PointF, IndexR As Short
        Dim Oggetto As CubeDoc.Types.RasterImage
        If VarCmdS = 1 Then 'Chiede punto di base dell'immagine raster da modificare
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                PuntoScreen.X = RealToScreenX(Origine.x) : PuntoScreen.Y = RealToScreenY(Origine.y) 'Converte in coordinate schermo
                IndexR = IndiceImmagine(PuntoScreen.X, PuntoScreen.Y)
                If IndexR <> -1 Then
                    Oggetto = objCollRaster.EntRasterByIndex(IndexR)
                    LocalVarInteger(0) = IndexR
                    EvidenziaRaster(IndexR, BufferGraphicPianta)
                    LblIstruz.Text = MsgLoader.GetMsg(1723) & " {" & MyOutFormat(Oggetto.FattScalaX, dec_coord, 0) & "," & MyOutFormat(Oggetto.FattScalaY, dec_coord, 0) & "}"
                    VarCmdS = 2
                    VarCmdOpDef = MyOutFormat(Oggetto.FattScalaX, dec_coord, 0) & "," & MyOutFormat(Oggetto.FattScalaY, dec_coord, 0)
                End If
            End If
        ElseIf VarCmdS = 2 Then
            ' The pair is parsed as a coordinate, with x taken as the horizontal factor and y as
            ' the vertical one.
            If EstraiCoordinate(StriCmd, Origine, Pex, 0, "") Then
                ' Both factors have to be positive; otherwise the warning is shown and step 2
                ' repeats.
                If Origine.x <= 0 Or Origine.y <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1724), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    ' Stored for undo with code 13 first. Unlike RasterScalaDist, the typed values
                    ' replace the factors instead of multiplying them.
                    MemorizzaDatiUndoRaster(LocalVarInteger(0), False, 13)
                    Oggetto = objCollRaster.EntRasterByIndex(LocalVarInteger(0))
                    Oggetto.FattScalaX = Origine.x
                    Oggetto.FattScalaY = Origine.y
                    AggiornaAutoGestioneProgetto()
                    RigeneraGrafica(False)
                    LblIstruz.Text = MsgLoader.GetMsg(1261)
                    VarCmdS = 1
                    VarCmdOpDef = ""
                End If
            End If
        End If
    End Sub

#End Region

End Class
