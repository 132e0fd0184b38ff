' Recognises a run of digits as one year token. A parameterless instance serves as the matcher.
' Match returns a new positioned instance and also leaves the last scan's start and end in the
' matcher's own fields.
Namespace ValmeVex.ExcelFunctions.Financial.GLYear
Friend Class YearSingle
    Inherits YearBase
    Implements IToken

    Private mstrTokenString As String
    Private mintTokenStart As Integer
    Private mintTokenEnd As Integer

    Public Sub New()
        ' no-op
    End Sub

    Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
        mintTokenStart = tokenStart
        mintTokenEnd = tokenEnd
        mstrTokenString = tokenString
    End Sub

    Public Function Match(ByRef pos As Integer, ByRef chars As Char(), ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        Me.mintTokenStart = pos
        Me.mintTokenEnd = -1

        ' Takes the longest digit run with no length limit, so "20195" is one token; Char.IsDigit
        ' accepts any Unicode decimal digit, not only 0-9.
        For i As Integer = pos To chars.Length - 1 Step 1
            If Char.IsDigit(chars(i)) Then
                Me.mintTokenEnd = i
            Else
                Exit For
            End If
        Next

        If Me.mintTokenEnd = -1 Then
            instanceifmatch = Nothing
            toadvancebyiffound = 0
            Return False
        End If

        ' For "2019:2020" at pos 0, the run ends at 3, giving text "2019" and an advance of 4.
        Me.mstrTokenString = New String(chars, Me.mintTokenStart, Me.mintTokenEnd - Me.mintTokenStart + 1)

        instanceifmatch = New YearSingle(Me.mintTokenStart, Me.mintTokenEnd, Me.mstrTokenString)
        toadvancebyiffound = Me.mintTokenEnd - Me.mintTokenStart + 1
        Return True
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
