' A parsed period range that keeps its source text and both ends as integers. A bound with too
' many digits for Integer makes Integer.Parse throw in the constructor.
Namespace ValmeVex.ExcelFunctions.Financial.GLPeriod
    Friend Class GLPeriodRange
        Inherits GLPeriodBase

        Public Sub New(ByVal text As String, ByVal fromPeriod As String, ByVal toPeriod As String)
            mintFrom = Integer.Parse(fromPeriod)
            mintTo = Integer.Parse(toPeriod)
            Me.Text = text
        End Sub

        Public ReadOnly Property FromPeriod() As Integer
            Get
                Return mintFrom
            End Get
        End Property

        Public ReadOnly Property ToPeriod() As Integer
            Get
                Return mintTo
            End Get
        End Property

        Private mintFrom As Integer
        Private mintTo As Integer

    End Class

End Namespace
