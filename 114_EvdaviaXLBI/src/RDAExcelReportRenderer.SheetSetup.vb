' Builds a report's target worksheet and writes its columns, bands and row links, with a small
' helper class for substituting values into expressions. SetUpReportSheet must run first: it adds
' and names the sheet in mobjSheetTarget and sets HeadingRow and DataStartRow, which the column
' and band code then use for cell positions. RenderSingleColumn writes one column's cells from the
' rows in mobjRST and sets its width. RenderDetailBands groups child rows into outline bands, and
' MapDataGroups pairs row coordinates with data rows by index. ExpressionProcessor swaps one
' operand's token for a value in a tokenized expression.
Imports System.Xml.Linq
Imports ValmeVex.Publish.Contract
Imports ValmeVex.CalculationServiceConsumer
Imports ValmeVex.ExcelFunctions

Partial Public Class RDAExcelReportRenderer

    Private Delegate Sub ReportStep()

    ''' <summary>
    ''' Writes one column's cells and sets its width. Dimension columns get content only when their
    ''' name matches the account number, description or attribute column; other dimension names only
    ''' get a width.
    ''' </summary>
    Private Sub RenderSingleColumn(ByVal columnToRender As RDARenderColumn)
        'now we have all the formulae, and the application hasn't crashed, so render the columns
        With columnToRender

            ' A spacer jumps straight to the width rules, so it also skips the Hidden check below.
            If .ColType = RDARenderColumn.Type.Spacer Then
                GoTo DoWidth
            End If 'no rendering required for spacer

            If .ColType = RDARenderColumn.Type.Dimension Then

                'special case for account number, description or attribute - populate direct
                If columnToRender.ColumnName = mobjCS.AccountNumberColumnName Then
                    'this is the special case for the Account column - put the account number into the column

                    Dim lngCurrentRow As Integer = DataStartRow

                    ' Writes one cell per row set row, so row i of mobjRST always lands on sheet
                    ' row DataStartRow + i and lines up with the other columns.
                    For Each row In mobjRST.Rows
                        Dim strValue As String = ""
                        If TypeOf row Is RowSetDataRow Then
                            ' Only rule-linked data rows show their link. The leading apostrophe
                            ' makes Excel store the cell as text rather than parse it as a number.
                            If DirectCast(row, RowSetDataRow).DataLinkType = RowSetDataRow.DataLinkTypes.rule Then
                                strValue = "'" & DirectCast(row, RowSetDataRow).DataLink
                            Else
                                strValue = ""
                            End If
                        ElseIf TypeOf row Is RowSetCalcRow Then
                            'do nothing
                            strValue = ""
                        ElseIf TypeOf row Is RowSetTextRow Then
                            strValue = ""
                        Else
                            ' Any row type other than data, calc or text stops the whole render.
                            Throw New Exception("Unhandled row set row type")
                        End If

                        mobjSheetTarget.Cells(lngCurrentRow, .ColumnNumber).Value = strValue
                        lngCurrentRow += 1
                    Next

                ElseIf columnToRender.ColumnName = mobjCS.AccountDescColumnName Then
                    'special case for account description 
                    Dim lngCurrentRow As Integer = DataStartRow

                    For Each row In mobjRST.Rows
                        Dim strValue As String = ""
                        If TypeOf row Is RowSetDataRow Then
                            ' Unlike the number and attribute columns, the description column
                            ' fills every row kind with its text.
                            strValue = "'" & DirectCast(row, RowSetDataRow).Text
                        ElseIf TypeOf row Is RowSetCalcRow Then
                            strValue = "'" & DirectCast(row, RowSetCalcRow).Text
                        ElseIf TypeOf row Is RowSetTextRow Then
                            strValue = "'" & DirectCast(row, RowSetTextRow).Text
                        Else
                            Throw New Exception("Unhandled row set row type")
                        End If

                        mobjSheetTarget.Cells(lngCurrentRow, .ColumnNumber).Value = strValue
                        lngCurrentRow += 1
                    Next

                ElseIf columnToRender.ColumnName = mobjCS.AccountAttributeColumnName Then

                    'special case for account attribute 
                    Dim lngCurrentRow As Integer = DataStartRow

                    For Each row In mobjRST.Rows
                        Dim strValue As String = ""
                        If TypeOf row Is RowSetDataRow Then
                            ' Only attribute-linked data rows show their link here; every other
                            ' row gets an empty cell.
                            If DirectCast(row, RowSetDataRow).DataLinkType = RowSetDataRow.DataLinkTypes.attribute Then
                                strValue = "'" & DirectCast(row, RowSetDataRow).DataLink
                            Else
                                strValue = ""
                            End If
                        ElseIf TypeOf row Is RowSetCalcRow Then
                            'do nothing
                            strValue = ""
                        ElseIf TypeOf row Is RowSetTextRow Then
                            strValue = ""
                        Else
                            Throw New Exception("Unhandled row set row type")
                        End If

                        mobjSheetTarget.Cells(lngCurrentRow, .ColumnNumber).Value = strValue
                        lngCurrentRow += 1
                    Next

                End If

            End If

            ' Writes the value into the first data row, then autofills it down to cover every row.
            ' With mlngDataStartRow 2 and 5 rows, the fill range runs from row 2 to row 6 of this
            ' column.
            If .ColType = RDARenderColumn.Type.StaticValue Then 'then it just needs a formula filling down
                ' The sheet and cell must be selected because AutoFill is called on
                ' Application.Selection.
                mobjSheetTarget.Select()
                mobjSheetTarget.Cells(mlngDataStartRow, .ColumnNumber).Value = .Value
                mobjSheetTarget.Cells(mlngDataStartRow, .ColumnNumber).Select()
                ' With a single row the first cell already covers the data, so no fill is needed.
                If mobjRST.Rows.Length > 1 Then
                    'fill from the data row down...
                    mobjWB.Application.Selection.AutoFill(Destination:=mobjSheetTarget.Range(GetXLCol(.ColumnNumber) & mlngDataStartRow & ":" & GetXLCol(.ColumnNumber) & mlngDataStartRow + mobjRST.Rows.Length - 1), Type:=xlFillDefault)
                End If
            End If

            ' A hidden column gets width 0 and leaves before the width rules, so its Width value
            ' is ignored.
            If .Hidden Then
                mobjSheetTarget.Columns(.ColumnNumber).ColumnWidth = 0
                Exit Sub
            End If

DoWidth:
            ' Width 0 hides the column and a positive width is used as given. A width of -1 gives
            ' 12 on measure columns, meaning columns at or to the right of the first measure
            ' column. Any other case gets 2, including -1 on a label column or any other negative
            ' value.
            If .Width = 0 Then
                mobjSheetTarget.Columns(.ColumnNumber).ColumnWidth = 0

            ElseIf .Width > 0 Then
                mobjSheetTarget.Columns(.ColumnNumber).ColumnWidth = .Width
            ElseIf .Width = -1 And .ColumnNumber >= mobjRenderCols.FirstMeasureColumn.ColumnNumber Then
                mobjSheetTarget.Columns(.ColumnNumber).ColumnWidth = 12 'the column width for data columns is 12 by default
            Else
                mobjSheetTarget.Columns(.ColumnNumber).ColumnWidth = 2 'the column width for label columns is 2 by default
            End If

        End With

    End Sub

    ''' <summary>
    ''' Creates the report's sheet after the last existing sheet and gives it a unique name of at
    ''' most 31 characters.
    ''' </summary>
    Private Sub SetUpReportSheet()
        Dim strWorkSheetName As String = Left(mobjReportDef.Name, 31)

        ' The name and the add-on share a budget of 20 and 10 characters, joined by a dash, and
        ' space one part leaves unused goes to the other. With a 25-character name and a
        ' 4-character add-on, the artifact share becomes 0 and the add-on share 6. The name then
        ' keeps 26 characters (all 25) and the add-on keeps 4, giving 30 characters.
        If Not String.IsNullOrEmpty(mstrCustomRuntimeHeaderAddOn) And Not mblnDontNameSheetsForReportingTrees Then
            Dim intLengthOfArtifactName As Short = 20 - Len(mobjReportDef.Name)
            Dim intLengthOfAddOn As Short = 10 - Len(mstrCustomRuntimeHeaderAddOn)
            If intLengthOfArtifactName < 0 Then
                intLengthOfArtifactName = 0
            End If
            If intLengthOfAddOn < 0 Then
                intLengthOfAddOn = 0
            End If
            strWorkSheetName = Left(mobjReportDef.Name, 20 + intLengthOfAddOn)
            strWorkSheetName = strWorkSheetName & "-"
            strWorkSheetName = strWorkSheetName & Left(mstrCustomRuntimeHeaderAddOn, 10 + intLengthOfArtifactName)
        End If

        'scope out and ensure uniqueness of sheet name
        mobjSheetTarget = mobjWB.Worksheets.Add(, mobjWB.Worksheets(mobjWB.Worksheets.Count))
        ' The sheet is added before the name check. If every suffix from 2 to 100 is taken, it
        ' keeps the name Excel gave it.
        If DoesSheetExist(mobjWB, strWorkSheetName, False) = False Then
            mobjSheetTarget.Name = strWorkSheetName
        Else
            For i As Integer = 2 To 100
                Dim strWSName As String = strWorkSheetName

                If Len(strWSName & "(" & i & ")") > 31 Then
                    ' Since strWSName equals strWorkSheetName here, this keeps 31 minus the suffix
                    ' length. A 31-character name with "(2)" keeps 28 characters plus the suffix,
                    ' which makes 31.
                    strWSName = Left(strWSName, 31 - ((Len(strWSName & "(" & i & ")") - 31) + (31 - Len(strWorkSheetName))))
                    strWSName = strWSName & "(" & i & ")"
                Else
                    strWSName = strWSName & "(" & i & ")"
                End If

                If DoesSheetExist(mobjWB, strWSName, False) = False Then
                    mobjSheetTarget.Name = strWSName
                    Exit For
                End If
            Next
        End If

        ' Row 1 holds headings and data starts on row 2. The column and band code use these values
        ' to place cells.
        HeadingRow = 1
        DataStartRow = 2
    End Sub

    Private Sub DetermineLanguageSpecifics()
        ' Reads Excel's list separator and decimal separator for the current locale and stores
        ' them in LanguageSpecifics.
        LanguageSpecifics.SetRangeSeparator(mobjWB.Application.International(xlListSeparator))
        LanguageSpecifics.SetDecimalPoint(mobjWB.Application.International(xlDecimalSeparator))
    End Sub

    Private Sub SetUpRenderColumns()
        mobjRenderCols = New RDARenderColumns(mobjWB, mobjReportDef, mobjCS)
    End Sub

    Private Sub SwitchOffAutoCalculation()
        ' Manual mode stops Excel recalculating after every cell write; SwitchOnAutoCalculation
        ' restores automatic mode.
        mobjWB.Application.Calculation = xlCalculationManual
    End Sub

    Private Sub SwitchOnAutoCalculation()
        mobjWB.Application.Calculation = xlAutomatic
    End Sub

    Private Sub RenderDetailBands()
        With mobjSheetTarget.Outline
            .AutomaticStyles = False
            ' The summary row goes above its band when subtotals are on top and below it
            ' otherwise.
            If Not SubtotalsAtBottom Then
                .SummaryRow = 0
            Else
                .SummaryRow = 1
            End If
            .SummaryColumn = -4152
        End With
        ' The flattened list gives each node its sheet row as DataStartRow plus its index in the
        ' list.
        Dim lstRows As List(Of TreeNode(Of KeyValuePair(Of RowSetRowBase,
            Dictionary(Of String, String)))) = mobjRowTree.NodesToList
        ' Only top-level nodes that have children are grouped, so the outline has a single level.
        For Each node In mobjRowTree.Nodes
            If node.Nodes IsNot Nothing Then
                If node.Nodes.Count > 0 Then
                    Dim intStart As Integer
                    Dim intEnd As Integer
                    If Not SubtotalsAtBottom Then
                        ' With DataStartRow 2, a parent at index 0 and children at indexes 1 to 3,
                        ' the band is rows 3:5.
                        intStart = DataStartRow + lstRows.IndexOf(node.Nodes(0))
                        intEnd = DataStartRow + lstRows.IndexOf(node.Nodes(node.Nodes.Count - 1))
                    Else
                        ' With DataStartRow 2, the first child at index 1 and three children, the
                        ' end is 2+1+3-2 = 4 and the start is 4-3+1 = 2. The band is rows 2:4, one
                        ' row above the band in the top case.
                        intEnd = DataStartRow + lstRows.IndexOf(node.Nodes(0)) + node.Nodes.Count - 2
                        intStart = intEnd - node.Nodes.Count + 1
                    End If
                    ' Groups whole sheet rows, not cells.
                    mobjSheetTarget.Range(intStart & ":" & intEnd).Group()
                End If
            End If
        Next
    End Sub

    Private Sub MapDataGroups()
        If mobjRowTree IsNot Nothing AndAlso mobjRowGroupCoords IsNot Nothing Then
            ' Only the coordinates stored under key 1 are tagged.
            Dim coords As List(Of RowGroupCoordinate) = mobjRowGroupCoords(1)
            For i As Integer = 0 To coords.Count - 1

                Dim rowCoord As RowGroupCoordinate = coords(i)

                'we will attach the RowSetDataRow to this row
                'so that we can highlight the data rows at a later stage as required
                rowCoord.TempTag = Nothing
                ' Coordinate i is paired with top-level node i by position, so both lists must
                ' follow the same row order. Extra coordinates, and nodes that are not data rows,
                ' are left with Nothing.
                If i < mobjRowTree.Nodes.Count Then
                    If TypeOf mobjRowTree.Nodes(i).Value.Key Is RowSetDataRow Then
                        rowCoord.TempTag = mobjRowTree.Nodes(i).Value.Key
                    End If
                End If
            Next
        End If
    End Sub

    Public Delegate Sub ProgressDescriptionEventHandler(ByVal Description As String)
    ''' <summary>
    ''' The percent value is passed as a Double.
    ''' </summary>
    Public Delegate Sub ProgressEventHandler(ByVal percent As Double)

End Class

''' <summary>
''' Holds one expression and returns copies of it with an operand replaced; the stored expression
''' itself never changes.
''' </summary>
Public Class ExpressionProcessor

    Private mstrExpression As String

    Public Sub New(ByVal expression As String)
        mstrExpression = expression
    End Sub

    Public Function ReplaceOperandWithValue(ByVal operand As String, ByVal value As String) As String

        Dim lstrReturnExpression As String = ""

        Dim lobjTokenizer As New ExpressionTokenizer(mstrExpression)
        ' Each call tokenizes the stored expression again. The operand's token is swapped for the
        ' value first, and then each remaining token in the map is turned back into its actual
        ' text.
        lstrReturnExpression = Replace(lobjTokenizer.ExpressionTokenized, lobjTokenizer.TokenForOperand(operand), value)

        For Each tokenValuePair As TokenActualValuePair In lobjTokenizer.TokenActualValueMap
            lstrReturnExpression = Replace(lstrReturnExpression, tokenValuePair.Token, tokenValuePair.ActualValue)
        Next

        Return lstrReturnExpression
    End Function

End Class
