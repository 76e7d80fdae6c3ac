Imports MathNet.Numerics.LinearAlgebra
Imports it.brivelix.math.LinearRegression
Imports it.brivelix.math
Imports System.Environment
Imports it.brivelix.Types


Public Class CubeSurvey
    Inherits CubeBaseSurveyType

    ''' <summary>
    ''' None (-1) means no transform type is set. Init gives it as the default.
    ''' </summary>
    Public Enum TipoTrasfGPSEnum
        None = -1
        GPS = 0
        TPS = 1
        obsolete_PregeoGPS = 2 'riammesso perchè lo legge dai vecchi fogliduzzi ma se lo trova lo segnalerà errore
    End Enum

    'Strutture dati pubbliche lette dal DB
    Public Titolo As String
    Public idLibretto As Integer        'Serve x salvare su compensazioni fatte in passato

#Region "Campi calcolati"
    Public Elaborato As Boolean
    Public daRielaborare As Boolean
#End Region

    Public Rimpiazzato As Boolean

    Public TipoTrasfGPS As TipoTrasfGPSEnum    ' proprietà di trsfsemplice rimossa, mantenuto questo per filtro pregeo-gps in finestra Istog_gps
    Public flgHidden As Boolean     '0-visualizzata di default, 1-nascosta
    Public unused_Param2 As Double              'Parametri da memorizzare per trasformazione piana topo-gps
    Public unused_Param3 As Double
    Public unused_Param4 As Double
    Public unused_Param5 As Double
    Public unused_Param6 As Double
    Public unused_Param7 As Double
    Public unused_FusoUTM As Short
    Public RifGPS As Short              'riferimento x associazione pto con GPS
    Public unused_TipoAltiGPS As Short  'Indica come gestire le quote GPS per pto non appresso - 0:usa mediagps senza ricopiare ; 1: duplica la quota originale di GPS
    Public FileGrid As String               'Campo per il file Grigliato
    Public unused_FattScala As Single
    Public unused_Traslazione As co3d
    Public unused_Rotazione As Double
    Public unused_idLibPregeo As Integer    'ID del libretto di provenienza del sistema locale GPS
    Public unused_DirImmagini As String     'Directory contenente le immagini da associare al lavoro
    Public Annotazioni As String

    Public unused_LibGPS() As LibrettoGPS    'Note GPS
    Public unused_LibStaz() As LibrettoTPS   'Note Stazione Totale
    Public unused_LibSelvabex() As LibrettoSelvabex    'Note Allineamento
    Public unused_LibLatLong() As LibrettoLatLong    'Note di provenienza delle coordinate
    Public unused_LibXYZ() As LibrettoXYZ    'Note Transf Loc --> Griglia metrica
    Public unused_LibLivell() As LibrettoLivell        'Note Livellazioni
    Public Inquadramenti() As LibrettoInquadramenti  'Note di inquadramento
    Public unused_Poligonali() As String

    Public Overrides Function ToString() As String
        Return Titolo
    End Function

    'Creatore
    Public Sub New(Owner As CubeFieldbook, uidValue As Long)
        ' The survey registers with its fieldbook before Init allocates the station arrays.
        MyBase.New(Owner, uidValue)
        mOwner.RegisterSurvey(Me)       'register the survey into the parent cube fieldbook
        Init(False)
    End Sub

    'Metodi propri
    'Inizializza le strutture
    Private Sub Init(isClear As Boolean)

        ' Title and DB id are reset only on first construction. Clear keeps them.
        If Not isClear Then

            Titolo = ""
            idLibretto = -1
        End If

        Elaborato = False
        daRielaborare = isClear

        If Not isClear Then

            TipoTrasfGPS = TipoTrasfGPSEnum.None
            flgHidden = False
            unused_Param2 = 0.0
            unused_Param3 = 0.0
            unused_Param4 = 0.0
            unused_Param5 = 0.0
            unused_Param6 = 0.0
            unused_Param7 = 0.0
            unused_FusoUTM = 32    'utm
            RifGPS = 0  'intersezione framemata ortogonale
            unused_TipoAltiGPS = 0 'modalità di gestione delle quote GPS di punti non appresi nella framemata come RL e non appresi con GPS
            FileGrid = ""
            unused_FattScala = Nothing
            unused_Traslazione.setxyz(0, 0, 0)
            unused_Rotazione = Nothing
            unused_idLibPregeo = Nothing
            unused_DirImmagini = ""
            Annotazioni = ""

        End If

        ReDim unused_LibGPS(0)
        ReDim unused_LibStaz(0)
        ReDim unused_LibSelvabex(0)
        ReDim unused_LibLatLong(0)
        ReDim unused_LibXYZ(0)
        ReDim unused_LibLivell(0)
        ReDim Inquadramenti(0)
        ReDim unused_Poligonali(0)

        ' Slot 0 of both station arrays is always Nothing, so stations live at indexes 1..count.
        ' The count functions return the upper bound, and every loop here starts at 1.
        ReDim GPSStations(0)        'first CubeGPSStation is always Nothing
        ReDim TPSStations(0)        'first CubeTPSStation is always Nothing

    End Sub

    ''' <summary>
    ''' Stations are disposed before Init(True) reallocates the arrays. Init(True) keeps Titolo,
    ''' idLibretto and the stored settings and sets daRielaborare.
    ''' </summary>
    Public Sub Clear()
        DeleteAllGPSStationsAfterIndex(0)
        DeleteAllTPSStationsAfterIndex(0)
        Init(True)

    End Sub

#Region "Gestione delle occorrenze di CubeGPSStation"
    Dim GPSStations() As CubeGPSStation = Nothing    'elementi di CubeGPSStation legati a questa survey; El(0) contiene sempre Nothing

    Public Function GetGPSStationCount() As Integer              'returns the number of CubeGPSStations hold by this CubeSurvey
                                                                 'First CubeGPSStation (its index is 0) is always Nothing
        If IsNothing(GPSStations) Then Return 0 Else Return GPSStations.GetUpperBound(0)
    End Function
    ''' <summary>
    ''' Counts stations with a non-empty name. LogicDeleteOfSurveyElementsByPtName marks a station
    ''' deleted by clearing its name.
    ''' </summary>
    Public Function GetGPSStationNotDeletedCount() As Integer              'returns the number of named CubeGPSStations hold by this CubeSurvey
        'First CubeGPSStation (its index is 0) is always Nothing
        Dim cnt As Integer = 0
        If IsNothing(GPSStations) Then Return cnt
        For k As Integer = 1 To GetGPSStationCount()
            If GPSStations(k).name <> "" Then cnt += 1
        Next
        Return cnt
    End Function

    ''' <summary>
    ''' index is a 1-based position among stations that are not deleted. Zero or a negative value
    ''' never reaches 0 in the loop, so the function returns Nothing.
    ''' </summary>
    Public Function GPSStationByIndexSkipDeleted(index As Integer) As CubeGPSStation
        For k As Integer = 1 To GetGPSStationCount()
            Dim gpsStn As CubeGPSStation = GPSStationByIndex(k)
            If gpsStn.IsDeleted() = False Then
                index -= 1
                If index = 0 Then
                    Return gpsStn
                End If
            End If
        Next
        Return Nothing
    End Function


    'used when loading from DB only: it *CAN* set UID but it *DOESN'T* mark the correspondent uid table for flushing
    Public Function AddNewGPSStation(name As String, Optional useThisUID As Long = -1) As CubeGPSStation
        Dim uidValue As Long
        If useThisUID <> -1 Then
            uidValue = useThisUID
        Else
            uidValue = mOwner.GetGPSStationsUIDDB().ReserveNextID()
        End If
        Dim res As New CubeGPSStation(Me, uidValue)
        res.name = name
        Dim len As Integer = GetGPSStationCount() + 1
        ReDim Preserve GPSStations(len)
        GPSStations(len) = res
        Return res
    End Function

    ''' <summary>
    ''' index receives the new station's 1-based slot.
    ''' </summary>
    Public Function AddNewGPSStationEx(name As String, ByRef index As Integer, Optional useThisUID As Long = -1) As CubeGPSStation
        Dim uidValue As Long
        If useThisUID <> -1 Then
            uidValue = useThisUID
        Else
            uidValue = mOwner.GetGPSStationsUIDDB().ReserveNextID()
        End If
        Dim res As New CubeGPSStation(Me, uidValue)
        res.name = name
        index = GetGPSStationCount() + 1
        ReDim Preserve GPSStations(index)
        GPSStations(index) = res
        Return res
    End Function

    Public Function GPSStationByIndex(index As Integer) As CubeGPSStation
        Return GPSStations(index)
    End Function

    ''' <summary>
    ''' Returns Nothing for slot 0 as well as for out-of-range indexes. GPSStationByIndex throws on
    ''' an out-of-range index instead.
    ''' </summary>
    Public Function GPSStationByIndexNoThrow(index As Integer) As CubeGPSStation
        If index < 1 Or index > GPSStations.GetUpperBound(0) Then Return Nothing
        Return GPSStations(index)
    End Function

    ''' <summary>
    ''' Call this repeatedly, starting with index 0, to walk all stations with the same name,
    ''' compared case-insensitively. When nothing more is found, index becomes lastIndex + 1, so the
    ''' next call returns Nothing with index -1.
    ''' </summary>
    Public Function FindNextGPSStationByName(name As String, ByRef index As Integer) As CubeGPSStation
        Dim lastIndex As Integer = GetGPSStationCount()
        If index < 0 Or index > lastIndex Then    'index ha valore non valido
            index = -1
            Return Nothing
        End If
        For k As Integer = index + 1 To lastIndex
            Dim gpsStn As CubeGPSStation = GPSStations(k)
            If String.Compare(gpsStn.name, name, True) = 0 Then
                index = k
                Return gpsStn
            End If
        Next
        index = lastIndex + 1
        Return Nothing
    End Function

    Friend Function RenameSurveyElements(oldPtName As String, newPtName As String) As Integer
        Dim amount As Integer = 0
        ' The early exit compares case-sensitively, so a rename that only changes letter case
        ' still runs. Matching against station names is case-insensitive.
        If String.Compare(oldPtName, newPtName, False) = 0 Then Return amount
        For Each gs As CubeGPSStation In GPSStations
            If Not IsNothing(gs) Then
                If String.Compare(gs.name, oldPtName, True) = 0 Then
                    gs.name = newPtName
                    amount += 1
                End If
                ' The total counts renamed stations plus whatever the baseline and measure renames
                ' report.
                amount += gs.RenameGPSBaselines(oldPtName, newPtName)
                'aug2013
                'OK I know I have to rename points also in other objects. In this release is done by means of a time consuming function that enumerates all survey elements, checking Points to be renamed.
            End If
        Next
        For Each ts As CubeTPSStation In TPSStations
            If Not IsNothing(ts) Then
                If String.Compare(ts.NomeStazione, oldPtName, True) = 0 Then
                    ts.NomeStazione = newPtName
                    amount += 1
                End If
                'aug2013
                'OK I know I have to rename points also in other objects. In this release is done by means of a time consuming function that enumerates all survey elements, checking Points to be renamed.
                amount += ts.RenameTPSMeasures(oldPtName, newPtName)
            End If
        Next
        Return amount
    End Function

    ''' <summary>
    ''' Disposes every station after index and then truncates the array. Passing 0 keeps only the
    ''' empty slot.
    ''' </summary>
    Public Sub DeleteAllGPSStationsAfterIndex(index As Integer)
        For k As Integer = index + 1 To GPSStations.GetUpperBound(0)
            GPSStations(k).Dispose()
        Next
        ReDim Preserve GPSStations(index)
    End Sub

    ''' <summary>
    ''' Matches by reference, not by name.
    ''' </summary>
    Public Function GetGPSStationIndex(station As CubeGPSStation) As Integer
        'returns the index of station into GPSStations array or zero if station is not hold by this Survey
        'very slow function: if writing a loop DON'T USE THIS FUNCTION !!!
        Dim retval As Integer = 0
        For k As Integer = 1 To GetGPSStationCount()
            If ReferenceEquals(GPSStations(k), station) Then
                retval = k
                Exit For
            End If
        Next
        Return retval
    End Function

    Public Function GetLastGPSStation() As CubeGPSStation
        Dim len As Integer = GetGPSStationCount()
        If len < 1 Then Return Nothing
        Return GPSStations(len)
    End Function

#End Region

#Region "Gestione delle occorrenze di CubeTPSStation"
    Dim TPSStations() As CubeTPSStation = Nothing    'elementi di CubeTPSStation che sono legati a questa survey; El(0) contiene sempre Nothing

    Public Function GetTPSStationCount() As Integer              'returns the number of CubeTPSStation hold by this CubeSurvey
        'first CubeTPSStation (its index is 0) is always Nothing
        If IsNothing(TPSStations) Then Return 0 Else Return TPSStations.GetUpperBound(0)
    End Function
    Public Function GetTPSStationNotDeletedCount() As Integer              'returns the number of named CubeTPSStation hold by this CubeSurvey
        'first CubeTPSStation (its index is 0) is always Nothing
        Dim cnt As Integer = 0
        If IsNothing(TPSStations) Then Return cnt
        For k As Integer = 1 To GetTPSStationCount()
            If TPSStations(k).NomeStazione <> "" Then cnt += 1
        Next
        Return cnt
    End Function


    Public Function TPSStationByIndexSkipDeleted(index As Integer) As CubeTPSStation
        For k As Integer = 1 To GetTPSStationCount()
            Dim tpsStn As CubeTPSStation = TPSStationByIndex(k)
            If tpsStn.IsDeleted() = False Then
                index -= 1
                If index = 0 Then
                    Return tpsStn
                End If
            End If
        Next
        Return Nothing
    End Function


    'used when loading from DB only: it *CAN* set UID but it *DOESN'T* mark the correspondent uid table for flushing
    Public Function AddNewTPStation(name As String, Optional useThisUID As Long = -1) As CubeTPSStation
        Dim uidValue As Long
        If useThisUID <> -1 Then
            uidValue = useThisUID
        Else
            uidValue = mOwner.GetTPSStationsUIDDB().ReserveNextID()
        End If
        Dim res As New CubeTPSStation(Me, uidValue)
        res.NomeStazione = name
        Dim len As Integer = GetTPSStationCount() + 1
        ReDim Preserve TPSStations(len)
        TPSStations(len) = res
        Return res
    End Function

    'used when loading from DB only: it *CAN* set UID but it *DOESN'T* mark the correspondent uid table for flushing
    Public Function AddNewTPStationEx(name As String, ByRef index As Integer, Optional useThisUID As Long = -1) As CubeTPSStation
        Dim uidValue As Long
        If useThisUID <> -1 Then
            uidValue = useThisUID
        Else
            uidValue = mOwner.GetTPSStationsUIDDB().ReserveNextID()
        End If
        Dim res As New CubeTPSStation(Me, uidValue)
        res.NomeStazione = name
        index = GetTPSStationCount() + 1
        ReDim Preserve TPSStations(index)
        TPSStations(index) = res
        Return res
    End Function

    Public Function TPSStationByIndex(index As Integer) As CubeTPSStation
        Return TPSStations(index)
    End Function

    Public Function GetTPSStationIndex(station As CubeTPSStation) As Integer
        'returns the index of station into TPSStations array or zero if station is not hold by this Survey
        'very slow function: if writing a loop DON'T USE THIS FUNCTION !!!
        Dim retval As Integer = 0
        For k As Integer = 1 To GetTPSStationCount()
            If ReferenceEquals(TPSStations(k), station) Then
                retval = k
                Exit For
            End If
        Next
        Return retval
    End Function


    ''' <summary>
    ''' Same walk as FindNextGPSStationByName, but when nothing is found index is left unchanged.
    ''' </summary>
    Public Function FindNextTPSStationByName(name As String, ByRef index As Integer) As CubeTPSStation
        Dim lastIndex As Integer = GetTPSStationCount()
        If index < 0 Or index > lastIndex Then    'index ha valore non valido
            index = -1
            Return Nothing
        End If
        For k As Integer = index + 1 To lastIndex
            Dim tpsStn As CubeTPSStation = TPSStations(k)
            If String.Compare(tpsStn.NomeStazione, name, True) = 0 Then
                index = k
                Return tpsStn
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Also sets each slot to Nothing before truncating.
    ''' </summary>
    Public Sub DeleteAllTPSStationsAfterIndex(index As Integer)
        For k As Integer = index + 1 To TPSStations.GetUpperBound(0)
            TPSStations(k).Dispose()
            TPSStations(k) = Nothing
        Next
        ReDim Preserve TPSStations(index)
    End Sub

    Public Function GetLastTPSStation() As CubeTPSStation
        Dim len As Integer = GetTPSStationCount()
        If len < 1 Then Return Nothing
        Return TPSStations(len)
    End Function
#End Region

    'Calc operations: use recorded values
    'cerca il punto gps piu vicino a quello previsto e prende lat,long, alt NON corretti (sono quelli
    '"migliori" registrati). Se c'è un punto a coord esatte torna la sua alt NO corrette.
    Public Function CalcLLHByNearestPoint(Est As Double, Nord As Double, ByRef Latitudine As Double, ByRef Longitudine As Double, ByRef Altitudine As Double) As Boolean
        ' NaN doubles as the "nothing found yet" marker for the nearest-point search. When no
        ' baseline qualifies, all three outputs stay NaN and the function returns False.
        Latitudine = Double.NaN
        Longitudine = Double.NaN
        Altitudine = Double.NaN

        Dim minDe2 As Double 'distance in m square
        Dim minDE As Double
        Dim minDN As Double         'distance in m beetwen points (local system)
        Dim minDLat As Double
        Dim minDLon As Double 'distance in deg beetween points (geodetic system)
        For k As Integer = 1 To GetGPSStationCount()
            Dim gpsStn As CubeGPSStation = GPSStationByIndex(k)
            For z As Integer = 1 To gpsStn.GetGPSBaselineCount()
                Dim gpsBs As CubeGPSBaseline = gpsStn.GPSBaselineByIndex(z)
                If Not gpsBs.IsDeleted AndAlso gpsBs.HasValidGridCoords() AndAlso gpsBs.HasValidGPSCoords() Then
                    Dim gpz As Types.co3g
                    ' Baselines whose geographic position can't be computed are skipped as if
                    ' absent, so they never become the nearest point.
                    If gpsBs.GetGeogDegAtGround(gpz) = False Then Continue For      'happens very rarely when geod solver crosses poles
                    Dim dE As Double = Est - gpsBs.gridCoordsAtGround.x
                    Dim dN As Double = Nord - gpsBs.gridCoordsAtGround.y
                    ' Only an exact grid match returns the recorded values unchanged. Any other
                    ' nearest point gets shifted by its offset further down.
                    If dE = 0 And dN = 0 Then
                        Latitudine = gpz.Lat
                        Longitudine = gpz.Lon
                        Altitudine = gpz.Alt
                        Return True
                    Else
                        ' Squared distance is enough to compare candidates, so no square root is
                        ' taken. Ties keep the first baseline found.
                        Dim dist2 As Double = dE * dE + dN * dN
                        If Double.IsNaN(Latitudine) Then
                            minDe2 = dist2                    'squared m distance of nearest point
                            minDE = dE
                            minDN = dN
                            Latitudine = gpz.Lat
                            Longitudine = gpz.Lon
                            Altitudine = gpz.Alt
                        Else
                            If dist2 < minDe2 Then
                                minDe2 = dist2
                                minDE = dE
                                minDN = dN
                                Latitudine = gpz.Lat
                                Longitudine = gpz.Lon
                                Altitudine = gpz.Alt
                            End If
                        End If
                    End If
                End If
            Next
        Next
        If Double.IsNaN(Latitudine) Then Return False
        ' The probe arc is 1/3,600,000 of a degree on each axis. CalcolaArcoSecondo gives back in
        ' mxl and mxt the metres that arc spans at the nearest point's latitude.
        minDLat = 1.0 / 3600.0 / 1000.0
        minDLon = 1.0 / 3600.0 / 1000.0
        Dim mxl As Double         'metri x long
        Dim mxt As Double         'metri x lat
        AngleUtils.CalcolaArcoSecondo(Latitudine, Longitudine, minDLon, minDLat, mxl, mxt)
        ' Degrees per metre times the metric offset moves the nearest point's position onto the
        ' requested Est/Nord. If mxt is about 0.031 m, each metre of dN adds about 9.0e-6 degrees
        ' of latitude. Altitude is not shifted.
        Longitudine += (minDLon / mxl) * minDE
        Latitudine += (minDLat / mxt) * minDN


        Return True
    End Function
    'obsolete
    Public Function GetLLHAverage() As co3g
        'result.lat, result.lon --> average GEODETIC coordinates
        'result.alt             --> average (geodetic) altitude
        'GEODETIC COORD MAY CONTAIN NOT VALID DATA !
        'GPS ALTITUDE MAY CONTAIN NOT VALID DATA !
        'GEODETIC COORD ARE COMPUTED AT GROUND
        Dim result As co3g
        result.setllh(0, 0, 0)
        Dim cntLL As Integer = 0
        Dim cntH As Integer = 0
        ' Lat/Lon and Alt are averaged over separate counts, because only baselines with a valid
        ' altitude add to Alt. With no usable baseline the result stays 0,0,0.
        For i As Integer = 1 To Me.GetGPSStationCount()
            Dim gpsStn As CubeGPSStation = Me.GPSStationByIndex(i)
            For z As Integer = 1 To gpsStn.GetGPSBaselineCount()
                Dim gpsBs As CubeGPSBaseline = gpsStn.GPSBaselineByIndex(z)
                If Not gpsBs.IsDeleted Then
                    Dim gpsLLH As co3g
                    If gpsBs.GetGeogDegAtGround(gpsLLH) = False Then Continue For
                    result.Lat += gpsLLH.Lat
                    result.Lon += gpsLLH.Lon
                    cntLL += 1
                    If gpsLLH.IsValidAlt() Then
                        result.Alt += gpsLLH.Alt
                        cntH += 1
                    End If
                End If
            Next
        Next
        If cntLL > 0 Then
            result.Lat /= cntLL
            result.Lon /= cntLL
        End If
        If cntH > 0 Then
            result.Alt /= cntH
        End If

        Return result
    End Function

    Public Function Recalc(refSys As CubeRefSys) As Boolean
        'this method recalculates all GPS stations
        Dim AllIsOk As Boolean = True
        ' Every station is recalculated even after one fails. The result is False if any station
        ' failed.
        For i As Integer = 1 To Me.GetGPSStationCount()
            If Not Me.GPSStationByIndex(i).Recalc(refSys) Then AllIsOk = False
        Next
        Return AllIsOk
    End Function

    'starting from the current survey object, this function builds and returns a GeoPlusLocalsPtList object
    'containing all GPS points (from GPS baselines of this survey object) using a one to ONE correspondance.
    Public Function GetGeoPlusLocalsPtList() As GeoPlusLocalsPtList
        ' Every baseline of every station goes into the list, deleted ones included. appParam
        ' keeps the baseline's 1-based index inside its own station, not a position in the list.
        Dim ssrv As New GeoPlusLocalsPtList
        For Each gs As CubeGPSStation In GPSStations
            If Not IsNothing(gs) Then
                For z As Integer = 1 To gs.GetGPSBaselineCount()
                    Dim gb As CubeGPSBaseline = gs.GPSBaselineByIndex(z)
                    Dim rec As GeoPlusLocalsPtList.GeoPlusLocalsPtRec = ssrv.AddNewPtAndGetRefToIt()
                    rec.name = gb.name
                    gb.GetGeogDegAtGround(rec.geo)
                    rec.loc = gb.gridCoordsAtGround
                    rec.appParam = z
                Next
            End If
        Next
        Return ssrv
    End Function

    '-------------------------------------------------
    '-------------------------------------------------
    '---- INTERFACE WITH mFieldbook functions ----------
    '-------------------------------------------------
    '-------------------------------------------------
    Friend Sub RegisterGPSStation(gpsStn As CubeGPSStation)
        mOwner.RegisterGPSStation(gpsStn)
    End Sub
    Friend Sub UnregisterGPSStation(gpsStn As CubeGPSStation)
        mOwner.UnregisterGPSStation(gpsStn)
    End Sub

    Friend Sub RegisterGPSBaseline(gpsBs As CubeGPSBaseline)
        mOwner.RegisterGPSBaseline(gpsBs)
    End Sub
    Friend Sub UnregisterGPSBaseline(gpsBs As CubeGPSBaseline)
        mOwner.UnregisterGPSBaseline(gpsBs)
    End Sub
    Friend Function DeleteGPSStationLogically(gpsStn As CubeGPSStation) As Boolean
        Return mOwner.DeleteGPSStationLogically(gpsStn)
    End Function
    Friend Function DeleteGPSBaselineLogically(gpsBs As CubeGPSBaseline) As Boolean
        Return mOwner.DeleteGPSBaselineLogically(gpsBs)
    End Function
    Friend Sub RegisterTPSStation(tpsStn As CubeTPSStation)
        mOwner.RegisterTPSStation(tpsStn)
    End Sub
    Friend Sub UnregisterTPSStation(tpsStn As CubeTPSStation)
        mOwner.UnregisterTPSStation(tpsStn)
    End Sub

    Friend Sub RegisterTPSMeasure(tpsMs As CubeTPSMeasure)
        mOwner.RegisterTPSMeasure(tpsMs)
    End Sub
    Friend Sub UnregisterTPSMeasure(tpsMs As CubeTPSMeasure)
        mOwner.UnregisterTPSMeasure(tpsMs)
    End Sub
    Friend Function DeleteTPSStationLogically(tpsStn As CubeTPSStation) As Boolean
        Return mOwner.DeleteTPSStationLogically(tpsStn)
    End Function
    Friend Function DeleteTPSMeasureLogically(tpsMs As CubeTPSMeasure) As Boolean
        Return mOwner.DeleteTPSMeasureLogically(tpsMs)
    End Function

    'metodi x cancellazione logica CubeSurvey() dal DB
    Public Overrides Sub Unregister()
        mOwner.UnregisterSurvey(Me)
    End Sub

    Public Sub SelectAllPoints()
        SelectAllGPSPoints()
        SelectAllTPSPoints()
    End Sub

    Public Sub SelectAllGPSPoints()
        Dim topoPointsCollection As CubePuntiTopo = mOwner.GetOwner().GetPuntiTopo
        ' Selection changes are bracketed by NotifyBeginSelection and NotifyEndSelection, so the
        ' two calls must stay paired. Names with no matching topographic point are ignored.
        topoPointsCollection.NotifyBeginSelection()
        ' The station's own point is selected, then the point of each of its baselines.
        For Each gs As CubeGPSStation In GPSStations
            If Not IsNothing(gs) Then
                Dim tp As CubePuntoTopo = topoPointsCollection.PointByName(gs.name)
                If Not IsNothing(tp) Then tp.Sel = True
                For z As Integer = 1 To gs.GetGPSBaselineCount()
                    Dim gps As CubeGPSBaseline = gs.GPSBaselineByIndex(z)
                    tp = topoPointsCollection.PointByName(gps.name)
                    If Not IsNothing(tp) Then tp.Sel = True
                Next
            End If
        Next
        topoPointsCollection.NotifyEndSelection()
    End Sub

    Public Sub SelectAllTPSPoints()
        Dim topoPointsCollection As CubePuntiTopo = mOwner.GetOwner().GetPuntiTopo
        topoPointsCollection.NotifyBeginSelection()
        ' The station's own point is selected, then the point of each of its measures.
        For Each ts As CubeTPSStation In TPSStations
            If Not IsNothing(ts) Then
                Dim tp As CubePuntoTopo = topoPointsCollection.PointByName(ts.NomeStazione)
                If Not IsNothing(tp) Then tp.Sel = True
                For z As Integer = 1 To ts.GetTPSMeasureCount()
                    Dim tm As CubeTPSMeasure = ts.TPSMeasureByIndex(z)
                    tp = topoPointsCollection.PointByName(tm.NomePunto)
                    If Not IsNothing(tp) Then tp.Sel = True
                Next
            End If
        Next
        topoPointsCollection.NotifyEndSelection()
    End Sub

    ''' <summary>
    ''' Does nothing and returns 0 for an empty ptName. A station whose own name matches is first
    ''' unlinked from its points, then its name is cleared. Its baselines or measures are still
    ''' searched for ptName after that.
    ''' </summary>
    Friend Function LogicDeleteOfSurveyElementsByPtName(ptName As String) As Integer
        'performs logic delete of all survey elements referring to supplied ptName
        'returns the unlinked survey elements count
        Dim doc As CubeBaseDocument = mOwner.GetOwner()
        Dim retval As Integer = 0

        'possibile bug
        'NB: un punto può essere presente 2 o più volte tra i punti topografici delle stazioni TOTALI/ GPS.
        'si dovrà svolgere la cancellazione sotto una barra
        'NB: This method doesn't unlink ALL POINTS from STATIONS but only those whose name is supplied

        If ptName.Length > 0 Then
            For Each gs As CubeGPSStation In GPSStations
                If Not IsNothing(gs) Then
                    If String.Compare(gs.name, ptName, True) = 0 Then
                        'questo punto gps non va disallineato: lo verrà perchè tutti i punti appresi sono legati automaticamente
                        'alla statione gps stessa. InvalidateAllInvolvedGPSPointsGroup() non va richiamato
                        doc.UnlinkPointsFromThisGPSStation(gs)
                        gs.name = ""            'questo comando faila anche LogicDeleteAllGPSBaselinesOfThisStationByPtName
                        retval += 1
                    End If
                    'questo comando rende inutileil precedente
                    retval += gs.LogicDeleteOfSurveyElementsByPtName(ptName)
                End If
            Next

            For Each ts As CubeTPSStation In TPSStations
                If Not IsNothing(ts) Then
                    If String.Compare(ts.NomeStazione, ptName, True) = 0 Then
                        'questo punto topo va disallineato: non è detto che lo saranno tutti i punti appresi da questa
                        'stazione perchè posson essere stati calibrati e bloccati o com eposizionamento non oriantato e reale
                        doc.UnlinkPointsFromThisTPSStation(ts)
                        ts.NomeStazione = ""
                        retval += 1
                    End If
                    'questo commando renderà inutile il cmando precedente
                    retval += ts.LogicDeleteOfSurveyElementsByPtName(ptName)
                End If
            Next
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Returns the first station whose name matches baseID and whose instrument matches
    ''' roverModelName, both case-insensitively. Its phase-centre offset must be within 0.001 of the
    ''' rover's. Its position at the APC must also be within 0.001 of the given one on each of Lat,
    ''' Lon and Alt. Returns Nothing when no station matches.
    ''' </summary>
    Public Function FindCompatibleGPSBase(roverModelName As String, roverARPToAPCOffset As Double, baseID As String, baseLatDeg As Double, baseLonDeg As Double, baseAltAtAPC As Double) As CubeGPSStation
        Dim foundStation As CubeGPSStation = Nothing
        For k As Integer = 1 To Me.GetGPSStationCount()
            Dim gpsStn As CubeGPSStation = Me.GPSStationByIndex(k)
            'cerco la prima occorenza con stesso nome, modello e pole offset
            If String.Compare(baseID, gpsStn.name, True) = 0 AndAlso
            (String.Compare(roverModelName, gpsStn.strumento, True) = 0 And
            Math.Abs(roverARPToAPCOffset - gpsStn.centerPhaseZ_of_baselines) < 0.001) Then
                'chiave pubblica e poles offset ok, passo alle coordinate
                Dim ggaux As co3g
                If gpsStn.GetGeogDegAtAPC(ggaux) Then
                    ' The tolerance is in the units of each field. For latitude in degrees, 0.001
                    ' is about 111 m.
                    Dim eLat As Double = Math.Abs(ggaux.Lat - baseLatDeg)
                    Dim eLon As Double = Math.Abs(ggaux.Lon - baseLonDeg)
                    Dim eAlt As Double = Math.Abs(ggaux.Alt - baseAltAtAPC)
                    Dim ok1 As Boolean = (eLat < 0.001)
                    Dim ok2 As Boolean = (eLon < 0.001)
                    Dim ok3 As Boolean = (eAlt < 0.001)
                    If ok1 And ok2 And ok3 Then
                        'ho trovato una stazione gps valida come basse: devo importare gli scarichi dal file selezionato
                        'e che legherò a questa stazione gps preesistente.
                        'Devo ora verificare che il modello dello strumento gps e la sigla del gps base siano corrette
                        'c'erano delle stazioni gps che condividevano lo stesso nome (nelle available gps), 
                        'e le coordinare erano diverse pur essendo analoga la chiave pubblica.
                        foundStation = gpsStn
                        Exit For
                    End If
                End If
            End If
        Next
        Return foundStation
    End Function

    Public Function CalcSurveyBounds(useTopoPointIfPossible As Boolean) As coRect3d
        Dim result As coRect3d
        result.SetAllNaNs()
        Dim doc As CubeBaseDocument = mOwner.GetOwner()

        ' Deleted stations add nothing. With no station left, every bound of the result stays NaN.
        For Each gs As CubeGPSStation In GPSStations
            If Not IsNothing(gs) AndAlso Not gs.IsDeleted Then
                Dim b As coRect3d = gs.CalcBounds(useTopoPointIfPossible)
                result.Add(b)
            End If
        Next

        For Each ts As CubeTPSStation In TPSStations
            If Not IsNothing(ts) AndAlso Not ts.IsDeleted Then
                Dim b As coRect3d = ts.CalcBounds(useTopoPointIfPossible)
                result.Add(b)
            End If
        Next

        Return result
    End Function

#Region "IDisposable"
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The flag is read before the base call, so the fields are released only on the first
        ' Dispose.
        Dim oldDisposeState As Boolean = disposedValue
        MyBase.Dispose(disposing)
        If Not oldDisposeState Then
            If disposing Then
                mOwner = Nothing
                'Variabili x ogni Share Object
                unused_LibGPS = Nothing    'Note GPS
                unused_LibStaz = Nothing   'Note Stazione Totale
                unused_LibSelvabex = Nothing    'Note Allineamento
                unused_LibLatLong = Nothing    'Note di provenienza delle coordinate
                unused_LibXYZ = Nothing    'Note Transf Loc --> Griglia metrica
                unused_LibLivell = Nothing        'Note Livellazioni
                Inquadramenti = Nothing  'Note di inquadramento
                unused_Poligonali = Nothing    'note contenute nelle poligonali

                GPSStations = Nothing    'elementi di CubeGPSStation che definiscono il survey trace
                TPSStations = Nothing    'elementi di CubeTPSStation che definiscono il survey trace

            End If
        End If
    End Sub
#End Region

End Class
