' Imports raster images and shapefile geometry into the active document through an external
' helper, and writes the document out as KML. Each import starts gis_exe.exe with a "~"-separated
' argument whose first field differs (1 for raster, 2 for shape) and blocks until it exits. It
' then reads a temporary file from ThpTempDir; if that file is absent, nothing is imported and the
' function returns False. Before adding entities, each import writes an undo record through
' ReindirFileUndo and MemUndo. The section helpers scan drawing entities of types 11, 13 and 15,
' whose Flag holds a section id. CreaFileKML writes the header and styles, hands points, CAD and
' rasters to the Insert routines, then packs the result with Comprimi.
Imports CubeADriver
Imports System.IO
Imports System.Drawing.Imaging
Imports CubeDoc.Types
Imports CubeDoc
Imports System.Drawing
Imports RefSystemDatum

Partial Public Class InOutData
    ''' <summary>
    ''' Runs only when the point names a resource file that no longer exists, and then looks for a
    ''' PNG beside the job. The folder is FileTHP with ".fileExtens" removed and spaces turned into
    ''' underscores. The file name is the point name with \ . / : turned into _, then "_l" and
    ''' idLibretto. With extension "ext", job "C:\lav\scavo 1.ext", point "P.1" and booklet 3, it
    ''' tries "C:\lav\scavo_1\P_1_l3.png". Risorsa changes only if that file exists.
    ''' </summary>
    Private Sub VerificaFileRisorsa(ByRef Pto As CubeDoc.CubePuntoTopo, ByVal FileTHP As String)
        If Pto.Risorsa <> "" Then
            If Not System.IO.File.Exists(Pto.Risorsa) Then
                Dim Rsr As String = FileTHP.Replace("." & var_globalGPS.fileExtens, "").Replace(" ", "_") & "\" & Pto.Nome.Replace("\", "_").Replace(".", "_").Replace("/", "_").Replace(":", "_") & "_l" & Pto.idLibretto.ToString.Trim & ".png"
                If System.IO.File.Exists(Rsr) Then
                    Pto.Risorsa = Rsr
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the 1-based index within EntDisPianta of the first type 11, 13 or 15 entity whose
    ''' Flag equals idSez, or -1 when there is none.
    ''' </summary>
    Private Function IndiceSezById(ByVal idSez As Short) As Integer
        Dim CubeEntDisegni As CubeEntDisPianta = var_global.getActiveDocument.GetEntDisPianta

        For i As Integer = 1 To CubeEntDisegni.GetCount
            Dim Dis As CubeDoc.Types.Disegno = CubeEntDisegni.EntDisPiantaByIndex(i)
            If Dis.Tipo = 11 Or Dis.Tipo = 13 Or Dis.Tipo = 15 Then
                If Dis.Flag = idSez Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Makes the same scan as IndiceSezById but reports only whether a match exists.
    ''' </summary>
    Private Function idSezioneEsistente(ByVal idSez As Short) As Boolean
        Dim CubeEntDisegni As CubeEntDisPianta = var_global.getActiveDocument.GetEntDisPianta

        For i As Integer = 1 To CubeEntDisegni.GetCount
            Dim Dis As CubeDoc.Types.Disegno = CubeEntDisegni.EntDisPiantaByIndex(i)
            If Dis.Tipo = 11 Or Dis.Tipo = 13 Or Dis.Tipo = 15 Then
                If Dis.Flag = idSez Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the smallest id from 1 to 32760 that no type 11, 13 or 15 entity uses as its Flag,
    ''' or -1 when all are taken. With flags 1, 2 and 4 in use, it returns 3. Each candidate rescans
    ''' the whole collection, so the cost grows with entity count times the first free id.
    ''' </summary>
    Private Function idSezioneLibero() As Short

        Dim CubeEntDisegni As CubeEntDisPianta = var_global.getActiveDocument.GetEntDisPianta

        ' The upper bound stays below Short.MaxValue (32767), so the Short loop variable cannot
        ' overflow when it increments.
        For idAttuale As Short = 1 To 32760
            For i As Integer = 1 To CubeEntDisegni.GetCount
                Dim Dis As CubeDoc.Types.Disegno = CubeEntDisegni.EntDisPiantaByIndex(i)
                If Dis.Tipo = 11 Or Dis.Tipo = 13 Or Dis.Tipo = 15 Then
                    If Dis.Flag = idAttuale Then
                        ' A taken id jumps to the label before Next, which skips the Return and
                        ' tries the next candidate.
                        GoTo ProxScp
                    End If
                End If
            Next
            Return idAttuale
ProxScp:
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Gets a georeferenced image from the helper, asks the user where to save it and in which
    ''' format, and adds it as a new raster on the active layer. It returns True whenever
    ''' propras.tmp exists, even if the user cancels the save dialog. It returns False when the file
    ''' is absent or something fails.
    ''' </summary>
    Public Function ImportaFileRasterGIS() As Boolean
        Dim d As CubeDocument = var_global.getActiveDocument
        d.GetLayers()
        Dim CubeEntDisegni As CubeEntRaster = d.GetEntRaster

        Dim NewName As String = IO.Path.Combine(var_global.ThpTempDir, "impgis.bmp")
        Try
            Dim Process As New Process
            Process.StartInfo.FileName = "gis_exe.exe"
            Process.StartInfo.UseShellExecute = True
            ' The whole argument is one quoted string, " 1~<bitmap path>~<placement file>". The
            ' code later reads impgis.bmp and propras.tmp from these same paths.
            Process.StartInfo.Arguments = """ 1~" & NewName & "~" & var_global.ThpTempDir & "\" & "propras.tmp"""
            Process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
            Process.Start()
            ' WaitForExit blocks the calling thread until the helper closes, so the existence
            ' check below sees whatever it left behind.
            Process.WaitForExit()
            Process.Dispose()
            If System.IO.File.Exists(var_global.ThpTempDir & "\propras.tmp") Then
                Dim x, y, ScsG As Double

                Using r As New StreamReader(var_global.ThpTempDir & "\propras.tmp", System.Text.Encoding.Default)
                    ' Val yields 0 for a missing or non-numeric line and always reads a period as
                    ' the decimal separator, so a short file gives origin or scale 0 instead of an
                    ' exception.
                    x = Val(r.ReadLine)
                    y = Val(r.ReadLine)
                    ScsG = Val(r.ReadLine)
                    r.Close()
                End Using

                MessageBox.Show(MsgLoader.GetMsg(2444), MsgLoader.GetMsg(862), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Using SaveFileDialog As New System.Windows.Forms.SaveFileDialog
                    With SaveFileDialog
                        .FileName = ""
                        ' The order of the six filter entries must match the FilterIndex cases
                        ' below (1 = bmp … 6 = tif).
                        .Filter = MsgLoader.GetMsg(1404) & " (*.bmp)|*.bmp|" & MsgLoader.GetMsg(1405) & " (*.gif)|*.gif|" & MsgLoader.GetMsg(1406) & " (*.exif)|*.exif|" & MsgLoader.GetMsg(1407) & " (*.jpg)|*.jpg|" & MsgLoader.GetMsg(1408) & " (*.png)|*.png|" & MsgLoader.GetMsg(1409) & " (*.tif)|*.tif"
                        .FilterIndex = 0
                        If .ShowDialog() = DialogResult.OK Then
                            Dim NomeFile As String = .FileName
                            Dim fil As Short = .FilterIndex
                            ' Appends the extension for the chosen filter when the typed name
                            ' lacks it, ignoring case. "map" with filter 4 becomes "map.jpg",
                            ' while "MAP.JPG" stays as it is.
                            Select Case fil
                                Case 1
                                    If Not NomeFile.ToLower.EndsWith(".bmp") Then
                                        NomeFile = NomeFile & ".bmp"
                                    End If
                                Case 2
                                    If Not NomeFile.ToLower.EndsWith(".gif") Then
                                        NomeFile = NomeFile & ".gif"
                                    End If
                                Case 3
                                    If Not NomeFile.ToLower.EndsWith(".exif") Then
                                        NomeFile = NomeFile & ".exif"
                                    End If
                                Case 4
                                    If Not NomeFile.ToLower.EndsWith(".jpg") Then
                                        NomeFile = NomeFile & ".jpg"
                                    End If
                                Case 5
                                    If Not NomeFile.ToLower.EndsWith(".png") Then
                                        NomeFile = NomeFile & ".png"
                                    End If
                                Case 6
                                    If Not NomeFile.ToLower.EndsWith(".tif") Then
                                        NomeFile = NomeFile & ".tif"
                                    End If
                            End Select
                            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            Dim FFri As String

                            ' The raster entry is created before any file work. Its index is the
                            ' collection count right after adding, which the undo record and the
                            ' error path both rely on.
                            Dim NewRasterImage As CubeDoc.Types.RasterImage = CubeEntDisegni.AddNewEntRaster
                            Dim UltimoInserito As Short = CubeEntDisegni.GetCount


                            ' Writes undo record 12: ThpFinCAD, then the index of the new raster.
                            ' The record is closed before conversion starts, so it exists even if
                            ' the steps below fail.
                            var_global.ReindirFileUndo()
                            var_global.MemUndo.Write(Convert.ToInt16(12))
                            var_global.MemUndo.Write(var_global.ThpFinCAD)
                            var_global.MemUndo.Write(UltimoInserito)
                            var_global.MemUndo.Close()
                            Try
                                ' The Bitmap keeps impgis.bmp locked until Dispose, which is why
                                ' the delete below comes only after BmpNewFile.Dispose.
                                Dim BmpNewFile As New System.Drawing.Bitmap(NewName)
                                Select Case fil
                                    Case 1
                                        BmpNewFile.Save(NomeFile, ImageFormat.Bmp)
                                    Case 2
                                        BmpNewFile.Save(NomeFile, ImageFormat.Gif)
                                    Case 3
                                        BmpNewFile.Save(NomeFile, ImageFormat.Exif)
                                    Case 4
                                        BmpNewFile.Save(NomeFile, ImageFormat.Jpeg)
                                    Case 5
                                        BmpNewFile.Save(NomeFile, ImageFormat.Png)
                                    Case 6
                                        BmpNewFile.Save(NomeFile, ImageFormat.Tiff)
                                End Select

                                ' Builds a temporary copy name from the saved path's length plus
                                ' its file name. For example, "C:\img\a.png" (12 characters)
                                ' becomes ThpTempDir\12a.png.
                                FFri = IO.Path.Combine(var_global.ThpTempDir, NomeFile.Length.ToString.Trim & IO.Path.GetFileName(NomeFile))

                                System.IO.File.Copy(NomeFile, FFri, True)

                                ' The raster is loaded from the temporary copy, so the file the
                                ' user saved is not held open by the Bitmap. The second argument
                                ' turns on ICM colour management.
                                NewRasterImage.Bmp = New System.Drawing.Bitmap(FFri, True)
                                NewRasterImage.FileRaster = NomeFile
                                ' The third value in propras.tmp scales both axes equally.
                                NewRasterImage.FattScalaX = ScsG
                                NewRasterImage.FattScalaY = ScsG
                                NewRasterImage.Origine.x = x
                                NewRasterImage.Origine.y = y
                                NewRasterImage.Layer = var_global.LayerActive
                                NewRasterImage.PaletteByLayer = False
                                NewRasterImage.TraspON = False
                                NewRasterImage.TraspColor = Color.White

                                BmpNewFile.Dispose()

                                System.IO.File.Delete(NewName)

                                System.Windows.Forms.Cursor.Current = Cursors.Default
                            Catch er As Exception
                                MessageBox.Show(MsgLoader.GetMsg(1716) & vbCrLf & er.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                ' Removes every raster after the previous count, which deletes the
                                ' entry added above. For example, a count of 5 after adding gives
                                ' 4, so index 5 onward is removed.
                                UltimoInserito -= 1
                                CubeEntDisegni.DeleteAllEntRasterAfterIndex(UltimoInserito)
                                SaveFileDialog.Dispose()
                                System.Windows.Forms.Cursor.Current = Cursors.Default
                                Return False
                            End Try

                        End If
                    End With
                End Using
                Try
                    ' Brings the main window back to the front after the helper window. A failure
                    ' here is ignored because the import has already succeeded.
                    AppActivate(var_globalGPS.NomeProdotto)
                Catch ex As Exception
                End Try
                Return True
            End If


        Catch ex As Exception
            ' Covers failures to start the helper or to read its placement file.
            MessageBox.Show(MsgLoader.GetMsg(2445) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads polylines and points written by the helper into the binary file inpshp.tmp, adds them
    ''' to the document, and widens the global MinX/MinY/MaxX/MaxY extents. Type codes 1 and 2
    ''' become polylines and 5 becomes a topo point. Other codes are skipped and advance no
    ''' coordinate. It returns True once the file has been read.
    ''' </summary>
    Public Function ImportaFileShape() As Boolean
        Dim d As CubeDocument = var_global.getActiveDocument
        Dim CubeLayers As CubeLayers = d.GetLayers()
        Dim CubePuntiTopo As CubePuntiTopo = d.GetPuntiTopo
        Dim CubeEntDisegni As CubeEntDisPianta = d.GetEntDisPianta

        Dim FilDBase As String = var_global.ThpTempDir & "\inpshp.tmp"

        Try
            Dim Process As New Process
            Process.StartInfo.FileName = "gis_exe.exe"
            Process.StartInfo.UseShellExecute = True
            ' Unlike the raster call, the closing quote follows the temporary path, and the
            ' product name and the language code follow it as further "~" fields.
            Process.StartInfo.Arguments = """ 2~" & FilDBase & """~" & var_globalGPS.NomeProdotto & "~" & rito.checkLanguage().ToString
            Process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
            Process.Start()
            Process.WaitForExit()
            Process.Dispose()
            If System.IO.File.Exists(var_global.ThpTempDir & "\inpshp.tmp") Then
                Dim ToT As Integer
                Dim a, ABG As Integer
                Dim Tipi() As Short = New Short(0) {}
                Dim ID_Obj() As Integer = New Integer(0) {}
                Dim X() As Double = New Double(0) {}
                Dim Y() As Double = New Double(0) {}
                Dim Z() As Double = New Double(0) {}
                Dim IdLayer() As Integer = New Integer(0) {}
                Dim NomeLayer() As String = New String(0) {}

                ' Layout: an Int32 layer count, then that many length-prefixed strings (stored
                ' from index 1), an Int32 object count ToT, and one more Int32. Six arrays follow,
                ' each preceded by an Int32 upper bound a, then a + 1 values.
                Using Reader As New System.IO.BinaryReader(File.Open(var_global.ThpTempDir & "\inpshp.tmp", FileMode.Open))
                    Dim TotLayer As Integer = Reader.ReadInt32
                    ReDim NomeLayer(TotLayer)
                    For i As Integer = 1 To TotLayer
                        NomeLayer(i) = Reader.ReadString
                    Next

                    ToT = Reader.ReadInt32
                    ABG = Reader.ReadInt32

                    a = Reader.ReadInt32
                    ' ReDim with a allocates elements 0..a, so the stored value must be the upper
                    ' bound, not the count. The object loops below start at 1 and never read
                    ' element 0.
                    ReDim Tipi(a)
                    For i As Integer = 0 To a
                        Tipi(i) = Reader.ReadInt16
                    Next

                    a = Reader.ReadInt32
                    ReDim ID_Obj(a)
                    For i As Integer = 0 To a
                        ID_Obj(i) = Reader.ReadInt32
                    Next

                    a = Reader.ReadInt32
                    ReDim IdLayer(a)
                    For i As Integer = 0 To a
                        IdLayer(i) = Reader.ReadInt32
                    Next

                    a = Reader.ReadInt32
                    ReDim X(a)
                    For i As Integer = 0 To a
                        X(i) = Reader.ReadDouble
                    Next

                    a = Reader.ReadInt32
                    ReDim Y(a)
                    For i As Integer = 0 To a
                        Y(i) = Reader.ReadDouble
                    Next

                    a = Reader.ReadInt32
                    ReDim Z(a)
                    For i As Integer = 0 To a
                        Z(i) = Reader.ReadDouble
                    Next
                    Reader.Close()
                End Using

                ' Writes undo record 106: ThpFinCAD, then the counts of drawing entities, topo
                ' points and layers as they were before the import.
                var_global.ReindirFileUndo()
                var_global.MemUndo.Write(Convert.ToInt16(106))
                var_global.MemUndo.Write(var_global.ThpFinCAD)
                a = CubeEntDisegni.GetCount
                var_global.MemUndo.Write(a)

                a = CubePuntiTopo.GetCount
                var_global.MemUndo.Write(a)

                a = CubeLayers.GetCount
                var_global.MemUndo.Write(a)
                var_global.MemUndo.Close()

                a = CubeEntDisegni.GetCount
                CubePuntiTopo.GetCount()

                Dim TotLine As Integer = 0
                Dim TotPto As Integer = 0

                ' Only codes 1 and 2 (lines) and 5 (points) are tallied here, matching the types
                ' the main loop creates.
                For i As Integer = 1 To ToT
                    Select Case Tipi(i)
                        Case 1, 2
                            TotLine += 1
                        Case 5
                            TotPto += 1
                    End Select

                Next

                Try
                    ' Seeds the extents from the first coordinate the first time only. If the
                    ' arrays have no element 1, the exception is swallowed and the extents stay as
                    ' they were.
                    If Not var_globalGPS.FattoMinMax Then
                        var_global.MinX = X(1)
                        var_global.MinY = Y(1)
                        var_global.MaxX = X(1)
                        var_global.MaxY = Y(1)
                        var_globalGPS.FattoMinMax = True
                    End If
                Catch ex As Exception

                End Try

                ' LineLetti is one cursor into X, Y and Z shared by all objects in order. Each
                ' polyline uses ID_Obj(i) coordinates and each point uses one. For example, a
                ' 3-vertex line, a point, then a 2-vertex line use coordinates 1–3, 4 and 5–6.
                Dim LineLetti As Integer = 0
                Dim OggLetti As Integer = 0
                Dim PtiLetti As Integer = 0

                For i As Integer = 1 To ToT
                    Select Case Tipi(i)
                        Case 1, 2
                            OggLetti += 1
                            Dim NewDis As CubeDoc.Types.Disegno = CubeEntDisegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                            NewDis.Layer = LayerByName(NomeLayer(IdLayer(i)), True)
                            NewDis.Colore = 1
                            NewDis.TipoLin = var_global.ImpostDis(2)
                            NewDis.Spessore = var_global.ImpostDis(3)

                            ' For polylines, ID_Obj holds the vertex count. The vertices fill
                            ' slots 1..n of a Vertex array sized 0..n.
                            NewDis.Num = ID_Obj(i)

                            ' IdLayer(i) indexes the 1-based NomeLayer array read above.
                            ReDim NewDis.Vertex(ID_Obj(i))

                            For J As Integer = 1 To ID_Obj(i)
                                LineLetti += 1


                                ' Vertices past 32760 still advance LineLetti, so later objects
                                ' stay aligned with their coordinates. Their Vertex slots keep
                                ' their default values and do not affect the extents.
                                If J <= 32760 Then
                                    NewDis.Vertex(J).x = X(LineLetti)
                                    NewDis.Vertex(J).y = Y(LineLetti)
                                    NewDis.Vertex(J).z = Z(LineLetti)


                                    If NewDis.Vertex(J).x < var_global.MinX Then var_global.MinX = NewDis.Vertex(J).x
                                    If NewDis.Vertex(J).y < var_global.MinY Then var_global.MinY = NewDis.Vertex(J).y

                                    If NewDis.Vertex(J).x > var_global.MaxX Then var_global.MaxX = NewDis.Vertex(J).x
                                    If NewDis.Vertex(J).y > var_global.MaxY Then var_global.MaxY = NewDis.Vertex(J).y
                                End If
                            Next

                            ' Code 1 gives Flag 0 and code 2 gives Flag 1. Otherwise the two codes
                            ' are imported the same way.
                            If Tipi(i) = 1 Then
                                NewDis.Flag = 0
                            ElseIf Tipi(i) = 2 Then
                                NewDis.Flag = 1
                            End If
                        Case 5
                            LineLetti += 1
                            PtiLetti += 1
                            ' A point uses exactly one coordinate from the shared cursor.
                            Dim NewPto As CubeDoc.CubePuntoTopo = CubePuntiTopo.AddNewPoint
                            ' Point names run 1, 2, 3… within this import only; a name the
                            ' job already holds gets a duplicate number (1 becomes 1(2)).
                            NewPto.Nome = CubePuntiTopo.FindUniqueDuplicateName(PtiLetti.ToString())
                            ' The three assignments rebuild Pos one coordinate at a time. The net
                            ' result is (X, Y, Z) at the cursor.
                            NewPto.Pos = New CubeDoc.Types.co3d(X(LineLetti), NewPto.Pos.y, NewPto.Pos.z)
                            NewPto.Pos = New CubeDoc.Types.co3d(NewPto.Pos.x, Y(LineLetti), NewPto.Pos.z)
                            NewPto.Pos = New CubeDoc.Types.co3d(NewPto.Pos.x, NewPto.Pos.y, Z(LineLetti))

                            If X(LineLetti) < var_global.MinX Then var_global.MinX = X(LineLetti)
                            If Y(LineLetti) < var_global.MinY Then var_global.MinY = Y(LineLetti)

                            If X(LineLetti) > var_global.MaxX Then var_global.MaxX = X(LineLetti)
                            If Y(LineLetti) > var_global.MaxY Then var_global.MaxY = Y(LineLetti)

                            NewPto.Code = ""
                            NewPto.Descrizione = ""
                            NewPto.Tipo = 1
                            NewPto.Layer = LayerByName(NomeLayer(IdLayer(i)), True)
                            NewPto.Risorsa = ""
                            NewPto.NomeFont = "Arial"
                            NewPto.HFont = 4
                            NewPto.OffsetX = 1.1
                            NewPto.OffsetY = 0.6666667
                            NewPto.ColoreTxt = var_global.ImpostDis(1)
                            NewPto.ColoreSimb = var_global.ImpostDis(1)
                            NewPto.DimSimb = 2
                            NewPto.RotSimb = 0
                            NewPto.Simbolo = 1
                            NewPto.Sel = False
                            NewPto.Etichetta = "[nome]"
                            NewPto.idLibretto = 0
                    End Select
                Next

                ' Called once, after every vertex and point has updated the extents.
                var_globalGPS.FattoreScalaPixel()

                X = Nothing
                Y = Nothing
                Z = Nothing
                ID_Obj = Nothing
                Tipi = Nothing
                IdLayer = Nothing
                NomeLayer = Nothing


                Try
                    ' The window title to activate comes from the registry key "generale/nomeprg",
                    ' falling back to NomeProdotto.
                    AppActivate(GetSetting(var_globalGPS.ChiaveRegistroN, "generale", "nomeprg", var_globalGPS.NomeProdotto))
                Catch ex As Exception
                End Try
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2445) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return False
    End Function



    ''' <summary>
    ''' Writes a UTF-8 KML file without a byte-order mark, then packs it with its attachments into a
    ''' .kmz. An idxLib of 0 names the document after the product; any other value uses that
    ''' booklet's title. Points are written first, CAD entities only when expCAD is set, and rasters
    ''' last. GFIntoKML and AltQuotaIni are passed to both point and CAD writers. The only return is
    ''' True, and exceptions reach the caller.
    ''' </summary>
    Public Function CreaFileKML(ByRef NomeFile As String, ByVal expGPSDATA As Boolean, ByVal expDB As Boolean, ByVal expFoto As Boolean, ByVal expCAD As Boolean, ByVal Alpha As String, ByVal Spess As String, ByVal TipoAlti As Short, ByVal idxLib As Short, ByVal Solo2D As Boolean, ByVal SiETRF2000 As Boolean) As Boolean
        Using Writer As New StreamWriter(NomeFile, False, New System.Text.UTF8Encoding(False))
            Writer.WriteLine("<?xml version=" & """1.0""" & " encoding=" & """UTF-8""?>")
            Writer.WriteLine("<kml xmlns=" & """http://www.opengis.net/kml/2.2""" & ">")
            Writer.WriteLine("<Document>")
            If idxLib = 0 Then
                Writer.WriteLine("<name>" & MsgLoader.GetMsg(15100) & " " & var_globalGPS.NomeProdotto & "</name>")
            Else
                Writer.WriteLine("<name>" & var_global.LibrettiMisure(idxLib).Titolo & "</name>")
            End If

            Dim GFIntoKML As New CalcGPS

            ' The styles must come before the placemarks so that the "colorN" ids they use are
            ' already defined.
            ScriviStiliKML(Writer, Alpha, Spess)

            Dim DirFile As String = ""
            ' Takes the text before the last "\" or "/" as the folder. "C:\out\a.kml" gives "C:\out".
            For i As Integer = Len(NomeFile) To 1 Step -1
                If Mid(NomeFile, i, 1) = "\" Or Mid(NomeFile, i, 1) = "/" Or Mid(NomeFile, i - 1) = ":" Then
                    DirFile = Mid(NomeFile, 1, i - 1)
                    Exit For
                End If
            Next i
            ' ListFileAllegati and DirFile go to both InsertPuntiTopoKML and Comprimi.
            Dim ListFileAllegati() As String = Nothing

            Dim AltQuotaIni As Double

            InsertPuntiTopoKML(DirFile, Writer, expGPSDATA, expDB, expFoto, ListFileAllegati, idxLib, TipoAlti, Solo2D, SiETRF2000, GFIntoKML, AltQuotaIni)

            If expCAD Then
                InsertCADToKML(Writer, idxLib, TipoAlti, Solo2D, SiETRF2000, GFIntoKML, AltQuotaIni)
            End If

            InsertRasterKML(Writer, idxLib, SiETRF2000, GFIntoKML)

            Writer.WriteLine("</Document>")
            Writer.WriteLine("</kml>")
            ' The KML is closed and flushed before Comprimi reads it from disk.
            Writer.Close()

            GFIntoKML = Nothing

            ' The .kmz path comes from the lowercased KML path, so its name is entirely lowercase.
            Dim NomeZipKmz As String = Replace(NomeFile.ToLower, ".kml", ".kmz", 1, -1, CompareMethod.Binary)


            Comprimi(DirFile, NomeFile, NomeZipKmz, ListFileAllegati)

        End Using
        Return True
    End Function

    ''' <summary>
    ''' Writes 256 styles, "color0" to "color255", one for each global palette entry. KML colours
    ''' are aabbggrr hex. Lines use the caller's Alpha and width Spess, while polygon fill always
    ''' uses alpha 40 hex. For example, R=255, G=0, B=16 with Alpha "ff" gives ff1000ff.
    ''' </summary>
    Private Sub ScriviStiliKML(ByVal Writer As StreamWriter, ByVal Alpha As String, ByVal Spess As String)

        Dim Cc As Short
        For Cc = 0 To 255S
            Writer.WriteLine("  <Style id=" & """color" & Cc.ToString.Trim & """" & ">")
            Writer.WriteLine("    <LineStyle>")
            Dim RCol, BCol, GCol As String
            BCol = Hex(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Cc).B).Trim
            GCol = Hex(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Cc).G).Trim
            RCol = Hex(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(Cc).R).Trim

            ' Hex drops leading zeros, so single-digit channels are padded to keep each one two
            ' characters wide.
            If BCol.Length = 1 Then BCol = "0" & BCol
            If GCol.Length = 1 Then GCol = "0" & GCol
            If RCol.Length = 1 Then RCol = "0" & RCol

            Writer.WriteLine("      <color>" & Alpha & BCol & GCol & RCol & "</color>")

            Writer.WriteLine("      <width>" & Spess & "</width>")
            Writer.WriteLine("    </LineStyle>")
            Writer.WriteLine("    <PolyStyle>")
            Writer.WriteLine("      <color>" & "40" & BCol & GCol & RCol & "</color>")
            Writer.WriteLine("      <colorMode>normal</colorMode>")
            Writer.WriteLine("      <fill>1</fill>")
            Writer.WriteLine("      <outline>1</outline>")
            Writer.WriteLine("    </PolyStyle>")
            Writer.WriteLine("  </Style>")
        Next Cc
    End Sub


    Public Sub ControllaPunto(ByVal Est As Double, ByVal Nord As Double, ByRef Latitudine As Double, ByRef Longitudine As Double, ByVal Altitudine As Double)

    End Sub


End Class
