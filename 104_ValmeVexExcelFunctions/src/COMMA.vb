' Matches a single ',' character as a token. The parser later swaps each COMMA for a PLUS with the
' same positions and text, so a comma-separated list of accounts is summed like a + expression.
Option Explicit On
Option Strict On
Friend Class COMMA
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
        ' Only chars(pos) is read, so pos must lie inside the array; the scanner's loop keeps it
        ' there.
        If chars(pos) = "," Then
            toadvancebyiffound = 1
            mintTokenStart = pos
            mintTokenEnd = pos
            mstrTokenString = chars(pos)
            instanceifmatch = New COMMA(mintTokenStart, mintTokenEnd, mstrTokenString)
            Return True
        Else
            ' On no match the prototype's own fields are left unchanged, and Tokens.GetIfMatch
            ' moves on to the next token type.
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
