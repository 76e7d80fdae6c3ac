' Pairs a numeric id with an object; CompareTo returns 0 only for that very object reference,
' otherwise -1.
Option Strict On


Public Structure CubeUID(Of T)
    Implements IComparable
    Public id As Long
    Public refObj As T
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If (Object.ReferenceEquals(refObj, obj)) Then
            Return 0
        End If
        Return -1
    End Function
End Structure
