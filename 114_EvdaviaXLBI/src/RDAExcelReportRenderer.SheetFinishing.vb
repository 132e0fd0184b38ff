' Finishes a rendered report sheet once its data is laid out. It builds report heading rows from
' the heading text, turning `{Variable}` references into Excel formulas, then inserts those rows
' at the top and shifts every stored row position down by the same count. It also freezes panes,
' collapses row outlines, auto-fits columns, clears spacer columns and hides gridlines. Workbook
' macros with fixed names can run before and after rendering. Several steps act on the
' application's active window, so the target sheet must be the one shown there.
Imports Evdavia.NET.ReportingTrees
Imports Evdavia.Core.Util

Partial Public Class RDAExcelReportRenderer


    Private Sub PrepareReportHeadingIfDefined()

        If Not String.IsNullOrEmpty(mobjReportDef.ReportHeading) Then
            Dim lcolVariablesAll As New List(Of Variable) ' For our purposes, we want all variables (the ones in the report heading could be either global, common or system)
            Dim lcolOnlyUserVariables As New List(Of Variable) ' These are only system and common variables (the usual user variables)

            Dim lstrReportHeading As String = mobjReportDef.ReportHeading

            ' The run-time add-on goes after one blank line, so splitting on vbLf below gives it
            ' its own rows after an empty row.
            If Not String.IsNullOrEmpty(mstrCustomRuntimeHeaderAddOn) Then
                lstrReportHeading &= vbLf & vbLf & mstrCustomRuntimeHeaderAddOn
            End If

            marrReportHeadings = Split(lstrReportHeading, vbLf)

            ' Add the variables into the collection
            For Each lobjGlobalVar In mobjCS.GlobalReportVariables
                Dim lvar As New Variable
                lvar.Name = lobjGlobalVar.Name
                lvar.Calc = lobjGlobalVar.Calculation
                lcolVariablesAll.Add(lvar)
                lcolOnlyUserVariables.Add(lvar)
            Next
            For Each lobjCommonVar In mobjCS.CommonReportVariables
                Dim lvar As New Variable
                lvar.Name = lobjCommonVar.Name
                lvar.Calc = lobjCommonVar.Calculation
                lcolVariablesAll.Add(lvar)
                lcolOnlyUserVariables.Add(lvar)
            Next

            ' Work out the final report heading value to put in each cell
            For lintRowDefIndex As Int16 = 0 To UBound(marrReportHeadings)
                Dim lstrReportHeadingRowDef As String = marrReportHeadings(lintRowDefIndex)
                Dim lstrCurrentRowValue As String = ""
                If lstrReportHeadingRowDef <> "" Then
                    Dim lblnIsFormula As Boolean = False
                    Dim lstrPlainText As String = ""
                    While lstrReportHeadingRowDef.Length <> 0
                        Dim lblnVarMatched As Boolean = False
                        For Each lvarVariable As Variable In lcolVariablesAll
                            Dim lstrVariableReference As String = "{" & lvarVariable.Name & "}"
                            ' Like is used as a prefix test, so wildcard characters such as `#`,
                            ' `?`, `*` or `[` in a variable name act as patterns rather than
                            ' literal text.
                            If lstrReportHeadingRowDef.ToUpper Like lstrVariableReference.ToUpper & "*" Then ' Yes, we mean LIKE!
                                ' We have matched a defined variable. Add it to the current row value!
                                lblnVarMatched = True
                                lblnIsFormula = True
                                Dim lstrVarFormula$
                                lstrVarFormula = VariableEvaluator.GetVariableExcelFormula("NOSOURCESHEETFORRDA", lvarVariable, lcolOnlyUserVariables)
                                If lstrPlainText <> "" Then
                                    If lstrCurrentRowValue <> "" Then
                                        ' Pending text becomes a quoted string literal, with
                                        ' embedded quotes doubled as Excel requires.
                                        lstrCurrentRowValue = "CONCATENATE(" & lstrCurrentRowValue & ",""" & lstrPlainText.Replace("""", """""") & """)"
                                    Else
                                        lstrCurrentRowValue = """" & lstrPlainText.Replace("""", """""") & """"
                                    End If
                                    lstrPlainText = ""
                                End If
                                If lstrCurrentRowValue <> "" Then
                                    lstrCurrentRowValue = "CONCATENATE(" & lstrCurrentRowValue & "," & lstrVarFormula & ")"
                                Else
                                    lstrCurrentRowValue = lstrVarFormula
                                End If
                                ' The For Each loop keeps going after a match, so another variable
                                ' can match at the new start of the text in the same pass.
                                lstrReportHeadingRowDef = lstrReportHeadingRowDef.Substring(lstrVariableReference.Length)
                            End If
                        Next
                        If Not lblnVarMatched Then
                            lstrPlainText &= lstrReportHeadingRowDef(0)
                            lstrReportHeadingRowDef = lstrReportHeadingRowDef.Substring(1)
                        End If
                    End While
                    If lstrPlainText <> "" Then
                        ' Some left over text
                        If lstrCurrentRowValue <> "" Then
                            lstrCurrentRowValue = "CONCATENATE(" & lstrCurrentRowValue & ",""" & lstrPlainText.Replace("""", """""") & """)"
                        Else
                            ' With no formula built yet, the leftover text stays unquoted, because
                            ' a row with no variables is written as plain text rather than as a
                            ' formula.
                            lstrCurrentRowValue = lstrPlainText
                        End If
                    End If
                    ' A row becomes a formula if it had at least one variable, and then every
                    ' plain-text part in it is already quoted.
                    If lblnIsFormula Then
                        lstrCurrentRowValue = "=" & lstrCurrentRowValue
                    End If
                    marrReportHeadings(lintRowDefIndex) = lstrCurrentRowValue
                End If
            Next

            ' Now put the heading for the report in
            Call modExcel.InsertMultipleRows(mobjSheetTarget.Rows(1), marrReportHeadings.Length)
            mobjRowGroupCoords.ShiftCoords(marrReportHeadings.Length)
            HeadingRow += marrReportHeadings.Length
            DataStartRow += marrReportHeadings.Length
            HorizontalGroupByColumnValuesRow += marrReportHeadings.Length
        End If

    End Sub

    Private Sub FreezePanesIfNecessary()
        If mblnFreezePanes Then
            ' FreezePanes freezes the rows above and the columns left of the selected cell, so the
            ' headings and left columns stay visible.
            mobjSheetTarget.Cells(DataStartRow, FirstMeasureColumnNumber).Select()
            mobjWB.Application.ActiveWindow.FreezePanes = True
        End If
    End Sub

    Private Sub CollapseGroupings()
        ' Collapses the row outline so only the top grouping level shows.
        mobjSheetTarget.Outline.ShowLevels(RowLevels:=1)
    End Sub

    Private Sub RunPreRunCustomScriptsIfAvailable()

        ' Each macro is run by name, in order. Errors are ignored, so a workbook that lacks any of
        ' these macros goes on to the next one.
        On Error Resume Next
        mobjWB.Application.Run("GenieBefore1")
        mobjWB.Application.Run("GenieBefore2")
        mobjWB.Application.Run("GenieBefore3")
        mobjWB.Application.Run("GenieBefore4")
        mobjWB.Application.Run("GenieBefore5")
    End Sub

    Private Sub RunCustomScriptsIfAvailable()

        ' Runs the customization macro first, then the five numbered ones, ignoring any that are
        ' missing or fail.
        On Error Resume Next
        mobjWB.Application.Run("GenieCustomization")
        mobjWB.Application.Run("Genie1")
        mobjWB.Application.Run("Genie2")
        mobjWB.Application.Run("Genie3")
        mobjWB.Application.Run("Genie4")
        mobjWB.Application.Run("Genie5")
    End Sub

    ' This method will only be used for computed columns to find out which data columns need to be included in the source data, which weren't selected by the end user
    ' because it was those data columns which are used in the calculation of the computed columns.
    Private Function GetDataColsWhichAreNotInReportRequiredForCalcs() As List(Of StaticColumn)
        Dim lcolDataColsForComputedCols As New List(Of StaticColumn)
        Dim lcolAllColsForColCalcParser As New List(Of ColumnBase)
        Dim lcolDataColsFinal As New List(Of StaticColumn)
        For Each lobjDataCol As StaticColumn In mobjCS.DataColumns
            lcolAllColsForColCalcParser.Add(lobjDataCol)
        Next
        For Each lobjCalcCol As CalcColumn In mobjCS.CalcColumns
            lcolAllColsForColCalcParser.Add(lobjCalcCol)
        Next
        ' The parser resolves calculation references by column name against all data and calc
        ' columns.
        Dim lobjColCalcParser As New ColumnCalculationParser(lcolAllColsForColCalcParser, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName)
        For Each lobjSelCol As ReportColumn In mobjReportDef.MeasureColumns
            Dim lobjColBase As ColumnBase = GetNativeColumnSetColumn(lobjSelCol.Name)
            If TypeOf (lobjColBase) Is CalcColumn Then
                ' Only measure columns whose set column is a calc column add anything; data
                ' columns from every such calculation are gathered, with repeats.
                lcolDataColsForComputedCols.AddRange(lobjColCalcParser.GetAllDataColumnsForCalc(DirectCast(lobjColBase, CalcColumn).Calculation))
            End If
        Next
        ' Removes duplicates by name, keeping the first column with each name.
        For Each lobjDataColAll As StaticColumn In lcolDataColsForComputedCols
            Dim lblnFound As Boolean = False
            For Each lobjDataColAdded As StaticColumn In lcolDataColsFinal
                If lobjDataColAdded.Name = lobjDataColAll.Name Then
                    lblnFound = True
                    Exit For
                End If
            Next
            If Not lblnFound Then
                ' So we have a new one, now if this one is NOT in the report list, then we add
                lcolDataColsFinal.Add(lobjDataColAll)
            End If
        Next
        ' Now take away those data columns which are in the report
        For Each lobjSelectedCol As ReportColumn In mobjReportDef.MeasureColumns
            ' After deduplication each name occurs at most once, so one removal is enough. Exiting
            ' right away also stops the enumeration of the list that was just changed.
            For Each lobjDataCol As StaticColumn In lcolDataColsFinal
                If lobjSelectedCol.Name = lobjDataCol.Name Then
                    lcolDataColsFinal.Remove(lobjDataCol)
                    Exit For
                End If
            Next
        Next
        GetDataColsWhichAreNotInReportRequiredForCalcs = lcolDataColsFinal

    End Function

    Private Sub SwitchOffGridLines()
        mobjWB.Application.ActiveWindow.DisplayGridlines = False
    End Sub

    Private Sub SetActiveCell()
        mobjSheetTarget.Cells(1, 2).Select()
    End Sub

    Private Sub AutoFitMeasureCols()
        Dim lobjBatcher As New ExcelSafeRangeBatcher
        For Each lobjRDACol As RDARenderColumn In mobjRenderCols.ColumnList
            If Not lobjRDACol.Hidden Then
                If lobjRDACol.ColType = RDARenderColumn.Type.Calc OrElse
                lobjRDACol.ColType = RDARenderColumn.Type.Measure Then
                    ' Each visible calc or measure column adds a whole-column address such as
                    ' `E:E` to the batcher, which returns range strings. AutoFit then runs once
                    ' per batch rather than once per column.
                    lobjBatcher.AddRange(modExcel.GetXLCol(lobjRDACol.ColumnNumber) & ":" & modExcel.GetXLCol(lobjRDACol.ColumnNumber))
                End If
            End If
        Next
        For Each lstrBatch As String In lobjBatcher.RangeBatchesList
            mobjSheetTarget.Range(lstrBatch).EntireColumn.AutoFit()
        Next
    End Sub

    Private Sub AutoFitVisibleLeftCols()
        Dim lintColsWithWidth As Integer = 0
        For Each lobjColumn As RDARenderColumn In mobjRenderCols.LeftRenderColumns
            ' Only visible, non-spacer left columns with Width -1 are auto-fitted, so columns that
            ' have a set width keep it.
            If lobjColumn.ColType <> RDARenderColumn.Type.Spacer AndAlso Not lobjColumn.Hidden And lobjColumn.Width = -1 Then
                lintColsWithWidth += 1
            End If
        Next
        For Each lobjColumn As RDARenderColumn In mobjRenderCols.LeftRenderColumns
            If lobjColumn.ColType <> RDARenderColumn.Type.Spacer AndAlso Not lobjColumn.Hidden And lobjColumn.Width = -1 Then
                mobjSheetTarget.Columns(modExcel.GetXLCol(lobjColumn.ColumnNumber) & ":" & modExcel.GetXLCol(lobjColumn.ColumnNumber)).EntireColumn.AutoFit()
            End If
        Next
    End Sub

    Private Sub ClearMeasureSpacerCols()

        ' Spacer columns between the first and last measure columns have contents and formats
        ' cleared from DataStartRow to UsedRows. This uses DataStartRow after any heading shift.
        For lintCol As Long = mobjRenderCols.FirstMeasureColumn.ColumnNumber To mobjRenderCols.LastMeasureColumn.ColumnNumber
            If mobjRenderCols.GetRenderColumnFromColumnNumber(lintCol).ColType = RDARenderColumn.Type.Spacer Then
                Dim lrngTemp = mobjSheetTarget.Range(modExcel.GetXLCol(lintCol) & Me.DataStartRow & ":" & modExcel.GetXLCol(lintCol) & Me.UsedRows)
                lrngTemp.ClearContents()
                lrngTemp.ClearFormats()
            End If
        Next

    End Sub

End Class
