' A parsed single year that keeps its source text and its digit string, which GLYearExpresssion
' later parses as an Integer.
Namespace ValmeVex.ExcelFunctions.Financial.GLYear
    Friend Class GLYearSingle
        Inherits GLYearBase

        Public Sub New(ByVal text As String, ByVal singleYear As String)
            mstrSingle = singleYear
            Me.Text = text
        End Sub

        Public ReadOnly Property Year() As String
            Get
                Return mstrSingle
            End Get
        End Property

        Private mstrSingle As String

    End Class

End Namespace
