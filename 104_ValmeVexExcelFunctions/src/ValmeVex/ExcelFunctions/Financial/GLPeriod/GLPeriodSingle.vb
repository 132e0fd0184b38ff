' A parsed single period that keeps its source text and its digit string, which
' GLPeriodExpresssion later parses as an Integer.
Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod
    Friend Class GLPeriodSingle
        Inherits GLPeriodBase

        Public Sub New(ByVal text As String, ByVal singlePeriod As String)
            mstrSingle = singlePeriod
            Me.Text = text
        End Sub

        Public ReadOnly Property Period() As String
            Get
                Return mstrSingle
            End Get
        End Property

        Private mstrSingle As String

    End Class

End Namespace
