' Converts between 32-bit integers and strings of binary digits, going through hexadecimal.
' BinaryToLong pads the input to 32 digits, turns each group of four digits into one hex digit and
' parses the result. LongToBinary does the reverse: it expands each digit of the 8-digit Hex form
' into four bits and can space the output into bytes. BitSumString adds two digit strings position
' by position.
Option Compare Binary

Module modBinConvert
    Function BinaryToLong(ByVal strBinValue As String) As Integer
        Dim l As Integer
        Dim d As Integer
        Dim bit As Integer
        Dim value As Integer
        Dim HexVal As String
        strBinValue = UCase(Trim(strBinValue))
        ' The "&B" prefix is checked after UCase, so "&b" is also stripped.
        If Left(strBinValue, 2) = "&B" Then
            strBinValue = Mid(strBinValue, 3)
        End If
        strBinValue = Replace(strBinValue, " ", "")
        ' The value is padded with zeros on the left and cut to its last 32 characters, so "101"
        ' becomes 29 zeros followed by 101, and longer input keeps only its rightmost 32 digits.
        strBinValue = Right((New String("0", 32)) & strBinValue, 32)
        HexVal = ""
        For l = 7 To 0 Step -1
            bit = 1
            value = 0
            ' Within a nibble, d runs from 3 (the rightmost digit) down while bit doubles, so
            ' "1010" sums 2 + 8 = 10, which is "A". Any character other than "1" counts as 0.
            For d = 3 To 0 Step -1
                If Mid(strBinValue, (1 + (l * 4) + d), 1) = "1" Then
                    value = value + bit
                End If
                bit = bit * 2
            Next
            HexVal = Hex(value) & HexVal
        Next
        ' Parsing in base 16 treats an 8-digit value with its top bit set as two's complement, so
        ' 32 ones give -1.
        BinaryToLong = System.Convert.ToInt32(HexVal, 16)
    End Function

    Function LongToBinary(ByVal long_value As Integer, Optional ByVal blnSeperateBytes As Boolean = True) As String
        Dim strHEX As String
        Dim lngByte As Short
        Dim i As Short
        Dim BinString As String
        Dim Temp As String
        Dim j As Short
        Dim intBit As Short

        strHEX = Hex(long_value)
        ' Hex of a negative Integer already has 8 digits (-1 gives "FFFFFFFF"), and padding brings
        ' small values to 8 digits, e.g. 5 gives "00000005".
        strHEX = Right(New String("0", 8) & strHEX, 8)
        BinString = String.Empty
        For i = 8 To 1 Step -1
            lngByte = CInt("&H" & Mid(strHEX, i, 1))
            intBit = 1
            Temp = ""
            j = 3
            Do Until j < 0
                ' Bits are tested from 1 up to 8 and each result is prepended, so nibble 5 yields
                ' "0101".
                If (lngByte And intBit) Then
                    Temp = "1" & Temp
                Else
                    Temp = "0" & Temp
                End If
                intBit = intBit * 2
                j = j - 1
            Loop
            BinString = Temp & BinString
        Next

        If blnSeperateBytes Then
            ' Splits the result into four 8-bit groups, e.g. 5 gives "00000000 00000000 00000000
            ' 00000101".
            BinString = Mid(BinString, 1, 8) & " " & Mid(BinString, 9, 8) & " " & Mid(BinString, 17, 8) & " " & Mid(BinString, 25, 8)
        End If

        LongToBinary = BinString
    End Function

    Public Function BitSumString(ByVal String1 As String, ByVal String2 As String) As String
        Dim i As Integer
        Dim result As String
        result = String.Empty
        ' Runs over String1's length, and every position of both strings must hold a digit. Each
        ' result digit can be 0, 1 or 2, e.g. "101" plus "011" gives "112".
        For i = 1 To Len(String1)
            result = result & CStr(CInt(Mid(String1, i, 1)) + CInt(Mid(String2, i, 1)))
        Next i
        BitSumString = result
    End Function

End Module
