''' <summary>
''' Class that declares a Spaces token
''' </summary>
Friend Class Spaces
    Implements IToken

    Private mstrTokenString As String
    Private mintTokenStart As Integer
    Private mintTokenEnd As Integer

    Public Sub New()
    End Sub

    Public Sub New(tokenStart As Integer, tokenEnd As Integer, tokenString As String)
        Me.mintTokenStart = tokenStart
        Me.mintTokenEnd = tokenEnd

        Me.mstrTokenString = tokenString
    End Sub

    ''' <summary>
    ''' Treats a whole run of whitespace as one token: after the whitespace character at pos it
    ''' keeps extending until the first non-whitespace character or the end of chars. Example: chars
    ''' "a  \tb" with pos 1 yields text "  \t", start 1, end 3 and an advance of 3.
    ''' </summary>
    Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        ' Char.IsWhiteSpace also accepts tabs and line breaks, so these join the same token as
        ' spaces.
        If (Char.IsWhiteSpace(chars(pos))) Then
            toadvancebyiffound = 1 'if found, advance repository index by 1
            Me.mintTokenStart = pos
            Me.mintTokenEnd = pos
            Me.mstrTokenString = chars(pos)
            ' Each extra whitespace character raises the advance, the end and the text together,
            ' so the advance always equals end - start + 1; if whitespace runs to the end of
            ' input, the loop stops at chars.Length - 1.
            For i As Integer = pos + 1 To chars.Length - 1
                If (Char.IsWhiteSpace(chars(i))) Then
                    toadvancebyiffound = toadvancebyiffound + 1
                    Me.mintTokenEnd += 1
                    Me.mstrTokenString += chars(i)
                Else
                    Exit For
                End If
            Next
            ' A new instance carries the result so later matches on this object do not change it.
            instanceifmatch = New Spaces(Me.mintTokenStart, Me.mintTokenEnd, Me.mstrTokenString)
            Return True
        Else
            instanceifmatch = Nothing
            toadvancebyiffound = 0 'if not found, do not advance repository index
            Return False
        End If
    End Function

    Public ReadOnly Property TokenEndPosition() As Integer Implements IToken.TokenEndPosition
        Get
            Return Me.mintTokenEnd
        End Get
    End Property

    Public ReadOnly Property TokenStartPosition() As Integer Implements IToken.TokenStartPosition
        Get
            Return Me.mintTokenStart
        End Get
    End Property

    Public Overloads ReadOnly Property TokenString() As String Implements IToken.TokenString
        Get
            Return Me.mstrTokenString
        End Get
    End Property
End Class
