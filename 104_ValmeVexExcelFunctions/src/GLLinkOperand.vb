''' <summary>
''' Base class for every operand an expression can reference. It holds the source text and a
''' drilldown negate flag, and each operand type must supply its own usage text.
''' </summary>
Public MustInherit Class GLLinkOperand
    Protected Sub New()
    End Sub

    Public Property Text As String
        Get
            Return mstrText
        End Get
        Set(value As String)
            mstrText = value
        End Set
    End Property

    Public ReadOnly Property DrilldownNegate As Boolean
        Get
            Return mblnDrilldownNegate
        End Get
    End Property
    ''' <summary>
    ''' Only code in the same assembly can change the flag; other code can only read it.
    ''' </summary>
    Friend Sub SetDrilldownNegate(negate As Boolean)
        mblnDrilldownNegate = negate
    End Sub

    Public MustOverride ReadOnly Property UsageString As String

    Private mstrText As String
    Private mblnDrilldownNegate As Boolean
End Class
