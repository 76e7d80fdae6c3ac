' Keeps the survey points of a document in one ordered list, exposed through 1-based indexes, with
' a lowercase-name dictionary for fast case-insensitive lookup by name. A point with an empty name
' is counted as deleted but stays in the list, so most searches skip deleted points and two
' counts, total and not deleted, are kept apart. Each point also gets a unique ID from a UID
' database; the point calls back through RegisterPoint, UnregisterPoint and HandlePtNameChange to
' keep the dictionary, the ID database and the deleted count in step. Changes are announced to
' registered observers per notification reason, and each reason can be paused and later resumed.
' Further helpers rebuild point coordinates from fieldbook sources, snapshot and restore
' coordinates, fit an affine remapping, clone points between surveys and keep an ordered selection
' list.
Imports Types

Public Class CubePuntiTopo
    Implements IDisposable
    Private mOwner As CubeBaseDocument
    ''' <summary>
    ''' Hands out and tracks point UIDs; -1 is used throughout this class to mean "no UID given or
    ''' registered".
    ''' </summary>
    Private mPuntiTopoUIDDB As CubeUniqueIDDatabase.CubeUIDDB(Of CubePuntoTopo)
    ''' <summary>
    ''' Keys are lowercased names, so lookups ignore case; points with an empty name are never
    ''' stored here. Dictionary.Add throws on a key already present, so two live points may not
    ''' share a name that differs only in case.
    ''' </summary>
    Private mNamesLookupTable As Dictionary(Of String, CubePuntoTopo)
    Private mPoints As List(Of CubePuntoTopo)
    ''' <summary>
    ''' Number of points in mPoints whose name is empty; raised and lowered by RegisterPoint,
    ''' HandlePtNameChange and DeleteAllPointsAfterIndex.
    ''' </summary>
    Private mDeletedCount As Integer
    ''' <summary>
    ''' Selection order, kept apart from each point's Sel flag; filled only through
    ''' AddPTtoSelectionList and RemovePtfromSelectionList.
    ''' </summary>
    Private mLinkedList As LinkedList(Of CubePuntoTopo)
    Private mObservers As List(Of IPuntiTopoObserver)
    ''' <summary>
    ''' One flag per PuntiTopoObsNotifyReason value; while a flag is set, NotifyObservers drops
    ''' notifications for that reason.
    ''' </summary>
    Private mPausedNotifications() As Boolean

    Sub New(owner As CubeBaseDocument)
        mOwner = owner
        mPuntiTopoUIDDB = New CubeUniqueIDDatabase.CubeUIDDB(Of CubePuntoTopo)("TopoPoints", -1L)
        mNamesLookupTable = New Dictionary(Of String, CubePuntoTopo)
        mPoints = New List(Of CubePuntoTopo)(32)
        mDeletedCount = 0
        mLinkedList = New LinkedList(Of CubePuntoTopo)
        mObservers = New List(Of IPuntiTopoObserver)(2)
        ' ReDim takes the upper bound, so the array has Last + 1 slots and can be indexed directly
        ' by any reason value up to Last.
        ReDim mPausedNotifications(CType(PuntiTopoObsNotifyReason.Last, Integer))
    End Sub

    Public ReadOnly Property Owner As CubeBaseDocument
        Get
            Return mOwner
        End Get
    End Property

    Public ReadOnly Property ListOfPoints As List(Of CubePuntoTopo)
        Get
            ' Returns the live list, not a copy, so callers that add or remove through it bypass
            ' the name table, UID database and deleted count.
            Return mPoints
        End Get
    End Property

    Public Function GetCount() As Integer
        Return mPoints.Count
    End Function
    ''' <summary>
    ''' Correct only as long as mDeletedCount is kept in step with the empty-named points by the
    ''' register and rename callbacks.
    ''' </summary>
    Public Function GetNotDeletedCount() As Integer
        Return mPoints.Count - mDeletedCount
    End Function
    Public Function GetDeletedCount() As Integer
        Return mDeletedCount
    End Function
    Public Function PointByIndex(ByVal Index As Integer) As CubePuntoTopo
        ' Index is 1-based; an out-of-range value throws from the list indexer, unlike
        ' PointByIndexNoThrow.
        Return mPoints(Index - 1)
    End Function
    ''' <summary>
    ''' Counts down only over non-deleted points, so Index is the 1-based position among live
    ''' points; an Index of 0 or less, or one past the live count, returns Nothing.
    ''' </summary>
    Public Function PointByIndexSkipDeleted(ByVal Index As Integer) As CubePuntoTopo
        Dim P As CubePuntoTopo
        Dim i As Integer

        For i = 0 To mPoints.Count - 1
            P = mPoints(i)
            If P.IsDeleted = False Then
                Index = Index - 1
                If Index = 0 Then
                    Return P
                End If
            End If
        Next i
        Return Nothing
    End Function
    ''' <summary>
    ''' Turns a 1-based position among live points into a 1-based position in the whole list by
    ''' pushing the target one step further for every deleted point met first. Example: list [A,
    ''' deleted, B] and index 2: i=0 is A and 1 is not 2; i=1 is deleted so index becomes 3; i=2 is
    ''' B and 3 equals 3, so 3 is returned. Returns -1 when there are too few live points.
    ''' </summary>
    Public Function AbsIndexByIndexSkipDeleted(ByVal index As Integer) As Integer
        Dim P As CubePuntoTopo
        Dim i As Integer

        For i = 0 To mPoints.Count - 1
            P = mPoints(i)
            If P.IsDeleted = False Then
                If i + 1 = index Then
                    Return index
                End If
            Else
                index += 1
            End If
        Next i
        Return -1
    End Function
    Public Function PointByIndexNoThrow(ByVal Index As Integer) As CubePuntoTopo
        If (Index < 1 Or Index > mPoints.Count) Then
            Return Nothing
        End If
        Return mPoints(Index - 1)
    End Function

    ''' <summary>
    ''' Called when a point is renamed. Moves the point's dictionary entry from the old lowercase
    ''' key to the new one and adjusts the deleted count when the name goes to or from empty.
    ''' Example: renaming "P1" to "" removes key "p1" and raises the count by one; renaming "" to
    ''' "P2" lowers it by one and adds key "p2".
    ''' </summary>
    Friend Sub HandlePtNameChange(ByVal point As CubePuntoTopo, ByVal oldName As String, ByVal newName As String)

        If oldName <> "" Then
            mNamesLookupTable.Remove(oldName.ToLower())
            If newName = "" Then
                mDeletedCount += 1
            End If
        Else
            If newName <> "" Then
                mDeletedCount -= 1
            End If
        End If
        If newName <> "" Then
            ' Throws if another point already holds this name in any letter case, because
            ' Dictionary.Add rejects duplicate keys.
            mNamesLookupTable.Add(newName.ToLower(), point)
        End If
    End Sub

    Public Function PointByName(ByVal Name As String) As CubePuntoTopo
        Dim foundPt As CubePuntoTopo = Nothing
        ' TryGetValue leaves foundPt as Nothing when the name is absent; a Nothing Name throws at
        ' ToLower.
        mNamesLookupTable.TryGetValue(Name.ToLower(), foundPt)
        Return foundPt
    End Function
    ''' <summary>
    ''' Linear scan over live points, comparing Code with case ignored; the first match in list
    ''' order wins.
    ''' </summary>
    Public Function PointByCode(ByVal Code As String) As CubePuntoTopo
        Dim P As CubePuntoTopo
        For i As Integer = 0 To mPoints.Count - 1
            P = mPoints(i)
            If (P.IsDeleted = False) Then
                If (String.Compare(P.Code, Code, True) = 0) Then
                    Return P
                End If
            End If
        Next i
        Return Nothing
    End Function
    Public Function IndexByName(ByVal Name As String) As Integer
        Dim foundPt As CubePuntoTopo = Nothing
        Dim foundIdx As Integer = -1
        mNamesLookupTable.TryGetValue(Name.ToLower(), foundPt)
        If (Not IsNothing(foundPt)) Then
            ' IndexOf is a linear reference search, so this is O(n) even though the dictionary
            ' lookup is not; the result is 1-based.
            foundIdx = mPoints.IndexOf(foundPt, 0) + 1
        End If
        Return foundIdx
    End Function
    Public Function PointAndIndexByName(ByVal Name As String, ByRef index As Integer) As CubePuntoTopo
        Dim foundPt As CubePuntoTopo = Nothing
        mNamesLookupTable.TryGetValue(Name.ToLower(), foundPt)
        If (IsNothing(foundPt)) Then
            index = -1
        Else
            index = mPoints.IndexOf(foundPt, 0) + 1
        End If
        Return foundPt
    End Function
    ''' <summary>
    ''' Scans the list instead of using the dictionary so that one slot can be left out;
    ''' indexToExclude is 1-based, and 0 or any out-of-range value excludes nothing.
    ''' </summary>
    Public Function PointByNameExcludeOne(ByVal Name As String, indexToExclude As Integer) As CubePuntoTopo
        Dim P As CubePuntoTopo
        For i As Integer = 0 To mPoints.Count - 1
            If Not (i = indexToExclude - 1) Then
                P = mPoints(i)
                If (P.IsDeleted = False) Then
                    If (String.Compare(P.Nome, Name, True) = 0) Then
                        Return P
                    End If
                End If
            End If
        Next i
        Return Nothing
    End Function
    ''' <summary>
    ''' Same search as the index overload but excludes by reference; passing Nothing excludes
    ''' nothing.
    ''' </summary>
    Public Function PointByNameExcludeOne(ByVal Name As String, pointToExclude As CubePuntoTopo) As CubePuntoTopo
        Dim P As CubePuntoTopo
        For i As Integer = 0 To mPoints.Count - 1
            P = mPoints(i)
            If Not (Object.ReferenceEquals(P, pointToExclude)) Then
                If (P.IsDeleted = False) Then
                    If (String.Compare(P.Nome, Name, True) = 0) Then
                        Return P
                    End If
                End If
            End If
        Next i
        Return Nothing
    End Function
    ''' <summary>
    ''' index returns the 1-based position of the match, or -1 when none is found.
    ''' </summary>
    Public Function PointAndIndexByNameExcludeOne(ByVal Name As String, indexToExclude As Integer, ByRef index As Integer) As CubePuntoTopo
        Dim P As CubePuntoTopo
        For i As Integer = 0 To mPoints.Count - 1
            If Not (i = indexToExclude - 1) Then
                P = mPoints(i)
                If (P.IsDeleted = False) Then
                    If (String.Compare(P.Nome, Name, True) = 0) Then
                        index = i + 1
                        Return P
                    End If
                End If
            End If
        Next i
        index = -1
        Return Nothing
    End Function
    ''' <summary>
    ''' Both conditions use non-short-circuit And, so DoesReferenceThisSurvey runs for every live
    ''' point, including those whose name does not match.
    ''' </summary>
    Public Function PointByNameAndReferencedSurvey(ByVal Name As String, survey As CubeSurvey) As CubePuntoTopo
        Dim P As CubePuntoTopo
        For i As Integer = 0 To mPoints.Count - 1
            P = mPoints(i)
            If (P.IsDeleted = False) Then
                If (P.DoesReferenceThisSurvey(survey) And String.Compare(P.Nome, Name, True) = 0) Then
                    Return P
                End If
            End If
        Next i
        Return Nothing
    End Function
    Public Function PointAndIndexByNameAndReferencedSurvey(ByVal Name As String, survey As CubeSurvey, ByRef index As Integer) As CubePuntoTopo
        Dim P As CubePuntoTopo
        For i As Integer = 0 To mPoints.Count - 1
            P = mPoints(i)
            If (P.IsDeleted = False) Then
                If (P.DoesReferenceThisSurvey(survey) And String.Compare(P.Nome, Name, True) = 0) Then
                    index = i + 1
                    Return P
                End If
            End If
        Next i
        index = -1
        Return Nothing
    End Function
    ''' <summary>
    ''' iFrom and iTo are inclusive 1-based bounds, clamped to 1 and to the count; if iFrom ends up
    ''' above iTo the loop does not run and Nothing is returned. Example: 10 points, iFrom 0 and iTo
    ''' 20 searches positions 1 to 10.
    ''' </summary>
    Public Function PointByNameInRange(ByVal iFrom As Integer, ByVal iTo As Integer, ByVal Name As String) As CubePuntoTopo
        Dim P As CubePuntoTopo
        Dim iMax As Integer = mPoints.Count
        If iFrom < 1 Then
            iFrom = 1
        End If
        If iTo > iMax Then
            iTo = iMax
        End If
        For i As Integer = iFrom - 1 To iTo - 1
            P = mPoints(i)
            If (P.IsDeleted = False) Then
                If (String.Compare(P.Nome, Name, True) = 0) Then
                    Return P
                End If
            End If
        Next i
        Return Nothing
    End Function
    ''' <summary>
    ''' Same clamped inclusive range as PointByNameInRange; index returns the 1-based position of
    ''' the match or -1.
    ''' </summary>
    Public Function PointAndIndexByNameInRange(ByVal iFrom As Integer, ByVal iTo As Integer, ByVal Name As String, ByRef index As Integer) As CubePuntoTopo
        Dim P As CubePuntoTopo
        Dim iMax As Integer = mPoints.Count
        If iFrom < 1 Then
            iFrom = 1
        End If
        If iTo > iMax Then
            iTo = iMax
        End If
        For i As Integer = iFrom - 1 To iTo - 1
            P = mPoints(i)
            If (P.IsDeleted = False) Then
                If (String.Compare(P.Nome, Name, True) = 0) Then
                    index = i + 1
                    Return P
                End If
            End If
        Next i
        index = -1
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the dictionary, so only non-empty names can be found.
    ''' </summary>
    Public Function PointExistsByName(ByVal name As String) As Boolean
        Return Not IsNothing(PointByName(name))
    End Function
    Public Function PointExistsByNameExcludeOne(ByVal name As String, indexToExclude As Integer) As Boolean
        Return Not IsNothing(PointByNameExcludeOne(name, indexToExclude))
    End Function
    Public Function PointExistsByNameExcludeOne(ByVal name As String, pointToExclude As CubePuntoTopo) As Boolean
        Return Not IsNothing(PointByNameExcludeOne(name, pointToExclude))
    End Function

    ''' <summary>
    ''' A useThisUID of -1 reserves a fresh ID from the database; any other value is passed to the
    ''' new point as is. The point is appended at the end, and observers get NewAdded unless that
    ''' reason is paused.
    ''' </summary>
    Public Function AddNewPoint(Optional ByVal name As String = Nothing, Optional useThisUID As Long = -1L) As CubePuntoTopo
        Dim UID As Long
        If useThisUID <> -1L Then
            UID = useThisUID
        Else
            UID = mPuntiTopoUIDDB.ReserveNextID()
        End If

        If (IsNothing(name)) Then
            name = ""
        End If
        Dim P As New CubePuntoTopo(Me, name, UID)
        mPoints.Add(P)
        NotifyNewAdded()
        Return P
    End Function

    ''' <summary>
    ''' name is ByRef so the caller receives the name actually used. distinctByDuplicateNumber picks
    ''' PointStdName.MakeDuplicate over MakeNext for deriving the free name.
    ''' </summary>
    Public Function AddNewPointWithUniqueName(ByRef name As String, distinctByDuplicateNumber As Boolean, Optional useThisUID As Long = -1L) As CubePuntoTopo
        If (distinctByDuplicateNumber) Then
            name = FindUniqueDuplicateName(name)
        Else
            name = FindUniqueName(name)
        End If
        NotifyNewAdded()
        Return AddNewPoint(name, useThisUID)
    End Function

    ''' <summary>
    ''' Same as AddNewPoint, but index also returns the new point's 1-based position, which is the
    ''' list count right after the append.
    ''' </summary>
    Public Function AddNewPointEx(ByVal name As String, Optional ByRef index As Integer = 0, Optional useThisUID As Long = -1L) As CubePuntoTopo
        Dim UID As Long
        If useThisUID <> -1L Then
            UID = useThisUID
        Else
            UID = mPuntiTopoUIDDB.ReserveNextID()
        End If

        If (IsNothing(name)) Then
            name = ""
        End If
        Dim P As New CubePuntoTopo(Me, name, UID)
        mPoints.Add(P)
        index = mPoints.Count
        NotifyNewAdded()
        Return P
    End Function
    ''' <summary>
    ''' index is the number of leading points to keep, so positions index+1 to n are released.
    ''' Example: 5 points and index 3 dispose points 4 and 5 and then RemoveRange(3, 2). index must
    ''' be between 0 and the count, since RemoveRange throws on a negative length.
    ''' </summary>
    Public Sub DeleteAllPointsAfterIndex(index As Integer)
        Dim n As Integer = mPoints.Count
        Dim p As CubePuntoTopo
        Dim name As String
        For i As Integer = index + 1 To n
            p = mPoints(i - 1)

            ' The UID is taken from the point and unregistered before Dispose, so the database no
            ' longer refers to a disposed point.
            mPuntiTopoUIDDB.UnregisterByUIDValue(p.ResetUIDValue())

            name = p.Nome
            If name <> "" Then
                mNamesLookupTable.Remove(name.ToLower())
            Else
                ' An empty-named point was counted as deleted, so removing it lowers that count
                ' instead of touching the dictionary.
                mDeletedCount -= 1
            End If

            p.Dispose()
        Next
        mPoints.RemoveRange(index, n - index)
        NotifyDeleted()
    End Sub
    ''' <summary>
    ''' Does not check for duplicates; an observer added twice is notified twice, and RemoveObserver
    ''' removes only one occurrence.
    ''' </summary>
    Public Function AddObserver(ByVal observer As IPuntiTopoObserver) As Boolean
        mObservers.Add(observer)
        Return True
    End Function
    Public Function RemoveObserver(ByVal observer As IPuntiTopoObserver) As Boolean
        Return mObservers.Remove(observer)
    End Function

    Public Function IsNotificationPaused(ByVal reason As PuntiTopoObsNotifyReason) As Boolean
        ' reason is used directly as an array index; values outside First to Last throw
        ' IndexOutOfRangeException.
        Return mPausedNotifications(reason)
    End Function
    Public Sub PauseNotifications(ByVal reason As PuntiTopoObsNotifyReason)
        mPausedNotifications(reason) = True
    End Sub
    ''' <summary>
    ''' Sends one catch-up notification only if the reason was actually paused, however many
    ''' notifications were dropped meanwhile; resuming a reason that was not paused sends nothing.
    ''' </summary>
    Public Sub ResumeNotification(ByVal reason As PuntiTopoObsNotifyReason, _
                                  Optional ByVal SendNotifyObservers As Boolean = True)
        If mPausedNotifications(reason) Then
            mPausedNotifications(reason) = False
            If SendNotifyObservers Then NotifyObservers(reason)
        End If
    End Sub
    ''' <summary>
    ''' Walks every reason value from First to Last, so the enum values in that range are assumed to
    ''' be contiguous.
    ''' </summary>
    Public Sub PauseAllNotifications()
        For reason As PuntiTopoObsNotifyReason = PuntiTopoObsNotifyReason.First To PuntiTopoObsNotifyReason.Last
            PauseNotifications(reason)
        Next
    End Sub
    Public Sub ResumeAllNotifications()
        For reason As PuntiTopoObsNotifyReason = PuntiTopoObsNotifyReason.First To PuntiTopoObsNotifyReason.Last
            ResumeNotification(reason)
        Next
    End Sub
    Public Sub ResumeAllNotifications(ByVal SendNotifyObservers As Boolean)
        For reason As PuntiTopoObsNotifyReason = PuntiTopoObsNotifyReason.First To PuntiTopoObsNotifyReason.Last
            ResumeNotification(reason, SendNotifyObservers)
        Next
    End Sub
    Friend Sub NotifyObservers(ByVal reason As PuntiTopoObsNotifyReason)
        ' Paused reasons are dropped, not queued; ResumeNotification sends at most one
        ' notification in their place.
        If mPausedNotifications(reason) Then Return
        For Each observer As IPuntiTopoObserver In mObservers
            Try
                ' The collection passes itself as both arguments. Exceptions thrown by an observer
                ' are swallowed so that the remaining observers are still notified.
                observer.HandleNotification(Me, Me, reason)
            Catch ex As Exception

            End Try
        Next
    End Sub
    Public Sub NotifyBeginAddingNew()
        ' Sends the reason whose value is First.
        NotifyObservers(PuntiTopoObsNotifyReason.First)
    End Sub
    Public Sub NotifyNewAdded()
        NotifyObservers(PuntiTopoObsNotifyReason.NewAdded)
    End Sub
    Public Sub NotifyEndAddingNew()
        NotifyObservers(PuntiTopoObsNotifyReason.EndAddingNew)
    End Sub
    Public Sub NotifyDeleted()
        NotifyObservers(PuntiTopoObsNotifyReason.Deleted)
    End Sub
    Public Sub NotifyBeginSelection()
        NotifyObservers(PuntiTopoObsNotifyReason.BeginSelection)
    End Sub
    Public Sub NotifySelectionChanged()
        NotifyObservers(PuntiTopoObsNotifyReason.SelectionChanged)
    End Sub
    Public Sub NotifyEndSelection()
        NotifyObservers(PuntiTopoObsNotifyReason.EndSelection)
    End Sub
    Public Sub NotifyBeginChangingProperties()
        NotifyObservers(PuntiTopoObsNotifyReason.BeginChangingProperties)
    End Sub
    Public Sub NotifyPropertiesChanged()
        NotifyObservers(PuntiTopoObsNotifyReason.PropertiesChanged)
    End Sub
    Public Sub NotifyEndChangingProperties()
        NotifyObservers(PuntiTopoObsNotifyReason.EndChangingProperties)
    End Sub
    ''' <summary>
    ''' Deleted points are always cleared whatever doSelect is, so they never stay selected. Only
    ''' the Sel flags change; the selection linked list is left alone. The loop is wrapped in
    ''' BeginSelection and EndSelection notifications.
    ''' </summary>
    Public Sub SelectAllEx(ByVal doSelect As Boolean)
        Dim P As CubePuntoTopo

        NotifyBeginSelection()
        For i As Integer = 0 To mPoints.Count - 1
            P = mPoints(i)
            If P.IsDeleted = False Then
                P.Sel = doSelect
            Else
                P.Sel = False
            End If
        Next i
        NotifyEndSelection()
    End Sub
    Public Sub SelectAll()
        SelectAllEx(True)
    End Sub
    Public Sub UnselectAll()
        SelectAllEx(False)
    End Sub

    ''' <summary>
    ''' Reads the Sel flags of live points, not the selection linked list, so the two can disagree
    ''' if callers update only one of them.
    ''' </summary>
    Public Function IsAnyPointSelected() As Boolean
        Dim Pt As CubePuntoTopo
        For i As Integer = 0 To mPoints.Count - 1
            Pt = mPoints(i)
            If (Pt.IsDeleted = False) Then
                If (Pt.Sel) Then
                    Return True
                End If
            End If
        Next i
        Return False
    End Function
    ''' <summary>
    ''' Returns the head of the ordered selection list, or Nothing when that list is empty.
    ''' </summary>
    Public Function GetFirstSelected() As LinkedListNode(Of CubePuntoTopo)
        Return mLinkedList.First
    End Function
    Public Function GetLastSelected() As LinkedListNode(Of CubePuntoTopo)
        Return mLinkedList.Last
    End Function
    ''' <summary>
    ''' Returns Nothing both at the end of the list and when CurrentNode is Nothing, so a loop can
    ''' start from GetFirstSelected and stop on Nothing.
    ''' </summary>
    Public Function GetNextSelected(ByVal CurrentNode As LinkedListNode(Of CubePuntoTopo)) As LinkedListNode(Of CubePuntoTopo)
        If (Not IsNothing(CurrentNode)) Then
            Return CurrentNode.Next
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Counts Sel flags on live points, like IsAnyPointSelected, not nodes in the selection list.
    ''' </summary>
    Public Function CountSelected() As Integer
        Dim Pt As CubePuntoTopo
        Dim count As Integer = 0

        For i As Integer = 0 To mPoints.Count - 1
            Pt = mPoints(i)
            If (Pt.IsDeleted = False) Then
                If (Pt.Sel) Then
                    count += 1
                End If
            End If
        Next i
        Return count
    End Function
    ''' <summary>
    ''' Looks only at the last slot of the list; if the list is empty or that point is deleted it
    ''' returns "0", and it does not look back for an earlier live point.
    ''' </summary>
    Public Function GetLastPtName() As String
        Dim Pt As CubePuntoTopo

        Dim Count As Integer = mPoints.Count
        If Count > 0 Then
            Pt = mPoints(Count - 1)
            If Pt.IsDeleted = False Then
                GetLastPtName = Pt.Nome
                Exit Function
            End If
        End If
        Return "0"
    End Function
    ''' <summary>
    ''' A soft delete blanks each name and keeps the point objects alive; a hard delete disposes
    ''' them. Either way UIDs are unregistered and the list, deleted count and dictionary are reset
    ''' at the end, so the collection is empty afterwards.
    ''' </summary>
    Public Sub DeleteAll(Optional softDelete As Boolean = True)
        Dim pt As CubePuntoTopo
        For i As Integer = 0 To mPoints.Count - 1
            pt = mPoints(i)
            mPuntiTopoUIDDB.UnregisterByUIDValue(pt.ResetUIDValue())
            If softDelete Then
                pt.Nome = ""
            Else
                pt.Dispose()
            End If
        Next i
        mPoints.Clear()
        mDeletedCount = 0
        mNamesLookupTable.Clear()
        NotifyDeleted()
    End Sub

    ''' <summary>
    ''' Builds a box over live points on visible layers whose position has valid X and Y. Starting
    ''' from all NaNs lets the first Add set the bounds.
    ''' </summary>
    Public Function Get3DLimits() As coRect3d
        Dim rect3d As coRect3d
        rect3d.SetAllNaNs()
        Dim v As co3d
        Dim P As CubePuntoTopo

        Dim layers As CubeLayers = mOwner.GetLayers()

        Dim count As Integer = mPoints.Count
        For i As Integer = 0 To count - 1
            P = mPoints(i)
            If ((P.IsDeleted = False) And layers.IsLayerVisible(P.Layer)) Then
                v = P.Pos
                If (v.IsValidXY) Then
                    rect3d.Add(v)
                End If
            End If
        Next i
        ' When the list has points but the box is still empty after the loop, it is inflated by
        ' 0.1 in X and Y before being returned.
        If (count > 0 And rect3d.IsEmpty) Then
            rect3d.Inflate(0.1, 0.1)
        End If
        Return rect3d
    End Function

    ''' <summary>
    ''' Rebuilds avgPos for every live point without fixed coordinates: each source is looked up by
    ''' UID in the fieldbook according to its type, its current coordinates are written back into
    ''' the point's source slot, and the valid ones are averaged. Always returns True.
    ''' </summary>
    Public Function UpdateCoordsFromFieldbook() As Boolean
        Dim fieldbook As CubeFieldbook = mOwner.GetFieldbook()

        Dim n As Integer, i As Integer
        n = mPoints.Count - 1
        Dim pt As CubePuntoTopo
        Dim coords As co3d
        Dim mycount As Integer
        Dim nsrcs As Integer
        For i = 0 To n
            pt = mPoints(i)
            If ((Not pt.IsDeleted) And (Not pt.HasFixedCoords)) Then
                nsrcs = pt.GetCoordSourcesCount
                ' The sum is reset per point; sources with invalid coordinates are stored in their
                ' slot but left out of both the sum and mycount.
                coords.SetAllZero()
                mycount = 0
                For j As Integer = 0 To nsrcs - 1
                    Dim sourceType As PointCoordSourceType = pt.GetCoordSourceType(j)
                    Dim sourceUID As Long = pt.GetCoordSourceUID(j)
                    Select Case sourceType
                        Case PointCoordSourceType.GPSStation
                            Dim stn As CubeGPSStation = fieldbook.GPSStationByUIDValue(pt.GetCoordSourceUID(j))
                            pt.SetCoordSourceCoords(j, stn.gridCoordsAtGround)
                            If (stn.gridCoordsAtGround.IsValid) Then
                                coords = coords.opAdd(stn.gridCoordsAtGround)
                                mycount += 1
                            End If
                        Case PointCoordSourceType.GPSBaseline
                            Dim bl As CubeGPSBaseline = fieldbook.GPSBaselineByUIDValue(sourceUID)
                            pt.SetCoordSourceCoords(j, bl.gridCoordsAtGround)
                            If (bl.gridCoordsAtGround.IsValid) Then
                                coords = coords.opAdd(bl.gridCoordsAtGround)
                                mycount += 1
                            End If
                        Case PointCoordSourceType.TSStation
                            Dim stn As CubeTPSStation = fieldbook.TPSStationByUIDValue(sourceUID)
                            pt.SetCoordSourceCoords(j, stn.CoordinateStazione)
                            If (stn.CoordinateStazione.IsValid) Then
                                coords = coords.opAdd(stn.CoordinateStazione)
                                mycount += 1
                            End If
                        Case PointCoordSourceType.TSMeasure
                            Dim ms As CubeTPSMeasure = fieldbook.TPSMeasureByUIDValue(sourceUID)
                            pt.SetCoordSourceCoords(j, ms.CoordinatePunto)
                            If (ms.CoordinatePunto.IsValid) Then
                                coords = coords.opAdd(ms.CoordinatePunto)
                                mycount += 1
                            End If
                    End Select
                Next

                ' Divides the sum by the number of valid sources. Example: sources at (10, 20, 5)
                ' and (12, 22, 7) give avgPos (11, 21, 6). With no valid source, avgPos keeps its
                ' previous value.
                If (mycount > 0) Then
                    pt.avgPos = coords.opDiv(mycount)
                End If
            End If
        Next

        NotifyPropertiesChanged()
        Return True
    End Function

    ''' <summary>
    ''' When the name already belongs to puntoToIgnore, the input Name is returned exactly as given.
    ''' Otherwise MakeDuplicate is applied until the dictionary has no point with that name in any
    ''' letter case, and the resulting name is returned.
    ''' </summary>
    Public Function FindUniqueDuplicateName(ByVal Name As String, _
                                            Optional ByVal puntoToIgnore As CubePuntoTopo = Nothing) As String
        Dim name_stdname As New PointStdName(Name)
        Dim found As CubePuntoTopo = PointByName(name_stdname.ToString())
        If (Not IsNothing(puntoToIgnore) AndAlso Object.ReferenceEquals(found, puntoToIgnore)) Then
            Return Name
        End If

        Do While Not IsNothing(found)
            name_stdname.MakeDuplicate()
            found = PointByName(name_stdname.ToString())
        Loop
        Return name_stdname.ToString()
    End Function

    ''' <summary>
    ''' Steps the name with MakeNext until the case-insensitive dictionary lookup finds no point; a
    ''' name already free is returned after its round trip through PointStdName.
    ''' </summary>
    Public Function FindUniqueName(ByVal Name As String) As String
        Dim name_stdname As New PointStdName(Name)

        Do While Not IsNothing(PointByName(name_stdname.ToString()))
            name_stdname.MakeNext()
        Loop
        Return name_stdname.ToString()
    End Function

    ''' <summary>
    ''' Uses the scanning search with Point excluded, so the point's own current name does not count
    ''' as taken.
    ''' </summary>
    Public Function FindUniqueNameForPoint(ByVal Name As String, Point As CubePuntoTopo) As String
        Dim name_stdname As New PointStdName(Name)

        Do While Not IsNothing(PointByNameExcludeOne(name_stdname.ToString(), Point))
            name_stdname.MakeNext()
        Loop
        Return name_stdname.ToString()
    End Function

    Public Function IsPTLayerVisible(ByVal P As CubePuntoTopo) As Boolean
        If (mOwner.GetLayers.IsLayerVisible(P.Layer)) Then Return True
        Return False
    End Function

    Public Sub ResetOriginNewFlags()
        For i As Integer = 0 To mPoints.Count - 1
            mPoints(i).ResetOriginNewFlags()
        Next i
        NotifyPropertiesChanged()
    End Sub

    ''' <summary>
    ''' Renames the fieldbook object that is a coordinate source; each type sets its own name field.
    ''' Unlisted types change nothing and send no notification. The lookup result is used directly,
    ''' so the UID must exist in the fieldbook.
    ''' </summary>
    Public Sub RenamePointCoordSource(srcType As PointCoordSourceType, srcUID As Long, newName As String)
        Dim book As CubeFieldbook = mOwner.GetFieldbook()
        Dim changed As Boolean = False
        Select Case srcType
            Case PointCoordSourceType.GPSStation
                book.GPSStationByUIDValue(srcUID).name = newName
                changed = True
            Case PointCoordSourceType.GPSBaseline
                book.GPSBaselineByUIDValue(srcUID).name = newName
                changed = True
            Case PointCoordSourceType.TSStation
                book.TPSStationByUIDValue(srcUID).NomeStazione = newName
                changed = True
            Case PointCoordSourceType.TSMeasure
                book.TPSMeasureByUIDValue(srcUID).NomePunto = newName
                changed = True
            Case Else
        End Select
        If changed Then NotifyPropertiesChanged()
    End Sub

    ''' <summary>
    ''' Returns Nothing if srcPt has no reference to the survey. The clone is added to srcPt's own
    ''' collection, copies every property except the name, and takes over each coordinate source
    ''' that belongs to the survey, optionally renaming those source objects to newName. The survey
    ''' references are then deleted from srcPt.
    ''' </summary>
    Public Function ClonePointAndTransferReferencesToThisSurvey(srcPt As CubePuntoTopo, survey As CubeSurvey, newName As String, renameSources As Boolean) As CubePuntoTopo
        Dim found As Boolean = srcPt.DoesReferenceThisSurvey(survey)
        If Not found Then
            Return Nothing
        End If

        Dim ownerFieldbook As CubeFieldbook = survey.GetOwner()
        Dim clonedPt As CubePuntoTopo = srcPt.Owner.AddNewPoint(newName)
        clonedPt.copyProperties(srcPt, includeName:=False)

        For i As Integer = 0 To srcPt.GetCoordSourcesCount - 1
            ' Sources are matched by survey reference identity, not by name or UID.
            If Object.ReferenceEquals(srcPt.GetSrcSurvey(i), survey) Then
                found = True
                Dim srcType As PointCoordSourceType = srcPt.GetCoordSourceType(i)
                Dim srcUID As Long = srcPt.GetCoordSourceUID(i)
                Dim srcCoords As co3d = srcPt.GetCoordSourceCoords(i)
                clonedPt.AddCoordSource(False, srcType, srcUID, srcCoords)
                If renameSources Then RenamePointCoordSource(srcType, srcUID, newName)
            End If
        Next
        If found Then srcPt.DeleteReferencesToThisSurvey(survey, True)
        Return clonedPt
    End Function

    ''' <summary>
    ''' Picks the first source whose UID equals originUID, whatever its type, and returns Nothing if
    ''' none matches. The clone copies the source chosen by both srcType and originUID, and srcPt
    ''' keeps its own sources.
    ''' </summary>
    Public Function ClonePointAndTransferOrigin(srcPt As CubePuntoTopo, srcType As PointCoordSourceType, originUID As Long, newName As String) As CubePuntoTopo
        Dim foundIndex As Integer = -1
        Dim n As Integer = srcPt.GetCoordSourcesCount
        For i As Integer = 0 To n - 1
            If srcPt.GetCoordSourceUID(i) = originUID Then
                foundIndex = i
                Exit For
            End If
        Next

        If foundIndex < 0 Then
            Return Nothing
        End If

        Dim clonedPt As CubePuntoTopo = srcPt.Owner.AddNewPoint(newName)
        clonedPt.copyProperties(srcPt, includeName:=False)

        clonedPt.CopyCoordSourceByUIDFromOtherPt(srcPt, srcType, originUID)
        Return clonedPt
    End Function

    ''' <summary>
    ''' The clone goes into srcPt's collection, which is not necessarily this one, and keeps only
    ''' the properties that copyProperties copies.
    ''' </summary>
    Public Function ClonePoint(srcPt As CubePuntoTopo, newName As String) As CubePuntoTopo
        Dim clonedPt As CubePuntoTopo = srcPt.Owner.AddNewPoint(newName)
        clonedPt.copyProperties(srcPt, includeName:=False)
        Return clonedPt
    End Function


    Friend Sub RegisterPoint(ByVal childPt As CubePuntoTopo)
        ' The database may hand back an ID different from the one the point carried, so the
        ' point's UID is overwritten with the registered ID. An empty name is counted as deleted
        ' instead of being added to the dictionary.
        childPt.SetUIDValue(mPuntiTopoUIDDB.RegisterObj(childPt, childPt.GetUIDValue()).id)
        Dim n As String = childPt.Nome
        If n <> "" Then
            mNamesLookupTable.Add(n.ToLower(), childPt)
        Else
            mDeletedCount += 1
        End If
    End Sub
    ''' <summary>
    ''' ResetUIDValue returns the old UID; -1 means the point was never registered, so the database
    ''' is left alone.
    ''' </summary>
    Friend Sub UnregisterPoint(ByVal childPt As CubePuntoTopo)
        Dim uid As Long = childPt.ResetUIDValue()
        Dim n As String = childPt.Nome
        If uid <> -1L Then
            mPuntiTopoUIDDB.UnregisterByUIDValue(uid)
        End If
        If n <> "" Then
            mNamesLookupTable.Remove(n.ToLower())
        End If
    End Sub

    ''' <summary>
    ''' Runs over every point, deleted ones included, so no point keeps a link to the removed source
    ''' object.
    ''' </summary>
    Friend Sub UnlinkPointsFromThisSourceObject(uidType As CubeUIDTypeEnum, uid As Long)
        For i As Integer = 0 To mPoints.Count - 1
            mPoints(i).UnlinkFromCoordSourceByUIDOfSrcObj(uidType, uid)
        Next
    End Sub

    Public Sub InvalidateSavedCoords()
        For i As Integer = 0 To mPoints.Count - 1
            Dim pt As CubePuntoTopo = mPoints(i)
            If Not pt.IsDeleted Then pt.InvalidateSavedCoords()
        Next
    End Sub
    ''' <summary>
    ''' Without a survey every live point saves its coordinates; with a survey only live points
    ''' referencing it save, and the survey is passed on to the point.
    ''' </summary>
    Public Sub SaveCurrentCoords(Optional survey As CubeSurvey = Nothing)
        If IsNothing(survey) Then
            For i As Integer = 0 To mPoints.Count - 1
                Dim pt As CubePuntoTopo = mPoints(i)
                If Not pt.IsDeleted Then pt.SaveCurrentCoords()
            Next
        Else
            For i As Integer = 0 To mPoints.Count - 1
                Dim pt As CubePuntoTopo = mPoints(i)
                If Not pt.IsDeleted Then
                    If pt.DoesReferenceThisSurvey(survey) Then
                        pt.SaveCurrentCoords(survey)
                    End If
                End If
            Next
        End If
    End Sub
    Public Sub RestoreCoords()
        For i As Integer = 0 To mPoints.Count - 1
            Dim pt As CubePuntoTopo = mPoints(i)
            If Not pt.IsDeleted Then pt.RestoreCoords()
        Next
    End Sub

    ''' <summary>
    ''' Finds the first live point whose saved coordinates lie within 0.001 of currCoords (squared
    ''' distance below 1e-6) and returns that point's current position in newCoords. Example: a
    ''' distance of 0.0005 gives 2.5e-7 and matches. newCoords is not written when nothing matches
    ''' and False is returned.
    ''' </summary>
    Public Function MapCurrToNewCoords(ByVal currCoords As co3d, ByRef newCoords As co3d) As Boolean
        For Each pt As CubePuntoTopo In mPoints
            If Not pt.IsDeleted Then
                Dim savedCoords As co3d = pt.SavedCoords
                If savedCoords.IsValid Then
                    If savedCoords.Dist3DSquared(currCoords) < 0.000001 Then
                        newCoords = pt.Pos
                        Return True
                    End If
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Pairs each live point's saved coordinates (source) with its averaged position (target) in
    ''' 2D, leaving out GPS-station points, and fits an affine remapping to the pairs. Returns
    ''' Nothing whenever the solver does not report Success.
    ''' </summary>
    Public Function TryCalcAffineRemapping() As CubeAffineRemapping
        Dim solver As New CubeAffineRemappingSolver()
        Dim pts As List(Of CubePuntoTopo) = Me.ListOfPoints

        For i As Integer = 0 To pts.Count - 1
            Dim pt As CubePuntoTopo = pts(i)
            If Not pt.IsDeleted AndAlso Not pt.IsGPSStationPoint Then

                Dim ptCouple As New CubeAffineRemappingSolver.PointCouple

                ' SavedCoords must have been filled by SaveCurrentCoords beforehand, or the source
                ' side of the pair holds whatever the point last saved.
                ptCouple.dstCoords = pt.avgPos.as_co2d
                ptCouple.srcCoords = pt.SavedCoords.as_co2d

                solver.Add(ptCouple, False)
            End If
        Next

        Dim result As CubeAffineRemappingSolver.SolveResult = solver.Solve()
        If (result <> CubeAffineRemappingSolver.SolveResult.Success) Then
            Return Nothing
        End If

        Return New CubeAffineRemapping(solver.GetSolutionParameters())
    End Function

    ''' <summary>
    ''' Same fit as TryCalcAffineRemapping but over pairs supplied by the caller, added with True
    ''' instead of False as the second argument.
    ''' </summary>
    Public Function TryCalcAffineRemappingForThesePoints(ptCouples As List(Of CubeAffineRemappingSolver.PointCouple)) As CubeAffineRemapping
        Dim solver As New CubeAffineRemappingSolver()

        For i As Integer = 0 To ptCouples.Count - 1
            Dim ptCouple As CubeAffineRemappingSolver.PointCouple = ptCouples(i)
            solver.Add(ptCouple, True)
        Next

        Dim result As CubeAffineRemappingSolver.SolveResult = solver.Solve()
        If (result <> CubeAffineRemappingSolver.SolveResult.Success) Then
            Return Nothing
        End If

        Return New CubeAffineRemapping(solver.GetSolutionParameters())
    End Function

    ''' <summary>
    ''' Scans backwards so the highest-indexed live point is found first; returns Nothing when every
    ''' point is deleted or the list is empty.
    ''' </summary>
    Public Function GetLastNotDeleted() As CubePuntoTopo
        For i As Integer = mPoints.Count - 1 To 0 Step -1
            Dim pt As CubePuntoTopo = mPoints(i)
            If (Not pt.IsDeleted) Then
                Return pt
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Appends at the tail, so the selection list keeps the order in which points were added; the
    ''' returned node is what RemovePtfromSelectionList needs later.
    ''' </summary>
    Public Function AddPTtoSelectionList(ByVal P As CubePuntoTopo) As LinkedListNode(Of CubePuntoTopo)
        Dim node As New LinkedListNode(Of CubePuntoTopo)(P)
        mLinkedList.AddLast(node)
        Return node
    End Function
    Public Sub RemovePtfromSelectionList(ByVal Node As LinkedListNode(Of CubePuntoTopo))
        mLinkedList.Remove(Node)
    End Sub

    ''' <summary>
    ''' Holds a value that callers only pass back to RestoreSourcesFromBlackBox; ref contains a List
    ''' of per-point boxes.
    ''' </summary>
    Public Class SourcesBlackBox
        Public ref As Object
    End Class

    ''' <summary>
    ''' Captures coordinate-source state for live points only, so deleted points are not touched on
    ''' restore.
    ''' </summary>
    Public Function GetSourcesBlackBox() As SourcesBlackBox
        Dim list As New List(Of CubePuntoTopo.SourcesBlackBox)(GetCount())
        For Each pt As CubePuntoTopo In mPoints
            If Not pt.IsDeleted Then
                list.Add(pt.GetSourcesBlackBox())
            End If
        Next

        Dim box As New SourcesBlackBox
        box.ref = list
        Return box
    End Function
    Public Sub RestoreSourcesFromBlackBox(box As SourcesBlackBox)
        ' ref must be the list built by GetSourcesBlackBox; each per-point box carries its own
        ' point, so the restore does not depend on list positions.
        Dim list As List(Of CubePuntoTopo.SourcesBlackBox) = box.ref
        For Each b As CubePuntoTopo.SourcesBlackBox In list
            b.point.RestoreSourcesFromBlackBox(b)
        Next
    End Sub

    ''' <summary>
    ''' Pairs a point with its average grid coordinates at ground computed for one survey.
    ''' </summary>
    Public Structure PointCoordsBySpecificSurvey
        Public point As CubePuntoTopo
        Public coords As co3d
    End Structure
    ''' <summary>
    ''' Walks the list backwards. Each live point that references the survey has its average
    ''' coordinates for that survey read first and then its references deleted, because the
    ''' coordinates cannot be computed once the references are gone. With includePtsOfTSStations,
    ''' live points without references but named like a TPS station in the survey are listed too,
    ''' keep their references, and appear once per name in any letter case.
    ''' </summary>
    Public Function DeletePointReferencesToThisSurvey(survey As CubeSurvey,
                                                      includePtsOfTSStations As Boolean) As List(Of PointCoordsBySpecificSurvey)
        Dim list As New List(Of PointCoordsBySpecificSurvey)

        For i As Integer = mPoints.Count - 1 To 0 Step -1
            Dim pt As CubePuntoTopo = mPoints(i)
            If Not pt.IsDeleted Then
                If pt.DoesReferenceThisSurvey(survey) Then
                    Dim bySurv As New PointCoordsBySpecificSurvey
                    bySurv.point = pt
                    pt.GetAverageGridCoordsAtGroundEx(survey, bySurv.coords, False)
                    pt.DeleteReferencesToThisSurvey(survey, True)
                    list.Add(bySurv)
                ElseIf includePtsOfTSStations Then
                    Dim firstIndex, nextIndex As Integer
                    Dim stn As CubeTPSStation

                    firstIndex = 0
                    stn = survey.FindNextTPSStationByName(pt.Nome, firstIndex)
                    ' firstIndex is written by FindNextTPSStationByName; a value above 0 together
                    ' with a station means a name match was found.
                    If firstIndex > 0 And Not IsNothing(stn) Then
                        Dim alreadyThere As Boolean = False
                        For Each item As PointCoordsBySpecificSurvey In list
                            If String.Compare(item.point.Nome, pt.Nome, True) = 0 Then
                                alreadyThere = True
                                Exit For
                            End If
                        Next
                        If Not alreadyThere Then
                            Dim bySurv As New PointCoordsBySpecificSurvey
                            bySurv.point = pt
                            pt.GetAverageGridCoordsAtGroundEx(survey, bySurv.coords, False)
                            list.Add(bySurv)
                        End If
                    End If
                End If
            End If
        Next

        Return list
    End Function

    ''' <summary>
    ''' Copies HasFixedCoords into BeforeClearHadFixedCoord for each live point, so the state can be
    ''' checked after fixed coordinates are cleared.
    ''' </summary>
    Public Sub SavePreviusStatusOfPts()
        For i As Integer = 0 To mPoints.Count - 1
            Dim pt As CubePuntoTopo = mPoints(i)
            If Not pt.IsDeleted Then
                If pt.HasFixedCoords Then
                    pt.BeforeClearHadFixedCoord = True
                Else
                    pt.BeforeClearHadFixedCoord = False
                End If
            End If
        Next
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    Function IsDisposed() As Boolean
        Return disposedValue
    End Function

    ''' <summary>
    ''' A managed dispose first hard-deletes every point, disposing them and unregistering their
    ''' UIDs, then releases the lists and owner. Calls made afterwards that touch the point list
    ''' fail because it is Nothing. disposedValue is set even when disposing is False.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.DeleteAll(softDelete:=False)
                mPuntiTopoUIDDB = Nothing
                mPoints = Nothing
                mOwner = Nothing
                mObservers = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
    End Sub
#End Region
End Class
