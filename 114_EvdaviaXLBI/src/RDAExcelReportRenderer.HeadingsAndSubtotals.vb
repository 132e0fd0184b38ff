' Builds the heading band and the subtotal formulas of the report sheet for
' RDAExcelReportRenderer. When a horizontal group-by column is defined, the group-heading routine
' inserts two rows above the heading row. It then moves HeadingRow, DataStartRow and the stored
' row-group coordinates down by two, so every later write lands in the shifted rows. Column
' headings are written into HeadingRow and styled in batches of addresses. Subtotal rendering
' walks the row-group coordinates level by level and writes relative SUBTOTAL formulas into each
' group's subtotal row. It also recomputes percentage calc columns from the other values on that
' row.
Imports System.Runtime.InteropServices

Imports System.Text.RegularExpressions
Imports System.Security
Imports Evdavia.XLBI.Controls
Imports Evdavia.XLBI.ExcelApp
Imports Evdavia.XLBI.Data.ChartData
Imports Evdavia.XLBI.ReportingTrees
Imports Evdavia.XLBI.ScriptBuilder.ScriptFunctions
Imports System.Diagnostics.CodeAnalysis

Partial Public Class RDAExcelReportRenderer

#Region " Heading Rendering "

    ''' <summary>
    ''' Runs only when a horizontal group-by column exists. Each run of adjacent columns sharing a
    ''' group suffix gets one merged, styled two-row band above the column headings.
    ''' </summary>
    Private Sub RenderColumnGroupHeadingsIfHaveHorizontalGroupBy()
        If mobjReportDef.HorizontalGroupByColumn IsNot Nothing Then

            Const HEADING_ROW_COUNT = 2
            ' Sentinel suffix that no real column suffix is expected to match, so the first column
            ' with a non-empty suffix opens the first group.
            Dim strGroupSuffix As String = "<SOMEREALLYRANDOMSTRING>@$5782490582345294224()&&^"
            ' Stays Nothing when no column has a suffix; the IsArray check further down then skips
            ' all band rendering.
            Dim aryGroupHeadingInfo As Object = Nothing
            'Insert 2 caption rows
            Dim lngRow As Long = HeadingRow
            ' Inserting at HeadingRow pushes the current heading row and everything under it down
            ' two rows. ShiftCoords keeps the stored group row positions matching the sheet.
            modExcel.InsertMultipleRows(mobjSheetTarget.Rows(HeadingRow & ":" & HeadingRow), HEADING_ROW_COUNT)
            mobjRowGroupCoords.ShiftCoords(HEADING_ROW_COUNT)
            'Clear format of Column Heading rows
            mobjSheetTarget.Rows(lngRow).ClearFormats
            mobjSheetTarget.Rows(lngRow + 1).ClearFormats

            ' Example: with HeadingRow 5, the group rows become 5 and 6, and HeadingRow and
            ' DataStartRow each move down by two.
            HorizontalGroupByColumnValuesRow = lngRow
            HeadingRow += HEADING_ROW_COUNT
            DataStartRow += HEADING_ROW_COUNT

            'Collect information of group heading values and associated 
            'columns that are underneath that group heading.
            For Each objRenderColumn As RDARenderColumn In mobjRenderCols.ColumnList
                ' A new group starts only when the suffix differs from the previous column's
                ' suffix. Suffixes A, A, B, A therefore produce three groups, not two.
                If objRenderColumn.GroupSuffix <> "" Then
                    If objRenderColumn.GroupSuffix <> strGroupSuffix Then
                        'This is a new group suffix, so start a new column in the array
                        If Not IsArray(aryGroupHeadingInfo) Then
                            ' The first dimension has four slots: group value, start column, end
                            ' column and display value. Groups sit in the second dimension because
                            ' ReDim Preserve can only grow the last one.
                            ReDim aryGroupHeadingInfo(3, 0)
                        Else
                            ReDim Preserve aryGroupHeadingInfo(3, UBound(aryGroupHeadingInfo, 2) + 1)
                        End If
                        'Store the information such that the first index indicates whether the value
                        'is the group value, the start column, the end column, or the
                        'group heading display value.
                        aryGroupHeadingInfo(0, UBound(aryGroupHeadingInfo, 2)) = objRenderColumn.GroupData
                        aryGroupHeadingInfo(1, UBound(aryGroupHeadingInfo, 2)) = objRenderColumn.ColumnNumber
                        aryGroupHeadingInfo(2, UBound(aryGroupHeadingInfo, 2)) = objRenderColumn.ColumnNumber
                        aryGroupHeadingInfo(3, UBound(aryGroupHeadingInfo, 2)) = objRenderColumn.GroupDisplayData
                        strGroupSuffix = objRenderColumn.GroupSuffix
                    Else
                        'If Not the first column, then update the end column number for the
                        'column group.
                        If objRenderColumn.ColType <> RDARenderColumn.Type.Spacer Then
                            aryGroupHeadingInfo(2, UBound(aryGroupHeadingInfo, 2)) = objRenderColumn.ColumnNumber
                        End If
                    End If
                End If
            Next

            Dim objStyleInfo As New StyleInfo

            ' Merging cells that all hold values makes Excel ask for confirmation, so alerts are
            ' turned off here and the saved setting is put back after the loop.
            Dim blnDisplayAlerts As Boolean = mobjWB.Application.DisplayAlerts
            mobjWB.Application.DisplayAlerts = False

            objStyleInfo.HAlign = "center"
            objStyleInfo.Color = "#FFFFFF"
            objStyleInfo.Font = "name:Segoe UI;size:12"
            objStyleInfo.BackColor = "#34B233" 'Brand green
            objStyleInfo.Border = "TOPWEIGHT:THICK;BOTTOMWEIGHT:THICK;LEFTWEIGHT:THICK;RIGHTWEIGHT:THICK;" &
              "leftweight:Thin;rightweight:Thin;topweight:Thin;bottomweight:Thin;" &
              "TOPLINECOLOR:#34B233;BOTTOMLINECOLOR:#FFFFFF;LEFTLINECOLOR:#FFFFFF;RIGHTLINECOLOR:#FFFFFF"

            If IsArray(aryGroupHeadingInfo) Then
                For i As Integer = LBound(aryGroupHeadingInfo, 2) To UBound(aryGroupHeadingInfo, 2)
                    ' Three ranges are built per group: the top row, the second row, and both rows
                    ' together for styling. Start 4, end 6 and lngRow 5 give D5:F5, D6:F6 and
                    ' D5:F6.
                    Dim objRange As Object = mobjSheetTarget.Range(GetXLCol(aryGroupHeadingInfo(1, i)) &
                                                                   lngRow &
                                                                   ":" &
                                                                   GetXLCol(aryGroupHeadingInfo(2, i)) &
                                                                   lngRow)

                    Dim objSecondRowRange As Object = mobjSheetTarget.Range(GetXLCol(aryGroupHeadingInfo(1, i)) &
                                                                   CStr(lngRow + 1) &
                                                                   ":" &
                                                                   GetXLCol(aryGroupHeadingInfo(2, i)) &
                                                                   CStr(lngRow + 1))

                    Dim objDisplayRange As Object = mobjSheetTarget.Range(GetXLCol(aryGroupHeadingInfo(1, i)) &
                                                           lngRow &
                                                           ":" &
                                                           GetXLCol(aryGroupHeadingInfo(2, i)) &
                                                           CStr(lngRow + 1))
                    objRange.ClearContents
                    objRange.ClearFormats
                    objSecondRowRange.ClearContents
                    objSecondRowRange.ClearFormats

                    Dim lngTargetColumn As Object
                    ' Fills every cell of the span before the merge. The loop variable is Object
                    ' because the bounds come from the Object array.
                    For lngTargetColumn = aryGroupHeadingInfo(1, i) To aryGroupHeadingInfo(2, i)
                        mobjSheetTarget.Cells(lngRow, lngTargetColumn).Value = aryGroupHeadingInfo(3, i)
                        mobjSheetTarget.Cells(lngRow + 1, lngTargetColumn).Value = aryGroupHeadingInfo(0, i)
                    Next

                    objRange.Value = aryGroupHeadingInfo(0, i)
                    objRange.HorizontalAlignment = xlCenter
                    objRange.MergeCells = True
                    objSecondRowRange.Value = aryGroupHeadingInfo(3, i)
                    objSecondRowRange.HorizontalAlignment = xlCenter
                    objSecondRowRange.MergeCells = True


                    ' Styling is applied once to the two-row range, so both heading rows share one
                    ' fill and border.
                    RenderDisplayStyle(mobjWB,
                                       objDisplayRange,
                                       objStyleInfo)

                Next
            End If

            mobjWB.Application.DisplayAlerts = blnDisplayAlerts


        End If
    End Sub

    ''' <summary>
    ''' Clears HeadingRow, then captions each non-spacer column from the first measure column
    ''' rightwards. The caption uses the first non-empty of AliasName, DesignDisplayNameCalc and
    ''' DesignDisplayName, falling back to Name.
    ''' </summary>
    Private Sub RenderColumnHeadings()
        Dim objStyleInfo As New StyleInfo
        ' Collects single-cell addresses and returns them as a list of range strings. Each string
        ' is passed once to Range, so the style is applied per batch rather than per cell.
        Dim objRangeBatcher As New ExcelSafeRangeBatcher

        mobjSheetTarget.Rows(HeadingRow).Clear

        objStyleInfo.HAlign = "center"
        objStyleInfo.Color = "#FFFFFF"
        objStyleInfo.Font = "name:Segoe UI;size:10"
        objStyleInfo.BackColor = "#34B233" 'Brand green
        objStyleInfo.Border = "TOPWEIGHT:THICK;BOTTOMWEIGHT:THICK;LEFTWEIGHT:THICK;RIGHTWEIGHT:THICK;" &
          "leftweight:Thin;rightweight:Thin;topweight:Thin;bottomweight:Thin;" &
          "TOPLINECOLOR:#FFFFFF;BOTTOMLINECOLOR:#FFFFFF;LEFTLINECOLOR:#FFFFFF;RIGHTLINECOLOR:#FFFFFF"

        For Each rdaColumn As RDARenderColumn In mobjRenderCols.ColumnList
            If rdaColumn.ColumnNumber >= mobjRenderCols.FirstMeasureColumn.ColumnNumber Then
                If rdaColumn.ColType <> RDARenderColumn.Type.Spacer AndAlso rdaColumn.NativeColumnSetColumn IsNot Nothing Then
                    Dim strColumnHeading As String
                    strColumnHeading = rdaColumn.NativeColumnSetColumn.Name
                    If Not String.IsNullOrEmpty(rdaColumn.NativeColumnSetColumn.AliasName) Then
                        strColumnHeading = rdaColumn.NativeColumnSetColumn.AliasName
                    ElseIf Not String.IsNullOrEmpty(rdaColumn.NativeColumnSetColumn.DesignDisplayNameCalc) Then
                        strColumnHeading = rdaColumn.NativeColumnSetColumn.DesignDisplayNameCalc
                    ElseIf Not String.IsNullOrEmpty(rdaColumn.NativeColumnSetColumn.DesignDisplayName) Then
                        strColumnHeading = rdaColumn.NativeColumnSetColumn.DesignDisplayName
                    End If
                    mobjSheetTarget.Range(GetXLCol(CInt(rdaColumn.ColumnNumber)) & HeadingRow).Value = strColumnHeading
                    If rdaColumn.ColumnNumber >= mobjRenderCols.FirstMeasureColumn.ColumnNumber Then
                        objRangeBatcher.AddRange(GetXLCol(CInt(rdaColumn.ColumnNumber)) & HeadingRow)
                    End If
                End If
            End If
        Next

        For Each strRangeBatch As String In objRangeBatcher.RangeBatchesList
            RenderDisplayStyle(mobjWB,
                               mobjSheetTarget.Range(strRangeBatch),
                               objStyleInfo)
        Next

    End Sub
#End Region

    ''' <summary>
    ''' Writes no formulas when there are no vertical group-by columns or when detail rows are
    ''' hidden.
    ''' </summary>
    Private Sub RenderSubTotalRows()

        If mobjReportDef.VerticalGroupByColumns.Length = 0 Then
            Exit Sub
        End If

        If ShowDetail = False Then
            Exit Sub
        End If

        Dim strVerticalSubTotalFormula As String = ""

        ' Screen updating is off during the many cell writes and is restored at the end.
        Dim blnScreenUpdating As Boolean = mobjWB.Application.ScreenUpdating
        mobjWB.Application.ScreenUpdating = False

        ' Level indexes into mobjRowGroupCoords are one-based, hence intLevel + 1.
        For intLevel As Integer = 0 To mobjReportDef.VerticalGroupByColumns.Length - 1
            Dim colRowCoords As List(Of RowGroupCoordinate) = mobjRowGroupCoords(intLevel + 1)
            For i As Long = 0 To colRowCoords.Count - 1
                Dim objGroupCoordinate As RowGroupCoordinate = colRowCoords(CInt(i))
                ' Coordinates at any level other than 1 are always processed. Level-1 coordinates
                ' are processed only when their TempTag is a RowSetRowBase.
                If objGroupCoordinate.Level <> 1 OrElse (objGroupCoordinate.TempTag IsNot Nothing AndAlso TypeOf objGroupCoordinate.TempTag Is RowSetRowBase) Then
                    'Note:  Ensure that a bottom level temp row displays at least 2 details before displaying 
                    'a subtotal.
                    Dim colDetails As List(Of RowGroupCoordinate) = mobjRowGroupCoords.CoordInnerCoordinateList(objGroupCoordinate)
                    ' The detail span runs from the first inner coordinate's StartRow to the last
                    ' one's EndRow.
                    Dim lngStartRow As Long = colDetails(0).StartRow
                    Dim lngEndRow As Long = colDetails(colDetails.Count - 1).EndRow

                    ' A group with exactly one inner coordinate gets no subtotal row formulas.
                    If colDetails.Count <> 1 Then
                        'do all renderings with respect to the subtotal line
                        If SubtotalsAtBottom Then
                            ' Offsets are relative to the subtotal cell. With lngStartRow 10 and
                            ' lngEndRow 14, this gives "=SUBTOTAL(9, R[-1]C[0]:R[-4]C[0])" below
                            ' the details, and the other branch gives R[+1] to R[+4] above them.
                            ' Function 9 sums and ignores nested SUBTOTAL results, so outer levels
                            ' do not double count inner subtotals.
                            strVerticalSubTotalFormula = String.Format("=SUBTOTAL(9, R[{0}]C[0]:R[{1}]C[0])", -1, lngStartRow - lngEndRow)
                        Else
                            strVerticalSubTotalFormula = String.Format("=SUBTOTAL(9, R[{0}]C[0]:R[{1}]C[0])", "+1", "+" & CStr(lngEndRow - lngStartRow))
                        End If

                        'SUBTOTAL
                        Dim objRangeBatcher As New ExcelSafeRangeBatcher

                        For Each rdaColumn As RDARenderColumn In mobjRenderCols.ColumnList
                            If rdaColumn.Subtotalled Then
                                ' The subtotal row is the group coordinate's StartRow.
                                objRangeBatcher.AddRange(GetXLCol(CInt(rdaColumn.ColumnNumber)) & objGroupCoordinate.StartRow)
                            End If
                        Next

                        For Each strRangeBatch As String In objRangeBatcher.RangeBatchesList
                            Dim objRange As Object = mobjSheetTarget.Range(strRangeBatch)
                            ' One formula string serves every column because C[0] refers to the
                            ' cell's own column.
                            objRange.FormulaR1C1 = strVerticalSubTotalFormula
                        Next

                        'Validations for subtotaling % fields
                        For Each rdaColumn As RDARenderColumn In mobjRenderCols.ColumnList
                            ' A plain sum of percentages has no meaning. Percent-formatted calc
                            ' columns are rewritten to recompute from the subtotals on the same
                            ' row, and IFERROR turns errors such as division by zero into 0.
                            If rdaColumn.ColType = RDARenderColumn.Type.Calc AndAlso
                                (CType(rdaColumn.NativeColumnSetColumn, CalcColumn).CustomDefaultNumberFormat Like "*%*") Then
                                Dim strNewFormula As String = rdaColumn.ValueCalc
                                Dim strNewFormat As String = rdaColumn.CustomNumberFormat
                                strNewFormula = "IFERROR(" & strNewFormula & ", 0)"
                                For Each objColumn As RDARenderColumn In mobjRenderCols.ColumnList
                                    'ISSUE 70 - Changed the following line from CustomNumberFormat to ValueCalc
                                    If objColumn IsNot rdaColumn AndAlso objColumn.NativeColumnSetColumn IsNot Nothing AndAlso objColumn.GroupSuffix = rdaColumn.GroupSuffix Then
                                        ' Each reference made of a column name plus the shared
                                        ' suffix becomes an absolute column on the current row.
                                        ' With Sales at column 5 and Profit at 7,
                                        ' "Profit_X/Sales_X" becomes "=IFERROR(RC7/RC5, 0)".
                                        strNewFormula = strNewFormula.Replace(objColumn.NativeColumnSetColumn.Name & rdaColumn.GroupSuffix, "RC" & objColumn.ColumnNumber)
                                    End If
                                Next
                                ' A leading "=" is added only when ValueCalc does not already
                                ' start with one.
                                strNewFormula = IIf(Left(rdaColumn.ValueCalc, 1) <> "=", "=", "") & strNewFormula
                                Dim strNewAddress As String = GetXLCol(CInt(rdaColumn.ColumnNumber)) & objGroupCoordinate.StartRow
                                Dim objRange As Object = mobjSheetTarget.Range(strNewAddress)
                                objRange.FormulaR1C1 = strNewFormula
                            End If
                        Next
                    End If
                End If
            Next
        Next
        mobjWB.Application.ScreenUpdating = blnScreenUpdating
    End Sub

End Class
