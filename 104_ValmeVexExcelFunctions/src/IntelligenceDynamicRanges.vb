' Drives a two-step Excel panel that builds a dynamic-range formula from ranges the user picks and
' writes it into a chosen cell. In the first step the user picks a template row range, an account
' number column and an account rule cell through Excel's InputBox. Each pick is turned into an A1
' address, validated, shown in a text box and stored in the parameters of the shared
' _dynamicRangeFormula. The caption of the apply button holds the current step: Next swaps to a
' second panel where a target cell is picked and validated against the stored template row range,
' and Finish writes the formula and resets. Errors are not shown here but raised through
' ErrorOccurred, and leaving the panel raises BackClicked.
Imports Microsoft.Office.Interop

Public Class IntelligenceDynamicRanges

    ''' <summary>
    ''' Raised when the user leaves the panel, either after finishing or by going back from the
    ''' first step.
    ''' </summary>
    Public Event BackClicked As EventHandler
    ''' <summary>
    ''' Every handler catches its exceptions and raises them here, and a failed validation is
    ''' wrapped in a new Exception carrying the validator's message.
    ''' </summary>
    Public Event ErrorOccurred(ex As Exception)
    ''' <summary>
    ''' Collects the parameters and the target cell across several clicks, and is replaced by a
    ''' fresh instance after Finish or after going back from the first step.
    ''' </summary>
    Private _dynamicRangeFormula As IFormula

    Public Sub New()
        InitializeComponent()
        ' Puts the header label on top of the z-order so other controls drawn over that area don't
        ' hide it.
        lblDynamicRangeHeader.BringToFront()
        _dynamicRangeFormula = New DynamicRangeFormula()

        DynamicRangesTooltip.SetToolTip(cmdAccountRuleCell, "Selecting an Account Rule is only mandatory " & Environment.NewLine & "when creating a Dynamic Range at GL Account Level.")
    End Sub

    ''' <summary>
    ''' Restores the first step with the apply button disabled. Unchecking the box fires
    ''' CheckedChanged, which writes "0" into the current formula object if the box was checked.
    ''' </summary>
    Public Sub ClearControls()
        pnlTemplateRowRange.Visible = True
        pnlDynamicRangeFormulaCell.Visible = False
        pnlTemplateRowRange.Enabled = True
        txtTemplateRowRange.Text = ""
        txtAccountRuleColumnRange.Text = ""
        txtAccountRuleCell.Text = ""
        txtDynamicRangeFormulaCell.Text = ""
        cmdApplyDynamicRangeFormula.Text = "Next"
        cmdApplyDynamicRangeFormula.Enabled = False
        chkExcludeZeroRows.Checked = False
    End Sub

    ''' <summary>
    ''' All three first-step pickers share one flow: ask for a range, convert it to an address,
    ''' validate it for its parameter, then show and store it only when validation passes.
    ''' </summary>
    Private Sub cmdTemplateRowRange_Click(sender As Object, e As EventArgs) Handles cmdTemplateRowRange.Click
        Try
            Dim formulaValidationResult As New ValidationResult
            Dim xlApp As Excel.Application = ExcelDna.Integration.ExcelDnaUtil.Application
            Dim userSelectedRange As Excel.Range

            Dim TemplateRowRange = GetUserSelectedRange()

            ' An empty address means the user cancelled or entered nothing, so no field or
            ' parameter changes.
            If TemplateRowRange <> String.Empty Then
                userSelectedRange = xlApp.Range(TemplateRowRange)
                If Not IsNothing(userSelectedRange) Then
                    formulaValidationResult = DynamicRangeValidator.ValidateParameter(FormulaParameters.DynamicRange, userSelectedRange, xlApp.ActiveSheet)

                    If formulaValidationResult.Status = Status.Failed Then
                        RaiseEvent ErrorOccurred(New Exception(formulaValidationResult.Message))
                    Else
                        txtTemplateRowRange.Text = TemplateRowRange
                        SetDynamicRangeFormulaParameter(FormulaParameters.DynamicRange, TemplateRowRange)

                        ' Next is enabled once the template row range and the account column are
                        ' both set, whichever of the two is picked last.
                        If txtAccountRuleColumnRange.Text <> String.Empty And txtTemplateRowRange.Text <> String.Empty Then
                            cmdApplyDynamicRangeFormula.Text = "Next"
                            cmdApplyDynamicRangeFormula.Enabled = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub cmdAccountRuleColumnRange_Click(sender As Object, e As EventArgs) Handles cmdAccountRuleColumnRange.Click
        Try
            Dim formulaValidationResult As New ValidationResult
            Dim xlApp As Excel.Application = ExcelDna.Integration.ExcelDnaUtil.Application
            Dim userSelectedRange As Excel.Range
            Dim accountsColumnRange = GetUserSelectedRange()

            If accountsColumnRange <> String.Empty Then
                userSelectedRange = xlApp.Range(accountsColumnRange)

                If Not IsNothing(userSelectedRange) Then
                    formulaValidationResult = DynamicRangeValidator.ValidateParameter(FormulaParameters.AccountNumberColumn, userSelectedRange, xlApp.ActiveSheet)

                    If formulaValidationResult.Status = Status.Failed Then
                        RaiseEvent ErrorOccurred(New Exception(formulaValidationResult.Message))
                    Else
                        txtAccountRuleColumnRange.Text = accountsColumnRange
                        SetDynamicRangeFormulaParameter(FormulaParameters.AccountNumberColumn, accountsColumnRange)
                        If txtAccountRuleColumnRange.Text <> String.Empty And txtTemplateRowRange.Text <> String.Empty Then
                            cmdApplyDynamicRangeFormula.Text = "Next"
                            cmdApplyDynamicRangeFormula.Enabled = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub cmdAccountRuleCell_Click(sender As Object, e As EventArgs) Handles cmdAccountRuleCell.Click
        Try
            Dim formulaValidationResult As New ValidationResult
            Dim xlApp As Excel.Application = ExcelDna.Integration.ExcelDnaUtil.Application
            Dim userSelectedRange As Excel.Range

            Dim accountsTitleCell = GetUserSelectedRange()
            If accountsTitleCell <> String.Empty Then
                userSelectedRange = xlApp.Range(accountsTitleCell)
                If Not IsNothing(userSelectedRange) Then
                    formulaValidationResult = DynamicRangeValidator.ValidateParameter(FormulaParameters.AccountRule, userSelectedRange, xlApp.ActiveSheet)

                    If formulaValidationResult.Status = Status.Failed Then
                        RaiseEvent ErrorOccurred(New Exception(formulaValidationResult.Message))
                    Else
                        txtAccountRuleCell.Text = accountsTitleCell
                        SetDynamicRangeFormulaParameter(FormulaParameters.AccountRule, accountsTitleCell)

                        ' Unlike the other two pickers, this one enables Next only when all three
                        ' text boxes are non-blank after trimming.
                        If txtAccountRuleCell.Text.Trim() <> String.Empty And txtAccountRuleColumnRange.Text.Trim() <> String.Empty And txtTemplateRowRange.Text.Trim() <> String.Empty Then
                            cmdApplyDynamicRangeFormula.Text = "Next"
                            cmdApplyDynamicRangeFormula.Enabled = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The apply button's caption selects the behaviour. On Next (first step) everything resets and
    ''' the panel is left. On Finish (second step) the outcome depends on the sender's caption.
    ''' </summary>
    Private Sub ReturnToPreviousScreen(sender As Object, e As EventArgs)
        Select Case cmdApplyDynamicRangeFormula.Text.ToUpper()
            Case "NEXT"
                ClearControls()
                _dynamicRangeFormula = New DynamicRangeFormula
                RaiseEvent BackClicked(sender, e)
                Exit Sub
            Case "FINISH"
                ' A sender captioned Finish means the formula was just written, so the panel
                ' resets and is left. Any other sender only steps back to the first panel.
                If DirectCast(sender, System.Windows.Forms.Button).Text.ToUpper() = "FINISH" Then
                    ClearControls()
                    RaiseEvent BackClicked(sender, e)
                Else
                    ' Stepping back keeps the stored parameters and the previously chosen cell, so
                    ' Next is re-enabled without another validation.
                    pnlTemplateRowRange.Visible = True
                    pnlDynamicRangeFormulaCell.Visible = False
                    cmdApplyDynamicRangeFormula.Text = "Next"
                    cmdApplyDynamicRangeFormula.Enabled = True
                End If

                Exit Sub
        End Select

    End Sub

    Private Sub cmdBack_Click(sender As Object, e As EventArgs) Handles cmdBack.Click
        ReturnToPreviousScreen(sender, e)
    End Sub

    Private Sub cmdApplyDynamicRangeFormula_Click(sender As Object, e As EventArgs) Handles cmdApplyDynamicRangeFormula.Click
        Try
            Select Case cmdApplyDynamicRangeFormula.Text.ToUpper()
                ' Moving to the second step clears the target cell box and disables the button
                ' until a valid cell is picked.
                Case "NEXT"
                    pnlTemplateRowRange.Visible = False
                    pnlDynamicRangeFormulaCell.Visible = True
                    txtDynamicRangeFormulaCell.Text = ""
                    cmdApplyDynamicRangeFormula.Enabled = False
                    cmdApplyDynamicRangeFormula.Text = "Finish"
                Case "FINISH"
                    Dim xlApp As Excel.Application = ExcelDna.Integration.ExcelDnaUtil.Application
                    ' Only the first name in the returned list is used as the formula's function
                    ' name.
                    Dim ListOfNewAccountsFormulas As List(Of String) = ThisAddIn.GetCurrentRDANewAccountsFormulas()
                    If ListOfNewAccountsFormulas.Any Then
                        _dynamicRangeFormula.Name = ListOfNewAccountsFormulas.First()
                        xlApp.Range(_dynamicRangeFormula.Cell).Formula = _dynamicRangeFormula.ToString
                    Else
                        ' With no name available, the cell gets a plain message instead of a
                        ' formula.
                        xlApp.Range(_dynamicRangeFormula.Cell).Value = "Formula not supported"
                    End If
                    ' The object is replaced before ReturnToPreviousScreen runs. Because the
                    ' button still reads Finish there, that call resets the panel and raises
                    ' BackClicked.
                    _dynamicRangeFormula = New DynamicRangeFormula
                    ReturnToPreviousScreen(sender, e)
                    Exit Sub
            End Select
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an A1 address such as "$A$1:$C$5", or an empty string when the user cancels.
    ''' </summary>
    Public Function GetUserSelectedRange() As String

        Dim rangeAsFormulaFromInputBox As String

        Dim xl As Excel.Application = ExcelDna.Integration.ExcelDnaUtil.Application

        ' With Type 0, Excel's InputBox returns the input as a formula (R1C1 references for a
        ' selected range), and the Boolean False on cancel, which CStr turns into "False".
        rangeAsFormulaFromInputBox = CStr(xl.InputBox("Please select a range", "Select Range", Type:=0))

        Return GetCorrectRangeAddress(rangeAsFormulaFromInputBox)
    End Function

    Private Function GetCorrectRangeAddress(rangeAsFormulaFromInputBox As String) As String
        Dim rangeAddress As String
        Dim xl As Excel.Application = ExcelDna.Integration.ExcelDnaUtil.Application
        ' Cancel ("False") and empty input both give an empty address.
        If rangeAsFormulaFromInputBox <> String.Empty And rangeAsFormulaFromInputBox <> "False" Then
            ' Typed text comes back as a quoted formula such as ="A1:B5" (8 characters), and Mid
            ' from position 3 for 5 characters yields A1:B5.
            If Len(rangeAsFormulaFromInputBox) > 2 And Mid(rangeAsFormulaFromInputBox, 2, 1) = """" Then
                rangeAddress = Mid(rangeAsFormulaFromInputBox, 3, Len(rangeAsFormulaFromInputBox) - 3)
            Else
                ' A selected range arrives as, for example, "=R1C1:R5C3" and converts to
                ' "=$A$1:$C$5" before the leading sign is dropped.
                rangeAddress = xl.ConvertFormula(rangeAsFormulaFromInputBox, Microsoft.Office.Interop.Excel.XlReferenceStyle.xlR1C1, Excel.XlReferenceStyle.xlA1)
                ' strip out the '=' sign from the start.
                rangeAddress = Mid(rangeAddress, 2)
            End If
        Else
            rangeAddress = String.Empty
        End If

        Return rangeAddress
    End Function

    ''' <summary>
    ''' The target cell is validated against the template row range stored in the first step, so
    ''' that parameter must already be present in the formula's parameters.
    ''' </summary>
    Private Sub cmdDynamicRangeFormulaCell_Click(sender As Object, e As EventArgs) Handles cmdDynamicRangeFormulaCell.Click
        Try
            Dim formulaValidationResult As New ValidationResult
            Dim xlApp As Excel.Application = ExcelDna.Integration.ExcelDnaUtil.Application
            Dim userSelectedRange As Excel.Range

            Dim selectedCell = GetUserSelectedRange()

            If selectedCell <> String.Empty Then
                userSelectedRange = xlApp.Range(selectedCell)
                If Not IsNothing(userSelectedRange) Then
                    formulaValidationResult = DynamicRangeValidator.ValidateDynamicRangeFormula(xlApp.Range(GetDynamicRangeFormulaParameter(FormulaParameters.DynamicRange)), userSelectedRange, xlApp.ActiveSheet)
                    If formulaValidationResult.Status = Status.Failed Then
                        RaiseEvent ErrorOccurred(New Exception(formulaValidationResult.Message))
                    Else

                        txtDynamicRangeFormulaCell.Text = selectedCell
                        ' The cell is kept on the formula object rather than in its parameters,
                        ' and Finish writes to this address.
                        _dynamicRangeFormula.Cell = selectedCell

                        ' Finish becomes clickable only after a target cell passes validation.
                        cmdApplyDynamicRangeFormula.Enabled = True

                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent ErrorOccurred(ex)
        End Try
    End Sub

    Private Sub cmdApplyDynamicRangeFormula_MouseEnter(sender As Object, e As EventArgs) Handles cmdApplyDynamicRangeFormula.MouseEnter
        cmdApplyDynamicRangeFormula.ForeColor = Color.White
    End Sub

    Private Sub cmdApplyDynamicRangeFormula_MouseLeave(sender As Object, e As EventArgs) Handles cmdApplyDynamicRangeFormula.MouseLeave
        cmdApplyDynamicRangeFormula.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Upsert, so picking the same parameter again replaces its earlier value instead of failing on
    ''' a duplicate key.
    ''' </summary>
    Private Sub SetDynamicRangeFormulaParameter(parameterName As FormulaParameters, parameterValue As String)

        If _dynamicRangeFormula.Parameters.ContainsKey(parameterName) Then
            _dynamicRangeFormula.Parameters(parameterName) = parameterValue
        Else
            _dynamicRangeFormula.Parameters.Add(parameterName, parameterValue)
        End If
    End Sub

    ''' <summary>
    ''' Plain indexer lookup with no check for a missing key.
    ''' </summary>
    Private Function GetDynamicRangeFormulaParameter(parameterName As FormulaParameters) As String
        Return _dynamicRangeFormula.Parameters(parameterName)

    End Function

    ''' <summary>
    ''' Stores the flag as the text "1" or "0", and the parameter exists only after the box has
    ''' changed at least once.
    ''' </summary>
    Private Sub chkExcludeZeroRows_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcludeZeroRows.CheckedChanged
        If chkExcludeZeroRows.Checked Then
            SetDynamicRangeFormulaParameter(FormulaParameters.ExcludeZeroRows, "1")
        Else
            SetDynamicRangeFormulaParameter(FormulaParameters.ExcludeZeroRows, "0")
        End If

    End Sub

    ''' <summary>
    ''' Hover feedback: the back button swaps to its hover image and back again on leave, matching
    ''' the colour change on the apply button.
    ''' </summary>
    Private Sub cmdBack_MouseEnter(sender As Object, e As EventArgs) Handles cmdBack.MouseEnter
        cmdBack.Image = My.Resources.back_hover
    End Sub

    Private Sub cmdBack_MouseLeave(sender As Object, e As EventArgs) Handles cmdBack.MouseLeave
        cmdBack.Image = My.Resources.back
    End Sub

End Class
