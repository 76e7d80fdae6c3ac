''' <summary>Tabella dei tipi di linea.</summary>
Public Class CubeLineTable
    Implements IDisposable


#Region "Private fields"

    Private disposed As Boolean = False
    ''' <summary>
    ''' Starts as an empty array, so counts are 0 and the lookup loops run zero times before
    ''' anything is added.
    ''' </summary>
    Private mLineTable(-1) As Types.TipoLinea

#End Region


#Region "Deallocazione"
    ''' <summary>Deallocate the collection.</summary>
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not (Me.disposed) Then
            If (disposing) Then
                ' After disposal, members that read the array throw NullReferenceException.
                Me.mLineTable = Nothing
            End If
            Me.disposed = True
        End If
    End Sub
    ''' <summary>Deallocate the collection.</summary>
    Public Overloads Sub Dispose() _
      Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


#Region "Gestione delle linee"
    ''' <summary>Get the number of line types.</summary>
    Public Function GetCount() As Integer
        Return mLineTable.GetLength(0)
    End Function

    ''' <summary>Get the line type by index.</summary>
    ''' <param name="Index">Index of line type (zero based).</param>
    Public Function LineTypeByIndex(ByVal Index As Integer) As Types.TipoLinea
        Return Me.mLineTable(Index)
    End Function

    ''' <summary>Get the line type by index, or Nothing if the index is out of range.</summary>
    ''' <param name="Index">Index of line type (zero based).</param>
    Public Function LineTypeByIndexNoThrow(ByVal Index As Integer) As Types.TipoLinea
        If Index < 0 Or Index > mLineTable.GetUpperBound(0) Then
            Return Nothing
        Else
            Return Me.mLineTable(Index)
        End If
    End Function

    ''' <summary>Return the line type index by name.</summary>
    ''' <param name="NomeTipoLin">Name of the line type.</param>
    ''' <returns>Zero based index of the line type or -1.</returns>
    Public Function LineTypeIndexByName(ByVal NomeTipoLin As String) As Short
        Dim i As Integer

        For i = 0 To Me.mLineTable.GetUpperBound(0)
            If String.Compare(Me.mLineTable(i).Nome, NomeTipoLin, True) = 0 Then
                ' Returns the first case-insensitive match. CShort throws OverflowException if the
                ' match sits past index 32767.
                Return CShort(i)
            End If
        Next

        Return -1

    End Function

    ''' <summary>Add a new line type.</summary>
    ''' <returns>Line type.</returns>
    Public Function AddNewLineType() As Types.TipoLinea
        Dim LT As New Types.TipoLinea()
        Dim iCnt As Integer

        iCnt = Me.mLineTable.GetLength(0)
        ' Upper bound iCnt gives iCnt + 1 slots, so each add copies the whole array once.
        ReDim Preserve Me.mLineTable(iCnt)
        Me.mLineTable(iCnt) = LT

        Return LT
    End Function


    ''' <summary>Add a new line type.</summary>
    ''' <returns>Zero based index of the newly added line type or -1.</returns>
    Public Function AddNewLineTypeAndGetIndex() As Integer
        Dim LT As Types.TipoLinea = Me.AddNewLineType()
        ' The new object is a distinct reference, so the search finds the slot just appended.
        Return Me.LineTypeIndexByLineTypeRef(LT)
    End Function

    ''' <summary>Get the Index of the line type.</summary>
    ''' <param name="LT">Line type.</param>
    ''' <returns>Zero based index of the line type or -1 if is not present.</returns>
    Public Function LineTypeIndexByLineTypeRef(ByVal LT As Types.TipoLinea) As Integer
        Dim i As Integer

        For i = 0 To Me.mLineTable.GetUpperBound(0)
            If Object.ReferenceEquals(Me.mLineTable(i), LT) Then
                Return i
            End If
        Next

        Return -1

    End Function

    ''' <summary>Add an existing line type.</summary>
    ''' <param name="LT">Line type.</param>
    ''' <returns>Zero based index or -1 if line type is already in the table.</returns>
    Public Function AddThisLineType(ByVal LT As Types.TipoLinea) As Integer

        ' Duplicates are detected by reference only, so an equal but separate object is still
        ' added.
        If LineTypeIndexByLineTypeRef(LT) >= 0 Then Return -1

        Dim iCnt As Integer
        iCnt = Me.mLineTable.GetLength(0)
        ReDim Preserve Me.mLineTable(iCnt)
        Me.mLineTable(iCnt) = LT

        Return iCnt

    End Function

    ''' <summary>Delete all the line type after a given index (zero based).</summary>
    ''' <param name="index">Line type index (zero based).</param>
    Public Sub DeleteAllLineTypeAfterIndex(ByVal index As Integer)

        ' Index zero empties the whole table, including entry 0.
        If index = 0 Then
            Me.Clear()
        Else
            ' Keeps entries 0 through index, so index 2 leaves 3 entries. An index past the end
            ' grows the table and fills the new slots with Nothing.
            ReDim Preserve Me.mLineTable(index)
        End If

    End Sub

    ''' <summary>Erase the line type definitions.</summary>
    Public Sub Clear()
        ReDim Me.mLineTable(-1)
    End Sub

#End Region
End Class
