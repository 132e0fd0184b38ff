''' <summary>
''' Blowfish-encrypts a string, then writes each character of the result as a decimal code raised by
''' its position, joined with ";".
''' </summary>
Friend Class CAsciiScrambler
	
	'*****************************
	'* CAsciiScrambler class
	'*
	'* Simple Ascii scrambler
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
	''' Expects text made by Scramble with the same key.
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
		' Assigning into a Short raises an overflow once a character code plus its position
		' exceeds 32767.
		Dim byte_Renamed As Short 'single character of original string
		concatstr = String.Empty
		For intIndex = 1 To Len(DataString)
			byte_Renamed = Asc(Mid(DataString, intIndex, 1))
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
			concatstr = concatstr & Chr(CDbl(strSplit(intIndex)) - intAddition)
			intAddition = intAddition + 1
		Next intIndex
		ASCStreamStringToString = concatstr
	End Function
End Class
