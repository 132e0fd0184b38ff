' Validates GL period text and turns it into period parts. Parse scans the text into tokens,
' removes whitespace tokens, and then runs two checks in a fixed order: range separators come
' first, then invalid characters. Only when both pass does it build the GLPeriodSingle and
' GLPeriodRange list. The first failing check sets ParseErrorPosition to the start index of the
' token that failed and decides the result.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod

Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Friend Class Parser


        Public Enum ParseResult

            Valid
            InvalidRange
            InvalidChars

        End Enum


#Region "Properties"

        Public ReadOnly Property ParseErrorPosition() As Integer
            Get
                Return mintParseErrorPosition
            End Get
        End Property

#End Region


#Region "Methods"

        Public Function Parse(ByVal GLPeriod As String, ByRef GLPeriodList As List(Of GLPeriodBase)) As ParseResult

            Dim objScanner As New Scanner

            Dim tokens As List(Of IToken) = objScanner.Scan(GLPeriod)

            Dim newTokens As List(Of IToken) = StripSpaces(tokens)

            ' Range checks run first, so "1:x" reports InvalidRange at index 1 and not
            ' InvalidChars. The separator is followed by the "x" token, not by a number.
            If Not PeriodRangesValid(newTokens) Then
                Return ParseResult.InvalidRange
            End If

            If Not CharsValid(newTokens) Then
                Return ParseResult.InvalidChars
            End If

            BuildGLPeriodList(GLPeriodList, newTokens)

            Return ParseResult.Valid

        End Function

        ''' <summary>
        ''' Creates a new list and assigns it to the ByRef argument, so the caller's list is
        ''' replaced and not added to. Separator, comma and InvalidChars tokens are skipped because
        ''' they are not PeriodBase.
        ''' </summary>
        Private Sub BuildGLPeriodList(ByRef GLPeriodList As List(Of GLPeriodBase), ByVal tokens As List(Of IToken))
            GLPeriodList = New List(Of GLPeriodBase)

            For i As Integer = 0 To tokens.Count - 1
                If TypeOf (tokens(i)) Is PeriodBase Then
                    If TypeOf (tokens(i)) Is PeriodSingle Then
                        Dim newGLPeriodSingle As New GLPeriodSingle(tokens(i).TokenString,
                                      DirectCast(tokens(i), PeriodSingle).TokenString)
                        GLPeriodList.Add(newGLPeriodSingle)
                    ElseIf TypeOf (tokens(i)) Is PeriodRange Then
                        Dim newGLPeriodRange As New GLPeriodRange(tokens(i).TokenString,
                                      DirectCast(tokens(i), PeriodRange).FromPeriod,
                                      DirectCast(tokens(i), PeriodRange).ToPeriod)
                        GLPeriodList.Add(newGLPeriodRange)
                    Else
                        Throw New Exception("Unhandled Periodbase subclass")
                    End If
                End If
            Next
        End Sub

        Private Function CharsValid(ByVal tokens As List(Of IToken)) As Boolean
            For Each tok As IToken In tokens
                If TypeOf (tok) Is InvalidChars Then
                    mintParseErrorPosition = tok.TokenStartPosition
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' The Scanner has already folded every separator that sits between two single periods into
        ''' a PeriodRange. A separator still in the list means a malformed range. In "1:2:3", the
        ''' first three tokens become a range, and the second ":" then follows a PeriodRange and
        ''' fails at index 3.
        ''' </summary>
        Private Function PeriodRangesValid(ByVal tokens As List(Of IToken)) As Boolean

            For i As Integer = 0 To tokens.Count - 1
                If TypeOf (tokens(i)) Is PeriodRangeSeparator Then
                    If i = 0 OrElse i = tokens.Count - 1 Then ' separator can't be at beginning or end of list
                        mintParseErrorPosition = tokens(i).TokenStartPosition
                        Return False
                    End If
                    If Not TypeOf (tokens(i - 1)) Is PeriodSingle Then ' separator must be preceded by a single period
                        mintParseErrorPosition = tokens(i).TokenStartPosition
                        Return False
                    End If
                    If Not TypeOf (tokens(i + 1)) Is PeriodSingle Then ' separator must be followed by a single period
                        mintParseErrorPosition = tokens(i).TokenStartPosition
                        Return False
                    End If
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Whitespace is removed after the Scanner has formed ranges. Spaces next to a separator
        ''' are already inside the separator token, so "1 : 3" still becomes one range.
        ''' </summary>
        Private Function StripSpaces(ByVal tokens As List(Of IToken)) As List(Of IToken)
            Dim lstNoSpaces As New List(Of IToken)

            For Each tok As IToken In tokens
                If Not TypeOf tok Is Spaces Then
                    lstNoSpaces.Add(tok)
                End If
            Next
            Return lstNoSpaces
        End Function

#End Region

#Region "Private Data"
        Private mintParseErrorPosition As Integer
#End Region

    End Class

End Namespace
