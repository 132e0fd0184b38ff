' Abstract base for GLPeriod types, holding one read-write Text string and nothing else; it cannot
' be created directly.
Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod

    Friend MustInherit Class GLPeriodBase
        Private mstrText As String
        Public Property Text() As String
            Get
                Return mstrText
            End Get
            Set(ByVal value As String)
                mstrText = value
            End Set
        End Property
    End Class

End Namespace
