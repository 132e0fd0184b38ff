''' <summary>
''' Turns a string into a reversible text form and back. Scramble runs the value through
''' clsBlowfish.EncryptString with the key given to the constructor, then writes each character of
''' the result as a number separated by semicolons. UnScramble undoes these two steps in reverse
''' order. Both return an empty string for Nothing or empty input, so the helpers never see empty
''' text.
''' </summary>
Public Class CAsciiScrambler

    Private mstrKey As String

    Public Sub New(ByVal Key As String)
        mstrKey = Key
    End Sub


    Public Function Scramble(ByVal Value As String) As String
        Dim BlowFish As New EldaTra.clsBlowfish

        If String.IsNullOrEmpty(Value) Then
            Scramble = ""
        Else
            Scramble = StringToASCStreamString(BlowFish.EncryptString(Value, mstrKey, False))
        End If

        BlowFish = Nothing
    End Function

    Public Function UnScramble(ByVal Value As String) As String
        Dim BlowFish As New EldaTra.clsBlowfish

        If String.IsNullOrEmpty(Value) Then
            UnScramble = ""
        Else
            UnScramble = BlowFish.DecryptString(ASCStreamStringToString(Value), mstrKey, False)
        End If

        BlowFish = Nothing
    End Function


    ''' <summary>
    ''' Writes each character as its Asc code plus its position, joined by semicolons. For example
    ''' "AB" becomes 65+0 and 66+1, giving "65;67".
    ''' </summary>
    Private Function StringToASCStreamString(ByVal DataString As String) As String
        Dim i As Long
        Dim values As Integer
        For i = 0 To DataString.Length - 1
            values = Microsoft.VisualBasic.Strings.Asc(DataString.Substring(i, 1))
            values = values + i
            StringToASCStreamString = StringToASCStreamString & values.ToString
            If i <> DataString.Length - 1 Then StringToASCStreamString = StringToASCStreamString & ";"
        Next
    End Function

    Private Function ASCStreamStringToString(ByVal DataString As String) As String
        Dim i As Long
        Dim difference As Long = 0
        Dim values As String()
        values = DataString.Split(";")
        For i = values.GetLowerBound(0) To values.GetUpperBound(0)
            ' The offset restarts at 0 on every call and grows by one per token, so tokens must
            ' arrive in their original order. For example "65;67" gives Chr(65) and Chr(66), which
            ' is "AB".
            ASCStreamStringToString = ASCStreamStringToString & Microsoft.VisualBasic.Strings.Chr(CType(values(i), Double) - difference)
            difference += 1
        Next
    End Function

End Class
