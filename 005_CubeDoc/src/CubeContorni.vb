' Keeps Contorno objects in an array whose slot 0 is never used, so valid indices run from 1 to
' the upper bound, alongside a UID database that maps UID values to objects. Elements are deleted
' logically: IsDeleted marks them and they stay in the array. Name, selection and skip-deleted
' lookups ignore deleted elements, while GetCount, ContornoByIndex, Clone and Get3DLimits walk
' every slot. Adding an element and registering its UID are separate calls.
Imports CubeUniqueIDDatabase
Imports Types

Public Class CubeContorni
	Implements IDisposable

	Private disposed As Boolean = False
	Private mOwner As CubeBaseDocument
	Private mContorniUIDDB As CubeUIDDB(Of Contorno)
	''' <summary>
	''' ReDim mContorni(0) leaves only the placeholder slot, so GetCount starts at 0.
	''' </summary>
	Private mContorni() As Contorno

	Public Sub New(ByVal Owner As CubeBaseDocument)
		mOwner = Owner
		mContorniUIDDB = New CubeUIDDB(Of Contorno)("Contorni", -1)

		ReDim mContorni(0)
	End Sub

	Public Function GetDocument() As CubeBaseDocument
		Return mOwner
	End Function

	Friend Sub RegisterContorno(childCont As Contorno)
		' The UID stored in the Contorno is replaced by the id returned from RegisterObj.
		childCont.SetUIDValue(mContorniUIDDB.RegisterObj(childCont, childCont.GetUIDValue()).id)
	End Sub

	Friend Sub UnregisterContorno(childCont As Contorno)
		Dim uid As Long = childCont.ResetUIDValue()
		' ResetUIDValue hands back the previous UID; -1 means it was never registered, so there is
		' nothing to remove.
		If (uid <> -1) Then
			mContorniUIDDB.UnregisterByUIDValue(uid)
		End If
	End Sub

	Public Function ContornoByUID(ByVal uid As Long) As Contorno
		Return mContorniUIDDB.ObjectByUIDValue(uid)
	End Function

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If disposed = False Then
			If disposing Then
				mContorni = Nothing
			End If
			disposed = True
		End If
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	Public Function GetCount() As Integer
		' The upper bound, deleted slots included: an array of length 4 gives 3.
		Return (mContorni.GetLength(0) - 1)
	End Function

	Public Function ContornoByIndex(ByVal Index As Integer) As Contorno
		Return (mContorni(Index))
	End Function

	''' <summary>
	''' Index is 1-based and counts live elements only. With slot 1 deleted and slots 2 and 3 live,
	''' Index 2 returns slot 3. An Index of 0 or less, or past the last live element, returns
	''' Nothing.
	''' </summary>
	Public Function ContornoByIndexSkipDeleted(ByVal Index As Integer) As Contorno
		For i As Integer = 1 To mContorni.GetUpperBound(0)
			If (Not mContorni(i).IsDeleted()) Then
				Index -= 1
				If (Index = 0) Then
					Return mContorni(i)
				End If
			End If
		Next

		Return Nothing
	End Function

	''' <summary>
	''' Shifts the target by one for every deleted slot it passes. With slot 1 deleted, index 1
	''' becomes 2 and the function returns 2. Returns -1 when the shifted index passes the end.
	''' </summary>
	Public Function AbsIndexByIndexSkipDeleted(ByVal index As Integer) As Integer
		For i As Integer = 1 To mContorni.GetUpperBound(0)
			If (Not mContorni(i).IsDeleted()) Then
				If (i = index) Then
					Return i
				End If
			Else
				index += 1
			End If
		Next

		Return (-1)
	End Function

	Public Function ContornoByIndexNoThrow(ByVal Index As Integer) As Contorno
		' Unlike ContornoByIndex, an out-of-range index, including the placeholder 0, returns
		' Nothing instead of throwing.
		If (Index < 1 Or Index > mContorni.GetUpperBound(0)) Then
			Return Nothing
		Else
			Return mContorni(Index)
		End If
	End Function

	Public Function AddNewContorno_AutoUID() As Contorno
		Return (AddNewContorno_UseUID(-1))
	End Function

	''' <summary>
	''' Nome usato dal programma per AddNewContorno_AutoUID.
	''' </summary>
	Public Function AddNewContorno() As Contorno
		Return (AddNewContorno_UseUID(-1))
	End Function

	Public Function AddNewContorno_UseUID(ByVal useThisUID As Long) As Contorno
		Dim uid As Long

		' -1 asks the UID database for the next id; any other value is used as-is. The new element
		' is appended but not registered.
		If (useThisUID <> -1) Then
			uid = useThisUID
		Else
			uid = mContorniUIDDB.ReserveNextID()
		End If

		Dim C As Contorno = New Contorno(Me, uid)
		Dim Index As Integer = mContorni.GetUpperBound(0) + 1
		' ReDim Preserve copies the whole array on every append.
		ReDim Preserve mContorni(Index)
		mContorni(Index) = C
		Return (C)
	End Function

	Public Function AddNewContornoAndGetIndex() As Integer
		Dim C As Contorno = AddNewContorno_AutoUID()
		Return (ContornoIndexByContornoRef(C))
	End Function

	Public Function ContornoIndexByContornoRef(ByVal C As Contorno) As Integer
		' Searches from the newest slot backwards, so a just-added element is found at once. Slot
		' 0 is never compared.
		For i As Integer = mContorni.GetUpperBound(0) To 1 Step -1
			If (mContorni(i) Is C) Then
				Return (i)
			End If
		Next

		Return (-1)
	End Function

	Public Function AddThisContorno(ByVal C As Contorno) As Integer
		' A reference already in the array is rejected with -1; otherwise the new index is
		' returned.
		If (ContornoIndexByContornoRef(C) > 0) Then
			Return (-1)

		Else
			Dim Index As Integer = mContorni.GetUpperBound(0) + 1
			ReDim Preserve mContorni(Index)
			mContorni(Index) = C
			Return (Index)

		End If
	End Function

	Public Sub DeleteAllContorniAfterIndex(ByVal index As Integer)
		' Truncates the array to upper bound index; passing 0 removes every element.
		ReDim Preserve mContorni(index)
	End Sub

	Public Function ExistsContornoByName(ByVal name As String) As Boolean
		For i As Integer = 1 To mContorni.GetUpperBound(0)
			Dim cont As Contorno = mContorni(i)

			' The name comparison ignores case. Plain And evaluates Nome even for deleted
			' elements.
			If (Not cont.IsDeleted() And String.Compare(cont.Nome, name, True) = 0) Then
				Return True
			End If
		Next

		Return False
	End Function

	Public Function IndexByName(ByVal name As String) As Integer
		For i As Integer = 1 To mContorni.GetUpperBound(0)
			If (Not mContorni(i).IsDeleted() And String.Compare(mContorni(i).Nome, name, True) = 0) Then
				Return i
			End If
		Next

		Return (-1)
	End Function

	Public Function IsAnyContornoSelected() As Boolean
		For i As Integer = 1 To mContorni.GetUpperBound(0)
			Dim cont As Contorno = mContorni(i)

			If (cont.Sel And Not cont.IsDeleted()) Then
				Return (True)
			End If
		Next

		Return (False)
	End Function

	Public Sub ReplaceContorno(index As Integer, contorno As Contorno)
		mContorni(index) = contorno
	End Sub

	Public Function Clone() As CubeContorni
		Dim dstContorni As CubeContorni = New CubeContorni(mOwner)

		Dim elementCount As Integer = Me.GetCount()
		For i = 1 To elementCount
			' Clones every slot from 1 to GetCount, deleted ones included, into a collection with
			' the same owner.
			Dim clonedContorno As Contorno = mContorni(i).Clone()
			dstContorni.AddThisContorno(clonedContorno)
		Next

		Return dstContorni
	End Function

	''' <summary>
	''' Clears this collection, then appends a Clone of each element of the given one, in the same
	''' order.
	''' </summary>
	Public Sub RestoreFromClone(contorni As CubeContorni)
		'delete all existing elements
		DeleteAllContorniAfterIndex(0)

		'clone elements of the given collection
		Dim elementCount As Integer = contorni.GetCount()
		For i = 1 To elementCount
			Dim orgContorno As Contorno = contorni.ContornoByIndex(i)
			Dim clonedContorno As Contorno = orgContorno.Clone()
			AddThisContorno(clonedContorno)
		Next
	End Sub

	Public Function Get3DLimits() As coRect3d
		'calculate 3D Lim
		Dim lim As coRect3d
		lim.SetAllNaNs()

		Dim activeLayers As CubeLayers = mOwner.GetLayers()

		For i As Integer = 1 To Me.GetCount()
			Dim cont As Contorno = Me.ContornoByIndex(i)
			' cont.layer is used as an index into the owner's layers. Elements on hidden layers
			' are skipped, so with no visible live element the result stays all NaN.
			If (Not cont.IsDeleted() AndAlso activeLayers.LayerByIndex(cont.layer).Visibile) Then
				lim.Add(cont.Get3DLimits())
			End If
		Next

		Return lim
	End Function
End Class
