''' <summary>
''' Class that declares a SET token
''' </summary>
Friend Class [SET]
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
    ''' Matches the letters S, E, T at pos regardless of case, but the token text keeps the original
    ''' casing; the span is pos to pos + 2 and the advance is 3. Example: chars "a Set" with pos 2
    ''' yields text "Set", start 2, end 4. No character after the third is examined, so "SETS" also
    ''' yields a SET token for its first three characters.
    ''' </summary>
    Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        ' Requires three characters from pos onward: with chars.Length 5 only pos 0, 1 or 2 pass,
        ' since pos + 2 must be below 5. This also keeps pos + 1 and pos + 2 in range.
        If ((pos + 2) < chars.Length) Then
            If (Char.ToUpper(chars(pos)) = "S"c) Then
                If (Char.ToUpper(chars(pos + 1)) = "E"c) Then
                    If (Char.ToUpper(chars(pos + 2)) = "T"c) Then
                        Me.mintTokenStart = pos
                        Me.mintTokenEnd = pos + 2
                        ' Joining the three Chars with & produces a String of the original
                        ' characters.
                        Me.mstrTokenString = chars(pos) & chars(pos + 1) & chars(pos + 2)
                        toadvancebyiffound = 3 'if found, advance repository index by size of set, which is 3
                        instanceifmatch = New [SET](Me.mintTokenStart, Me.mintTokenEnd, Me.mstrTokenString)
                        Return True
                    End If
                End If
            End If
            ' Reached when there is enough input but a letter differs; the result equals the
            ' short-input branch.
            instanceifmatch = Nothing
            toadvancebyiffound = 0 'if not found, do not advance repository index
            Return False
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
