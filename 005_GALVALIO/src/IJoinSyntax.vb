''' <summary>
''' Empty implementation of _IJoinSyntax: GenerateSQL returns Nothing, and SQLStandardID ignores
''' sets and reads as 0.
''' </summary>
Friend Class IJoinSyntax
    Implements _IJoinSyntax
    Function GenerateSQL(ByVal arrJoinInfo) As String Implements _IJoinSyntax.GenerateSQL
    End Function
    Property SQLStandardID() As Integer Implements _IJoinSyntax.SQLStandardID
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

End Class
