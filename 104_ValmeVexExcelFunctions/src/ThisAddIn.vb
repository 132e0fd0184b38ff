' Holds the Excel-DNA add-in's process-wide state and its unload hook. Shared fields track the
' Excel application, current workbook and sheet, task panes, trace file and any pending report
' reload, so one copy of each serves every open workbook. Excel-DNA calls AutoClose when the
' add-in is unloaded. workbookWindowActivated reacts to window activation by passing the workbook
' to MaybeReportManager, but only while a reload is pending.
Imports ExcelDna.Integration
Imports ExcelDna.Integration.CustomUI
Imports Microsoft.Office.Interop
Imports System.Runtime
Imports System.IO
Imports System.Reflection

Partial Public Class ThisAddIn
    Implements IExcelAddIn

    Private Const TRACE_MODE As Boolean = True

    ''' <summary>
    ''' Public and Shared, so any code in the add-in can set or read this flag, and one value covers
    ''' all open workbooks.
    ''' </summary>
    Public Shared NeedToLoadBudgetingLists As Boolean

    Private Const DRILLDOWN_MENU_ID = "16382E6A-F273-48E2-A3FD-1144D7BE0C8E"


    Private Const SHOWTASKPANE_MENU_ID = "16382E6A-F273-48E2-A3FD-1144D7BE0C8E"
    Private Const RDA_VERSION As Integer = 2
    Private Const DO_AUTOMATIC_ADDING_OF_NEW_ACCOUNTS As Boolean = False


#Region "Workbook Properties"
    ''' <summary>
    ''' Shared, so a single task pane reference is held at a time however many workbooks are open.
    ''' </summary>
    Private Shared _ctp As CustomTaskPane
    Private Shared _itp As IntelligenceTaskPaneWinPhoneStyle
    Private Shared _ctpInvoker As CustomTaskPane

#Region "IntelligenceTaskPane instances 'n MemStores per Workbook"
    'Two lookup dictionaries through which the correct instance can be retrieved for the current Workbook.
    Private Shared _curritp As MemStore
    Private Shared _currmemstore As MemStore

    'Task pane instances per Workbook, used when Excel runs in SDI mode.

#End Region

    Private Shared _curraccsetmanager As AccountSetManager
#End Region

#Region "Data Dictionary Setup"

    'Global (fixed) set of the actual RDA Config file paths on which the reports are based.

    Private Shared mstrRDAMultiVersionConfig_ActiveConfig As String
#End Region

#Region "Active Workbook & Worksheet"
    'SHARED vars to track the current Workbook If none is loaded, these will be set to Nothing
    Private Shared _app As Excel.Application
    Private Shared _currwb As Excel.Workbook
    Private Shared _currsheet As Excel.Worksheet
    Private Shared _currwbisvalidforfunctions As Boolean
    ''' <summary>
    ''' These readiness flags describe only the workbook held in _currwb, not every open workbook.
    ''' </summary>
    Private Shared _currwbready As Boolean
    Private Shared _currwbrdareportingtreeconfigtype As Type
    Private Shared _currwbrdamissingaccountsconfigtype As Type
    Private Shared _currwbrdanewaccountsconfigtype As Type
#End Region

#Region "Record Active Workbook"
#End Region

#Region "Set UI"
#End Region

#Region "Trace"

    Private Shared mstrTraceFile As String

#End Region

#Region "Reporting Trees tables names used in RDA Config"
#End Region

#Region "Detect Good Viewing Height"
    Private Shared mBeforeGoodViewingHeightAutoScrollPos As Drawing.Point
    Private Shared mAfterGoodViewingHeight As Drawing.Point
#End Region

#Region "Language Mapping"
#End Region


    ''' <summary>
    ''' An instance field, unlike the Shared state above, so each ThisAddIn object that is
    ''' constructed creates its own timer.
    ''' </summary>
    Private _scrollBarTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer()

    ''' <summary>
    ''' Releases Excel-DNA's async support when the add-in unloads, so no async work stays
    ''' registered.
    ''' </summary>
    Public Sub AutoClose() Implements IExcelAddIn.AutoClose
        ExcelAsyncUtil.Uninitialize()

    End Sub

#Region "Refine View"
#End Region

#Region "Process Excel Instancing"

#End Region

#Region "Reload Report"

    Private Shared mstrReloadInfoTempFilePath As String

    ''' <summary>
    ''' Set while a report reload is pending, and read by workbookWindowActivated on every window
    ''' activation.
    ''' </summary>
    Private Shared mblnAwaitingReload As Boolean
#End Region
    '-----------------------------------------------------------------------------------------------------------------------

#Region "Internal semaphore to detect when ThisWorkbook is ready for functions."
#End Region
#Region "Internal sempahore to detect if NEW.REPORT.MANAGER command is issued."
#End Region

#Region "FOR SYNCHRONISATION"
    '----------------------------------------------------------------------------

#End Region

#Region "Internal sempahore to detect if multiple workbook worksheets are being activated simultaneously"
#End Region


#Region "Internal sempahore to ensure command bars load properly!!!!"
#End Region

    Private Shared mOroginalInteractiveStateBeforeMissingAccountsFeatureStarted As Boolean


    Public Shared Sub workbookWindowActivated(ByVal sender As Object, ByVal e As EventArgs)
        ' Acts only while a reload is pending, so ordinary window switches leave the report alone,
        ' and ThisWorkbook is passed instead of the sender.
        If mblnAwaitingReload = True Then MaybeReportManager(ThisWorkbook)
    End Sub


End Class
