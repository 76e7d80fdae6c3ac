' Plans drone photo missions over polygons drawn in the active CubeDoc document, and later checks
' the photos that were taken. CreaMissioneVolo reads the camera field of view, flight height,
' photo aspect and overlap factor from the elaboration form and turns them into a ground footprint
' ds by dl. For each polygon vertex that IdxPuntoStart accepts, CalcoloPercorsoStrisciate sweeps
' parallel strips across the polygon and draws them as one back-and-forth polyline. Each polyline
' it draws, or that MissioneSuPolilinea prepares, keeps ds, dl and the flight height in Vertex(0),
' with real vertices from index 1. VerificaFotoMissione reads that slot back to draw each
' georeferenced photo's footprint. All directions are azimuths, applied as x + d·Sin(az), y +
' d·Cos(az).
Imports CubeDoc
Imports CubeDoc.Types
Imports System.IO
Imports System.Math

Public Class ClsDrone

    ''' <summary>
    ''' Builds flight strips parallel to the segment p1→p2 inside polyline idP. The values chosen on
    ''' frm_Elaborazioni are captured before the form is disposed.
    ''' </summary>
    Public Sub CreaMissioneVolo(ByVal p1X As Double, ByVal p1Y As Double, ByVal p2X As Double, ByVal p2Y As Double, ByVal idP As Integer)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Dis As CubeDoc.CubeEntDisPianta = Doc.GetEntDisPianta
        Dim deltaX, deltaY, AzVolo As Double
        Dim idxP As Short
        Dim fCAD As New ThpCAD
        Dim ds, dl As Single
        Dim Qvolo, FovCamera As Single
        Dim FormatoFoto As Short
        Dim OkErrore As Boolean
        Dim dscala, doverload As Single
        Dim OklandStart As Boolean
        ' When OpzioniDiElaborazione returns False, nothing is read from the form and nothing is
        ' drawn.
        If OpzioniDiElaborazione(7, MsgLoader.GetMsg(2104), MsgLoader.GetMsg(2105) + vbCrLf + MsgLoader.GetMsg(2106), idP) = False Then
            Exit Sub
        End If

        ' The field of view is typed in degrees and converted to radians. Text that Val cannot
        ' parse gives 0, which makes ds 0, and CalcoloPercorsoStrisciate then reports an error.
        FovCamera = Val(frm_Elaborazioni.TxtFOV.Text) * PI / 180
        Qvolo = Val(frm_Elaborazioni.TxtQuotaVolo.Text)
        FormatoFoto = frm_Elaborazioni.ListAspectFoto.SelectedIndex + 1
        ' dscala is the ground width the field of view spans at height Qvolo; each aspect case
        ' splits it into a short side dl and a long side ds. Example: Qvolo 100 and FOV 90° give
        ' dscala = 2·100·tan 45° = 200. With 4:3 (a 3-4-5 triangle) that is dl = 120 and ds = 160.
        dscala = 2 * Qvolo * Math.Tan(FovCamera / 2)
        ' When no aspect is selected FormatoFoto is 0, no case matches, and ds and dl stay 0.
        Select Case FormatoFoto
            Case 1 ' 4:3
                dl = 0.6 * dscala
                ds = 0.8 * dscala
            Case 2 ' 3:2
                dl = 2 / Sqrt(13) * dscala
                ds = 3 / Sqrt(13) * dscala
            Case 3 '16:9
                dl = 9 / Sqrt(337) * dscala
                ds = 16 / Sqrt(337) * dscala
            Case 4 ' 17:9
                dl = 9 / Sqrt(370) * dscala
                ds = 17 / Sqrt(370) * dscala
            Case 5 ' 16:10
                dl = 10 / Sqrt(356) * dscala
                ds = 16 / Sqrt(356) * dscala
        End Select
        ' Overlap factor: list index n gives 1 − 0.05·n, from 1 at index 0 down to 0.2 at index
        ' 16. Strips are spaced ds times this factor, so index 4 with ds 160 gives a spacing of
        ' 128.
        Select Case frm_Elaborazioni.ListOverLoad.SelectedIndex
            Case 0
                doverload = 1
            Case 1
                doverload = 0.95
            Case 2
                doverload = 0.9
            Case 3
                doverload = 0.85
            Case 4
                doverload = 0.8
            Case 5
                doverload = 0.75
            Case 6
                doverload = 0.7
            Case 7
                doverload = 0.65
            Case 8
                doverload = 0.6
            Case 9
                doverload = 0.55
            Case 10
                doverload = 0.5
            Case 11
                doverload = 0.45
            Case 12
                doverload = 0.4
            Case 13
                doverload = 0.35
            Case 14
                doverload = 0.3
            Case 15
                doverload = 0.25
            Case 16
                doverload = 0.2
        End Select
        OklandStart = frm_Elaborazioni.OpLanding.Checked


        ' Every form value has already been copied into locals; nothing may read frm_Elaborazioni
        ' after this point.
        frm_Elaborazioni.Close()
        frm_Elaborazioni.Dispose()

        deltaX = p2X - p1X
        deltaY = p2Y - p1Y
        ' AzVolo is the strip direction shared by every start-vertex test and strip sweep below.
        fCAD.Azimut(deltaX, deltaY, AzVolo)
        ' Each vertex that qualifies as a start point produces its own path polyline. OkErrore is
        ' passed ByRef and never reset, so one failing sweep is enough to show the warning.
        For idxP = 1 To Dis.EntDisPiantaByIndex(idP).Num - 1
            Dim idxV As Short
            idxV = IdxPuntoStart(idxP, AzVolo, idP, fCAD) ' Trova il punto della poligonale ideale per avviare la strisciata
            If idxV <> -1 Then
                CalcoloPercorsoStrisciate(idxV, idP, AzVolo, ds, dl, fCAD, Qvolo, doverload, OkErrore, OklandStart) ' Trova e crea nel disegno il percorso di volo

            End If
        Next

        If OkErrore = True Then
            MessageBox.Show(MsgLoader.GetMsg(2107), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        fCAD = Nothing
    End Sub

    ''' <summary>
    ''' Loads the .jpg files from a chosen folder and places each photo that has usable GPS data as
    ''' a topographic point of booklet idxLib. It then draws each photo's footprint from the
    ''' Vertex(0) data of polyline idxPoli, plus one polyline joining all the photo points.
    ''' </summary>
    Public Sub VerificaFotoMissione(ByVal idxLib As Short, ByVal idxPoli As Integer)
        ' Index 0 is rejected with a warning before the folder dialog opens.
        If idxLib = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2108), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If


        Dim DOc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = DOc.GetLayers
        Dim PT As CubeDoc.CubePuntiTopo = DOc.GetPuntiTopo
        Dim DIS As CubeDoc.CubeEntDisPianta = DOc.GetEntDisPianta

        Dim Dialogo As New FolderBrowserDialog
        Dim ImmFoto As FileInfo
        Dim GpsCalculation As CalcGPS
        Dim Raster As CalcRaster
        Dim fCAD As ThpCAD
        Dim lat, lon As Double
        Dim alt As Single
        Dim nn As Integer
        Dim i As Integer
        Dim StrField As String
        Dim VertFoto As co3d
        Dim VertStrisciata As co2d
        Dim PP As CubeDoc.CubePuntoTopo
        Dim idxF As Short
        Dim FotoInPoli As Integer
        Dim FotoInStr As Integer
        Dim diffX, diffY, AzStr As Double
        Dim JJ, i0 As Short
        Dim Pt1, Pt0, DisPto As CubeDoc.CubePuntoTopo
        Dim DisPoli, DisFoto As Disegno
        Dialogo.ShowNewFolderButton = True
        Dialogo.Description = MsgLoader.GetMsg(2109)
        If Dialogo.ShowDialog = Windows.Forms.DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            Dim DirFoto As New DirectoryInfo(Dialogo.SelectedPath)
            Dim TuttiFilejpeg() As FileInfo = DirFoto.GetFiles
            GpsCalculation = New CalcGPS
            Raster = New CalcRaster
            fCAD = New ThpCAD
            Dim Figura(5) As co3d
            ' The undo record stores the entity, point and layer counts before anything is added.
            ' It must therefore be written ahead of the LayerByName calls, which can create
            ' layers.
            ReindirFileUndo()
            MemUndo.Write(Convert.ToInt16(6))
            MemUndo.Write(ThpFinCAD)
            nn = DIS.GetCount
            MemUndo.Write(nn)
            nn = PT.GetCount
            MemUndo.Write(nn)
            nn = Lay.GetCount
            MemUndo.Write(nn)
            MemUndo.Close()
            Dim idxL As Short
            idxL = LayerByName(MsgLoader.GetMsg(2110))
            ' LayerByName creates missing layers with its own colour; these lines set the colour
            ' used here on every run, new or existing.
            Lay.LayerByIndex(idxL).colore = 7
            Dim idxLPoli As Short
            idxLPoli = LayerByName(MsgLoader.GetMsg(2111)) ' Layer Poligono
            Lay.LayerByIndex(idxLPoli).colore = 4 ' ciano
            Dim idxF_Ok As Short
            idxF_Ok = LayerByName(MsgLoader.GetMsg(2112)) ' Layername "foto_salvate_in_libretto"
            Lay.LayerByIndex(idxF_Ok).colore = 1 ' rosso
            StrField = MsgLoader.GetMsg(2113)

            ' New points are taken to be appended after the existing ones, so photo k ends up at
            ' index FotoInPoli + k. The loops below rely on that.
            FotoInPoli = PT.GetCount
            idxF = 0
            DisPoli = DIS.EntDisPiantaByIndex(idxPoli)
            For Each ImmFoto In TuttiFilejpeg
                ' Only the lowercase-compared ".jpg" extension is accepted, so ".jpeg" files are
                ' skipped. A photo that lacks GPS data or fails conversion is skipped silently and
                ' not counted in idxF.
                If ImmFoto.Extension.ToLower = ".jpg" Then
                    If Raster.GetImageLatLong(ImmFoto.FullName, lat, lon, alt) = True Then
                        If GpsCalculation.FromWGS84ToCAD(lat, lon, alt, False, idxLib, VertFoto.x, VertFoto.y, VertFoto.z) = True Then
                            idxF = idxF + 1

                            PP = PT.AddNewPoint
                            ValoriDefaultPuntiTopo(PP)
                            ' A name another booklet already holds gets a duplicate number.
                            PP.Nome = PT.FindUniqueDuplicateName(NomePuntoProposto(StrField, LibrettiMisure(idxLib).idLibretto))
                            PP.Pos = VertFoto
                            ' The converted altitude is replaced by the polygon's Vertex(0).z, the
                            ' flight height stored by the mission commands.
                            PP.Pos = New CubeDoc.Types.co3d(PP.Pos.x, PP.Pos.y, DisPoli.Vertex(0).z)
                            PP.Descrizione = MsgLoader.GetMsg(2114)
                            PP.Code = "PDR"
                            PP.Tipo = 2
                            PP.Layer = idxL
                            PP.idLibretto = LibrettiMisure(idxLib).idLibretto
                            ' Risorsa keeps the full image path, linking the point to its photo
                            ' file.
                            PP.Risorsa = ImmFoto.FullName
                        End If
                    End If
                End If
            Next
            FotoInStr = DIS.GetCount
            JJ = 0
            ' Photos are handled in the order GetFiles returned them. That order decides each
            ' footprint's heading.
            For i = FotoInPoli + 1 To FotoInPoli + idxF
                Pt1 = PT.PointByIndex(i)
                ' Each footprint is aimed along the direction to the next photo, and the last one
                ' reuses the direction from the previous photo. With only one photo neither branch
                ' runs and AzStr stays 0.
                If i < FotoInPoli + idxF Then
                    Pt0 = PT.PointByIndex(i + 1)
                    diffX = Pt0.Pos.x - Pt1.Pos.x
                    diffY = Pt0.Pos.y - Pt1.Pos.y

                    fCAD.Azimut(diffX, diffY, AzStr)
                ElseIf i > FotoInPoli + 1 Then
                    Pt0 = PT.PointByIndex(i - 1)

                    diffX = Pt1.Pos.x - Pt0.Pos.x
                    diffY = Pt1.Pos.y - Pt0.Pos.y

                    fCAD.Azimut(diffX, diffY, AzStr)
                End If


                JJ = JJ + 1

                ' Footprint corners: VertStrisciata sits dl/2 ahead of the photo centre, with dl
                ' taken from Vertex(0).y. Figura(0) lies ds/2 to its right, using Vertex(0).x. The
                ' outline then steps back dl, left ds and forward dl, giving a ds-by-dl rectangle
                ' centred on the photo.
                VertStrisciata.x = Pt1.Pos.x + DisPoli.Vertex(0).y / 2 * Sin(AzStr)
                VertStrisciata.y = Pt1.Pos.y + DisPoli.Vertex(0).y / 2 * Cos(AzStr)
                Figura(0).x = VertStrisciata.x + DisPoli.Vertex(0).x / 2 * Sin(AzStr + PI / 2)
                Figura(0).y = VertStrisciata.y + DisPoli.Vertex(0).x / 2 * Cos(AzStr + PI / 2)
                ' z is Vertex(1).z − Vertex(0).z. It is 0 when the first vertex is at flight
                ' height, and −height when that vertex is a landing point at 0.
                Figura(0).z = DisPoli.Vertex(1).z - DisPoli.Vertex(0).z
                Figura(1).x = Figura(0).x + DisPoli.Vertex(0).y * Sin(AzStr + PI)
                Figura(1).y = Figura(0).y + DisPoli.Vertex(0).y * Cos(AzStr + PI)
                Figura(1).z = Figura(0).z
                Figura(2).x = Figura(1).x + DisPoli.Vertex(0).x * Sin(AzStr + PI * 3 / 2)
                Figura(2).y = Figura(1).y + DisPoli.Vertex(0).x * Cos(AzStr + PI * 3 / 2)
                Figura(2).z = Figura(0).z
                Figura(3).x = Figura(2).x + DisPoli.Vertex(0).y * Sin(AzStr)
                Figura(3).y = Figura(2).y + DisPoli.Vertex(0).y * Cos(AzStr)
                Figura(3).z = Figura(0).z

                ' Vertex 5 closes the rectangle and vertex 6 runs back to the photo centre, so
                ' each footprint polyline has six vertices.
                Figura(4) = Figura(0)
                Figura(5) = Pt1.Pos
                DisFoto = DIS.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                DisFoto.Num = 6
                DisFoto.Layer = idxLPoli
                DisFoto.Colore = ImpostDis(1)
                DisFoto.TipoLin = ImpostDis(2)
                DisFoto.Spessore = ImpostDis(3)
                DisFoto.Flag = 0
                ReDim DisFoto.Vertex(6)
                ' Vertex arrays are filled from index 1, leaving slot 0 unused here.
                For i0 = 1 To 6
                    DisFoto.Vertex(i0) = Figura(i0 - 1)
                Next
            Next
            FotoInStr = DIS.GetCount
            ' This polyline links the photo points in file order on the saved-photos layer, again
            ' using 1-based vertices.
            DisFoto = DIS.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
            DisFoto.Num = idxF
            DisFoto.Layer = idxF_Ok
            DisFoto.Colore = ImpostDis(1)
            DisFoto.TipoLin = ImpostDis(2)
            DisFoto.Spessore = ImpostDis(3)
            DisFoto.Flag = 0
            ReDim DisFoto.Vertex(idxF)
            For i = FotoInPoli + 1 To FotoInPoli + idxF
                DisFoto.Vertex(i - FotoInPoli) = PT.PointByIndex(i).Pos
            Next
            GpsCalculation = Nothing
            Raster = Nothing
            fCAD = Nothing
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Prepares an existing polyline as a mission path. It computes the same ds and dl footprint as
    ''' CreaMissioneVolo from the _P form fields, stores them in Vertex(0), and sets every vertex to
    ''' the flight height.
    ''' </summary>
    Public Sub MissioneSuPolilinea(ByVal idxPoli As Integer)
        Dim DOC As CubeDoc.CubeDocument = getActiveDocument()
        Dim Dis As CubeDoc.CubeEntDisPianta = DOC.GetEntDisPianta()
        Dim DlTmp, FovCamera, Qvolo As Single
        Dim DsTmp As Integer
        Dim FormatoFoto As Short
        Dim dscala As Single
        Dim dl, ds As Single
        If OpzioniDiElaborazione(9, MsgLoader.GetMsg(2115), MsgLoader.GetMsg(2105) + vbCrLf + MsgLoader.GetMsg(2106), idxPoli) = False Then
            Exit Sub
        End If

        FovCamera = Val(frm_Elaborazioni.TxtFOV_P.Text) * PI / 180
        Qvolo = Val(frm_Elaborazioni.TxtQuotaVolo_P.Text)
        FormatoFoto = frm_Elaborazioni.ListAspectFoto_P.SelectedIndex + 1
        dscala = 2 * Qvolo * Math.Tan(FovCamera / 2)
        ' This is the same aspect split as in CreaMissioneVolo; with no aspect selected, ds and dl
        ' stay 0.
        Select Case FormatoFoto
            Case 1 ' 4:3
                dl = 0.6 * dscala
                ds = 0.8 * dscala
            Case 2 ' 3:2
                dl = 2 / Sqrt(13) * dscala
                ds = 3 / Sqrt(13) * dscala
            Case 3 '16:9
                dl = 9 / Sqrt(337) * dscala
                ds = 16 / Sqrt(337) * dscala
            Case 4 ' 17:9
                dl = 9 / Sqrt(370) * dscala
                ds = 17 / Sqrt(370) * dscala
            Case 5 ' 16:10
                dl = 10 / Sqrt(356) * dscala
                ds = 16 / Sqrt(356) * dscala
        End Select

        frm_Elaborazioni.Close()
        frm_Elaborazioni.Dispose()

        ' Vertex(0) holds ds in x, dl in y and the height in z. VerificaFotoMissione reads the
        ' footprint size and height back from this slot.
        With Dis.EntDisPiantaByIndex(idxPoli)
            .Vertex(0).x = ds
            .Vertex(0).y = dl
            .Vertex(0).z = Qvolo
            ' Only vertices 1 through Num are real points, so slot 0 is left out of the height
            ' update.
            For DsTmp = 1 To .Num
                .Vertex(DsTmp).z = Qvolo
            Next
            ' The polyline is deselected once it has been updated.
            .Sel = False
        End With

    End Sub

    ''' <summary>
    ''' Sets the symbol, label and font defaults for a new photo point. The label offsets are
    ''' derived from DimSimb, so DimSimb must be set first.
    ''' </summary>
    Private Sub ValoriDefaultPuntiTopo(ByRef Punto As CubeDoc.CubePuntoTopo)

        With Punto
            .ColoreSimb = 1
            .ColoreTxt = ImpostDis(1)
            .DimSimb = 2
            .RotSimb = 0
            .HFont = 4
            .NomeFont = "Arial"
            .OffsetX = .DimSimb / 2
            .OffsetY = -.DimSimb / 2
            .Risorsa = ""
            .Simbolo = 1 ' cerchietto
            .sqmX = 0
            .sqmY = 0
            .sqmZ = 0
            .Etichetta = "[nome]"
            .idLibretto = 0
        End With
    End Sub

    Private Function IdxPuntoStart(ByVal idxV As Short, ByVal azStri As Double, ByVal idP As Integer, ByVal fCAD As ThpCAD) As Short
        Dim Dis As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta
        Dim idxE As Short
        Dim APoint, BPoint, CPoint As CubeDoc.Types.co2d
        Dim disEst As Single = 0.1
        Dim disLin As Single = 20000
        Dim DIsposiz As Types.Disegno = Dis.EntDisPiantaByIndex(idP)


        CPoint.x = DIsposiz.Vertex(idxV).x + disEst * Sin(azStri + PI / 2)
        CPoint.y = DIsposiz.Vertex(idxV).y + disEst * Cos(azStri + PI / 2)

        APoint.x = CPoint.x - disLin * Sin(azStri)
        APoint.y = CPoint.y - disLin * Cos(azStri)
        BPoint.x = CPoint.x + disLin * Sin(azStri)
        BPoint.y = CPoint.y + disLin * Cos(azStri)
        ' The edges tested join vertices idxE and idxE + 1 for 1 to Num. A closing edge is tested
        ' only if the last vertex repeats the first.
        For idxE = 1 To DIsposiz.Num - 1
            If fCAD.real_intersection(DIsposiz.Vertex(idxE).x, DIsposiz.Vertex(idxE).y, DIsposiz.Vertex(idxE + 1).x, DIsposiz.Vertex(idxE + 1).y, APoint.x, APoint.y, BPoint.x, BPoint.y, CPoint.x, CPoint.y) Then GoTo trovato
        Next

        Return -1

trovato:
        ' This probe uses the left side (azStri − π/2). Any crossing there means the vertex is not
        ' on the boundary, and −1 is returned.
        CPoint.x = DIsposiz.Vertex(idxV).x + disEst * Sin(azStri - PI / 2)
        CPoint.y = DIsposiz.Vertex(idxV).y + disEst * Cos(azStri - PI / 2)
        APoint.x = CPoint.x - disLin * Sin(azStri)
        APoint.y = CPoint.y - disLin * Cos(azStri)
        BPoint.x = CPoint.x + disLin * Sin(azStri)
        BPoint.y = CPoint.y + disLin * Cos(azStri)
        For idxE = 1 To DIsposiz.Num - 1
            If fCAD.real_intersection(DIsposiz.Vertex(idxE).x, DIsposiz.Vertex(idxE).y, DIsposiz.Vertex(idxE + 1).x, DIsposiz.Vertex(idxE + 1).y, APoint.x, APoint.y, BPoint.x, BPoint.y, CPoint.x, CPoint.y) Then Return -1
        Next
        Return idxV

    End Function

    ''' <summary>
    ''' Sweeps strips across polygon idP from start vertex idxSt. Each strip is a 20000-long line
    ''' parallel to AzStri, and its two crossings with the polygon become path points. The sweep
    ''' stops at the first offset that does not give exactly two crossings.
    ''' </summary>
    Private Sub CalcoloPercorsoStrisciate(ByVal idxSt As Short, ByVal idP As Integer, ByVal AzStri As Double, ByVal ds As Single, ByVal dl As Single, ByVal fCAD As ThpCAD, ByVal QtVolo As Single, ByVal FtOverload As Single, ByRef Errore As Boolean, ByVal OkStartLand As Boolean)
        Dim Dis As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta
        Dim idxE As Short
        Dim APoint, BPoint, CPoint As CubeDoc.Types.co2d
        Dim DisLin As Single = 20000
        Dim DistA As Single
        Dim contaI, contaStri, i, id As Short
        Dim pIntrsA, pIntrsB As CubeDoc.Types.co2d
        Dim pStri() As CubeDoc.Types.co2d
        Dim nStri As Short
        Dim DIsposiz As Types.Disegno = Dis.EntDisPiantaByIndex(idP)
        Dim diffX, diffY As Double
        Dim d1, d2 As Double
        Dim nProg As Integer
        nStri = 0
        ReDim pStri(0)

        ' A spacing of zero or less would never move DistA forward, and the loop would never end;
        ' such input is flagged as an error instead.
        If ds * FtOverload <= 0 Then
            Errore = True
            Exit Sub
        End If
        ' The first strip sits 0.45·ds to the right of the start vertex. For example, ds 160 puts
        ' it at 72, and with spacing 128 the following strips are at 200, 328, and so on.
        DistA = ds / 2 * 0.9
        Do



            CPoint.x = DIsposiz.Vertex(idxSt).x + DistA * Sin(AzStri + PI / 2)
            CPoint.y = DIsposiz.Vertex(idxSt).y + DistA * Cos(AzStri + PI / 2)


            APoint.x = CPoint.x - DisLin * Sin(AzStri)
            APoint.y = CPoint.y - DisLin * Cos(AzStri)
            BPoint.x = CPoint.x + DisLin * Sin(AzStri)
            BPoint.y = CPoint.y + DisLin * Cos(AzStri)
            contaI = 0
            For idxE = 1 To DIsposiz.Num - 1
                ' After a true result the code reads CPoint as the crossing point. Only the first
                ' two crossings are kept, but every one is counted.
                If fCAD.real_intersection(DIsposiz.Vertex(idxE).x, DIsposiz.Vertex(idxE).y, DIsposiz.Vertex(idxE + 1).x, DIsposiz.Vertex(idxE + 1).y, APoint.x, APoint.y, BPoint.x, BPoint.y, CPoint.x, CPoint.y) Then

                    contaI = contaI + 1
                    If contaI = 1 Then
                        pIntrsA = CPoint
                    ElseIf contaI = 2 Then
                        pIntrsB = CPoint
                    End If
                End If
            Next
            If contaI = 2 Then
                nStri = nStri + 2
                ReDim Preserve pStri(nStri)
                ' Pairs are ordered so the crossing nearer to pStri(nStri − 2), the end of the
                ' previous strip, comes first. This gives a back-and-forth path. Example: if the
                ' last strip ended at (0,0) and the new crossings are (0,200) and (300,200), then
                ' (0,200) comes first.
                If nStri = 2 Then
                    pStri(1) = pIntrsA
                    pStri(2) = pIntrsB
                Else
                    ' Inserisce ordinatamente
                    d1 = pStri(nStri - 2).x - pIntrsA.x
                    d1 = d1 * d1
                    diffY = pStri(nStri - 2).y - pIntrsA.y
                    d1 = d1 + diffY * diffY
                    d1 = Sqrt(d1)
                    d2 = pStri(nStri - 2).x - pIntrsB.x
                    d2 = d2 * d2
                    diffY = pStri(nStri - 2).y - pIntrsB.y
                    d2 = d2 + diffY * diffY
                    d2 = Sqrt(d2)
                    If d1 <= d2 Then
                        pStri(nStri - 1) = pIntrsA
                        pStri(nStri) = pIntrsB
                    Else
                        pStri(nStri - 1) = pIntrsB
                        pStri(nStri) = pIntrsA
                    End If
                End If
            Else
                GoTo Jump1
            End If

            DistA = DistA + (ds * FtOverload)
        Loop

Jump1:


        ' Zero crossings means the sweep has passed beyond the polygon, the normal end. One, or
        ' more than two, crossings (a concave shape or a touched vertex) sets Errore and draws
        ' nothing, as does finding no strip at all.
        If contaI = 0 Then
            If nStri = 0 Then
                Errore = True
                Exit Sub
            End If
            ' The entity count is stored for undo before the path polyline is added.
            nProg = Dis.GetCount()
            ReindirFileUndo()
            MemUndo.Write(Convert.ToInt16(1))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(nProg)
            MemUndo.Close()

            nProg = nProg + 1
            With Dis.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                .Colore = ImpostDis(1)
                .TipoLin = ImpostDis(2)
                .Spessore = ImpostDis(3)
                .Layer = LayerActive
                .Flag = 0
                ' Without start/landing points the path is just the strip ends at flight height.
                ' With them, vertex 1 is the midpoint of the polygon's first edge and the last
                ' vertex is the midpoint of its last edge, both at z 0.
                If OkStartLand = False Then
                    .Num = nStri
                    ReDim .Vertex(nStri)
                    For id = 1 To nStri
                        .Vertex(id).x = pStri(id).x
                        .Vertex(id).y = pStri(id).y
                        .Vertex(id).z = QtVolo
                    Next
                Else
                    .Num = nStri + 2
                    ReDim .Vertex(nStri + 2)

                    For id = 2 To nStri + 1
                        .Vertex(id).x = pStri(id - 1).x
                        .Vertex(id).y = pStri(id - 1).y
                        .Vertex(id).z = QtVolo
                    Next
                    .Vertex(1).x = (DIsposiz.Vertex(1).x + DIsposiz.Vertex(2).x) / 2
                    .Vertex(1).y = (DIsposiz.Vertex(1).y + DIsposiz.Vertex(2).y) / 2
                    .Vertex(1).z = 0
                    .Vertex(nStri + 2).x = (DIsposiz.Vertex(DIsposiz.Num - 1).x + DIsposiz.Vertex(DIsposiz.Num).x) / 2
                    .Vertex(nStri + 2).y = (DIsposiz.Vertex(DIsposiz.Num - 1).y + DIsposiz.Vertex(DIsposiz.Num).y) / 2
                    .Vertex(nStri + 2).z = 0

                End If
                ' The footprint and height go into Vertex(0), the layout that VerificaFotoMissione
                ' reads.
                .Vertex(0).x = ds
                .Vertex(0).y = dl
                .Vertex(0).z = QtVolo
            End With
        Else
            Errore = True
        End If

    End Sub

    ''' <summary>
    ''' Proposes the next free name. All digits in LastName, wherever they appear, form a counter,
    ''' and the other characters form the prefix. Example: "F12a3" gives prefix "Fa" and counter
    ''' 123, so "Fa124" is tried first. With no digits, Val("") gives 0 and numbering starts at 1.
    ''' </summary>
    Private Function NomePuntoProposto(ByVal LastName As String, ByVal idLib As Short) As String
        Dim i, idx As Short
        Dim stmpA, stmpB, stmpC As String
        Dim cont As Integer
        stmpA = ""
        stmpB = ""
        For i = 0 To LastName.Length - 1
            If LastName.Substring(i, 1) = "0" Or LastName.Substring(i, 1) = "1" Or LastName.Substring(i, 1) = "2" Or LastName.Substring(i, 1) = "3" Or LastName.Substring(i, 1) = "4" Or LastName.Substring(i, 1) = "5" Or LastName.Substring(i, 1) = "6" Or LastName.Substring(i, 1) = "7" Or LastName.Substring(i, 1) = "8" Or LastName.Substring(i, 1) = "9" Then
                stmpB = stmpB + LastName.Substring(i, 1)
            Else
                stmpA = stmpA + LastName.Substring(i, 1)
            End If
        Next i

        cont = Val(stmpB)

        Do
            cont = cont + 1
            stmpC = stmpA + cont.ToString.Trim
            ' The loop keeps counting up until no point of booklet idLib has the name, compared
            ' without regard to case.
            If idPuntoConNome(stmpC, idLib) = -1 Then
                Exit Do
            End If
        Loop
        NomePuntoProposto = stmpC
    End Function

    ''' <summary>
    ''' Returns the 1-based index of the first point with the same name, ignoring case, in booklet
    ''' idLibretto. An empty name, or no match, returns −1.
    ''' </summary>
    Private Function idPuntoConNome(ByVal NomePunto As String, ByVal idLibretto As Short) As Integer
        If NomePunto = "" Then
            Return -1
        End If
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers
        Dim PT As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim Pa As CubeDoc.CubePuntoTopo
        Dim idxP As Integer
        For idxP = 1 To PT.GetCount
            Pa = PT.PointByIndex(idxP)
            If IsNothing(Pa.Nome) = False And Pa.Nome <> "" Then
                If Pa.Nome.ToUpper = NomePunto.ToUpper And Pa.idLibretto = idLibretto Then Return idxP
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns the index of the named layer, creating it with default settings when missing and
    ''' Nuovo is True. If Nuovo is False and the layer is missing, the negative index from
    ''' LayerIndexByName is returned unchanged.
    ''' </summary>
    Private Function LayerByName(ByVal NomeLayer As String, Optional ByVal Nuovo As Boolean = True) As Short
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers
        Dim nLay As Types.Layer
        Dim idxL As Integer

        idxL = Lay.LayerIndexByName(NomeLayer)
        If idxL < 0 And Nuovo = True Then
            nLay = Lay.AddNewLayer(NomeLayer)
            If SfondoGrafica = 0 Or SfondoGrafica = 256 Or SfondoGrafica = 257 Or SfondoGrafica = 258 Then
                nLay.colore = 7
            Else
                nLay.colore = 0
            End If

            nLay.no_print = False
            nLay.visibile = True
            nLay.spessore = 1
            nLay.bloccato = False
            nLay.tipo_linea = 0
            nLay.LineTypeScale = 1
            ' The index is looked up again from the new layer reference rather than assumed from
            ' the layer count.
            idxL = Lay.LayerIndexByLayerRef(nLay)
        End If

        Return idxL
    End Function


End Class
