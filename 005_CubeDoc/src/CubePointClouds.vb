''' <summary>
''' Nuvole di punti del documento (indici da 0). Gli elementi sono strutture: per cambiarne una la
''' si rilegge con PointCloudByIndex e la si riscrive con SetPointCloud.
''' </summary>
Public Class CubePointClouds
    Implements IDisposable
    Private mOwner As CubeBaseDocument
    Private mNuvole As List(Of Types.NuvolaPunti)

    Public Sub New(ByVal Owner As CubeBaseDocument)
        mOwner = Owner
        mNuvole = New List(Of Types.NuvolaPunti)
    End Sub

    Public Function GetDocument() As CubeBaseDocument
        Return mOwner
    End Function

    Public Function GetCount() As Integer
        Return mNuvole.Count
    End Function

    Public Function AddPointCloud(ByRef nuvola As Types.NuvolaPunti) As Integer
        mNuvole.Add(nuvola)
        Return mNuvole.Count - 1
    End Function

    Public Function PointCloudByIndex(ByVal index As Integer) As Types.NuvolaPunti
        Return mNuvole.Item(index)
    End Function

    Public Sub SetPointCloud(ByVal index As Integer, ByRef nuvola As Types.NuvolaPunti)
        mNuvole.Item(index) = nuvola
    End Sub

    ''' <summary>
    ''' Contano le nuvole caricate su layer visibili.
    ''' </summary>
    Public Function Get3DLimits() As Types.coRect3d
        Get3DLimits.SetAllNaNs()
        Dim layers As CubeLayers = mOwner.GetLayers()
        For Each n In mNuvole
            If layers.IsLayerVisible(n.Layer) Then Get3DLimits.Add(n.Get3DLimits())
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mNuvole = Nothing
        mOwner = Nothing
    End Sub
End Class
