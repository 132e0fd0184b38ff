Option Strict Off
Option Explicit On

''' <summary>
''' Splits a single SELECT statement into its clauses at the top level (outside brackets and quotes).
''' </summary>
Friend Module modSQLStatement

    Public Enum eSQLStatementParts
        eSQLPartSelect = 0
        eSQLPartFrom = 1
        eSQLPartWhere = 2
        eSQLPartgroupBy = 3
        eSQLPartOrderBy = 4
    End Enum

    Private ReadOnly mastrKeywords() As String = {"SELECT", "FROM", "WHERE", "GROUP BY", "ORDER BY"}

    ''' <summary>
    ''' The select part keeps its SELECT keyword (callers put it back as it stands); the other parts
    ''' come without theirs. A part the statement lacks is "".
    ''' </summary>
    Public Function Decompose(ByVal SQL As String, ByVal Part As eSQLStatementParts) As String
        Dim lngStarts(4) As Integer
        Dim i As Integer, j As Integer, lngDepth As Integer
        Dim chrQuote As Char = Nothing
        For i = 0 To 4 : lngStarts(i) = -1 : Next
        i = 0
        Do While i < Len(SQL)
            Dim c As Char = SQL.Chars(i)
            If chrQuote <> Nothing Then
                If c = chrQuote Then chrQuote = Nothing
            ElseIf c = "'"c Or c = """"c Or c = "["c Then
                chrQuote = If(c = "["c, "]"c, c)
            ElseIf c = "("c Then
                lngDepth += 1
            ElseIf c = ")"c Then
                lngDepth -= 1
            ElseIf lngDepth = 0 AndAlso (i = 0 OrElse Not (Char.IsLetterOrDigit(SQL.Chars(i - 1)) Or SQL.Chars(i - 1) = "_"c)) Then
                For j = 0 To 4
                    If lngStarts(j) = -1 AndAlso KeywordAt(SQL, i, mastrKeywords(j)) Then
                        lngStarts(j) = i
                        Exit For
                    End If
                Next
            End If
            i += 1
        Loop
        If lngStarts(Part) = -1 Then Return ""
        Dim lngEnd As Integer = Len(SQL)
        For j = 0 To 4
            If lngStarts(j) > lngStarts(Part) AndAlso lngStarts(j) < lngEnd Then lngEnd = lngStarts(j)
        Next
        Dim lngFrom As Integer = lngStarts(Part)
        If Part <> eSQLStatementParts.eSQLPartSelect Then lngFrom += Len(mastrKeywords(Part))
        Return Trim(SQL.Substring(lngFrom, lngEnd - lngFrom).Trim(ControlChars.Cr, ControlChars.Lf, ControlChars.Tab, " "c))
    End Function

    ''' <summary>
    ''' The tables named in the statement's FROM clause.
    ''' </summary>
    Public Function GetTableListFromSQLStatement(ByVal SQL As String) As Object
        GetTableListFromSQLStatement = GetTableListFromSourceFrom(Decompose(SQL, eSQLStatementParts.eSQLPartFrom))
    End Function

    Private Function KeywordAt(ByVal SQL As String, ByVal Index As Integer, ByVal Keyword As String) As Boolean
        Dim astrWords() As String = Split(Keyword, " ")
        Dim k As Integer = Index
        For Each strWord As String In astrWords
            Do While k < Len(SQL) AndAlso Char.IsWhiteSpace(SQL.Chars(k)) And k > Index : k += 1 : Loop
            If k + Len(strWord) > Len(SQL) OrElse String.Compare(SQL.Substring(k, Len(strWord)), strWord, True) <> 0 Then Return False
            k += Len(strWord)
            If k < Len(SQL) AndAlso (Char.IsLetterOrDigit(SQL.Chars(k)) Or SQL.Chars(k) = "_"c) Then Return False
        Next
        Return True
    End Function

End Module
