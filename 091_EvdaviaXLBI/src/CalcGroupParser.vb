''' <summary>
''' Validates and inspects arithmetic expressions over row groups, where the operands are group IDs
''' and the operators are + - * /. The constructor hands those IDs to an ExpressionParser. Parse
''' returns that parser's result, and the default property maps the names found in an expression
''' back to group objects.
''' </summary>
Public Class CalcGroupParser
    Private mobjExpressionParser As ExpressionParser
    Private mlstGroupsAllowed As List(Of RowGroupBase)

    ''' <summary>
    ''' Walks the allowed groups in their stored order and keeps those whose ID is among the names
    ''' the parser returns. The result therefore follows list order, not expression order.
    ''' </summary>
    Default Public ReadOnly Property DistinctGroupsInCalc(ByVal calc As String) As List(Of RowGroupBase)
        Get
            Dim lstGroupsAllowedInCalc As New List(Of RowGroupBase)
            Dim lstNames As List(Of String) = mobjExpressionParser(calc)

            For Each objGroup As RowGroupBase In mlstGroupsAllowed
                Dim blnFound As Boolean = False
                For Each strName As String In lstNames
                    If objGroup.ID = strName Then
                        blnFound = True
                        Exit For
                    End If
                Next
                If blnFound Then lstGroupsAllowedInCalc.Add(objGroup)
            Next

            Return lstGroupsAllowedInCalc.Distinct.ToList
        End Get
    End Property

    Public Sub New(ByVal groupsAllowed As List(Of RowGroupBase))
        Dim lstOperators As New List(Of String)
        Dim lstIdentifiers As New List(Of String)
        ' The list is kept by reference, so groups added to it later are matched by the default
        ' property. The parser's identifiers, however, are fixed when this constructor runs.
        mlstGroupsAllowed = groupsAllowed
        lstOperators.Add("+")
        lstOperators.Add("-")
        lstOperators.Add("*")
        lstOperators.Add("/")

        For Each objGroup As RowGroupBase In groupsAllowed
            lstIdentifiers.Add(objGroup.ID)
        Next
        mobjExpressionParser = New ExpressionParser(lstOperators, lstIdentifiers)
    End Sub

    Public Function Parse(ByVal groupCalculation As String) As ExpressionParser.ParseResult
        Parse = mobjExpressionParser.Parse(groupCalculation)
    End Function
End Class
