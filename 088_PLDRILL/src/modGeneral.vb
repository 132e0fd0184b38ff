Module modGeneral

	Public Declare Function SetWindowPos Lib "User32.dll" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer                           'Used to Turn Top most on or Off
	Public Const HWND_TOPMOST As Short = -1
	Public Const SWP_NOMOVE As Short = 2
	Public Const SWP_NOSIZE As Short = 1
	Public Const Flags As Boolean = True
	Public Const HWND_NOTOPMOST As Short = -2

	Public Const GWW_HWNDPARENT As Short = -8
	Public Declare Function SetParent Lib "User32.dll" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
	Public Declare Function FindWindow Lib "User32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

	''' <summary>
	''' Bounds 0 to 4 give 5, an empty array gives 0, and anything not an array gives -1.
	''' </summary>
	Public Function Array1DEntryCount(ByRef Arr As Object) As Integer

		If IsArray(Arr) = True Then
			Array1DEntryCount = (UBound(Arr) - LBound(Arr)) + 1
		Else
			Array1DEntryCount = -1	'Signify that its not an Array    
		End If

	End Function

	''' <summary>
	''' Same-typed values use =. COM objects and values whose type differs from Value use Equals, so
	''' a boxed Integer 5 does not match a Double 5.
	''' </summary>
	Public Function IsIn(ByRef DataArray As Object, ByVal Value As Object) As Boolean
		'Returns True If the Constant "Value" matches ANY of the elements
		'of the Array DataArray, otherwise it returns false
		Dim x As Short
		Dim fHandlingCOMObject As Boolean
		Dim tLBound As Short
		Dim tUBound As Short

		fHandlingCOMObject = False : IsIn = False

		If Value Is Nothing Then Exit Function
		If Value.GetType().Name = "__ComObject" Then fHandlingCOMObject = True

		If IsNothing(DataArray) Then Exit Function
		'Can't lookup the DB if its an Empty column and VB protects you from crash of index wrongness

		If IsDBNull(Value) Then Exit Function

		tLBound = LBound(DataArray)
		tUBound = UBound(DataArray)

		For x = tLBound To tUBound
			If DataArray(x) IsNot Nothing Then
				If fHandlingCOMObject = True OrElse Not DataArray(x).GetType().Equals(Value.GetType()) Then
					If DataArray(x).Equals(Value) Then IsIn = True : Exit For
				Else
					If DataArray(x) = Value Then IsIn = True : Exit For
				End If
			End If
		Next x


	End Function

	Public Function IsObjectInCollection(ByRef Data As Collection, ByVal Value As Object) As Boolean
		'Returns True If the Constant "Value" is a valid Key in Coll 
		'otherwise it returns false    
		Dim llRetVal As Object

		On Error Resume Next
		llRetVal = Data(Value)

		If Err.Number Then
			IsObjectInCollection = False
		Else
			IsObjectInCollection = True
		End If

	End Function

	Public Function TryGetObject(ByVal CLASSID As String, ByVal RaiseErrorIfCant As Boolean) As Object
		Dim oRef As Object
		Dim msg As String

		'This function allows Strongly-Typed libraries to be used via late binding if 
		'the user doesn't have the library references set. This way the user can 
		'use the libraries if they exist, using Early Binding (much faster / efficient) and
		'it will still run without the library references, using Late Binding.

		On Error Resume Next

		oRef = CreateObject(CLASSID)

		' If RaiseErrorIfCant is False, a failed CreateObject returns Nothing and the caller must
		' check.
		If Err.Number Then
			' The description is captured before error handling is reset so it can go into the
			' raised message.
			msg = Err.Description
			On Error GoTo 0
			If RaiseErrorIfCant = True Then
				Err.Raise(vbObjectError Or &H3FF, "TryGetObject", "It was not possible to run an object(" & CLASSID & "). It is possible that certain libraries are missing or not registered on this workstation." & vbCrLf & vbCrLf & "The error returned was [" & msg & "].")
			End If
		End If

		TryGetObject = oRef
	End Function

	''' <summary>
	''' ASCII control codes, such as 8 for Backspace and 13 for Enter.
	''' </summary>
	Public Function IsControlKey(ByVal KeyAscii As Short) As Boolean
		'Returns True if the Control or Special Keys are being pressed

		IsControlKey = ((KeyAscii >= 0) And (KeyAscii <= 31))
	End Function
	''' <summary>
	''' Codes 48 to 57.
	''' </summary>
	Public Function IsDigit(ByVal KeyAscii As Short) As Boolean
		'Returns True if the Digit Text Characters are being pressed (0...9)

		IsDigit = ((KeyAscii >= Asc("0")) And (KeyAscii <= Asc("9")))
	End Function
	Function IsInCollection(ByRef Data As Collection, ByVal Value As Object) As Boolean
		'Returns True If the Constant "Value" is a valid Key in Coll 
		'otherwise it returns false    
		Dim llRetVal As Object

		On Error Resume Next

		llRetVal = Data(Value)

		IsInCollection = (Err.Number = 0)

		' Clearing Err keeps a missed key from showing up in a caller's later Err.Number check.
		Err.Clear()

	End Function


	''' <summary>
	''' Index equals the row number: Arr runs 0 to ColEnd, and slots below StartRow stay Nothing.
	''' Empty cells and error values become "", as do non-numeric cells when OnlyHandleNumerics is
	''' set.
	''' </summary>
	Public Function GetCollArray(ByRef oSheet As Object, ByVal Column As Integer, ByVal RangeCol As Object, Optional ByVal StartRow As Integer = 1, Optional ByRef OnlyHandleNumerics As Boolean = False) As Object


		'Returns an Array read from the specified Column of Sheet
		Dim ColEnd As Integer
		Dim Arr As Object
		Dim LoopIndex As Integer
		Dim ThisCell As Object

		ColEnd = modExcelExtensions.GetUsedRangeRowEnd(oSheet.Parent, oSheet.Name, RangeCol, False)
		' The array has ColEnd + 1 slots so that Arr(LoopIndex) lines up with the sheet row.
		ReDim Arr(ColEnd)

		For LoopIndex = StartRow To ColEnd

			If OnlyHandleNumerics Then
				ThisCell = oSheet.Cells(LoopIndex, Column)
				If IsNumeric(ThisCell.Value) Then
					Arr(LoopIndex) = oSheet.Cells(LoopIndex, Column).Value
				Else
					Arr(LoopIndex) = ""
				End If
			Else
				Arr(LoopIndex) = oSheet.Cells(LoopIndex, Column).Value
			End If

			' An empty cell reads back as Nothing, so this also covers cells skipped by no filter.
			If IsNothing(Arr(LoopIndex)) Then Arr(LoopIndex) = ""
			If IsError(Arr(LoopIndex)) Then Arr(LoopIndex) = ""
		Next LoopIndex

		GetCollArray = Arr
	End Function

	''' <summary>
	''' itmIgnore is not counted even when checked, and Nothing ignores no item.
	''' </summary>
	Public Function AreAnyListItemsChecked(ByRef lstX As ListView, Optional ByRef itmIgnore As ListViewItem = Nothing) As Boolean
		Dim itmX As ListViewItem

		For Each itmX In lstX.Items
			If itmX Is itmIgnore Then
				'Skip It
			ElseIf itmX.Checked Then
				AreAnyListItemsChecked = True
				Exit For
			End If
		Next itmX

	End Function

End Module
