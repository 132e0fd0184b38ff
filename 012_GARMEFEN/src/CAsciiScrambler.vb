' Turns a string into an encoded, semicolon-separated list of numbers and back, using a key fixed
' at construction. Scramble passes the value and key to clsBlowfish.EncryptString and then to
' StringToASCStreamString. UnScramble runs the same two steps in reverse order: it decodes the
' number list first and then passes the result to clsBlowfish.DecryptString. Null or empty input
' gives an empty string both ways, so neither helper ever sees it.
Imports System.Text

Public Class CAsciiScrambler

    ''' <summary>
    ''' Key handed to every clsBlowfish call, so a value only unscrambles with the same key it was
    ''' scrambled with.
    ''' </summary>
    Private mstrKey As String

    Public Sub New(ByVal Key As String)
        mstrKey = Key
    End Sub

    Public Function Scramble(ByVal Value As String) As String

        Dim lo As New clsBlowfish
        If String.IsNullOrEmpty(Value) = True Then
            Scramble = ""
        Else
            ' The encrypted text is turned into numbers only after EncryptString returns, and
            ' UnScramble undoes the steps in the opposite order.
            Scramble = StringToASCStreamString(lo.EncryptString(Value, mstrKey, False, 10))
        End If
        lo = Nothing

    End Function

    Public Function UnScramble(ByVal Value As String) As String

        Dim lo As New clsBlowfish
        If String.IsNullOrEmpty(Value) = True Then
            UnScramble = ""
        Else
            UnScramble = lo.DecryptString(ASCStreamStringToString(Value), mstrKey, False)
        End If
        lo = Nothing

    End Function

    Private Function StringToASCStreamString(ByVal DataString As String) As String
        '********************************************************************************
        ' StringToASCStreamString(String)
        '--------------------------------------------------------------------------------
        ' PURPOSE:

        ' Takes a String (passed) and converts it to a list of integers (with 
        ' each number being seperated by a semicolon.
        '
        '********************************************************************************
        Dim lAcsi As Integer
        Dim lIndex As Long
        Dim lAcsiString As String = ""
        ' Each character code is offset by its zero-based position, so "AB" gives 65+0 and 66+1,
        ' producing "65;67"; an empty string gives "".
        For lIndex = 0 To DataString.Length - 1
            lAcsi = Asc(DataString.Substring(lIndex, 1))
            lAcsi += lIndex

            lAcsiString &= lAcsi.ToString

            ' A separator goes between entries only, never after the last, so Split in
            ' ASCStreamStringToString yields exactly one entry per character.
            If lIndex <> DataString.Length - 1 Then
                lAcsiString &= ";"
            End If

        Next lIndex

        StringToASCStreamString = lAcsiString

    End Function

    Private Function ASCStreamStringToString(ByVal DataString As String) As String
        '********************************************************************************
        ' ASCStreamStringToString(String)
        '--------------------------------------------------------------------------------
        ' PURPOSE:
        '
        ' Takes an ASCIIStream String and converts it to a normal ASCII string
        '
        '********************************************************************************
        Dim strScrambler As String = ""
        Dim asa() As String = DataString.Split(";")
        Dim ln As Long = 0
        Dim X As Long

        For X = asa.GetLowerBound(0) To asa.GetUpperBound(0)
            ' Subtracting the running position undoes the offset added in StringToASCStreamString,
            ' so "65;67" gives back "AB".
            strScrambler &= Chr(CDbl(asa(X)) - ln)
            ln += 1
        Next X

        ASCStreamStringToString = strScrambler

    End Function

End Class
