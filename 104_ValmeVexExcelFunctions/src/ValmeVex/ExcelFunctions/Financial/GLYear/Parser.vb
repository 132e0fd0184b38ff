' Checks a year expression and turns it into a list of GLYearBase entries. Parse scans the text
' and drops Spaces tokens. It then rejects misplaced range separators, then any InvalidChars
' token, and only after both checks builds the list, so input with both faults reports
' InvalidRange. ParseErrorPosition is set only when a check fails and is never reset, so it is
' meaningful only after a non-Valid result.
Namespace ValmeVex.ExcelFunctions.Financial.GLYear
Friend Class Parser
    Private mintParseErrorPosition As Integer

    Public ReadOnly Property ParseErrorPosition() As Integer
        Get
            Return mintParseErrorPosition
        End Get
    End Property

    Public Enum ParseResult
        Valid
        InvalidRange
        InvalidChars
    End Enum

    ''' <summary>
    ''' On Valid, the caller's GLYearList is replaced by a new list; on a failed check it is left
    ''' untouched.
    ''' </summary>
    Public Function Parse(ByVal GLYear As String, ByRef GLYearList As List(Of GLYearBase)) As ParseResult
        Dim s As Scanner = New Scanner
        Dim tokens As List(Of IToken) = s.Scan(GLYear)
        Dim tokensNoSpaces As List(Of IToken) = StripSpaces(tokens)

        If Not YearRangesValid(tokensNoSpaces) Then
            Return ParseResult.InvalidRange
        End If

        If Not CharsValid(tokensNoSpaces) Then
            Return ParseResult.InvalidChars
        End If

        BuildGLYearList(GLYearList, tokensNoSpaces)

        Return ParseResult.Valid
    End Function

    Private Sub BuildGLYearList(ByRef GLYearList As List(Of GLYearBase), ByVal tokens As List(Of IToken))
        GLYearList = New List(Of GLYearBase)

        For i As Integer = 0 To tokens.Count - 1 Step 1

            ' Only year tokens become entries, and separators and any other token kinds are
            ' skipped; a YearBase subclass other than the two handled here throws.
            If TypeOf tokens(i) Is YearBase Then
                If TypeOf tokens(i) Is YearSingle Then
                    Dim oSingle As GLYearSingle = New GLYearSingle(tokens(i).TokenString, CType(tokens(i), YearSingle).TokenString)
                    GLYearList.Add(oSingle)
                ElseIf TypeOf tokens(i) Is YearRange Then
                    Dim oRange As GLYearRange = New GLYearRange(tokens(i).TokenString, CType(tokens(i), YearRange).FromYear, CType(tokens(i), YearRange).ToYear)
                    GLYearList.Add(oRange)
                Else
                    Throw New Exception("Unhandled yearbase subclass")
                End If
            End If
        Next
    End Sub

    Private Function CharsValid(ByVal tokens As List(Of IToken)) As Boolean
        For Each itok As IToken In tokens
            ' Reports the start of the first InvalidChars token only.
            If TypeOf itok Is InvalidChars Then
                mintParseErrorPosition = itok.TokenStartPosition
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Every separator left after scanning must sit between two YearSingle tokens, and a YearRange
    ''' neighbour fails too. For "2019:2020:2021" the Scanner merges the first three tokens, so the
    ''' second colon follows a YearRange and the error position is that colon's start, 9.
    ''' </summary>
    Private Function YearRangesValid(ByVal tokens As List(Of IToken)) As Boolean

        For i As Integer = 0 To tokens.Count - 1 Step 1
            If TypeOf tokens(i) Is YearRangeSeparator Then

                ' cannot be first or last token
                If i = 0 OrElse i = tokens.Count - 1 Then
                    mintParseErrorPosition = tokens(i).TokenStartPosition
                    Return False
                End If

                ' token before is year
                If Not TypeOf tokens(i - 1) Is YearSingle Then
                    mintParseErrorPosition = tokens(i).TokenStartPosition
                    Return False
                End If

                ' token after is year
                If Not TypeOf tokens(i + 1) Is YearSingle Then
                    mintParseErrorPosition = tokens(i).TokenStartPosition
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Positions stay correct after removal because each token keeps its own start and end in the
    ''' original text.
    ''' </summary>
    Private Function StripSpaces(ByVal tokens As List(Of IToken)) As List(Of IToken)
        Dim ret As New List(Of IToken)()
        For Each itok As IToken In tokens
            If Not TypeOf itok Is Spaces Then
                ret.Add(itok)
            End If
        Next
        Return ret
    End Function
End Class
End Namespace
