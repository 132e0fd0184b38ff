Imports ExcelDna.Integration
Imports Microsoft.Office.Interop

Partial Public Class ThisAddIn

    ' Unlike the missing-accounts sheet, this name does not depend on the language.
    Private Const NEW_ACCOUNTS_SHEETNAME As String = "New Accounts"

    ''' <summary>
    ''' Called by Excel-DNA as the add-in loads: takes the Excel application, loads the reporting
    ''' assemblies with their configurations (registering their worksheet functions), sets up the
    ''' language and the menus, starts the pipe server for the report designer and joins Excel's
    ''' workbook, sheet and window events. An already open workbook is activated at once.
    ''' </summary>
    Public Sub AutoOpen() Implements IExcelAddIn.AutoOpen
        _app = CType(ExcelDnaUtil.Application, Excel.Application)
        InitialiseTrace()
        SetupLanguageMap()
        SetDefaultLanguage()
        SetupReloadInfoTempFilePath()
        LoadReportingAssembliesAndTheirConfigurations()

        AddHandler _app.WorkbookOpen, AddressOf WorkbookOpened
        AddHandler _app.WorkbookActivate, Sub(wb As Excel.Workbook) WorkbookActivated(wb)
        AddHandler _app.WorkbookAfterSave, AddressOf WorkbookSaved
        AddHandler _app.WorkbookBeforeClose, AddressOf WorkbookBeforeClose
        AddHandler _app.SheetActivate, Sub(sh As Object) If TypeOf sh Is Excel.Worksheet Then SheetActivated(CType(sh, Excel.Worksheet))
        AddHandler _app.SheetSelectionChange, AddressOf SheetSelectionChanged
        AddHandler _app.SheetCalculate, Sub(sh As Object) If TypeOf sh Is Excel.Worksheet Then SheetCalculated(CType(sh, Excel.Worksheet))
        AddHandler _app.WindowResize, AddressOf ExcelWindowResize
        AddHandler _scrollBarTimer.Tick, AddressOf scrollBarTimer_Tick

        AddShowTaskPaneMenu()
        SetupTaskPaneForExcelMDIMode()
        MemoryMonitor.Initialise()
        IPCServer.EnsureServerStarted()

        If _app.ActiveWorkbook IsNot Nothing Then WorkbookOpened(_app.ActiveWorkbook)
    End Sub

    ''' <summary>
    ''' Keeps the active sheet as the current sheet.
    ''' </summary>
    Private Shared Sub SheetActivated(ByVal sheet As Excel.Worksheet)
        _currsheet = sheet
        mblnIsTheFirstSheetActivateEventHandled = True
    End Sub

    Private Shared ReadOnly Property ThisWorkbook As Excel.Workbook
        Get
            Return _app.ActiveWorkbook
        End Get
    End Property

    ''' <summary>
    ''' While a reload is pending, a workbook window activation loads the workbook the report
    ''' manager asked for.
    ''' </summary>
    Private Shared Sub MaybeReportManager(ByVal workbook As Excel.Workbook)
        If workbook IsNot Nothing Then TriggerLoadForAnyAwaitingMultiConfigWorkbook()
    End Sub

#Region "Missing and new accounts"
    Friend Shared Sub DetermineAccountsUsedInFormulasInCurrentWorksheet()
        DetermineAccountsUsedInFormulas(New List(Of Excel.Worksheet) From {CType(_app.ActiveSheet, Excel.Worksheet)})
    End Sub

    Friend Shared Sub DetermineAccountsUsedInFormulasInWorkBook()
        DetermineAccountsUsedInFormulas(CurrentWorkbook.Worksheets.Cast(Of Excel.Worksheet).ToList())
    End Sub

    ' The fetcher reports each sheet's accounts that no formula uses; the missing-accounts sheet
    ' is cleared first.
    Private Shared Sub DetermineAccountsUsedInFormulas(ByVal sheets As List(Of Excel.Worksheet))
        ClearMissingAccountsSheetIfExists()
        mOroginalInteractiveStateBeforeMissingAccountsFeatureStarted = _app.Interactive
        Dim fetcher As New MissingAccountsFetcher(CurrentWBMemStore.Accounts, sheets, AddressOf ProcessSheetMissingAccounts,
                                                  Sub(infos) _app.Interactive = mOroginalInteractiveStateBeforeMissingAccountsFeatureStarted)
        fetcher.Start()
    End Sub

    Friend Shared Sub AddNewAccountsInCurrentWorksheet()
        ClearNewAccountsSheetIfExists()
        Call New NewAccountAdder().AddNewAccounts(CType(_app.ActiveSheet, Excel.Worksheet))
    End Sub

    Friend Shared Sub AddNewAccountsInCurrentWorkBook()
        ClearNewAccountsSheetIfExists()
        For Each sheet As Excel.Worksheet In CurrentWorkbook.Worksheets
            Call New NewAccountAdder().AddNewAccounts(sheet)
        Next
    End Sub

    Friend Shared Sub RemoveZeroValueAccountsInCurrentWorksheet()
        Call New NewAccountAdder().ExcludeZeroAccounts(CType(_app.ActiveSheet, Excel.Worksheet))
    End Sub

    Friend Shared Sub RemoveZeroValueAccountsInCurrentWorbook()
        For Each sheet As Excel.Worksheet In CurrentWorkbook.Worksheets
            Call New NewAccountAdder().ExcludeZeroAccounts(sheet)
        Next
    End Sub

    Friend Shared Sub UpdateFormulasDependentOnDynamicRangesInCurrentWorksheet()
        UpdateFormulasDependentOnDynamicRangesInWorksheets(New List(Of Excel.Worksheet) From {CType(_app.ActiveSheet, Excel.Worksheet)})
    End Sub
#End Region
End Class
