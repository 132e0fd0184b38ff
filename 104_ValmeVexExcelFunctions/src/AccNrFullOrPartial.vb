Option Explicit On
Option Strict On
''' <summary>
''' One full or partial account number: a run of characters up to the next +, (, ) or whitespace.
''' </summary>
Friend Class AccNrFullOrPartial
    Inherits AccLinkBase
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

    Public Overrides ReadOnly Property Link() As String
        Get
            Return TokenString
        End Get
    End Property

    ''' <summary>
    ''' "-" passes this test, so 100-200 scanned from its first character is one token and not a
    ''' subtraction.
    ''' </summary>
    Private Function IsAccountNumberCharacter(ByRef achar As Char) As Boolean
        'Any character other than +, (, ) and whitespace may be part of a full or part account number
        If achar = "+" Then
            Return False
        End If

        If achar = "(" Then
            Return False
        End If

        If achar = ")" Then
            Return False
        End If

        If Char.IsWhiteSpace(achar) Then
            Return False
        End If

        Return True
    End Function

    Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        ' These fields belong to the shared prototype and are overwritten on each call; the token
        ' returned is a new instance.
        mintTokenStart = pos
        mintTokenEnd = -1

        For i = pos To chars.Length - 1
            'this is not a semantic check, we only scan forward while the characters can belong to an account number
            If Not IsAccountNumberCharacter(chars(i)) Then
                Exit For
            End If

            mintTokenEnd = i
        Next

        'an account number may not end with a "-", so a trailing "-" (e.g. 1000-) is left out of the match
        If Not mintTokenEnd = -1 AndAlso CStr(chars(mintTokenEnd)) = "-" Then
            mintTokenEnd -= 1
        End If

        ' An end before pos means the character at pos cannot start an account number.
        If mintTokenEnd < mintTokenStart Then
            instanceifmatch = Nothing
            toadvancebyiffound = 0
            Return False
        Else
            mstrTokenString = New String(chars, mintTokenStart, mintTokenEnd - mintTokenStart + 1)
            instanceifmatch = New AccNrFullOrPartial(mintTokenStart, mintTokenEnd, mstrTokenString)
            ' E.g. for "1000-" at pos 0 the end is 3 and 4 characters are consumed. The "-" is
            ' left for the next token.
            toadvancebyiffound = mintTokenEnd - mintTokenStart + 1
            Return True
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
