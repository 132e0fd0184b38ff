Namespace ValmeVex.ExcelFunctions.Financial.GLYear
''' <summary>
''' Keeps one shared, ordered list of token matchers, built once, and returns the first matcher
''' whose Match succeeds at the given position in the character array, with Match setting the
''' advance count.
''' </summary>
Friend Class Tokens
    ' Tokens to be processed IN THIS PARTICULAR ORDER
    Private Shared mlstTokens As List(Of IToken)

    Shared Sub New()
        mlstTokens = New List(Of IToken)

        mlstTokens.Add(New YearRangeSeparator())
        mlstTokens.Add(New Spaces())
        mlstTokens.Add(New COMMA())
        mlstTokens.Add(New YearSingle())
        ' InvalidChars is added last, so it is only tried after the four other matchers have
        ' failed at this position.
        mlstTokens.Add(New InvalidChars())
    End Sub

    ''' <summary>
    ''' First match wins.
    ''' </summary>
    Public Shared Function GetIfMatch(ByRef pos As Integer, ByRef chars As Char(), ByRef toadvancebyiffound As Integer) As IToken
        Dim iresult As IToken = Nothing

        For i As Integer = 0 To mlstTokens.Count - 1 Step 1
            If mlstTokens(i).Match(pos, chars, iresult, toadvancebyiffound) Then
                Return iresult
            End If
        Next
        ' No matcher succeeded at this position.
        Return Nothing
    End Function
End Class
End Namespace
