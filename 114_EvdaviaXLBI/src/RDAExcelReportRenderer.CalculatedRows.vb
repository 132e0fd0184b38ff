' Post-processes the rendered report sheet in two ways: one routine removes detail rows whose
' measure columns are all zero, and the other writes R1C1 formulas into the calculated rows of the
' row set. Each routine walks rows in the order the sheet was filled, so a sheet row is
' DataStartRow plus the item's position, either in the flattened row tree or in mobjRST.Rows. Cell
' addresses are gathered into range strings joined by the locale's separator. Each string is
' applied with one Range call when it grows past a length limit, and again at the end. MINUSTOPLUS
' builds the formula used for variance columns by turning binary minus into plus.
Imports Evdavia.XLBI.modExcel
Imports Evdavia.XLBI.modRender
Imports Evdavia.XLBI.modStrings
Imports Evdavia.XLBI.modSharedFunctions
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Text
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge

Partial Public Class RDAExcelReportRenderer

#Region "Re-declarations"

#End Region


#Region "Formula Handling"

    ''' <summary>
    ''' Looks at each top-level node that has children and checks each child's sheet row; a row
    ''' whose measure columns are all zero is queued for deletion. When every child of a group is
    ''' zero, the last one is cleared instead of deleted, so the group keeps one blank row.
    ''' </summary>
    Private Sub ExcludeZeroDetailRowsIfRequired()
        If Not mobjReportDef.ExcludeZeroDetailRows OrElse Not mobjReportDef.ShowDetailRows Then
            Return
        End If

        Dim deletedRows As Integer = 0
        Dim allRowsAreZero As Boolean = False
        Dim rangeString As New StringBuilder
        Dim blockCount As Integer = 0
        ' The snapshot is never refreshed after deletions, so it keeps the original row positions
        ' and is read at adjustedRowNum + deletedRows.
        Dim worksheetValues As Object = mobjSheetTarget.UsedRange.Value                'this will contain a copy of the usedRange of the page
        Dim nodeList = mobjRowTree.NodesToList
        For Each parentNode As TreeNode(Of KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String))) In mobjRowTree.Nodes
            If parentNode.Nodes Is Nothing OrElse parentNode.Nodes.Count <= 0 Then Continue For

            Dim firstChild As Integer
            Dim lastChild As Integer

            If Not SubtotalsAtBottom Then
                firstChild = DataStartRow + nodeList.IndexOf(parentNode.Nodes(0))
                lastChild = DataStartRow + nodeList.IndexOf(parentNode.Nodes(parentNode.Nodes.Count - 1))
            Else
                ' With subtotals at the bottom, the child rows sit one row before their list
                ' positions. For example, with DataStartRow 10, the first child at index 5 and
                ' three children, lastChild = 10+5+3-2 = 16 and firstChild = 14.
                lastChild = DataStartRow + nodeList.IndexOf(parentNode.Nodes(0)) + parentNode.Nodes.Count - 2
                firstChild = lastChild - parentNode.Nodes.Count + 1
            End If

            Dim numRows As Integer = 0
            Dim numRowsDeleted As Integer = 0

            numRows = lastChild - firstChild + 1
            For rowNum As Integer = firstChild To lastChild
                ' Batches already deleted shift later rows up, so the live sheet row is the
                ' original row minus deletedRows.
                Dim adjustedRowNum As Integer = rowNum - deletedRows
                allRowsAreZero = True
                For Each col As RDARenderColumn In mobjRenderCols.ColumnList
                    If col.ColType = RDARenderColumn.Type.Measure AndAlso worksheetValues(adjustedRowNum + deletedRows, col.ColumnNumber) <> 0 Then
                        allRowsAreZero = False
                        Exit For
                    End If
                Next

                If allRowsAreZero Then
                    numRowsDeleted += 1
                    ' This is reached only on the last row of an all-zero group; the earlier zero
                    ' rows of the group stay queued for deletion.
                    If numRowsDeleted = numRows Then
                        mobjSheetTarget.Rows(adjustedRowNum).EntireRow.Clear
                    Else
                        ' Queued entries look like 14:14 and are all relative to the sheet as it
                        ' stands before this batch is deleted.
                        rangeString.Append(If(rangeString.Length > 0, LanguageSpecifics.GetRangeSeparator(), "") & adjustedRowNum & ":" & adjustedRowNum)
                        blockCount += 1
                        ' Flushes before the address string outgrows what one Range reference
                        ' accepts. Adding the batch size to deletedRows keeps the addresses of
                        ' later rows correct.
                        If rangeString.Length > 220 Then
                            mobjSheetTarget.Range(rangeString.ToString).EntireRow.Delete
                            deletedRows += blockCount
                            blockCount = 0
                            rangeString.Clear()
                        End If
                    End If
                End If
            Next rowNum
        Next

        ' Deletes the rows still queued; no offset update is needed because no rows follow.
        If rangeString.Length > 0 Then mobjSheetTarget.Range(rangeString.ToString).EntireRow.Delete
    End Sub


#Region "Calculated Rows"

    ''' <summary>
    ''' Strips spaces and, after the first character, turns every minus into plus, except a minus
    ''' that follows (, +, / or *, which is a negation. Placeholder tokens protect those cases
    ''' during the blanket replace. For example, =IFERROR(R7C-R8C, 0) becomes =IFERROR(R7C+R8C,0).
    ''' </summary>
    Private Function MINUSTOPLUS(fx As String) As String
        Dim tfx As String
        Dim firstChar As String
        tfx = Replace(fx, " ", "")
        firstChar = Mid(tfx, 1, 1)
        tfx = Mid(tfx, 2)
        tfx = Replace(tfx, "(-", "<OPENMINUS>")
        tfx = Replace(tfx, "+-", "<PLUSMINUS>")
        tfx = Replace(tfx, "/-", "<DIVMINUS>")
        tfx = Replace(tfx, "*-", "<MULTMINUS>")
        tfx = Replace(tfx, "-", "+")
        tfx = Replace(tfx, "<OPENMINUS>", "(-")
        tfx = Replace(tfx, "<PLUSMINUS>", "+-")
        tfx = Replace(tfx, "<DIVMINUS>", "/-")
        tfx = Replace(tfx, "<MULTMINUS>", "*-")

        MINUSTOPLUS = firstChar & tfx
    End Function

    ''' <summary>
    ''' For each calculated row, fills its subtotalled columns. Plain columns get the row
    ''' calculation fx1, variance columns get its minus-to-plus form fx2, and percent columns get
    ''' the column's own formula fxVarVal. When the row's own number format is a percentage, its
    ''' variance and percent cells are cleared instead.
    ''' </summary>
    Private Sub RenderCalculatedRowFormulae()
        Dim bGroupBlockStyle As StyleInfo = mobjReportDef.GroupDataBlockStyle
        Dim fx1 As String = ""
        Dim fx2 As String = ""
        Dim fx1Range As String = ""
        Dim fx2Range As String = ""
        Dim fxVarRange As String = ""
        Dim fxVarVal As String = ""
        Dim fxVarNumFormat As String = ""
        Dim useVariancePercent As Boolean = False
        Dim useAsVariance As Boolean = False
        Dim useAsPercent As Boolean = False
        ' Screen updating is turned off during the many range writes and set back to this saved
        ' value at the end.
        Dim bCurrentScreenUpdating As Boolean = CType(mobjWB.Application.ScreenUpdating, Boolean)

        mobjWB.Application.ScreenUpdating = False

        ' rowNum tracks the sheet row of every row-set row and advances for each row, calculated
        ' or not.
        Dim rowNum As Integer = CInt(DataStartRow)
        For Each rowRST As RowSetRowBase In mobjRST.Rows
            If TypeOf rowRST Is RowSetCalcRow Then
                fx1 = CType(rowRST, RowSetCalcRow).Calculation
                useVariancePercent = False
                If CType(rowRST, RowSetCalcRow).CustomDefaultNumberFormat IsNot Nothing Then
                    ' A percent sign in the row's number format marks it as a variance-percent
                    ' row.
                    useVariancePercent = CType(rowRST, RowSetCalcRow).CustomDefaultNumberFormat Like "*%*"
                End If
                'This only gets called if they are non-aggregated
                For i As Integer = 0 To mobjRST.Rows.Length - 1
                    'This is in fact the row number in Excel, NOT the row index
                    fx1 = fx1.Replace("@" & mobjRST.Rows(i).RowCode & "@", "R" & DataStartRow + i & "C")
                Next
                ' Each @RowCode@ token is now R<row>C, an absolute row in the current column, so
                ' one formula serves every cell of the row. For example, DataStartRow 5 and a code
                ' at index 2 give R7C. IFERROR makes errors show as 0.
                fx1 = "IFERROR(" & If(Left(fx1, 1) = "=", Mid(fx1, 2), fx1) & ", 0)"         ' Wrap error handling
                fx1 = IIf(Left(fx1, 1) <> "=", "=", "") & fx1                       'Excel requires an = at the start of all formulas (requirement of applyFormulas function), but top level functions also have an = sign, so we have to account for this.
                ' fx2 is fx1 with subtractions turned into additions; it is written only to
                ' variance columns.
                fx2 = MINUSTOPLUS(fx1)
                fx1Range = ""
                fxVarRange = ""
                fx2Range = ""

                ' Each column's address goes into one of three range strings, one per formula, and
                ' each string is written with a single FormulaR1C1 assignment.
                For Each col As RDARenderColumn In mobjRenderCols.SubtotalledColumns
                    useAsVariance = False
                    useAsPercent = False

                    'Based on defined column
                    If TypeOf col.NativeColumnSetColumn Is CalcColumn Then
                        ' Variance takes precedence over a percent format on the same column.
                        If CType(col.NativeColumnSetColumn, CalcColumn).IsVariance Then
                            useAsVariance = True
                        ElseIf CType(col.NativeColumnSetColumn, CalcColumn).CustomDefaultNumberFormat Like "*%*" Then
                            useAsPercent = True
                        End If
                    End If

                    If useAsVariance Then
                        If Not useVariancePercent Then
                            If fxVarRange <> "" Then fxVarRange &= LanguageSpecifics.GetRangeSeparator()
                            fxVarRange &= GetXLCol(col.ColumnNumber) & CStr(rowNum)
                        Else
                            mobjSheetTarget.Cells(rowNum, col.ColumnNumber).Clear
                        End If
                    ElseIf useAsPercent Then
                        fxVarVal = col.ValueCalc
                        fxVarNumFormat = col.CustomNumberFormat

                        'This only gets called if they are non-aggregated
                        fxVarVal = "IFERROR(" & If(Left(fxVarVal, 1) = "=", Mid(fxVarVal, 2), fxVarVal) & ", 0)"         ' Wrap error handling
                        For Each col2 As RDARenderColumn In mobjRenderCols.ColumnList
                            If col2 Is col OrElse col2.NativeColumnSetColumn Is Nothing Then Continue For
                            If col2.GroupSuffix <> col.GroupSuffix Then Continue For

                            ' A name carrying this group's suffix becomes RC<n>, meaning the same
                            ' row at that column's absolute number, so only columns in the same
                            ' group are referenced.
                            fxVarVal = fxVarVal.Replace(col2.NativeColumnSetColumn.Name & col.GroupSuffix, "RC" & col2.ColumnNumber)
                        Next
                        fxVarVal = IIf(Left(fxVarVal, 1) <> "=", "=", "") & fxVarVal       'Excel requires an = at the start of all formulas (requirement of applyFormulas function), but top level functions also have an = sign, so we have to account for this.

                        If Not useVariancePercent Then
                            If fx2Range <> "" Then fx2Range &= LanguageSpecifics.GetRangeSeparator()
                            fx2Range &= GetXLCol(col.ColumnNumber) & CStr(rowNum)
                        Else
                            mobjSheetTarget.Cells(rowNum, col.ColumnNumber).Clear
                        End If
                    Else
                        If fx1Range <> "" Then fx1Range &= LanguageSpecifics.GetRangeSeparator()
                        fx1Range &= GetXLCol(col.ColumnNumber) & CStr(rowNum)
                    End If


                    ' A range string is flushed once it passes 190 characters. If the assignment
                    ' fails, the cells get the error text and the formula as a value instead.
                    If Len(fx1Range) > 190 Then
                        Try
                            mobjSheetTarget.Range(fx1Range).FormulaR1C1 = fx1
                        Catch ex As Exception
                            mobjSheetTarget.Range(fx1Range).Value = "ERROR in Formula : " & fx1
                        End Try
                        fx1Range = ""
                    End If
                    If Len(fxVarRange) > 190 Then
                        Try
                            mobjSheetTarget.Range(fxVarRange).FormulaR1C1 = fx2
                        Catch ex As Exception
                            mobjSheetTarget.Range(fxVarRange).Value = "ERROR in Formula : " & fx2
                        End Try
                        fxVarRange = ""
                    End If
                    If Len(fx2Range) > 190 Then
                        Try
                            ' The whole batch gets the fxVarVal and number format that are current
                            ' when the flush happens.
                            mobjSheetTarget.Range(fx2Range).FormulaR1C1 = fxVarVal
                            If Not String.IsNullOrEmpty(fxVarNumFormat) Then RenderDisplayStyle(mobjWB, mobjSheetTarget.Range(fx2Range), New StyleInfo With {.Format = fxVarNumFormat})
                        Catch ex As Exception
                            mobjSheetTarget.Range(fx2Range).Value = "ERROR in Formula : " & fxVarVal
                        End Try
                        fx2Range = ""
                    End If
                Next

                ' Writes whatever each range string still holds after all columns are processed.
                If fx1Range <> "" Then
                    Try
                        mobjSheetTarget.Range(fx1Range).FormulaR1C1 = fx1
                    Catch ex As Exception
                        mobjSheetTarget.Range(fx1Range).Value = "ERROR in Formula : " & fx1
                    End Try
                    fx1Range = ""
                End If
                If fxVarRange <> "" Then
                    Try
                        mobjSheetTarget.Range(fxVarRange).FormulaR1C1 = fx2
                    Catch ex As Exception
                        mobjSheetTarget.Range(fxVarRange).Value = "ERROR in Formula : " & fx2
                    End Try
                    fxVarRange = ""
                End If
                If fx2Range <> "" Then
                    Try
                        mobjSheetTarget.Range(fx2Range).FormulaR1C1 = fxVarVal
                        ' A formatting failure is swallowed here, so the formula written above is
                        ' kept rather than replaced by the error text.
                        Try
                            If Not String.IsNullOrEmpty(fxVarNumFormat) Then
                                RenderDisplayStyle(mobjWB, mobjSheetTarget.Range(fx2Range), New StyleInfo With {.Format = fxVarNumFormat})
                            End If
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        mobjSheetTarget.Range(fx2Range).Value = "ERROR in Formula : " & fxVarVal
                    End Try
                    fx2Range = ""
                End If

            End If

            rowNum += 1
        Next

        mobjWB.Application.ScreenUpdating = bCurrentScreenUpdating
    End Sub

#End Region

#End Region

End Class
