''' <summary>
''' Progetti di sezioni del documento (indici da 0).
''' </summary>
Public Class CubeProgettiSez
    Implements IDisposable
    Private mOwner As CubeBaseDocument
    ''' <summary>
    ''' ProgSez is a structure, so ProgSezByIndex hands back a copy. Editing that copy leaves the
    ''' stored project unchanged.
    ''' </summary>
    Private mProgetti As List(Of Types.ProgSez)

    Public Sub New(ByVal Owner As CubeBaseDocument)
        mOwner = Owner
        mProgetti = New List(Of Types.ProgSez)
    End Sub

    Public Function GetCount() As Integer
        Return mProgetti.Count
    End Function

    Public Function AddProgSez(ByRef prog As Types.ProgSez) As Integer
        ' The list stores its own copy of prog. The returned index is 0-based.
        mProgetti.Add(prog)
        Return mProgetti.Count - 1
    End Function

    Public Function ProgSezByIndex(ByVal index As Integer) As Types.ProgSez
        Return mProgetti.Item(index)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The elements are structures, so they are only dropped, not disposed.
        mProgetti = Nothing
        mOwner = Nothing
    End Sub
End Class
