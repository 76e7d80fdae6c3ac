' Builds triangulated terrain meshes in the active drawing from two sources: a point grid that an
' external program writes to a temporary file, and an SRTM3 .hgt elevation tile. Both paths fill
' row-by-column arrays of X, Y and Z. Each path then writes an undo record holding the current
' entity count before drawing anything. Finally, each grid cell is split into two three-vertex
' Face3D entities on the active layer, styled from ImpostDis(1..3). For SRTM, CaricaGrigliaSRTM
' loads the tile into a column/row grid, and QuotaSRTM3 interpolates a height for every mesh node
' from it; the grid origin and cell size come from converting tile corners with CalcGPS.
Imports CubeAdriver
Imports CubeDoc
Imports CubeDoc.Types
Imports MappeInternet
Imports Pregeo1060


''' <summary>
''' Stateless holder of the mesh procedures; all working data lives in locals, and shared program
''' state is read from globals such as LayerActive, ImpostDis and the undo stream.
''' </summary>
Public Class CalcDTM

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Launches ge_exe.exe and waits for it to finish, then reads back the grid it wrote and turns
    ''' it into a mesh. If the result file is missing, nothing is drawn and no message is shown. Any
    ''' exception is reported with its message, and the cleanup after the Try still runs.
    ''' </summary>
    Public Sub DTMdaGoogle(ByVal idxLib As Short)
        Dim CubeEnt As CubeEntDisPianta = getActiveDocument().GetEntDisPianta()
        Dim vetX(,) As Double, vetY(,) As Double, vetZ(,) As Double
        Dim NumRighe As Integer, NumColonne As Integer, i As Integer, k As Integer, Cont As Integer
        Dim FusoD As Short
        Dim YD As Double, XD As Double, QuotaD As Double
        Dim CalcGPS As New CalcGPS
        ReDim vetX(0, 0)
        ReDim vetY(0, 0)
        ReDim vetZ(0, 0)
        Dim NumEnt As Integer
        Dim FuD As Short = 0
        Try
            Dim WProc As New Process
            ' The result file path is passed on the command line after a numeric prefix and "~";
            ' FuD is still 0 here, so the prefix sent is always 2.
            WProc.StartInfo.FileName = "ge_exe.exe"
            WProc.StartInfo.UseShellExecute = True
            If FuD = 1 Then
                WProc.StartInfo.Arguments = " 3~" & var_global.ThpTempDir & "\dtmge.tmp"
            Else
                WProc.StartInfo.Arguments = " 2~" & var_global.ThpTempDir & "\dtmge.tmp"
            End If
            WProc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            WProc.Start()
            ' Execution blocks here until the external program exits, because the result file is
            ' only complete afterwards.
            WProc.WaitForExit()
            WProc.Dispose()
            If IO.File.Exists(var_global.ThpTempDir & "\dtmge.tmp") Then
                Using Rs As New IO.StreamReader(var_global.ThpTempDir & "\dtmge.tmp", System.Text.Encoding.Default)
                    FuD = CShort(CInt(Rs.ReadLine))
                    NumRighe = CInt(Rs.ReadLine)
                    NumColonne = CInt(Rs.ReadLine)
                    ' Arrays are used from index 1, so row and column 0 stay unused.
                    ReDim vetX(NumRighe, NumColonne)
                    ReDim vetY(NumRighe, NumColonne)
                    ReDim vetZ(NumRighe, NumColonne)
                    For i = 1 To NumRighe
                        For k = 1 To NumColonne
                            vetX(i, k) = Val(Rs.ReadLine)
                            vetY(i, k) = Val(Rs.ReadLine)
                            vetZ(i, k) = Val(Rs.ReadLine)
                        Next k
                    Next i
                End Using
                Cursor.Current = Cursors.WaitCursor
                ' The zone is taken once from the first point's Y value and passed to every
                ' conversion, so all vertices share one projection even if the grid spans a zone
                ' edge.
                FusoD = CalcGPS.DeterminaFuso(vetY(1, 1))
                Dim Doevery As Integer = (NumRighe * NumColonne) * 2
                NumEnt = CubeEnt.GetCount
                ' The undo record is written and closed before any face is added, so the stored
                ' NumEnt is the count of entities that precede the new mesh.
                ReindirFileUndo()
                MemUndo.Write(CShort(104))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(NumEnt)
                MemUndo.Close()
                Cont = 0
                ' Loops stop at NumRighe-1 and NumColonne-1 because each cell uses its (i+1, k+1)
                ' neighbour; a 3x4 grid gives 2*3 = 6 cells and 12 faces.
                For i = 1 To NumRighe - 1
                    For k = 1 To NumColonne - 1
                        Cont = Cont + 1
                        ' With FuD = 1, each vertex is converted from geographic to UTM just
                        ' before use, reusing XD, YD and QuotaD as scratch values for the current
                        ' corner.
                        If FuD = 1 Then
                            CalcGPS.GeograficheToUTM(vetX(i, k), vetY(i, k), XD, YD, 3, FusoD)
                            QuotaD = vetZ(i, k)
                        End If
                        ' First triangle of cell (i,k): corners (i,k), (i+1,k), (i+1,k+1).
                        With CubeEnt.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                            .Num = 3
                            .Layer = LayerActive
                            .Colore = ImpostDis(1)
                            .TipoLin = ImpostDis(2)
                            .Spessore = ImpostDis(3)
                            ' ReDim .Vertex(3) gives indices 0 to 3; only 1 to 3 are filled,
                            ' matching Num = 3.
                            ReDim .Vertex(3)
                            .Vertex(1).x = XD
                            .Vertex(1).y = YD
                            .Vertex(1).z = QuotaD
                            If FuD = 1 Then
                                CalcGPS.GeograficheToUTM(vetX(i + 1, k), vetY(i + 1, k), XD, YD, 3, FusoD)
                                QuotaD = vetZ(i + 1, k)
                            End If
                            .Vertex(2).x = XD
                            .Vertex(2).y = YD
                            .Vertex(2).z = QuotaD
                            If FuD = 1 Then
                                CalcGPS.GeograficheToUTM(vetX(i + 1, k + 1), vetY(i + 1, k + 1), XD, YD, 3, FusoD)
                                QuotaD = vetZ(i + 1, k + 1)
                            End If
                            .Vertex(3).x = XD
                            .Vertex(3).y = YD
                            .Vertex(3).z = QuotaD
                        End With
                        Cont = Cont + 1
                        ' The first corner is converted again because XD and YD now hold corner
                        ' (i+1,k+1) from the previous face.
                        If FuD = 1 Then
                            CalcGPS.GeograficheToUTM(vetX(i, k), vetY(i, k), XD, YD, 3, FusoD)
                            QuotaD = vetZ(i, k)
                        End If
                        ' Second triangle of the same cell, sharing the (i,k)-(i+1,k+1) diagonal:
                        ' corners (i,k), (i+1,k+1), (i,k+1).
                        With CubeEnt.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                            .Num = 3
                            .Layer = LayerActive
                            .Colore = ImpostDis(1)
                            .TipoLin = ImpostDis(2)
                            .Spessore = ImpostDis(3)
                            ReDim .Vertex(3)
                            .Vertex(1).x = XD
                            .Vertex(1).y = YD
                            .Vertex(1).z = QuotaD
                            If FuD = 1 Then
                                CalcGPS.GeograficheToUTM(vetX(i + 1, k + 1), vetY(i + 1, k + 1), XD, YD, 3, FusoD)
                                QuotaD = vetZ(i + 1, k + 1)
                            End If
                            .Vertex(2).x = XD
                            .Vertex(2).y = YD
                            .Vertex(2).z = QuotaD
                            If FuD = 1 Then
                                CalcGPS.GeograficheToUTM(vetX(i, k + 1), vetY(i, k + 1), XD, YD, 3, FusoD)
                                QuotaD = vetZ(i, k + 1)
                            End If
                            .Vertex(3).x = XD
                            .Vertex(3).y = YD
                            .Vertex(3).z = QuotaD
                        End With
                    Next k
                Next i
                ' Brings the application window back to the front after the external program
                ' closes; a failure here is ignored so the success message still appears.
                Try
                    AppActivate(NomeProdotto)
                Catch ex As Exception

                End Try
                MessageBox.Show(MsgLoader.GetMsg(2059), MsgLoader.GetMsg(2060), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2061) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        CalcGPS = Nothing
        vetX = Nothing
        vetY = Nothing
        vetZ = Nothing
        Call rito.Focus()
        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Genera una mesh di m.d.t. calcolando la quota di ogni punto della mesh a partire dal dtm in formato Shuttle Radar Topography Mission 3 sec.
    ''' Con idxLib uguale a zero, calcola il dtm in sistema di coordinate nazionali universale (locale), altrimenti in CAD
    ''' </summary>
    ''' <param name="idxLib"></param>
    ''' <param name="MinX"></param>
    ''' <param name="MinY"></param>
    ''' <param name="MaxX"></param>
    ''' <param name="MaxY"></param>
    ''' <param name="Etrf2000">Se vera Etrf2000, se falsa Wgs84</param>
    ''' <remarks></remarks>
    Public Sub DTMdaSRTM3(ByVal idxLib As Short, ByVal MinX As Double, ByVal MinY As Double, ByVal MaxX As Double, ByVal MaxY As Double, ByVal Etrf2000 As Boolean)
        ' idxLib = 0 is rejected with a message before any work, so only the CAD branch is ever
        ' computed.
        If idxLib = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2062), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim CubeEnt As CubeEntDisPianta = getActiveDocument().GetEntDisPianta()
        Dim LatRad As Double, LonRad As Double, FileHGT As String, LatStri As String, LonStri As String
        Dim PassoX As Single, PassoY As Single
        Dim vetOriCAD As co3d, CalcGPS As New CalcGPS
        ' The centre of the requested box picks the SRTM tile; only that one tile is loaded, so a
        ' box crossing a whole degree can reach past the tile and trigger the out-of-grid warning.
        vetOriCAD.x = (MaxX + MinX) / 2
        vetOriCAD.y = (MaxY + MinY) / 2
        vetOriCAD.z = 0
        If CalcGPS.FromCADToWGS84(vetOriCAD.x, vetOriCAD.y, vetOriCAD.z, idxLib, True, LatRad, LonRad, Etrf2000, False) = False Then
            MessageBox.Show(MsgLoader.GetMsg(2063) & " ( " & LibrettiMisure(idxLib).Titolo & " ) " & MsgLoader.GetMsg(2064), MsgLoader.GetMsg(2065), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CalcGPS = Nothing
            Exit Sub
        End If
        Dim DomandaLatLon As New frm_dtm_srtm3
        Dim Origine As co3d
        Dim XCubo As Single, YCubo As Single, DXRife As Double
        Dim DYRife As Double, DZ As Double
        ' Radians are turned into degrees and floored with Int, which rounds toward minus
        ' infinity. For example, 45.7 gives 45 and -0.3 gives -1, which is the integer-degree
        ' corner of the tile containing the centre.
        LatRad = LatRad * 180 / Math.PI
        LonRad = LonRad * 180 / Math.PI
        LatStri = Int(LatRad).ToString.Trim
        LonStri = Int(LonRad).ToString.Trim
        LatRad = Int(LatRad)
        LonRad = Int(LonRad)
        LatRad = LatRad * Math.PI / 180
        LonRad = LonRad * Math.PI / 180
        ' Origine is the CAD position of the tile's south-west corner and serves as the grid origin
        ' in QuotaSRTM3.
        If CalcGPS.FromWGS84ToCAD(LatRad, LonRad, DZ, True, idxLib, Origine.x, Origine.y, Origine.z) = True Then
            ' Adding one degree to both values gives the opposite tile corner; its CAD position,
            ' minus Origine, spans the whole tile.
            LatRad = LatRad + (1 * (Math.PI / 180))
            LonRad = LonRad + (1 * (Math.PI / 180))
            If CalcGPS.FromWGS84ToCAD(LatRad, LonRad, DZ, True, idxLib, DXRife, DYRife, Origine.z) = True Then
                ' A tile spans 1200 intervals of 3 arcseconds, so XCubo and YCubo are the CAD size
                ' of one SRTM cell. For example, a 84000-unit tile width gives 70 units per cell.
                XCubo = ((DXRife - Origine.x) / 1200)
                YCubo = ((DYRife - Origine.y) / 1200)
                DomandaLatLon.LatStri = LatStri
                DomandaLatLon.LonStri = LonStri
                DomandaLatLon.DrasanexTempDir = var_global.ThpTempDir
                DomandaLatLon.ShowDialog()
                FileHGT = DomandaLatLon.FileHGT
                PassoX = DomandaLatLon.PassoX
                PassoY = DomandaLatLon.PassoY
                ' The dialog's values are read before checking Annulla, but they are only used
                ' when the user did not cancel.
                If DomandaLatLon.Annulla = True Then
                    CalcGPS = Nothing
                    DomandaLatLon.Dispose()
                    Exit Sub
                End If
                DomandaLatLon.Dispose()
                Dim GridSRTM3(,) As Integer
                ReDim GridSRTM3(0, 0)
                CaricaGrigliaSRTM(GridSRTM3, FileHGT)
                Dim NumColonne As Integer, NumRighe As Integer
                ' The quotient is stored in an Integer, so VB rounds it. For example, a 100-unit
                ' width with PassoX 10 gives 11 columns, at MinX, MinX+10 and so on up to
                ' MinX+100.
                NumColonne = Int(MaxX - MinX) / PassoX + 1
                NumRighe = Int(MaxY - MinY) / PassoY + 1
                Dim i As Integer, k As Integer
                Dim vetXMesh(,) As Double, vetYMesh(,) As Double, vetQuota(,) As Single
                ReDim vetXMesh(NumRighe, NumColonne)
                ReDim vetYMesh(NumRighe, NumColonne)
                ReDim vetQuota(NumRighe, NumColonne)
                ' QuotaSRTM3 only ever sets this flag to True, so a single node outside the tile
                ' or on a void cell triggers the warning after the mesh is drawn.
                Dim OutOfGrid As Boolean = False
                For i = 1 To NumRighe
                    For k = 1 To NumColonne
                        vetXMesh(i, k) = MinX + (PassoX * (k - 1))
                        vetYMesh(i, k) = MinY + (PassoY * (i - 1))
                        ' Each node's X and Y are fixed CAD positions on a regular step from the
                        ' box's minimum corner; only the height comes from the SRTM grid.
                        vetQuota(i, k) = QuotaSRTM3(GridSRTM3, vetXMesh(i, k), vetYMesh(i, k), Origine, XCubo, YCubo, OutOfGrid)
                    Next k
                Next i
                GridSRTM3 = Nothing
                Dim NumEnt As Integer = CubeEnt.GetCount
                ReindirFileUndo()
                ' As in DTMdaGoogle, the entity count is recorded before the mesh faces are
                ' appended.
                MemUndo.Write(CShort(194))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(NumEnt)
                MemUndo.Close()
                Dim Doevery As Integer = (NumColonne * NumRighe) * 2
                Dim Cont As Integer
                Cont = 0
                For i = 1 To NumRighe - 1
                    For k = 1 To NumColonne - 1
                        Cont = Cont + 1
                        ' Same two-triangle split per cell as the other path: (i,k), (i+1,k),
                        ' (i+1,k+1), then (i,k), (i+1,k+1), (i,k+1).
                        With CubeEnt.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                            .Num = 3
                            .Layer = LayerActive
                            .Colore = ImpostDis(1)
                            .TipoLin = ImpostDis(2)
                            .Spessore = ImpostDis(3)
                            ReDim .Vertex(3)
                            .Vertex(1).x = vetXMesh(i, k)
                            .Vertex(1).y = vetYMesh(i, k)
                            .Vertex(1).z = vetQuota(i, k)
                            .Vertex(2).x = vetXMesh(i + 1, k)
                            .Vertex(2).y = vetYMesh(i + 1, k)
                            .Vertex(2).z = vetQuota(i + 1, k)
                            .Vertex(3).x = vetXMesh(i + 1, k + 1)
                            .Vertex(3).y = vetYMesh(i + 1, k + 1)
                            .Vertex(3).z = vetQuota(i + 1, k + 1)
                        End With
                        Cont = Cont + 1
                        With CubeEnt.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                            .Num = 3
                            .Layer = LayerActive
                            .Colore = ImpostDis(1)
                            .TipoLin = ImpostDis(2)
                            .Spessore = ImpostDis(3)
                            ReDim .Vertex(3)
                            .Vertex(1).x = vetXMesh(i, k)
                            .Vertex(1).y = vetYMesh(i, k)
                            .Vertex(1).z = vetQuota(i, k)
                            .Vertex(2).x = vetXMesh(i + 1, k + 1)
                            .Vertex(2).y = vetYMesh(i + 1, k + 1)
                            .Vertex(2).z = vetQuota(i + 1, k + 1)
                            .Vertex(3).x = vetXMesh(i, k + 1)
                            .Vertex(3).y = vetYMesh(i, k + 1)
                            .Vertex(3).z = vetQuota(i, k + 1)
                        End With
                    Next k
                Next i
                If OutOfGrid = True Then
                    MessageBox.Show(MsgLoader.GetMsg(2066), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        End If
        CalcGPS = Nothing
    End Sub



    ''' <summary>
    ''' Carica gridSRTM3, una matrice di battute, da un file di terreno .hgt in formato SHUTTLE RADAR TOPOGRAPHY MISSION, passo di griglia 3 arcosecondi
    ''' </summary>
    ''' <param name="Grid">uscita: matrice dle terreno</param>
    ''' <param name="FileHGT">Nome del file da caricare da thpTempDir, fornito da Dialog2</param>
    ''' <remarks></remarks>
    Private Sub CaricaGrigliaSRTM(ByRef Grid(,) As Integer, ByVal FileHGT As String)
        'Lo SRTM3 è fornito in file di 1201 per 1201 posizioni, passo 3” in latitudine
        'e longitudine, ellissoide WGS84 che contiene un terreno di 1°x1°.
        'ogni posizione è un intero a 16 bit = 2 byte.
        'Il byte più significativo è quello più a sinistra. Il file è organizzato per righe e il primo punto è nel vertice NE. Il vertice NE ha sempre come coordinate x.xx°N y.yy°E intere.
        'I valori -32768 sono vuoti.
        'Se si parla del dtm “North first” e “East first” si parla del modo di numerare le posizioni di memoria all’interno del file.
        Dim i As Integer, k As Integer, vetByte(1) As Byte, ArrDigit As Integer
        ' For BinaryReader, this encoding affects only character reads; the ReadBytes calls below
        ' return raw bytes, and the byte order is handled by the explicit swap.
        Dim MSBF As New System.Text.UnicodeEncoding(True, True) 'la prima variabile significa che voglio importare il most significant byte
        Dim BeReader As New System.IO.BinaryReader(System.IO.File.Open(var_global.ThpTempDir & "\" & FileHGT, IO.FileMode.Open), MSBF)
        Dim appGrid(,) As Integer
        ' The tile is 1201 by 1201 samples, indices 0 to 1200, read row by row in file order.
        ReDim appGrid(1200, 1200)
        ArrDigit = 0
        Dim valmax As Single = -9.0E+30, valmin As Single = 9.0E+30
        Try
        For i = 0 To 1200
            For k = 0 To 1200
                vetByte = BeReader.ReadBytes(2)
                ' Each sample is two bytes, most significant first; reversing them gives the
                ' little-endian order that BitConverter uses on a little-endian host. For example,
                ' bytes 01 2C become 300.
                appGrid(i, k) = BitConverter.ToInt16(vetByte.Reverse.ToArray, ArrDigit)
                If appGrid(i, k) <> -32768 Then
                    If appGrid(i, k) > valmax Then
                        valmax = appGrid(i, k)
                    End If
                    If appGrid(i, k) < valmin Then
                        valmin = appGrid(i, k)
                    End If
                End If
            Next k
        Next i

        Finally
        ' The Finally closes the file even if a read fails, for example on a short file where
        ' ReadBytes returns fewer than two bytes.
        BeReader.Close()
        BeReader.Dispose()
        End Try

        'rimenagio la griglia in versione "North first" e "East first"
        ReDim Grid(1201, 1201)
        ' Remaps to Grid(column, row), with columns 1 to 1201 in file order and rows reversed:
        ' file row 0 becomes row 1201 and file row 1200 becomes row 1. Index 0 stays unused, so
        ' rows count up from the edge nearest Origine, as QuotaSRTM3 expects. Voids keep the value
        ' -32768.
        For i = 0 To 1200
            For k = 0 To 1200
                If appGrid(i, k) <> -32768 Then
                    Grid(k + 1, 1201 - i) = appGrid(i, k)
                Else
                    Grid(k + 1, 1201 - i) = -32768
                End If
            Next k
        Next i
        appGrid = Nothing
    End Sub


    ''' <summary>
    ''' Ottiene la quota di un punto dal file SRTM3 caricato nella matrice gridSRTM3. Ritorna 0 se esce dai limiti della griglia
    ''' </summary>
    ''' <param name="Grid">Griglia del terreno caricata da CaricaGrigliaSRTM</param>
    ''' <param name="XGrid">X del punto la cui quota mi interessa</param>
    ''' <param name="YGrid">Y del punto la cui quota mi interessa</param>
    ''' <param name="Origine">Origine del file srtm3</param>
    ''' <param name="PassoMagliaX">Passo della cella DTM in X caricato dalla procedura</param>
    ''' <param name="PassoMagliaY">Passo della cella DTM in Y caricato dalla procedura</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function QuotaSRTM3(ByVal Grid(,) As Integer, ByVal XGrid As Double, ByVal YGrid As Double, ByVal Origine As co3d, ByVal PassoMagliaX As Single, ByVal PassoMagliaY As Single, ByRef OutGrid As Boolean) As Single
        Dim curlundtm As Short
        Dim ColInizio As Short = -1, RigaInizio As Short = -1
        Dim AppC1 As Double
        ' A linear scan finds the cell whose X range [Origine.x+(c-1)*step, Origine.x+c*step)
        ' contains the point. Stopping at upper bound minus 1 (1200) keeps c+1 inside the 1201
        ' samples.
        For curlundtm = 1 To Grid.GetUpperBound(0) - 1
            If XGrid >= Origine.x + ((curlundtm - 1) * PassoMagliaX) And XGrid < Origine.x + (curlundtm * PassoMagliaX) Then
                ColInizio = curlundtm
                Exit For
            End If
        Next curlundtm
        For curlundtm = 1 To Grid.GetUpperBound(1) - 1
            If YGrid >= Origine.y + ((curlundtm - 1) * PassoMagliaY) And YGrid < Origine.y + (curlundtm * PassoMagliaY) Then
                RigaInizio = curlundtm
                Exit For
            End If
        Next curlundtm
        'caso di punto esterno all'area
        If ColInizio = -1 Or RigaInizio = -1 Then
            QuotaSRTM3 = 0
            OutGrid = True
            Exit Function
        End If
        'caso di cella vuota
        If Grid(ColInizio, RigaInizio) = -32768 Or Grid(ColInizio + 1, RigaInizio) = -32768 Or Grid(ColInizio, RigaInizio + 1) = -32768 Or Grid(ColInizio + 1, RigaInizio + 1) = -32768 Then
            QuotaSRTM3 = 0
            OutGrid = True
            Exit Function
        End If
        'calcolo del punto a quota conosciuta col primo lato
        AppC1 = (Grid(ColInizio + 1, RigaInizio) - Grid(ColInizio, RigaInizio)) / PassoMagliaX * (XGrid - (Origine.x + PassoMagliaX * (ColInizio - 1))) + Grid(ColInizio, RigaInizio)
        'calcolo della quota inviando il punto lungo il secondo lato della cella
        QuotaSRTM3 = (((Grid(ColInizio + 1, RigaInizio + 1) - Grid(ColInizio, RigaInizio + 1)) / PassoMagliaX * (XGrid - (Origine.x + PassoMagliaX * (ColInizio - 1))) + Grid(ColInizio, RigaInizio + 1) - AppC1) / PassoMagliaY * (YGrid - (Origine.y + PassoMagliaY * (RigaInizio - 1)))) + AppC1
    End Function

End Class
