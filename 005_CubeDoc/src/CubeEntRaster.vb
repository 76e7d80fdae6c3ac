Option Strict Off
Option Explicit On

''' <summary>
''' Keeps raster images in a 1-based array. Slot 0 is never used, and valid indices run from 1 to
''' GetCount.
''' </summary>
Public Class CubeEntRaster
   Implements IDisposable

   Private disposed As Boolean = False
   Private mOwner As CubeBaseDocument
   'Oggetto contenente tutte le entitą di tipo RASTER
   Private mEntRaster() As Types.RasterImage

   Sub New(ByVal owner As CubeBaseDocument)
      mOwner = owner
      ReDim mEntRaster(0)
   End Sub

   Public Function GetDocument() As CubeBaseDocument
      Return mOwner
   End Function

   Public Function GetCount() As Integer
      Return mEntRaster.GetLength(0) - 1
   End Function

   Public Function EntRasterByIndex(ByVal Index As Integer) As Types.RasterImage
      'NON E' PREVISTO IL CONTROLLO PER IL SELECT CASE MA SI PUO USARE NEL FUTURO CON L'ARRAY
      Return mEntRaster(Index)
   End Function

   ''' <summary>
   ''' READ ONLY; do not modify entities (or object references) returned by this function
   ''' </summary>
   ''' <param name="Index"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Function EntRasterByIndexNoThrow(ByVal Index As Integer) As Types.RasterImage
      'NON E' PREVISTO IL CONTROLLO PER IL SELECT CASE MA SI PUO USARE NEL FUTURO CON L'ARRAY
      If Index < 1 Or Index > mEntRaster.GetUpperBound(0) Then Return Nothing
      Return mEntRaster(Index)
   End Function

   Public Function AddNewEntRaster() As Types.RasterImage
      Dim NewEnt As Types.RasterImage
      Dim j As Integer

      NewEnt = New Types.RasterImage(Me)
      j = mEntRaster.GetUpperBound(0) + 1
      ReDim Preserve mEntRaster(0 To j)
      mEntRaster(j) = NewEnt
      Return NewEnt
   End Function

   Public Function AddNewEntRasterAndGetIndex() As Integer
      Dim entRaster As Types.RasterImage

      entRaster = AddNewEntRaster()
      ' Searches again after the append, so this returns GetCount.
      Return EntRasterIndexByEntRasterRef(entRaster)
   End Function

   Public Function EntRasterIndexByEntRasterRef(ByVal R As Types.RasterImage) As Integer
      Dim i As Integer

      For i = 1 To mEntRaster.GetUpperBound(0)
         If (mEntRaster(i) Is R) Then Return i
      Next

      Return -1
   End Function

   'Aggiunge un'entita giŕ allocata nel documento
   Public Function AddThisEntRaster(ByVal R As Types.RasterImage) As Integer
      Dim j As Integer

      ' Returns -1 when the same reference is already stored, so an image never takes two slots.
      If EntRasterIndexByEntRasterRef(R) > 0 Then Return -1

      j = mEntRaster.GetUpperBound(0) + 1
      ReDim Preserve mEntRaster(0 To j)
      mEntRaster(j) = R
      Return j
   End Function

   Public Sub DeleteAllEntRasterAfterIndex(ByVal index As Integer)
      ' Only shrinks the array; unlike DeleteAllPointsAfterIndex, the removed images are not
      ' disposed.
      ReDim Preserve mEntRaster(0 To index)
   End Sub

   Public Function Clone() As CubeEntRaster
      Dim cloneEntRaster As CubeEntRaster
      Dim cloneRasterImg As Types.RasterImage
      Dim currRasterImg As Types.RasterImage
      Dim i As Integer

      cloneEntRaster = New CubeEntRaster(mOwner)
      For i = 1 To Me.GetCount
         currRasterImg = mEntRaster(i)
         cloneRasterImg = currRasterImg.Clone
         cloneEntRaster.AddThisEntRaster(cloneRasterImg)
      Next

      Return cloneEntRaster
   End Function

   Public Sub SwapImageOrder(ByVal i1 As Integer, ByVal i2 As Integer)
      Dim raster As Types.RasterImage
      raster = mEntRaster(i1)
      mEntRaster(i1) = mEntRaster(i2)
      mEntRaster(i2) = raster
   End Sub

   Public Sub DisposeAllBitmaps()
      Dim i As Integer

      For i = 1 To mEntRaster.GetUpperBound(0)
         If Not IsNothing(mEntRaster(i).Bmp) Then
            mEntRaster(i).Bmp.Dispose()
         End If
      Next
   End Sub

   Public Function Get3DLimits() As Types.coRect3d
      Dim layers As CubeLayers
      Dim Limits As Types.coRect3d
      Dim raster As Types.RasterImage
      Dim i As Integer

      Limits.SetAllNaNs()
      layers = mOwner.GetLayers()
      For i = 1 To Me.GetCount
         raster = mEntRaster(i)
         ' Images on layer 0 or below, or on hidden layers, are skipped. Every counted image needs
         ' a Bmp, because its pixel size is read.
         If raster.Layer > 0 AndAlso layers.IsLayerVisible(raster.Layer) Then
            Limits.Add(raster.Origine.x, raster.Origine.y, 0)
            ' The far corner is the origin plus the pixel size times the scale, with z fixed at 0.
            ' Example: origin (10,20), 200x100 px at scale 0.5 gives a corner of (110,70).
            Limits.Add(raster.Origine.x + (raster.Bmp.Width * raster.FattScalaX), raster.Origine.y + (raster.Bmp.Height * raster.FattScalaY), 0)
         End If
      Next i

      Return Limits
   End Function

#Region " IDisposable Support "

   Private disposedValue As Boolean = False        ' To detect redundant calls

   ' IDisposable
   Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
         If disposing Then
            ' Bitmaps are released before the array is dropped, because afterwards they can no
            ' longer be reached from here.
            Me.DisposeAllBitmaps()
            mEntRaster = Nothing
            mOwner = Nothing
         End If
      End If
      Me.disposedValue = True
   End Sub

#End Region

#Region " IDisposable Support "

   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Public Overloads Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Me.Dispose(True)
   End Sub

#End Region

End Class
