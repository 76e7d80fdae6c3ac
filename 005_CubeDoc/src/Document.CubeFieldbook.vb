' Keeps a fieldbook's surveys in an array whose slot 0 stays empty, alongside five UID databases
' that give IDs to surveys, GPS stations, GPS baselines, TPS stations and TPS measures. Each
' Register method writes the ID returned by its database back into the object. Each Unregister
' method first has the owning document unlink points from the element and then removes the
' element's UID. Adding, deleting, replacing and recalculating surveys send notifications to a
' list of observers. Each notification reason can be paused; resuming a paused reason sends one
' notification for it, whether or not anything changed meanwhile.
Imports System.Runtime.InteropServices
Imports Apps
Imports CubeDoc.CubeUniqueIDDatabase

Public Class CubeFieldbook
    Implements IDisposable

#Region "COSTRUTTORI DISTRUTTORI E DICHIARAZIONI"

    Dim mOwner As CubeBaseDocument  ' documento proprietario
    Dim mSurveysUIDDB As CubeUIDDB(Of CubeSurvey) ' i survey (libretti di campo)
    Dim mGPSStationsUIDDB As CubeUIDDB(Of CubeGPSStation) ' le stazioni GPS
    Dim mGPSBaselinesUIDDB As CubeUIDDB(Of CubeGPSBaseline) ' le baselines GPS
    Dim mTPSStationsUIDDB As CubeUIDDB(Of CubeTPSStation) ' le stazioni topo ottiche
    Dim mTPSMeasuresUIDDB As CubeUIDDB(Of CubeTPSMeasure) ' le misure dalle stazioni topo ottiche


    Public Sub New(Owner As CubeBaseDocument)
        mOwner = Owner
        ' Slot 0 is never used, so surveys occupy 1 to the upper bound and a fresh fieldbook
        ' reports zero surveys.
        ReDim mSurveys(0)
        mSurveysUIDDB = New CubeUIDDB(Of CubeSurvey)("Surveys")
        mGPSStationsUIDDB = New CubeUIDDB(Of CubeGPSStation)("GPSStations")
        mGPSBaselinesUIDDB = New CubeUIDDB(Of CubeGPSBaseline)("GPSBaselines")
        mTPSStationsUIDDB = New CubeUIDDB(Of CubeTPSStation)("TPSStations")
        mTPSMeasuresUIDDB = New CubeUIDDB(Of CubeTPSMeasure)("TPSMeasures")
        mObservers = New List(Of IFieldbookObserver)(2)
        ' One flag per reason value from 0 to Last, indexed directly by the enum; all start False,
        ' so nothing is paused at first.
        ReDim mPausedNotifications(FieldbookObsNotifyReason.Last)
    End Sub


    Public Function GetOwner() As CubeBaseDocument
        Return mOwner
    End Function

    Public Function GetSurveysUIDDB() As CubeUIDDB(Of CubeSurvey)
        Return mSurveysUIDDB
    End Function

    Public Function GetGPSStationsUIDDB() As CubeUIDDB(Of CubeGPSStation)
        Return mGPSStationsUIDDB
    End Function
    Public Function GetGPSBaselinesUIDDB() As CubeUIDDB(Of CubeGPSBaseline)
        Return mGPSBaselinesUIDDB
    End Function
    Public Function GetTPSStationsUIDDB() As CubeUIDDB(Of CubeTPSStation)
        Return mTPSStationsUIDDB
    End Function
    Public Function GetTPSMeasuresUIDDB() As CubeUIDDB(Of CubeTPSMeasure)
        Return mTPSMeasuresUIDDB
    End Function


    ''' <summary>
    ''' RegisterObj receives the object's current UID and returns a record; its id is stored back,
    ''' so the object ends up with whatever UID the database assigned.
    ''' </summary>
    Public Sub RegisterSurvey(survey As CubeSurvey)
        survey.SetUIDValue(mSurveysUIDDB.RegisterObj(survey, survey.GetUIDValue).id)
    End Sub
    ''' <summary>
    ''' Points are unlinked while the survey still holds its UID; the value returned by
    ''' ResetUIDValue is the key removed from the database.
    ''' </summary>
    Public Sub UnregisterSurvey(survey As CubeSurvey)
        mOwner.UnlinkPointsFromThisSurvey(survey)
        mSurveysUIDDB.UnregisterByUIDValue(survey.ResetUIDValue)
    End Sub
    Public Sub RegisterGPSStation(gpsStn As CubeGPSStation)
        gpsStn.SetUIDValue(mGPSStationsUIDDB.RegisterObj(gpsStn, gpsStn.GetUIDValue).id)
    End Sub
    Public Sub UnregisterGPSStation(gpsStn As CubeGPSStation)
        mOwner.UnlinkPointsFromThisGPSStation(gpsStn)
        mGPSStationsUIDDB.UnregisterByUIDValue(gpsStn.ResetUIDValue)
    End Sub
    Public Sub RegisterGPSBaseline(gpsBs As CubeGPSBaseline)
        gpsBs.SetUIDValue(mGPSBaselinesUIDDB.RegisterObj(gpsBs, gpsBs.GetUIDValue).id)
    End Sub
    Public Sub UnregisterGPSBaseline(gpsBs As CubeGPSBaseline)
        mOwner.UnlinkPointsFromThisGPSBaseline(gpsBs)
        mGPSBaselinesUIDDB.UnregisterByUIDValue(gpsBs.ResetUIDValue)
    End Sub
    ''' <summary>
    ''' Logical deletion only unlinks points. The station stays in the UID database with its ID,
    ''' unlike UnregisterGPSStation, and the result is True unconditionally.
    ''' </summary>
    Public Function DeleteGPSStationLogically(gpsStn As CubeGPSStation) As Boolean
        mOwner.UnlinkPointsFromThisGPSStation(gpsStn)
        Return True
    End Function
    Public Function DeleteGPSBaselineLogically(gpsBs As CubeGPSBaseline) As Boolean
        mOwner.UnlinkPointsFromThisGPSBaseline(gpsBs)
        Return True
    End Function
    Public Sub RegisterTPSStation(tpsStn As CubeTPSStation)
        tpsStn.SetUIDValue(mTPSStationsUIDDB.RegisterObj(tpsStn, tpsStn.GetUIDValue).id)
    End Sub
    Public Sub UnregisterTPSStation(tpsStn As CubeTPSStation)
        mOwner.UnlinkPointsFromThisTPSStation(tpsStn)
        mTPSStationsUIDDB.UnregisterByUIDValue(tpsStn.ResetUIDValue)
    End Sub
    Public Sub RegisterTPSMeasure(tpsMs As CubeTPSMeasure)
        tpsMs.SetUIDValue(mTPSMeasuresUIDDB.RegisterObj(tpsMs, tpsMs.GetUIDValue).id)
    End Sub
    Public Sub UnregisterTPSMeasure(tpsMs As CubeTPSMeasure)
        mOwner.UnlinkPointsFromThisTPSMeasure(tpsMs)
        mTPSMeasuresUIDDB.UnregisterByUIDValue(tpsMs.ResetUIDValue)
    End Sub
    ''' <summary>
    ''' Same as the GPS logical delete: points are unlinked but the TPS station keeps its registered
    ''' UID.
    ''' </summary>
    Friend Function DeleteTPSStationLogically(tpsStn As CubeTPSStation) As Boolean
        mOwner.UnlinkPointsFromThisTPSStation(tpsStn)
        Return True
    End Function
    Friend Function DeleteTPSMeasureLogically(tpsMs As CubeTPSMeasure) As Boolean
        mOwner.UnlinkPointsFromThisTPSMeasure(tpsMs)
        Return True
    End Function


    ''' <summary>
    ''' Looks the UID up in the GPS station database; the result is whatever ObjectByUIDValue gives
    ''' for an unknown UID.
    ''' </summary>
    Public Function GPSStationByUIDValue(uid As Long) As CubeGPSStation
        Return mGPSStationsUIDDB.ObjectByUIDValue(uid)
    End Function
    Public Function GPSBaselineByUIDValue(uid As Long) As CubeGPSBaseline
        Return mGPSBaselinesUIDDB.ObjectByUIDValue(uid)
    End Function
    Public Function TPSStationByUIDValue(uid As Long) As CubeTPSStation
        Return mTPSStationsUIDDB.ObjectByUIDValue(uid)
    End Function
    Public Function TPSMeasureByUIDValue(uid As Long) As CubeTPSMeasure
        Return mTPSMeasuresUIDDB.ObjectByUIDValue(uid)
    End Function


#Region "Fieldbook Observers ===================================================================="
    Dim mObservers As List(Of IFieldbookObserver)
    Dim mPausedNotifications As Boolean()


    ''' <summary>
    ''' Duplicates are not checked, so an observer added twice receives each notification twice and
    ''' needs two RemoveObserver calls, since List.Remove drops one occurrence per call.
    ''' </summary>
    Public Function AddObserver(observer As IFieldbookObserver) As Boolean
        mObservers.Add(observer)
        Return True
    End Function
    Public Function RemoveObserver(observer As IFieldbookObserver) As Boolean
        Return mObservers.Remove(observer)
    End Function

    ''' <summary>
    ''' The reason is used as a raw array index, so a value outside 0 to Last throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function IsNotificationPaused(reason As FieldbookObsNotifyReason) As Boolean
        Return mPausedNotifications(reason)
    End Function
    Public Sub PauseNotifications(reason As FieldbookObsNotifyReason)
        mPausedNotifications(reason) = True
    End Sub
    ''' <summary>
    ''' Only a reason that is currently paused is unpaused and notified, so a second resume in a row
    ''' sends nothing.
    ''' </summary>
    Public Sub ResumeNotification(reason As FieldbookObsNotifyReason)
        If mPausedNotifications(reason) Then
            mPausedNotifications(reason) = False
            NotifyObservers(reason)
        End If
    End Sub
    Public Sub PauseAllNotifications()
        For i = FieldbookObsNotifyReason.First To FieldbookObsNotifyReason.Last
            PauseNotifications(i)
        Next
    End Sub
    Public Sub ResumeAllNotifications()
        For i = FieldbookObsNotifyReason.First To FieldbookObsNotifyReason.Last
            ResumeNotification(i)
        Next
    End Sub
    ''' <summary>
    ''' A paused reason is dropped, not queued. Each observer's exception is swallowed so that one
    ''' failing handler does not stop the remaining observers from being called.
    ''' </summary>
    Friend Sub NotifyObservers(reason As FieldbookObsNotifyReason)
        If Not mPausedNotifications(reason) Then
            For Each fbo As IFieldbookObserver In mObservers
                Try
                    fbo.HandleNotification(Me, reason)
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' A structure change is reported under the reason value First; AddNewSurvey and AddNewSurveyEx
    ''' send it.
    ''' </summary>
    Public Sub NotifyOfStructureChange()
        NotifyObservers(FieldbookObsNotifyReason.First)
    End Sub
    Public Sub NotifyOfRecalcFinished()
        NotifyObservers(FieldbookObsNotifyReason.RecalcFinished)
    End Sub

    Public Sub NotifySurveyDeleted()
        NotifyObservers(FieldbookObsNotifyReason.SurveyDeleted)
    End Sub
    Public Sub NotifyReplaceSurvey()
        NotifyObservers(FieldbookObsNotifyReason.ReplaceSurvey)
    End Sub
#End Region ' Fieldbook Observers ==============================================================
#End Region


#Region "GESTIONE =============================================================================="

#Region "Livello surveys - array"
    'Indice array dei survey - primo elemento vuoto (indice 0)
    Dim mSurveys() As CubeSurvey
    ''' <summary>
    ''' The array length includes the empty slot 0: after two surveys are added, the upper bound is
    ''' 2, the length is 3 and the count is 2.
    ''' </summary>
    Public Function GetSurveyCount() As Integer
        Return mSurveys.GetLength(0) - 1
    End Function

    ''' <summary>
    ''' No range check: index 0 returns Nothing, and an index above the count throws.
    ''' </summary>
    Public Function SurveyByIndex(Index As Integer) As CubeSurvey
        Return mSurveys(Index)
    End Function

    Public Function SurveyByIndexNoThrow(Index As Integer) As CubeSurvey
        ' Gives Nothing both for the empty slot 0 and for any index past the last survey.
        If Index < 1 Or Index > mSurveys.GetUpperBound(0) Then Return Nothing
        Return mSurveys(Index)
    End Function

    ''' <summary>
    ''' Compares by reference, not by title; -1 means the survey is not in the array.
    ''' </summary>
    Public Function SurveyToSurveyIndex(survey As CubeSurvey) As Integer
        For i = 1 To GetSurveyCount()
            Dim s As CubeSurvey = SurveyByIndex(i)
            If Object.ReferenceEquals(survey, s) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Keeps applying PointStdName.MakeDuplicate until SurveyByName finds no survey with that name.
    ''' Because the comparison ignores case, a name differing only in case also counts as taken.
    ''' </summary>
    Public Function FindUniqueSurveyDuplicateName(Name As String) As String
        Dim stdName As New PointStdName(Name)
        Dim surv As CubeSurvey = SurveyByName(stdName.ToString)
        While Not IsNothing(surv)
            stdName.MakeDuplicate()
            surv = SurveyByName(stdName.ToString)
        End While
        Return stdName.ToString
    End Function
    ''' <summary>
    ''' Titles are compared case-insensitively and the lowest matching index wins; index is set to
    ''' -1 when nothing matches.
    ''' </summary>
    Public Function SurveyByName(Name As String, Optional ByRef index As Integer = -1) As CubeSurvey
        For i = 1 To GetSurveyCount()
            Dim s As CubeSurvey = SurveyByIndex(i)
            If String.Compare(s.Titolo, Name, True) = 0 Then
                index = i
                Return s
            End If
        Next
        index = -1
        Return Nothing
    End Function

    ''' <summary>
    ''' With the default -1 a new ID is reserved from the survey database; any other value is used
    ''' as given. idLibretto is set to the new slot: with two surveys already present, the new one
    ''' goes to slot 3 with idLibretto 3.
    ''' </summary>
    Public Function AddNewSurvey(surveyName As String, Optional useThisUID As Long = -1) As CubeSurvey
        Dim uid As Long
        If useThisUID <> -1 Then
            uid = useThisUID
        Else
            uid = GetSurveysUIDDB.ReserveNextID
        End If
        Dim s As New CubeSurvey(Me, uid)

        s.Titolo = surveyName
        Dim idx As Integer = mSurveys.GetUpperBound(0) + 1
        s.idLibretto = idx

        ReDim Preserve mSurveys(idx)
        mSurveys(idx) = s

        NotifyOfStructureChange()
        Return s
    End Function

    ''' <summary>
    ''' Like AddNewSurvey but sets neither the title nor idLibretto; the caller learns the slot
    ''' through index.
    ''' </summary>
    Public Function AddNewSurveyEx(ByRef index As Integer, Optional useThisUID As Long = -1) As CubeSurvey
        Dim uid As Long
        If useThisUID <> -1 Then
            uid = useThisUID
        Else
            uid = GetSurveysUIDDB.ReserveNextID
        End If
        Dim s As New CubeSurvey(Me, uid)
        index = mSurveys.GetUpperBound(0) + 1
        ReDim Preserve mSurveys(index)
        mSurveys(index) = s

        NotifyOfStructureChange()
        Return s
    End Function
    ''' <summary>
    ''' Disposes the survey, shifts every later survey down one slot and shrinks the array. For
    ''' example, deleting index 2 of 4 moves slots 3 and 4 to 2 and 3, leaving upper bound 3.
    ''' </summary>
    Public Sub DeleteSurveyByIndex(index As Integer)
        ' se sono rimasti record cancella anche quelli
        mSurveys(index).Dispose()
        ' infine compatta
        Dim n As Integer = mSurveys.GetUpperBound(0)
        For i = index + 1 To n
            mSurveys(i - 1) = mSurveys(i)
        Next
        ReDim Preserve mSurveys(n - 1)
        NotifySurveyDeleted()
    End Sub
    ''' <summary>
    ''' Observers are notified before Rimpiazzato is cleared, so they still see the flag set while
    ''' handling ReplaceSurvey.
    ''' </summary>
    Public Sub ReplacedSurvey(survey As CubeSurvey)
        NotifyReplaceSurvey()
        survey.Rimpiazzato = False
    End Sub
    ''' <summary>
    ''' The survey must be in the array; SurveyToSurveyIndex's result, including -1, goes straight
    ''' to DeleteSurveyByIndex.
    ''' </summary>
    Public Sub DeleteThisSurvey(survey As CubeSurvey)
        Dim idx As Integer = SurveyToSurveyIndex(survey)
        DeleteSurveyByIndex(idx)
    End Sub

    ''' <summary>
    ''' Keeps slots 0 to index: with three surveys and index 1, surveys 2 and 3 are disposed and
    ''' only survey 1 remains.
    ''' </summary>
    Public Sub DeleteAllSurveysAfterIndex(index As Integer)
        For i = index + 1 To mSurveys.GetUpperBound(0)
            ' se sono rimasti record cancella anche quelli
            mSurveys(i).Dispose()
            mSurveys(i) = Nothing
        Next
        ReDim Preserve mSurveys(index)
        NotifySurveyDeleted()
    End Sub

    ''' <summary>
    ''' Disposes every survey and returns the array to its single empty slot 0. The UID databases
    ''' are not touched here.
    ''' </summary>
    Public Sub DeleteAll()
        For i = 1 To mSurveys.GetUpperBound(0)
            ' se sono rimasti record cancella anche quelli
            mSurveys(i).Dispose()
            mSurveys(i) = Nothing
        Next
        ReDim mSurveys(0)
        NotifySurveyDeleted()
    End Sub

    ''' <summary>
    ''' When no reference system is passed, the owner's is used. RecalcFinished is sent after the
    ''' single recalculation, and the result is True unconditionally.
    ''' </summary>
    Public Function RecalcSurvey(survey As CubeSurvey, Optional refSys As CubeRefSys = Nothing) As Boolean
        If IsNothing(refSys) Then refSys = mOwner.GetRefSys
        survey.Recalc(refSys)
        NotifyOfRecalcFinished()
        Return True
    End Function
    ''' <summary>
    ''' Every survey is recalculated with the same reference system, and a single RecalcFinished
    ''' notification follows the whole loop.
    ''' </summary>
    Public Function RecalcSurveys(Optional refSys As CubeRefSys = Nothing) As Boolean
        If IsNothing(refSys) Then refSys = mOwner.GetRefSys
        For i = 1 To GetSurveyCount()
            SurveyByIndex(i).Recalc(refSys)
        Next
        NotifyOfRecalcFinished()
        Return True
    End Function

#End Region '  Livello surveys - array

    ''' <summary>
    ''' A plain mean over every baseline whose GetGeogDegAtGround succeeds, so a station with more
    ''' baselines weighs more. For example, two baselines at latitudes 45 and 46 give 45.5. With
    ''' none, both outputs stay 0 and the result is False.
    ''' </summary>
    Public Function GetAverageLatLonDeg(ByRef avgLat As Double, ByRef avgLon As Double) As Boolean
        avgLat = 0
        avgLon = 0
        Dim n As Double = 0
        For i = 1 To Me.GetSurveyCount
            Dim survey As CubeSurvey = Me.SurveyByIndex(i)
            Dim staCnt = survey.GetGPSStationCount
            If staCnt > 0 Then
                For j = 1 To staCnt
                    Dim sta = survey.GPSStationByIndex(j)
                    For k = 1 To sta.GetGPSBaselineCount
                        Dim baseline = sta.GPSBaselineByIndex(k)
                        Dim g As Types.co3g
                        If baseline.GetGeogDegAtGround(g) Then
                            avgLat += g.Lat
                            avgLon += g.Lon
                            n += 1
                        End If
                    Next
                Next
            End If
        Next
        If n > 0 Then
            avgLat /= n
            avgLon /= n
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Passes the average position to rsParams; when no baseline gives a position, rsParams is left
    ''' alone and the result is False.
    ''' </summary>
    Public Function EnableAutoZoneUTMWGS84(rsParams As CubeRefSys.RefSysParams) As Boolean
        Dim na As Double, ne As Double
        If GetAverageLatLonDeg(na, ne) Then
            Return rsParams.EnableAutoZoneUTMWGS84(na, ne, True)
        End If
        Return False
    End Function

#End Region

    ''' <summary>
    ''' The shortcut compares case-sensitively, so names that differ only in case are still renamed.
    ''' The loop walks the whole array, including the empty slot 0, which the Nothing check skips.
    ''' </summary>
    Public Function RenameSurveyElements(oldPtName As String,
                                               newPtName As String) As Integer
        Dim nrRenamed As Integer = 0
        If String.Compare(oldPtName, newPtName, False) = 0 Then Return nrRenamed
        For Each survey In mSurveys
            If IsNothing(survey) Then Continue For
            nrRenamed += survey.RenameSurveyElements(oldPtName, newPtName)
        Next
        Return nrRenamed
    End Function
    ''' <summary>
    ''' An empty name returns 0 without visiting any survey; otherwise the counts returned by the
    ''' surveys are summed.
    ''' </summary>
    Public Function LogicDeleteOfSurveyElementsByPtName(ptName As String) As Integer
        Dim nrDeleted As Integer = 0
        If ptName.Length > 0 Then
            For Each survey In mSurveys
                If IsNothing(survey) Then Continue For
                nrDeleted += survey.LogicDeleteOfSurveyElementsByPtName(ptName)
            Next
        End If
        Return nrDeleted
    End Function

#Region "IDisposable Support"
    ' Per rilevare chiamate ridondanti
    Private disposed As Boolean = False

    ''' <summary>
    ''' This is the flag Dispose checks, so a second call does no further clearing.
    ''' </summary>
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ''' <summary>
    ''' Only sets fields to Nothing; the survey objects in the array are not disposed by this path,
    ''' so any later use of this instance meets Nothing references.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Dispose delle risorse gestite
                mGPSStationsUIDDB = Nothing
                mGPSBaselinesUIDDB = Nothing
                mTPSStationsUIDDB = Nothing
                mTPSMeasuresUIDDB = Nothing
                mOwner = Nothing
                mSurveys = Nothing
                mObservers = Nothing
                mPausedNotifications = Nothing

            End If
        End If
        ' Set even when disposing is False, so a later Dispose(True) no longer clears the fields.
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
    End Sub

#End Region

End Class
