''' <summary>
''' Piani di calcolo del documento, in ordine di inserimento (indici da 0).
''' </summary>
Public Class CubePianiDiCalcolo
    Implements IDisposable
    Private mOwner As CubeBaseDocument
    ''' <summary>
    ''' Calculation planes kept in insertion order. Each is disposed with this collection.
    ''' </summary>
    Private mPiani As List(Of CubePianoCalcolo)

    Public Sub New(ByVal Owner As CubeBaseDocument)
        mOwner = Owner
        mPiani = New List(Of CubePianoCalcolo)
    End Sub

    Public Function GetDocument() As CubeBaseDocument
        Return mOwner
    End Function

    Public Function GetCount() As Integer
        Return mPiani.Count
    End Function

    ''' <summary>
    ''' The plane is created with this collection as owner and appended, so its 0-based index equals
    ''' GetCount() - 1 right after the call.
    ''' </summary>
    Public Function AddNewPianoCalcolo() As CubePianoCalcolo
        AddNewPianoCalcolo = New CubePianoCalcolo(Me)
        mPiani.Add(AddNewPianoCalcolo)
    End Function

    Public Function PianoCalcoloByIndex(ByVal index As Integer) As CubePianoCalcolo
        ' An index outside 0 to GetCount() - 1 makes List.Item throw ArgumentOutOfRangeException.
        Return mPiani.Item(index)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose runs once: afterwards mPiani is Nothing and later calls return at once.
        If IsNothing(mPiani) Then Exit Sub
        For Each p In mPiani
            p.Dispose()
        Next
        mPiani = Nothing
        mOwner = Nothing
    End Sub
End Class
