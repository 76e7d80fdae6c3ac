' Models one survey point: its label and symbol attributes, a list of coordinate sources, and a
' cached average position in avgPos. Each source is either a fixed coordinate or a reference by
' UID to a GPS station, GPS baseline, total-station station or total-station measure in the
' fieldbook reached through mOwner.Owner. Changes to the source list only set mOriginChanged. The
' next Pos read then rebuilds avgPos through UpdateAvgCoordsFromOrigins and
' GetAverageGridCoordsAtGroundEx, where a fixed source overrides every measured one. The owning
' CubePuntiTopo is told about registration, renames, attribute edits and selection changes. The
' undo-stream writer and reader must keep exactly the same field order.
Imports Types

''' <summary>
''' A point registers itself with its owner when constructed and unregisters on Dispose(True), so
''' the owner's lifetime must cover the point's.
''' </summary>
Public Class CubePuntoTopo : Implements IDisposable

    ''' <summary>
    ''' Owning point collection. Its own Owner supplies the fieldbook, the active layer and the
    ''' loading state used throughout this class.
    ''' </summary>
    Public mOwner As CubePuntiTopo
    ''' <summary>
    ''' Unique id of the point. ResetUIDValue sets it to -1, and SetUIDValue and ResetUIDValue both
    ''' return the value they replace.
    ''' </summary>
    Public mUIDValue As Long
    ''' <summary>
    ''' An empty value marks the point as deleted (see IsDeleted). Renames must go through Nome so
    ''' that the owner's name handling and the linked fieldbook names stay in step.
    ''' </summary>
    Protected mName As String
    Public Tipo As PuntoTopoTypeEnum 'Tipo del punto

    ''' <summary>
    ''' Cached average of the coordinate sources. It is current only while mOriginChanged is False;
    ''' read it through Pos so that it is refreshed when stale.
    ''' </summary>
    Public avgPos As co3d 'Posizione (media) del punto

    Private mDescrizione As String 'Descrizione sintetica del punto
    Private mCode As String 'Codice associato al punto, utilizzato per l'interfacciamento con il GIS

    Public Risorsa As String 'Mappa o foto relativa al punto
    Public NomeFont As String 'Tipo carattere dell'etichetta
    Public HFont As Single 'Dimensione base del carattere, in metri a scala 1 per semplificare lo scaling
    ''' <summary>
    ''' Label offsets. The constructor derives their defaults from DimSimb and HFont.
    ''' </summary>
    Public OffsetX As Single
    Public OffsetY As Single
    Public ColoreTxt As Short
    Public ColoreSimb As Short
    Public DimSimb As Single
    Public RotSimb As Single
    Public Simbolo As Short
    Public Layer As Short
    ''' <summary>
    ''' sqmE and sqmN are also exposed as sqmX and sqmY, which have no storage of their own. All
    ''' three values travel in the undo stream.
    ''' </summary>
    Public sqmE As Single
    Public sqmN As Single
    Public sqmZ As Single
    ''' <summary>
    ''' Nomi usati dal programma per sqmE e sqmN.
    ''' </summary>
    Public Property sqmX As Single
        Get
            Return sqmE
        End Get
        Set(value As Single)
            sqmE = value
        End Set
    End Property
    Public Property sqmY As Single
        Get
            Return sqmN
        End Get
        Set(value As Single)
            sqmN = value
        End Set
    End Property
    Public idLibretto As Short 'libretto, stazione e punto da cui il punto è stato letto (0 = nessuno)
    Public idStaz As Short
    Public idPoint As Short
    ''' <summary>
    ''' Node of this point in the owner's selection list. Nothing means not selected. Keeping the
    ''' node lets deselection remove this exact entry.
    ''' </summary>
    Private SelNode As LinkedListNode(Of CubePuntoTopo)
    Public Etichetta As String
    ''' <summary>
    ''' The constructor allocates one element. The array is written to and read from the undo stream
    ''' only when Simbolo is greater than 100.
    ''' </summary>
    Public VertSimb() As PointF 'Vertici nel caso di punto caratterizzato vettorialmente

    Public Overrides Function ToString() As String
        Return mName
    End Function
    ''' <summary>
    ''' mOriginChanged starts True with an empty source list. The first Pos read therefore goes
    ''' through the recalculation, which keeps the existing avgPos when there are no sources.
    ''' </summary>
    Public Sub New(owner As CubePuntiTopo, name As String, uidValue As Long)
        mOwner = owner
        mUIDValue = uidValue

        ' A Nothing name is stored as an empty string. Note that an empty name is what IsDeleted
        ' reports as a deleted point.
        mName = If(IsNothing(name), "", name)
        mDescrizione = ""
        mCode = ""
        Risorsa = ""
        NomeFont = ""
        Etichetta = ""
        ' A one-element array, so that copyProperties and the undo writer can call
        ' GetUpperBound(0) without a Nothing check.
        ReDim VertSimb(0)

        mOriginList = New List(Of PointCoordSource)(1)

        mOriginChanged = True

        ' The point is registered before the default attributes below are assigned. Dispose(True)
        ' is the counterpart that unregisters it.
        mOwner.RegisterPoint(Me)

        ' NaN marks "no saved position" until one of the SaveCurrentCoords overloads stores one.
        mSavedCoords.SetAllNaNs()

        'Set attributi a default
        ColoreSimb = 7
        ColoreTxt = 7
        DimSimb = 2
        RotSimb = 0
        HFont = 4
        NomeFont = "Arial"
        ' With the defaults DimSimb = 2 and HFont = 4, OffsetX = 2 / 2 * 1.1 = 1.1 and OffsetY = 4
        ' / 6 ≈ 0.667. The label therefore starts just past half the symbol size.
        OffsetX = DimSimb / 2 * 1.1F
        OffsetY = HFont / 6
        Simbolo = 1
        ' New points go on whatever layer the document reports as active at creation time.
        Layer = mOwner.Owner.GetActiveLayerIndex()

        sqmE = 0
        sqmN = 0
        sqmZ = 0
    End Sub

    Public ReadOnly Property Owner As CubePuntiTopo
        Get
            Owner = mOwner
        End Get
    End Property

    Public Property Nome As String
        Get
            Nome = mName
        End Get
        Set(value As String)
            ' The comparison is case-sensitive, so a case-only rename still runs the whole
            ' sequence. The owner is called while mName still holds the old name, so it receives
            ' both the old and the new value.
            If String.Compare(value, mName) <> 0 Then
                'The name has changed
                'Important: must use String.compare to check for equality or otherwise string index checks will fail

                mOwner.HandlePtNameChange(Me, mName, value)

                ' The name is stored before RenameLinkedCoordOrigins runs, because that method
                ' copies mName into every referenced fieldbook object.
                mName = value

                'Update the names of the coordinate origins linked to this point
                RenameLinkedCoordOrigins()

                'Notify the change in the properties of this point (in the sense of attributes, not spatial coordinates)
                Owner.NotifyPropertiesChanged()
            End If
        End Set
    End Property

    Public Property Descrizione As String
        Get
            Descrizione = mDescrizione
        End Get
        Set(value As String)
            ' Owner notification happens on every assignment, even when the value does not change.
            mDescrizione = value
            Owner.NotifyPropertiesChanged()
        End Set
    End Property

    Public Property Code As String
        Get
            Code = mCode
        End Get
        Set(value As String)
            ' Like Descrizione, the owner is notified on every assignment, with no equality check.
            mCode = value
            Owner.NotifyPropertiesChanged()
        End Set
    End Property


    ''' <summary>
    ''' Posizione del punto. Assegnarla equivale a dare al punto coordinate fisse (AddFixedCoords).
    ''' </summary>
    Public Property Pos As co3d
        Set(value As co3d)
            ' Assigning Pos creates or overwrites the single fixed source at index 0 with isNew =
            ' False. It also sets avgPos directly, so the value reads back unchanged.
            AddFixedCoords(False, value)
        End Set
        Get
            ' While the document is loading, the stored avgPos is returned as is and the fieldbook
            ' is not consulted, even if the sources have changed.
            If Not mOwner.Owner.IsLoading() Then
                ' A recalculation happens only when the source list or its coordinates changed
                ' since the last successful average. If it fails, the flag stays set and the next
                ' read tries again.
                If mOriginChanged = True Then
                    'Recalculate average coordinates from the origins list, if the latter has changed
                    UpdateAvgCoordsFromOrigins()
                End If
            End If

            Pos = avgPos
        End Get
    End Property
    Public ReadOnly Property SavedCoords As co3d
        Get
            SavedCoords = mSavedCoords
        End Get
    End Property

    Public Property Sel As Boolean
        Get
            ' Selection state is derived from SelNode alone, with no separate flag.
            Sel = Not IsNothing(SelNode)
        End Get
        Set(ByVal value As Boolean)
            ' Both branches act only on a real state change. Setting the same value twice adds no
            ' duplicate list entry and sends no second notification.
            If value Then
                'Req[ must be selected
                If IsNothing(SelNode) Then
                    SelNode = mOwner.AddPTtoSelectionList(Me)
                    mOwner.NotifySelectionChanged()
                End If
            Else
                'Req[ must be deselected
                If Not IsNothing(SelNode) Then
                    mOwner.RemovePtfromSelectionList(SelNode)
                    SelNode = Nothing
                    mOwner.NotifySelectionChanged()
                End If
            End If
        End Set
    End Property

    Public Property BeforeClearHadFixedCoord As Boolean



    Public Function GetUIDValue() As Long
        GetUIDValue = mUIDValue
    End Function

    ''' <summary>
    ''' Returns the previous UID, so a caller can swap ids and restore them later.
    ''' </summary>
    Friend Function SetUIDValue(uidValue As Long) As Long
        SetUIDValue = mUIDValue
        mUIDValue = uidValue
    End Function

    ''' <summary>
    ''' Returns the previous UID and leaves -1 in its place.
    ''' </summary>
    Public Function ResetUIDValue() As Long
        ResetUIDValue = mUIDValue
        mUIDValue = -1
    End Function

    Public Function CoordSourceListHasChanged() As Boolean
        CoordSourceListHasChanged = mOriginChanged
    End Function

    ''' <summary>
    ''' The changed flag is set only when something was actually removed. Clearing an empty list
    ''' leaves a current average untouched.
    ''' </summary>
    Public Sub ClearCoordSources()
        If mOriginList.Count > 0 Then
            mOriginList.Clear()
            mOriginChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Each item is copied out, edited and stored back. Editing PointCoordSource in place through
    ''' Item would only change a copy, because it is used here as a value type.
    ''' </summary>
    Public Sub ResetOriginNewFlags()
        Dim i As Integer

        Dim src As PointCoordSource

        For i = 0 To mOriginList.Count - 1
            src = mOriginList.Item(i)
            src.isNew = False
            mOriginList.Item(i) = src
        Next i
    End Sub

    ''' <summary>
    ''' An empty list returns False. For example, [new GPS station, new TS measure] gives True,
    ''' while [new, not new] gives False at the second item.
    ''' </summary>
    Public Function AllOriginsHaveNewFlagSet() As Boolean
        Dim tot = mOriginList.Count
        If tot = 0 Then Return False 'Obviously false in this case

        For i As Integer = 0 To tot - 1
            If Not mOriginList.Item(i).isNew Then
                Return False
            End If
        Next

        Return True
    End Function

    Public Function HasAnyCoordSources() As Boolean
        HasAnyCoordSources = (mOriginList.Count > 0)
    End Function

    Public Function GetCoordSourcesCount() As Integer
        GetCoordSourcesCount = mOriginList.Count
    End Function

    ''' <summary>
    ''' Copies Info onto every fieldbook object this point references. Fixed sources fall through
    ''' the Select and are left alone. The UID is interpreted according to each source's type.
    ''' </summary>
    Public Sub UpdateOriginsInfoFollowingPT(Info As String)
        Dim i As Integer
        Dim uid As Long
        Dim dbf As CubeFieldbook

        For i = 0 To mOriginList.Count - 1
            dbf = mOwner.Owner.GetFieldbook
            uid = mOriginList.Item(i).uidOfSourceObj

            With mOriginList.Item(i)
                Select Case .srcType
                    Case PointCoordSourceType.GPSStation
                        dbf.GPSStationByUIDValue(uid).info = Info

                    Case PointCoordSourceType.GPSBaseline
                        dbf.GPSBaselineByUIDValue(uid).info = Info

                    Case PointCoordSourceType.TSStation
                        dbf.TPSStationByUIDValue(uid).InfoStazione = Info

                    Case PointCoordSourceType.TSMeasure
                        dbf.TPSMeasureByUIDValue(uid).InfoPunto = Info

                End Select
            End With
        Next i


    End Sub

    ''' <summary>
    ''' This accessor and the four below index the list directly. An index outside 0 to
    ''' GetCoordSourcesCount() - 1 throws from List(Of T) rather than returning a default.
    ''' </summary>
    Public Function GetCoordSource(srcIndex As Integer) As PointCoordSource
        GetCoordSource = mOriginList.Item(srcIndex)
    End Function

    Public Function GetCoordSourceType(srcIndex As Integer) As PointCoordSourceType
        GetCoordSourceType = mOriginList.Item(srcIndex).srcType
    End Function

    Public Function GetCoordSourceUID(srcIndex As Integer) As Long
        GetCoordSourceUID = mOriginList.Item(srcIndex).uidOfSourceObj
    End Function

    Public Function GetCoordSourceCoords(srcIndex As Integer) As co3d
        GetCoordSourceCoords = mOriginList.Item(srcIndex).coords
    End Function

    Public Function GetCoordSourceIsNewFlag(srcIndex As Integer) As Boolean
        GetCoordSourceIsNewFlag = mOriginList.Item(srcIndex).isNew
    End Function

    ''' <summary>
    ''' The stored coordinates take part in the average only for FixedPoint sources. For the other
    ''' types, GetAverageGridCoordsAtGroundEx reads the coordinates from the fieldbook object
    ''' instead.
    ''' </summary>
    Public Sub SetCoordSourceCoords(srcIndex As Integer, ByRef coords As co3d)
        Dim src As PointCoordSource

        src = mOriginList.Item(srcIndex)
        src.coords = coords

        mOriginList.Item(srcIndex) = src

        mOriginChanged = True
    End Sub

    ''' <summary>
    ''' Makes the next Pos read recompute from the sources. Use it when the referenced fieldbook
    ''' objects changed but this point's list did not.
    ''' </summary>
    Public Sub ForceRecalcOfAvgCoordsFromSources()
        mOriginChanged = True
    End Sub

    ''' <summary>
    ''' Upserts a fieldbook-backed source keyed by the pair (srcType, uid). For example, with
    ''' [Fixed, TSMeasure 12], adding GPSStation 7 returns 2, and adding TSMeasure 12 again
    ''' overwrites index 1 and returns 1. FixedPoint has no coordinates in this overload, so nothing
    ''' is added and -1 is returned.
    ''' </summary>
    Public Function AddCoordSource(isNew As Boolean, srcType As PointCoordSourceType, uidOfSrcObj As Long) As Integer
        Dim retValue As Integer
        Dim ps As PointCoordSource

        If srcType = PointCoordSourceType.FixedPoint Then
            'Coordinates are ungiven
            AddCoordSource = -1 'No index returned
        Else

            'We look for an existing PointCoordSource of the same type and UID, if we find it we update it, otherwise we create it anew
            'We do NOT look for a PointCoordSource with the same type and UID but with coordinates not coincident with the new one, if we
            'find one then we get an exception since it should not happen. It could only happen when updating an already collected survey.
            'To avoid errors, THE CALLER SHOULD ALWAYS CLEAR ALL SOURCES PRIOR TO ADDITION OF NEW COORDINATES ON REFRESH, when fully and
            'carefully considering the fact that measures of type other than spatial cannot be recalculated, so special care should be
            'given to data on them.

            'Note that the fixed coordinates source type, if present, should ALWAYS be the first, and more importantly, it should happen
            'that only another type should occur: this is checked when adding or modifying coordinate sources.

            retValue = CoordSourceByUIDOfSrcObj(srcType, uidOfSrcObj, ps)

            ps.srcType = srcType
            ps.uidOfSourceObj = uidOfSrcObj
            ' Stored coordinates are set to NaN because the average reads these source types from
            ' the fieldbook, not from this field.
            ps.coords.SetAllNaNs()
            ps.isNew = isNew

            If retValue >= 0 Then
                'Update the existing point coord source
                mOriginList.Item(retValue) = ps

            Else
                'Add the new point coord source to the list
                mOriginList.Add(ps)
                retValue = mOriginList.Count - 1

            End If
            mOriginChanged = True
            AddCoordSource = retValue 'Return index of the new point coord source
        End If

    End Function

    ''' <summary>
    ''' Same upsert as the overload above, but it keeps the supplied coordinates. For FixedPoint it
    ''' delegates to AddFixedCoords, which always returns 0, so the fixed source ends up at index 0.
    ''' </summary>
    Public Function AddCoordSource(isNew As Boolean, srcType As PointCoordSourceType, uidOfSrcObj As Long, ByRef coords As co3d) As Integer
        Dim retValue As Integer
        Dim ps As PointCoordSource

        If srcType = PointCoordSourceType.FixedPoint Then
            'Coordinates are ungiven
            AddCoordSource = AddFixedCoords(isNew, coords) 'Return index of the new point coord source
        Else

            'We look for an existing PointCoordSource of the same type and UID, if we find it we update it, otherwise we create it anew
            'We do NOT look for a PointCoordSource with the same type and UID but with coordinates not coincident with the new one, if we
            'find one then we get an exception since it should not happen. It could only happen when updating an already collected survey.
            'To avoid errors, THE CALLER SHOULD ALWAYS CLEAR ALL SOURCES PRIOR TO ADDITION OF NEW COORDINATES ON REFRESH, when fully and
            'carefully considering the fact that measures of type other than spatial cannot be recalculated, so special care should be
            'given to data on them.

            retValue = CoordSourceByUIDOfSrcObj(srcType, uidOfSrcObj, ps)

            ps.srcType = srcType
            ps.uidOfSourceObj = uidOfSrcObj
            ps.coords = coords
            ps.isNew = isNew

            If retValue >= 0 Then
                'Update the existing point coord source
                mOriginList.Item(retValue) = ps

            Else
                'Add the new point coord source to the list
                mOriginList.Add(ps)
                retValue = mOriginList.Count - 1

            End If
            mOriginChanged = True
            AddCoordSource = retValue 'Return index of the new point coord source
        End If

    End Function

    ''' <summary>
    ''' Scans the whole list, so a fixed source is found even when it is not at index 0.
    ''' </summary>
    Public Function HasFixedCoords() As Boolean
        Dim i As Integer

        For i = 0 To mOriginList.Count - 1
            If mOriginList.Item(i).srcType = PointCoordSourceType.FixedPoint Then
                HasFixedCoords = True
                Exit Function
            End If
        Next
        HasFixedCoords = False
    End Function

    ''' <summary>
    ''' True for either GPS source type. By contrast, IsGPSStationPoint accepts stations only.
    ''' </summary>
    Public Function HasGPSOrigin() As Boolean
        Dim i As Integer

        For i = 0 To mOriginList.Count - 1
            If mOriginList.Item(i).srcType = PointCoordSourceType.GPSStation _
                    Or mOriginList.Item(i).srcType = PointCoordSourceType.GPSBaseline Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True only for a list holding exactly one source that is fixed. For example, [Fixed] gives
    ''' True, while [Fixed, GPSStation] and an empty list give False.
    ''' </summary>
    Public Function HasONLYFixedCoords() As Boolean
        If mOriginList.Count = 1 Then
            If mOriginList.Item(0).srcType = PointCoordSourceType.FixedPoint Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only the first fixed source found is moved. RemoveAt followed by Insert(0) keeps the
    ''' relative order of the others. For example, [TSStation, GPSStation, Fixed] becomes [Fixed,
    ''' TSStation, GPSStation].
    ''' </summary>
    Private Function EnsureFixedCoordsSourceIsTheFirst() As Boolean
        'Returns True if the point coordinates contain Fixed Coords information
        'After checking with HasFixedCoords() if they have to be changed and not added anew, this method
        'must be called before adding/modifying fixed coordinates: it avoids inserting more times a fixed
        'source coordinate, which must always be singleton, and must always be the first in the list.

        Dim i As Integer
        Dim ps As PointCoordSource

        For i = 0 To mOriginList.Count - 1
            If mOriginList.Item(i).srcType = PointCoordSourceType.FixedPoint Then
                If i <> 0 Then
                    'It was in the wrong place, we correct it
                    ps = mOriginList.Item(i)
                    mOriginList.RemoveAt(i)
                    mOriginList.Insert(0, ps)
                End If
                EnsureFixedCoordsSourceIsTheFirst = True
                Exit Function
            End If
        Next
        EnsureFixedCoordsSourceIsTheFirst = False
    End Function

    ''' <summary>
    ''' After the fixed source is removed, the average is rebuilt from the remaining sources. If
    ''' none remain, the recalculation keeps the current avgPos, so the point keeps its last
    ''' position.
    ''' </summary>
    Public Function RemoveFixedCoords() As Boolean
        Dim retValue As Boolean


        If Not HasFixedCoords() Then
            'There is no fixed coordinate source
            retValue = False

        Else
            'There is a fixed coordinate source, hence we make sure it is the first one in the list
            'so that we can delete it safely by simply deleting the correct item in the list
            EnsureFixedCoordsSourceIsTheFirst()

            'Delete fixed coordinates source
            DeleteCoordOriginByIndex(0)

            'Update average coordinates in this point
            UpdateAvgCoordsFromOrigins()

            Owner.NotifyPropertiesChanged()

            retValue = True
        End If


        RemoveFixedCoords = retValue
    End Function

    Public Function ConvertToFixedCoords(isNew As Boolean) As Boolean
        Dim retValue As Boolean

        ' An existing fixed source keeps its coordinates. Only its isNew flag is rewritten.
        If HasFixedCoords() Then
            'Possibly just modify the values contained in the origin
            'We make sure it is the first one in the list
            'so that we can convert it safely by updating the isNew flag
            EnsureFixedCoordsSourceIsTheFirst()

            'Modify fixed coordinate flag
            Dim fixedCoord = mOriginList.Item(0)
            fixedCoord.isNew = isNew
            mOriginList.Item(0) = fixedCoord

            retValue = True

        Else
            'Make sure to calculate the average coordinates from the vertices
            UpdateAvgCoordsFromOrigins()

            'Add fixed coordinates source at the average coordinates
            AddFixedCoords(isNew, avgPos)


            ' The fixed source is added even when the average is invalid. The return value only
            ' reports whether the coordinates it received were valid.
            retValue = avgPos.IsValid()
        End If

        ConvertToFixedCoords = retValue
    End Function

    ''' <summary>
    ''' Keeps the fixed source unique and at index 0, then copies its coordinates straight into
    ''' avgPos and clears mOriginChanged. This is consistent because the averaging loop stops at a
    ''' fixed source and uses its coordinates alone.
    ''' </summary>
    Public Function AddFixedCoords(isNew As Boolean, ByRef coords As co3d) As Integer
        Owner.NotifyPropertiesChanged()

        Dim ps As PointCoordSource

        ps.srcType = PointCoordSourceType.FixedPoint
        ps.uidOfSourceObj = -1
        ps.coords = coords
        ps.isNew = isNew

        If EnsureFixedCoordsSourceIsTheFirst() Then
            'Overwrite the existing fixed coordinates source
            mOriginList.Item(0) = ps

        Else
            'Add the new one
            mOriginList.Insert(0, ps)

        End If

        avgPos = ps.coords
        ' A recalculation is unnecessary here. With the fixed source at index 0,
        ' GetAverageGridCoordsAtGroundEx would return exactly these coordinates.
        mOriginChanged = False

        AddFixedCoords = 0 'Index of fixed coordinates

    End Function

    ''' <summary>
    ''' Same behaviour as the co3d overload, with the coordinates assembled through setxyz.
    ''' </summary>
    Public Function AddFixedCoords(isNew As Boolean, x As Double, y As Double, z As Double) As Integer
        Owner.NotifyPropertiesChanged()

        Dim ps As PointCoordSource

        ps.srcType = PointCoordSourceType.FixedPoint
        ps.uidOfSourceObj = -1
        ps.coords.setxyz(x, y, z)
        ps.isNew = isNew

        If EnsureFixedCoordsSourceIsTheFirst() Then
            'Overwrite the existing fixed coordinates source
            mOriginList.Item(0) = ps

        Else
            'Add the new one
            mOriginList.Insert(0, ps)

        End If

        avgPos = ps.coords
        mOriginChanged = False

        AddFixedCoords = 0 'Index of fixed coordinates

    End Function

    ''' <summary>
    ''' Same placement and avgPos update as the other overloads. Unlike them, it does not call
    ''' Owner.NotifyPropertiesChanged.
    ''' </summary>
    Public Function AddFixedCoords(isNew As Boolean, ByRef coords As co2d, z As Double) As Integer
        Dim ps As PointCoordSource

        ps.srcType = PointCoordSourceType.FixedPoint
        ps.uidOfSourceObj = -1
        ps.coords.x = coords.x
        ps.coords.y = coords.y
        ps.coords.z = z
        ps.isNew = isNew

        If EnsureFixedCoordsSourceIsTheFirst() Then
            'Overwrite the existing fixed coordinates source
            mOriginList.Item(0) = ps

        Else
            'Add the new one
            mOriginList.Insert(0, ps)

        End If

        avgPos = ps.coords
        mOriginChanged = False

        AddFixedCoords = 0 'Index of fixed coordinates

    End Function

    Public Function HasCoordSourceWithThisUIDOfSrcObj(srcType As PointCoordSourceType, uid As Long) As Boolean
        'Check if it has any SPATIAL COORDINATE SOURCE as of uidOfSourceObj
        For Each ps As PointCoordSource In mOriginList
            ' The type must match as well as the UID, because a UID is looked up in a different
            ' fieldbook table for each source type.
            If ps.uidOfSourceObj = uid And ps.srcType = srcType Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' On a match, src receives a copy and the index is returned. Otherwise src is marked not valid
    ''' and -1 is returned. AddCoordSource relies on this to choose between overwriting an item and
    ''' appending one.
    ''' </summary>
    Public Function CoordSourceByUIDOfSrcObj(srcType As PointCoordSourceType, uid As Long, ByRef src As PointCoordSource) As Integer
        Dim i As Integer
        For i = 0 To mOriginList.Count - 1
            If mOriginList.Item(i).uidOfSourceObj = uid And mOriginList.Item(i).srcType = srcType Then
                src = mOriginList.Item(i)
                Return i
            End If
        Next
        src.SetAsNotValid()
        Return -1
    End Function

    ''' <summary>
    ''' A miss returns zero coordinates rather than NaN. Because zeros look like a real position,
    ''' callers must check for the -1 index.
    ''' </summary>
    Public Function SourceCoordsByUIDOfSrcObj(srcType As PointCoordSourceType, uid As Long, ByRef coords As co3d) As Integer
        Dim i As Integer
        For i = 0 To mOriginList.Count - 1
            If mOriginList.Item(i).uidOfSourceObj = uid And mOriginList.Item(i).srcType = srcType Then
                coords = mOriginList.Item(i).coords
                Return i
            End If
        Next
        coords.SetAllZero()
        Return -1
    End Function


    ''' <summary>
    ''' If a fixed source is present, it is kept at index 0 by EnsureFixedCoordsSourceIsTheFirst.
    ''' </summary>
    Protected mOriginList As List(Of PointCoordSource)
    ''' <summary>
    ''' True means avgPos may be stale. Every change to the list or its coordinates sets it, while
    ''' AddFixedCoords and a successful recalculation clear it.
    ''' </summary>
    Protected mOriginChanged As Boolean
    Protected mSavedCoords As co3d

    ''' <summary>
    ''' Counts the sources that DoesReferenceASurvey accepts, which means all four fieldbook-backed
    ''' types and not FixedPoint.
    ''' </summary>
    Public Function GetSrcSurveyCount() As Integer
        Dim cont = 0

        For i As Integer = 0 To mOriginList.Count - 1
            If DoesReferenceASurvey(i) Then
                cont += 1
            End If
        Next

        Return cont
    End Function

    Public Function DoesReferenceAnySurvey() As Boolean
        For i As Integer = 0 To mOriginList.Count - 1
            If DoesReferenceASurvey(i) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function DoesReferenceASurvey(srcIndex As Integer) As Boolean
        Select Case mOriginList.Item(srcIndex).srcType
            Case = PointCoordSourceType.GPSStation
                Return True

            Case = PointCoordSourceType.GPSBaseline
                Return True

            Case = PointCoordSourceType.TSStation
                Return True

            Case = PointCoordSourceType.TSMeasure
                Return True

            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Walks from the referenced fieldbook object up to its survey: through the station's owner for
    ''' GPS and TS stations, through the GPS station for a baseline, and through two owners for a TS
    ''' measure. FixedPoint yields Nothing.
    ''' </summary>
    Public Function GetSrcSurvey(srcIndex As Integer) As CubeSurvey
        Dim dbf As CubeFieldbook
        Dim ss As CubeSurvey

        dbf = mOwner.Owner.GetFieldbook()

        With mOriginList.Item(srcIndex)
            Select Case .srcType
                Case = PointCoordSourceType.GPSStation
                    ss = dbf.GPSStationByUIDValue(.uidOfSourceObj).GetOwner()

                Case = PointCoordSourceType.GPSBaseline
                    ss = dbf.GPSBaselineByUIDValue(.uidOfSourceObj).GetGPSStation().GetOwner()

                Case = PointCoordSourceType.TSStation
                    ss = dbf.TPSStationByUIDValue(.uidOfSourceObj).GetOwner()

                Case = PointCoordSourceType.TSMeasure
                    ss = dbf.TPSMeasureByUIDValue(.uidOfSourceObj).GetOwner().GetOwner()

                Case Else
                    ss = Nothing

            End Select
        End With

        GetSrcSurvey = ss
    End Function



    ''' <summary>
    ''' Only the measure types have a parent station. For station sources and fixed sources the
    ''' result is Nothing.
    ''' </summary>
    Public Function GetSrcStation(srcIndex As Integer) As CubeBaseStationType
        Dim dbf As CubeFieldbook
        Dim st As CubeBaseStationType

        dbf = mOwner.Owner.GetFieldbook()

        With mOriginList.Item(srcIndex)
            Select Case .srcType
                Case = PointCoordSourceType.GPSBaseline
                    st = dbf.GPSBaselineByUIDValue(.uidOfSourceObj).GetGPSStation()

                Case = PointCoordSourceType.TSMeasure
                    st = dbf.TPSMeasureByUIDValue(.uidOfSourceObj).GetTPSStation()

                Case Else
                    st = Nothing

            End Select
        End With

        GetSrcStation = st
    End Function

    Public Function DoesReferenceAMeasure(srcIndex As Integer) As Boolean
        Select Case mOriginList.Item(srcIndex).srcType
            Case = PointCoordSourceType.GPSBaseline
                Return True

            Case = PointCoordSourceType.TSMeasure
                Return True

            Case Else
                Return False
        End Select
    End Function

    Public Function DoesReferenceAStation(srcIndex As Integer) As Boolean
        Select Case mOriginList.Item(srcIndex).srcType
            Case = PointCoordSourceType.GPSStation
                Return True

            Case = PointCoordSourceType.TSStation
                Return True

            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Matches by object identity against the survey reached from each referenced object. It stops
    ''' at the first hit. A list holding only fixed sources returns False.
    ''' </summary>
    Public Function DoesReferenceThisSurvey(survey As CubeSurvey) As Boolean
        Dim dbf As CubeFieldbook

        dbf = mOwner.Owner.GetFieldbook()
        With mOriginList
            For i As Integer = 0 To .Count - 1
                With .Item(i)
                    Select Case .srcType
                        Case = PointCoordSourceType.GPSStation
                            If ReferenceEquals(dbf.GPSStationByUIDValue(.uidOfSourceObj).GetOwner(), survey) Then
                                Return True
                            End If

                        Case = PointCoordSourceType.GPSBaseline
                            If ReferenceEquals(dbf.GPSBaselineByUIDValue(.uidOfSourceObj).GetOwner().GetOwner(), survey) Then
                                Return True
                            End If

                        Case = PointCoordSourceType.TSStation
                            If ReferenceEquals(dbf.TPSStationByUIDValue(.uidOfSourceObj).GetOwner(), survey) Then
                                Return True
                            End If

                        Case = PointCoordSourceType.TSMeasure
                            If ReferenceEquals(dbf.TPSMeasureByUIDValue(.uidOfSourceObj).GetOwner().GetOwner(), survey) Then
                                Return True
                            End If

                    End Select
                End With
            Next
        End With

        Return False
    End Function

    ''' <summary>
    ''' When onlyByMeasures is True, the station-type sources are skipped. Only baselines and TS
    ''' measures whose owner is the given station then count.
    ''' </summary>
    Public Function DoesReferenceThisStation(station As CubeBaseStationType, Optional onlyByMeasures As Boolean = False) As Boolean
        Dim dbf As CubeFieldbook

        dbf = mOwner.Owner.GetFieldbook()
        With mOriginList
            For i As Integer = 0 To .Count - 1
                With .Item(i)
                    Select Case .srcType
                        Case = PointCoordSourceType.GPSStation
                            If Not onlyByMeasures Then
                                If ReferenceEquals(dbf.GPSStationByUIDValue(.uidOfSourceObj), station) Then
                                    Return True
                                End If
                            End If

                        Case = PointCoordSourceType.GPSBaseline
                            If ReferenceEquals(dbf.GPSBaselineByUIDValue(.uidOfSourceObj).GetOwner(), station) Then
                                Return True
                            End If

                        Case = PointCoordSourceType.TSStation
                            If Not onlyByMeasures Then
                                If ReferenceEquals(dbf.TPSStationByUIDValue(.uidOfSourceObj), station) Then
                                    Return True
                                End If
                            End If

                        Case = PointCoordSourceType.TSMeasure
                            If ReferenceEquals(dbf.TPSMeasureByUIDValue(.uidOfSourceObj).GetOwner(), station) Then
                                Return True
                            End If

                    End Select
                End With
            Next
        End With

        Return False
    End Function

    ''' <summary>
    ''' Only GPSStation counts here. A point reached solely through GPS baselines returns False.
    ''' </summary>
    Public Function IsGPSStationPoint() As Boolean
        For Each ptsrc As PointCoordSource In mOriginList
            With ptsrc
                Select Case .srcType
                    Case = PointCoordSourceType.GPSStation

                        Return True

                    Case Else

                End Select
            End With

        Next

        Return False
    End Function

    Public Function DeleteCoordOriginByIndex(index As Integer) As Boolean
        ' An out-of-range index returns False instead of throwing. The list and the changed flag
        ' are then untouched.
        If index < 0 Or index >= mOriginList.Count Then
            Return False
        End If

        mOriginList.RemoveAt(index)
        mOriginChanged = True

        Return True
    End Function

    ''' <summary>
    ''' Removes every GPS baseline or TS measure source that resolves to this measure object and
    ''' returns how many went. Station and fixed sources are never removed here.
    ''' </summary>
    Public Function DeleteReferencesToThisMeasure(measure As CubeBaseMeasureType, Optional convertToFixedPointIfNoMoreSources As Boolean = True) As Integer
        Dim cont As Integer

        cont = 0

        ' The average is brought up to date first, so that a point losing all its sources is fixed
        ' at a current position rather than a stale one.
        If mOriginChanged Then
            UpdateAvgCoordsFromOrigins()
        End If

        'Search for references to the measure into the coords sources list
        Dim dbf = mOwner.Owner.GetFieldbook

        Dim origCount = mOriginList.Count
        Dim shouldRemove As Boolean

        For i As Integer = origCount - 1 To 0 Step -1 'Loop backwards in order not to have to consider changes in index of items following the deleted one
            Dim coorSrc = mOriginList.Item(i)
            Dim uid = coorSrc.uidOfSourceObj

            shouldRemove = False
            'Req[ Determine if we have to delete
            Select Case coorSrc.srcType
                Case = PointCoordSourceType.GPSBaseline
                    If ReferenceEquals(dbf.GPSBaselineByUIDValue(uid), measure) Then
                        shouldRemove = True
                    End If

                Case = PointCoordSourceType.TSMeasure
                    If ReferenceEquals(dbf.TPSMeasureByUIDValue(uid), measure) Then
                        shouldRemove = True
                    End If

            End Select

            If shouldRemove Then
                mOriginList.RemoveAt(i)

                'Increment the counter for the deleted origins
                cont += 1
            End If

        Next i

        ' Example: with two sources, both removed, and the conversion flag True, AddFixedCoords
        ' leaves [Fixed at the old average]. With the flag False the list stays empty, and Pos
        ' keeps returning the same avgPos.
        If cont > 0 Then
            If Not convertToFixedPointIfNoMoreSources Then
                mOriginChanged = True

            ElseIf cont = origCount Then
                'All sources have been deleted, convert the point to a fixed point of the current average position
                AddFixedCoords(False, avgPos)

            Else
                mOriginChanged = True

            End If
        End If

        DeleteReferencesToThisMeasure = cont

    End Function

    ''' <summary>
    ''' Also matches measures owned by the station. The onlyMeasures flag restricts removal to those
    ''' measures and keeps the station sources themselves.
    ''' </summary>
    Public Function DeleteReferencesToThisStation(station As CubeBaseStationType, Optional convertToFixedPointIfNoMoreSources As Boolean = True, Optional onlyMeasures As Boolean = False) As Integer
        Dim cont As Integer

        cont = 0

        ' Refreshed before removal for the same reason as in DeleteReferencesToThisMeasure.
        If mOriginChanged Then
            UpdateAvgCoordsFromOrigins()
        End If

        'Cerca riferimenti nella lista origini
        Dim dbf = mOwner.Owner.GetFieldbook

        Dim origCount = mOriginList.Count
        Dim shouldRemove As Boolean

        For i As Integer = origCount - 1 To 0 Step -1 'Loop backwards in order not to have to consider changes in index of items following the deleted one
            Dim coorSrc = mOriginList.Item(i)
            Dim uid = coorSrc.uidOfSourceObj

            shouldRemove = False
            'Req[ Determine if we have to delete
            Select Case coorSrc.srcType
                Case = PointCoordSourceType.GPSStation
                    If Not onlyMeasures Then
                        If ReferenceEquals(dbf.GPSStationByUIDValue(uid), station) Then
                            shouldRemove = True
                        End If
                    End If

                Case = PointCoordSourceType.GPSBaseline
                    If ReferenceEquals(dbf.GPSBaselineByUIDValue(uid).GetOwner(), station) Then
                        shouldRemove = True
                    End If

                Case = PointCoordSourceType.TSStation
                    If Not onlyMeasures Then
                        If ReferenceEquals(dbf.TPSStationByUIDValue(uid), station) Then
                            shouldRemove = True
                        End If
                    End If

                Case = PointCoordSourceType.TSMeasure
                    If ReferenceEquals(dbf.TPSMeasureByUIDValue(uid).GetOwner(), station) Then
                        shouldRemove = True
                    End If

                Case Else 'Nessun riferimento a misure della stazione in oggetto

            End Select

            If shouldRemove Then
                mOriginList.RemoveAt(i)

                'Increment the counter for the deleted origins
                cont += 1
            End If

        Next i

        ' Removing every source either fixes the point at the average computed above or, if
        ' conversion is disabled, leaves an empty list flagged for recalculation.
        If cont > 0 Then
            If Not convertToFixedPointIfNoMoreSources Then
                mOriginChanged = True

            ElseIf cont = origCount Then
                'All sources have been deleted, convert the point to a fixed point of the current average position
                AddFixedCoords(False, avgPos)

            Else
                mOriginChanged = True

            End If
        End If

        DeleteReferencesToThisStation = cont
    End Function

    ''' <summary>
    ''' Same scheme applied to a whole survey. Each source is traced up to its survey, and
    ''' onlyMeasures keeps station sources whatever their survey.
    ''' </summary>
    Public Function DeleteReferencesToThisSurvey(survey As CubeSurvey, Optional convertToFixedPointIfNoMoreSources As Boolean = True, Optional onlyMeasures As Boolean = False) As Integer
        Dim cont As Integer

        cont = 0

        ' The average is refreshed first so that any conversion to a fixed point uses current
        ' coordinates.
        If mOriginChanged Then
            UpdateAvgCoordsFromOrigins()
        End If

        'Search for references to the survey in the origins list
        Dim dbf = mOwner.Owner.GetFieldbook

        Dim origCount = mOriginList.Count
        Dim shouldRemove As Boolean

        For i As Integer = origCount - 1 To 0 Step -1 'Loop backwards in order not to have to consider changes in index of items following the deleted one
            Dim coorSrc = mOriginList.Item(i)
            Dim uid = coorSrc.uidOfSourceObj

            shouldRemove = False
            'Req[ Determine if we have to delete
            Select Case coorSrc.srcType
                Case = PointCoordSourceType.GPSStation
                    If Not onlyMeasures Then
                        If ReferenceEquals(dbf.GPSStationByUIDValue(uid).GetOwner(), survey) Then
                            shouldRemove = True
                        End If
                    End If

                Case = PointCoordSourceType.GPSBaseline
                    If ReferenceEquals(dbf.GPSBaselineByUIDValue(uid).GetGPSStation().GetOwner(), survey) Then
                        shouldRemove = True
                    End If

                Case = PointCoordSourceType.TSStation
                    If Not onlyMeasures Then
                        If ReferenceEquals(dbf.TPSStationByUIDValue(uid).GetOwner(), survey) Then
                            shouldRemove = True
                        End If
                    End If

                Case = PointCoordSourceType.TSMeasure
                    ' Here a TS measure is traced to its survey through
                    ' GetTPSStation().GetOwner().
                    If ReferenceEquals(dbf.TPSMeasureByUIDValue(uid).GetTPSStation().GetOwner(), survey) Then
                        shouldRemove = True
                    End If

                Case Else 'Do nothing

            End Select

            If shouldRemove Then
                'Is one of the ones we want to delete
                mOriginList.RemoveAt(i)

                cont += 1 'Increment the counter for the deleted origins

            End If

        Next i

        ' Same outcome rules as the other deletion methods: conversion applies only when every
        ' original source was removed.
        If cont > 0 Then
            If Not convertToFixedPointIfNoMoreSources Then
                mOriginChanged = True

            ElseIf cont = origCount Then
                'All sources have been deleted, convert the point to a fixed point of the current average position
                AddFixedCoords(False, avgPos)

            Else
                mOriginChanged = True

            End If
        End If

        DeleteReferencesToThisSurvey = cont
    End Function

    ''' <summary>
    ''' Going through the Nome setter means the owner's name handling runs and the linked fieldbook
    ''' objects are renamed to the empty string. Deselecting then takes the point off the owner's
    ''' selection list.
    ''' </summary>
    Public Sub MarkAsDeleted()
        Nome = ""
        Sel = False
    End Sub

    Public Function IsDeleted() As Boolean
        ' VB string equality treats Nothing as equal to "", so a Nothing name also counts as
        ' deleted.
        If mName = "" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' True se il punto viene da un libretto delle misure (idLibretto, idStaz e idPoint lo indicano).
    ''' </summary>
    Public Function checkFieldbookLinks() As Boolean
        ' Treats only positive fieldbook ids as a link. An id of 0 means the point was not read
        ' from a fieldbook.
        Return idLibretto > 0
    End Function
    Public Function IsPtNamed(name As String) As Boolean
        ' Case-insensitive, unlike the case-sensitive check in the Nome setter. For example, "p1"
        ' matches a point named "P1".
        Return (String.Compare(mName, name, True) = 0)
    End Function

    Public Function IsPregeoVertexPt() As Boolean
        ' Both bounds are inclusive: 101 to 200 here and 201 to 300 below.
        Return ((Tipo >= 101) And (Tipo <= 200))
    End Function
    Public Function IsPregeoDirectionPt() As Boolean
        Return ((Tipo >= 201) And (Tipo <= 300))
    End Function

    ''' <summary>
    ''' Copies attributes from model. Name, description and code go through their setters and
    ''' trigger the same notifications as a user edit. Coordinate sources are not copied.
    ''' </summary>
    Public Sub copyProperties(model As CubePuntoTopo, Optional includeName As Boolean = True, Optional includePosition As Boolean = True)
        Dim i As Integer

        If includeName Then
            Nome = model.Nome
        End If
        Tipo = model.Tipo
        If includePosition Then
            ' Only the cached average is copied. If this point's mOriginChanged is True, the next
            ' Pos read replaces it with the average of its own sources.
            avgPos = model.avgPos
        End If
        Descrizione = model.Descrizione
        Code = model.Code
        NomeFont = model.NomeFont
        HFont = model.HFont
        Risorsa = model.Risorsa
        OffsetX = model.OffsetX
        OffsetY = model.OffsetY
        ColoreTxt = model.ColoreTxt
        ColoreSimb = model.ColoreSimb
        DimSimb = model.DimSimb
        RotSimb = model.RotSimb
        Simbolo = model.Simbolo
        sqmE = model.sqmE
        sqmN = model.sqmN
        sqmZ = model.sqmZ
        Layer = model.Layer
        Etichetta = model.Etichetta

        'Handle the graphic vertex points
        ReDim VertSimb(0 To model.VertSimb.GetUpperBound(0))
        For i = 0 To model.VertSimb.GetUpperBound(0)
            VertSimb(i) = model.VertSimb(i)
        Next i

    End Sub


    ''' <summary>
    ''' Writes the point in the exact order that ReadDataFromUndoStream reads it. Any field added or
    ''' reordered here has to change there too. Any exception stops writing and returns False,
    ''' possibly after part of the data has been written.
    ''' </summary>
    Public Function WriteDataToUndoStream(stream As System.IO.BinaryWriter) As Boolean
        Try
            stream.Write(mName)
            stream.Write(CShort(Tipo))

            stream.Write(OffsetX)
            stream.Write(OffsetY)
            ' Optional strings are written as "" when Nothing, because BinaryWriter.Write(String)
            ' rejects Nothing and the reader always expects a string.
            If IsNothing(mDescrizione) Then
                stream.Write("")
            Else
                stream.Write(mDescrizione)
            End If

            If IsNothing(mCode) Then
                stream.Write("")
            Else
                stream.Write(mCode)
            End If

            ' Simbolo, the colours and Layer are Short fields, so each is written as two bytes to
            ' match the ReadInt16 calls in the reader.
            stream.Write(Simbolo)
            stream.Write(ColoreSimb)
            stream.Write(ColoreTxt)
            stream.Write(DimSimb)
            stream.Write(RotSimb)
            stream.Write(HFont)
            stream.Write(NomeFont)
            stream.Write(Layer)

            ' The source block sits between Layer and the average position, and the reader must
            ' consume it at the same point.
            WriteCoordsOriginDataToUndoStream(stream)

            stream.Write(avgPos.x)
            stream.Write(avgPos.y)
            stream.Write(avgPos.z)
            If IsNothing(Risorsa) Then
                stream.Write("")
            Else
                stream.Write(Risorsa)
            End If

            stream.Write(sqmE)
            stream.Write(sqmN)
            stream.Write(sqmZ)
            If IsNothing(Etichetta) Then
                stream.Write("")
            Else
                stream.Write(Etichetta)
            End If

            ' The stored count is the upper bound, not the length. For example, four vertices
            ' write 3 followed by four X/Y pairs.
            If Simbolo > 100 Then
                If Not IsNothing(VertSimb) Then
                    Dim num As Integer = VertSimb.GetUpperBound(0)
                    stream.Write(num)
                    For i As Integer = 0 To num
                        stream.Write(VertSimb(i).X)
                        stream.Write(VertSimb(i).Y)
                    Next i
                End If
            End If

        Catch e As Exception
            Return False

        End Try

        Return True
    End Function

    ''' <summary>
    ''' The mirror of WriteDataToUndoStream. Nome, Descrizione and Code are assigned through their
    ''' setters, so restoring also renames the linked fieldbook objects and notifies the owner.
    ''' Returns False on the first read failure.
    ''' </summary>
    Public Function ReadDataFromUndoStream(stream As System.IO.BinaryReader) As Boolean
        Try
            Nome = stream.ReadString
            Tipo = CType(stream.ReadInt16, PuntoTopoTypeEnum)
            OffsetX = stream.ReadSingle
            OffsetY = stream.ReadSingle
            Descrizione = stream.ReadString
            Code = stream.ReadString
            Simbolo = stream.ReadInt16
            ColoreSimb = stream.ReadInt16
            ColoreTxt = stream.ReadInt16
            DimSimb = stream.ReadSingle
            RotSimb = stream.ReadSingle
            HFont = stream.ReadSingle
            NomeFont = stream.ReadString
            Layer = stream.ReadInt16

            ' Rebuilds the source list, including the saved mOriginChanged flag, before avgPos is
            ' read back.
            ReadCoordsOriginDataFromUndoStream(stream)

            ' avgPos is read after the sources, so it overwrites any position that AddFixedCoords
            ' set while the sources were being rebuilt.
            avgPos.x = stream.ReadDouble
            avgPos.y = stream.ReadDouble
            avgPos.z = stream.ReadDouble
            Risorsa = stream.ReadString
            sqmE = stream.ReadSingle
            sqmN = stream.ReadSingle
            sqmZ = stream.ReadSingle
            Etichetta = stream.ReadString
            If Simbolo > 100 Then
                Dim num As Integer = stream.ReadInt32
                ' ReDim with the upper bound yields num + 1 elements, matching the count
                ' convention of the writer.
                ReDim VertSimb(num)
                For i As Integer = 0 To num
                    VertSimb(i).X = stream.ReadSingle
                    VertSimb(i).Y = stream.ReadSingle
                Next i
            End If

        Catch e As Exception
            Return False

        End Try

        Return True
    End Function

    ''' <summary>
    ''' Layout: an Int32 count, then for each source an Int32 type, an Int64 UID, three Doubles and
    ''' a Boolean, then the changed flag. Two sources take 4 + 2 × 37 + 1 = 79 bytes.
    ''' </summary>
    Public Sub WriteCoordsOriginDataToUndoStream(stream As System.IO.BinaryWriter)

        Dim num As Integer = mOriginList.Count
        stream.Write(num)
        For i As Integer = 0 To num - 1

            Dim cs As PointCoordSource = mOriginList.Item(i)

            stream.Write(CInt(cs.srcType))
            stream.Write(cs.uidOfSourceObj)

            stream.Write(cs.coords.x)
            stream.Write(cs.coords.y)
            stream.Write(cs.coords.z)

            stream.Write(cs.isNew)
        Next i

        stream.Write(mOriginChanged)

    End Sub

    ''' <summary>
    ''' Clears the list and replays each source through AddCoordSource. Fixed sources therefore
    ''' return to index 0 through AddFixedCoords, and the others are upserted.
    ''' </summary>
    Public Sub ReadCoordsOriginDataFromUndoStream(stream As System.IO.BinaryReader)
        Dim num As Integer = stream.ReadInt32

        ClearCoordSources()

        For i As Integer = 0 To num - 1

            Dim srcType As PointCoordSourceType = CType(stream.ReadInt32, PointCoordSourceType)
            Dim uidValue As Long = stream.ReadInt64

            Dim coords As co3d
            coords.x = stream.ReadDouble
            coords.y = stream.ReadDouble
            coords.z = stream.ReadDouble

            Dim isNew As Boolean = stream.ReadBoolean

            AddCoordSource(isNew, srcType, uidValue, coords)
        Next i

        ' Read last, so that the final flag equals the saved one whatever the add calls above set
        ' it to.
        mOriginChanged = stream.ReadBoolean

    End Sub

    ''' <summary>
    ''' Scans from the end, so the most recently appended GPS source wins. For example, [Fixed,
    ''' GPSStation, TSMeasure, GPSBaseline] gives 3. The result is -1 if there is none.
    ''' </summary>
    Public Function FindLastCoordSourceOfTypeGPS() As Integer

        For i As Integer = mOriginList.Count - 1 To 0 Step -1
            Select Case mOriginList.Item(i).srcType
                Case = PointCoordSourceType.GPSStation, PointCoordSourceType.GPSBaseline
                    Return i

                Case Else

            End Select
        Next i

        Return -1
    End Function

    ''' <summary>
    ''' Same scan for the total-station types. In the list [Fixed, TSStation, GPSStation] the result
    ''' is 1.
    ''' </summary>
    Public Function FindLastCoordSourceOfTypeTPS() As Integer

        For i As Integer = mOriginList.Count - 1 To 0 Step -1
            Select Case mOriginList.Item(i).srcType
                Case = PointCoordSourceType.TSStation, PointCoordSourceType.TSMeasure
                    Return i

                Case Else

            End Select
        Next i

        Return -1
    End Function

    ''' <summary>
    ''' Returns the survey of the last source that references a fieldbook object. Trailing fixed
    ''' sources are skipped, and Nothing is returned when no such source exists.
    ''' </summary>
    Public Function GetLastReferencedSurvey() As CubeSurvey
        Dim dbf As CubeFieldbook
        Dim ss As CubeSurvey

        dbf = mOwner.Owner.GetFieldbook()

        For i As Integer = mOriginList.Count - 1 To 0 Step -1
            With mOriginList(i)
                Select Case .srcType
                    Case = PointCoordSourceType.GPSStation
                        ss = dbf.GPSStationByUIDValue(.uidOfSourceObj).GetOwner()
                        Return ss

                    Case = PointCoordSourceType.GPSBaseline
                        ss = dbf.GPSBaselineByUIDValue(.uidOfSourceObj).GetGPSStation().GetOwner()
                        Return ss

                    Case = PointCoordSourceType.TSStation
                        ss = dbf.TPSStationByUIDValue(.uidOfSourceObj).GetOwner()
                        Return ss

                    Case = PointCoordSourceType.TSMeasure
                        ss = dbf.TPSMeasureByUIDValue(.uidOfSourceObj).GetTPSStation().GetOwner()
                        Return ss

                End Select
            End With
        Next i

        Return Nothing
    End Function

    ''' <summary>
    ''' Writes straight into avgPos and forces a recalculation. The flag stays True when the result
    ''' is invalid, so later Pos reads try again.
    ''' </summary>
    Protected Function UpdateAvgCoordsFromOrigins() As Boolean
        'Aggiorna la media delle coordinate del punto
        mOriginChanged = Not GetAverageGridCoordsAtGround(avgPos, True)

        Return Not mOriginChanged
    End Function

    ''' <summary>
    ''' The unfiltered form: all surveys contribute.
    ''' </summary>
    Public Function GetAverageGridCoordsAtGround(ByRef outAvgCoordsAtGround As co3d, Optional forceRecalcFromSources As Boolean = False) As Boolean
        Return GetAverageGridCoordsAtGroundEx(Nothing, outAvgCoordsAtGround, forceRecalcFromSources)
    End Function

    ''' <summary>
    ''' Averages the grid coordinates at ground of the sources, optionally only those belonging to
    ''' one survey. Returns True when the output is valid.
    ''' </summary>
    Public Function GetAverageGridCoordsAtGroundEx(onlyThisSurvey As CubeSurvey, ByRef outAvgCoordsAtGround As co3d, Optional forceRecalcFromSources As Boolean = False) As Boolean

        Dim num As Integer

        ' When a survey filter is given, the force flag is dropped. A filtered call then computes
        ' a fresh average only while mOriginChanged is True; otherwise it returns the cached
        ' overall avgPos.
        forceRecalcFromSources = forceRecalcFromSources And IsNothing(onlyThisSurvey) 'We use the averaged point coordinates only if we want to show all averaged origins

        If Not forceRecalcFromSources And Not mOriginChanged Then
            'Requested only the average position, not requested the recalc from sources
            'And the average position is up-to-date. We simply return it.
            outAvgCoordsAtGround = avgPos
            GetAverageGridCoordsAtGroundEx = avgPos.IsValid()
            Exit Function
        End If

        num = mOriginList.Count
        ' An empty list is not treated as zero sources averaging to nothing. The existing average
        ' is returned unchanged.
        If num = 0 Then
            'Coordinates list is empty, we keep the current average coordinates, to avoid erasing them
            outAvgCoordsAtGround = avgPos
            GetAverageGridCoordsAtGroundEx = avgPos.IsValid()
            Exit Function
        End If

        ' When called from UpdateAvgCoordsFromOrigins, the output is the avgPos field itself. If
        ' no source then yields valid coordinates, avgPos is left at zero and False is returned.
        outAvgCoordsAtGround.SetAllZero()

        Dim dbf As CubeFieldbook
        dbf = mOwner.Owner.GetFieldbook()

        Dim tmpCoords As co3d
        tmpCoords.SetAllZero()
        Dim cont As Integer = 0

        For i As Integer = 0 To num - 1
            With mOriginList.Item(i)
                Dim uid As Long = .uidOfSourceObj


                Select Case .srcType
                    ' A fixed source replaces whatever has been summed so far and stops the loop,
                    ' so its coordinates become the whole result.
                    Case = PointCoordSourceType.FixedPoint
                        tmpCoords = mOriginList.Item(i).coords
                        cont = 1

                        Exit For

                    Case = PointCoordSourceType.GPSStation
                        With dbf.GPSStationByUIDValue(uid)
                            If Not (IsNothing(onlyThisSurvey) Or ReferenceEquals(onlyThisSurvey, .GetOwner())) Then Continue For

                            Dim curCoords = .gridCoordsAtGround
                            ' Invalid coordinates are neither added nor counted. For example,
                            ' sources at (100, 200, 10), (102, 204, 12) and one invalid source sum
                            ' to (202, 404, 22) with cont = 2, giving (101, 202, 11).
                            If curCoords.IsValid Then
                                tmpCoords = tmpCoords.opAdd(curCoords)
                                cont += 1
                            End If
                        End With

                    Case = PointCoordSourceType.GPSBaseline
                        With dbf.GPSBaselineByUIDValue(uid)
                            If Not (IsNothing(onlyThisSurvey) Or ReferenceEquals(onlyThisSurvey, .GetOwner.GetOwner)) Then Continue For

                            Dim curCoords = .gridCoordsAtGround
                            If curCoords.IsValid Then
                                tmpCoords = tmpCoords.opAdd(curCoords)
                                cont += 1
                            End If
                        End With

                    Case = PointCoordSourceType.TSStation
                        With dbf.TPSStationByUIDValue(uid)
                            If Not (IsNothing(onlyThisSurvey) Or ReferenceEquals(onlyThisSurvey, .GetOwner)) Then Continue For

                            Dim curCoords = .CoordinateStazione
                            If curCoords.IsValid Then
                                tmpCoords = tmpCoords.opAdd(curCoords)
                                cont += 1
                            End If
                        End With

                    Case = PointCoordSourceType.TSMeasure
                        With dbf.TPSMeasureByUIDValue(uid)
                            If Not (IsNothing(onlyThisSurvey) Or ReferenceEquals(onlyThisSurvey, .GetOwner.GetOwner)) Then Continue For

                            Dim curCoords = .CoordinatePunto
                            If curCoords.IsValid Then
                                tmpCoords = tmpCoords.opAdd(curCoords)
                                cont += 1
                            End If
                        End With

                    Case Else
                        'This cannot happen
                End Select
            End With
        Next

        ' cont = 0 means every source was filtered out or invalid. In that case False is returned
        ' and the output keeps the zero set earlier.
        If cont > 0 Then
            outAvgCoordsAtGround = tmpCoords.opDiv(cont)
            GetAverageGridCoordsAtGroundEx = outAvgCoordsAtGround.IsValid()
        Else
            GetAverageGridCoordsAtGroundEx = False
        End If

    End Function

    ''' <summary>
    ''' Like GetAverageGridCoordsAtGroundEx, but only sources with isNew set contribute, and it
    ''' never reads or updates the cache. A new fixed source ends the loop at whatever position it
    ''' holds.
    ''' </summary>
    Public Function GetAverageGridCoordsAtGroundForNewOrigins(ByRef outAvgCoordsAtGround As co3d) As Boolean
        outAvgCoordsAtGround.SetAllZero()

        Dim dbf As CubeFieldbook
        dbf = mOwner.Owner.GetFieldbook()

        Dim tmpCoords As co3d
        tmpCoords.SetAllZero()
        Dim cont As Integer = 0

        For i As Integer = 0 To mOriginList.Count - 1
            If mOriginList.Item(i).isNew Then
                With mOriginList.Item(i)
                    Dim uid As Long = .uidOfSourceObj

                    Select Case .srcType
                        Case = PointCoordSourceType.FixedPoint
                            tmpCoords = mOriginList.Item(i).coords
                            cont = 1

                            Exit For

                        Case = PointCoordSourceType.GPSStation
                            Dim curCoords = dbf.GPSStationByUIDValue(uid).gridCoordsAtGround
                            If curCoords.IsValid Then
                                tmpCoords = tmpCoords.opAdd(curCoords)
                                cont += 1
                            End If

                        Case = PointCoordSourceType.GPSBaseline
                            Dim curCoords = dbf.GPSBaselineByUIDValue(uid).gridCoordsAtGround
                            If curCoords.IsValid Then
                                tmpCoords = tmpCoords.opAdd(curCoords)
                                cont += 1
                            End If

                        Case = PointCoordSourceType.TSStation
                            Dim curCoords = dbf.TPSStationByUIDValue(uid).CoordinateStazione
                            If curCoords.IsValid Then
                                tmpCoords = tmpCoords.opAdd(curCoords)
                                cont += 1
                            End If

                        Case = PointCoordSourceType.TSMeasure
                            Dim curCoords = dbf.TPSMeasureByUIDValue(uid).CoordinatePunto
                            If curCoords.IsValid Then
                                tmpCoords = tmpCoords.opAdd(curCoords)
                                cont += 1
                            End If

                        Case Else
                            'This cannot happen
                    End Select
                End With
            End If
        Next

        If cont > 0 Then
            outAvgCoordsAtGround = tmpCoords.opDiv(cont)
            GetAverageGridCoordsAtGroundForNewOrigins = outAvgCoordsAtGround.IsValid()
        Else
            GetAverageGridCoordsAtGroundForNewOrigins = False
        End If

    End Function

    ''' <summary>
    ''' Arithmetic mean of the geographic coordinates in degrees, taken from GPS stations and
    ''' baselines only. Total-station sources are ignored. With no usable GPS source, False is
    ''' returned and the output stays NaN.
    ''' </summary>
    Public Function GetAverageGeoDegCoordsAtGround(ByRef outAvgGeoCoordsDeg As co3g) As Boolean
        outAvgGeoCoordsDeg.SetAllNaNs()

        Dim dbf As CubeFieldbook
        dbf = mOwner.Owner.GetFieldbook()

        Dim tmpCoords As co3g
        tmpCoords.SetAllZero()
        Dim cont As Integer = 0
        Dim curCoords As co3g

        For i As Integer = 0 To mOriginList.Count - 1
            With mOriginList.Item(i)
                Dim uid As Long = .uidOfSourceObj

                Select Case .srcType
                    Case = PointCoordSourceType.GPSStation
                        If dbf.GPSStationByUIDValue(uid).GetGeogDegAtGround(curCoords) Then
                            tmpCoords = tmpCoords.opAdd(curCoords)
                            cont += 1
                        End If

                    Case = PointCoordSourceType.GPSBaseline
                        If dbf.GPSBaselineByUIDValue(uid).GetGeogDegAtGround(curCoords) Then
                            tmpCoords = tmpCoords.opAdd(curCoords)
                            cont += 1
                        End If

                    Case Else

                End Select
            End With
        Next

        If cont > 0 Then
            outAvgGeoCoordsDeg = tmpCoords.opDiv(cont)
            GetAverageGeoDegCoordsAtGround = outAvgGeoCoordsDeg.IsValid()
        Else
            GetAverageGeoDegCoordsAtGround = False
        End If

    End Function

    ''' <summary>
    ''' Maps a source type to the matching fieldbook UID table. FixedPoint and Invalid have no
    ''' fieldbook object, so they return False without changing anything.
    ''' </summary>
    Friend Function UnlinkFromCoordSourceByUIDOfSrcObj(srcType As PointCoordSourceType, uid As Long) As Boolean
        Dim uidType As CubeUIDTypeEnum = CubeUIDTypeEnum.Invalid

        Select Case srcType
            Case PointCoordSourceType.Invalid
                uidType = CubeUIDTypeEnum.Invalid

            Case PointCoordSourceType.FixedPoint
                uidType = CubeUIDTypeEnum.Invalid

            Case PointCoordSourceType.GPSStation
                uidType = CubeUIDTypeEnum.GPSStation

            Case PointCoordSourceType.GPSBaseline
                uidType = CubeUIDTypeEnum.GPSBaseline

            Case PointCoordSourceType.TSStation
                uidType = CubeUIDTypeEnum.TPSStation

            Case PointCoordSourceType.TSMeasure
                uidType = CubeUIDTypeEnum.TPSMeasure

        End Select

        If uidType = CubeUIDTypeEnum.Invalid Then Return False
        Return UnlinkFromCoordSourceByUIDOfSrcObj(uidType, uid)
    End Function

    ''' <summary>
    ''' Looks up the object behind the UID and removes every source that depends on it, with
    ''' conversion to a fixed point enabled. The result is True for any handled UID type, even when
    ''' no source was removed.
    ''' </summary>
    Friend Function UnlinkFromCoordSourceByUIDOfSrcObj(uidType As CubeUIDTypeEnum, uid As Long) As Boolean
        'Delete all references to the surveys/stations/measures which use the specified UID
        'WARNING: THIS CODE ENSURES THAT THE SRCTYPE OF POINTCOORDSOURCE.uidOfSourceObj
        'MATCHES THE correct CubeObj.GetUIDValue() [THIS UNIQUENESS CONDITION MUST BE GUARANTEED BY THE CUBEFLIEDBOOK]

        'Just in case, update average coordinates
        If mOriginChanged Then
            UpdateAvgCoordsFromOrigins()
        End If

        Dim dbf = mOwner.Owner.GetFieldbook()
        Dim toReturn As Boolean = True

        Select Case uidType
            Case CubeUIDTypeEnum.Survey
                Dim ss = dbf.GetSurveysUIDDB().ObjectByUIDValue(uid)
                DeleteReferencesToThisSurvey(ss, True)

            Case CubeUIDTypeEnum.GPSStation
                Dim st = dbf.GetGPSStationsUIDDB().ObjectByUIDValue(uid)
                DeleteReferencesToThisStation(st, True)

            Case CubeUIDTypeEnum.GPSBaseline
                Dim ms = dbf.GetGPSBaselinesUIDDB().ObjectByUIDValue(uid)
                DeleteReferencesToThisMeasure(ms, True)

            Case CubeUIDTypeEnum.TPSStation
                Dim st = dbf.GetTPSStationsUIDDB().ObjectByUIDValue(uid)
                DeleteReferencesToThisStation(st, True)

            Case CubeUIDTypeEnum.TPSMeasure
                Dim ms = dbf.GetTPSMeasuresUIDDB().ObjectByUIDValue(uid)
                DeleteReferencesToThisMeasure(ms, True)

            Case Else
                toReturn = False
        End Select

        Return toReturn
    End Function

    ''' <summary>
    ''' Moves a source from otherPt to this point: it is added here, deleted from the other point by
    ''' index, and this point's name is pushed into the fieldbook objects. Both points end with
    ''' their changed flags set. A FixedPoint source replaces this point's own fixed source.
    ''' </summary>
    Public Function CopyCoordSourceByUIDFromOtherPt(otherPt As CubePuntoTopo, srcType As PointCoordSourceType, srcUID As Long) As Boolean
        Dim cs As PointCoordSource

        Dim index As Integer = otherPt.CoordSourceByUIDOfSrcObj(srcType, srcUID, cs)
        If index < 0 Then
            Return False

        Else
            'Add the new coordinate source
            AddCoordSource(cs.isNew, cs.srcType, cs.uidOfSourceObj, cs.coords)

            'Delete the source from the other point's internal data
            otherPt.DeleteCoordOriginByIndex(index)

            'Update the survey data for the point which now references the other point
            RenameLinkedCoordOrigins()

            Return True
        End If

    End Function

    ''' <summary>
    ''' Copies mName into the name field of each referenced fieldbook object, keeping survey data
    ''' named after the point. Fixed sources are skipped.
    ''' </summary>
    Friend Sub RenameLinkedCoordOrigins()
        Dim dbf As CubeFieldbook
        Dim uid As Long

        dbf = mOwner.Owner.GetFieldbook

        For i As Integer = 0 To mOriginList.Count - 1
            uid = mOriginList.Item(i).uidOfSourceObj
            Select Case mOriginList.Item(i).srcType
                Case = PointCoordSourceType.GPSStation
                    dbf.GPSStationByUIDValue(uid).name = mName

                Case = PointCoordSourceType.GPSBaseline
                    dbf.GPSBaselineByUIDValue(uid).name = mName

                Case = PointCoordSourceType.TSStation
                    dbf.TPSStationByUIDValue(uid).NomeStazione = mName

                Case = PointCoordSourceType.TSMeasure
                    dbf.TPSMeasureByUIDValue(uid).NomePunto = mName

            End Select
        Next i
    End Sub

    ''' <summary>
    ''' NaN is the marker for "nothing saved".
    ''' </summary>
    Public Sub InvalidateSavedCoords()
        mSavedCoords.SetAllNaNs()
    End Sub

    Public Sub SaveCurrentCoords()
        ' Goes through Pos, so a stale average is recalculated before it is saved.
        mSavedCoords = Pos
    End Sub

    ''' <summary>
    ''' Saves the mean of the sources that belong to one survey. GPS sources count only with valid
    ''' grid coordinates, while total-station coordinates are added without a validity check. If
    ''' none match, False is returned and mSavedCoords is left unchanged.
    ''' </summary>
    Public Function SaveCurrentCoords(survey As CubeSurvey) As Boolean
        Dim tot As co3d
        Dim num As Integer

        tot.SetAllZero()
        num = 0

        Dim dbf As CubeFieldbook = mOwner.Owner.GetFieldbook()

        For i As Integer = 0 To mOriginList.Count - 1
            With mOriginList.Item(i)
                Dim uid As Long = .uidOfSourceObj

                Select Case .srcType
                    Case = PointCoordSourceType.GPSStation
                        With dbf.GPSStationByUIDValue(uid)
                            If ReferenceEquals(survey, .GetOwner) Then
                                If .HasValidGridCoords Then
                                    tot = tot.opAdd(.gridCoordsAtGround)
                                    num += 1
                                End If
                            End If
                        End With

                    Case = PointCoordSourceType.GPSBaseline
                        With dbf.GPSBaselineByUIDValue(uid)
                            If ReferenceEquals(survey, .GetOwner.GetOwner) Then
                                If .HasValidGridCoords Then
                                    tot = tot.opAdd(.gridCoordsAtGround)
                                    num += 1
                                End If
                            End If
                        End With

                    Case = PointCoordSourceType.TSStation
                        With dbf.TPSStationByUIDValue(uid)
                            If ReferenceEquals(survey, .GetOwner) Then
                                tot = tot.opAdd(.CoordinateStazione)
                                num += 1
                            End If
                        End With

                    Case = PointCoordSourceType.TSMeasure
                        With dbf.TPSMeasureByUIDValue(uid)
                            If ReferenceEquals(survey, .GetOwner.GetOwner) Then
                                tot = tot.opAdd(.CoordinatePunto)
                                num += 1
                            End If
                        End With

                    Case Else
                        'This cannot happen!

                End Select
            End With
        Next i

        ' For example, a GPS station at (10, 20, 5) and a TS measure at (12, 22, 7) in the survey
        ' save (11, 21, 6).
        If num < 1 Then
            SaveCurrentCoords = False
        Else
            mSavedCoords = tot.opDiv(num)
            SaveCurrentCoords = True
        End If

    End Function

    Public Sub RestoreCoords()
        ' Only the cached average is replaced; sources and the changed flag are untouched. A
        ' pending recalculation can therefore overwrite the restored value, and a NaN save makes
        ' avgPos NaN.
        avgPos = mSavedCoords
    End Sub

    ''' <summary>
    ''' Snapshot of one point's source list. ref holds the list as Object, and only
    ''' RestoreSourcesFromBlackBox casts it back.
    ''' </summary>
    Public Class SourcesBlackBox
        Public point As CubePuntoTopo
        Public ref As Object
    End Class

    ''' <summary>
    ''' Each item is cloned, so later edits to this point do not alter the snapshot.
    ''' </summary>
    Public Function GetSourcesBlackBox() As SourcesBlackBox
        Dim l As New List(Of PointCoordSource)(mOriginList.Count)
        For Each p As PointCoordSource In mOriginList
            l.Add(p.Clone)
        Next
        Return New SourcesBlackBox With {.point = Me, .ref = l}
    End Function

    Public Sub RestoreSourcesFromBlackBox(box As SourcesBlackBox)
        ' A box may only be restored into the point that produced it. Any other point throws.
        If Not ReferenceEquals(box.point, Me) Then Throw New Exception("Wrong box!")
        mOriginList.Clear()
        Dim l = CType(box.ref, List(Of PointCoordSource))
        For Each p In l
            ' Cloning again leaves the box intact, so the same snapshot can be restored more than
            ' once.
            mOriginList.Add(p.Clone)
        Next
        ' The restored sources may average differently, so the next Pos read recalculates. The
        ' owner is not notified.
        mOriginChanged = True
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Prevents a second Dispose from unregistering the point from its owner twice.
    ''' </summary>
    Private disposedValue As Boolean

    ''' <summary>
    ''' Only Dispose(True) unregisters from the owner. A call with disposing False just marks the
    ''' point as disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                mOwner.UnregisterPoint(Me)
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
