#If Not SL Then
Imports ADODB

''' <summary>
''' Converts passwords to and from fixed-width digit strings by offsetting each digit group with
''' digits of a key, and sends SCRAM:-tagged values to class-based unscramblers.
''' </summary>
Friend Module modScrambler

    '================================================================================
    '==
    '== scramble
    '================================================================================
    Const PSWD_ENCRYPT_KEY As String = "P(*@&^"

    '--------------------------------------------------------------------------------
    Public Function Scramble(ByVal Word As String, ByVal ScrambleKey As String, Optional ByVal UseUnicode As Boolean = False) As String
        '--------------------------------------------------------------------------------
        Dim i As Integer
        Dim EncString As String
        Dim StrippedKey As String
        Dim Key As Object
        Dim KeyPointer As Integer
        Dim NewStr As ADODB.Stream
        Dim FCounter As Integer
        Dim Increment As Integer
        '--------------------------------------------------------------------------------
        EncString = modCommonExtensionsII.StringToASCStreamString(Word, UseUnicode)
        StrippedKey = modCommonExtensionsII.StringToASCStreamString(ScrambleKey, UseUnicode)
        If UseUnicode Then
            Increment = 5
        Else
            Increment = 3
        End If
        ' Key holds the key's digit string, one digit per slot from index 1, with slot 0 unused,
        ' so UBound(Key) equals its length. The key must yield at least one digit because Key(1)
        ' is read on the first pass.
        ReDim Key(Len(StrippedKey))
        For i = 1 To Len(StrippedKey)
            Key(i) = Mid(StrippedKey, i, 1)
        Next i
        ' An ADODB.Stream opened with no source is an empty text buffer, and adWriteChar appends
        ' each group without a line separator.
        NewStr = New ADODB.Stream
        NewStr.Open()
        KeyPointer = 1
        ' Each group has the next key digit added, and the pointer wraps back to 1 past the last
        ' digit. For example, group "065" with key digit "7" gives 65 + 7 = 72, which is written
        ' back padded as "072".
        For FCounter = 1 To Len(EncString) Step Increment
            If KeyPointer > UBound(Key) Then KeyPointer = 1
            If UseUnicode Then
                'Add a blank 5 character "00000" if UseUnicode is true.  Since a character can be up to 5 digits.
                NewStr.WriteText(Right$("00000" & (CInt(Mid$(EncString, FCounter, Increment)) + Key(KeyPointer)), Increment), StreamWriteEnum.adWriteChar)
            Else
                NewStr.WriteText(Right$("000" & (CInt(Mid$(EncString, FCounter, Increment)) + Key(KeyPointer)), Increment), StreamWriteEnum.adWriteChar)
            End If
            KeyPointer += 1
        Next FCounter
        ' The stream must be rewound because ReadText reads from the current position. The
        ' "UNICODE:" tag lets Unscramble choose the 5-digit width.
        NewStr.Position = 0
        Scramble = IIf(UseUnicode, "UNICODE:", "") & NewStr.ReadText()
    End Function

    '--------------------------------------------------------------------------------
    Public Function Unscramble(ByVal Word As String, Optional ByVal ScrambleKey As String = PSWD_ENCRYPT_KEY) As String
        '--------------------------------------------------------------------------------
        Dim i As Integer
        Dim UnScrambledString As String
        Dim StrippedKey As String
        Dim Key() As Object
        Dim KeyPointer As Integer
        Dim NewStr As ADODB.Stream
        Dim MaxDataSize As Double
        Dim FCounter As Integer
        Dim Increment As Integer
        Dim GetUnicode As Boolean
        '--------------------------------------------------------------------------------
        'Check whether the string starts with "UNICODE:".
        If Word Like "UNICODE:*" Then
            GetUnicode = True
            'Strip off the 8-character "UNICODE:" prefix.
            Word = Mid(Word, 9)
        End If
        'Set range proportional to maximum possible ascii character count for unicode or standard ascii.
        If GetUnicode Then
            Increment = 5
        Else
            Increment = 3
        End If
        ' The key is converted in the same mode as the data. To recover the text, the key and mode
        ' must match those given to Scramble; the default key is PSWD_ENCRYPT_KEY.
        StrippedKey = modCommonExtensionsII.StringToASCStreamString(ScrambleKey, GetUnicode)
        ReDim Key(Len(StrippedKey))
        For i = 1 To Len(StrippedKey)
            Key(i) = Mid(StrippedKey, i, 1)
        Next i
        NewStr = New ADODB.Stream
        NewStr.Open()
        KeyPointer = 1
        ' The group count is the length divided by the width, so well-formed input has a length
        ' that is a multiple of Increment.
        MaxDataSize = Len(Word) / Increment
        For FCounter = 1 To MaxDataSize
            If KeyPointer > UBound(Key) Then KeyPointer = 1
            ' Each group is taken by position and has its key digit subtracted, which reverses
            ' Scramble. For example, "072" minus "7" gives 65, written back as "065".
            If GetUnicode Then
                'Add a blank 5 character "00000" if UseUnicode is true.  Since a character can be up to 5 digits.
                NewStr.WriteText(Right$("00000" & (CShort(Mid$(Word, 1 + ((FCounter - 1) * Increment), Increment)) - Key(KeyPointer)), Increment), StreamWriteEnum.adWriteChar)
            Else
                NewStr.WriteText(Right$("000" & (CShort(Mid$(Word, 1 + ((FCounter - 1) * Increment), Increment)) - Key(KeyPointer)), Increment), StreamWriteEnum.adWriteChar)
            End If
            KeyPointer += 1
        Next FCounter
        NewStr.Position = 0
        UnScrambledString = NewStr.ReadText()
        ' The rebuilt digit string is turned back into characters in the same mode.
        Unscramble = modCommonExtensionsII.ASCStreamStringToString(UnScrambledString, GetUnicode)
    End Function

    '================================================================================
    '==
    '== Only unscramble if the password has had scrambling applied,
    '== otherwise just return the password passed in
    '==
    '================================================================================
    Public Function UnscrambleIfRequired(ByVal X As String) As String
        ' Values without the SCRAM: tag, including short or empty ones, are returned unchanged as
        ' plain text.
        If Left(X, 6) = "SCRAM:" Then
            'Use a new scrambler if scrambled tags are different
            If Left(X, 10) = "SCRAM:MLS:" Then
                X = UnscrambleByteAscii(X)
            Else
                X = UnscrambleAscii(X)
            End If
        End If
        Return X
    End Function

    '================================================================================
    Private Function UnscrambleAscii(ByVal EncString As String) As String
        '================================================================================
        Dim mc As CAsciiScrambler
        '================================================================================
        mc = New CAsciiScrambler
        ' The six-character tag is removed so that only the scrambled body reaches
        ' CAsciiScrambler, which is given the module key.
        If Left(EncString, 6) = "SCRAM:" Then
            EncString = Mid(EncString, 7)
        End If
        EncString = mc.Unscramble(EncString, PSWD_ENCRYPT_KEY)
        mc = Nothing
        UnscrambleAscii = EncString
    End Function

    '================================================================================
    '== Unscrambles byte based characters.
    ''' <summary>Unscrambles byte-based passwords (EG, unicode characters).</summary>
    Private Function UnscrambleByteAscii(ByVal EncString As String) As String
        Dim oCAsciiWScrambler As CAsciiWScrambler
        oCAsciiWScrambler = New CAsciiWScrambler
        ' The ten-character SCRAM:MLS: tag is removed before CAsciiWScrambler unscrambles the body
        ' with the same module key.
        If Left(EncString, 10) = "SCRAM:MLS:" Then
            EncString = Mid(EncString, 11)
        End If
        EncString = oCAsciiWScrambler.Unscramble(EncString, PSWD_ENCRYPT_KEY)
        oCAsciiWScrambler = Nothing
        Return EncString
    End Function

End Module
#End If
