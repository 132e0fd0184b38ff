''' <summary>
''' Class that declares a MINUS token
''' </summary>
Friend Class MINUS
    Implements IToken

    ''' <summary>
    ''' These fields are overwritten by every successful Match on this instance, so a matcher object
    ''' also keeps the position of its most recent hit.
    ''' </summary>
    Private mstrTokenString As String
    Private mintTokenStart As Integer
    Private mintTokenEnd As Integer

    ''' <summary>
    ''' Leaves start and end at 0 and the text Nothing, giving an instance on which Match can be
    ''' called.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(tokenStart As Integer, tokenEnd As Integer, tokenString As String)
        Me.mintTokenStart = tokenStart
        Me.mintTokenEnd = tokenEnd

        Me.mstrTokenString = tokenString
    End Sub

    ''' <summary>
    ''' On success this returns True, sets instanceifmatch to a new MINUS whose start and end both
    ''' equal pos and whose text is "-", and sets toadvancebyiffound to 1; otherwise it returns
    ''' False, Nothing and 0.
    ''' </summary>
    Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        ' There is no bounds check, so pos outside chars throws IndexOutOfRangeException.
        If chars(pos) = "-"c Then
            toadvancebyiffound = 1 'if found, advance repository index by 1
            Me.mintTokenStart = pos
            Me.mintTokenEnd = pos
            Me.mstrTokenString = chars(pos)
            instanceifmatch = New MINUS(Me.mintTokenStart, Me.mintTokenEnd, Me.mstrTokenString)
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
