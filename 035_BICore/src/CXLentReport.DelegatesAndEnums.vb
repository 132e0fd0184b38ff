' Declares the progress, status and GUI-request delegate signatures and the data-pump,
' published-status and security-model enumerations for the report class. It also holds two private
' helpers: one saves a copy of an Excel template as a new Open XML workbook, and the other fetches
' a report's expression names paired with their report entity names.
Imports PLLIB

Partial Friend Class CXLentReport
    Implements IBrowsable, IEditable, IDeletable, _
               IDescribable, IDisplay, _
               IParseable, _
               ICustomMethods, _
               ISignalUI, ICopy, _
               IMoveable, _
               IPermissionCheck, _
               _IExposeMandatoryFields

    Public Delegate Sub ProgressEventHandler(ByVal value As Integer, ByVal Max As Integer, ByVal Min As Integer, ByVal Title As String, ByVal YieldEvents As Object)
    Public Delegate Sub UserStatusEventHandler(ByVal message As String)
    Public Delegate Sub RequestParentGUIDisableEventHandler()
    Public Delegate Sub RequestParentGUIEnableEventHandler()
    Public Delegate Sub RequestGUIRefreshEventHandler()

    ''' <summary>
    ''' Values run from 1 to 5, so a zero action matches no member.
    ''' </summary>
    Public Enum eDataPumpAction
        eAppendIfNotExist = 1
        eAppend = 2
        eUpdate = 3
        eDelete = 4
        eAppendOrUpdate = 5
    End Enum
    Public Enum eReportPublishedStatus
        eNormalPStatus = 0
        eHiddenPStatus = -1
    End Enum
    Public Enum eSecurityModel
        eAdvancedSecurity = 0
        eUserLevelSecurity = 1
        eWebReportingSecurity = 2
    End Enum

    ''' <summary>
    ''' Returns True only when the template exists and SaveAs completes; a missing template returns
    ''' False and creates no file.
    ''' </summary>
    Private Function CreateExcelFileForSIRCReport(ByVal TemplateFileName As String, _
                                                  ByVal TempFileName As String) As Boolean
        Dim oWkb As Microsoft.Office.Interop.Excel.Workbook

        CreateExcelFileForSIRCReport = False

        If modCommonExtensionsIII.DoesFileExist(TemplateFileName, False) Then
            ' Workbooks.Add with a path opens a new unsaved workbook based on that template, so
            ' the template file itself is never written.
            oWkb = goIxsaNixFactory(True, True, False, False).Workbooks.Add(TemplateFileName)
            Try
                oWkb.SaveAs(TempFileName, _
                            FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
            Finally
                ' Close(False) discards unsaved changes and releases the workbook even when SaveAs
                ' throws, after which the exception propagates and True is never set.
                oWkb.Close(False)
            End Try
            oWkb = Nothing

            CreateExcelFileForSIRCReport = True
        End If

    End Function
    ''' <summary>
    ''' Without a declared return type this returns Object, holding the ADODB.Recordset in
    ''' sequence_id order.
    ''' </summary>
    Private Function GetReportAliasesAndColumnNames(ReportID As Integer)
        Dim sSQL As String
        Dim rs As ADODB.Recordset

        sSQL = "SELECT " & vbNewLine &
                  "expression.name AS expression_name, report_entity.name AS report_entity_name " & vbNewLine &
                  "FROM report_entity " & vbNewLine &
                  "INNER JOIN expression  " & vbNewLine &
                  "ON report_entity.entity_id = expression.id " & vbNewLine &
                  "WHERE report_entity.report_id = " & ReportID & " " & vbNewLine &
                  "AND report_entity.report_entity_type_id = " & 2 & " " & vbNewLine &
                  "ORDER BY report_entity.sequence_id "

        rs = GData.GetDataRecordset(sSQL)
        Return rs

    End Function

End Class
