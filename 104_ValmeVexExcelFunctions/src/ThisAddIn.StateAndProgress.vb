' Holds the add-in's shared state for the current workbook and sends loading progress and errors
' to the intelligence task pane. The getters for the current memory store, account set manager,
' workbook and validity flag first call EnsureWBLoaded. That method runs workbook activation again
' whenever the cached workbook is missing or is not Excel's active one. Most progress calls do
' nothing until the task pane exists. Errors go to the pane when both panes exist and to a message
' box otherwise, and a helper uninstalls two add-ins by name.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports ValmeVex.ExcelFunctions.UI
Imports ValmeVex.ExcelFunctions.UI.RDA
Imports ValmeVex.Data
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports ValmeVex.ReportingTrees
Imports System.Reflection
Imports ValmeVex.Diagnostics
Imports ValmeVex.ExcelFunctions.RDA
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge
Imports ValmeVex.ExcelFunctions.UI.TransactionDrillDown
Imports ExcelDna.Integration
Imports ExcelDna.Integration.CustomUI
Imports ValmeVex.ExcelFunctions.UI.DataAnalyzer
Imports ValmeVex.ExcelFunctions.UI.BCDrillDown
Imports Microsoft.Office.Core
Imports ValmeVex.ExcelFunctions.UI.ReportBuilder

Partial Public Class ThisAddIn
  Implements IExcelAddIn

#Region "Declarations"

  Private Shared mdictITPS As New Dictionary(Of String, IntelligenceTaskPane)
  Private Shared mdictMemStores As New Dictionary(Of String, MemStore)
  Private Shared mdictTaskPanesForExcelSDIMode As New Dictionary(Of String, Tuple(Of CustomTaskPane, IntelligenceTaskPaneWinPhoneStyle))
  ''' <summary>
  ''' Account set managers are keyed by Workbook.Name, as SetCurrentWBAccSetManager fills them.
  ''' </summary>
  Private Shared mdictAccSetManagers As New Dictionary(Of String, AccountSetManager)

  'RDA variables
  Private Shared mlstRDAConfigFilePaths As New List(Of String)
  Private Shared mlstRDAConfigs As New List(Of RDAConfiguration)
  Private Shared mlstRDAConfigDefaultResourceFilePaths As New List(Of String)
  Private Shared mlstRDAConfigReportingTreeConfigurationClasses As New List(Of Type)
  Private Shared mlstMissingAccountsConfigurationClasses As New List(Of Type)
  Private Shared mlstNewAccountsConfigurationClasses As New List(Of Type)
  Private Shared mlstNewAccountsFormulasPerConfig As New List(Of List(Of String))
  Private Shared mdictRDAFunctionToConfigLookup As New Dictionary(Of String, RDAConfiguration)
  Private Shared mdictFunctionsPerConfig As New Dictionary(Of String, List(Of MethodInfo))
  Private Shared mdictMulitpleVersionFunctions As New Dictionary(Of String, List(Of String))
  Private Shared mhstDeferLoadConfigs As New HashSet(Of String)
  Private Shared mlstRDAConfigNames As New List(Of String)
  Private Shared mlstRDAConfigNamesWithConfigsInVersion1Point2 As New List(Of String)

  ''' <summary>
  ''' Starts empty; the getters that return this and the other RDA config values do not call
  ''' EnsureWBLoaded, so they give whatever the last activation stored.
  ''' </summary>
  Private Shared _currwbrdaconfigfilepath As String = ""
  Private Shared _currwbFinancialEngineConfig As New FinancialEngineConfig()
  Private Shared mblnHandledWorkbookActivate As Boolean = False
  Private Shared mblnShowTaskPaneMenuDone As Boolean = False
  Private Shared mdictWorkbooksToRecalculate As New Dictionary(Of String, List(Of String))

  ''' <summary>
  ''' Defaults to True until a caller sets AutoLoadData.
  ''' </summary>
  Private Shared mblnAutoLoadData As Boolean = True

  Private Shared mblnExcelUsingSDI As Boolean = False
  Private Shared mblnIsTheFirstSheetActivateEventHandled As Boolean = False

  Private Shared mdictLanguageMap As New Dictionary(Of MsoLanguageID, KeyValuePair(Of String, String))

  Private Shared mblnOnceOffTrackingReportManagerGeneratingWorkbook As Boolean = False
  Private Shared mstrOnceOffTrackingReportManagerGeneratingWorkbookName As String = ""
  Private Shared mobjLock As Object = New Object()
  Private Shared mblnWorkbookActivating As Boolean = False
  Private Shared mblnOldShowTaskPaneUIRemoved As Boolean = False

#End Region

  ''' <summary>
  ''' Starts loading with an empty heading.
  ''' </summary>
  Public Shared Sub LoadStartNoHeading()
    LoadStart("")
  End Sub

  ''' <summary>
  ''' Does nothing when the task pane has not been created yet.
  ''' </summary>
  Public Shared Sub LoadProgress(percentage As Integer, status As String)
    If Not (_itp Is Nothing) Then
      _itp.UpdateLoadingProgress(percentage, status)
    End If
  End Sub

  ''' <summary>
  ''' Marks loading complete with True and an empty heading, then makes the pane visible.
  ''' </summary>
  Public Shared Sub LoadEnd()
    If Not (_itp Is Nothing) Then
      _itp.LoadingProgressComplete(True, "")
      _itp.Show()
    End If
  End Sub

  ''' <summary>
  ''' Passes False with a heading, unlike LoadEnd, and leaves the pane's visibility as it is.
  ''' </summary>
  Public Shared Sub ProgressCompleted(heading As String)
    If Not (_itp Is Nothing) Then
      _itp.LoadingProgressComplete(False, heading)
    End If
  End Sub

  Public Shared Sub ProgressDone()
    If Not (_itp Is Nothing) Then
      _itp.metpgbProgress.SlideOut(False)
    End If
  End Sub

  ''' <summary>
  ''' The warning title comes from the WARNING_TITLE resource, formatted with a single comma
  ''' argument.
  ''' </summary>
  Public Shared Sub LoadWarning(warning As String)
    _itp.ShowError(StringResourceTable.GetStringByResourceID("WARNING_TITLE", {","}), warning)
  End Sub

  ''' <summary>
  ''' cancelExceptionBubble is set to True only when a pane exists and the current workbook passes
  ''' the workbook check. Otherwise it keeps the value the caller passed in.
  ''' </summary>
  Public Shared Sub LoadError(ex As Exception, ByRef cancelExceptionBubble As Boolean)
    If Not (_itp Is Nothing) Then
      If IsSageExcelFunctionsWorkbook(_currwb) Then
        cancelExceptionBubble = True
      End If
      _itp.LoadingProgressError(ex)
    End If
  End Sub

  ''' <summary>
  ''' Get-or-create by workbook name. The first activation of a book builds its manager, and later
  ''' activations reuse it, so its state outlives switches between books.
  ''' </summary>
  Private Shared Sub SetCurrentWBAccSetManager(workbook As Excel.Workbook)
    Dim accSetManager As AccountSetManager = Nothing
    Dim workbookName As String = workbook.Name

    If Not mdictAccSetManagers.TryGetValue(workbookName, accSetManager) Then
      accSetManager = New AccountSetManager(workbook)
      mdictAccSetManagers.Add(workbookName, accSetManager)
      _curraccsetmanager = accSetManager
    Else
      _curraccsetmanager = accSetManager
    End If
  End Sub

  ''' <summary>
  ''' Each getter refreshes the cached workbook state first, so a caller that runs after the user
  ''' switches books does not get the previous book's store.
  ''' </summary>
  Friend Shared ReadOnly Property CurrentWBMemStore As MemStore
    Get
      EnsureWBLoaded()
      Return _currmemstore
    End Get
  End Property

  Friend Shared ReadOnly Property CurrentWBAccSetManager As AccountSetManager
    Get
      EnsureWBLoaded()
      Return _curraccsetmanager
    End Get
  End Property

  Friend Shared ReadOnly Property CurrentWorkbook As Excel.Workbook
    Get
      EnsureWBLoaded()
      Return _currwb
    End Get
  End Property

  ''' <summary>
  ''' //BCP-BI FTI -Determines if a workbook has functions is loaded into the workbook or the function text is entered into a cell .true if it is enabled
  ''' </summary>
  Friend Shared ReadOnly Property CurrentWorkbookIsValidForSageExcelFunctions As Boolean
    Get
      EnsureWBLoaded()
      Return _currwbisvalidforfunctions
    End Get
  End Property

  Friend Shared ReadOnly Property CurrentWorkbookRDAConfigFilePath As String
    Get
      Return _currwbrdaconfigfilepath
    End Get
  End Property

  Friend Shared ReadOnly Property CurrentWorkbookRDAReportingTreeConfigType As Type
    Get
      Return _currwbrdareportingtreeconfigtype
    End Get
  End Property

  Friend Shared ReadOnly Property CurrentWorkbookRDAMissingAccountsConfigType As Type
    Get
      Return _currwbrdamissingaccountsconfigtype
    End Get
  End Property

  Friend Shared ReadOnly Property CurrentWorkbookRDANewAccountsConfigType As Type
    Get
      Return _currwbrdanewaccountsconfigtype
    End Get
  End Property

  Friend Shared ReadOnly Property CurrentWorkbookFinancialEngineConfig As FinancialEngineConfig
    Get
      Return _currwbFinancialEngineConfig
    End Get
  End Property

  Friend Shared ReadOnly Property CurrentApplication As Excel.Application
    Get
      Return _app
    End Get
  End Property

  Friend Shared Property AutoLoadData As Boolean
    Get
      Return mblnAutoLoadData
    End Get
    Set(value As Boolean)
      mblnAutoLoadData = value
    End Set
  End Property

  ''' <summary>
  ''' //BCP-BI FTI -Trap workbook change event before recalulation begins. This is where we need to makesure missing accounts are loaded if the workbook is not calculated befor print etc
  ''' </summary>
  Friend Shared Sub EnsureWBLoaded()
    ' Compares the two references with Is. If no workbook is cached or it is a different object
    ' from the active one, WorkbookActivated runs for the active book with False as its second
    ' argument.
    Dim laterbook As Object = _app.ActiveWorkbook
    Dim currbook As Object = _currwb

    If _currwb Is Nothing OrElse currbook IsNot laterbook Then
      WorkbookActivated(_app.ActiveWorkbook, False)
    End If
  End Sub

  Friend Shared Function IsWorkbookLoaded(workbook As Excel.Workbook) As Boolean
    ' Checks reference identity with the cached workbook, not name equality.
    Return _currwb Is workbook
  End Function

  ''' <summary>
  ''' //BCP-BI FTI -Common Error handler
  ''' </summary>
  ''' <param name="err"></param>
  Friend Shared Sub HandleError(ByVal [err] As Exception)
    ' Errors appear in the task pane only when both panes exist; otherwise a modal message box
    ' shows the error text.
    If _ctp IsNot Nothing AndAlso _itp IsNot Nothing Then
      'Handle drill down errors in the taskpane
      If TypeOf [err] Is DrillDownException Then
        _itp.ShowError([StringResourceTable].GetStringByResourceID("LABEL_DRILLDOWN_ERRORHEADING"), [err].Message)
        Return
      End If

      ' Out-of-memory errors show a fixed title and message from resources instead of the
      ' exception text.
      If TypeOf [err] Is System.OutOfMemoryException Then
        _itp.ShowError([StringResourceTable].GetStringByResourceID("ERR_FUNCTIONERROR_EXCEL_OUTOFMEMORY_MESSAGE_TITLE", ""), [StringResourceTable].GetStringByResourceID("ERR_FUNCTIONERROR_EXCEL_OUTOFMEMORY_MESSAGE", ""))
        Return
      End If

      ' Any other exception gets the generic unhandled-error heading with its message.
      _itp.ShowError([StringResourceTable].GetStringByResourceID("LABEL_UNHANDLEDERROR_TASKPANE_ERRORHEADING"), [err].Message)
    Else
      MsgBox([StringResourceTable].GetStringByResourceID("ERROR_UNHANDLEDERROR", [err].Message), , [StringResourceTable].GetStringByResourceID("ERROR_TITLE_UNHANDLEDERROR"))
    End If
  End Sub

  Public Shared Sub SlideOutError()
    ' Hides the pane's error panel by sliding it out.
    _itp.meterrError.SlideOut(False)
  End Sub

  ''' <summary>
  ''' //BCP-BI FTI -Show error message in the UI taskpane causing the taskpane to slide up and show the error
  ''' </summary>
  ''' <param name="e">Error message class flyt_message</param>
  Public Shared Sub ShowError(ByVal e As ErrorOccured)
    ' Copies the heading and text from the event object into the pane's error display.
    _itp.ShowError(e.ErrorHeading, e.ErrorText)
  End Sub

  ''' <summary>
  ''' Asks the task pane for the login state.
  ''' </summary>
  Friend Shared Function IsLoggedIn() As Boolean
    Return _itp.IsLoggedIn
  End Function

#Region "Trace"
#Region "Trace Properties"
  Private Shared Sub InitialiseTrace()
  End Sub
#End Region

#End Region

  Friend Shared Sub Trace(ByVal message As String)
  End Sub

  ''' <summary>
  ''' Walks Excel's 1-based AddIns collection and skips every entry except the two names, which are
  ''' matched without regard to case.
  ''' </summary>
  Private Sub DisableVersion1Point2AddIn()
    Dim index As Object

    For index = 1 To ExcelDnaUtil.Application.AddIns.Count
      If Not ExcelDnaUtil.Application.AddIns(index).Name.ToString.Equals("ValmeVex.ExcelFunctions1.1.xll", StringComparison.InvariantCultureIgnoreCase) AndAlso
          Not ExcelDnaUtil.Application.AddIns(index).Name.ToString.Equals("Report Designer Add-in 1.2.0", StringComparison.InvariantCultureIgnoreCase) Then
        Continue For
      End If

      ' Writes Installed only when it is currently True, so add-ins that are already off are left
      ' untouched.
      If ExcelDnaUtil.Application.AddIns(index).Installed Then
        ExcelDnaUtil.Application.AddIns(index).Installed = False
      End If
    Next
  End Sub

  Private Delegate Function MultiVersionConfigWorkbookActivateDelegate() As Boolean

End Class
