''' <summary>
''' Serves as the root of a parsed expression: its top-level nodes are evaluated and summed, each
''' one negated when its operator is MINUS. For example, +100 and -30 give 70, and an empty node
''' list gives 0.
''' </summary>
Friend Class GLLinkExpressionTree
    Public Sub New()
    End Sub

    Public ReadOnly Property Nodes As New List(Of GLLinkExpressionTreeNode)

    Public Function Evaluate(gllinkOperandEvaluate As Func(Of GLLinkOperand, Double)) As Double
        Dim dblEvaluation As Double = 0
        Dim dblTempEvaluation As Double = 0
        For Each objTreeNode As GLLinkExpressionTreeNode In Me.Nodes()
            dblTempEvaluation = objTreeNode.Evaluate(gllinkOperandEvaluate)
            If objTreeNode.OperatorType = GLLinkExpressionTreeNode.OperatorTypes.MINUS Then
                dblTempEvaluation *= -1
            End If
            dblEvaluation += dblTempEvaluation
        Next
        Return dblEvaluation
    End Function
End Class
