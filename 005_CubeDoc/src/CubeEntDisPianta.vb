' Holds a document's drawing entities in a 1-based array whose slot 0 every loop skips, beside a
' unique-ID database that finds an entity by its UID. New entities come from the shared
' AllocNewEntity, which reserves or reuses a UID and builds the concrete class for the enum value;
' the entity is then appended at the next index. RegisterCADEntity and UnregisterCADEntity are
' Friend hooks that keep the UID database in step with the entity objects. Selection walks,
' bounding limits and layer queries scan indexes 1 through the upper bound and read each entity's
' Sel, IsDeleted, EntityType and Layer.
Option Strict On
Option Explicit On
Option Infer Off

Public Class CubeEntDisPianta
   Implements IDisposable

   Private disposed As Boolean = False
   Private mOwner As CubeBaseDocument
   Private mCADEntUIDDB As CubeUniqueIDDatabase.CubeUIDDB(Of Types.Disegno)
   ''' <summary>
   ''' Slot 0 is a placeholder so entity indexes start at 1, and GetCount is the array length minus
   ''' one.
   ''' </summary>
   Private mEntDisPianta() As Types.Disegno

   Sub New(ByVal owner As CubeBaseDocument)
      mOwner = owner
      mCADEntUIDDB = New CubeUniqueIDDatabase.CubeUIDDB(Of Types.Disegno)("CADEntities", -1)
      ' Only the empty slot 0 exists at first, so GetCount returns 0 and the upper bound is 0.
      ReDim mEntDisPianta(0)
   End Sub

   Public Function GetDocument() As CubeBaseDocument
      Return mOwner
   End Function

   ''' <summary>
   ''' Only used by the child entity (Types.Disegno) to:
   ''' - register on UIDDB so it can found it by id
   ''' - to initialize the new ent with the correct id
   ''' - to set itself as a register entity in case of default constructor ()
   ''' </summary>
   ''' <param name="childEnt"></param>
   ''' <remarks></remarks>
   Friend Sub RegisterCADEntity(ByVal childEnt As Types.Disegno)
      ' RegisterObj receives the entity's current UID value and returns a record whose id is
      ' written back to the entity, so the entity ends up with whatever UID the database settles
      ' on.
      childEnt.SetUIDValue(mCADEntUIDDB.RegisterObj(childEnt, childEnt.GetUIDValue).id)
   End Sub

   ''' <summary>
   ''' Only used by the child entity (Types.Disegno) to:
   ''' - unregister an existing entity
   ''' </summary>
   ''' <param name="childEnt"></param>
   ''' <remarks></remarks>
   Friend Sub UnregisterCADEntity(ByVal childEnt As Types.Disegno)
      Dim uid As Long

      ' ResetUIDValue hands back the previous UID. A value of -1 means the entity held none, so
      ' nothing is removed from the database.
      uid = childEnt.ResetUIDValue
      If uid <> -1 Then
         mCADEntUIDDB.UnregisterByUIDValue(uid)
      End If
   End Sub

   Public Function CADEntityByUID(ByVal uid As Long) As Types.Disegno
      Return mCADEntUIDDB.ObjectByUIDValue(uid)
   End Function

   Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposed Then
         If disposing Then
            mOwner = Nothing
            mEntDisPianta = Nothing
         End If
      End If
      Me.disposed = True
   End Sub

   Public Overloads Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Simply add cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub

   Public Function GetCount() As Integer
      ' Length minus one discounts slot 0: after three additions the array has length 4 and the
      ' count is 3.
      Return mEntDisPianta.GetLength(0) - 1
   End Function

   ''' <summary>
   ''' There is no range check. Index 0 returns slot 0 (Nothing after construction), and an index
   ''' past the upper bound throws IndexOutOfRangeException.
   ''' </summary>
   Public Function EntDisPiantaByIndex(ByVal Index As Integer) As Types.Disegno
      'NON E' PREVISTO IL CONTROLLO PER IL SELECT CASE MA SI PUO USARE NEL FUTURO CON L'ARRAY
      Return mEntDisPianta(Index)
   End Function

   ''' <summary>
   ''' READ ONLY; do not modify entities (or object references) returned by this function
   ''' </summary>
   ''' <param name="Index"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Function EntDisPiantaByIndexNoThrow(ByVal Index As Integer) As Types.Disegno
      ' Slot 0 and anything past the last entity return Nothing instead of throwing. Because this
      ' uses Or, both bounds are always evaluated.
      If Index < 1 Or Index > mEntDisPianta.GetUpperBound(0) Then Return Nothing
      Return mEntDisPianta(Index)
   End Function

   Public Function AddNewEntityOfType_AutoUID(ByVal Type As Types.EntityTypeEnum) As Types.Disegno
      Return Me.AddNewEntityOfType_UseUID(Type, -1)
   End Function

   ''' <summary>
   ''' Nome usato dal programma per AddNewEntityOfType_AutoUID.
   ''' </summary>
   Public Function AddNewEntityOfType(ByVal Type As Types.EntityTypeEnum) As Types.Disegno
      Return Me.AddNewEntityOfType_UseUID(Type, -1)
   End Function

   ''' <summary>
   ''' Each typed helper relies on AllocNewEntity building the class that matches the enum value, so
   ''' the CType cast succeeds.
   ''' </summary>
   Public Function AddNewLineEntity_AutoUID() As Types.LineEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Line, -1), Types.LineEntity)
   End Function
   Public Function AddNewCircleEntity_AutoUID() As Types.CircleEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Circle, -1), Types.CircleEntity)
   End Function
   Public Function AddNewArcEntity_AutoUID() As Types.ArcEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Arc, -1), Types.ArcEntity)
   End Function
   Public Function AddNewPointEntity_AutoUID() As Types.PointEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Point, -1), Types.PointEntity)
   End Function
   Public Function AddNewIsoLineEntity_AutoUID() As Types.IsoLineEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.IsoLine, -1), Types.IsoLineEntity)
   End Function
   Public Function AddNewHatchEntity_AutoUID() As Types.HatchEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Hatch, -1), Types.HatchEntity)
   End Function
   Public Function AddNewPolylineEntity_AutoUID() As Types.PolylineEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Polyline, -1), Types.PolylineEntity)
   End Function
   Public Function AddNewFace3DEntity_AutoUID() As Types.Face3DEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Face3D, -1), Types.Face3DEntity)
   End Function
   Public Function AddNewTextEntity_AutoUID() As Types.TextEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Text, -1), Types.TextEntity)
   End Function
   Public Function AddNewCrossSectionEntity_AutoUID() As Types.CrossSectionEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.CrossSection, -1), Types.CrossSectionEntity)
   End Function
   Public Function AddNewDimensionEntity_AutoUID() As Types.DimensionEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Dimension, -1), Types.DimensionEntity)
   End Function
   Public Function AddNewMultipleCrossSectionEntity_AutoUID() As Types.MultipleCrossSectionEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.MultipleCrossSection, -1), Types.MultipleCrossSectionEntity)
   End Function
   Public Function AddNewZDimensionEntity_AutoUID() As Types.ZDimensionEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.ZDimension, -1), Types.ZDimensionEntity)
   End Function
   Public Function AddNewProfileEntity_AutoUID() As Types.ProfileEntity
      Return CType(Me.AddNewEntityOfType_UseUID(Types.EntityTypeEnum.Profile, -1), Types.ProfileEntity)
   End Function

   ''' <summary>
   ''' Allocates through AllocNewEntity, sets the type, then grows the array by one and stores the
   ''' entity at the new last index. With -1 the next database ID is reserved; any other value is
   ''' used as the UID as is.
   ''' </summary>
   Public Function AddNewEntityOfType_UseUID(ByVal Type As Types.EntityTypeEnum, Optional ByVal useThisUID As Long = -1) As Types.Disegno
      Dim NewEnt As Types.Disegno
      Dim j As Integer

      NewEnt = AllocNewEntity(Me, Type, useThisUID)
      ' For an enum value with no Case in AllocNewEntity, NewEnt is Nothing, and this assignment
      ' throws NullReferenceException before anything is appended.
      NewEnt.EntityType = Type
      j = mEntDisPianta.GetUpperBound(0) + 1
      ' ReDim Preserve copies the whole array, so each addition costs time proportional to the
      ' current count.
      ReDim Preserve mEntDisPianta(0 To j)
      mEntDisPianta(j) = NewEnt
      Return NewEnt
   End Function

   ''' <summary>
   ''' Registers an entity whose UID has already been assigned using AddNewEntityOfType_AutoUID()
   ''' </summary>
   ''' <param name="entity"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Function AddThisEntity(ByVal entity As Types.Disegno) As Integer
      Dim j As Integer

      j = mEntDisPianta.GetUpperBound(0) + 1
      ReDim Preserve mEntDisPianta(0 To j)
      mEntDisPianta(j) = entity
      Return j
   End Function

   ''' <summary>
   ''' No entity is added, just the structure is allocated and returned. The caller have to decide whether activating it using [AddThisEntity]
   ''' If you are going to discard it, you must call Dispose() to free the unused structure.
   ''' If a useThisUID value is specified, the entity will use the uid this value; it is intended to be used to reconstruct an entDisPianta starting from a dbf description
   ''' The procedure reserve the next unique ID for this entity even if the caller decide to discard it.
   ''' </summary>
   ''' <param name="Type"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Shared Function AllocNewEntity(ByVal owner As CubeEntDisPianta, ByVal Type As Types.EntityTypeEnum, ByVal useThisUID As Long) As Types.Disegno
      Dim NewEnt As Types.Disegno
      Dim uid As Long

      If useThisUID <> -1 Then
         uid = useThisUID
      Else
         uid = owner.mCADEntUIDDB.ReserveNextID
      End If

      ' Starting from Nothing means that an enum value with no matching Case, such as NullEntType,
      ' returns Nothing.
      NewEnt = Nothing
      Select Case Type
         Case Types.EntityTypeEnum.Line
            NewEnt = New Types.LineEntity(owner, uid)
         Case Types.EntityTypeEnum.Circle
            NewEnt = New Types.CircleEntity(owner, uid)
         Case Types.EntityTypeEnum.Arc
            NewEnt = New Types.ArcEntity(owner, uid)
         Case Types.EntityTypeEnum.Point
            NewEnt = New Types.PointEntity(owner, uid)
         Case Types.EntityTypeEnum.IsoLine
            NewEnt = New Types.IsoLineEntity(owner, uid)
         Case Types.EntityTypeEnum.Hatch
            NewEnt = New Types.HatchEntity(owner, uid)
         Case Types.EntityTypeEnum.Polyline
            NewEnt = New Types.PolylineEntity(owner, uid)
         Case Types.EntityTypeEnum.Face3D
            NewEnt = New Types.Face3DEntity(owner, uid)
         Case Types.EntityTypeEnum.Text
            NewEnt = New Types.TextEntity(owner, uid)
         Case Types.EntityTypeEnum.CrossSection
            NewEnt = New Types.CrossSectionEntity(owner, uid)
         Case Types.EntityTypeEnum.Dimension
            NewEnt = New Types.DimensionEntity(owner, uid)
         Case Types.EntityTypeEnum.MultipleCrossSection
            NewEnt = New Types.MultipleCrossSectionEntity(owner, uid)
         Case Types.EntityTypeEnum.ZDimension
            NewEnt = New Types.ZDimensionEntity(owner, uid)
         Case Types.EntityTypeEnum.Profile
            NewEnt = New Types.ProfileEntity(owner, uid)
      End Select

      Return NewEnt
   End Function

   'DELETE ALL ENTITIES AFTER "index"
   Public Sub DeleteAllPointsAfterIndex(ByVal index As Integer)
      Dim i As Integer
      Dim last As Integer
      ' Disposes and clears every entity above index, then shrinks the array so index becomes the
      ' upper bound; index 0 empties the container. When index is at the current upper bound, the
      ' loop does nothing. When index is above it, ReDim Preserve grows the array with Nothing
      ' slots.
      last = mEntDisPianta.GetUpperBound(0)
      For i = index + 1 To last
         mEntDisPianta(i).Dispose()
         mEntDisPianta(i) = Nothing
      Next
      ReDim Preserve mEntDisPianta(0 To index)
   End Sub

   ''' <summary>
   ''' Counts entities that are selected and not NullEntType. Because And evaluates both sides, Sel
   ''' is read even for null-type entries.
   ''' </summary>
   Public Function CountSelected() As Integer
      Dim Num As Integer = 0
      Dim i As Integer
      For i = 1 To mEntDisPianta.GetUpperBound(0)
         With mEntDisPianta(i)
            If .EntityType <> Types.EntityTypeEnum.NullEntType And .Sel Then
               Num = Num + 1
            End If
         End With
      Next
      CountSelected = Num
   End Function

   ''' <summary>
   ''' Scans forward from index 1. Returns the first selected, non-null-type entity through the
   ''' ByRef argument along with its index, or -1 and Nothing when none is selected. To iterate,
   ''' call this first, then pass each returned index to GetNextSelected until it gives -1.
   ''' </summary>
   Public Function GetFirstSelected(ByRef firstEntSelect As Types.Disegno) As Integer
      Dim i As Integer
      For i = 1 To mEntDisPianta.GetUpperBound(0)
         With mEntDisPianta(i)
            If .EntityType <> Types.EntityTypeEnum.NullEntType And .Sel Then
               firstEntSelect = mEntDisPianta(i)
               Return i
            End If
         End With
      Next
      firstEntSelect = Nothing
      Return -1
   End Function

   ''' <summary>
   ''' Searches strictly after currIndex, so passing 0 behaves like GetFirstSelected.
   ''' </summary>
   Public Function GetNextSelected(ByVal currIndex As Integer, ByRef nextEntSelect As Types.Disegno) As Integer
      Dim i As Integer
      For i = currIndex + 1 To mEntDisPianta.GetUpperBound(0)
         With mEntDisPianta(i)
            If .EntityType <> Types.EntityTypeEnum.NullEntType And .Sel Then
               nextEntSelect = mEntDisPianta(i)
               Return i
            End If
         End With
      Next
      nextEntSelect = Nothing
      Return -1
   End Function

   ''' <summary>
   ''' Walks backward from currIndex - 1 down to 1. For currIndex 1 or less the loop never runs and
   ''' -1 is returned; a currIndex more than one above the upper bound throws on the first access.
   ''' </summary>
   Public Function GetPrevSelected(ByVal currIndex As Integer, ByRef prevEntSelect As Types.Disegno) As Integer
      Dim i As Integer
      For i = currIndex - 1 To 1 Step -1
         With mEntDisPianta(i)
            If .EntityType <> Types.EntityTypeEnum.NullEntType And .Sel Then
               prevEntSelect = mEntDisPianta(i)
               Return i
            End If
         End With
      Next
      prevEntSelect = Nothing
      Return -1
   End Function

   ''' <summary>
   ''' Clears Sel on every slot from 1 up, null-type entries included. Any exception, such as a
   ''' Nothing slot, ends the loop silently, so entities after that point keep their selection.
   ''' </summary>
   Public Sub UnselectAll()
      Dim i As Integer
      Try
         For i = 1 To mEntDisPianta.GetUpperBound(0)
            mEntDisPianta(i).Sel = False
         Next i
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Unlike UnselectAll, this skips NullEntType entries and does not catch exceptions.
   ''' </summary>
   Public Sub SelectAll()
      With mEntDisPianta
         Dim ent As Types.Disegno
         Dim i As Integer
         For i = 1 To .GetUpperBound(0)
            ent = mEntDisPianta(i)
            If ent.EntityType <> Types.EntityTypeEnum.NullEntType Then
               ent.Sel = True
            End If
         Next
      End With
   End Sub

   ''' <summary>
   ''' Exchanges two slots, changing storage order only. Indexes are not checked, and UIDs stay with
   ''' their entities.
   ''' </summary>
   Public Sub SwapEntities(ByVal index1 As Integer, ByVal index2 As Integer)
      Dim ent As Types.Disegno
      ent = mEntDisPianta(index1)
      mEntDisPianta(index1) = mEntDisPianta(index2)
      mEntDisPianta(index2) = ent
   End Sub

   ''' <summary>
   ''' Disposes each entity and resets the array to the lone slot 0. This method does not itself
   ''' touch the UID database.
   ''' </summary>
   Public Sub DeleteAll()
      Dim i As Integer
      For i = 1 To mEntDisPianta.GetUpperBound(0)
         mEntDisPianta(i).Dispose()
      Next i
      ReDim mEntDisPianta(0)
   End Sub

   Public Function Get3DLimits() As Types.coRect3d
      Dim layers As CubeLayers
      Dim Limits As Types.coRect3d
      Dim ent As Types.Disegno
      Dim entLimits As Types.coRect3d
      Dim i As Integer

      ' Starts from all-NaN limits and merges the box of each entity that is not deleted and whose
      ' layer is visible; if no entity qualifies, the result stays all NaN. ent.Layer indexes the
      ' document's layers directly, so it must lie between 1 and the layer count.
      Limits.SetAllNaNs()
      layers = Me.GetDocument().GetLayers()
      For i = 1 To Me.GetCount
         ent = EntDisPiantaByIndex(i)
         If Not ent.IsDeleted AndAlso layers.LayerByIndex(ent.Layer).Visibile Then
            entLimits = ent.Get3DLimits
            Limits.Add(entLimits)
         End If
      Next i
      Return Limits
   End Function

   ''' <summary>
   ''' Collects, without duplicates, the layers that hold at least one non-deleted entity of
   ''' entType, optionally only visible ones. The scan stops as soon as every layer has been found.
   ''' Example: with 3 layers, finding matching entities on layers 2, 1 and 3 ends the loop at the
   ''' third hit.
   ''' </summary>
   Public Function GetListOfLayersContainingThisTypeOfEntity(ByVal entType As Types.EntityTypeEnum, ByVal onlyVisibleLayers As Boolean) As Generic.List(Of Types.Layer)
      Dim layers As CubeLayers
      Dim ent As Types.Disegno
      Dim currLayer As Types.Layer
      Dim listLayers As New Generic.List(Of Types.Layer)(64)
      Dim i As Integer

      layers = GetDocument.GetLayers()
      For i = 1 To Me.GetCount
         ent = Me.EntDisPiantaByIndex(i)
         If ent.IsDeleted = False Then
            If ent.EntityType = entType Then
               currLayer = layers.LayerByIndex(ent.Layer)
               ' Not onlyVisibleLayers Or Visibile: when the flag is False, every layer qualifies.
               If Not (onlyVisibleLayers) Or (currLayer.Visibile) Then
                  If Not listLayers.Contains(currLayer) Then
                     listLayers.Add(currLayer)
                     If listLayers.Count = layers.GetCount Then
                        Exit For
                     End If
                  End If
               End If
            End If
         End If
      Next

      Return listLayers
   End Function

   ''' <summary>
   ''' Builds a new container for doc, or for this container's document when doc is Nothing. It
   ''' copies each non-deleted entity, or only the selected ones when onlySelected is True. Skipped
   ''' entities leave no gaps, so indexes in the clone are compacted.
   ''' </summary>
   Public Function Clone(ByVal onlySelected As Boolean, Optional ByVal doc As CubeBaseDocument = Nothing) As CubeEntDisPianta
      Dim cloneEnt As Types.Disegno
      Dim currEnt As Types.Disegno
      Dim clonedEntDisPianta As CubeEntDisPianta
      Dim i As Integer

      If IsNothing(doc) Then
         doc = Me.GetDocument
      End If
      clonedEntDisPianta = New CubeEntDisPianta(doc)

      For i = 1 To Me.GetCount
         currEnt = Me.EntDisPiantaByIndex(i)
         If Not (currEnt.IsDeleted) AndAlso (Not (onlySelected) Or currEnt.Sel) Then
            ' Allocating through the clone reserves the ID in the clone's own database. CopyTo
            ' then fills the new entity before it is appended.
            cloneEnt = AllocNewEntity(clonedEntDisPianta, currEnt.EntityType, -1)
            currEnt.CopyTo(cloneEnt, True)
            clonedEntDisPianta.AddThisEntity(cloneEnt)
         End If
      Next

      Return clonedEntDisPianta
   End Function

End Class
