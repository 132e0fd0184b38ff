' Matches a run of characters up to the next letter, digit, whitespace, +, -, (, ) or ?. Tokens
' tries it last of all the token types. The parser rejects the link with ParseResult.InvalidChars,
' at the run's start position, if any such token is left after scanning.
Option Explicit On
Option Strict On

Friend Class InvalidChars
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

    Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        Dim charcount As Integer = 0
        Dim scanIndex As Integer

        ' Example: for "#$1" at pos 0 the loop stops at index 2 on the digit, so charcount is 2
        ' and the token spans 0 to 1 with text "#$".
        For scanIndex = pos To chars.Length - 1
            'scan until we encounter a valid token term
            If Char.IsWhiteSpace(chars(scanIndex)) OrElse Char.IsLetterOrDigit(chars(scanIndex)) OrElse chars(scanIndex) = "+" OrElse chars(scanIndex) = "-" OrElse chars(scanIndex) = "(" OrElse chars(scanIndex) = ")" OrElse chars(scanIndex) = "?" Then
                Exit For
            End If

            charcount += 1
        Next scanIndex

        ' A zero count means chars(pos) is itself a stopping character, so False with an advance
        ' of 0 reports no match.
        If charcount = 0 Then
            instanceifmatch = Nothing
            toadvancebyiffound = 0
            Return False
        End If

        toadvancebyiffound = charcount
        mintTokenStart = pos
        mintTokenEnd = pos + charcount - 1
        mstrTokenString = New String(chars, mintTokenStart, (mintTokenEnd - mintTokenStart) + 1)
        instanceifmatch = New InvalidChars(mintTokenStart, mintTokenEnd, mstrTokenString)
        Return True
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
