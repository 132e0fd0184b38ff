' Turns text into a token list in two passes. The first pass asks Tokens.GetIfMatch for the token
' at each position and skips the characters it consumed. The second pass merges each PeriodSingle,
' PeriodRangeSeparator, PeriodSingle triple into one PeriodRange. Null or empty text returns an
' empty list.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod

Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Friend Class Scanner

#Region "Methods"

        Public Function Scan(ByVal GLLink As String) As List(Of IToken)


            Dim tokenList As New List(Of IToken)
            Dim pToken As IToken
            Dim toadvancebyiffound As Integer = 0

            If String.IsNullOrEmpty(GLLink) Then
                Return tokenList
            End If
            Dim chars() As Char = GLLink.ToCharArray

            For i As Integer = 0 To chars.Length - 1
                pToken = Tokens.GetIfMatch(i, chars, toadvancebyiffound)
                If pToken IsNot Nothing Then tokenList.Add(pToken)
                ' The "- 1" offsets the For loop's own increment. For "101 to 103", the match at
                ' index 0 advances 3, so the next scan starts at index 3.
                i = i + (toadvancebyiffound - 1)
            Next

            '' Take the results of the initial split into tokens, and regenerate
            Dim regeneratedTokenList As New List(Of IToken)
            For i As Integer = 0 To tokenList.Count - 1
                ' Merging works left to right and skips the two tokens it has used. In "1:2:3",
                ' the range "1:2" is formed and the second separator and the "3" are copied
                ' through unchanged.
                If i + 2 < tokenList.Count AndAlso
                    TypeOf (tokenList(i)) Is PeriodSingle AndAlso TypeOf (tokenList(i + 1)) Is PeriodRangeSeparator AndAlso TypeOf (tokenList(i + 2)) Is PeriodSingle Then
                    Dim pPeriodRange As New PeriodRange(tokenList(i).TokenStartPosition,
                                                        tokenList(i + 2).TokenEndPosition,
                                                        tokenList(i).TokenString & tokenList(i + 1).TokenString & tokenList(i + 2).TokenString,
                                                        tokenList(i).TokenString,
                                                        tokenList(i + 2).TokenString)
                    regeneratedTokenList.Add(pPeriodRange)
                    i = i + 2
                Else
                    regeneratedTokenList.Add(tokenList(i))
                End If
            Next

            tokenList = regeneratedTokenList

            Return tokenList

        End Function

#End Region

    End Class

End Namespace
