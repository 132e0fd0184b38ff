Option Explicit On
Option Strict On
''' <summary>
''' The range separator ':' or 'TO', together with the whitespace on either side of it.
''' </summary>
Friend Class AccRangeSeparator
    Implements IToken

    Private mstrTokenString As String
    Private mintTokenStart As Integer
    Private mintTokenEnd As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
        mintTokenStart = tokenStart
        mintTokenEnd = tokenEnd
        mstrTokenString = tokenString
    End Sub

    ''' <summary>
    ''' E.g. " : " at pos 5 gives 1 whitespace before and 1 after, so the token ends at 4 + 1 + 1 +
    ''' 1 = 7 and covers 3 characters.
    ''' </summary>
    Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        Dim whitespacebeforecount As Short = 0
        Dim whitespaceaftercount As Short = 0
        Dim istheword_TO As Boolean = False
        Dim istheColon As Boolean = False
        Dim whiteSpaceafterColon As Boolean = False
        'the range seperator is either ':' with optional whitespace around it,
        'or the word 'TO' (any case) with whitespace on both sides of it.

        For i = pos To chars.Length - 1
            If Char.IsWhiteSpace(chars(i)) Then
                'whitespace counts as after the separator once the ':' or 'TO' has been encountered, otherwise as before it
                If whiteSpaceafterColon Then
                    whitespaceaftercount += 1S
                Else
                    whitespacebeforecount += 1S
                End If
            ElseIf (Not whiteSpaceafterColon) AndAlso chars(i) = ":" Then
                istheColon = True
                whiteSpaceafterColon = True
            ElseIf (Not whiteSpaceafterColon) AndAlso (Char.ToUpper(chars(i)) = "T") AndAlso ((i + 1 < chars.Length) AndAlso Char.ToUpper(chars(i + 1)) = "O") Then
                istheword_TO = True
                'skip the "O" since we know that the next character belongs to the TO word.
                i += 1
                whiteSpaceafterColon = True
            Else
                ' Stops at the first other character, normally the start of the second account
                ' number.
                Exit For
            End If
        Next

        'the TO word is only a valid separator when surrounded by whitespace, i.e. [ \t]+ 'TO' [ \t]+
        If istheword_TO AndAlso whitespacebeforecount > 0 AndAlso whitespaceaftercount > 0 Then
            'cover the range of characters from the point of first match to 2 plus the summated count
            'of whitespace characters encountered.
            mintTokenStart = pos
            ' E.g. " TO " at pos 10 ends at 9 + 1 + 1 + 2 = 13 and covers 4 characters. In 100
            ' TOTAL the T after TO ends the scan with no whitespace after it, so no separator is
            ' matched.
            mintTokenEnd = (pos - 1) + whitespacebeforecount + whitespaceaftercount + 2
            mstrTokenString = New String(chars, mintTokenStart, (mintTokenEnd - mintTokenStart) + 1)
            instanceifmatch = New AccRangeSeparator(mintTokenStart, mintTokenEnd, mstrTokenString)
            toadvancebyiffound = (mintTokenEnd - mintTokenStart) + 1
            Return True
        ElseIf istheColon Then
            'cover the range of characters from the point of first match to 1 plus the summated count
            'of whitespace characters encountered.
            mintTokenStart = pos
            mintTokenEnd = (pos - 1) + whitespacebeforecount + whitespaceaftercount + 1
            mstrTokenString = New String(chars, mintTokenStart, (mintTokenEnd - mintTokenStart) + 1)
            instanceifmatch = New AccRangeSeparator(mintTokenStart, mintTokenEnd, mstrTokenString)
            toadvancebyiffound = (mintTokenEnd - mintTokenStart) + 1
            Return True
        Else
            ' Whitespace alone, or a TO without whitespace on both sides, is no separator and is
            ' left for the next token type in the list.
            instanceifmatch = Nothing
            toadvancebyiffound = 0
            Return False
        End If
    End Function

    Public ReadOnly Property TokenEndPosition() As Integer Implements IToken.TokenEndPosition
        Get
            Return mintTokenEnd
        End Get
    End Property

    Public ReadOnly Property TokenStartPosition() As Integer Implements IToken.TokenStartPosition
        Get
            Return mintTokenStart
        End Get
    End Property

    Public ReadOnly Property TokenString() As String Implements IToken.TokenString
        Get
            Return mstrTokenString
        End Get
    End Property
End Class
