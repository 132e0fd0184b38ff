''' <summary>
''' Same scheme as CAsciiScrambler, but uses UTF-16 code units (AscW/ChrW) instead of the code-page
''' values of Asc/Chr.
''' </summary>
Friend Class CAsciiWScrambler
	
	'*****************************
	'* CAsciiWScrambler class
	'*
	'* Simple Unicode ascii scrambler
	'*****************************
	
	Public Function Scramble(value As String, Key As String) As String
		Dim oScrambler As clsBlowfish
		
		oScrambler = New clsBlowfish
		
		' Null, empty or whitespace-only input returns an empty string without encrypting.
		If Trim(MapNull(value, "")) = "" Then
			Scramble = ""
		Else
			'Pass the scrambled string to the ASCII scrambler
			Scramble = StringToASCStreamString(oScrambler.EncryptString(value, Key, False, 10))
		End If
	End Function
	
	''' <summary>
	''' Expects text made by this class's Scramble with the same key.
	''' </summary>
	Public Function Unscramble(value As String, Key As String) As String
		Dim oScrambler As clsBlowfish
		
		oScrambler = New clsBlowfish
		
		If Trim(MapNull(value, "")) = "" Then
			Unscramble = ""
		Else
			'Pass the ASCII string first
			Unscramble = oScrambler.DecryptString(ASCStreamStringToString(value), Key, False)
		End If
	End Function
	
	Private Function StringToASCStreamString(DataString As String) As String
		' This function translates a string into a semi-colon delimeted
		' string of numbers representing each character's ASCII value.
		' *** DO NOT ALTER THIS FUNCTION IN ANY WAY!
		Dim intIndex As Integer
		Dim concatstr As String 'string to contain resulting numbers
		Dim byte_Renamed As Short 'single character of original string
		concatstr = String.Empty
		For intIndex = 1 To Len(DataString)
			' Assigning into a Short raises an overflow once the code unit plus its position
			' exceeds 32767, so any character from U+8000 up fails.
			byte_Renamed = AscW(Mid(DataString, intIndex, 1))
			' Each code is raised by its zero-based position: "AB" gives "65;67".
			byte_Renamed = byte_Renamed + intIndex - 1
			concatstr = concatstr & CStr(byte_Renamed)
			If intIndex <> Len(DataString) Then concatstr = concatstr & ";"
		Next intIndex
		StringToASCStreamString = concatstr
	End Function
	
	Private Function ASCStreamStringToString(DataString As String) As String
		' This function translates back a semi-colon dilimted string
		' of numbers representing ASCII values into a string.
		' *** DO NOT ALTER THIS FUNCTION IN ANY WAY!
		Dim intIndex As Integer
		Dim concatstr As String 'string to contain resulting characters
		Dim strSplit() As String 'array to hold values split from original string
		Dim intAddition As Integer
		concatstr = String.Empty
		'split the original string into parts (any ";" character triggers break)
		strSplit = Split(DataString, ";")
		intAddition = 0
		For intIndex = LBound(strSplit) To UBound(strSplit)
			' Subtracts the same position offset, so the parts must arrive in their original
			' order. An empty or non-numeric part makes CDbl throw.
			concatstr = concatstr & ChrW(CDbl(strSplit(intIndex)) - intAddition)
			intAddition = intAddition + 1
		Next intIndex
		ASCStreamStringToString = concatstr
	End Function
End Class
