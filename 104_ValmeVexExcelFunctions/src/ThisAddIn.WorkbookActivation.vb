' Keeps the add-in's state in line with whichever Excel workbook is in focus, by handling workbook
' open, activate, save and right-click events. On activation it finds the RDAConfiguration that
' matches the workbook and, when that configuration is deferred and differs from the active one,
' asks an external process over IPC to reload the add-in and stops. Otherwise it sets the current
' workbook, its memory store, language strings, task pane and drilldown menus. Per-configuration
' data sits in parallel lists that share the index of the configuration in mlstRDAConfigs, so the
' getters look up that index and read the matching entry. Shared fields such as _currwb, _itp,
' _ctp and the activation flags persist between events, and WorkbookActivated uses mobjLock to
' block re-entry.
Option Explicit On

Imports System.Threading
Imports ValmeVex.Diagnostics
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.UI
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports System.Reflection
Imports System.IO
Imports System.Xml.Serialization
Imports ExcelDna.Integration


''' -----------------------------------------------------------------------------
''' <summary>
''' ThisAddIn - the first bit of code that excel hits when the add-in is first added to Excel.
''' </summary>
''' -----------------------------------------------------------------------------
Partial Public Class ThisAddIn
    Implements ExcelDna.Integration.IExcelAddIn

    ''' <summary>
    ''' Removed together with DRILLDOWN_MENU_ID just before AddDrillDownMenuIfNotExists, so a menu
    ''' registered under this ID does not stay next to the newly added one.
    ''' </summary>
    Private Const DRILLDOWN_MENU_ID_1_2 As String = "b7a5bbf9-5eb0-4e9d-b770-7b3db7106048"

    'RDA private variables


#Region "ENABLED CODE"

#End Region

#Region "SDI MODE TASK PANE SUPPORT"
    ''' <summary>
    ''' Starts from the active window and, when its caption is not the workbook name, briefly
    ''' switches Interactive on and reads ActiveWindow again. Returns Nothing when Excel has no
    ''' active window.
    ''' </summary>
    Private Shared Function GetWindowForWorkbookForExcelSDIMode(workbook As Excel.Workbook) As Object
        Dim wnd As Object = _app.ActiveWindow
        If (_app.ActiveWindow IsNot Nothing AndAlso _app.ActiveWindow.Caption <> workbook.Name) Then
            Dim blnInteractivePrevious As Boolean
            blnInteractivePrevious = _app.Interactive
            ' The earlier Interactive value is restored straight after, so a caller running
            ' non-interactively, for example during automated report generation, stays
            ' non-interactive.
            _app.Interactive = True
            wnd = _app.ActiveWindow
            _app.Interactive = blnInteractivePrevious
        End If
        Return wnd
    End Function

    ''' <summary>
    ''' In SDI mode each workbook window gets its own task pane. The cached pair for the workbook is
    ''' reused, or one is created on the workbook's window and cached, and then it becomes the
    ''' current _ctp/_itp pair. Outside SDI mode, or when no window is found, _ctp and _itp keep
    ''' their previous values.
    ''' </summary>
    Private Shared Sub SetTaskPaneForCurrentWorkbookForExcelSDIMode(workbook As Excel.Workbook)
        If (mblnExcelUsingSDI) Then
            Dim tup As Tuple(Of ExcelDna.Integration.CustomUI.CustomTaskPane, IntelligenceTaskPaneWinPhoneStyle) = GetTaskpaneForCurrentWorkbookForExcelSDIMode(workbook)
            If (tup Is Nothing) Then
                Dim wnd As Object = GetWindowForWorkbookForExcelSDIMode(workbook)
                If (wnd IsNot Nothing) Then
                    tup = CreateTaskPane(wnd)
                    ' Reached only after the lookup found no pane for this workbook.
                    ' Dictionary.Add throws if the key is already present.
                    mdictTaskPanesForExcelSDIMode.Add(GetTaskPaneStoreKey(workbook), tup)
                End If
            End If
            If (tup IsNot Nothing) Then
                _ctp = tup.Item1
                _itp = tup.Item2
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Never cancels Excel's context menu. For workbooks that are valid for the add-in it only
    ''' hides the legacy BI drilldown item, if that item exists.
    ''' </summary>
    Public Shared Sub Sheet_BeforeRightClick(ByVal range As Excel.Range, ByRef Cancel As Boolean)
        Cancel = False
        If CurrentWorkbookIsValidForSageExcelFunctions Then
            SetLegacyBIDrillDownMenuVisibilityIfExists(False)
        End If
    End Sub

    ''' <summary>
    ''' Updates every pane cached for SDI windows and also the current pane, which can itself be one
    ''' of the cached panes.
    ''' </summary>
    Public Shared Sub doButtonEnabling(ByVal enable As Boolean)
        For Each tup As Tuple(Of ExcelDna.Integration.CustomUI.CustomTaskPane, IntelligenceTaskPaneWinPhoneStyle) In mdictTaskPanesForExcelSDIMode.Values
            If tup.Item2 IsNot Nothing Then
                tup.Item2.MarkButtonsEnabled(enable)
            End If
        Next
        If (_itp IsNot Nothing) Then
            _itp.MarkButtonsEnabled(enable)
        End If
    End Sub

    Public Shared Sub WorkbookOpened(ByVal workbook As Excel.Workbook)
        doButtonEnabling(False)  ' Disable 'refresh' functionality as soon as the workbook is opened
        ' Chart sheets are skipped because only a Worksheet is passed on. Sheet activation runs
        ' before workbook activation, so sheet-level state is in place first.
        If (workbook IsNot Nothing AndAlso TypeOf workbook.ActiveSheet Is Excel.Worksheet) Then
            SheetActivated(CType(workbook.ActiveSheet, Excel.Worksheet))
        End If
        WorkbookActivated(workbook)
    End Sub

    Public Shared Sub RefreshAndResync()
    End Sub

    ''' <summary>
    ''' Returns the first configuration, in list order, for which the workbook has sheet data for
    ''' every data model table. When several match, list order decides. Returns Nothing when none
    ''' match or the list is empty.
    ''' </summary>
    Private Shared Function GetRDAConfigurationForWorkbook(ByVal workbook As Object) As RDAConfiguration

        For Each lookforconfiginstance As RDAConfiguration In mlstRDAConfigs
            Dim lookforconfignameexcelfunctionsworkbook As New ExcelFunctionsWorkbookInfo(workbook, lookforconfiginstance.DataModel)

            If lookforconfignameexcelfunctionsworkbook.HasSheetDataForAllDataModelTables Then
                Return lookforconfiginstance
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The name is upper-cased before the lookup, so "abc" and "ABC" find the same entry, provided
    ''' the dictionary keys are stored in capitals. A null, empty or unknown name returns Nothing.
    ''' </summary>
    Friend Shared Function GetRDAConfigurationForRDAFunctionName(ByVal functionName As String) As RDAConfiguration

        Dim config As RDAConfiguration = Nothing

        Dim conditionEvaluates As Boolean = Not String.IsNullOrEmpty(functionName)
        If conditionEvaluates Then

            Dim functionNameInCaps As String = functionName.ToUpper
            mdictRDAFunctionToConfigLookup.TryGetValue(functionNameInCaps, config)

        End If

        Return config

    End Function

    ''' <summary>
    ''' Returns an empty string when the current workbook is not valid for functions. Otherwise it
    ''' relies on CurrentWBMemStore.Config being one of the instances in mlstRDAConfigs, because its
    ''' index is used to read the parallel path list.
    ''' </summary>
    Friend Shared Function GetCurrentRDAConfigFilePath() As String
        If Not _currwbisvalidforfunctions Then Return ""
        Dim configInstanceIndex As Integer = mlstRDAConfigs.IndexOf(CurrentWBMemStore.Config)
        Return mlstRDAConfigFilePaths(configInstanceIndex)
    End Function

    ''' <summary>
    ''' Same index lookup as above, reading the reporting tree configuration type. Returns Nothing
    ''' for workbooks that are not valid for functions.
    ''' </summary>
    Friend Shared Function GetCurrentRDAReportingTreeConfigType() As Type

        If Not _currwbisvalidforfunctions Then Return Nothing
        Dim configInstanceIndex As Integer = mlstRDAConfigs.IndexOf(CurrentWBMemStore.Config)
        Return mlstRDAConfigReportingTreeConfigurationClasses(configInstanceIndex)

    End Function

    ''' <summary>
    ''' Same index lookup, reading the missing accounts configuration type, which
    ''' GetMissingAccountsConfiguration later instantiates.
    ''' </summary>
    Friend Shared Function GetCurrentRDAMissingAccountsConfigType() As Type

        If Not _currwbisvalidforfunctions Then Return Nothing
        Dim configInstanceIndex As Integer = mlstRDAConfigs.IndexOf(CurrentWBMemStore.Config)
        Return mlstMissingAccountsConfigurationClasses(configInstanceIndex)

    End Function

    ''' <summary>
    ''' Same index lookup, reading the new accounts configuration type.
    ''' </summary>
    Friend Shared Function GetCurrentRDANewAccountsConfigType() As Type

        If Not _currwbisvalidforfunctions Then Return Nothing
        Dim configInstanceIndex As Integer = mlstRDAConfigs.IndexOf(CurrentWBMemStore.Config)
        Return mlstNewAccountsConfigurationClasses(configInstanceIndex)

    End Function

    ''' <summary>
    ''' Returns a new empty list for workbooks that are not valid for functions, so callers can
    ''' always read Count. Otherwise it returns the list stored for the configuration at the same
    ''' index.
    ''' </summary>
    Friend Shared Function GetCurrentRDANewAccountsFormulas() As List(Of String)

        Dim retval As New List(Of String)
        If Not _currwbisvalidforfunctions Then Return retval

        Dim configInstanceIndex As Integer = mlstRDAConfigs.IndexOf(CurrentWBMemStore.Config)
        retval = mlstNewAccountsFormulasPerConfig(configInstanceIndex)
        Return retval

    End Function

    ''' <summary>
    ''' False for workbooks that are not valid for functions, because the getter then returns an
    ''' empty list.
    ''' </summary>
    Friend Shared Function DoesConfigForCurrentWorkbookSupportNewAccountsFormulas() As Boolean
        Return GetCurrentRDANewAccountsFormulas.Count > 0
    End Function

    ''' <summary>
    ''' Has no validity guard, so CurrentWBMemStore and its Config must already be set.
    ''' </summary>
    Friend Shared Function IsMissingAccountsEnabled() As Boolean
        Return CurrentWBMemStore.Config.MissingAccounts.Show
    End Function

    ''' <summary>
    ''' Works like DoesConfigForCurrentWorkbookSupportNewAccountsFormulas but skips the validity
    ''' check, so it needs CurrentWBMemStore.Config to be in mlstRDAConfigs.
    ''' </summary>
    Friend Shared Function IsDynamicAccountsEnabled() As Boolean
        Dim configInstanceIndex As Integer = mlstRDAConfigs.IndexOf(CurrentWBMemStore.Config)
        Return mlstNewAccountsFormulasPerConfig(configInstanceIndex).Any
    End Function

    ''' <summary>
    ''' Returns the calling thread at the moment of the call, not a stored reference.
    ''' </summary>
    Friend Shared Function GetRunningThread() As Thread
        Return Thread.CurrentThread
    End Function

    ''' <summary>
    ''' True only when Excel is non-interactive and the workbook lacks the defined name ENG_BI_LBI.
    ''' In interactive mode it always returns False.
    ''' </summary>
    Private Shared Function HasWorkbookMostLikelyJustBeenGeneratedByReportManagerFromReportTemplate(workbook As Excel.Workbook) As Boolean

        'The below needs to happen when Excel is not in interactive mode. This will happen when a user generates a report from the report manager.
        If _app.Interactive = False Then

            'ENG_BI_LBI exists in both the Entity and Entity Template files of a default installation.
            'So if it does not exist in the workbook, the workbook has most likely been generated by the Report Manager.

            If ExcelUtilities.DoesNameExistInWorkbook("ENG_BI_LBI", workbook) = False Then
                Return True
            Else
                Return False
            End If

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Central activation handler. After the re-entry guard, several checks can end the call early:
    ''' no workbook, a reload already requested, not the active workbook, or another workbook under
    ''' report-generation tracking. It then matches a configuration and may request a reload;
    ''' otherwise it follows one of two branches, one for workbooks without add-in functions and one
    ''' for valid workbooks. forceLoadIfNotAutomaticDataLoadFlagSet bypasses the AutoLoadData gate
    ''' so the data loads anyway.
    ''' </summary>
    Public Shared Sub WorkbookActivated(ByVal workbook As Excel.Workbook, Optional ByVal forceLoadIfNotAutomaticDataLoadFlagSet As Boolean = False)

        ' Calls made while an activation is in progress, such as events from workbooks opened
        ' during it, return at once. This exit sits before the Try, so it does not clear the flag
        ' owned by the running call.
        SyncLock mobjLock
            If mblnWorkbookActivating Then
                Exit Sub
            End If
            mblnWorkbookActivating = True
        End SyncLock

        Try

            SyncLock mobjLock
                mblnWorkbookActivating = True
            End SyncLock

            ' Exit Sub inside the Try still runs the Finally below, so the guard flag is always
            ' reset.
            If (workbook Is Nothing) Then
                Exit Sub
            End If

            ' Once a reload has been requested, every later activation in this instance is
            ' ignored.
            If mblnAwaitingReload Then
                Exit Sub
            End If

            ' Events for workbooks that are not the active one are ignored.
            If workbook.Name <> _app.ActiveWorkbook.Name Then
                Exit Sub
            End If

            ' In MDI mode an interactive session drops report-generation tracking before the
            ' filter below. In SDI mode it is dropped after the filter, so the current call is
            ' still filtered and later calls are not.
            If (Not mblnExcelUsingSDI) AndAlso _app.Interactive Then

                mblnOnceOffTrackingReportManagerGeneratingWorkbook = False
                mstrOnceOffTrackingReportManagerGeneratingWorkbookName = ""

            End If


            'Check if we are tracking a workbook being generated by Report Manager
            If (mblnOnceOffTrackingReportManagerGeneratingWorkbook = True) Then

                'A report is being generated by the report manager. If it is not this workbook, ignore it.
                If (workbook.Name <> mstrOnceOffTrackingReportManagerGeneratingWorkbookName) Then
                    Exit Sub
                End If

            End If

            ' SDI counterpart of the reset above, placed after the tracking filter.
            If (mblnExcelUsingSDI) AndAlso _app.Interactive Then

                mblnOnceOffTrackingReportManagerGeneratingWorkbook = False
                mstrOnceOffTrackingReportManagerGeneratingWorkbookName = ""

            End If


            ' The old Show Task Pane UI is removed only once per session.
            If Not mblnOldShowTaskPaneUIRemoved Then
                RemoveShowTaskPaneMenu()
                mblnOldShowTaskPaneUIRemoved = True
            End If

            Try

                mblnHandledWorkbookActivate = True

                ' Set on every activation that gets this far, before any of the exits below.
                FinancialReportingBase.WriteDelayed = True


                'Multithreading race condition - children open workbooks while _currwb is already set to this workbook
                If _currwb Is workbook Then Exit Sub

                ' Decides whether this workbook belongs to a configuration other than the one
                ' currently loaded.
                Dim configForWorkbookBeingActivated As RDAConfiguration
                configForWorkbookBeingActivated = GetRDAConfigurationForWorkbook(workbook)

                If configForWorkbookBeingActivated IsNot Nothing Then

                    'check here if the config's reload is deferred
                    'if yes - check if it's different from the active config
                    'if yes - write the reloadinfo file and ask the bridge to reload the add-in with that config

                    Dim blnDifferentConfig As Boolean = False
                    ' The configuration name comes from mlstRDAConfigNames at the same index as
                    ' the configuration.
                    Dim configInstanceIndex As Integer = mlstRDAConfigs.IndexOf(configForWorkbookBeingActivated)
                    Dim configName As String = mlstRDAConfigNames(configInstanceIndex)

                    ' A reload is needed only when the configuration is in the deferred set and is
                    ' not the active one. For example, if the workbook matches a deferred
                    ' configuration "B" while "A" is active, a reload is requested. If "B" were
                    ' not deferred, activation would carry on in this instance.
                    If mhstDeferLoadConfigs.Contains(configName) Then
                        If mstrRDAMultiVersionConfig_ActiveConfig <> configName Then
                            blnDifferentConfig = True
                        End If
                    End If

                    'If the workbook activated is currently being generated by the Report Manager, there is no
                    'need to send a message to the RDA Excel Bridge that changes to a different RDA config.
                    If (blnDifferentConfig) AndAlso (Not HasWorkbookMostLikelyJustBeenGeneratedByReportManagerFromReportTemplate(workbook)) Then

                        ' The reload info file holds the configuration name and the workbook name
                        ' on two lines. The call then exits before _currwb is set, leaving this
                        ' workbook for the reloaded add-in.
                        TryCreateFile(mstrReloadInfoTempFilePath, configName & vbNewLine & workbook.Name)
                        mblnAwaitingReload = True

                        Dim objRDIPCClient As New Global.ValmeVex.ExcelFunctions.RDAtoRDBridge.RDIPCClient()
                        objRDIPCClient.ReloadRDAAddIn(configName)

                        Exit Sub

                    End If

                End If

                SetDefaultLanguage() 'set the default language
                ' _currwb is only set once no reload is needed.
                _currwb = workbook
                ' If _app was not set earlier, it is taken from the workbook's Application object.
                If (_app Is Nothing) Then
                    _app = _currwb.Application
                End If

                'only setup task pane support (that uses Excel's window interface) in SDI mode after 
                'Excel's Application object (_app) is created
                If mblnExcelUsingSDI Then
                    SetTaskPaneForCurrentWorkbookForExcelSDIMode(workbook)
                End If

                ' The Excel version is read once per session.
                If (Not mblnShowTaskPaneMenuDone) Then
                    GetExcelVersion(_app)
                    mblnShowTaskPaneMenuDone = True
                End If

                ' Must run before the Config checks below, which read CurrentWBMemStore.
                SetCurrentWBMemStore(workbook)

                'Temp override code.
                If (CurrentWBMemStore IsNot Nothing AndAlso
                    CurrentWBMemStore.Config IsNot Nothing AndAlso
                    CurrentWBMemStore.Config.FinancialEngine IsNot Nothing) Then
                    ' Falls back to a new FinancialEngineConfig, so _currwbFinancialEngineConfig
                    ' is never Nothing after this step.
                    _currwbFinancialEngineConfig = CurrentWBMemStore.Config.FinancialEngine
                Else
                    _currwbFinancialEngineConfig = New FinancialEngineConfig
                End If

                ' The budgeting module is disabled on every activation, before the branch.
                _itp.DisableBudgetingModule()

                ' Branch for workbooks without add-in functions: the cached config path and types
                ' are cleared, and menus and panes are reset.
                If Not IsSageExcelFunctionsWorkbook(workbook) Then

                    ' SyncLock throws on Nothing, so the lock is taken only when the field holds a
                    ' value. Otherwise the field is assigned directly. The same pattern repeats
                    ' for each cached field below.
                    If _currwbrdaconfigfilepath IsNot Nothing Then
                        SyncLock _currwbrdaconfigfilepath
                            _currwbrdaconfigfilepath = ""
                        End SyncLock
                    Else
                        _currwbrdaconfigfilepath = ""
                    End If

                    If _currwbrdareportingtreeconfigtype IsNot Nothing Then
                        SyncLock _currwbrdareportingtreeconfigtype
                            _currwbrdareportingtreeconfigtype = Nothing
                        End SyncLock
                    Else
                        _currwbrdareportingtreeconfigtype = Nothing
                    End If

                    If _currwbrdamissingaccountsconfigtype IsNot Nothing Then
                        SyncLock _currwbrdamissingaccountsconfigtype
                            _currwbrdamissingaccountsconfigtype = Nothing
                        End SyncLock
                    Else
                        _currwbrdamissingaccountsconfigtype = Nothing
                    End If

                    If _currwbrdanewaccountsconfigtype IsNot Nothing Then
                        SyncLock _currwbrdanewaccountsconfigtype
                            _currwbrdanewaccountsconfigtype = Nothing
                        End SyncLock
                    Else
                        _currwbrdanewaccountsconfigtype = Nothing
                    End If

                    ' With this flag False, the configuration getters above return empty values.
                    _currwbisvalidforfunctions = False

                    'Remove any custom CoreBI Excel Drilldown menu added to a cell without a function
                    '(e.g. R and C row and column captions in CoreBI workbooks)
                    RemoveDrillDownMenuIfExists(DRILLDOWN_MENU_ID)

                    If IsRDA1ShowTaskPaneThere() Then
                        'RDA 1.x had a Show Task Pane menu item. If present show it and hide ours.
                        SetRDA1ShowTaskPaneMenuVisibilityIfItIsThere(True)
                        SetMyShowTaskPaneMenuVisibilityIfItIsThere(False)
                    End If

                    If IsBICoreWorkbook(workbook) Then
                        SetLegacyBIDrillDownMenuVisibilityIfExists(True)
                    End If

                    ' Panes are reinitialised and hidden, so no data from a previous workbook
                    ' stays visible.
                    If Not _ctp Is Nothing Then
                        _itp.intelliFinTaskPane.Initialise()
                        _itp.intelliBudTaskPane.Initialise()
                        _ctp.Visible = False
                    End If
                    ' Exit Try leaves the inner Try; control then reaches Exit Sub below, and the
                    ' Finally releases the guard.
                    Exit Try

                Else

                    ' Must be set before the getters called further down, which return empty
                    ' values while this flag is False.
                    _currwbisvalidforfunctions = True

                    'because we don't remove the standard _current CoreBI drilldown menu when a valid
                    'RDA workbook is in scope hide it.
                    SetLegacyBIDrillDownMenuVisibilityIfExists(False)

                    If IsRDA1ShowTaskPaneThere() Then
                        SetRDA1ShowTaskPaneMenuVisibilityIfItIsThere(False)
                        SetMyShowTaskPaneMenuVisibilityIfItIsThere(True)
                    End If

                    ' Load current language preference
                    TrySetLanguage(GetLanguageCode)

                    ' Language strings are loaded from a CSV in a folder named by the language
                    ' code, under the XLL's folder as returned by IOUtilities.WrapPath, with the
                    ' same file name as the default resource file. For language "fr" and a default
                    ' file strings.csv, it looks for fr\strings.csv there, and otherwise loads the
                    ' default file as "en".
                    If mlstRDAConfigs.Contains(CurrentWBMemStore.Config) Then
                        Dim id As Integer = mlstRDAConfigs.IndexOf(CurrentWBMemStore.Config)
                        Dim strDefaultResourceFilePath As String = mlstRDAConfigDefaultResourceFilePaths(id)
                        If File.Exists(strDefaultResourceFilePath) Then
                            Dim strHTTPFileName As String = New FileInfo(strDefaultResourceFilePath).Name
                            Dim oStringResourceLoader As New StringResourceLoader
                            Dim strLanguageCode As String = GetLanguageCode()
                            Dim strUserPath As String = IOUtilities.WrapPath(New FileInfo(ExcelDnaUtil.XllPath).Directory.FullName) & strLanguageCode & "\" & strHTTPFileName
                            If File.Exists(strUserPath) Then
                                IntegratedStringResourceTable.Load(strLanguageCode, oStringResourceLoader.GetStringsFromCSVResourceFile(strUserPath))
                            Else
                                IntegratedStringResourceTable.Load("en", oStringResourceLoader.GetStringsFromCSVResourceFile(strDefaultResourceFilePath))
                            End If
                        End If
                    End If

                    ' Unless loading is forced, a workbook whose data is not loaded while
                    ' automatic loading is off only has its pane hidden. The rest of this branch,
                    ' including menus and cached configuration types, is skipped for this
                    ' activation.
                    If (Not forceLoadIfNotAutomaticDataLoadFlagSet) AndAlso Not AutoLoadData AndAlso Not CurrentWBMemStore.Loaded Then

                        If Not _ctp Is Nothing Then _ctp.Visible = False

                        Exit Sub
                    End If

                    ' Pane contents are reset before being shown, ahead of the data load below.
                    If Not _ctp Is Nothing Then
                        _itp.intelliFinTaskPane.Initialise()
                        _itp.intelliBudTaskPane.Initialise()
                        _ctp.Visible = True
                    End If

                    'Should force the CurrentWBMemStore to load if we reach this point

                    If Not CurrentWBMemStore.Loaded And Not CurrentWBMemStore.LoadFailed Then CurrentWBMemStore.LoadDataFromExcel(workbook)

                    'If the workbook has not been fully closed and has EnableCalculation turned off
                    'when it is re-opened all UDF's will show #NAME? until the user turns EnableCalculation on again
                    'for those sheets. We want to automatically do this on drilldown so UDF
                    'call themselves when the workbook is actived again
                    If mdictWorkbooksToRecalculate.ContainsKey(workbook.Name) Then

                        ' Every sheet recorded for this workbook gets EnableCalculation switched
                        ' off and on, so its formulas recompute. Each pass takes the first name
                        ' and removes it, until the list is empty. Do...Loop Until runs the body
                        ' at least once, so the stored list must hold at least one name.
                        Dim lstSheetsToRecalculate As List(Of String) = Nothing
                        Dim sheetfound As Boolean = False
                        lstSheetsToRecalculate = mdictWorkbooksToRecalculate(workbook.Name)

                        Dim sheetKey As String
                        Do

                            sheetKey = lstSheetsToRecalculate(0)
                            sheetfound = False

                            ' Sheet names must match exactly, because String.Compare without the
                            ' ignore-case argument is case-sensitive. Names that no longer match
                            ' any sheet are only removed from the list.
                            For Each wks As Excel.Worksheet In workbook.Sheets
                                If String.Compare(sheetKey, wks.Name) = 0 Then
                                    sheetfound = True
                                    Exit For
                                End If
                            Next

                            ' Only sheets that currently have calculation enabled are toggled.
                            If sheetfound AndAlso workbook.Worksheets(sheetKey).EnableCalculation Then
                                workbook.Worksheets(sheetKey).EnableCalculation = False
                                workbook.Worksheets(sheetKey).EnableCalculation = True
                            End If

                            If lstSheetsToRecalculate.Contains(sheetKey) Then lstSheetsToRecalculate.Remove(sheetKey)

                        Loop Until lstSheetsToRecalculate.Count = 0

                        mdictWorkbooksToRecalculate.Remove(workbook.Name)

                    End If

                    SetLegacyBIDrillDownMenuVisibilityIfExists(False)

                    ' Menus under both IDs are removed before one is added, so activating
                    ' workbooks repeatedly does not stack menus.
                    RemoveDrillDownMenuIfExists(DRILLDOWN_MENU_ID_1_2)
                    RemoveDrillDownMenuIfExists(DRILLDOWN_MENU_ID)

                    AddDrillDownMenuIfNotExists()

                    ' Pane setup needs a pane to exist; in SDI mode that pane was assigned earlier
                    ' for this workbook.
                    If Not _ctp Is Nothing Then
                        SetupIntelligenceTaskPaneForWorkbook(workbook)
                    End If

                    ' The cached config path and types are refreshed from the getters now that the
                    ' memory store and validity flag match this workbook.
                    If _currwbrdaconfigfilepath IsNot Nothing Then
                        SyncLock _currwbrdaconfigfilepath
                            _currwbrdaconfigfilepath = GetCurrentRDAConfigFilePath()
                        End SyncLock
                    Else
                        _currwbrdaconfigfilepath = GetCurrentRDAConfigFilePath()
                    End If

                    If _currwbrdareportingtreeconfigtype IsNot Nothing Then
                        SyncLock _currwbrdareportingtreeconfigtype
                            _currwbrdareportingtreeconfigtype = GetCurrentRDAReportingTreeConfigType()
                        End SyncLock
                    Else
                        _currwbrdareportingtreeconfigtype = GetCurrentRDAReportingTreeConfigType()
                    End If

                    If _currwbrdamissingaccountsconfigtype IsNot Nothing Then
                        SyncLock _currwbrdamissingaccountsconfigtype
                            _currwbrdamissingaccountsconfigtype = GetCurrentRDAMissingAccountsConfigType()
                        End SyncLock
                    Else
                        _currwbrdamissingaccountsconfigtype = GetCurrentRDAMissingAccountsConfigType()
                    End If

                    If _currwbrdanewaccountsconfigtype IsNot Nothing Then
                        SyncLock _currwbrdanewaccountsconfigtype
                            _currwbrdanewaccountsconfigtype = GetCurrentRDANewAccountsConfigType()
                        End SyncLock
                    Else
                        _currwbrdanewaccountsconfigtype = GetCurrentRDANewAccountsConfigType()
                    End If

                    Exit Try

                End If

            Catch excep As Exception
                ' Errors from the activation body are passed to HandleError and not rethrown. The
                ' outer Catch only rethrows what escapes the early checks.
                HandleError(excep)
            End Try
            Exit Sub

        Catch ex As Exception
            Throw
        Finally
            ' Runs on every path once the guard has been taken, so later activations are not
            ' blocked.
            SyncLock mobjLock
                mblnWorkbookActivating = False
            End SyncLock
        End Try

    End Sub

    ''' <summary>
    ''' While a report is being generated non-interactively, a successful save records the
    ''' workbook's name. WorkbookActivated then ignores activations of any other workbook until
    ''' tracking is reset.
    ''' </summary>
    Public Shared Sub WorkbookSaved(ByVal wb As Excel.Workbook, ByVal Success As Boolean)
        If Success And mblnOnceOffTrackingReportManagerGeneratingWorkbook And Not _app.Interactive Then
            mstrOnceOffTrackingReportManagerGeneratingWorkbookName = wb.Name
        End If
    End Sub

#Region "MissingAccounts"

    ''' <summary>
    ''' Read from the string resource table, so the sheet name depends on the language strings
    ''' currently loaded.
    ''' </summary>
    Private Shared ReadOnly Property MissingAccountsSheetName() As String
        Get
            Return StringResourceTable.GetStringByResourceID("LABEL_MISSINGACCOUNTS_SHEET_NAME")
        End Get
    End Property

    ''' <summary>
    ''' Does nothing when the sheet is absent. Otherwise it clears contents, then formats, then
    ''' everything else in the sheet's cells.
    ''' </summary>
    Private Shared Sub ClearMissingAccountsSheetIfExists()

        If Not DoesMissingAccountsSheetIfExist() Then
            Exit Sub
        Else
            Dim wksMissingAccounts As Object = CurrentWorkbook.Worksheets(MissingAccountsSheetName)
            wksMissingAccounts.Cells.ClearContents()
            wksMissingAccounts.Cells.ClearFormats()
            wksMissingAccounts.Cells.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Compares names case-insensitively and scans every sheet without stopping at the first match.
    ''' </summary>
    Private Shared Function DoesMissingAccountsSheetIfExist() As Boolean

        Dim boolFoundSheet As Boolean = False

        For Each WorkSheetInCurrentWorkbook As Object In CurrentWorkbook.Worksheets

            If String.Compare(MissingAccountsSheetName, WorkSheetInCurrentWorkbook.Name, True) = 0 Then

                boolFoundSheet = True

            End If

        Next

        Return boolFoundSheet

    End Function
#End Region

    ''' <summary>
    ''' Same clearing steps as for missing accounts, but with the fixed NEW_ACCOUNTS_SHEETNAME
    ''' instead of a resource string.
    ''' </summary>
    Private Shared Sub ClearNewAccountsSheetIfExists()

        Dim boolFoundSheet As Boolean = False

        For Each WorkSheetInCurrentWorkbook As Object In CurrentWorkbook.Worksheets
            If String.Compare(NEW_ACCOUNTS_SHEETNAME, WorkSheetInCurrentWorkbook.Name, True) = 0 Then

                boolFoundSheet = True

            End If
        Next

        If boolFoundSheet = True Then
            Dim wksNewAccounts As Object = CurrentWorkbook.Worksheets(NEW_ACCOUNTS_SHEETNAME)
            wksNewAccounts.Cells.ClearContents()
            wksNewAccounts.Cells.ClearFormats()
            wksNewAccounts.Cells.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Built from the current memory store and from the configuration matched again against
    ''' _currwb.
    ''' </summary>
    Private Shared Function GetDefaultMissingAccountsConfig() As IMissingAccountsConfiguration

        Return New DefaultMissingAccountsConfiguration(CurrentWBMemStore, GetRDAConfigurationForWorkbook(_currwb))

    End Function

    ''' <summary>
    ''' When a configuration type is cached, an instance is created by full name through
    ''' Assembly.CreateInstance, which returns Nothing if that name is not found. Without a cached
    ''' type, the default configuration is used.
    ''' </summary>
    Private Shared Function GetMissingAccountsConfiguration() As IMissingAccountsConfiguration

        Dim missingAccountsConfigurationType As IMissingAccountsConfiguration = Nothing

        If (Not CurrentWorkbookRDAMissingAccountsConfigType Is Nothing) Then
            missingAccountsConfigurationType = DirectCast(CurrentWorkbookRDAMissingAccountsConfigType.Assembly.CreateInstance(CurrentWorkbookRDAMissingAccountsConfigType.FullName), IMissingAccountsConfiguration)
        Else
            Return GetDefaultMissingAccountsConfig()
        End If

        Return missingAccountsConfigurationType

    End Function

    ''' <summary>
    ''' Unlike the missing and new accounts variants, this has no default, so it returns Nothing
    ''' when no type is cached.
    ''' </summary>
    Friend Shared Function GetReportingTreesConfiguration() As IReportingTreeConfiguration

        Dim reportingTreeConfigurationType As IReportingTreeConfiguration = Nothing

        If (Not CurrentWorkbookRDAReportingTreeConfigType Is Nothing) Then
            reportingTreeConfigurationType = DirectCast(CurrentWorkbookRDAReportingTreeConfigType.Assembly.CreateInstance(CurrentWorkbookRDAReportingTreeConfigType.FullName), IReportingTreeConfiguration)
        End If

        Return reportingTreeConfigurationType

    End Function

    Private Shared Function GetDefaultNewAccountsConfig() As INewAccountsConfiguration

        Return New DefaultNewAccountsConfiguration(CurrentWBMemStore, GetRDAConfigurationForWorkbook(_currwb))

    End Function

    ''' <summary>
    ''' Same pattern as GetMissingAccountsConfiguration: an instance of the cached type by name, or
    ''' the default configuration.
    ''' </summary>
    Private Shared Function GetNewAccountsConfiguration() As INewAccountsConfiguration

        Dim newAccountsConfigurationType As INewAccountsConfiguration = Nothing

        If (Not CurrentWorkbookRDANewAccountsConfigType Is Nothing) Then
            newAccountsConfigurationType = DirectCast(CurrentWorkbookRDANewAccountsConfigType.Assembly.CreateInstance(CurrentWorkbookRDANewAccountsConfigType.FullName), INewAccountsConfiguration)
        Else
            Return GetDefaultNewAccountsConfig()
        End If

        Return newAccountsConfigurationType

    End Function

    Private Sub OfflineModeTriggered()

    End Sub

    ' Method to display a notification with simple heading and body text
    Public Shared Sub ShowNotification(ByVal heading As String, ByVal text As String)

        ' Goes to the current pane, which in SDI mode is the one for the workbook activated last.
        _itp.ShowNotification(heading, text)

    End Sub

    ' Method to display a notification with a NotificationPush object
    Public Shared Sub ShowNotification(ByVal notification As NotificationPush)

        ' Same target pane as the heading/text overload.
        _itp.ShowNotification(notification)

    End Sub

    ' Method to force the budgeting code screen to appear
    Public Shared Sub ShowBudgetCodesScreen()

        ' Shown on the current pane, so _itp must already be set.
        _itp.ShowBudgetCodes()

    End Sub

    ' Method to force the budgeting security screen to appear
    Public Shared Sub ShowBudgetingSecurityScreen()

        ' Shown on the current pane, so _itp must already be set.
        _itp.ShowBudgetingSecurity()

    End Sub

    Private Shared Sub ProcessSheetMissingAccounts(ByVal missingAccountsInfos As MissingAccountsInfo)

    End Sub

End Class
