''' <summary>
''' Turns a string into a reversible text form and back, using the key given at construction.
''' Scramble encrypts the value with clsBlowfish under that key. It then writes each character of
''' the result as its Asc code plus its zero-based position, joined by semicolons. UnScramble splits
''' on the semicolons, subtracts each position, rebuilds the characters through code page 1252 and
''' decrypts with the same key. Null or empty input gives an empty string in both directions.
''' </summary>
Public Class CAsciiScrambler
    Private mstrKey As String

    Public Sub New(ByVal Key As String)
        mstrKey = Key
    End Sub

    Public Function Scramble(ByVal Value As String) As String
        Dim lobjBlowfish As New clsBlowfish()
        Dim blnWasEncrypted As Boolean = False

        If String.IsNullOrEmpty(Value) Then
            Scramble = ""
        Else
            Scramble = StringToASCStreamString(lobjBlowfish.EncryptString(Value, mstrKey, blnWasEncrypted, 10))
        End If

        lobjBlowfish = Nothing
    End Function

    Public Function UnScramble(ByVal Value As String) As String
        Dim lobjBlowfish As New clsBlowfish()
        Dim blnNoAccess As Boolean = False

        If String.IsNullOrEmpty(Value) Then
            UnScramble = ""
        Else
            UnScramble = lobjBlowfish.DecryptString(ASCStreamStringToString(Value), mstrKey, blnNoAccess)
        End If

        lobjBlowfish = Nothing
    End Function

    Private Function StringToASCStreamString(ByVal DataString As String) As String
        Dim lngPtr As Long
        Dim intChar As Integer
        Dim strOutput As String = ""

        For lngPtr = 0 To DataString.Length - 1
            intChar = Asc(DataString.Substring(lngPtr, 1))
            ' Adding the position makes repeated characters encode differently: a ciphertext of
            ' "AA" becomes "65;66", since the second 65 gains 1.
            intChar = intChar + lngPtr
            strOutput = strOutput + intChar.ToString
            If lngPtr <> DataString.Length - 1 Then
                strOutput = strOutput + ";"
            End If
        Next lngPtr

        StringToASCStreamString = strOutput

    End Function

    Private Function ASCStreamStringToString(ByVal DataString As String) As String
        Dim lngPtr As Long
        Dim astr() As String
        Dim lngOffset As Long
        Dim strOutput As String = ""

        ' Semicolons sit only between codes, so a trailing semicolon or a non-numeric piece makes
        ' the conversion below throw. So does a value outside 0 to 255 after the position is
        ' subtracted.
        astr = DataString.Split(";")

        lngOffset = 0
        For lngPtr = astr.GetLowerBound(0) To astr.GetUpperBound(0)
            strOutput += System.Text.Encoding.GetEncoding(1252).GetString(New Byte() {(astr(lngPtr) - lngOffset)})
            lngOffset = lngOffset + 1
        Next lngPtr

        ASCStreamStringToString = strOutput

    End Function

End Class
