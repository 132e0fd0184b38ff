' Validates the GLDynamicRange formulas tracked on a worksheet, both as single parameters and as a
' whole sheet. PerformValidation gets each formula from FormulaTracker and rebuilds it from its
' text with ConstructDynamicRangeFormula and ExtractParameters. It checks each parameter through
' ValidateParameter, then checks every pair of ranges for overlap and for matching columns. Each
' check returns a ValidationResult carrying a Status and a localized message from
' StringResourceTable. DynamicRangeInfo is a separate small holder of a range's row and column
' bounds.
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports ExcelDna.Integration
Public Class DynamicRangeValidator

    ''' <summary>
    ''' Every parameter is first checked to be on the active sheet, and only a pass goes on to the
    ''' shape check for its kind. Kinds with no case in the Select, such as ExcludeZeroRows, get
    ''' only the sheet check.
    ''' </summary>
    Public Shared Function ValidateParameter(formulaParameter As FormulaParameters, range As Excel.Range, activeSheet As Excel.Worksheet) As ValidationResult

        Dim result As New ValidationResult

        result = ValidateRangeIsInActiveSheet(range, activeSheet)

        If result.Status = Status.Passed Then
            Select Case formulaParameter
                Case FormulaParameters.DynamicRange
                    result = ValidateTemplateRow(range)
                Case FormulaParameters.AccountNumberColumn
                    result = ValidateAccountNumberColumn(range)
                Case FormulaParameters.AccountRule
                    result = ValidateAccountRuleCell(range)
            End Select
        End If

        Return result
    End Function

    ''' <summary>
    ''' The checks run in a fixed order: the cell is on the active sheet, it is a single cell, and
    ''' it lies outside the template range. The first failure is the result.
    ''' </summary>
    Public Shared Function ValidateDynamicRangeFormula(dynamicTemplateRange As Excel.Range,
                                                       range As Excel.Range,
                                                       activeSheet As Excel.Worksheet) As ValidationResult

        Dim result As New ValidationResult

        result = ValidateDynamicRangeFormulaIsInActiveSheet(range, activeSheet)
        If result.Status = Status.Passed Then
            ' A dynamic range formula may only occupy a single cell; a selection
            ' of multiple cells in its place is reported as invalid
            If range.Rows.Count = 1 AndAlso range.Columns.Count = 1 Then
                Return ValidateDynamicRangeFormulaIsNotInDynamicTemplateRange(dynamicTemplateRange, range, activeSheet)
            Else
                result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_MULTIPLECELLSSELECTED"))
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' The checks run in three stages, each of which returns early on failure: bad parameters,
    ''' overlapping ranges, then mismatched columns. The stages after the first use the DynamicRange
    ''' parameter of every formula collected in allFormulas.
    ''' </summary>
    Public Shared Function PerformValidation(activeSheet As Excel.Worksheet) As ValidationResult
        Dim validationResults As New ValidationResult
        Dim dynamicRangesInfo As List(Of TrackedFormulaInfo) = FormulaTracker.GetDynamicRangeFormulasByWorksheetName(activeSheet.Name)
        Dim foundError As Boolean = False
        Dim cellAddress As String = String.Empty
        Dim objApplication As Excel.Application = ExcelDnaUtil.Application
        Dim allFormulas As IList(Of DynamicRangeFormula) = New List(Of DynamicRangeFormula)

        For Each trackedInfo In dynamicRangesInfo

            ' The formula's Id becomes its Cell, which later finds its current row and column in
            ' FormulaTracker.
            Dim rangeFormula As DynamicRangeFormula = ConstructDynamicRangeFormula(trackedInfo.Id, trackedInfo.OriginalFormula)
            allFormulas.Add(rangeFormula)

            ' The formula is rejected at once if any parameter contains "#REF" (case-insensitive)
            ' or is blank, except AccountRule, which may be blank. Exit For then stops the scan of
            ' the remaining formulas.
            If Not (rangeFormula.Parameters.Where(Function(c) (c.Value.ToUpperInvariant.Contains("#REF") Or (c.Value.Trim = String.Empty AndAlso c.Key <> FormulaParameters.AccountRule))).Count > 0) Then

                For Each param As KeyValuePair(Of FormulaParameters, String) In rangeFormula.Parameters

                    ' Only AccountRule can still be blank here, so a blank value means no rule
                    ' cell was given and it is skipped. Other non-blank values are resolved as
                    ' addresses through Application.Range.
                    If param.Key <> FormulaParameters.ExcludeZeroRows AndAlso param.Value.Trim <> String.Empty Then
                        validationResults = ValidateParameter(param.Key, objApplication.Range(param.Value), activeSheet)
                        If validationResults.Status = Status.Failed Then
                            ' Address(False, False) gives a relative address such as "C3" for the
                            ' formula's current cell, which is added to the error message.
                            cellAddress = activeSheet.Cells(trackedInfo.CurrentRow, trackedInfo.CurrentColumn).Address(False, False)
                            foundError = True
                            ' Jumping to the label skips this formula's remaining parameters but
                            ' goes on to the next formula. foundError stays True, so the later
                            ' formulas only decide which address is reported.
                            GoTo NextTrackedFormula
                        End If
                    ElseIf param.Key = FormulaParameters.ExcludeZeroRows Then
                        If param.Value = String.Empty Then
                            foundError = True
                            GoTo NextTrackedFormula
                        ElseIf CInt(param.Value) < 0 OrElse CInt(param.Value) > 1 Then
                            cellAddress = activeSheet.Cells(trackedInfo.CurrentRow, trackedInfo.CurrentColumn).Address(False, False)
                            foundError = True
                            GoTo NextTrackedFormula
                        End If
                    End If
                Next
            Else
                cellAddress = activeSheet.Cells(trackedInfo.CurrentRow, trackedInfo.CurrentColumn).Address(False, False)
                foundError = True
                Exit For
            End If
NextTrackedFormula:
        Next

        If foundError = True Then
            validationResults.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_GENERIC") & " " & cellAddress)
            Return validationResults
        End If

        ' Each formula is tested against all the others, so both members of an overlapping pair
        ' are listed. For example, A5:D10 and C8:F12 put both formula cells into cellAddresses.
        Dim cellAddresses As IList(Of String) = New List(Of String)
        For Each formula As DynamicRangeFormula In allFormulas

            If DynamicRangesIntersect(formula, allFormulas) Then
                ' formula.Cell holds the tracked Id, so the formula's present position is read
                ' back from FormulaTracker rather than from the parsed text.
                Dim row As Integer = FormulaTracker.GetDynamicRangeFormulaById(formula.Cell).CurrentRow
                Dim column As Integer = FormulaTracker.GetDynamicRangeFormulaById(formula.Cell).CurrentColumn
                cellAddresses.Add(activeSheet.Cells(row, column).Address(False, False))
                foundError = True
            End If
        Next

        If foundError = True Then
            ' Aggregate joins the collected addresses with commas, for example "C3, C20". It runs
            ' only when at least one address was added, because foundError is set only together
            ' with an Add.
            validationResults.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_RANGESOVERLAP") & " " & cellAddresses.Aggregate(Function(a, b) a & ", " & b))
            Return validationResults
        End If

        ' Every range must span the same first and last column as every other. For example, A5:D5
        ' and A20:D20 pass, while A5:D5 and A20:E20 fail.
        For Each formula As DynamicRangeFormula In allFormulas
            If DynamicRangesColumnsAreEqual(formula, allFormulas) = False Then
                foundError = True
            End If
        Next

        If foundError = True Then
            validationResults.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_RANGECOLUMNSMISMATCH"))
        Else
            validationResults.SetResult(Status.Passed, "")
        End If

        Return validationResults
    End Function

    Private Shared Function ValidateTemplateRow(range As Excel.Range) As ValidationResult
        Dim result As New ValidationResult

        If range.Rows.Count > 0 Then
            result.SetResult(Status.Passed, "")
        Else
            result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_TEMPLATEROW"))
        End If
        Return result
    End Function

    Private Shared Function ValidateAccountNumberColumn(range As Excel.Range) As ValidationResult
        Dim result As New ValidationResult

        ' The account number column must be exactly one column wide. Its row count is not checked.
        If range.Columns.Count = 1 Then
            result.SetResult(Status.Passed, "")
        Else
            result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_ACCOUNTNUMBERCOLUMN"))
        End If
        Return result
    End Function

    Private Shared Function ValidateAccountRuleCell(range As Excel.Range) As ValidationResult
        Dim result As New ValidationResult

        ' The account rule must be a single cell.
        If range.Rows.Count = 1 AndAlso range.Columns.Count = 1 Then
            result.SetResult(Status.Passed, "")
        Else
            result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_ACCOUNTRULE"))
        End If
        Return result

    End Function

    Private Shared Function ValidateRangeIsInActiveSheet(range As Excel.Range, activeSheet As Excel.Worksheet) As ValidationResult
        Dim result As New ValidationResult

        ' Sheets are compared by name.
        If range.Worksheet.Name = activeSheet.Name Then
            result.SetResult(Status.Passed, "")
        Else
            result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_RANGENOTINACTIVESHEET"))
        End If
        Return result
    End Function

    Private Shared Function ValidateDynamicRangeFormulaIsInActiveSheet(range As Excel.Range, activeSheet As Excel.Worksheet) As ValidationResult
        Dim result As New ValidationResult

        If range.Worksheet.Name = activeSheet.Name Then
            result.SetResult(Status.Passed, "")
        Else
            result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_NOTINACTIVESHEET"))
        End If
        Return result
    End Function

    Private Shared Function ValidateDynamicRangeFormulaIsNotInDynamicTemplateRange(dynamicTemplateRange As Excel.Range, range As Excel.Range, activeSheet As Excel.Worksheet) As ValidationResult
        Dim result As New ValidationResult

        ' Intersect returns Nothing when the two ranges share no cell, and that case passes.
        If IsNothing(activeSheet.Application.Intersect(dynamicTemplateRange, range)) Then
            result.SetResult(Status.Passed, "")
        Else
            result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_NOTINDYNAMICTEMPLATERANGE"))
        End If
        Return result
    End Function

    Private Shared Function ValidateDynamicRangeFormulaIsRowAboveDynamicTemplateRange(dynamicTemplateRange As Excel.Range, range As Excel.Range, activeSheet As Excel.Worksheet) As ValidationResult
        Dim result As New ValidationResult

        ' Takes the cell found through the template range's Cells, using the template's row number
        ' and the sheet's last column number. It then moves left with End(xlToLeft) to the last
        ' filled cell. That cell's column is the right bound for the formula cell.
        Dim lastCol As Long = dynamicTemplateRange.Cells(dynamicTemplateRange.Row, activeSheet.Columns.Count).End(Excel.XlDirection.xlToLeft).Column

        ' The formula cell must lie within the template's column span and on a row strictly above
        ' the template's first row.
        If range.Column >= dynamicTemplateRange.Column And range.Column <= lastCol And range.Row < dynamicTemplateRange.Row Then
            result.SetResult(Status.Passed, "")
        Else
            result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_ROWNOTABOVEDYNAMICTEMPLATERANGE"))
        End If

        Return result
    End Function

    Private Shared Function ValidateDynamicRangeFormulaIsEmpty(range As Excel.Range, activeSheet As Excel.Worksheet) As ValidationResult
        Dim result As New ValidationResult

        ' An empty cell reads as Nothing through Value, and only that case passes.
        If IsNothing(range.Value) Then
            result.SetResult(Status.Passed, "")
        Else
            result.SetResult(Status.Failed, StringResourceTable.GetStringByResourceID("VALIDATIONERROR_DYNAMICRANGEFORMULA_CELLNOTEMPTY"))
        End If
        Return result
    End Function

    Private Shared Function ConstructDynamicRangeFormula(uniqueId As String, dynamicRangeFormulaString As String) As DynamicRangeFormula

        Dim formulaParams As IList(Of String) = ExtractParameters(dynamicRangeFormulaString)

        Dim paramsList As IDictionary(Of FormulaParameters, String) = New Dictionary(Of FormulaParameters, String)

        ' Parameters map by position: 0 to DynamicRange, 1 to AccountNumberColumn, 2 to
        ' AccountRule, and 3 to ExcludeZeroRows. Extra positions are ignored. With fewer
        ' parameters, the later keys are simply absent from the dictionary.
        For i As Integer = 0 To formulaParams.Count - 1
            Select Case i
                Case 0
                    paramsList.Add(FormulaParameters.DynamicRange, formulaParams(0))
                Case 1
                    paramsList.Add(FormulaParameters.AccountNumberColumn, formulaParams(1))
                Case 2
                    paramsList.Add(FormulaParameters.AccountRule, formulaParams(2))
                Case 3
                    paramsList.Add(FormulaParameters.ExcludeZeroRows, formulaParams(3))
            End Select
        Next

        Dim rangeFormula As New DynamicRangeFormula("GLDynamicRange", paramsList)
        rangeFormula.Cell = uniqueId

        Return rangeFormula
    End Function

    ''' <summary>
    ''' Takes the text after the first "(", drops the final character, and splits on every comma.
    ''' For example, "=GLDynamicRange(A5:D5,B1,C2,1)" gives "A5:D5", "B1", "C2" and "1". The split
    ''' keeps spaces in the parts, and a comma inside an argument would split it too.
    ''' </summary>
    Private Shared Function ExtractParameters(formula As String) As IList(Of String)
        Dim formulaParams As String = formula.Substring(formula.IndexOf("(") + 1)
        formulaParams = formulaParams.Substring(0, formulaParams.Length - 1)
        Return formulaParams.Split(CChar(",")).ToList
    End Function

    Private Shared Function DynamicRangesIntersect(currentDynamicRangeFormula As DynamicRangeFormula, dynamicRangeFormulas As IList(Of DynamicRangeFormula)) As Boolean

        Dim result As Boolean = False
        Dim objApplication As Excel.Application = ExcelDnaUtil.Application

        ' The formula is excluded from its own comparison by its Cell Id. The method stops at the
        ' first overlap it finds.
        For Each otherFormula In dynamicRangeFormulas.Where(Function(c) c.Cell <> currentDynamicRangeFormula.Cell)
            If objApplication.Intersect(objApplication.Range(currentDynamicRangeFormula.Parameters.Item(FormulaParameters.DynamicRange)),
                                        objApplication.Range(otherFormula.Parameters.Item(FormulaParameters.DynamicRange))) IsNot Nothing Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function

    Private Shared Function DynamicRangesColumnsAreEqual(currentDynamicRangeFormula As DynamicRangeFormula, dynamicRangeFormulas As IList(Of DynamicRangeFormula)) As Boolean
        Dim result As Boolean = True

        Dim objApplication As Excel.Application = ExcelDnaUtil.Application
        ' The first column comes from Column, and the last from the Column of the range's final
        ' column. For example, B3:E9 gives 2 and 5.
        Dim currentDynamicRangeFirstColumnId As Integer = objApplication.Range(currentDynamicRangeFormula.Parameters.Item(FormulaParameters.DynamicRange)).Column
        Dim currentDynamicRangeLastColumnId = objApplication.Range(currentDynamicRangeFormula.Parameters.Item(FormulaParameters.DynamicRange)).Columns(objApplication.Range(currentDynamicRangeFormula.Parameters.Item(FormulaParameters.DynamicRange)).Columns.Count).Column

        For Each otherFormula In dynamicRangeFormulas.Where(Function(c) c.Cell <> currentDynamicRangeFormula.Cell)
            Dim firstColumnId As Integer = objApplication.Range(otherFormula.Parameters.Item(FormulaParameters.DynamicRange)).Column
            Dim lastColumnId = objApplication.Range(otherFormula.Parameters.Item(FormulaParameters.DynamicRange)).Columns(objApplication.Range(otherFormula.Parameters.Item(FormulaParameters.DynamicRange)).Columns.Count).Column
            ' Both the first and the last column must match. The first mismatch returns False.
            If Not (currentDynamicRangeFirstColumnId = firstColumnId AndAlso
                    currentDynamicRangeLastColumnId = lastColumnId) Then
                result = False
                Exit For
            End If
        Next

        Return result
    End Function

End Class

''' <summary>
''' Holds the inclusive first and last row and column of a range as plain fields.
''' </summary>
Friend Class DynamicRangeInfo
    Friend FirstRow As Integer
    Friend LastRow As Integer
    Friend FirstColumn As Integer
    Friend LastColumn As Integer
    ''' <summary>
    ''' True when the first and last row are the same, for example FirstRow 5 and LastRow 5.
    ''' </summary>
    Friend Function HasOnlyOneRow() As Boolean
        Return FirstRow = LastRow
    End Function
End Class
