''' <summary>
''' One term of a parsed expression, carrying its sign, its source text, and either an operand or
''' child nodes. Evaluation recurses: a leaf resolves its operand, and a branch returns the signed
''' sum of its children.
''' </summary>
Friend Class GLLinkExpressionTreeNode
    Public Enum OperatorTypes
        PLUS = 1
        MINUS = 2
    End Enum

    Public ReadOnly Property OperatorType As OperatorTypes
        Get
            Return mOperator
        End Get
    End Property

    Public Sub New(link As String, operatorType As OperatorTypes, gllinkOperand As GLLinkOperand)
        mstrLink = link
        mOperator = operatorType
        mOperand = gllinkOperand
    End Sub

    Public ReadOnly Property IsLeaf As Boolean
        Get
            Return Me.Nodes.Count() = 0
        End Get
    End Property

    Public ReadOnly Property Link As String
        Get
            Return mstrLink
        End Get
    End Property

    Public ReadOnly Property LinkOperand As GLLinkOperand
        Get
            Return mOperand
        End Get
    End Property

    Public ReadOnly Property Nodes As New List(Of GLLinkExpressionTreeNode)

    ''' <summary>
    ''' The parent applies a node's own operator, not this method. A leaf holding a GLAccountSet
    ''' evaluates that set's own expression with the same callback, so nested sets resolve down to
    ''' plain operands. Any other operand goes straight to the callback. On a branch, the node's own
    ''' operand is ignored; for example, children +50 and -20 give 30.
    ''' </summary>
    Public Function Evaluate(gllinkOperandEvaluate As Func(Of GLLinkOperand, Double)) As Double
        Dim dblEvaluation As Double = 0
        Dim dblTempEvaluation As Double = 0
        If Me.IsLeaf Then
            If TypeOf Me.LinkOperand Is GLAccountSet Then
                dblEvaluation += DirectCast(Me.LinkOperand, GLAccountSet).Evaluate(gllinkOperandEvaluate)
            Else
                dblEvaluation += gllinkOperandEvaluate(Me.LinkOperand)
            End If
        Else
            For Each objTreeNode As GLLinkExpressionTreeNode In Me.Nodes()
                dblTempEvaluation = objTreeNode.Evaluate(gllinkOperandEvaluate)
                If objTreeNode.OperatorType = OperatorTypes.MINUS Then
                    dblTempEvaluation *= -1
                End If
                dblEvaluation += dblTempEvaluation
            Next
        End If
        Return dblEvaluation
    End Function

    Private mstrLink As String
    Private mOperator As OperatorTypes
    Private mOperand As GLLinkOperand
End Class
