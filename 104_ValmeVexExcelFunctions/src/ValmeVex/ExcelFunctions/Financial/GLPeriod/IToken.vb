' Token contract for GLPeriod, a distinct type from the other same-named IToken interfaces.
Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Public Interface IToken

        ''' <summary>
        ''' Every argument is ByRef, so an implementation can overwrite the caller's variables.
        ''' </summary>
        Function Match(ByRef pos As Integer, ByRef chars As Char(), ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean

        ReadOnly Property TokenString As String
        ReadOnly Property TokenStartPosition As Integer
        ReadOnly Property TokenEndPosition As Integer

    End Interface

End Namespace
