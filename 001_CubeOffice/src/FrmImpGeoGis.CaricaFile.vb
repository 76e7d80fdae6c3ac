Imports System.IO

Partial Public Class FrmImpGeoGis

    ''' <summary>
    ''' Legge il file GeoGis (txt_file) nel formato che scrive anche l'esportazione "geogisout":
    ''' Int32 numero elementi, Int32 versione del lavoro, sei Double di ingombro (X, Y, quota
    ''' minime e massime), poi elenchi contati da un Int16 di simboli, di layer e di disegni. Ogni
    ''' elemento inizia con un Int16 di tipo, nell'ordine delle routine di lettura: 1 linea
    ''' (LeggeLinea), 2 simbolo cioè punto GPS (LeggeSimbolo), 3 percorso (LeggePercorso). I punti
    ''' formano un nuovo libretto GPS intitolato col nome del file, una stazione per ogni base;
    ''' linee e percorsi diventano entità di disegno. Un tipo sconosciuto ferma la lettura.
    ''' </summary>
    Private Sub CaricaFileGeoGis()
        Dim NomeTitolo As String = Path.GetFileName(txt_file.Text.Trim)
        Try
            ' If LibrettiMisure is Nothing, GetUpperBound throws; the count is then treated as 0
            ' and slot 0 is created. TotLib0 keeps the notebook count from before the import, so
            ' MemoPuntoGeoGis can tell whether the new notebook exists yet (TotLib = TotLib0 means
            ' it does not).
            TotLib0 = LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
            TotLib0 = 0
            ReDim LibrettiMisure(0)
        End Try
        TotLib = TotLib0
        Try
            ' Unlike LibrettiMisure, a missing GPSDataBase or GPSPhoto array only sets the count
            ' to 0; no array is created here.
            TotDB = GPSDataBase.GetUpperBound(0)
        Catch ex As Exception
            TotDB = 0
        End Try
        Try
            TotPH = GPSPhoto.GetUpperBound(0)
        Catch ex As Exception
            TotPH = 0
        End Try
        TotPHStart = TotPH
        ' These counters restart for each file. ContaBasiGPS numbers the stations of the new
        ' notebook only.
        ContaBasiGPS = 0
        ContaPuntiGPS = 0
        ContaPuntiComuni = 0

        ' Le entità di disegno servono solo per linee e percorsi.
        Dim EntDis As CubeDoc.CubeEntDisPianta = Nothing
        ' The Using block and the Finally at the end both release the file, even when reading
        ' throws.
        Using Flusso As New FileStream(txt_file.Text.Trim, FileMode.Open, FileAccess.Read)
            binary_r = New BinaryReader(Flusso)
            Try
                ' NumElementi bounds the main loop below. The six extent values are stored in
                ' shared fields.
                Dim NumElementi As Integer = binary_r.ReadInt32
                NumeroversioneLavoro = binary_r.ReadInt32
                Xmin = binary_r.ReadDouble : Ymin = binary_r.ReadDouble : Qmin = binary_r.ReadDouble
                Xmax = binary_r.ReadDouble : Ymax = binary_r.ReadDouble : Qmax = binary_r.ReadDouble
                Dim S As String = ""
                ' Simboli: solo i nomi, i punti portano già il numero del simbolo.
                For k As Integer = 1 To binary_r.ReadInt16
                    LeggeStringa(S)
                Next
                ctly = binary_r.ReadInt16
                ' Nomely is zero-based. Math.Max keeps at least one slot, so ctly 0 gives
                ' Nomely(0), and ctly 3 gives Nomely(0) to Nomely(2).
                ReDim Nomely(Math.Max(ctly - 1, 0))
                For k As Integer = 1 To ctly
                    LeggeStringa(Nomely(k - 1))
                Next
                For k As Integer = 1 To binary_r.ReadInt16
                    LeggeStringa(S)
                Next

                For k As Integer = 1 To NumElementi
                    ' These are reset before each element, so the values stored in gpsScheda and
                    ' gpsPhoto belong to the current point and do not carry over from the previous
                    ' element.
                    ContaSchede = 0
                    ContaFotografie = 0
                    Select Case binary_r.ReadInt16
                        Case 1
                            Dim P1, P2 As CubeDoc.Types.co3d, G1, G2 As CubeDoc.Types.co3d
                            Dim Ncolore, Nlinea, Npiano As Short, Nome As String = ""
                            ' The line's endpoints are read into P1 and P2, and only these become
                            ' vertices; G1 and G2 are read but not stored in the entity.
                            LeggeLinea(P1.x, P1.y, P1.z, P2.x, P2.y, P2.z, G1.x, G1.y, G1.z, G2.x, G2.y, G2.z, Ncolore, Nlinea, Npiano, Nome, True)
                            ControllaLayer(Npiano, Ncolore)
                            If EntDis Is Nothing Then EntDis = getActiveDocument().GetEntDisPianta()
                            Dim Linea As CubeDoc.Types.Disegno = EntDis.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
                            ' Vertex is one-based here: ReDim Vertex(2) gives indices 0 to 2, and
                            ' index 0 stays unused.
                            Linea.Num = 2
                            ReDim Linea.Vertex(2)
                            Linea.Vertex(1) = P1
                            Linea.Vertex(2) = P2
                            Linea.Layer = Npiano
                            Linea.Colore = Ncolore
                            Linea.Stri = Nome
                            ' The entity count, read right after the add, is passed to
                            ' CollegamentoDB together with type code 1.
                            CollegamentoDB(1, EntDis.GetCount, 0, 0)
                        Case 2
                            MemoPuntoGeoGis()
                        Case 3
                            Dim Nome As String = "", Ncolore, NColoreDGPS, NColoreRTK, Npiano, iFase As Short
                            Dim NumeroPunti As Integer, Mn, Mx As CubeDoc.Types.co3d, Bar As CubeDoc.Types.co2d, Secondi As Double
                            LeggePercorso(Nome, Ncolore, NColoreDGPS, NColoreRTK, Npiano, True, NumeroPunti, Mn.x, Mn.y, Mn.z, Mx.x, Mx.y, Mx.z, Bar.x, Bar.y, True, iFase, 0, Secondi)
                            ' A path with fewer than two points is still read, which advances the
                            ' stream, but produces no entity.
                            If NumeroPunti > 1 Then
                                ControllaLayer(Npiano, Ncolore)
                                If EntDis Is Nothing Then EntDis = getActiveDocument().GetEntDisPianta()
                                Dim Percorso As CubeDoc.Types.Disegno = EntDis.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                                Percorso.Num = NumeroPunti
                                ReDim Percorso.Vertex(NumeroPunti)
                                For i As Integer = 1 To NumeroPunti
                                    ' poli is read from index 0, so with NumeroPunti 4, poli(0) to
                                    ' poli(3) become Vertex(1) to Vertex(4).
                                    Percorso.Vertex(i) = poli(i - 1)
                                Next
                                Percorso.Layer = Npiano
                                Percorso.Colore = Ncolore
                                Percorso.Stri = Nome
                                CollegamentoDB(3, EntDis.GetCount, 0, 0)
                            End If
                        Case Else
                            ' The record length of an unknown type is not known, so reading cannot
                            ' go on. The message shows the element number k, and the elements
                            ' already added are kept.
                            MessageBox.Show(MsgLoader.GetMsg(10111) & " " & k.ToString, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit For
                    End Select
                Next
            Catch ex As EndOfStreamException
                ' A truncated file keeps whatever was read before the end. Other exceptions are
                ' not caught here.
                MessageBox.Show(MsgLoader.GetMsg(10110), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                binary_r.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Legge un simbolo (punto GPS) e lo aggiunge al libretto in lettura sotto la stazione della
    ''' sua base, creando libretto e stazione alla prima occorrenza, come MemoBaseRW5 e
    ''' MemoPuntoRW5 per i file RW5.
    ''' </summary>
    Private Sub MemoPuntoGeoGis()
        Dim X1, Y1, Q1, Pdop, Hdop, Vdop, Tdop, HAntenna, Dimensione As Double
        Dim AngDev, DistPunto, DistSquadro, DxL, DyL, DhL As Double
        Dim PuntoCome, Nsimbolo, Ncolore, NPiano, NImmagine, TipoStrumento, Qualita As Short
        Dim Satelliti, Epoche As Integer
        Dim Nome As String = "", Info As String = "", Tempo As String = "", All1 As String = "", All2 As String = ""
        Dim TempoInizio As String = "", TempoFine As String = ""
        ' These shared fields are cleared before each record, so the "NoBase" fallback and the
        ' zero phase centre apply if LeggeSimbolo leaves them unset.
        IdBase = "" : Tbase = "" : CentroFase = 0
        LeggeSimbolo(X1, Y1, Q1, PuntoCome, Pdop, Hdop, Vdop, Latitudine, Longitudine, Altitudine, HAntenna, Nsimbolo, Dimensione,
                     Ncolore, NPiano, NImmagine, Nome, Info, Tempo, All1, All2, AngDev, DistPunto, DistSquadro, True,
                     TipoStrumento, Tdop, DxL, DyL, DhL, Qualita, Satelliti, Epoche, TempoInizio, TempoFine)
        ' Points without a base are grouped under a single station named "NoBase".
        If IdBase = "" Then IdBase = "NoBase"
        If TempoInizio = "" Then TempoInizio = Tempo
        ' un nome già nel lavoro va nella tabella dei punti comuni, come per i file RW5
        If TotLib0 > 0 Then InOutData.CambiaNomePuntoEsistente(Nome)

        ' The first point of the file creates the notebook. For example, with TotLib0 2, the
        ' notebook becomes number 3, and later points find TotLib ≠ TotLib0 and skip this block.
        If TotLib = TotLib0 Then
            TotLib += 1
            ReDim Preserve LibrettiMisure(TotLib)
            AttualeTotLib = TotLib
            With LibrettiMisure(TotLib)
                .Titolo = Path.GetFileName(txt_file.Text.Trim)
                .idLibretto = TotLib
                .Elaborato = False
                .TipoTrasfGPS = 0
                .FusoUTM = 0
                .Param1 = 0 : .Param2 = 0 : .Param3 = 0 : .Param4 = 0 : .Param5 = 0 : .Param6 = 0 : .Param7 = 0
                .TipoAltiGPS = 0
                .OndulMedia = 0
                ' A scale of 1 with zero rotation and translation leaves coordinates unchanged.
                .FattScala = 1
                .Rotazione = 0
                .Traslazione.x = 0 : .Traslazione.y = 0 : .Traslazione.z = 0
                .FileGrid = ""
                .idLibPregeo = 0
                .DirImmagini = ""
                .Annotazioni = ""
            End With
        End If

        ' Stazione della base: una per ogni nome di base, nell'ordine in cui compaiono.
        Dim j As Integer = 0
        ' This is a linear search by base name over the stations already created in this notebook;
        ' j = 0 means no station was found.
        For ns As Integer = 1 To ContaBasiGPS
            If LibrettiMisure(TotLib).PuntiGPS(ns).gpsBase = IdBase Then j = ns
        Next
        If j = 0 Then
            ContaBasiGPS += 1
            j = ContaBasiGPS
            ' ReDim Preserve also creates the array when it is Nothing. Index 0 stays unused, so
            ' station j always matches ContaBasiGPS.
            ReDim Preserve LibrettiMisure(TotLib).PuntiGPS(j)
            With LibrettiMisure(TotLib).PuntiGPS(j)
                .gpsAntennaModel = ""
                .gpsCenterPhaseZ = CentroFase
                .gpsAntennaD = 0
                .gpsBase = IdBase
                .gpsBCoord.x = BaseGx : .gpsBCoord.y = BaseGy : .gpsBCoord.z = BaseGz
                .gpsCorrType = ""
                .gpsStrumento = "" : .gpsSNStrumento = "" : .gpsModem = ""
                .gpsRTCM = Tbase
                .gpsMountPoint = ""
                .gpsDataInizio = "" : .gpsOraInizio = ""
                ' Starting with gpsNomiP(0) makes the first point of the station land at index 1.
                ReDim .gpsNomiP(0)
            End With
        End If

        With LibrettiMisure(TotLib).PuntiGPS(j)
            ' All the parallel arrays are grown to the same bound i. For example, a station
            ' holding two points has an upper bound of 2, so the new point gets i = 3.
            Dim i As Integer = .gpsNomiP.GetUpperBound(0) + 1
            ContaPuntiGPS = i
            ReDim Preserve .gpsNomiP(i), .gpsPointType(i), .gpsCodeP(i), .gpsCoordg(i), .gpsCoord(i), .gpsPdop(i), .gpsHdop(i), .gpsVdop(i),
                .gpsTdop(i), .gpsGdop(i), .GpsErr(i), .gpsStatus(i), .gpsHantenna(i), .gpsMat(i), .gpsEpoche(i), .gpsLocalTime(i), .gpsSat(i),
                .gpsHantennaMode(i), .gpsStartWeek(i), .gpsStartSeconds(i), .gpsEndWeek(i), .gpsEndSeconds(i), .gpsCoord_s(i), .gpsColoreSimb(i),
                .gpsColoreTxt(i), .gpsDimSimb(i), .gpsRotSimb(i), .gpsHFont(i), .gpsNomeFont(i), .gpsOffset(i), .gpsSimbolo(i), .gpsLayer(i),
                .gpsIdLib(i), .gpsAttivo(i), .GpsValido(i), .gpsScheda(i), .gpsPhoto(i)

            ControllaLayer(NPiano, Ncolore)
            .gpsNomiP(i) = Nome
            .gpsPointType(i) = 0
            .gpsCodeP(i) = Info
            .gpsCoordg(i).Lat = Latitudine : .gpsCoordg(i).Lon = Longitudine : .gpsCoordg(i).Alt = Altitudine
            .gpsCoord(i).x = X1 : .gpsCoord(i).y = Y1 : .gpsCoord(i).z = Q1
            .gpsPdop(i) = Pdop : .gpsHdop(i) = Hdop : .gpsVdop(i) = Vdop : .gpsTdop(i) = Tdop : .gpsGdop(i) = 0
            ' The errors, like the covariance terms at the Cov* fields below, come from shared
            ' fields, not from LeggeSimbolo's arguments. X takes the longitude deviation and Y the
            ' latitude deviation.
            .GpsErr(i).x = LongitudeStandardDeviation : .GpsErr(i).y = LatitudeStandardDeviation : .GpsErr(i).z = AltitudeStandardDeviation
            ' Modo del fix come lo scrive l'esportazione: 1 singolo, 2 differenziale, 4 fisso, 5 flottante.
            Select Case Qualita
                Case 1 : .gpsStatus(i) = "SINGLE"
                Case 2 : .gpsStatus(i) = "DGPS"
                Case 4 : .gpsStatus(i) = "FIXED"
                Case 5 : .gpsStatus(i) = "FLOAT"
                Case Else : .gpsStatus(i) = ""
            End Select
            ' The stored height excludes the phase centre. For example, HAntenna 2.0 with
            ' CentroFase 0.1 gives 1.9.
            .gpsHantenna(i) = HAntenna - CentroFase
            .gpsHantennaMode(i) = 0
            ' The six terms of the upper triangle (xx, xy, xz, yy, yz, zz) are joined with commas,
            ' each with six decimals.
            .gpsMat(i) = MyOutFormat(Covxx, "0.000000", 0) & "," & MyOutFormat(Covxy, "0.000000", 0) & "," & MyOutFormat(Covxz, "0.000000", 0) & "," &
                         MyOutFormat(Covyy, "0.000000", 0) & "," & MyOutFormat(Covyz, "0.000000", 0) & "," & MyOutFormat(Covzz, "0.000000", 0)
            ' Clamping before CShort avoids an overflow on large counts; for example, 40000 epochs
            ' is stored as 32767.
            .gpsEpoche(i) = CShort(Math.Min(Epoche, Short.MaxValue))
            .gpsSat(i) = CShort(Math.Min(Satelliti, Short.MaxValue))
            .gpsLocalTime(i) = TempoInizio
            .gpsStartWeek(i) = StartWeek : .gpsStartSeconds(i) = StartSeconds
            .gpsEndWeek(i) = EndWeek : .gpsEndSeconds(i) = EndSeconds
            .gpsColoreSimb(i) = Ncolore
            .gpsColoreTxt(i) = ColoreTestiFonte
            .gpsDimSimb(i) = CSng(Dimensione)
            .gpsRotSimb(i) = 0
            .gpsHFont(i) = CSng(DimTestiFonte)
            .gpsNomeFont(i) = NomeFonteTXT
            .gpsOffset(i).x = 1.1 : .gpsOffset(i).y = 0.6666666666666666
            .gpsSimbolo(i) = Nsimbolo
            .gpsLayer(i) = NPiano
            .gpsIdLib(i) = TotLib
            .gpsAttivo(i) = 0
            .GpsValido(i) = 0
            .gpsScheda(i) = CShort(ContaSchede)
            .gpsPhoto(i) = CShort(ContaFotografie)

            ' Data e ora "aaaa-mm-gg hh:mm:ss": la prima del punto apre la stazione, l'ultima la chiude.
            Dim DataOra() As String = (TempoInizio & " ").Split(" "c)
            ' In a single-line If, both assignments depend on the condition. The start is
            ' therefore set by the station's first point only, while the end is overwritten by
            ' each point.
            If .gpsDataInizio = "" Then .gpsDataInizio = DataOra(0) : .gpsOraInizio = DataOra(1)
            DataOra = (TempoFine.Trim & " ").Split(" "c)
            .gpsDataFine = DataOra(0) : .gpsOraFine = DataOra(1)

            ' The call receives type code 0, then the notebook, station and point indices.
            CollegamentoDB(0, TotLib, j, i)
        End With

        ' Only the running sum of heights and the point count are kept here; no average is
        ' computed in this routine.
        QuotaMedia += Q1
        ctqm += 1
        ' FattoMinMax is not reset in this routine. If it is already True, the bounds also include
        ' points from before this file.
        If FattoMinMax = False Then
            MinX = X1 : MaxX = X1 : MinY = Y1 : MaxY = Y1
            FattoMinMax = True
        End If
        If X1 < MinX Then MinX = X1
        If Y1 < MinY Then MinY = Y1
        If X1 > MaxX Then MaxX = X1
        If Y1 > MaxY Then MaxY = Y1
    End Sub

End Class
