Imports System.Text

Friend Module StringScrambler

    Public Function Scramble(Word As String, ScrambleKey As String, Optional UseUnicode As Boolean = False) As String
        'use the ascii values of the characters in the key to move the ascii
        'values fo the characters in Word in a number
        'then as numbers increment outside say ZZZZZ its over the boundraty
        'since its ZZZ-1 then we return to 000. this should result in the word being scrambled

        Dim x As Long
        Dim strWord, strKey As String

        strWord = StringToASCStreamString(Word, UseUnicode)
        strKey = StringToASCStreamString(ScrambleKey, UseUnicode)

        Dim objKeyLetterArray() As Object
        ReDim objKeyLetterArray(Len(strKey) - 1)
        For x = 0 To Len(strKey) - 1
            objKeyLetterArray(x) = Mid(strKey, x + 1, 1)
        Next x

        Dim strResult As New StringBuilder
        Dim lngKeyIndex, i, lngIncrement As Long
        lngKeyIndex = 0
        If UseUnicode Then
            lngIncrement = 5
        Else
            lngIncrement = 3
        End If
        For i = 1 To Len(strWord) Step lngIncrement
            If lngKeyIndex > UBound(objKeyLetterArray) Then
                lngKeyIndex = 0
            End If
            If UseUnicode Then
                strResult.Append(StrRight("00000" & (CLng(Mid(strWord, i, lngIncrement)) + objKeyLetterArray(lngKeyIndex)), lngIncrement))
            Else
                strResult.Append(StrRight("000" & (CLng(Mid(strWord, i, lngIncrement)) + objKeyLetterArray(lngKeyIndex)), lngIncrement))
            End If
            lngKeyIndex = lngKeyIndex + 1
        Next i
        Scramble = IIf(UseUnicode, "UNICODE:", "") & strResult.ToString
    End Function

    Public Function StringToASCStreamString(DataString As String, Optional UseUnicode As Boolean = False) As String
        Dim i As Long
        Dim strResult As New StringBuilder
        For i = 1 To Len(DataString)
            If UseUnicode Then
                If AscW(Mid(DataString, i, 1)) > 65000 Then
                    Stop
                End If
                strResult.Append(StrRight("00000" & AscW(Mid(DataString, i, 1)), 5))
            Else
                strResult.Append(StrRight("000" & Asc(Mid(DataString, i, 1)), 3))
            End If

        Next i
        StringToASCStreamString = strResult.ToString
    End Function

    Public Function ASCStreamStringToString(DataString As String, Optional UseUnicode As Boolean = False) As String
        Dim i As Long
        Dim strResult As New StringBuilder
        For i = 1 To Len(DataString) / IIf(UseUnicode, 5, 3)
            If UseUnicode Then
                strResult.Append(ChrW(Mid(DataString, 1 + (i - 1) * 5, 5)))
            Else
                strResult.Append(Chr(Mid(DataString, 1 + (i - 1) * 3, 3)))
            End If

        Next i
        ASCStreamStringToString = strResult.ToString
    End Function

    Private Function StrRight(Value As String, Chars As Integer) As String
        Return Value.Substring(Value.Length - Chars)
    End Function

    Public Function Unscramble(Word As String, ScrambleKey As String) As String
        'use the ascii values of the characters in the key to move the ascii
        'values fo the characters in Word in a number
        'then as numbers decrement say 000 by one we roll back to ZZZ. this should un-scramble the word
        'conceptually here the decimal value of the character is being interepreted as an ascii value
        'and the resulting ascii values should be as numbers and the task is to decrement them the
        'reverse of the scramble process

        Dim x As Long
        Dim y As Long
        Dim objKeyLetterArray() As Object
        Dim strResult As New StringBuilder
        Dim lngIncrement As Long
        Dim blnUseUnicode As Boolean

        If Word Like "UNICODE:*" Then
            blnUseUnicode = True
            Word = Mid(Word, 9)
        End If

        If blnUseUnicode Then
            lngIncrement = 5
        Else
            lngIncrement = 3
        End If

        ScrambleKey = StringToASCStreamString(ScrambleKey, blnUseUnicode)

        ReDim objKeyLetterArray(Len(ScrambleKey) - 1)
        For x = 0 To Len(ScrambleKey) - 1
            objKeyLetterArray(x) = Mid(ScrambleKey, x + 1, 1)
        Next x
        y = 0
        For x = 1 To Len(Word) / lngIncrement
            If y > UBound(objKeyLetterArray) Then
                y = 0
            End If
            If blnUseUnicode Then
                strResult.Append(StrRight("00000" & (CInt(Mid(Word, 1 + (x - 1) * lngIncrement, lngIncrement)) - objKeyLetterArray(y)), lngIncrement))
            Else
                strResult.Append(StrRight("000" & (CInt(Mid(Word, 1 + (x - 1) * lngIncrement, lngIncrement)) - objKeyLetterArray(y)), lngIncrement))
            End If
            y = y + 1
        Next x
        Unscramble = ASCStreamStringToString(strResult.ToString, blnUseUnicode)
    End Function
End Module
