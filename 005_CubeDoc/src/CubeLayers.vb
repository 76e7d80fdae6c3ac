' Keeps a document's layers in a 1-based array with slot 0 unused, along with the active layer's
' index and a modified flag. Additions, replacements, truncations and bulk visibility or lock
' changes set the flag, while Clone clears it. Names are matched case-insensitively, and
' AddNewLayer appends a number to a name already in use. Clone and RestoreFromClone copy the
' layers one by one using each layer's own Clone, so a snapshot can be taken and written back
' later.
Option Strict Off
Option Explicit On

Imports AppShared

Public Class CubeLayers
   Implements IDisposable

   Private disposed As Boolean = False
   Private mModified As Boolean = False
   Private mLayers() As Types.Layer
   ''' <summary>
   ''' This is a 1-based index into mLayers; 0 means no active layer, which is the state when the
   ''' constructor creates no layer zero.
   ''' </summary>
   Private mActiveLayerIndex As Short

   ''' <summary>
   ''' With createLayer0, the default layer gets index 1 and becomes active. AddNewLayer sets the
   ''' modified flag, which is cleared again unless setModified is True.
   ''' </summary>
   Sub New(ByVal createLayer0 As Boolean, Optional ByVal setModified As Boolean = False)
      ReDim mLayers(0)
      If createLayer0 Then
         CreateLayerZero()
         mActiveLayerIndex = 1
         If Not setModified Then
            Me.SetNotModified()
         End If
      Else
         mActiveLayerIndex = 0
      End If
   End Sub

   Public Function GetActiveLayerIndex() As Short
      Return Me.mActiveLayerIndex
   End Function

   ''' <summary>
   ''' Accepts only 1 through the current count; any other value returns False and keeps the old
   ''' index. Example: with 2 layers, index 3 is refused.
   ''' </summary>
   Public Function SetActiveLayerIndex(ByVal index As Short) As Boolean
      If index < 1 Or index > mLayers.GetUpperBound(0) Then
         Return False
      Else
         mActiveLayerIndex = index
         Return True
      End If
   End Function

   ''' <summary>
   ''' An active index past the end, for instance after layers were truncated, falls back to layer
   ''' 1, and that fallback also throws when no layers exist. An active index of 0 returns the empty
   ''' slot 0 rather than falling back.
   ''' </summary>
   Public Function GetActiveLayer() As Types.Layer
      Try
         Return mLayers(mActiveLayerIndex)
      Catch ex As Exception
         Return mLayers(1)
      End Try
   End Function

   Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposed Then
         If disposing Then
            Me.mLayers = Nothing
            Me.mActiveLayerIndex = 0
         End If
      End If
      Me.disposed = True
   End Sub

   Public Overloads Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Simply add cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub

   Public Function IsModified() As Boolean
      Return mModified
   End Function

   Public Sub SetModified()
      mModified = True
   End Sub

   Public Sub SetNotModified()
      mModified = False
   End Sub

   Public Function GetCount() As Integer
      Return mLayers.GetLength(0) - 1
   End Function

   Public Function LayerExists(ByVal Nome As String) As Boolean
      Return (Not (IsNothing(LayerByName(Nome))))
   End Function

   ''' <summary>
   ''' There is no range check here; LayerByIndexNoThrow is the checked variant.
   ''' </summary>
   Public Function LayerByIndex(ByVal Index As Integer) As Types.Layer
      Return mLayers(Index)
   End Function

   ''' <summary>
   ''' READ ONLY; do not modify layers (or object references) returned by this function
   ''' </summary>
   ''' <param name="Index"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Function LayerByIndexNoThrow(ByVal Index As Integer) As Types.Layer
      If Index < 1 Or Index > mLayers.GetUpperBound(0) Then Return Nothing
      Return mLayers(Index)
   End Function

   ''' <summary>
   ''' The name parameter is used to create a new layer; if the layername already exists,
   ''' a new name is generated adding a progressive number (the layer name will be the same
   ''' of an existing one except for the last number)
   ''' </summary>
   ''' <param name="NomeLayer"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Function AddNewLayer(ByVal NomeLayer As String) As Types.Layer
      Dim NewLayer As Types.Layer
      Dim i As Integer
      Dim progr As Integer
      Dim newName As String

      ' Duplicate names are found case-insensitively. Numbering starts at 2 and is appended
      ' without a separator: if "Walls" and "Walls2" exist, the new layer is named "Walls3".
      i = LayerIndexByName(NomeLayer)
      If i > 0 Then
         'layer already exists, assign a new name
         newName = NomeLayer
         progr = 1
         Do
            progr += 1
            newName = NomeLayer & progr
            i = LayerIndexByName(newName)
         Loop While i > 0
         NomeLayer = newName
      End If

      ' The new layer keeps the Types.Layer defaults apart from its name. It is appended at upper
      ' bound + 1, and the modified flag is set.
      NewLayer = New Types.Layer(Me)
      NewLayer.Nome = NomeLayer
      i = mLayers.GetUpperBound(0) + 1
      ReDim Preserve mLayers(0 To i)
      mLayers(i) = NewLayer
      Me.SetModified()
      Return NewLayer
   End Function

   ''' <summary>
   ''' Sets default values are assigned, the caller should assign the correct values if needed
   ''' </summary>
   ''' <param name="NomeLayer"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Function AddNewLayerAndGetIndex(ByVal NomeLayer As String) As Integer
      Dim layerItem As Types.Layer

      ' Recovers the index by searching for the reference; since the layer was just appended, this
      ' is the new upper bound.
      layerItem = AddNewLayer(NomeLayer)
      Return LayerIndexByLayerRef(layerItem)
   End Function

   ''' <summary>
   ''' The first match in index order wins, and case is ignored, so "layer1" finds "Layer1".
   ''' </summary>
   Public Function LayerByName(ByVal NomeLayer As String) As Types.Layer
      Dim i As Integer
      For i = 1 To mLayers.GetUpperBound(0)
         If String.Compare(mLayers(i).Nome, NomeLayer, True) = 0 Then Return mLayers(i)
      Next i
      Return Nothing
   End Function

   ''' <summary>
   ''' Returns the existing layer if found, keeping its attributes. Otherwise, only when Nuovo is
   ''' True, it adds a layer with the default style: colour 7 when SfondoGrafica is 0, colour 0 for
   ''' any other value. With Nuovo False and no match, it returns Nothing.
   ''' </summary>
   Public Function LayerByNameEx(ByVal NomeLayer As String, ByVal Nuovo As Boolean, ByVal SfondoGrafica As Integer) As Types.Layer
      Dim AddedLayer As Types.Layer
      AddedLayer = LayerByName(NomeLayer)
      If (IsNothing(AddedLayer)) Then
         If (Nuovo) Then
            AddedLayer = AddNewLayer(NomeLayer)
            'aggiunta ----------------
            If SfondoGrafica = 0 Then
               AddedLayer.Colore = 7
            Else
               AddedLayer.Colore = 0
            End If
            AddedLayer.No_print = False
            AddedLayer.Visibile = True
            AddedLayer.Spessore = 1
            AddedLayer.Bloccato = False
            AddedLayer.Tipo_linea = 0
            AddedLayer.LineTypeScale = 1
            '----------------
         End If
      End If
      Return AddedLayer
   End Function

   ''' <summary>
   ''' Returns -1 rather than 0 when the name is absent, so callers test for a value above 0, as
   ''' AddNewLayer does.
   ''' </summary>
   Public Function LayerIndexByName(ByVal NomeLayer As String) As Integer
      Dim i As Integer
      For i = 1 To mLayers.GetUpperBound(0)
         If String.Compare(mLayers(i).Nome, NomeLayer, True) = 0 Then Return i
      Next i
      Return -1
   End Function

   Public Function LayerIndexByLayerRef(ByVal L As Types.Layer) As Integer
      Dim i As Integer

      For i = 1 To mLayers.GetUpperBound(0)
         If (mLayers(i) Is L) Then Return i
      Next

      Return -1
   End Function

   'Aggiunge un layer giŕ allocato nel documento
   Public Function AddThisLayer(ByVal L As Types.Layer) As Integer
      Dim i As Integer

      ' A layer already present by reference is refused with -1 and nothing changes. Otherwise it
      ' is appended and its new index returned.
      If LayerIndexByLayerRef(L) > 0 Then Return -1

      i = mLayers.GetUpperBound(0) + 1
      ReDim Preserve mLayers(0 To i)
      mLayers(i) = L
      Me.SetModified()
      Return i
   End Function

   ''' <summary>
   ''' Keeps slots 0 through index, so index 0 empties the list. The active index is not adjusted
   ''' and may now point past the end; GetActiveLayer then falls back to layer 1.
   ''' </summary>
   Public Sub DeleteAllLayersAfterIndex(ByVal index As Integer)
      ReDim Preserve mLayers(0 To index)
      Me.SetModified()
   End Sub

   ''' <summary>
   ''' Overwrites in place with no range check, so index must be an existing slot.
   ''' </summary>
   Public Sub ReplaceLayer(ByVal index As Integer, ByVal layer As Types.Layer)
      mLayers(index) = layer
      Me.SetModified()
   End Sub

   ''' <summary>
   ''' Adds the default layer, named from MsgLoader, with the same style LayerByNameEx applies when
   ''' SfondoGrafica is 0. If that name is already taken, AddNewLayer gives it a numeric suffix.
   ''' </summary>
   Public Sub CreateLayerZero()
      Dim layerZero As Types.Layer
      'Sfondo Grafica = Bianco

      layerZero = AddNewLayer(MsgLoader.GetMsg(2679))
      'aggiunta ----------------
      layerZero.Colore = 7
      layerZero.No_print = False
      layerZero.Visibile = True
      layerZero.Spessore = 1
      layerZero.Bloccato = False
      layerZero.Tipo_linea = 0
      layerZero.LineTypeScale = 1
      '----------------
   End Sub

   ''' <summary>
   ''' Starts with no layer zero and appends a clone of each layer in order, so indexes match. It
   ''' then clears the flag that AddThisLayer set. The active index is not copied and stays 0.
   ''' </summary>
   Public Function Clone() As CubeLayers
      Dim cloneLayers As CubeLayers
      Dim cloneLayer As Types.Layer
      Dim currLayer As Types.Layer
      Dim i As Integer

      cloneLayers = New CubeLayers(False)
      For i = 1 To Me.GetCount
         currLayer = mLayers(i)
         cloneLayer = currLayer.Clone
         cloneLayers.AddThisLayer(cloneLayer)
      Next
      cloneLayers.SetNotModified()

      Return cloneLayers
   End Function

   ''' <summary>
   ''' Empties this list and appends clones of c's layers in order, so indexes match those in c. The
   ''' modified flag ends True because the truncation and each addition set it, and the active index
   ''' is kept as is.
   ''' </summary>
   Public Sub RestoreFromClone(ByVal c As CubeLayers)
      Dim i As Integer
      Dim count As Integer
      Dim cloneLayer As Types.Layer

      DeleteAllLayersAfterIndex(0)
      count = c.GetCount
      For i = 1 To count
         cloneLayer = c.LayerByIndex(i).Clone
         AddThisLayer(cloneLayer)
      Next
   End Sub

   ''' <summary>
   ''' The flag is set once after the loop, even when there are no layers.
   ''' </summary>
   Public Sub SetAllVisible(ByVal visible As Boolean)
      Dim count As Integer
      Dim i As Integer

      count = mLayers.GetUpperBound(0)
      For i = 1 To count
         mLayers(i).Visibile = visible
      Next
      Me.SetModified()
   End Sub

   Public Sub SetAllLocked(ByVal locked As Boolean)
      Dim count As Integer
      Dim i As Integer

      count = mLayers.GetUpperBound(0)
      For i = 1 To count
         mLayers(i).Bloccato = locked
      Next
      Me.SetModified()
   End Sub

   ''' <summary>
   ''' The range check makes 0, negative indexes and indexes past the end count as not visible.
   ''' </summary>
   Public Function IsLayerVisible(ByVal index As Integer) As Boolean
      If index < 1 Or index > mLayers.GetUpperBound(0) Then Return False

      Return mLayers(index).Visibile
   End Function

End Class
