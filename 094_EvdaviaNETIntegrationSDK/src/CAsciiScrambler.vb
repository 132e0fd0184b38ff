' Turns a string into a semicolon-separated list of numbers and back, using the key given to the
' constructor. Scramble passes the value through clsBlowfish.EncryptString, then writes each
' resulting character as its character code plus its zero-based position. UnScramble removes that
' encoding first, then calls DecryptString with the same key and flag.
Imports Evdavia.NET.Security
Imports Evdavia.NET.Functions.General

Public Class CAsciiScrambler

    Private mstrKey As String

#Region "PublicMethods"
    Public Sub New(ByVal Key As String)
        mstrKey = Key

    End Sub

    Public Function Scramble(ByVal Value As String) As String
        Dim objBlowFish As clsBlowfish

        Const MODE_ECB As Boolean = False

        objBlowFish = New clsBlowfish

        ' Null or empty input gives an empty string without touching the cipher, and UnScramble
        ' does the same.
        If String.IsNullOrEmpty(Value) Then
            Scramble = ""
        Else
            Scramble = StringToASCStreamString(objBlowFish.EncryptString(Value, mstrKey, MODE_ECB, 10))
        End If

        objBlowFish = Nothing
    End Function

    Public Function UnScramble(ByVal Value As String) As String
        Dim objBlowFish As clsBlowfish

        Const MODE_ECB As Boolean = False

        objBlowFish = New clsBlowfish

        If String.IsNullOrEmpty(Value) Then
            UnScramble = ""
        Else
            UnScramble = objBlowFish.DecryptString(ASCStreamStringToString(Value), mstrKey, MODE_ECB)
        End If

        objBlowFish = Nothing
    End Function

#End Region

#Region "LocalMethods"
    Private Function StringToASCStreamString(ByVal DataString As String) As String
        Dim lngPosition As Integer
        Dim lngLoop As Long
        Dim lngStringLen As Long
        Dim strASCStreamString As String

        strASCStreamString = ""
        lngStringLen = DataString.Length - 1

        ' Each code is offset by its index, so "AB" gives 65 and 66+1=67, producing "65;67".
        For lngLoop = 0 To lngStringLen
            lngPosition = Asc(DataString.Substring(lngLoop, 1))
            lngPosition = lngPosition + lngLoop
            strASCStreamString = strASCStreamString & CType(lngPosition, String)
            ' The separator goes only between entries, never after the last one.
            If lngLoop <> DataString.Length - 1 Then
                strASCStreamString = strASCStreamString & ";"
            End If
        Next lngLoop

        Return strASCStreamString
    End Function

    Private Function ASCStreamStringToString(ByVal DataString As String) As String
        Dim lngLoop As Long
        Dim lngDelimCount As Long
        Dim delim1 As Char
        Dim strArray() As String

        Dim strUnconvertedString As String

        strUnconvertedString = ""
        delim1 = Chr(59)
        strArray = DataString.Split(delim1)
        lngDelimCount = 0

        For lngLoop = strArray.GetLowerBound(0) To strArray.GetUpperBound(0)
            ' The index offset is subtracted back before decoding through code page 1252, so
            ' "65;67" yields bytes 65 and 66 again. A non-numeric entry, or a result outside 0 to
            ' 255, makes the conversion throw.
            strUnconvertedString = strUnconvertedString & System.Text.Encoding.GetEncoding(1252).GetString(New [Byte]() {CByte(CType(strArray(lngLoop), Double) - lngDelimCount)})
            lngDelimCount = lngDelimCount + 1
        Next lngLoop

        Return strUnconvertedString

    End Function
#End Region
End Class
