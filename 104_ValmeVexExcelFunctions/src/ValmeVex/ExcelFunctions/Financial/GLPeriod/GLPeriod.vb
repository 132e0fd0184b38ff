' Token types for general-ledger period expressions such as "101:103, 105" or "1 to 12":
' PeriodRangeSeparator, PeriodSingle and PeriodRange. The first two each have a Match method that
' Tokens.GetIfMatch calls at a character position. A match returns a new instance holding the
' start index, the inclusive end index and the matched text, plus the number of characters the
' Scanner should skip. PeriodRange has no matching of its own: the Scanner builds it from a
' PeriodSingle, separator, PeriodSingle triple. PeriodBase marks the token types that the Parser
' turns into period parts.
Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

#Region "GLPeriod"

    ''' <summary>
    ''' Marker base with no members: Parser.BuildGLPeriodList keeps only tokens of this type, so the
    ''' separator, space, comma and invalid-character tokens never become period parts.
    ''' </summary>
    Public MustInherit Class PeriodBase


    End Class

    ''' <summary>
    ''' Matches the text between the two ends of a range, either a colon or the word "to" in any
    ''' letter case, together with the whitespace around it.
    ''' </summary>
    Friend Class PeriodRangeSeparator
        Implements IToken

        Public Sub New()

        End Sub

        Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
            mintTokenStart = tokenStart
            mintTokenEnd = tokenEnd
            mstrTokenString = tokenString
        End Sub

        ''' <summary>
        ''' The instance that Tokens keeps only serves as a matcher, and its own fields are
        ''' overwritten on each call. The token handed back through instanceifmatch is a new
        ''' instance. Returning False sets the advance count to 0, so GetIfMatch tries the next
        ''' token type.
        ''' </summary>
        Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match


            Dim intLeadingSpaceCount As Int16 = 0
            Dim intTrailingSpacesCount As Int16 = 0

            Dim blnFoundTOPattern As Boolean = False
            Dim blnFoundColonPattern As Boolean = False
            Dim blnFoundSeparatorSpaceSeparatorPattern As Boolean = False

            ' Whitespace counts as leading until a colon or "to" is seen, and as trailing
            ' afterwards. Any other character ends the scan, and so does a second separator,
            ' because of the flag checks below.
            For i As Integer = pos To chars.Length - 1

                If Char.IsWhiteSpace(chars(i)) Then
                    If blnFoundSeparatorSpaceSeparatorPattern Then
                        intTrailingSpacesCount += 1
                    Else
                        intLeadingSpaceCount += 1
                    End If
                ElseIf Not blnFoundSeparatorSpaceSeparatorPattern AndAlso chars(i) = ":" Then
                    blnFoundColonPattern = True
                    blnFoundSeparatorSpaceSeparatorPattern = True
                ElseIf Not blnFoundSeparatorSpaceSeparatorPattern AndAlso Char.ToUpper(chars(i)) = "T" AndAlso i + 1 < chars.Length AndAlso Char.ToUpper(chars(i + 1)) = "O" Then
                    i += 1
                    blnFoundTOPattern = True
                    blnFoundSeparatorSpaceSeparatorPattern = True
                Else
                    Exit For
                End If

            Next

            ' "to" needs whitespace on both sides, so "101to103" does not match here and the
            ' letters become an InvalidChars token. For "101 to 103" with pos 3, there is one
            ' leading space, "to", and one trailing space. The end index is 3 - 1 + 1 + 1 + 2 = 6,
            ' so the token is " to " and the advance is 4.
            If blnFoundTOPattern AndAlso intLeadingSpaceCount > 0 AndAlso intTrailingSpacesCount > 0 Then
                mintTokenStart = pos
                mintTokenEnd = pos - 1 + intLeadingSpaceCount + intTrailingSpacesCount + 2
                mstrTokenString = New String(chars, mintTokenStart, mintTokenEnd - mintTokenStart + 1)
                instanceifmatch = New PeriodRangeSeparator(mintTokenStart, mintTokenEnd, mstrTokenString)
                toadvancebyiffound = mintTokenEnd - mintTokenStart + 1
                Return True

            ElseIf blnFoundColonPattern Then
                ' A colon needs no surrounding whitespace. For "101:103" with pos 3, the end index
                ' is 3 - 1 + 0 + 0 + 1 = 3, so the token is ":" and the advance is 1. For "1 : 3"
                ' with pos 1, the token " : " covers indexes 1 to 3.
                mintTokenStart = pos
                mintTokenEnd = pos - 1 + intLeadingSpaceCount + intTrailingSpacesCount + 1
                mstrTokenString = New String(chars, mintTokenStart, mintTokenEnd - mintTokenStart + 1)
                instanceifmatch = New PeriodRangeSeparator(mintTokenStart, mintTokenEnd, mstrTokenString)
                toadvancebyiffound = mintTokenEnd - mintTokenStart + 1
                Return True
            Else
                instanceifmatch = Nothing
                toadvancebyiffound = 0
                Return False
            End If

        End Function


        Private mstrTokenString As String
        Private mintTokenStart As Integer
        Private mintTokenEnd As Integer
        Public ReadOnly Property TokenEndPosition As Integer Implements IToken.TokenEndPosition
            Get
                Return mintTokenEnd
            End Get
        End Property

        Public ReadOnly Property TokenStartPosition As Integer Implements IToken.TokenStartPosition
            Get
                Return mintTokenStart
            End Get
        End Property

        Public ReadOnly Property TokenString As String Implements IToken.TokenString
            Get
                Return mstrTokenString
            End Get
        End Property

    End Class

    Friend Class PeriodSingle
        Inherits PeriodBase
        Implements IToken

        Public Sub New()

        End Sub

        Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
            mintTokenStart = tokenStart
            mintTokenEnd = tokenEnd
            mstrTokenString = tokenString
        End Sub

        ''' <summary>
        ''' Matches the longest run of digits that starts at pos. For "2024,1" with pos 0, the token
        ''' is "2024", the end index is 3 and the advance is 4. A non-digit at pos leaves the end
        ''' index at -1, which means no match.
        ''' </summary>
        Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
            mintTokenStart = pos
            mintTokenEnd = -1
            For i As Integer = pos To chars.Length - 1 ' First char must be a digit
                If Not Char.IsDigit(chars(i)) Then Exit For
                mintTokenEnd = i
            Next

            If mintTokenEnd = -1 Then
                instanceifmatch = Nothing
                toadvancebyiffound = 0
                Return False
            Else
                mstrTokenString = New String(chars, mintTokenStart, mintTokenEnd - mintTokenStart + 1)
                instanceifmatch = New PeriodSingle(mintTokenStart, mintTokenEnd, mstrTokenString)
                toadvancebyiffound = mintTokenEnd - mintTokenStart + 1
                Return True
            End If
        End Function

        Private mstrTokenString As String
        Private mintTokenStart As Integer
        Private mintTokenEnd As Integer
        Public ReadOnly Property TokenEndPosition As Integer Implements IToken.TokenEndPosition
            Get
                Return mintTokenEnd
            End Get
        End Property

        Public ReadOnly Property TokenStartPosition As Integer Implements IToken.TokenStartPosition
            Get
                Return mintTokenStart
            End Get
        End Property

        Public ReadOnly Property TokenString As String Implements IToken.TokenString
            Get
                Return mstrTokenString
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Range token that Scanner.Scan builds from a PeriodSingle, separator, PeriodSingle triple.
    ''' Its text joins all three token strings, for example "101 to 103". FromPeriod and ToPeriod
    ''' keep only the digit strings of the two ends.
    ''' </summary>
    Friend Class PeriodRange
        Inherits PeriodBase
        Implements IToken

        Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String, ByVal from As String, ByVal [to] As String)
            mintTokenStart = tokenStart
            mintTokenEnd = tokenEnd
            mstrTokenString = tokenString
            mstrFrom = from
            mstrTo = [to]
        End Sub

        Public ReadOnly Property FromPeriod() As String
            Get
                Return mstrFrom
            End Get
        End Property

        Public ReadOnly Property ToPeriod() As String
            Get
                Return mstrTo
            End Get
        End Property

        Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
            ' never called because this token is always an aggregation of other tokens,
            ' which are only constructed in the regnerate function in Scanner (they cannot be made directly from source)
            instanceifmatch = Nothing
            toadvancebyiffound = 0
            Return False
        End Function

        Private mstrTokenString As String
        Private mintTokenStart As Integer
        Private mintTokenEnd As Integer
        Public ReadOnly Property TokenEndPosition As Integer Implements IToken.TokenEndPosition
            Get
                Return mintTokenEnd
            End Get
        End Property

        Public ReadOnly Property TokenStartPosition As Integer Implements IToken.TokenStartPosition
            Get
                Return mintTokenStart
            End Get
        End Property

        Public ReadOnly Property TokenString As String Implements IToken.TokenString
            Get
                Return mstrTokenString
            End Get
        End Property

        Private mstrFrom As String
        Private mstrTo As String
    End Class

#End Region

End Namespace
