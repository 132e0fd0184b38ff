''' <summary>
''' Parses arithmetic column expressions and resolves the names they use back to column objects,
''' matching on ID, alias or name as chosen at construction. The constructor feeds the chosen
''' property of each allowed column, together with + - * /, to an ExpressionParser. Parse returns
''' its ParseResult, and the default property lists the allowed columns named in an expression.
''' GetAllDataColumnsForCalc builds on the default property, expanding calculated columns
''' recursively into the static columns beneath them, with mlstCalcsInProgress as shared state that
''' stops cycles.
''' </summary>
Public Class ColumnCalculationParser
    Private mobjExpressionParser As ExpressionParser
    Private mlstColumnsAllowed As List(Of ColumnBase)
    Private mColumnPropertyUsedInCalc As ColumnPropertyUsedInCalc
    ''' <summary>
    ''' Holds the nested calculation strings on the current recursion path. Entries are removed on
    ''' the way back out, so the list is empty between top-level calls.
    ''' </summary>
    Private mlstCalcsInProgress As New List(Of String)

    ''' <summary>
    ''' Nested calculations are parsed by this same instance, so they must name columns by the same
    ''' property. A calculated column that is not in the allowed list is never reached.
    ''' </summary>
    Public Function GetAllDataColumnsForCalc(ByVal calc As String)
        Dim DataColumns As New List(Of StaticColumn)
        Dim DataColumnsUnique As New List(Of StaticColumn)

        'Extract the data columns from the calculation and add any calc columns on the way
        'Recursion is used here to go back into the calc and extract the required data columns
        For Each objColumn As Evdavia.XLBI.ColumnBase In Me(calc)
            If TypeOf (objColumn) Is StaticColumn Then
                DataColumns.Add(DirectCast(objColumn, StaticColumn))
            ElseIf TypeOf (objColumn) Is Evdavia.XLBI.CalcColumn Then
                Dim strNestedCalc As String = DirectCast(objColumn, Evdavia.XLBI.CalcColumn).Calculation
                ' Skips a calculation that is already being expanded higher up. Example: top calc
                ' 'B+1', where B is 'A*2' and A is 'B+1', expands 'A*2', then 'B+1' once more, and
                ' then stops at 'A*2'.
                If Not mlstCalcsInProgress.Contains(strNestedCalc) Then
                    mlstCalcsInProgress.Add(strNestedCalc)
                    Try
                        DataColumns.AddRange(GetAllDataColumnsForCalc(strNestedCalc))
                    Finally
                        mlstCalcsInProgress.Remove(strNestedCalc)
                    End Try
                End If
            End If
        Next

        'Remove duplicates in list
        For Each objColumn As StaticColumn In DataColumns
            ' Keeps the first column for each Name and preserves order, so two different column
            ' objects with the same Name collapse to one.
            Dim blnColumnFound As Boolean = False
            For Each objColumnUnique As StaticColumn In DataColumnsUnique
                If objColumnUnique.Name = objColumn.Name Then
                    blnColumnFound = True
                    Exit For
                End If
            Next

            If Not blnColumnFound Then
                DataColumnsUnique.Add(objColumn)
            End If
        Next

        Return DataColumnsUnique
    End Function

    Default Public ReadOnly Property DistinctColumnsInCalc(ByVal calc As String) As List(Of ColumnBase)
        Get
            Dim lstColumnsAllowedInCalc As New List(Of ColumnBase)
            Dim lstNames As List(Of String) = mobjExpressionParser(calc)

            ' The result follows the order of mlstColumnsAllowed. With allowed Sales then Cost,
            ' 'Cost-Sales' returns Sales, Cost.
            For Each objColumn As ColumnBase In mlstColumnsAllowed
                Dim blnFound As Boolean = False
                For Each strName As String In lstNames
                    If mColumnPropertyUsedInCalc = ColumnPropertyUsedInCalc.ColumnAlias Then
                        If objColumn.AliasName = strName Then
                            blnFound = True
                            Exit For
                        End If
                    End If

                    If mColumnPropertyUsedInCalc = ColumnPropertyUsedInCalc.ColumnName Then
                        If objColumn.Name = strName Then
                            blnFound = True
                            Exit For
                        End If
                    End If

                    If mColumnPropertyUsedInCalc = ColumnPropertyUsedInCalc.ID Then
                        If objColumn.ID = strName Then
                            blnFound = True
                            Exit For
                        End If
                    End If
                Next
                If blnFound Then lstColumnsAllowedInCalc.Add(objColumn)
            Next

            ' Distinct drops entries that are equal under the column type's equality, as when the
            ' allowed list holds the same column twice.
            Return lstColumnsAllowedInCalc.Distinct.ToList
        End Get
    End Property

    Public Sub New(ByVal columnsAllowed As List(Of ColumnBase), ByVal columnPropertyUsedInCalc As ColumnPropertyUsedInCalc)
        Dim lstOperators As New List(Of String)
        Dim lstIdentifiers As New List(Of String)
        mlstColumnsAllowed = columnsAllowed
        mColumnPropertyUsedInCalc = columnPropertyUsedInCalc
        lstOperators.Add("+")
        lstOperators.Add("-")
        lstOperators.Add("*")
        lstOperators.Add("/")

        For Each objColumn As ColumnBase In columnsAllowed
            If columnPropertyUsedInCalc = ColumnPropertyUsedInCalc.ID Then
                lstIdentifiers.Add(objColumn.ID)
            ElseIf columnPropertyUsedInCalc = ColumnPropertyUsedInCalc.ColumnAlias Then
                lstIdentifiers.Add(objColumn.AliasName)
            ElseIf columnPropertyUsedInCalc = ColumnPropertyUsedInCalc.ColumnName Then
                lstIdentifiers.Add(objColumn.Name)
            End If
        Next

        mobjExpressionParser = New ExpressionParser(lstOperators, lstIdentifiers)
    End Sub

    ''' <summary>
    ''' The last four members share ColumnName's value 3, so passing any of them behaves exactly
    ''' like ColumnName in every comparison in this class.
    ''' </summary>
    Enum ColumnPropertyUsedInCalc
        ID = 1
        ColumnAlias = 2
        ColumnName = 3
        ' The report designer's formulas and filters name their columns by name
        Formula = ColumnName
        Filter = ColumnName
        DesignTimeCurrentValue = ColumnName
        RunTimeResult = ColumnName
    End Enum

    Public Function Parse(ByVal columnCalculation As String) As ExpressionParser.ParseResult
        Parse = mobjExpressionParser.Parse(columnCalculation)
    End Function
End Class
