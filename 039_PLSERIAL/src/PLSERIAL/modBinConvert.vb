Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic

Namespace PLSERIAL
''' <summary>
''' Converts between Integer values and 32-character binary text.
''' </summary>
Module modBinConvert
	
	''' <summary>
	''' Returns 32 bits, most significant first; negative values give their two's complement bits
	''' because Hex does. Example: 5 gives "00000000 00000000 00000000 00000101".
	''' </summary>
	Public Function LongToBinary(ByVal long_value As Integer, Optional ByVal blnSeperateBytes As Boolean = True) As String 'Make binary String from long
		Dim i As Short
		Dim byte_value As Short
		Dim bit_value As Short
		Dim bin_value As String
		Dim result As String
		Dim long_value_hex As String
		Dim j As Short
		
		long_value_hex = Hex(long_value)
		' Padding to exactly 8 hex digits keeps the result at 32 bits.
		long_value_hex = Right(New String("0", 8) & long_value_hex, 8)
		
		For i = 8 To 1 Step -1 ' For each hexadecimal digit (16-values)
			byte_value = CInt("&H" & Mid(long_value_hex, i, 1))
			bit_value = 1
			bin_value = ""
			For j = 3 To 0 Step -1 ' Add each bit-value for the value 1, 2, 4 and 8
				If byte_value And bit_value Then
					bin_value = "1" & bin_value
				Else
					bin_value = "0" & bin_value
				End If
				bit_value = bit_value * 2
			Next j
			result = bin_value & result
		Next i
		
		If blnSeperateBytes Then
			result = Mid(result, 1, 8) & " " & Mid(result, 9, 8) & " " & Mid(result, 17, 8) & " " & Mid(result, 25, 8)
		End If
		LongToBinary = result
		
	End Function
	
	''' <summary>
	''' Accepts LongToBinary output with or without spaces or an &amp;B prefix. Any character other
	''' than "1" counts as 0, and only the last 32 bits are read.
	''' </summary>
	Public Function BinaryToLong(ByVal strBinValue As String) As Integer
		Const BYTE_LEN As Short = 4 ' One hexadecimal digit (byte)
		Dim i As Short ' loop control
		Dim j As Short ' loop control
		Dim byte_value As Short
		Dim bit_value As Short
		Dim long_value_hex As String
		
		' Remove the &B and Spaces (if any)
		strBinValue = UCase(Trim(strBinValue))
		If Left(strBinValue, 2) = "&B" Then strBinValue = Mid(strBinValue, 3)
		'UPGRADE_WARNING: Replace() has been changed to behave the same as in VB6. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
		strBinValue = Replace(strBinValue, " ", "")
		
		'Pre-pad the string with zeros
		strBinValue = Right(New String("0", 32) & strBinValue, 32)
		
		For i = 7 To 0 Step -1
			bit_value = 1
			byte_value = 0
			For j = 3 To 0 Step -1
				If Mid(strBinValue, 1 + i * BYTE_LEN + j, 1) = "1" Then byte_value = byte_value + bit_value
				bit_value = bit_value * 2
			Next j
			long_value_hex = Hex(byte_value) & long_value_hex
		Next i
		Return System.Convert.ToInt32(long_value_hex, 16)
	End Function
	
	Public Function BitSumString(ByVal String1 As String, ByVal String2 As String) As String
		Dim BitCount As Integer
		Dim i As Integer
		
		BitCount = Len(String1)
		
		For i = 1 To BitCount
			
			' Adds digit by digit with no carry, so "0110" and "0101" give "0211". String2 must be
			' at least as long as String1; an empty String1 returns Nothing.
			BitSumString = BitSumString & CStr(CInt(Mid(String1, i, 1)) + CInt(Mid(String2, i, 1)))
		Next i
	End Function
End Module
End Namespace
