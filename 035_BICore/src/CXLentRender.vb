' Declares the shared state of the CXLentRender partial class: constants, public settings fields,
' private progress flags, cursors and saved property snapshots, plus twelve events named in
' before/after pairs for book creation, data rendering, formatting, pivot table refresh, saving
' and auditing. Option Strict Off allows the many fields typed As Object, such as moBook and the
' child report lists, to be used through late binding.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports BICore.BIIcons
Imports BICore.Enums
Imports BICore.IxsaNixRuntime
Imports ADODB
Imports System.Windows.Forms
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports NetSuiteDotNet
Imports ELAPSEEncoding
Imports BICore.BMS

Partial Friend Class CXLentRender

    Private Const DUMMY_CANCEL_ERROR As Short = -1
    Private Const OXML_DEFAULT_BLANK_TEMPLATE As String = "oxtmpl.def"
    Private Const MACRO_EXCEL_WINDOW_ZORDER_CONTROL_SYMBOL As String = "*"
    Private Const MACRO_EXCEL_NO_REFRESH_AFTER_RUN_SYMBOL As String = "~"

    ''' <summary>
    ''' Both flags start False, as Boolean fields always do, until code in the class sets them.
    ''' </summary>
    Private mblnAttemptedCancel As Boolean
    Private mblnErrorsOccurred As Boolean

    'Should be set based on whether IRender.IsInteractive evaluates to false or is true and Status FR screen is set to Cancel and Continue
    Private mblnCachedStartInteractivity As Boolean

    Public JobName As String

    Public Event CreatingBook As CreatingBookEventHandler
    Public Event BookCreated As BookCreatedEventHandler
    Public Event RenderingData As RenderingDataEventHandler
    Public Event DataRendered As DataRenderedEventHandler
    Public Event Formating As FormatingEventHandler
    Public Event Formatted As FormattedEventHandler
    Public Event RefreshingPivotTables As RefreshingPivotTablesEventHandler
    Public Event PivotTablesRefreshed As PivotTablesRefreshedEventHandler
    Public Event SavingReport As SavingReportEventHandler
    Public Event ReportSaved As ReportSavedEventHandler
    Public Event AuditingReport As AuditingReportEventHandler
    Public Event ReportAudited As ReportAuditedEventHandler

    Public Interactive As Boolean
    Public UIInfo As CShellUIInfo

    Public UserParams As Object

    Public LastError As String
    Public SavedAs As String

    'Report RuntimeInstanceID
    Public ReportID As Integer
    Public ReportIDForParameterSheet As Integer
    'Report Instances
    Public ChildReportIDs As Object
    Public ChildReportTypes As Object
    Public ChildReportSourceContainerTypes As Object

    ''' <summary>
    ''' Typed Object rather than an Excel interop Workbook, so member calls on it are resolved at
    ''' run time.
    ''' </summary>
    Private moBook As Object

    Public OutputTemplate As String
    'XL
    Public AutoFormatDataSheet As Boolean
    Public HideDataSheet As Boolean
    'Book
    Public ProtectBook As Boolean
    Public ProtectBookPassword As String

    Public RetainRunInstances As Boolean
    Public AuditRunInstances As Boolean

    Public ReportInstanceName As String
    Public ReportInstanceID As Integer
    Public ReportName As String
    Public ParamsOnSecondSheet As Boolean

    'Place to register ranges expected to be output to XMLBLLT sheet(s)
    Public OutPutRanges As Object

    Public CloseWorkbookOnCompletion As Boolean

    Private frmInteract As frmExecute

    Private mblnBookIsOpen As Boolean

    ''' <summary>
    ''' Names and original values are held in two separate Object fields, so each one is Nothing
    ''' until it is assigned.
    ''' </summary>
    Private marrExcelPropNames As Object
    Private marrOriginalExcelPropValues As Object
    Private mblnExcelIsTight As Boolean

    Private marrWorkBookPropNames As Object
    Private marrOriginalWorkBookPropValues As Object
    Private mblnWorkBookIsTight As Boolean

    Private mshtLastActive As Object

    ''' <summary>
    ''' These four cursors are Integer fields, so each starts at 0 whenever a new instance is
    ''' created.
    ''' </summary>
    Private mlngOutputSheetSetCursor As Integer
    Private mlngChildReportCursor As Integer
    Private mlngChildReportTypeCursor As Integer
    Private mlngChildReportSourceContainerTypeCursor As Integer

    Public OutputFile As String
    Public CloseAfterRun As Boolean
    Public PostMacroList As String
    Public PostAddinList As String

    Public IsConsolidationReport As Boolean

    Public Catalog As String
    Public NamedOutputFile As String
    Public SourceSQL As String
    Public ConnectionString As String
    Public ExternalDataFile As Boolean
    Public SourceContainerType As CXLentContainer.eContainerTypes


    ''' <summary>
    ''' Public despite the m prefix, and 0 until it is set.
    ''' </summary>
    Public mlngMinimumSheetsRequired As Integer

    Private moRenderSession As CSession

    Private meOutPutFormat As eSupportedOutputFormats

    Public SystemModule As String
    Public SystemCode As String
    Public ReportCode As String
    Public RawQuery As Boolean

    Public FieldAliases As Collection

    ''' <summary>
    ''' Has the same value, 1, as the xlPivotTableVersion10 member of Excel's
    ''' XlPivotTableVersionList enumeration.
    ''' </summary>
    Private Const xlPivotTableVersion10 As Integer = 1
    ''' <summary>
    ''' Until they are assigned, both times hold Date.MinValue, 1 January of year 1 at midnight.
    ''' </summary>
    Private mdtStartTime As Date
    Private mdtEndTime As Date
    Private mblnRenderComplete As Boolean

    Public UseXMLRendering As Boolean
    Public RunPostBridgeEvent As Boolean

    ''' <summary>
    ''' Starts False, like every Boolean field in this class.
    ''' </summary>
    Private mblnCanProgrammaticallyInteractWithExcel As Boolean


End Class
