' Catch-all token that Tokens tries last. From pos it takes every character up to the next
' whitespace or digit. This includes colons, commas and letters, so "1x,2" gives an InvalidChars
' token "x," at index 1. The Parser rejects any expression that contains one of these tokens.
Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Friend Class InvalidChars
        Implements IToken

        Public Sub New()

        End Sub

        Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
            mintTokenStart = tokenStart
            mintTokenEnd = tokenEnd
            mstrTokenString = tokenString
        End Sub

        ''' <summary>
        ''' The token fails only when the character at pos is whitespace or a digit, and Spaces or
        ''' PeriodSingle already match those earlier in the Tokens order.
        ''' </summary>
        Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
            Dim intCount As Integer = 0

            For i As Integer = pos To chars.Length - 1
                If Char.IsWhiteSpace(chars(i)) OrElse Char.IsDigit(chars(i)) Then Exit For
                intCount += 1
            Next

            If intCount = 0 Then
                instanceifmatch = Nothing
                toadvancebyiffound = 0
                Return False
            End If

            toadvancebyiffound = intCount
            mintTokenStart = pos
            mintTokenEnd = pos + intCount - 1
            Me.mstrTokenString = New String(chars, mintTokenStart, mintTokenEnd - mintTokenStart + 1)
            instanceifmatch = New InvalidChars(mintTokenStart, mintTokenEnd, Me.mstrTokenString)
            Return True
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
