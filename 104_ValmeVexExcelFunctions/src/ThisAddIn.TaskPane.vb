' Connects the add-in's custom task pane to Excel's workbook lifecycle and keeps formulas and drag
' data in step with it. CreateTaskPane builds an ExcelDna task pane holding a Windows Forms panel
' that hosts the intelligence pane control. It subscribes shared handlers that send errors to
' HandleError, keep or reset the panel's scroll position, and refill drag data when the company
' changes. The pane and control sit in the shared _ctp and _itp fields in MDI mode, or in a
' per-window dictionary in SDI mode, and WorkbookBeforeClose tears them down along with the
' workbook's memory store entry. Other helpers re-point formula arguments at dynamic ranges and
' turn a result set into an array that can be written to a sheet.
Imports System.Reflection
Imports ValmeVex.ExcelFunctions.Diagnostics
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports Microsoft.Office.Interop
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge.Data
Imports ValmeVex.Data.MemoryDB
Imports ExcelDna.Integration
Imports ExcelDna.Integration.CustomUI
Imports System.Data.OleDb
Imports System.Runtime.InteropServices


Partial Public Class ThisAddIn
    Implements IExcelAddIn

    ''' <summary>
    ''' For each given sheet, walks the formulas the tracker lists as depending on dynamic ranges.
    ''' Each range-like argument (one containing ":") that spans a single column is rewritten in the
    ''' dependent cell to point at the range held by each dynamic range formula on that sheet. Cells
    ''' that are empty or themselves hold a GLDynamicRange formula are skipped.
    ''' </summary>
    Public Shared Sub UpdateFormulasDependentOnDynamicRangesInWorksheets(worksheets As List(Of Excel.Worksheet))
        For Each worksheet In worksheets
            For Each trackedFormulaInfo In FormulaTracker.GetFormulasDependentOnDynamicRangeFormulasByWorksheetName(worksheet.Name)
                ' DirectCast throws InvalidCastException if the tracker's Tag holds anything other
                ' than a DynamicRangeReferencedFormula.
                Dim dynamicRangeReferencedFormula = DirectCast(trackedFormulaInfo.Tag, DynamicRangeReferencedFormula)
                If dynamicRangeReferencedFormula.Cell.Formula.ToString() <> "" AndAlso Not dynamicRangeReferencedFormula.Cell.Formula.ToString().Contains("=GLDynamicRange") Then
                    Dim parameters As IList(Of String) = FormulaTracker.ExtractParameters(dynamicRangeReferencedFormula.Cell.Formula.ToString)
                    For Each parameter In parameters.Where(Function(c) c.Contains(":"))
                        For Each dynamicRangeFormula In FormulaTracker.GetDynamicRangeFormulasByWorksheetName(worksheet.Name)
                            ' The argument text is resolved as a range on this sheet, and only a
                            ' single-column argument such as "B2:B40" is adjusted; wider arguments
                            ' fall through to the branches below.
                            If worksheet(parameter).Columns.Count = 1 Then
                                ' If the passed in range is a whole column, then we don't need to do an 'intersect' as it will always intersect (they are the same).
                                Dim passedInRange = worksheet(parameter)
                                ' The dynamic range formula is read from its tracked current cell,
                                ' and its first extracted argument is taken as the address of the
                                ' range it now covers, so the tracker's CurrentRow and
                                ' CurrentColumn must be up to date.
                                Dim dynamicRangeActualRange = worksheet(FormulaTracker.ExtractParameters(worksheet.Cells(dynamicRangeFormula.CurrentRow, dynamicRangeFormula.CurrentColumn).Formula).First)
                                ' The dependent cell is found by its tracked position, not through
                                ' dynamicRangeReferencedFormula.Cell.
                                Dim dynamicFormulaCell = DirectCast(worksheet.Cells(trackedFormulaInfo.CurrentRow, trackedFormulaInfo.CurrentColumn), Excel.Range)
                                Dim intersectionButNotUsedForAdjustingFormula = worksheet.Application.Intersect(passedInRange, dynamicRangeActualRange)
                                ' N.B. the intersection is not actually used - since in this case passedInRange and dynamicRangeActualRange are the same thing
                                If intersectionButNotUsedForAdjustingFormula IsNot Nothing Then
                                    ' The old text and the matching argument are both passed so
                                    ' AdjustFormulaReference can locate that argument and swap in
                                    ' the dynamic range's address.
                                    Dim existingFormulaText = dynamicFormulaCell.Formula
                                    ' N.B. AdjustFormulaReference only adjusts the last reference it finds, so in multiple reference situations it adjusts the second reference (and ignores the first). In this case (which takes place in 2 of the 3 calling functions), the formula only contains 1 reference anyway.
                                    dynamicFormulaCell.Formula = FormulaTracker.AdjustFormulaReference(passedInRange, dynamicRangeActualRange, existingFormulaText, parameter)
                                End If
                            ElseIf parameter.Contains("#REF") Then
                            End If
                        Next
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Yields the first master-detail block formula name, or Nothing when AttributeUtilities
    ''' returns none.
    ''' </summary>
    Private Shared Function GetMasterDetailBlockFormulaForCurrentWorkbook() As Object
        Return AttributeUtilities.GetMasterDetailBlockFormulaNames().FirstOrDefault
    End Function

    ' A worksheet is considered to be an Evdavia Report Manager generated data sheet if it has a 
    ' 'RawData' named range and a 'RawDataCols' named range.
    Private Shared Function IsSheetEvdaviaReportManagerGeneratedDataSheet(worksheet As Excel.Worksheet) As Boolean
        ' Both names must exist in the sheet; RawData is checked first and a miss returns straight
        ' away.
        If Not ExcelUtilities.DoesNameExistInSheet("RawData", worksheet) Then
            Return False
        Else
            Return ExcelUtilities.DoesNameExistInSheet("RawDataCols", worksheet)
        End If
    End Function

    ''' <summary>
    ''' Scans every cell of UsedRange and returns on the first formula whose text contains the name
    ''' as a substring, so a longer function name that includes it also counts.
    ''' </summary>
    Private Shared Function DoesSheetHaveAnyMasterDetailBlockFormula(worksheet As Excel.Worksheet, masterDetailBlockFormulaName As String) As Boolean
        For Each cell In worksheet.UsedRange.Cells
            If cell.HasFormula AndAlso cell.Formula.ToString.Contains(masterDetailBlockFormulaName) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds a 1-based two-dimensional array: row 1 holds column names and rows 2 to N+1 hold
    ''' data. For 3 rows and 4 columns the bounds are (1 To 4, 1 To 4). A Nothing result set returns
    ''' Nothing, and any exception returns whatever was built so far, which may still be Nothing.
    ''' </summary>
    Friend Shared Function GetResultSetAsExcelDataArray(dataResultSet As IResultSet) As Object(,)
        Dim objData(,) As Object = Nothing
        Try
            If dataResultSet Is Nothing Then
                Return objData
            End If
            Dim intRowCount As Integer = 0
            ' Data starts at row 2 because row 1 is taken by the header.
            Dim intRow As Integer = 2
            intRowCount += dataResultSet.Rows.Count

            ' Lower bounds of {1, 1} give the same 1-based layout as the arrays Excel uses for
            ' range values.
            objData = DirectCast(Array.CreateInstance(GetType(Object), New Integer() {intRowCount + 1, dataResultSet.ColumnNames.Length}, New Integer() {1, 1}), Object(,))

            ' Column names
            For i As Integer = 0 To dataResultSet.ColumnNames.Length - 1
                objData(1, i + 1) = dataResultSet.ColumnNames(i)
            Next

            ' Rows
            For x As Long = 1 To dataResultSet.Rows.Count
                Dim resultRow = dataResultSet.Rows.Item(x - 1)
                ' Each row's values are copied in order into columns 1 to n of the current array
                ' row.
                For y As Integer = 0 To resultRow.Values.Length - 1
                    objData(intRow, y + 1) = resultRow.Values(y)
                Next
                intRow += 1
            Next

            ' record the string fields that are not formulas in the data that is being returned to write out.
            ' N.B. every formula MUST start with a "=" to be considered a formula.
            Dim colsWithFormulas As New List(Of Integer)

            ' An upper bound above 1 means at least one data row exists; with zero rows only the
            ' header is present and no column is marked.
            If objData.GetUpperBound(0) > 1 Then
                For colCount As Integer = 1 To dataResultSet.ColumnNames.Length
                    ' The type of a column is judged from the first data row alone. A column is
                    ' marked when its row-2 value is a String that does not start with "=". Every
                    ' later value in a marked column is then prefixed, whatever its own type.
                    If objData(2, colCount) IsNot Nothing AndAlso GetType(String) Is objData(2, colCount).GetType AndAlso Not objData(2, colCount).ToString.StartsWith("=") Then
                        colsWithFormulas.Add(colCount)
                    End If
                Next
            End If

            'Format all string items to start with ' to force the cell to be text
            For rowCount As Integer = 2 To objData.GetUpperBound(0)
                For Each col As Integer In colsWithFormulas
                    If objData(rowCount, col) IsNot Nothing Then
                        ' A leading apostrophe makes Excel keep the entry as text, so "00123"
                        ' stays as written instead of becoming the number 123.
                        objData(rowCount, col) = "'" & objData(rowCount, col)
                    End If
                Next
            Next
            Return objData
        Catch ex As Exception
            Return objData
        End Try
    End Function

    ''' <summary>
    ''' Does nothing while a reload is awaited. Otherwise it leaves cancel False so the close goes
    ''' ahead, and for a valid workbook it drops the memory store entry and hides the pane tied to
    ''' it.
    ''' </summary>
    Public Sub WorkbookBeforeClose(workbook As Excel.Workbook, ByRef cancel As Boolean)
        'Me will fire before save - excel will not fire before save if the workbook is being saved ad
        ' missing - so if this is the first time save - we need to do things in the
        ' WorkbookNewSheet code
        If mblnAwaitingReload Then

        Else
            cancel = False
            ' The store removed is the one held in CurrentWBMemStore; the workbook argument is
            ' only used to build the SDI pane key.
            If Not (workbook Is Nothing) AndAlso Not (_currwb Is Nothing) AndAlso CurrentWorkbookIsValidForSageExcelFunctions Then
                Try

                    If CurrentWBMemStore IsNot Nothing AndAlso mdictMemStores IsNot Nothing Then
                        If mdictMemStores.ContainsKey(CurrentWBMemStore.ID) Then
                            mdictMemStores.Remove(CurrentWBMemStore.ID)
                        End If
                    End If
                    If mblnExcelUsingSDI Then
                        Dim key As String = GetTaskPaneStoreKey(workbook)
                        If Not String.IsNullOrEmpty(key) AndAlso mdictTaskPanesForExcelSDIMode.ContainsKey(key) Then
                            ' Item1 is the CustomTaskPane half of the tuple built by
                            ' CreateTaskPane.
                            mdictTaskPanesForExcelSDIMode(key).Item1.Visible = False
                            mdictTaskPanesForExcelSDIMode.Remove(key)

                        End If
                    End If
                    ' A count of 1 means the closing workbook is the last one open, so the shared
                    ' MDI pane is hidden; while other workbooks stay open it remains visible.
                    If Not mblnExcelUsingSDI AndAlso Not _app Is Nothing AndAlso _app.Workbooks.Count = 1 AndAlso Not _ctp Is Nothing Then
                        _ctp.Visible = False
                    End If
                Catch ex As Exception

                    ' Errors are passed to HandleError rather than rethrown, so the close is not
                    ' interrupted.
                    HandleError(ex)
                End Try

            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any configured data model accepts the workbook, and False when there
    ''' are no configs.
    ''' </summary>
    Private Shared Function IsSageExcelFunctionsWorkbook(workbook) As Boolean
        If workbook Is Nothing Then
            Return False
        End If
        Dim blnValid As Boolean = False
        For Each rptConfig In mlstRDAConfigs
            Dim infoWorkbook = New ExcelFunctionsWorkbookInfo(workbook, rptConfig.DataModel)
            If infoWorkbook.IsValidForExcelFunctions Then
                blnValid = True
                Exit For
            End If
        Next
        Return blnValid
    End Function

    Private Shared Function IsBICoreWorkbook(workbook) As Boolean
        If workbook Is Nothing Then
            Return False
        End If
        Dim infoWorkbook = New BIWorkbookInfo(workbook)
        Return infoWorkbook.IsBIWorkbook()
    End Function

    ''' <summary>
    ''' Swaps "." in the version string for the locale's decimal separator before CLng parses it, so
    ''' "16.0" reads as "16,0" under a comma locale. CLng then rounds to a whole number, giving 16.
    ''' </summary>
    Private Shared Function GetExcelVersion(app As Excel.Application) As Int64
        Dim decimalChar = app.International(Excel.XlApplicationInternational.xlDecimalSeparator)
        Dim strVersion = app.Version.ToString.Replace(".", decimalChar)
        Return CLng(strVersion)
    End Function


    ''' <summary>
    ''' Returns the pane and its hosted control as a tuple. With no window the pane goes to Excel's
    ''' default window (MDI); otherwise it is tied to the given window (SDI). Nothing is returned
    ''' only when creation fails on version 11 or lower; other failures are rethrown.
    ''' </summary>
    Private Shared Function CreateTaskPane(Optional forWindow As Object = Nothing) As Tuple(Of CustomTaskPane, IntelligenceTaskPaneWinPhoneStyle)
        Dim ctp As ExcelDna.Integration.CustomUI.CustomTaskPane

        Try
            If forWindow Is Nothing Then
                ctp = CustomTaskPaneFactory.CreateCustomTaskPane(GetType(Windows.Forms.Panel), " ")
            Else
                ctp = CustomTaskPaneFactory.CreateCustomTaskPane(GetType(Windows.Forms.Panel), " ", forWindow)
            End If
        Catch ex As Exception
            If GetExcelVersion(_app) <= 11 Then  ' 11 represents Excel 2003, we do not support Excel 2003
                Return Nothing
            Else
                Throw ex
            End If
        End Try

        Dim pnl As Windows.Forms.Panel = DirectCast(ctp.ContentControl, Windows.Forms.Panel)
        pnl.Anchor = (Windows.Forms.AnchorStyles.Top Or Windows.Forms.AnchorStyles.Left Or Windows.Forms.AnchorStyles.Bottom Or Windows.Forms.AnchorStyles.Right)

        Dim itp As New IntelligenceTaskPaneWinPhoneStyle


        ' The pane is 7 pixels wider than the control, the panel matches the pane's width, and the
        ' panel height is the pane's minus 25.
        ctp.Width = itp.Width + 7
        pnl.Width = ctp.Width
        ' TFS25318 - the pnl.Height should be fixed as the "winphone" ITP is rotated, not taller.
        pnl.Height = ctp.Height - 25


        pnl.BackColor = Color.White
        ' Every handler is Shared and acts on _ctp and _itp rather than on the pane being built
        ' here.
        AddHandler itp.intelliFinTaskPane.CompanyChanged, AddressOf tp_CompanyChange
        AddHandler itp.intelliFinTaskPane.ReportTreesChanged, AddressOf tp_ReportingTreesChanged
        AddHandler itp.intelliFinTaskPane.ViewChanged, AddressOf tp_ViewChanged
        AddHandler itp.intelliFinTaskPane.ReportingTreeSizeChanged, AddressOf tp_ReportingTreeSizeChanged
        AddHandler itp.intelliFinTaskPane.BeforeSetHeightNeededForGoodViewing, AddressOf tp_BeforeSetHeightNeededForGoodViewing
        AddHandler itp.AfterSetHeightNeededForGoodViewing, AddressOf tp_AfterSetHeightNeededForGoodViewing
        AddHandler itp.ErrorOccurred, AddressOf tp_ErrorOccurred
        AddHandler itp.intelliFinTaskPane.ErrorOccurred, AddressOf tp_ErrorOccurred
        AddHandler itp.intelliBudTaskPane.ErrorOccurred, AddressOf tp_ErrorOccurred
        AddHandler itp.intelliBudgetingTaskPane.ErrorOccurred, AddressOf tp_ErrorOccurred
        AddHandler itp.intelliFinTaskPane.DynamicRanges.ErrorOccurred, AddressOf tp_ErrorOccurred


        ' AutoScroll lets the panel scroll when the control is taller than the pane, and
        ' SizeChanged resizes the control to follow the panel.
        pnl.Controls.Add(itp)
        itp.Left = 0
        pnl.AutoScroll = True
        AddHandler pnl.SizeChanged, AddressOf pnl_SizeChanged

        itp.intelliFinTaskPane.Initialise()
        itp.intelliBudTaskPane.Initialise()

        ' Buttons start disabled after both sub-panes are initialised.
        itp.MarkButtonsEnabled(False)
        itp.Refresh()
        ctp.DockPosition = MsoCTPDockPosition.msoCTPDockPositionRight

        Return New Tuple(Of CustomTaskPane, IntelligenceTaskPaneWinPhoneStyle)(ctp, itp)
    End Function


    ''' <summary>
    ''' Creates the shared pane only once. If CreateTaskPane returns Nothing, both fields stay
    ''' Nothing and a later call tries again.
    ''' </summary>
    Public Sub SetupTaskPaneForExcelMDIMode()
        If _ctp Is Nothing Then
            Dim tpDetails = CreateTaskPane()
            If tpDetails IsNot Nothing Then
                _ctp = tpDetails.Item1
                _itp = tpDetails.Item2
            End If
        End If
    End Sub


    ''' <summary>
    ''' Paired with tp_AfterSetHeightNeededForGoodViewing: the scroll position saved in the shared
    ''' field here is restored there once the height has changed.
    ''' </summary>
    Private Shared Sub tp_BeforeSetHeightNeededForGoodViewing()
        If _ctp IsNot Nothing Then
            mBeforeGoodViewingHeightAutoScrollPos = DirectCast(_ctp.ContentControl, Windows.Forms.Panel).AutoScrollPosition
        End If
    End Sub

    Private Shared Sub tp_AfterSetHeightNeededForGoodViewing()
        If _ctp IsNot Nothing Then
            DirectCast(_ctp.ContentControl, Windows.Forms.Panel).AutoScrollPosition = mBeforeGoodViewingHeightAutoScrollPos
        End If
    End Sub

    ''' <summary>
    ''' Reuses the panel resize logic so the control is laid out again after the reporting tree
    ''' changes size.
    ''' </summary>
    Private Shared Sub tp_ReportingTreeSizeChanged()
        If _ctp IsNot Nothing Then
            pnl_SizeChanged(DirectCast(_ctp.ContentControl, Windows.Forms.Panel), New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Narrows the control by 20 pixels while the vertical scrollbar shows, so it fits beside the
    ''' bar; a 300-pixel panel gives a 280-pixel control. The full panel size is then passed to the
    ''' control.
    ''' </summary>
    Private Shared Sub pnl_SizeChanged(sender As Object, e As EventArgs)
        Dim pnl As Windows.Forms.Panel = DirectCast(sender, Windows.Forms.Panel)
        If _itp IsNot Nothing Then
            If pnl.VerticalScroll.Visible Then
                _itp.Width = pnl.Width - 20
            Else
                _itp.Width = pnl.Width
            End If

            _itp.HandleContainerSize(pnl.Size)
        End If

    End Sub

    Private Sub scrollBarTimer_Tick(sender As Object, e As System.EventArgs)
    End Sub

    Private Shared Sub tp_ErrorOccurred(ex As Exception)
        HandleError(ex)
    End Sub

    ''' <summary>
    ''' A view change scrolls the panel back to the top-left.
    ''' </summary>
    Private Shared Sub tp_ViewChanged()
        If _ctp IsNot Nothing Then
            DirectCast(_ctp.ContentControl, Windows.Forms.Panel).AutoScrollPosition = New Point(0, 0)
        End If
    End Sub

    Private Shared Sub tp_CompanyChange(ByVal sender As Object, ByVal e As EventArgs)
        RefreshIntelligenceTaskPaneForSelectedCompany()
    End Sub

    ''' <summary>
    ''' Caches are cleared only when there is a current workbook that is valid and has a memory
    ''' store.
    ''' </summary>
    Private Shared Sub tp_ReportingTreesChanged()
        If CurrentWorkbook IsNot Nothing AndAlso CurrentWorkbookIsValidForSageExcelFunctions AndAlso CurrentWBMemStore IsNot Nothing Then
            CurrentWBMemStore.ClearReportingTreesCache()
            ReportingTreeUnitMatcher.ClearCaches()
        End If
    End Sub

    ''' <summary>
    ''' Refills both function and list drag data for the newly selected company.
    ''' </summary>
    Private Shared Sub RefreshIntelligenceTaskPaneForSelectedCompany()
        SetFunctionsDragData()
        SetListsDragData()
    End Sub

    Private Shared Sub RefreshIntelligenceBudgetingTaskPane()
        SetBudgetingFunctionsDragData()
        SetBudgetingListsDragData()

    End Sub

    ''' <summary>
    ''' Requires CurrentWBMemStore and _itp to be set. Each configured formula has the
    ''' selected-company placeholder replaced and is stored at the matching row index.
    ''' </summary>
    Private Shared Sub SetFunctionsDragData()
        Dim config = CurrentWBMemStore.Config
        For functionNumber As Integer = 0 To config.FunctionListItems.Length - 1
            ' Replace any variables if the functions depend on variables
            _itp.intelliFinTaskPane.SetFunctionsRowDragData(functionNumber, config.FunctionListItems(functionNumber).ExcelFormula.Replace("$UIVALUE(SELECTEDCOMPANY)", _itp.intelliFinTaskPane.SelectedCompany))
        Next
    End Sub

    Private Shared Sub SetBudgetingFunctionsDragData()
        Dim config = CurrentWBMemStore.Config
        For functionNumber As Integer = 0 To config.BudgetingFunctionListItems.Length - 1
            ' Replace any variables if the functions depend on variables
            _itp.intelliBudTaskPane.SetFunctionsRowDragData(functionNumber, config.BudgetingFunctionListItems(functionNumber).ExcelFormula.Replace("$UIVALUE(SELECTEDCOMPANY)", _itp.intelliBudTaskPane.SelectedCompany))
        Next
    End Sub

    ''' <summary>
    ''' Only the selected-company placeholder is recognised; any other name comes back unchanged.
    ''' </summary>
    Private Shared Function GetVariableValue(ByVal variableName As String) As String
        If variableName = "$UIVALUE(SELECTEDCOMPANY)" Then
            Return _itp.intelliFinTaskPane.SelectedCompany
        Else
            Return variableName
        End If
    End Function

    ''' <summary>
    ''' Keys and values are parallel arrays, so the entry at each index in one matches the same
    ''' index in the other.
    ''' </summary>
    Private Shared Function GetUIVariables() As KeyValuePair(Of String(), String())
        Dim keys As String() = {"$UIVALUE(SELECTEDCOMPANY)"}
        Dim values As String() = {_itp.intelliFinTaskPane.SelectedCompany}
        Return New KeyValuePair(Of String(), String())(keys, values)
    End Function

End Class
