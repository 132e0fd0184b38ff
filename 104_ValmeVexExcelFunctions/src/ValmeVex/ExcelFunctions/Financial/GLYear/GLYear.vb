' Token and part types for GL year expressions. InvalidChars, Spaces and COMMA each match at a
' character position. A match returns a new instance with the inclusive start index, the inclusive
' end index and the text, plus the number of characters to skip. A failed match returns Nothing
' and an advance of 0. GLYearBase is the base of the parsed year parts and keeps each part's
' source text.
Namespace ValmeVex.ExcelFunctions.Financial.GLYear

#Region "GLYear"

    ''' <summary>
    ''' Catch-all token: from pos it takes every character up to the next whitespace or digit, so
    ''' "20x4" gives "x" at index 2.
    ''' </summary>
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
        ''' Succeeds whenever the character at pos is neither whitespace nor a digit. The instance's
        ''' own fields are overwritten on each call, and the token handed back is a new instance.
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

    ''' <summary>
    ''' Token for a run of whitespace characters starting at pos.
    ''' </summary>
    Friend Class Spaces
        Implements IToken

        Public Sub New()

        End Sub

        Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
            mintTokenStart = tokenStart
            mintTokenEnd = tokenEnd
            mstrTokenString = tokenString
        End Sub

        ''' <summary>
        ''' Reads chars(pos) directly, so pos must be inside the array. For " \t2" with pos 0, the
        ''' token covers indexes 0 to 1 and the advance is 2.
        ''' </summary>
        Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
            If Char.IsWhiteSpace(chars(pos)) Then
                toadvancebyiffound = 1
                mintTokenStart = pos
                mintTokenEnd = pos
                mstrTokenString = chars(pos)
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

    ''' <summary>
    ''' Token for exactly one comma. Consecutive commas each make their own token.
    ''' </summary>
    Friend Class COMMA
        Implements IToken

        Public Sub New()

        End Sub

        Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
            mintTokenStart = tokenStart
            mintTokenEnd = tokenEnd
            mstrTokenString = tokenString
        End Sub

        ''' <summary>
        ''' Start and end are both pos, and the advance is always 1 on a match, so ",," matches
        ''' twice.
        ''' </summary>
        Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
            If chars(pos) = "," Then
                toadvancebyiffound = 1
                mintTokenStart = pos
                mintTokenEnd = pos
                mstrTokenString = chars(pos)
                instanceifmatch = New COMMA(mintTokenStart, mintTokenEnd, mstrTokenString)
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

    ''' <summary>
    ''' Abstract base of the parsed year parts. The Text property keeps the source text each part
    ''' was built from.
    ''' </summary>
    Public MustInherit Class GLYearBase

#Region "Properties"

        Public Property Text As String
            Get
                Return mstrText
            End Get
            Set(value As String)
                mstrText = value
            End Set
        End Property

#End Region

#Region "Private Data"

        Private mstrText As String

#End Region

    End Class

#End Region

End Namespace
