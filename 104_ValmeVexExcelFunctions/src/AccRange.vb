' Holds one account range such as 1000:1999 or 1000 TO 1999. The scanner creates it by collapsing
' an AccNrFullOrPartial, an AccRangeSeparator and a second AccNrFullOrPartial into one token. Its
' positions run from the first account's start to the second account's end, and the parser splits
' it again through FromAccLink and ToAccLink into a GLAccountRange.
Option Explicit On

Option Strict On
Partial Friend Class AccRange
    Inherits AccLinkBase
    Implements IToken

    Private mstrTokenString As String
    Private mintTokenStart As Integer
    Private mintTokenEnd As Integer
    ''' <summary>
    ''' Token text of the left-hand account only, without the separator or its surrounding
    ''' whitespace.
    ''' </summary>
    Private mstrFromAccLink As String
    Private mstrToAccLink As String

    Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String, ByVal fromAccLink As String, ByVal toAccLink As String)
        mintTokenStart = tokenStart
        mintTokenEnd = tokenEnd
        mstrTokenString = tokenString
        mstrFromAccLink = fromAccLink
        mstrToAccLink = toAccLink
    End Sub

    Public Overrides ReadOnly Property Link() As String
        Get
            ' The full range text, separator included (for example "1000 TO 1999"), not either
            ' endpoint.
            Return TokenString
        End Get
    End Property

    Public ReadOnly Property FromAccLink() As String
        Get
            Return mstrFromAccLink
        End Get
    End Property

    Public ReadOnly Property ToAccLink() As String
        Get
            Return mstrToAccLink
        End Get
    End Property

    Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        ' The scanner builds this token from the tokens it matched, so it never matches characters itself.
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
