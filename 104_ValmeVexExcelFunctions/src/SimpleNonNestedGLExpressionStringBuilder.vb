''' <summary>
''' Collects signed general-ledger operands (single or partial account numbers, account ranges and
''' named account sets) in the order added, then renders them as one flat expression of additions
''' and subtractions. Each Add method wraps its arguments in a GLLinkOperand subtype and stores it
''' with a flag that is True for subtraction. GetUsageExpressionText walks the list once, joining
''' operands with " + " or " - " and taking each operand's text from its UsageString.
''' </summary>
Friend Class SimpleNonNestedGLExpressionStringBuilder
    ''' <summary>
    ''' The Boolean key is the minus flag; list order is the output order.
    ''' </summary>
    Private mlstItems As List(Of KeyValuePair(Of Boolean, GLLinkOperand)) = New List(Of KeyValuePair(Of Boolean, GLLinkOperand))

    Public Sub AddPartOrFullAccount(ByVal isMinus As Boolean, ByVal partorfullAccount As String)
        mlstItems.Add(New KeyValuePair(Of Boolean, GLLinkOperand)(isMinus, CType(New GLFullOrPartAccountNumber("", partorfullAccount), GLLinkOperand)))
    End Sub

    Public Sub AddRange(ByVal isMinus As Boolean, ByVal rangeFrom As String, ByVal rangeTo As String)
        mlstItems.Add(New KeyValuePair(Of Boolean, GLLinkOperand)(isMinus, CType(New GLAccountRange("", rangeFrom, rangeTo), GLLinkOperand)))
    End Sub

    Public Sub AddAccountSet(ByVal isMinus As Boolean, ByVal accountSetName As String)
        mlstItems.Add(New KeyValuePair(Of Boolean, GLLinkOperand)(isMinus, CType(New GLAccountSet("", accountSetName, "", "100"), GLLinkOperand)))
    End Sub

    Public Function GetUsageExpressionText() As String
        Dim myoutputstr As String = ""
        For Each kvp As KeyValuePair(Of Boolean, GLLinkOperand) In mlstItems
            ' A leading minus is written as "-" with no spaces, a leading plus writes nothing, and
            ' later items get " - " or " + ". Example: a plus range then a minus set gives "(range
            ' text) - set text"; an empty list returns "".
            If kvp.Key Then
                If myoutputstr = "" Then
                    myoutputstr = "-"
                Else
                    myoutputstr &= " - "
                End If
            Else
                If myoutputstr <> "" Then
                    myoutputstr &= " + "
                End If
            End If

            myoutputstr += GetUsageStringWrappedInRoundBracketsIfNecessary(kvp.Value)
        Next

        Return myoutputstr
    End Function

    ''' <summary>
    ''' Account sets are written bare, while account numbers and ranges are put in round brackets.
    ''' </summary>
    Private Function GetUsageStringWrappedInRoundBracketsIfNecessary(ByVal operand As GLLinkOperand)
        If TypeOf operand Is GLAccountSet Then
            'No need to wrap in round brackets
            Return operand.UsageString
        Else
            Return "(" + operand.UsageString + ")"
        End If
    End Function
End Class
