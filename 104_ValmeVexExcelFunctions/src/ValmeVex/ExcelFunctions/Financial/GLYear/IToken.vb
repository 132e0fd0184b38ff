' Token contract for GLYear; its namespace keeps it a separate type from the GLPeriod and root
' IToken interfaces.
Namespace ValmeVex.ExcelFunctions.Financial.GLYear

    Public Interface IToken

        ''' <summary>
        ''' ByRef lets Match write pos, instanceifmatch and toadvancebyiffound back to the caller.
        ''' </summary>
        Function Match(ByRef pos As Integer, ByRef chars As Char(), ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean

        ReadOnly Property TokenString As String
        ReadOnly Property TokenStartPosition As Integer
        ReadOnly Property TokenEndPosition As Integer

    End Interface

End Namespace
