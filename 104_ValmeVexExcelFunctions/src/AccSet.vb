' Represents an account set reference. The scanner replaces a [SET] token that is followed by a
' bracketed group with one AccSet, whose text is cut straight from the source characters, from the
' SET token's start through the matching closing bracket. The parser passes SetName to the
' workbook's account set manager to fetch the GLAccountSet.
Option Explicit On
Option Strict On
Partial Friend Class AccSet
    Inherits AccLinkBase
    Implements IToken

    Private mstrTokenString As String
    Private mintTokenStart As Integer
    Private mintTokenEnd As Integer
    ''' <summary>
    ''' Concatenated texts of the tokens between the outer brackets, with the outer brackets left
    ''' out; inner brackets are kept, so a group holding a(b) gives the name a(b).
    ''' </summary>
    Private mstrSetName As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String, ByVal setName As String)
        mintTokenStart = tokenStart
        mintTokenEnd = tokenEnd
        mstrTokenString = tokenString
        mstrSetName = setName
    End Sub

    Public ReadOnly Property SetName() As String
        Get
            Return mstrSetName
        End Get
    End Property

    Public Overrides ReadOnly Property Link() As String
        Get
            Return TokenString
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
