''' <summary>
''' Modelli digitali del terreno del documento (indici da 0). Gli elementi sono strutture: per
''' cambiarne uno lo si rilegge con DEMByIndex e lo si riscrive con SetDEM.
''' </summary>
Public Class CubeDEMs
    Implements IDisposable
    Private mOwner As CubeBaseDocument
    Private mDEMs As List(Of Types.DEM)

    Public Sub New(ByVal Owner As CubeBaseDocument)
        mOwner = Owner
        mDEMs = New List(Of Types.DEM)
    End Sub

    Public Function GetDocument() As CubeBaseDocument
        Return mOwner
    End Function

    Public Function GetCount() As Integer
        Return mDEMs.Count
    End Function

    Public Function AddDEM(ByRef dem As Types.DEM) As Integer
        mDEMs.Add(dem)
        Return mDEMs.Count - 1
    End Function

    Public Function DEMByIndex(ByVal index As Integer) As Types.DEM
        Return mDEMs.Item(index)
    End Function

    Public Sub SetDEM(ByVal index As Integer, ByRef dem As Types.DEM)
        mDEMs.Item(index) = dem
    End Sub

    ''' <summary>
    ''' Come le immagini raster, contano solo i DEM su layer visibili.
    ''' </summary>
    Public Function Get3DLimits() As Types.coRect3d
        Get3DLimits.SetAllNaNs()
        Dim layers As CubeLayers = mOwner.GetLayers()
        For Each d In mDEMs
            If layers.IsLayerVisible(d.Layer) Then Get3DLimits.Add(d.Get3DLimits())
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mDEMs = Nothing
        mOwner = Nothing
    End Sub
End Class
