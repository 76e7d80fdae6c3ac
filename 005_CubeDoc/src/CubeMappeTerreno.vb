''' <summary>
''' Mappe del terreno del documento, in ordine di inserimento (indici da 0).
''' </summary>
Public Class CubeMappeTerreno
    Implements IDisposable
    ''' <summary>
    ''' Owner document, returned by GetDocument and cleared to Nothing by Dispose.
    ''' </summary>
    Private mOwner As CubeBaseDocument
    ''' <summary>
    ''' Maps kept in insertion order. Get3DLimits skips maps flagged by IsDeleted, so deleted maps
    ''' still keep their index.
    ''' </summary>
    Private mMappe As List(Of CubeMappaTerreno)

    Public Sub New(ByVal Owner As CubeBaseDocument)
        mOwner = Owner
        mMappe = New List(Of CubeMappaTerreno)
    End Sub

    Public Function GetDocument() As CubeBaseDocument
        Return mOwner
    End Function

    Public Function GetCount() As Integer
        Return mMappe.Count
    End Function

    ''' <summary>
    ''' The new map gets this collection as its owner and goes at the end of the list, so its index
    ''' is GetCount() - 1 right after the call.
    ''' </summary>
    Public Function AddNewMappaTerreno() As CubeMappaTerreno
        AddNewMappaTerreno = New CubeMappaTerreno(Me)
        mMappe.Add(AddNewMappaTerreno)
    End Function

    Public Function MappaTerrenoByIndex(ByVal index As Integer) As CubeMappaTerreno
        Return mMappe.Item(index)
    End Function

    Public Function Get3DLimits() As Types.coRect3d
        ' The result starts all NaN, so with no maps, or only deleted ones, the bounds stay NaN.
        ' Each Add then widens them with one live map's bounds.
        Get3DLimits.SetAllNaNs()
        For Each m In mMappe
            If Not m.IsDeleted() Then Get3DLimits.Add(m.Get3DLimits())
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' After the first Dispose the list is Nothing, so a second call returns here and does not
        ' dispose the maps twice.
        If IsNothing(mMappe) Then Exit Sub
        For Each m In mMappe
            m.Dispose()
        Next
        mMappe = Nothing
        mOwner = Nothing
    End Sub
End Class
