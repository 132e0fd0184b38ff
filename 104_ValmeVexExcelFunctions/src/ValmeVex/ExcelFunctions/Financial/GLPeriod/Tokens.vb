' Holds one shared matcher of each token type in a fixed priority order. GetIfMatch returns the
' first token that matches. The separator is tried before Spaces so that whitespace around "to" or
' ":" becomes part of the separator. InvalidChars comes last and takes any character the others
' reject.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod

Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Friend Class Tokens

        Shared Sub New()
            mlstTokens = New List(Of IToken)
            mlstTokens.Add(New PeriodRangeSeparator)
            mlstTokens.Add(New Spaces)
            mlstTokens.Add(New COMMA)
            mlstTokens.Add(New PeriodSingle)

            mlstTokens.Add(New InvalidChars)
        End Sub

        Public Shared Function GetIfMatch(ByRef pos As Integer, ByRef chars() As Char, ByRef toadvancebyiffound As Integer) As IToken
            For i As Integer = 0 To mlstTokens.Count - 1
                Dim pToken As IToken = Nothing
                If mlstTokens.Item(i).Match(pos, chars, pToken, toadvancebyiffound) Then
                    Return pToken
                End If
            Next

            Return Nothing

        End Function

        Private Shared mlstTokens As List(Of IToken)

    End Class

End Namespace
