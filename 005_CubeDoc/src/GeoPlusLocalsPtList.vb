''' <summary>
''' Keeps an ordered, growable list of named points, each pairing a geographic coordinate with a
''' local one plus a pointer slot. Most accessors clone by default, so callers get and store copies
''' and cannot change list contents by accident. Passing clone=False hands out or stores the live
''' record instead. Name lookups ignore case and return the first match, and a record whose name is
''' empty counts as deleted.
''' </summary>
Public Class GeoPlusLocalsPtList

    '-----------
    ' PUBLIC API
    '-----------

    Public Class GeoPlusLocalsPtRec
        Public name As String
        Public geo As Types.co3g
        Public loc As Types.co3d
        Public appParam As IntPtr

        ''' <summary>
        ''' The name starts as "?" rather than empty, so IsDeleted does not treat a fresh record as
        ''' deleted. Both coordinates start as NaN until they are filled.
        ''' </summary>
        Public Sub New()
            name = "?"
            geo.SetAllNaNs()
            loc.SetAllNaNs()
            appParam = IntPtr.Zero
        End Sub

        Public Function IsPtNamed(ByVal name As String) As Boolean
            Return (String.Compare(Me.name, name, True) = 0)
        End Function

        Public Function IsDeleted() As Boolean
            If (name = "") Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function Clone() As GeoPlusLocalsPtRec
            Dim retObj As GeoPlusLocalsPtRec

            retObj = New GeoPlusLocalsPtRec
            Me.CopyTo(retObj)
            Return retObj
        End Function

        ''' <summary>
        ''' Copies name, geo and loc only. appParam keeps whatever the target had, so a record made
        ''' by Clone has IntPtr.Zero there.
        ''' </summary>
        Public Sub CopyTo(ByVal other As GeoPlusLocalsPtRec)
            other.name = Me.name
            other.geo = Me.geo
            other.loc = Me.loc
        End Sub
    End Class


    '-------------------
    ' INTERNAL VARIABLES
    '-------------------

    Private mList As List(Of GeoPlusLocalsPtRec)


    '---------------------------------------
    ' PUBLIC API TO BE USED BY CLIENT OBJECT
    '---------------------------------------

    Public Sub New()
        mList = New List(Of GeoPlusLocalsPtRec)(32)
    End Sub

    Public Function GetCount() As Integer
        Return mList.Count
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return mList.Count
        End Get
    End Property

    Public Function AddNewPtAndGetRefToIt() As GeoPlusLocalsPtRec
        Dim retObj As GeoPlusLocalsPtRec

        retObj = New GeoPlusLocalsPtRec
        mList.Add(retObj)

        Return retObj
    End Function

    ''' <summary>
    ''' Returns the zero-based index of the new record, which is the last slot because Add appends.
    ''' </summary>
    Public Function Add(ByVal rec As GeoPlusLocalsPtRec, Optional ByVal clone As Boolean = True) As Integer
        If clone Then
            rec = rec.Clone()
        End If
        mList.Add(rec)

        Return (GetCount() - 1)
    End Function

    Public Function GetAt(ByVal index As Integer, Optional ByVal clone As Boolean = True) As GeoPlusLocalsPtRec
        Dim rec As GeoPlusLocalsPtRec

        rec = mList.Item(index)
        If clone Then
            rec = rec.Clone()
        End If

        Return rec
    End Function

    ''' <summary>
    ''' Because rec is ByRef, cloning also replaces the caller's variable with the clone that is now
    ''' stored. Later edits through that variable therefore reach the list.
    ''' </summary>
    Public Sub SetAt(ByVal index As Integer, ByRef rec As GeoPlusLocalsPtRec, _
                     Optional ByVal clone As Boolean = True)

        If clone Then
            rec = rec.Clone()
        End If
        mList.Item(index) = rec
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        mList.RemoveAt(index)
    End Sub

    Public Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
        mList.RemoveRange(index, count)
    End Sub

    Public Sub Clear()
        mList.Clear()
    End Sub

    Public Function GetByName(ByVal name As String, Optional ByVal clone As Boolean = True) As GeoPlusLocalsPtRec
        Dim foundIdx As Integer = -1
        Return GetByName(name, foundIdx, clone)
    End Function

    ''' <summary>
    ''' Scans from index 0 and stops at the first name that matches, ignoring case, and sets index
    ''' to its position. With no match, index becomes -1 and Nothing is returned.
    ''' </summary>
    Public Function GetByName(ByVal name As String, ByRef index As Integer, _
                              Optional ByVal clone As Boolean = True) As GeoPlusLocalsPtRec
        Dim rec As GeoPlusLocalsPtRec

        For idx As Integer = 0 To (GetCount() - 1)
            rec = GetAt(idx, False)    'legge rec non clonato e successivamente rielabora
            If (rec.IsPtNamed(name)) Then
                index = idx
                If clone Then
                    Return rec.Clone()
                Else
                    Return rec
                End If
            End If
        Next

        index = -1
        Return Nothing
    End Function

    ''' <summary>
    ''' Each record is cloned twice, once by GetAt and again by Add, so the new list shares no
    ''' record objects with this one.
    ''' </summary>
    Public Function Clone() As GeoPlusLocalsPtList
        Dim other As GeoPlusLocalsPtList

        other = New GeoPlusLocalsPtList
        For idx As Integer = 0 To (GetCount() - 1)
            other.Add(GetAt(idx, True), True)
        Next

        Return other
    End Function

End Class
