' Holds a merged span of two years and their separator, built by Scanner from three adjacent
' tokens, with positions covering the whole span.
Option Strict On

Namespace ValmeVex.ExcelFunctions.Financial.GLYear
Friend Class YearRange
    Inherits YearBase
    Implements IToken

    Private mstrTokenString As String
    Private mintTokenStart As Integer
    Private mintTokenEnd As Integer
    Private mstrFrom As String
    Private mstrTo As String

    Public ReadOnly Property FromYear() As String
        Get
            Return mstrFrom
        End Get
    End Property

    Public ReadOnly Property ToYear As String
        Get
            Return mstrTo
        End Get
    End Property

    ''' <summary>
    ''' tokenString is the joined text of all three tokens, while from and to hold just the digit
    ''' strings of the two years.
    ''' </summary>
    Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String, ByVal from As String, ByVal [to] As String)
        mintTokenStart = tokenStart
        mintTokenEnd = tokenEnd
        mstrTokenString = tokenString
        mstrFrom = from
        mstrTo = [to]
    End Sub

    ''' <summary>
    ''' Never matches, so raw scanning cannot yield a YearRange; one appears only through the
    ''' Scanner merge pass.
    ''' </summary>
    Public Function Match(ByRef pos As Integer, ByRef chars As Char(), ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        instanceifmatch = Nothing
        toadvancebyiffound = 0
        Return False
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
End Namespace
