Option Explicit On
Option Strict On
''' <summary>
''' Holds one prototype of each token type; the prototypes only serve to call Match.
''' </summary>
Friend Class Tokens
    Private Shared mlstTokens As New List(Of IToken)

    Shared Sub New()
        'Build a list of the Tokens you are interested in matching on, in order of precedence.

        'The range separator is tried first so that whitespace around a ':' or 'TO' separator
        'is claimed by the separator before the Spaces token gets a chance to match it.

        mlstTokens.Add(New AccRangeSeparator())
        mlstTokens.Add(New Spaces())
        ' PLUS, COMMA, MINUS, ORB, CRB and [SET] come before AccNrFullOrPartial, which would
        ' otherwise take a leading "," or "-" as the start of an account number.
        mlstTokens.Add(New PLUS())
        mlstTokens.Add(New COMMA())
        mlstTokens.Add(New MINUS())
        mlstTokens.Add(New ORB())
        mlstTokens.Add(New CRB())
        mlstTokens.Add(New [SET]())
        mlstTokens.Add(New AccNrFullOrPartial())
        ' Tried only after every other type has failed at this position.
        mlstTokens.Add(New InvalidChars())
    End Sub

    ''' <summary>
    ''' The first type whose Match succeeds wins. If none does, Nothing is returned and
    ''' toadvancebyiffound holds 0 from the last failed Match.
    ''' </summary>
    Shared Function GetIfMatch(ByRef pos As Integer, ByRef chars() As Char, ByRef toadvancebyiffound As Integer) As IToken
        Dim instance As IToken = Nothing
        'Loop throug each token in the tokens list, to find if any match for the sequence of characaters that starts at position pos
        For i = 0 To mlstTokens.Count - 1
            'Match sets toadvancebyiffound, this allows the scanner to know how many characters to skip past since they form part of this match.
            If mlstTokens(i).Match(pos, chars, instance, toadvancebyiffound) Then
                Return instance
            End If
        Next
        Return Nothing
    End Function

End Class
