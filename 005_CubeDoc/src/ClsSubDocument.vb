''' <summary>
''' Represents a child document held by a CubeSubDocuments collection, which is itself tied to one
''' CubeDocument. The collection creates each sub-document through AddNewSubDocument, keeps them in
''' insertion order, and disposes them when they are deleted by index or when the collection is
''' disposed. A sub-document marked Deleted stays in the list. Only SubDocByIndexSkipDeleted looks
''' at the flag; raw index access and the type-GUID searches still return such entries.
''' </summary>
Public Class CubeSubDocument
    Inherits CubeBaseDocument

    Protected mOwner As CubeSubDocuments
    Protected mDeleted As Boolean
    Protected mName As String

    Public Sub New(owner As CubeSubDocuments, docTypeGUID As String, options As CreateCubeBaseDocumentOptions)
        ' The base document is built against the collection's main document, so owner must not be
        ' Nothing.
        MyBase.New(owner.MainDocument, docTypeGUID, options)
        mOwner = owner
        mDeleted = False
        mName = ""
    End Sub

    Public ReadOnly Property MainDocument() As CubeDocument
        Get
            Return mOwner.MainDocument
        End Get
    End Property

    Public ReadOnly Property Owner() As CubeSubDocuments
        Get
            Return mOwner
        End Get
    End Property

    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(value As String)
            ' Nothing is stored as an empty string, so Name never returns Nothing.
            mName = If(IsNothing(value), "", value)
        End Set
    End Property

    Public Property Deleted() As Boolean
        Get
            Return mDeleted
        End Get
        Set(value As Boolean)
            mDeleted = value
        End Set
    End Property

    Protected Overrides Sub InternalDocDispose()
        MyBase.InternalDocDispose()
    End Sub
End Class

Public Class CubeSubDocuments
    Implements IDisposable

    Private mOwner As CubeDocument
    Protected mSubDocs As List(Of CubeSubDocument)

    Public Sub New(owner As CubeDocument)
        mOwner = owner
        mSubDocs = New List(Of CubeSubDocument)
    End Sub

    Public ReadOnly Property MainDocument() As CubeDocument
        Get
            Return mOwner
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mSubDocs.Count
        End Get
    End Property

    Public Function SubDocByIndex(index As Integer) As CubeSubDocument
        Return mSubDocs(index)
    End Function

    ''' <summary>
    ''' The index counts from one over entries whose Deleted flag is False. With entries [deleted,
    ''' A, B], index 2 skips the first, drops to 1 at A and to 0 at B, so B is returned. An index of
    ''' zero or less, or one beyond the live entries, returns Nothing.
    ''' </summary>
    Public Function SubDocByIndexSkipDeleted(index As Integer) As CubeSubDocument
        Dim sd As CubeSubDocument
        Dim i As Integer

        For i = 0 To mSubDocs.Count - 1
            sd = mSubDocs(i)
            If Not sd.Deleted Then
                index -= 1
                If index = 0 Then
                    Return sd
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Appends to the end, so the new sub-document's raw index equals the previous Count.
    ''' </summary>
    Public Function AddNewSubDocument(docTypeGUID As String, options As CubeBaseDocument.CreateCubeBaseDocumentOptions, name As String) As CubeSubDocument
        Dim sd As New CubeSubDocument(Me, docTypeGUID, options)
        sd.Name = name
        mSubDocs.Add(sd)
        Return sd
    End Function

    ''' <summary>
    ''' The index is a raw list position that includes Deleted entries. Removal comes before
    ''' disposal, so later entries shift down by one.
    ''' </summary>
    Public Sub DeleteSubDocumentByIndex(index As Integer)
        Dim sd As CubeSubDocument = mSubDocs.Item(index)
        mSubDocs.RemoveAt(index)
        sd.Dispose()
    End Sub

    ''' <summary>
    ''' Starts a scan that NextSubDocByDocTypeGUID continues. On return, index holds the position of
    ''' the match, or -1 when there is none.
    ''' </summary>
    Public Function FirstSubDocByDocTypeGUID(docTypeGUID As String, ByRef index As Integer) As CubeSubDocument
        index = 0
        While index < mSubDocs.Count
            Dim sd As CubeSubDocument = mSubDocs.Item(index)
            If sd.IsDocOfTypeByGUID(docTypeGUID) Then
                Return sd
            End If
            index += 1
        End While

        index = -1
        Return Nothing
    End Function

    ''' <summary>
    ''' Resumes after the position left in index. A negative index returns Nothing at once, and
    ''' reaching the end sets index to -1 so the caller's loop stops.
    ''' </summary>
    Public Function NextSubDocByDocTypeGUID(docTypeGUID As String, ByRef index As Integer) As CubeSubDocument
        If index >= 0 Then
            While index + 1 < mSubDocs.Count
                index += 1
                Dim sd As CubeSubDocument = mSubDocs.Item(index)
                If sd.IsDocOfTypeByGUID(docTypeGUID) Then
                    Return sd
                End If
            End While
        End If
        index = -1
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the First/Next pair until Nothing, collecting every match in list order, Deleted ones
    ''' included.
    ''' </summary>
    Public Function GetAllDocsByDocTypeGUId(docTypeGUID As String) As List(Of CubeSubDocument)
        Dim result As New List(Of CubeSubDocument)

        Dim index As Integer
        Dim sd As CubeSubDocument = FirstSubDocByDocTypeGUID(docTypeGUID, index)
        While Not IsNothing(sd)
            result.Add(sd)
            sd = NextSubDocByDocTypeGUID(docTypeGUID, index)
        End While

        Return result
    End Function

    ' inspired from new VS2010 class
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call disposes the children; afterwards mSubDocs is Nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' free other state (managed objects).
                If Not IsNothing(mSubDocs) Then
                    For Each sd As CubeSubDocument In mSubDocs
                        sd.Dispose()
                    Next
                    mSubDocs.Clear()
                    mSubDocs = Nothing
                End If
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
