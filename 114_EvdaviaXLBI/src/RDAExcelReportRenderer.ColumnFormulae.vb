' Writes an R1C1 formula into every data row of each measure and calc column, replacing
' placeholders with references to parameter cells, other columns, group-value rows and
' column-value rows. RenderColumnsFormulae first calls LoadParamNamedRangeDetails, which fills
' mdictParamNamedRanges; GetParamR1C1 and GetParamValue read that dictionary, so it must be loaded
' before them. For each column a template formula and a sign-negated copy are built, each rowset
' row picks one of them, and the column is written to the sheet in a single assignment.
' RenderColumns instead calls RenderSingleColumn per column and then sets the measure block to
' zero.
Imports Evdavia.XLBI.RDABI.Interfaces
Imports Evdavia.XLBI.RDABI.Filters

Partial Public Class RDAExcelReportRenderer
#Region "Private Members"
#End Region

#Region "Rendering methods"

    Private Sub RenderColumnsFormulae()
        Dim blnOldScreenUpdating As Boolean
        Dim strColFormula As String = ""
        Dim strColFormulaNegated As String = ""

        Dim strDataBlockStyle As StyleInfo = mobjReportDef.GroupDataBlockStyle

        ' Must run before the parameter loop below, because GetParamR1C1 reads the dictionary this
        ' fills.
        Call LoadParamNamedRangeDetails()
        ' Screen updating is turned off while many cells are written and set back to the saved
        ' value at the end of the method.
        blnOldScreenUpdating = mobjWB.Application.ScreenUpdating
        mobjWB.Application.ScreenUpdating = False

        ' Empties the whole measure block, from the first to the last measure column and from
        ' DataStartRow to UsedRows, before the new formulas are written.
        mobjSheetTarget.Range(GetXLCol(mobjRenderCols.FirstMeasureColumn.ColumnNumber) & DataStartRow & ":" & GetXLCol(mobjRenderCols.LastMeasureColumn.ColumnNumber) & UsedRows).Value = Nothing

        For Each objRenderColumn As RDARenderColumn In mobjRenderCols.ColumnList
            If objRenderColumn.ColType = RDARenderColumn.Type.Measure Or objRenderColumn.ColType = RDARenderColumn.Type.Calc Then

                strColFormula = objRenderColumn.ValueCalc

                If objRenderColumn.ColType = RDARenderColumn.Type.Calc Then
                    If Not String.IsNullOrEmpty(strColFormula) Then
                        For Each objRenderColumn2 In mobjRenderCols.ColumnList
                            ' Replaces each token made of another column's name plus this column's
                            ' group suffix with an absolute column reference in the same row. For
                            ' example, a matching column numbered 7 becomes "RC7".
                            If objRenderColumn2 IsNot objRenderColumn AndAlso Not objRenderColumn2.NativeColumnSetColumn Is Nothing AndAlso objRenderColumn2.GroupSuffix = objRenderColumn.GroupSuffix Then
                                ' can be time intelligence , looking at the groupsuffix make sure both objects have the same group suffix
                                strColFormula = strColFormula.Replace(objRenderColumn2.NativeColumnSetColumn.Name & objRenderColumn.GroupSuffix, "RC" & objRenderColumn2.ColumnNumber)
                            End If
                        Next
                    End If
                Else
                    'Replace Parameter borders
                    For Each kvp As KeyValuePair(Of String, String) In mlstParameterNamedRanges
                        ' Parameters whose range name ends in "_" plus the horizontal group-by
                        ' column name (compared in upper case) are skipped here. They are resolved
                        ' per column group below.
                        If mobjReportDef.HorizontalGroupByColumn Is Nothing OrElse
                           Not kvp.Key.ToUpper().EndsWith("_" + mobjReportDef.HorizontalGroupByColumn.Name.ToUpper()) Then
                            ' Gives an absolute reference such as "R3C2" for a parameter range at
                            ' row 3, column 2.
                            Dim strValue As String = GetParamR1C1(kvp.Value)
                            strColFormula = strColFormula.Replace("@@PARAM::" & kvp.Value & "@@", strValue)
                        End If

                    Next

                    If Not mobjReportDef.HorizontalGroupByColumn Is Nothing Then
                        ' Get the column value row of the current item
                        Dim lngColumnValueRow As Integer = Math.Floor((objRenderColumn.ColumnNumber - mobjRenderCols.FirstMeasureColumn.ColumnNumber) / mobjReportDef.MeasureColumns.Length)
                        ' Relative column offset to the first column of this block. With the
                        ' numbers above: 5 + 1*3 - 10 = -2, giving "R<row>C[-2]", which points at
                        ' column 8 on the group-values row.
                        Dim strCOLRow As String = "R" & HorizontalGroupByColumnValuesRow & "C[" & (mobjRenderCols.FirstMeasureColumn.ColumnNumber + (lngColumnValueRow * mobjReportDef.MeasureColumns.Length) - objRenderColumn.ColumnNumber) & "]"

                        strColFormula = strColFormula.Replace("@@PARAM::" & mobjReportDef.HorizontalGroupByColumn.Name & "@@", strCOLRow)

                        strColFormula = ReplaceIFPlaceHolderUsingParamNameWithValue(strColFormula, mobjReportDef.HorizontalGroupByColumn.Name, strCOLRow)
                    End If

                    ' Requires the native column of a measure to be a StaticColumn for the cast to
                    ' succeed.
                    If CType(objRenderColumn.NativeColumnSetColumn, StaticColumn).ColumnValues IsNot Nothing Then

                        Dim rowOffset As Integer = 0
                        ' Keys map in enumeration order to successive rows in the same column: the
                        ' first key to ColumnValuesStartRow, the second to the next row, and so
                        ' on.
                        For Each ColNumber As String In CType(objRenderColumn.NativeColumnSetColumn, StaticColumn).ColumnValues.Keys
                            Dim strColNumber As String = "R" & ColumnValuesStartRow + rowOffset & "C"
                            strColFormula = strColFormula.Replace("@@COLUMNVALUE::" & ColNumber & "@@", strColNumber)

                            rowOffset += 1
                        Next
                    End If

                End If


                ' kcs 1997 Negating the value from the db for the display is required for the data to display in Evdavia
                If objRenderColumn.ColType = RDARenderColumn.Type.Calc Then
                    ' The calc expression is parenthesised so the negation applies to all of it.
                    strColFormulaNegated = "(" & strColFormula & ") * -1"
                Else
                    strColFormulaNegated = strColFormula & " * -1"
                End If


                If objRenderColumn.ColType = RDARenderColumn.Type.Calc Then
                    ' Only calc formulas are wrapped, so any error in them displays as 0. Both the
                    ' plain and the negated variant get the wrapper.
                    strColFormula = "IFERROR(" & strColFormula & ", 0)"
                    strColFormulaNegated = "IFERROR(" & strColFormulaNegated & ", 0)"
                End If


                ' Adds a leading "=" only if the formula does not already start with one.
                strColFormula = IIf(Left(strColFormula, 1) <> "=", "=", "") & strColFormula
                strColFormulaNegated = IIf(Left(strColFormulaNegated, 1) <> "=", "=", "") & strColFormulaNegated

                Dim rowInterval As Integer = CInt(DataStartRow)

                Dim isStatIntervalBasedColumn As Boolean = False
                Dim isPercentageFormattedColumn As Boolean = False

                ' A 1-based array of rows by 1 column, one entry per rowset row. Rows that are not
                ' RowSetDataRow stay Nothing, so their cells are written empty.
                Dim arrValues As Array = Array.CreateInstance(GetType(Object), New Integer() {mobjRST.Rows.Length, 1}, New Integer() {1, 1})
                Dim i As Integer = 0
                For Each RSTRow In mobjRST.Rows
                    i = i + 1
                    isStatIntervalBasedColumn = False
                    arrValues(i, 1) = Nothing
                    If TypeOf (RSTRow) Is RowSetDataRow Then
                        ' Only a CalcColumn native column can mark this column as variance or
                        ' percentage-formatted.
                        If Not objRenderColumn.NativeColumnSetColumn Is Nothing AndAlso TypeOf (objRenderColumn.NativeColumnSetColumn) Is CalcColumn Then   ' Is Nothing can arise if user has moved a CalcColumn containing Variance settings from a group to an area 
                            ' for variance columns we will negate the value if storage type is percentage
                            If CType(objRenderColumn.NativeColumnSetColumn, CalcColumn).IsVariance Then
                                isStatIntervalBasedColumn = True
                            End If
                            ' Matches any custom number format that contains a percent sign.
                            If CType(objRenderColumn.NativeColumnSetColumn, CalcColumn).CustomDefaultNumberFormat Like "*%*" Then
                                isPercentageFormattedColumn = True
                            End If
                        End If


                        ' or statistical columns comparing interval
                        If objRenderColumn.ColType = RDARenderColumn.Type.Measure Then
                            Dim strColumnFormula As String = ""
                            ' For a measure, the row's SwitchSign flag alone decides whether the
                            ' negated formula is used.
                            If CType(RSTRow, RowSetDataRow).SwitchSign Then
                                strColumnFormula = strColFormulaNegated
                            Else
                                strColumnFormula = strColFormula
                            End If

                            ' Row-specific dimension and IF placeholders are resolved per row,
                            ' after the column-wide substitutions above. Remaining DIMENSION
                            ' placeholders are then removed.
                            If mobjRenderCols.AccountAttributeColumn IsNot Nothing Then
                                strColumnFormula = ReplaceDIMENSIONAttributePlaceHolders(strColumnFormula, CType(RSTRow, RowSetDataRow), "RC" & mobjRenderCols.AccountAttributeColumn.ColumnNumber)
                            End If
                            strColumnFormula = ReplaceIFPlaceHolders(strColumnFormula, CType(RSTRow, RowSetDataRow))
                            RemovePlaceHoldersOfTypeFromCalculation("DIMENSION", strColumnFormula)

                            arrValues(i, 1) = strColumnFormula

                        ElseIf objRenderColumn.ColType = RDARenderColumn.Type.Calc Then
                            ' For calc columns, a percentage format always keeps the plain
                            ' formula. Otherwise a variance column uses the negated formula on
                            ' rows without SwitchSign, and every other row uses the plain one.
                            If isPercentageFormattedColumn Then
                                arrValues(i, 1) = strColFormula
                            ElseIf Not CType(RSTRow, RowSetDataRow).SwitchSign AndAlso isStatIntervalBasedColumn <> False Then
                                arrValues(i, 1) = strColFormulaNegated
                            Else
                                arrValues(i, 1) = strColFormula
                            End If
                        Else
                            ' The outer filter lets only measure and calc columns reach this
                            ' point.
                            Throw New Exception("Unexpected column type to render")
                        End If
                    End If
                    rowInterval = rowInterval + 1
                Next

                ' Writes the whole column in one FormulaR1C1 assignment, from DataStartRow for as
                ' many rows as the rowset has.
                mobjSheetTarget.Range(mobjSheetTarget.cells(DataStartRow, objRenderColumn.ColumnNumber), mobjSheetTarget.cells(DataStartRow + mobjRST.Rows.Length - 1, objRenderColumn.ColumnNumber)).formular1c1 = arrValues

            End If
        Next

        mobjWB.Application.ScreenUpdating = blnOldScreenUpdating
    End Sub

    Private Function GetParamR1C1(ByVal parameterName As String) As String
        ' Looks the name up in upper case, matching how LoadParamNamedRangeDetails stores the
        ' keys.
        Dim rcTuple As Global.System.Tuple(Of Integer, Integer, String) = Me.mdictParamNamedRanges(parameterName.ToUpper)
        Return "R" & rcTuple.Item1 & "C" & rcTuple.Item2
    End Function

    Private Function GetParamValue(ByVal parameterName As String) As String
        ' Item3 holds the cell value captured when the dictionary was loaded, not the cell's
        ' current value.
        Return Me.mdictParamNamedRanges(parameterName.ToUpper).Item3
    End Function

    Private Sub LoadParamNamedRangeDetails()

        ' Cleared first so each load reflects only the current named ranges.
        mdictParamNamedRanges.Clear()
        For Each kvp In mlstParameterNamedRanges
            ' The key is the sheet range name; the value is the parameter name, which is stored in
            ' upper case.
            Dim rng = mobjSheetTarget.Range(kvp.Key)
            mdictParamNamedRanges.Add(kvp.Value.ToUpper, New Global.System.Tuple(Of Integer, Integer, String)(rng.Row, rng.Column, rng.Value))
        Next
    End Sub

    Private Sub RenderColumns()

        For Each objRenderColumn As RDARenderColumn In mobjRenderCols.ColumnList

            RenderSingleColumn(objRenderColumn)

        Next

        ' After every column has been rendered, each cell of the measure block is set to 0.
        mobjSheetTarget.Range(GetXLCol(mobjRenderCols.FirstMeasureColumn.ColumnNumber) & DataStartRow & ":" & GetXLCol(mobjRenderCols.LastMeasureColumn.ColumnNumber) & UsedRows).Value = 0

    End Sub

#End Region

End Class
