' Keeps the detail section (the dynamic range) of each tracked master-detail block formula on a
' worksheet in step with the accounts that the block's account rule matches. AddNewAccounts
' recalculates each block formula cell so FinancialReportingBase caches its arguments, then runs
' the rule through the rule engine by writing it into the block's account cell and recalculating.
' It deletes detail rows whose account is no longer matched, re-reads the arguments because rows
' moved, then inserts and autofills rows for new accounts. It then rewrites the end row of the
' formula's block range and shifts tracked formulas below the block by the net row change.
' ExcludeZeroAccounts follows the same shift path after removing detail rows whose numeric formula
' cells are all zero.
Imports ALXLGLLib

Friend Class NewAccountAdder
	''' <summary>
	''' Position of the block range among the comma-separated arguments of a block formula, read
	''' when the range's end row is rewritten; 0 selects the first argument.
	''' </summary>
	Dim _blockRangeArgumentIndexInFormula As Integer = 0
	Dim _changedSheetVisibility As Boolean = False
	Dim _currentWorksheet As Microsoft.Office.Interop.Excel.Worksheet

	''' <summary>
	''' Clears the shared argument cache, calculates only the block formula's own cell and returns
	''' whatever that calculation left in FinancialReportingBase.CachedMasterDetailBlockArguments,
	''' so the arguments always reflect the sheet's current row positions.
	''' </summary>
	Private Function GetDynamicRangeFormulaArguments(TheSheet As Microsoft.Office.Interop.Excel.Worksheet, dynamicRangeFormula As TrackedFormulaInfo) As GLMasterDetailBlockArguments
		FinancialReportingBase.ClearCachedMasterDetailBlockArguments()
		TheSheet.Cells(dynamicRangeFormula.CurrentRow, dynamicRangeFormula.CurrentColumn).Calculate()
		Return FinancialReportingBase.CachedMasterDetailBlockArguments
	End Function

	''' <summary>
	''' Throws when the sheet has no tracked dynamic range formulas; otherwise returns every account
	''' the block rules matched, across all blocks on the sheet, with duplicates kept if two blocks
	''' match the same account.
	''' </summary>
	Public Function AddNewAccounts(TheSheet As Microsoft.Office.Interop.Excel.Worksheet) As List(Of Account)
		Dim originalFormula As String
		Dim newFormula As String
		Dim blockUpdateInfo As UpdateInfo

		Dim allAccountsThatAreUsedInFormulasInTheDynamicRange As New List(Of Account)

		'key = originalFormula
		'value = newFormula
		Dim processedFormulas As New Dictionary(Of String, String)

		Dim changedVisibility As Boolean = False
		Dim deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange As Integer = 0

		_currentWorksheet = TheSheet

		Dim dynamicRangeFormulas As List(Of TrackedFormulaInfo) = FormulaTracker.GetDynamicRangeFormulasByWorksheetName(TheSheet.Name)
		If dynamicRangeFormulas.Count > 0 Then
			' Fetched once before the loop; these are shifted together with the other block
			' formulas whenever a block grows or shrinks.
			Dim formulasDependentOnDynamicRangeFormulas As List(Of TrackedFormulaInfo) = FormulaTracker.GetFormulasDependentOnDynamicRangeFormulasByWorksheetName(TheSheet.Name)
			For Each dynamicRangeFormula In dynamicRangeFormulas
				If processedFormulas.ContainsKey(dynamicRangeFormula.CurrentFormula) Then
					TheSheet.Cells(dynamicRangeFormula.CurrentRow, dynamicRangeFormula.CurrentColumn).Formula = processedFormulas(dynamicRangeFormula.CurrentFormula)
				Else
					Dim arguments As GLMasterDetailBlockArguments = GetDynamicRangeFormulaArguments(TheSheet, dynamicRangeFormula)

					Dim allAccountsThatAreUsedInFormulasInTheDynamicRangeOfTheSheet = GetAllAccountsThatAreUsedByFormulasInTheDynamicRange(TheSheet, arguments)
					If allAccountsThatAreUsedInFormulasInTheDynamicRangeOfTheSheet.Count > 0 Then
						If Not changedVisibility Then
							' The row deletes and inserts below go through Select and
							' Application.Selection, which need the sheet to be visible and
							' active.
							If TheSheet.Visible <> Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible Then
								TheSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible
							End If
							TheSheet.Select()
							TheSheet.Activate()
						End If

						' Captured before any rows move; it is both the key in processedFormulas
						' and the text whose block range end row gets rewritten.
						originalFormula = dynamicRangeFormula.CurrentFormula
						' Deletion runs first so that the insert step only compares against
						' accounts that are still matched.
						deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange = DeleteRowsForAccountsNoLongerUsedInFormulasInTheDyamicRange(allAccountsThatAreUsedInFormulasInTheDynamicRangeOfTheSheet, TheSheet, arguments)

						' Arguments are read again because the deletions moved the block's last
						' row and range; UpdateDetailBlock must append after the current last row.
						arguments = GetDynamicRangeFormulaArguments(TheSheet, dynamicRangeFormula)

						blockUpdateInfo = UpdateDetailBlock(allAccountsThatAreUsedInFormulasInTheDynamicRangeOfTheSheet, TheSheet, arguments)
						allAccountsThatAreUsedInFormulasInTheDynamicRange.AddRange(allAccountsThatAreUsedInFormulasInTheDynamicRangeOfTheSheet)
						' The end row moves by rows added minus rows deleted; for example A10:F20
						' with 3 rows added and 1 deleted becomes A10:F22.
						newFormula = ExtendBlockRowSpanInOriginalDetailBlockFormulaForNewOrDeletedRows(dynamicRangeFormula.FormulaName, originalFormula, blockUpdateInfo.NewRowsAddedToBlockCount, deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange)
						processedFormulas.Add(originalFormula, newFormula)
						TheSheet.Cells(dynamicRangeFormula.CurrentRow, dynamicRangeFormula.CurrentColumn).Formula = (newFormula)
						' Keeps the tracker's text equal to the cell so later comparisons and
						' shifts use the rewritten formula.
						dynamicRangeFormula.CurrentFormula = newFormula
						' When added and deleted rows cancel out, no tracked formula is shifted.
						If (blockUpdateInfo.NewRowsAddedToBlockCount - deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange <> 0) Then
							' The range here comes from the arguments re-read after deletion, so
							' the shift threshold is the block end before insertion.
							UpdateRowPositionOfTrackedFormulasInSameColumnRangeAffectedByDynamicRangeRowChange(dynamicRangeFormula, arguments.MasterDetailBlockRange, dynamicRangeFormulas, blockUpdateInfo.NewRowsAddedToBlockCount - deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange)
							UpdateRowPositionOfTrackedFormulasInSameColumnRangeAffectedByDynamicRangeRowChange(dynamicRangeFormula, arguments.MasterDetailBlockRange, formulasDependentOnDynamicRangeFormulas, blockUpdateInfo.NewRowsAddedToBlockCount - deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange)
						End If
					Else
						If Not changedVisibility Then
							If TheSheet.Visible <> Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible Then
								TheSheet.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible
							End If
							TheSheet.Select()
							TheSheet.Activate()
						End If
						originalFormula = dynamicRangeFormula.CurrentFormula
						' With no matched accounts, every non-placeholder detail row is removed,
						' except that a lone remaining row without a template row is kept and set
						' to the placeholder.
						deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange = DeleteRowsForAccountsNoLongerUsedInFormulasInTheDyamicRange(allAccountsThatAreUsedInFormulasInTheDynamicRangeOfTheSheet, TheSheet, arguments)
						newFormula = ExtendBlockRowSpanInOriginalDetailBlockFormulaForNewOrDeletedRows(dynamicRangeFormula.FormulaName, originalFormula, 0, deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange)
						processedFormulas.Add(originalFormula, newFormula)
						TheSheet.Cells(dynamicRangeFormula.CurrentRow, dynamicRangeFormula.CurrentColumn).Formula = (newFormula)
						' Runs even when nothing was deleted; a zero shift still refreshes
						' CurrentFormula for every other tracked formula from the sheet.
						UpdateRowPositionOfTrackedFormulasInSameColumnRangeAffectedByDynamicRangeRowChange(dynamicRangeFormula, arguments.MasterDetailBlockRange, dynamicRangeFormulas, deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange * -1)
						UpdateRowPositionOfTrackedFormulasInSameColumnRangeAffectedByDynamicRangeRowChange(dynamicRangeFormula, arguments.MasterDetailBlockRange, formulasDependentOnDynamicRangeFormulas, deletedRowsForAccountsNoLongerUsedInFormulasInTheDynamicRange * -1)
					End If
				End If
			Next
		Else
			' The message comes from the string resource table, so callers see a localized warning
			' instead of an empty result.
			Throw New Exception(StringResourceTable.GetStringByResourceID("WARNING_TASKPANE_DYNAMIC_RANGES_NONE"))
		End If

		Return allAccountsThatAreUsedInFormulasInTheDynamicRange
	End Function

	''' <summary>
	''' Unlike AddNewAccounts, an empty list of block formulas is not an error; the loop simply does
	''' nothing and 0 is returned.
	''' </summary>
	Public Function ExcludeZeroAccounts(TheSheet As Microsoft.Office.Interop.Excel.Worksheet) As Integer
		Dim totalDeletedRowCount As Integer = 0
		Dim dynamicRangeFormulas As List(Of TrackedFormulaInfo)
		Dim dependentFormulas As List(Of TrackedFormulaInfo)

		_currentWorksheet = TheSheet
		dynamicRangeFormulas = FormulaTracker.GetDynamicRangeFormulasByWorksheetName(TheSheet.Name)
		dependentFormulas = FormulaTracker.GetFormulasDependentOnDynamicRangeFormulasByWorksheetName(TheSheet.Name)
		For Each dynamicRangeFormula In dynamicRangeFormulas
			Dim arguments As GLMasterDetailBlockArguments = GetDynamicRangeFormulaArguments(TheSheet, dynamicRangeFormula)

			' Only blocks whose arguments request it are pruned; others are left untouched and are
			' not shifted.
			If arguments.ExcludeZeroRows Then
				Dim deletedRowCount As Integer = ExcludeZeroRowsInDynamicRange(TheSheet, arguments)
				totalDeletedRowCount += deletedRowCount

				If deletedRowCount > 0 Then
					UpdateRowPositionOfTrackedFormulasInSameColumnRangeAffectedByDynamicRangeRowChange(dynamicRangeFormula, arguments.MasterDetailBlockRange, dynamicRangeFormulas, deletedRowCount * -1)
					UpdateRowPositionOfTrackedFormulasInSameColumnRangeAffectedByDynamicRangeRowChange(dynamicRangeFormula, arguments.MasterDetailBlockRange, dependentFormulas, deletedRowCount * -1)
				End If
			End If
		Next
		Return totalDeletedRowCount
	End Function
	Private Function ExcludeZeroRowsInDynamicRange(TheSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal arguments As GLMasterDetailBlockArguments) As Integer
		Dim deletedRowCount As Integer = 0
		' Offset of 1 skips the template row so that it is never tested or deleted.
		Dim templateRow As Integer = If(arguments.IsTheFirstRowInTheDynamicRangeATemplateRow, 1, 0)
		Dim rowsAlreadyDeleted As Integer = 0

		' Counter used to spot the last remaining row; it is decremented on every deletion.
		Dim totalRowsInDynamicRange As Integer = arguments.DynamicRangeInfo.LastRow - arguments.DynamicRangeInfo.FirstRow + templateRow + 1
		Dim startProcessAtRow As Integer = arguments.DynamicRangeInfo.FirstRow + templateRow

		' The loop runs over the original row numbers; adjustedRowPosition maps each to its
		' current position. With rows 10 to 14 and row 11 deleted, original row 12 is now at 11
		' (12 - 1).
		For rowCounter As Integer = startProcessAtRow To arguments.DynamicRangeInfo.LastRow
			Dim adjustedRowPosition As Integer = rowCounter - rowsAlreadyDeleted
			Dim isRowFilled As Boolean = True
			For columnCounter As Integer = arguments.DynamicRangeInfo.FirstColumn To arguments.DynamicRangeInfo.LastColumn
				' Only cells that hold a formula and show a numeric value are tested; text,
				' constants and error values leave isRowFilled untouched, so a row with no numeric
				' formula cells is treated like an all-zero row.
				If IsNumeric(TheSheet.Cells(adjustedRowPosition, columnCounter).Value) And TheSheet.Cells(adjustedRowPosition, columnCounter).HasFormula Then
					If (TheSheet.Cells(adjustedRowPosition, columnCounter).Value <> 0) Then
						isRowFilled = False
					End If
				End If
			Next
			If isRowFilled Then
				' The block is not allowed to lose its last row; that row is kept, marked with the
				' placeholder account and greyed by a conditional format.
				If totalRowsInDynamicRange = 1 Then
					TheSheet.Cells(adjustedRowPosition, arguments.AccountNumberColumn.Column).Value = GetTemplateAccountNumber()
					CreateAConditionalFormatToLightenTheFontInTheFirstDetailRowOfTheDynamicRange(TheSheet, arguments)
				Else
					' Deletes only the block's columns and shifts cells up, so content to the left
					' or right of the block on the same rows is not removed.
					TheSheet.Range(TheSheet.Cells(adjustedRowPosition, arguments.DynamicRangeInfo.FirstColumn), TheSheet.Cells(adjustedRowPosition, arguments.DynamicRangeInfo.LastColumn)).Select()
					TheSheet.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
					deletedRowCount += 1
					rowsAlreadyDeleted += 1
					totalRowsInDynamicRange -= 1
				End If
			End If

		Next
		Return deletedRowCount
	End Function

	''' <summary>
	''' Shifts tracked formulas that sit below a block that grew or shrank, in any of the block's
	''' columns, by adjustRowPositionBy rows. A negative value moves them up. With block B10:E20 and
	''' +3, a formula at D25 moves to D28, while ones at G25 or D15 stay put.
	''' </summary>
	Private Sub UpdateRowPositionOfTrackedFormulasInSameColumnRangeAffectedByDynamicRangeRowChange(dynamicRangeFormulaThatCausedTheChange As TrackedFormulaInfo, dynamicRangeThatWasChanged As Microsoft.Office.Interop.Excel.Range, listOfTrackedFormulasToCheck As List(Of TrackedFormulaInfo), adjustRowPositionBy As Integer)
		Dim targetColumnStart As Integer = dynamicRangeThatWasChanged.Column
		Dim targetColumnEnd As Integer = targetColumnStart + dynamicRangeThatWasChanged.Columns.Count - 1
		Dim targetRowStart As Integer = dynamicRangeThatWasChanged.Row
		Dim targetRowEnd As Integer = targetRowStart + dynamicRangeThatWasChanged.Rows.Count - 1

		For Each formulaToCheck In listOfTrackedFormulasToCheck
			' The formula that caused the change is skipped; its caller has already written its
			' new text.
			If Not formulaToCheck.Equals(dynamicRangeFormulaThatCausedTheChange) Then
				If formulaToCheck.CurrentColumn >= targetColumnStart AndAlso formulaToCheck.CurrentColumn <= targetColumnEnd Then
					' Only rows strictly below the block's last row move; formulas inside or above
					' the block keep their row.
					If formulaToCheck.CurrentRow > targetRowEnd Then
						formulaToCheck.CurrentRow += adjustRowPositionBy
					End If
				End If
				' Re-read for every checked formula, shifted or not, so the tracker holds the
				' references Excel adjusted during the insert or delete. Parent of the range is
				' its worksheet.
				formulaToCheck.CurrentFormula = dynamicRangeThatWasChanged.Parent.Cells(formulaToCheck.CurrentRow, formulaToCheck.CurrentColumn).Formula
			End If
		Next

	End Sub

	''' <summary>
	''' Callback for GLLinkExpression.Evaluate: appends the accounts matched for one operand to the
	''' shared list and returns 0, so the numeric result of the expression carries no meaning and
	''' the list is the real output.
	''' </summary>
	Private Function GetAccountNumbers(ByVal accNumberObjects As List(Of Account), ByVal Company As String, ByVal operand As GLLinkOperand, ByVal ReportTreeUnit As String, ByVal AccountAttributeValuePairs As Object()) As Double
		accNumberObjects.AddRange(FinancialReportingBase.GetMatchingAccounts(operand, Company, ReportTreeUnit, AccountAttributeValuePairs).Values.Select(Function(acc) acc))
		Return 0
	End Function

	''' <summary>
	''' Collects every account matched by an account rule for a company, optional reporting tree
	''' unit and attribute filters. A null or empty rule is evaluated as "*". Each operand the
	''' expression evaluates adds its matches to the same list, which is returned as an Object.
	''' </summary>
	Private Function GetNewAccountsForBlock(ByVal accountRule As String, ByVal Company As String, Optional ByVal ReportingTreeUnitPath As String = "", Optional ByVal AccountAttributeValuePairs As Object() = Nothing) As Object

		Dim settings As New List(Of String)
		Dim AccNumberObjects As New List(Of Account)

		Dim gllinkexp As GLLinkExpression
		Dim accNumberFunc As Func(Of GLLinkOperand, Double) = Function(operand) GetAccountNumbers(AccNumberObjects, Company, operand, ReportingTreeUnitPath, AccountAttributeValuePairs)

		If String.IsNullOrEmpty(accountRule) Then
			gllinkexp = New GLLinkExpression("*")
		Else
			gllinkexp = New GLLinkExpression(accountRule)
		End If

		gllinkexp.Evaluate(accNumberFunc)

		Return AccNumberObjects

	End Function


	''' <summary>
	''' This function returns the list of all account that were read by the GL rule from the
	''' GLMasterDetailBlockArguments object. This means...if the AccountRule is set to *, this function
	''' will return ALL of the accounts in the company that lies within the reporting tree unit. The GL rule determines
	''' this and she is the only one "that really knows".
	''' </summary>
	''' <param name="arguments"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetAllAccountsThatAreUsedByFormulasInTheDynamicRange(ByVal TheSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal arguments As GLMasterDetailBlockArguments) As Object
		Dim accountsReadByTheRule As New List(Of Account)
		Dim rng As Microsoft.Office.Interop.Excel.Range

		' The account cell in the first row of the master detail block; it is borrowed temporarily
		' to feed the rule to the block's formulas.
		rng = TheSheet.Cells(arguments.MasterDetailBlockRange.Row, arguments.AccountNumberColumn.Column)
		Dim OriginalAccountNumberInTheDynamicRangesFirstRow As Object = rng.Value
		' Replaced straight away by the rule text below; only the rule is in the cell when the row
		' is calculated.
		rng.Value = Guid.NewGuid.ToString.Replace("-", "")

		' With cache mode on, calculated formulas record the accounts they read, and
		' GetCachedAccountsForFomulas collects them afterwards.
		FinancialReportingBase.GLRuleEngineInvoked = False
		FinancialReportingBase.CacheFormulaAccountsMode = True
		' The leading apostrophe stores the rule as text, so a rule such as "*" or one that looks
		' like a number or formula is not parsed by Excel.
		rng.Value = "'" & arguments.AccountRule
		' Only the block's first row, across all of the block's columns, is calculated, so just
		' those formulas see the rule in place of an account number.
		TheSheet.Range(TheSheet.Cells(arguments.MasterDetailBlockRange.Row, arguments.MasterDetailBlockRange.Column), TheSheet.Cells(arguments.MasterDetailBlockRange.Row, arguments.MasterDetailBlockRange.Column + arguments.MasterDetailBlockRange.Columns.Count - 1)).Calculate()
		accountsReadByTheRule = FinancialReportingBase.GetCachedAccountsForFomulas()

		' Restores the original account value and recalculates the row so its cells show their
		' normal results again; cache mode is switched off only after that calculation.
		rng.Value = OriginalAccountNumberInTheDynamicRangesFirstRow

		TheSheet.Range(TheSheet.Cells(arguments.MasterDetailBlockRange.Row, arguments.MasterDetailBlockRange.Column), TheSheet.Cells(arguments.MasterDetailBlockRange.Row, arguments.MasterDetailBlockRange.Column + arguments.MasterDetailBlockRange.Columns.Count - 1)).Calculate()

		FinancialReportingBase.CacheFormulaAccountsMode = False

		Return accountsReadByTheRule

	End Function

	''' <summary>
	''' Returns the account column of the detail section as strings, top to bottom, starting below
	''' the template row when there is one; blank cells give "". A block that consists only of its
	''' template row gives an empty list.
	''' </summary>
	Private Function GetAccountsNumbersInDetailSectionOfDynamicRange(TheSheet As Object, ByVal arguments As GLMasterDetailBlockArguments) As List(Of String)
		Dim firstRowOfDetailSection As Integer = 0
		Dim accountsNumbers As Object

		If Not arguments.IsTheFirstRowInTheDynamicRangeATemplateRow Then
			'Lets handle blank template rows where there is no template acc numbers like xxxx-xxxx-xxxx - the first row
			'of the logical dynamic range is not always a template account number row.
			firstRowOfDetailSection = 0
		Else
			firstRowOfDetailSection = 1
		End If

		Dim allAccountInidDetailSectionOfTheRange As New List(Of String)

		' When the range is a single row and that row is the template row, there is no detail
		' section to read.
		Dim dynamicRangehasTemplate As Boolean = arguments.DynamicRangeInfo.FirstRow = arguments.DynamicRangeInfo.LastRow
		If (arguments.IsTheFirstRowInTheDynamicRangeATemplateRow AndAlso dynamicRangehasTemplate) Then
			Return New List(Of String)
		End If

		Dim accountClmnIndex As Integer
		accountClmnIndex = arguments.AccountNumberColumn.Column
		accountsNumbers = TheSheet.Range(TheSheet.Cells(arguments.DynamicRangeInfo.FirstRow + firstRowOfDetailSection, accountClmnIndex), TheSheet.Cells(arguments.DynamicRangeInfo.LastRow, accountClmnIndex)).Value

		Dim accountRowNum As Integer
		Dim indexOfAcctNumberCurrentlyBeingChecked As Integer

		' A one-cell range returns a scalar Value rather than an array, so it is wrapped in a
		' 1-based 1x1 array to match the multi-cell case.
		If Not IsArray(accountsNumbers) Then
			Dim objAcct As Object
			objAcct = accountsNumbers

			accountsNumbers = Array.CreateInstance(GetType(Object), New Integer() {1, 1}, New Integer() {1, 1})
			accountsNumbers(1, 1) = objAcct
		End If

		' Multi-cell Range.Value is a 1-based two-dimensional array, so the upper bound of
		' dimension 1 is the row count.
		accountRowNum = UBound(accountsNumbers, 1)

		For indexOfAcctNumberCurrentlyBeingChecked = 1 To accountRowNum
			If accountsNumbers(indexOfAcctNumberCurrentlyBeingChecked, 1) Is Nothing Then
				allAccountInidDetailSectionOfTheRange.Add("")
			Else
				allAccountInidDetailSectionOfTheRange.Add(accountsNumbers(indexOfAcctNumberCurrentlyBeingChecked, 1).ToString)
			End If
		Next

		Return allAccountInidDetailSectionOfTheRange

	End Function

	Private Function IsTemplateAccountNumber(accountNumberToCheck As String) As Boolean
		' Blank cells count as placeholders too, so empty detail rows are never deleted or
		' compared against accounts.
		Return (String.IsNullOrWhiteSpace(accountNumberToCheck) OrElse accountNumberToCheck = "xxxx-xxxx-xxxx")
	End Function

	Private Function GetTemplateAccountNumber() As String
		' The placeholder account written into a kept last row; the conditional format matches
		' this same text.
		Return "xxxx-xxxx-xxxx"
	End Function

	''' <summary>
	''' This function returns the number of rows deleted because they represented accounts that are no longer used by the dynamic range
	''' </summary>
	''' <param name="allAccountsThatAreUsedInFormulasInTheDynamicRange"></param>
	''' <param name="TheSheet"></param>
	''' <param name="arguments"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function DeleteRowsForAccountsNoLongerUsedInFormulasInTheDyamicRange(allAccountsThatAreUsedInFormulasInTheDynamicRange As List(Of Account), TheSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal arguments As GLMasterDetailBlockArguments) As Integer
		Dim intFirstDetailLine As Integer
		Dim intThisRow As Integer
		Dim deletedRowCount As Integer = 0
		Dim i As Integer
		Dim accountNumberFoundInDynamicRange As Boolean
		Dim firstRowOfDetailSection As Integer = If(arguments.IsTheFirstRowInTheDynamicRangeATemplateRow, 1, 0)

		Dim rowsAlreadyDeleted As Integer = 0

		Dim accountClmnIndex As Integer
		accountClmnIndex = arguments.AccountNumberColumn.Column

		' The list order equals row order, which the row arithmetic below depends on.
		Dim allAccountInidDetailSectionOfTheRange As List(Of String) = GetAccountsNumbersInDetailSectionOfDynamicRange(TheSheet, arguments)
		Dim totalRowsInDynamicRange As Integer = allAccountInidDetailSectionOfTheRange.Count

		' Tracks the original sheet row of the current list entry; it advances by one per entry,
		' placeholder entries included.
		intFirstDetailLine = arguments.DynamicRangeInfo.FirstRow + firstRowOfDetailSection
		For Each accountNumber In allAccountInidDetailSectionOfTheRange
			If IsTemplateAccountNumber(accountNumber) Then
				intFirstDetailLine += 1
				Continue For
			End If

			accountNumberFoundInDynamicRange = False
			' Linear search of matched accounts per row; comparison is exact string equality on
			' AccountNumber.
			For i = 0 To allAccountsThatAreUsedInFormulasInTheDynamicRange.Count - 1
				If Not accountNumber Is Nothing Then
					If accountNumber = allAccountsThatAreUsedInFormulasInTheDynamicRange(i).AccountNumber Then
						accountNumberFoundInDynamicRange = True
						Exit For
					End If
				End If
			Next

			If Not accountNumberFoundInDynamicRange Then
				' Converts the original row to its current position. If detail rows start at 11
				' and row 11 was deleted, the entry from original row 12 is now at 11.
				intThisRow = intFirstDetailLine - rowsAlreadyDeleted
				' With a template row present, even the last detail row is deleted, because the
				' template row keeps the block alive; without one, the last row is kept as a
				' placeholder row.
				If totalRowsInDynamicRange = 1 AndAlso Not arguments.IsTheFirstRowInTheDynamicRangeATemplateRow Then
					TheSheet.Cells(intThisRow, accountClmnIndex).Value = GetTemplateAccountNumber()
					CreateAConditionalFormatToLightenTheFontInTheFirstDetailRowOfTheDynamicRange(TheSheet, arguments)
				Else
					TheSheet.Range(TheSheet.Cells(intThisRow, arguments.DynamicRangeInfo.FirstColumn), TheSheet.Cells(intThisRow, arguments.DynamicRangeInfo.LastColumn)).Select()
					TheSheet.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
					deletedRowCount += 1
					totalRowsInDynamicRange -= 1
					rowsAlreadyDeleted += 1
				End If
			End If
			intFirstDetailLine += 1
		Next
		Return deletedRowCount
	End Function

	''' <summary>
	''' Adds an expression conditional format to the block's first detail row that changes its font
	''' while its account cell holds the placeholder. An existing matching format is kept unless its
	''' formula contains #REF!, in which case it is deleted and added again.
	''' </summary>
	Private Sub CreateAConditionalFormatToLightenTheFontInTheFirstDetailRowOfTheDynamicRange(TheSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal arguments As GLMasterDetailBlockArguments)
		Dim firstDetailLineRowNum As Integer
		Dim alreadyContainsCondFormat As Boolean
		Dim containsBadRef As Boolean

		' A block made only of its template row has no detail row to format.
		If arguments.IsTheFirstRowInTheDynamicRangeATemplateRow AndAlso arguments.DynamicRangeInfo.FirstRow = arguments.DynamicRangeInfo.LastRow Then
			Exit Sub
			'return if template but homogeneous detail block
		End If
		If arguments.IsTheFirstRowInTheDynamicRangeATemplateRow Then
			firstDetailLineRowNum = arguments.DynamicRangeInfo.FirstRow + 1
		Else
			firstDetailLineRowNum = arguments.DynamicRangeInfo.FirstRow
		End If
		Dim firstDetailLine As Microsoft.Office.Interop.Excel.Range
		firstDetailLine = TheSheet.Range(TheSheet.Cells(firstDetailLineRowNum, arguments.DynamicRangeInfo.FirstColumn), TheSheet.Cells(firstDetailLineRowNum, arguments.DynamicRangeInfo.LastColumn))

		'Check that the cond format doesn't already exist
		alreadyContainsCondFormat = False
		containsBadRef = False
		Dim indexOfThisCondFormat As Integer = -1
		' A condition counts as this format when its Formula1 ends with ="placeholder"; the loop
		' stops on the first match, leaving indexOfThisCondFormat at that condition.
		For indexOfThisCondFormat = 1 To firstDetailLine.FormatConditions.Count
			If Not String.IsNullOrEmpty(firstDetailLine.FormatConditions(indexOfThisCondFormat).Formula1) Then
				Dim formula As String = firstDetailLine.FormatConditions(indexOfThisCondFormat).Formula1.ToString()
				If formula.EndsWith($"=""{GetTemplateAccountNumber()}""") Then
					alreadyContainsCondFormat = True
					' #REF! appears when the cell the condition pointed to was deleted, which the
					' row deletions above can cause.
					If formula.Contains("#REF!") Then
						containsBadRef = True
					End If
					Exit For
				End If
			End If
		Next

		'Delete the existing conditional format if it has a bad ref
		If alreadyContainsCondFormat AndAlso containsBadRef Then
			With firstDetailLine
				.FormatConditions(indexOfThisCondFormat).Delete()
			End With
		End If

		'Add the conditional format
		If Not alreadyContainsCondFormat OrElse containsBadRef Then
			' Address defaults to absolute form, giving a condition such as
			' =$B$11="xxxx-xxxx-xxxx".
			Dim accountNumberCellAddress As String = TheSheet.Cells(firstDetailLineRowNum, arguments.AccountNumberColumn.Column).Address
			With firstDetailLine
				.FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Formula1:=$"={accountNumberCellAddress}=""{GetTemplateAccountNumber()}""")
				' The condition just added is read as the last one in the collection to set its
				' font.
				With .FormatConditions(.FormatConditions.Count).Font
					.ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorDark1
					' Theme color Dark1 with a tint of about -0.25 darkens that theme color by
					' roughly a quarter.
					.TintAndShade = -0.249977111
				End With
			End With
		End If
	End Sub

	''' <summary>
	''' This method puts new account numbers under the correct detail block formula. In the excel model we refer to the detail section as the dynamic range.
	''' </summary>
	''' <param name="accountsThatAreUsedInFormulasInTheDynamicRange"></param>
	''' <param name="TheSheet"></param>
	''' <param name="arguments"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function UpdateDetailBlock(accountsThatAreUsedInFormulasInTheDynamicRange As List(Of Account), TheSheet As Microsoft.Office.Interop.Excel.Worksheet, arguments As GLMasterDetailBlockArguments) As UpdateInfo

		Dim i As Integer
		Dim lngNewAccountCount As Integer
		Dim lngRows As Integer
		' Initialize variables
		Dim accountAlreadyExistsInDetailSection As Boolean
		' True when the block holds exactly one detail row, counted below the template row when
		' there is one.
		Dim templateRow As Boolean

		Dim firstRowOfDetailSection As Integer
		Dim accntNumColToWriteTo As Integer
		Dim firstRowHasTemplateAcctNumber As Boolean

		Dim allAcctsNumInDetailSection As List(Of String)

		' Accept new accounts only (not detail section)
		Dim newAccountsThatAreUsedInFormulasInTheDynamicRange As New List(Of Account)

		'Determine if the first row of the dynamic range is a dummy row
		firstRowOfDetailSection = If(arguments.IsTheFirstRowInTheDynamicRangeATemplateRow, 1, 0)

		'Find the acc num of master detail block found in detail section
		accntNumColToWriteTo = arguments.AccountNumberColumn.Column

		'Determine if it the master detail block contains only a template row.
		If arguments.IsTheFirstRowInTheDynamicRangeATemplateRow Then
			templateRow = (arguments.DynamicRangeInfo.LastRow - arguments.DynamicRangeInfo.FirstRow = 1)
		Else
			templateRow = (arguments.DynamicRangeInfo.FirstRow = arguments.DynamicRangeInfo.LastRow)
		End If

		'Find out if block contains template account number. Replace the first row of the dynamic range.
		allAcctsNumInDetailSection = GetAccountsNumbersInDetailSectionOfDynamicRange(TheSheet, arguments)
		If allAcctsNumInDetailSection.Count > 0 Then
			' Only the first detail entry is checked; a placeholder there can be overwritten by
			' the first new account.
			firstRowHasTemplateAcctNumber = IsTemplateAccountNumber(allAcctsNumInDetailSection(0))
		End If

		If accountsThatAreUsedInFormulasInTheDynamicRange.Count > 0 Then
			' An account is new when its AccountNumber equals no string in the detail section;
			' matched accounts already listed are skipped.
			For i = 0 To accountsThatAreUsedInFormulasInTheDynamicRange.Count - 1

				accountAlreadyExistsInDetailSection = False

				'First see if acc ex inside the dynamic range.
				For Each accNumberFoundInDetailSectionOfDynamicRange As String In allAcctsNumInDetailSection
					If Not accNumberFoundInDetailSectionOfDynamicRange Is Nothing Then
						If accNumberFoundInDetailSectionOfDynamicRange = accountsThatAreUsedInFormulasInTheDynamicRange(i).AccountNumber Then
							accountAlreadyExistsInDetailSection = True
							Exit For
						End If
					End If
				Next

				If accountAlreadyExistsInDetailSection = False Then
					newAccountsThatAreUsedInFormulasInTheDynamicRange.Add(accountsThatAreUsedInFormulasInTheDynamicRange(i))
				End If
			Next


			' Check that there are some new accounts to add
			If newAccountsThatAreUsedInFormulasInTheDynamicRange.Count > 0 Then
				Dim totalNewRowsToInsert As Integer
				Dim firstRowToAdjustBy As Integer = 0
				totalNewRowsToInsert = newAccountsThatAreUsedInFormulasInTheDynamicRange.Count

				' When the only detail row holds the placeholder, the first new account overwrites
				' it, so one fewer row is inserted. With rows 10 to 11, template at 10,
				' placeholder at 11 and 3 new accounts, 2 rows are inserted at 12 and 13 and
				' accounts are written to 11 through 13.
				If firstRowHasTemplateAcctNumber Then
					If templateRow Then 'if we have a template row and a template acct number, then we have to handle the template row and the template acct number first row in the first if statement
						firstRowToAdjustBy = 1 'this just means that we need to shift the row down and we expand/shift down one less row because the template row takes up that slot
						totalNewRowsToInsert -= 1
					End If
				End If

				If totalNewRowsToInsert > 0 Then '//Should we insert or shouldn't we
					' Inserts cells for the block's columns only, directly below its last row,
					' shifting content underneath down.
					TheSheet.Range(TheSheet.Cells(arguments.DynamicRangeInfo.LastRow + 1, arguments.DynamicRangeInfo.FirstColumn), TheSheet.Cells(arguments.DynamicRangeInfo.LastRow + totalNewRowsToInsert, arguments.DynamicRangeInfo.LastColumn)).Select()
					TheSheet.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)
					TheSheet.Range(TheSheet.Cells(arguments.DynamicRangeInfo.LastRow, arguments.DynamicRangeInfo.FirstColumn), TheSheet.Cells(arguments.DynamicRangeInfo.LastRow, arguments.DynamicRangeInfo.LastColumn)).Select()
					' The last existing row is the fill source, so its formulas are copied into
					' the new rows with relative references adjusted; the destination includes the
					' source row.
					TheSheet.Application.Selection.AutoFill(Destination:=TheSheet.Range(TheSheet.Cells(arguments.DynamicRangeInfo.LastRow, arguments.DynamicRangeInfo.FirstColumn), TheSheet.Cells(arguments.DynamicRangeInfo.LastRow + totalNewRowsToInsert, arguments.DynamicRangeInfo.LastColumn)), Type:=Microsoft.Office.Interop.Excel.XlFillWith.xlFillWithContents)
				End If

				'---Go insert the account numbers
				Dim listOfNewAccountNumbers(,) As Object = Nothing
				' A 1-based n x 1 array, the shape Range.Value expects for a single column of n
				' cells.
				listOfNewAccountNumbers = Array.CreateInstance(GetType(Object), New Integer() {newAccountsThatAreUsedInFormulasInTheDynamicRange.Count, 1}, New Integer() {1, 1})
				For i = 0 To newAccountsThatAreUsedInFormulasInTheDynamicRange.Count - 1
					' The apostrophe keeps account numbers as text so values with leading zeros or
					' dashes are stored unchanged.
					listOfNewAccountNumbers(i + 1, 1) = "'" & newAccountsThatAreUsedInFormulasInTheDynamicRange(i).AccountNumber
				Next
				TheSheet.Range(TheSheet.Cells(arguments.DynamicRangeInfo.LastRow + 1 - firstRowToAdjustBy, accntNumColToWriteTo), TheSheet.Cells(arguments.DynamicRangeInfo.LastRow + newAccountsThatAreUsedInFormulasInTheDynamicRange.Count - firstRowToAdjustBy, accntNumColToWriteTo)).Value = listOfNewAccountNumbers

				' Rows actually inserted, which can be one less than the new account count when
				' the placeholder row was reused; the caller adds this to the formula's end row.
				lngRows = totalNewRowsToInsert

				lngNewAccountCount = newAccountsThatAreUsedInFormulasInTheDynamicRange.Count
				Dim lastRowOfDataRange As Integer = arguments.DynamicRangeInfo.LastRow + lngRows

				' Only the account column is sorted and written back; other columns stay in place,
				' so formulas that read the account from their own row recalculate for the new
				' order. Blank entries sort first.
				If arguments.SortByAccountNumber Then
					Dim sortedAccountNumbers As New List(Of String)
					Dim arrAccts As Object
					arrAccts = TheSheet.Range(TheSheet.Cells(arguments.DynamicRangeInfo.FirstRow + firstRowOfDetailSection, accntNumColToWriteTo), TheSheet.Cells(lastRowOfDataRange, accntNumColToWriteTo)).Value

					If Not IsArray(arrAccts) Then

						Dim objAcct As Object
						objAcct = arrAccts

						arrAccts = Array.CreateInstance(GetType(Object), New Integer() {1, 1}, New Integer() {1, 1})
						arrAccts(1, 1) = objAcct
					End If

					For i = 1 To UBound(arrAccts, 1)
						If arrAccts(i, 1) Is Nothing Then
							sortedAccountNumbers.Add("")
						Else
							sortedAccountNumbers.Add(arrAccts(i, 1).ToString())
						End If
					Next

					sortedAccountNumbers.Sort()
					For i = 0 To sortedAccountNumbers.Count - 1
						arrAccts(i + 1, 1) = sortedAccountNumbers(i)
					Next

					TheSheet.Range(TheSheet.Cells(arguments.DynamicRangeInfo.FirstRow + firstRowOfDetailSection, accntNumColToWriteTo), TheSheet.Cells(lastRowOfDataRange, accntNumColToWriteTo)).Value = arrAccts
				End If
			End If

		End If

		accountsThatAreUsedInFormulasInTheDynamicRange = newAccountsThatAreUsedInFormulasInTheDynamicRange

		' Both counts are 0 when no new accounts were found.
		Return New UpdateInfo With {.NewAccountCount = lngNewAccountCount, .NewRowsAddedToBlockCount = lngRows}
	End Function

	''' <summary>
	''' Returns the formula with the end row of its block range argument changed by newRowCount
	''' minus deletedRowCount. The name, parentheses and "=" are stripped before splitting on
	''' commas, so "=NAME(A10:F20,B1)" yields "A10:F20" at index 0.
	''' </summary>
	Private Function ExtendBlockRowSpanInOriginalDetailBlockFormulaForNewOrDeletedRows(ByVal formulaName As String, ByVal originalFormula As String, ByVal newRowCount As Integer, ByVal deletedRowCount As Integer) As String

		Dim blockRangeArgs As String

		blockRangeArgs = Trim(Split(Replace(Replace(Replace(Replace(originalFormula, formulaName, ""), "(", ""), ")", ""), "=", ""), ",")(_blockRangeArgumentIndexInFormula))

		Dim newFormula As String

		'Select the row number at the end of the block range argument
		Dim SRev As String = StrReverse(Mid(Val(StrReverse(blockRangeArgs & 1)), 2, Len(CStr(Val(StrReverse(blockRangeArgs & "1")))) - 1))

		Dim iFmyCalc As Integer
		' SRev is converted to a number here, so "20" with 3 added and 1 deleted gives 22.
		iFmyCalc = SRev + newRowCount - deletedRowCount

		' Swaps the trailing digits for the new row: "A10:F" & 22 gives "A10:F22".
		newFormula = Mid(blockRangeArgs, 1, Len(blockRangeArgs) - Len(SRev)) & iFmyCalc

		'Return new Formula
		Return Replace(originalFormula, blockRangeArgs, newFormula)

	End Function


	''' <summary>
	''' Result of UpdateDetailBlock: the number of new accounts written and the number of rows
	''' inserted, which differ by one when the placeholder row was reused.
	''' </summary>
	Private Structure UpdateInfo
		Public NewAccountCount As Integer
		Public NewRowsAddedToBlockCount As Integer
	End Structure

End Class
