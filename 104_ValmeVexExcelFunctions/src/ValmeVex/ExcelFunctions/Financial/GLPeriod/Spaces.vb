' Token for a run of whitespace characters. The Parser removes these tokens before it checks the
' expression.
Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Friend Class Spaces
        Implements IToken

        Public Sub New()

        End Sub

        Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
            mintTokenStart = tokenStart
            mintTokenEnd = tokenEnd
            mstrTokenString = tokenString
        End Sub

        Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
            ' Reads chars(pos) with no bounds check, which relies on the Scanner calling it only
            ' with pos inside the array.
            If Char.IsWhiteSpace(chars(pos)) Then
                toadvancebyiffound = 1
                mintTokenStart = pos
                mintTokenEnd = pos
                mstrTokenString = chars(pos)
                ' Takes the longest run of whitespace. For "1   2" with pos 1, the token spans
                ' indexes 1 to 3 and the advance is 3.
                For i As Integer = pos + 1 To chars.Length - 1
                    If Not Char.IsWhiteSpace(chars(i)) Then Exit For
                    toadvancebyiffound += 1
                    mintTokenEnd += 1
                    mstrTokenString += chars(i)
                Next

                instanceifmatch = New Spaces(mintTokenStart, mintTokenEnd, mstrTokenString)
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

End Namespace
