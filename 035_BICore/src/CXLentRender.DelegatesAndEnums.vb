' Declares the render class's event delegate signatures, its output-format enumerations and a few
' private helpers. Most delegates take no arguments; a few carry a sheet name, a file name, a
' macro or add-in name with a success flag, or error details. The helpers check that required
' fields exist in a recordset, pick the report ID for the parameter sheet, find whether the
' current child report's container runs through the SQL planner, and close or caption a workbook
' while discarding any error. Option Strict Off allows the late-bound workbook calls below.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic

Partial Friend Class CXLentRender

#Region "Enums, Types, Shared Objects"

    Public Delegate Sub ActivatingReportEventHandler()
    Public Delegate Sub AddinsRefreshedEventHandler()
    Public Delegate Sub ApplyingFieldAliasesEventHandler()
    Public Delegate Sub AuditingReportEventHandler()
    Public Delegate Sub BookClosedEventHandler()
    Public Delegate Sub BookCreatedEventHandler()
    Public Delegate Sub BookSummaryWrittenEventHandler()
    Public Delegate Sub CalculatedEventHandler(ByVal SheetName As String)
    Public Delegate Sub CalculatingEventHandler(ByVal SheetName As String)
    Public Delegate Sub CancelledEventHandler()
    Public Delegate Sub CancellingEventHandler()
    Public Delegate Sub ClosingBookEventHandler()
    Public Delegate Sub CompleteEventHandler()
    Public Delegate Sub CreatingBookEventHandler()
    Public Delegate Sub DataRenderedEventHandler()
    Public Delegate Sub ETLStatusEventHandler(ByVal message As String)
    ''' <summary>
    ''' Continue is bracketed because it is a Visual Basic keyword, so the parameter can keep that
    ''' name.
    ''' </summary>
    Public Delegate Sub ErrorEventHandler(ByVal Description As String, ByVal Number As Integer, ByVal [Continue] As Boolean)
    Public Delegate Sub FieldAliasesAppliedEventHandler()
    Public Delegate Sub FormatingEventHandler()
    Public Delegate Sub FormattedEventHandler()
    Public Delegate Sub FormulaeRefreshedEventHandler()
    Public Delegate Sub GeneratingOutputFileEventHandler(ByVal FileName As String)
    Public Delegate Sub NamedRQEReportSheetsEventHandler()
    Public Delegate Sub NamingRQEReportSheetsEventHandler()
    Public Delegate Sub NamingRangesEventHandler()
    Public Delegate Sub OutputFileGeneratedEventHandler(ByVal FileName As String, ByVal Success As Boolean)
    Public Delegate Sub ParameterSheetWrittenEventHandler()
    Public Delegate Sub PivotTablesRefreshedEventHandler()
    Public Delegate Sub PostAddinsRunEventHandler(ByVal Name As String, ByVal Success As Boolean)
    Public Delegate Sub PostHookRanEventHandler()
    Public Delegate Sub PostMacrosRunEventHandler(ByVal Name As String, ByVal Success As Boolean)
    Public Delegate Sub PostReportRunRanEventHandler()
    Public Delegate Sub RangesNamedEventHandler()
    Public Delegate Sub RefreshingAddinsEventHandler()
    Public Delegate Sub RefreshingFormulaeEventHandler()
    Public Delegate Sub RefreshingPivotTablesEventHandler()
    Public Delegate Sub RenderingDataEventHandler()
    Public Delegate Sub ReportAuditedEventHandler()
    Public Delegate Sub ReportSavedEventHandler()
    Public Delegate Sub RunningPostAddinsEventHandler(ByVal Name As String)
    Public Delegate Sub RunningPostHookEventHandler()
    Public Delegate Sub RunningPostMacrosEventHandler(ByVal Name As String)
    Public Delegate Sub RunningPostReportRunEventHandler()
    Public Delegate Sub SavingReportEventHandler()
    Public Delegate Sub SetExcelPropsEventHandler()
    Public Delegate Sub SetWorkbookPropsEventHandler()
    Public Delegate Sub SettingExcelPropsEventHandler()
    Public Delegate Sub WritingBookSummaryEventHandler()
    Public Delegate Sub WritingParameterSheetEventHandler()

    ''' <summary>
    ''' Members run from 1 to 13, so an unassigned variable of this type, which holds 0, matches
    ''' none of them.
    ''' </summary>
    Public Enum eSupportedOutputFormats As Integer
        eXLS = 1
        eHTM = 2
        eMHT = 3
        eSLK = 4
        eXML = 5
        eCSV = 6
        eCAB = 7
        ePDF = 8
        eXLSX = 9
        eXLSM = 10
        eXLSB = 11
        eGZIP = 12
        eXLSOnlyCAB = 13
    End Enum

    ''' <summary>
    ''' The values follow Excel's own file format numbers, so &amp;H2C is 44 and &amp;H2D is 45.
    ''' </summary>
    Public Enum eExcelOutputFormats As Integer
        xlNormal = -4143
        xlHtml = &H2C
        xlWebArchive = &H2D
        xlSYLK = 2
        xlXMLSpreadsheet = &H2E
        xlCSV = 6
        xlExcel12 = 50
        xlOpenXMLWorkbook = 51
        xlOpenXMLWorkbookMacroEnabled = 52
    End Enum

    Private Enum OpenXMLWorkbookTypeEnum As Integer
        Workbook = 0
        Template = 1
        MacroEnabledWorkbook = 2
        MacroEnabledTemplate = 3
    End Enum


#End Region


#Region "Other Private Methods"


    ''' <summary>
    ''' Throws errors for missing fields in the container
    ''' </summary>
    ''' <param name="arrFields">Array of fields to check</param>
    ''' <param name="Data">Data to look at - should be the first page if more than one</param>
    Private Sub AssertFieldsExistInData(ByVal arrFields As Object, ByRef Data As ADODB.Recordset)
        Dim i As Integer
        Dim MissingFields As String
        Dim sField As String

        ' Using LBound and UBound means the check works whatever the array's lower bound is, but
        ' arrFields must hold an array.
        For i = LBound(arrFields) To UBound(arrFields)
            sField = CStr(arrFields(i))
            If Not Data.IsInFieldsCollection(sField) Then
                ' A comma is added only once the list already has a name, so with B and C missing
                ' the text becomes "B, C" and never starts with a separator.
                If MissingFields > "" Then MissingFields = MissingFields & ", "
                MissingFields = MissingFields & Trim(arrFields(i))
            End If
        Next i

        ' Every missing field is collected before raising, so one error reports the whole list
        ' rather than only the first gap.
        If MissingFields > "" Then
            GLOB.AXLentAdmin.Errors("MISSING_CONTAINER_FIELDS_IN_REPORT").RaiseMe(New Object() {MissingFields})
        End If

    End Sub

    Private Function GetReportIDForParamSheet() As Integer

        ' A positive ReportIDForParameterSheet overrides the report's own ID; zero or a negative
        ' value falls back to ReportID, so 0 and 57 give 57.
        If ReportIDForParameterSheet > 0 Then
            GetReportIDForParamSheet = ReportIDForParameterSheet
        Else
            GetReportIDForParamSheet = ReportID
        End If

    End Function

    Private Function CurrChildReportUsesUQE() As Boolean
        Dim oReport As CXLentReport
        Dim oContainer As CXLentContainer

        ' The container must be a CXLentContainer, because CType throws if it is some other type;
        ' the result is that container's UseSQLPlannerForExec flag.
        oReport = GetReport(CurrChildReportID)

        oContainer = CType(oReport.MyContainer, CXLentContainer)
        CurrChildReportUsesUQE = oContainer.UseSQLPlannerForExec

        oContainer = Nothing
        oReport = Nothing

    End Function


    Private Sub ForceClose(ByRef moBook As Object)
        On Error Resume Next
        ' Close is late-bound, and any error it raises, such as one from an already closed book,
        ' is ignored. The caller's reference is left as it was.
        moBook.Close()
        Err.Clear()

    End Sub


    ''' <summary>
    ''' Sets the caption of the workbook to include the working set name
    ''' </summary>
    Private Sub TrySetWorkbookCationForAuditorWorkingSet(ByRef TheBook As Object, ByVal OutputTemplate As String)

        On Error Resume Next

        ' For a template named Sales.xlt and a working set named Q1, the caption becomes "Sales -
        ' Q1". A failure, for example a book with no window, leaves the caption unchanged.
        TheBook.Windows(1).Caption = _
            GetFileNameWithoutExtension(OutputTemplate) & " - " & GSesh("@WorkingSetName@")

        ' Clearing Err keeps an ignored failure here from being seen by the caller's own error
        ' checks.
        Err.Clear()

    End Sub


#End Region

End Class
