' Recognises the separator between two years, either a colon or the word TO in any case, together
' with the whitespace around it. A parameterless instance acts as a matcher: Match reads from a
' position and hands back a new positioned instance. Each success also overwrites the matcher's
' own fields.
Option Strict On

Namespace ValmeVex.ExcelFunctions.Financial.GLYear
Friend Class YearRangeSeparator
    Implements IToken

    ''' <summary>
    ''' Used for matcher instances; positions and text stay unset until a successful Match.
    ''' </summary>
    Public Sub New()
        ' no-op
    End Sub

    Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
        mintTokenStart = tokenStart
        mintTokenEnd = tokenEnd
        mstrTokenString = tokenString
    End Sub


    Private mstrTokenString As String
    Private mintTokenStart As Integer
    Private mintTokenEnd As Integer

    ' valid values
    ' : with or without spaces around it

    ' TO (i.e. any number (>=1) of spaces before a T followed by an O
    ' followed by any number (>=1) of spaces)

    Public Function Match(ByRef pos As Integer, ByRef chars As Char(), ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements IToken.Match
        ' Whitespace before and after the colon or TO is counted separately, because TO is
        ' accepted only with at least one space on each side.
        Dim iSpaceCount As Int16 = 0
        Dim iSpaceCountTAfter As Int16 = 0
        Dim iToFound As Boolean = False
        Dim iSeparatorFound As Boolean = False
        Dim iTokenTerminationCondition As Boolean = False
        ' Once a colon or TO is seen, only whitespace may follow; any other character, including a
        ' second colon, ends the scan.
        For j As Integer = pos To chars.Length - 1 Step 1
            If Char.IsWhiteSpace(chars(j)) Then
                If iTokenTerminationCondition = True Then
                    iSpaceCountTAfter += 1S
                Else
                    iSpaceCount += 1S
                End If
            ElseIf iTokenTerminationCondition = False AndAlso CStr(chars(j)) = ":" Then
                iSeparatorFound = True
                iTokenTerminationCondition = True
            ElseIf iTokenTerminationCondition = False AndAlso Char.ToUpper(chars(j)) = "T"c AndAlso j + 1 < chars.Length AndAlso Char.ToUpper(chars(j + 1)) = "O"c Then
                j += 1
                iToFound = True
                iTokenTerminationCondition = True
            Else
                ' this is not a character that can be part of the token
                ' do not proceed
                Exit For
            End If
        Next

        ' "2019TO2020" and "2019 TO2020" fail here, and since no colon was seen, Match returns
        ' False.
        If iToFound AndAlso (iSpaceCount > 0 AndAlso iSpaceCountTAfter > 0) Then
            ' to is always enclosed in spaces
            Me.mintTokenStart = pos
            ' For "2019 to 2021" at pos 4: one space before and one after, so end = 4 - 1 + 2 + 2
            ' = 7, with text " to " and an advance of 4.
            Me.mintTokenEnd = pos - 1 + (iSpaceCount + iSpaceCountTAfter) + 2 ' TO is two characters
            Me.mstrTokenString = New String(chars, Me.mintTokenStart, Me.mintTokenEnd - Me.mintTokenStart + 1)

            instanceifmatch = New YearRangeSeparator(Me.mintTokenStart, Me.mintTokenEnd, Me.mstrTokenString)
            toadvancebyiffound = Me.mintTokenEnd - Me.mintTokenStart + 1
            Return True
        ElseIf iSeparatorFound Then ' ":" as separator
            Me.mintTokenStart = pos
            ' For "2019 : 2020" at pos 4: two spaces plus the colon, so end = 4 - 1 + 2 + 1 = 6,
            ' with text " : ". Trailing whitespace is taken even when no year follows.
            Me.mintTokenEnd = pos - 1 + (iSpaceCount + iSpaceCountTAfter) + 1
            Me.mstrTokenString = New String(chars, Me.mintTokenStart, Me.mintTokenEnd - Me.mintTokenStart + 1)

            instanceifmatch = New YearRangeSeparator(Me.mintTokenStart, Me.mintTokenEnd, Me.mstrTokenString)
            toadvancebyiffound = Me.mintTokenEnd - Me.mintTokenStart + 1
            Return True
        Else
            instanceifmatch = Nothing
            toadvancebyiffound = 0
            Return False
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
End Namespace
