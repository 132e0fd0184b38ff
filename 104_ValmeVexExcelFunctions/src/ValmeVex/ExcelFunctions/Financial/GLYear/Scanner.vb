' Splits a year expression into tokens in two passes: first raw tokens from Tokens.GetIfMatch,
' then a merge of each year, separator, year triple into one YearRange. Null or empty input gives
' an empty list.
Namespace ValmeVex.ExcelFunctions.Financial.GLYear
Friend Class Scanner
    Public Function Scan(ByVal GLLink As String) As List(Of IToken)
        Dim iresult As List(Of IToken) = New List(Of IToken)
        Dim iToken As IToken = Nothing
        Dim iCached As Integer = 0

        If String.IsNullOrEmpty(GLLink) Then Return iresult
        Dim chars As Char() = GLLink.ToCharArray

        ' run through and pick up raw tokens
        For i As Integer = 0 To chars.Length - 1 Step 1
            iToken = Tokens.GetIfMatch(i, chars, iCached)
            If iToken IsNot Nothing Then
                iresult.Add(iToken)
            End If
            ' GetIfMatch reports in iCached how many characters it consumed; together with the
            ' loop's own step this moves i past the whole token.
            i += iCached - 1
        Next

        ' now go back through and match any ranges
        Dim iresultMerged As List(Of IToken) = New List(Of IToken)()

        For i As Integer = 0 To iresult.Count - 1 Step 1
            ' Only directly adjacent tokens merge, so for "2019:2021" the three tokens become one
            ' YearRange with From 2019, To 2021 and text "2019:2021", and i then skips the two
            ' merged tokens.
            If i + 2 < iresult.Count Then
                If TypeOf iresult(i) Is YearSingle AndAlso TypeOf iresult(i + 1) Is YearRangeSeparator AndAlso TypeOf iresult(i + 2) Is YearSingle Then
                    Dim bleh As YearRange = New YearRange(iresult(i).TokenStartPosition, iresult(i + 2).TokenEndPosition, iresult(i).TokenString & iresult(i + 1).TokenString & iresult(i + 2).TokenString, iresult(i).TokenString, iresult(i + 2).TokenString)
                    iresultMerged.Add(bleh)
                    i += 2
                    Continue For
                End If
            End If
            iresultMerged.Add(iresult(i))
        Next
        iresult = iresultMerged

        Return iresult
    End Function
End Class
End Namespace
