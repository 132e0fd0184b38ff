' Compares two late-bound values with a comparator given as text and returns the Boolean result;
' "<>" and "!=" both mean not equal.
Imports VB = Microsoft.VisualBasic

Module modEvalExpr

    Public Function Evaluate(ByVal LHS As Object, ByVal Comparator As String, ByVal RHS As Object) As Boolean
        Select Case Comparator
            Case "="
                Evaluate = LHS = RHS
            Case ">"
                Evaluate = LHS > RHS
            Case "<"
                Evaluate = LHS < RHS
            Case "<="
                Evaluate = LHS <= RHS
            Case ">="
                Evaluate = LHS >= RHS
            Case "<>", "!="
                Evaluate = LHS <> RHS
            ' An unrecognised comparator leaves the function at its default value, False.
            Case Else

        End Select
    End Function

End Module
