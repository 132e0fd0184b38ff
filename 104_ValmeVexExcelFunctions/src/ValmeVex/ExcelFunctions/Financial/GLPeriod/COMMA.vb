' Recognises a single comma as a token for a GLPeriod tokenizer. An instance made with the
' parameterless constructor acts as a matcher. Its Match checks one character and, on success,
' hands back a new COMMA that records the one-character span and text, along with how far to
' advance.
Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Friend Class COMMA
        Implements IToken

        Private mstrTokenString As String
        Private mintTokenStart As Integer
        Private mintTokenEnd As Integer

        ''' <summary>
        ''' Leaves both positions at 0 and the text Nothing; Match reads none of these fields, so
        ''' such an instance can still be used to match.
        ''' </summary>
        Sub New()

        End Sub

        Public Sub New(ByVal tokenStart As Integer, ByVal tokenEnd As Integer, ByVal tokenString As String)
            mintTokenStart = tokenStart
            mintTokenEnd = tokenEnd
            mstrTokenString = tokenString
        End Sub

        ''' <summary>
        ''' pos must be a valid index into chars, otherwise the indexing throws. A comma at index 4
        ''' gives a token from 4 to 4 with text "," and an advance of 1. A miss sets the out values
        ''' to Nothing and 0. A match also overwrites this matcher's own fields.
        ''' </summary>
        Public Function Match(ByRef pos As Integer, ByRef chars() As Char, ByRef instanceifmatch As Global.ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod.IToken, ByRef toadvancebyiffound As Integer) As Boolean Implements Global.ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod.IToken.Match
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

        Public ReadOnly Property TokenEndPosition As Integer Implements Global.ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod.IToken.TokenEndPosition
            Get
                Return mintTokenEnd
            End Get
        End Property

        Public ReadOnly Property TokenStartPosition As Integer Implements Global.ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod.IToken.TokenStartPosition
            Get
                Return mintTokenStart
            End Get
        End Property

        Public ReadOnly Property TokenString As String Implements Global.ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial.GLPeriod.IToken.TokenString
            Get
                Return mstrTokenString
            End Get
        End Property
    End Class

End Namespace
