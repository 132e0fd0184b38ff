' A parsed year range that keeps its source text and both ends as integers. A bound with too many
' digits for Integer makes Integer.Parse throw in the constructor.
Namespace ValmeVex.ExcelFunctions.Financial.GLYear
    Friend Class GLYearRange
        Inherits GLYearBase

        Public Sub New(ByVal text As String, ByVal fromYear As String, ByVal toYear As String)
            mintFrom = Integer.Parse(fromYear)
            mintTo = Integer.Parse(toYear)
            Me.Text = text
        End Sub

        Public ReadOnly Property FromYear() As Integer
            Get
                Return mintFrom
            End Get
        End Property

        Public ReadOnly Property ToYear() As Integer
            Get
                Return mintTo
            End Get
        End Property

        Private mintFrom As Integer
        Private mintTo As Integer

    End Class

End Namespace
