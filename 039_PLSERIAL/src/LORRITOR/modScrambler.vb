Namespace LORRITOR
Module modScrambler
    ' MODULE:  modScrambler
    'PURPOSE:  Used to scramble and unscamble passwords and license keys
    '--------------------------------------------------------------------------
    'scrambling constants here

    Const PSWD_ENCRYPT_KEY As String = "<PASSWORD_ENCRYPT_KEY>" 'added 24-sep-2011

    'now includes Unicode support with sploinky magic
    Public Function Scramble(Word As String, ScrambleKey As String, Optional UseUnicode As Boolean = False) As String
        'user inputs word of any length, default key is available, or user can input
        Dim Ctr As Integer, NewWrd As String, TheScrambledString As String
        Dim KeyArray() As Object, WordArray() As Object
        Dim KeyCtr As Integer, WordCtr As Integer

        Word = StringToASCStreamString(Word, UseUnicode) 'sets up workspace, and uses ascI to convert unicode chars to 3-char ascII token
        ScrambleKey = StringToASCStreamString(ScrambleKey, UseUnicode)  'same to key

        If UseUnicode Then KeyCtr = 5 'prepare to step through wordspace by unicode token specification
        If Not UseUnicode Then KeyCtr = 3 'prepare to step through wordspace by unicode token specification

        ReDim KeyArray(Len(ScrambleKey))
        For Ctr = 1 To Len(ScrambleKey)
            KeyArray(Ctr) = Mid(ScrambleKey, Ctr, 1)
        Next

        'Setup a stream to write out the scrambled string
        Dim s As New ADODB.Stream
        s.Open()

        WordCtr = 1
        For Ctr = 1 To Len(Word) Step KeyCtr
            If WordCtr > UBound(KeyArray) Then WordCtr = 1

            'Write this character out. Scramble based on the KeyArray character.
            If UseUnicode Then
                s.WriteText(Right("00000" & CInt(Mid(Word, Ctr, KeyCtr)) + KeyArray(WordCtr), KeyCtr))
            Else
                s.WriteText(Right("000" & CInt(Mid(Word, Ctr, KeyCtr)) + KeyArray(WordCtr), KeyCtr))
            End If

            WordCtr = WordCtr + 1
        Next

        'Read back the scrambled stream.
        s.Position = 0
        TheScrambledString = IIf(UseUnicode, "UNICODE:", "") & s.ReadText()

        Scramble = TheScrambledString
    End Function
    Public Function Unscramble(Word As String, ScrambleKey As String) As String
        Dim Ctr As Integer, NewWrd As String
        Dim KeyArray() As Object, WordArray() As Object
        Dim WordCtr As Integer, NewChar As String
        Dim s As ADODB.Stream, TheScrambledString As String

        Dim IsUnicodeString As Boolean
        If Word Like "UNICODE:*" Then
            IsUnicodeString = True
            Word = Mid(Word, 9)
        End If

        Dim KeyCtr As Integer
        If IsUnicodeString Then KeyCtr = 5 'prepare to step through wordspace by unicode token specification
        If Not IsUnicodeString Then KeyCtr = 3 'prepare to step through wordspace by unicode token specification

        ScrambleKey = StringToASCStreamString(ScrambleKey, IsUnicodeString)

        'Set key down array
        ReDim KeyArray(Len(ScrambleKey))
        For Ctr = 1 To Len(ScrambleKey)
            KeyArray(Ctr) = Mid(ScrambleKey, Ctr, 1)
        Next

        'Setup a stream to write out the unscrambled string
        s = New ADODB.Stream()
        s.Open()

        WordCtr = 1
        For Ctr = 1 To Len(Word) / CDbl(KeyCtr)
            If WordCtr > UBound(KeyArray) Then WordCtr = 1
            If IsUnicodeString Then
                s.WriteText(Right("00000" & CShort(Mid(Word, 1 + ((Ctr - 1) * KeyCtr), KeyCtr)) - KeyArray(WordCtr), KeyCtr))
            Else
                s.WriteText(Right("000" & CShort(Mid(Word, 1 + ((Ctr - 1) * KeyCtr), KeyCtr)) - KeyArray(WordCtr), KeyCtr))
            End If
            WordCtr = WordCtr + 1
        Next

        'Read back the unscrambled stream.
        s.Position = 0
        TheScrambledString = s.ReadText()

        Return ASCStreamStringToString(TheScrambledString, IsUnicodeString)
    End Function
    'generates a license key within certain parameters required by the product
    Public Function GenLicChk(COM As Long, PR1 As Long, SEC As Long, Optional ETL As Long = 0, Optional SAAS As Long = 0, Optional GENIE As Long = 0)
        Dim strBinary As String, strFinal As String, lngTemp As Long
        Dim ctr As Long
        Dim strCOM As String
        Dim strSEC As String, strEtl As String, strSAAS As String, strGenie As String
        'default: cannot return a value based solely on numeric input
        'must be converted to binary first
        'also, variations in each of the elements was required to prevent the possibility
        'of a generation of similar values by diminished placement in a binary mask
        strCOM = Replace(LongToBinary(COM, False), "1", "1")
        strBinary = Replace(LongToBinary(PR1, False), "1", "2")
        strSEC = Replace(LongToBinary(SEC, False), "1", "4")
        strEtl = Replace(LongToBinary(ETL, False), "1", "8")
        strSAAS = Replace(LongToBinary(SAAS, False), "1", "16")
        strGenie = Replace(LongToBinary(GENIE, False), "1", "32")
        'now 'add' values together
        strFinal = BitSumString(strCOM, strBinary)
        strFinal = BitSumString(strFinal, strSEC)
        If ETL <> 0 Then
            strFinal = BitSumString(strFinal, strEtl)
        End If

        If SAAS <> 0 Then
            strFinal = BitSumString(strFinal, strSAAS)
        End If
        If GENIE <> 0 Then
            strFinal = BitSumString(strFinal, strGenie)
        End If

        'this is necessary to convert to a long, which will reduce the size of the number
        'and allow for the result to be well within boundaries
        For ctr = 1 To Len(strFinal)
            If Mid(strFinal, ctr, 1) <> "0" Then
                strFinal = Mid(strFinal, ctr)
                Exit For
            End If
        Next ctr
        lngTemp = CLng(strFinal)

        'a polynomial equation sets the ouput values within acceptable range
        lngTemp = 8719 + (lngTemp ^ 2) + 0.314 * lngTemp
        'make a string
        strFinal = CStr(lngTemp)
        GenLicChk = strFinal

    End Function

End Module
End Namespace
