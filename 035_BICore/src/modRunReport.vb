''' <summary>
''' The run of a report by its id, as a shortcut, a scheduled group, a request or a union report's
''' sub report asks for it.
''' </summary>
Module modRunReport

    ''' <summary>
    ''' Runs the report with this id, or with IsGroup each report of the group with this id in turn.
    ''' The report's query runs on its connection (or its data is read from ExternalDataFile when
    ''' that file exists); DataOnly hands the rows back in Data, otherwise they are rendered into the
    ''' report's book, saved as OutputFile when one is named. A report without rows sets NoData and,
    ''' with AbortIfNoData, ends the run (a group stops at that report). Returns whether every report ran.
    ''' </summary>
    Public Function RunReportByID(ByVal ReportID As Integer, ByRef ShellInfo As CShellUIInfo, ByVal CubeNumber As Integer, ByVal IsGroup As Boolean,
                                  Optional ByVal RowMask As String = "", Optional ByVal DataOnly As Boolean = False, Optional ByRef Data As ADODB.Recordset = Nothing,
                                  Optional ByVal IsSubReport As Boolean = False, Optional ByVal KeepBookOpen As Boolean = False, Optional ByVal AbortIfNoData As Boolean = False,
                                  Optional ByVal OutputFile As String = "", Optional ByVal Format As CXLentRender.eSupportedOutputFormats = CXLentRender.eSupportedOutputFormats.eXLS,
                                  Optional ByVal LimitRows As Boolean = False, Optional ByVal ApplyFieldAliasing As Boolean = False, Optional ByVal ExternalDataFile As String = "",
                                  Optional ByVal XMLEnsemble As Object = Nothing, Optional ByRef NoData As Boolean = False) As Boolean

        If IsGroup Then
            Dim vReports As Object = GetReports(ReportID)
            RunReportByID = True
            If Not IsArray(vReports) Then Exit Function
            For Each vID As Object In Array2DTo1D(vReports, LBound(vReports, 1))
                NoData = False
                RunReportByID = RunReportByID(CInt(vID), ShellInfo, CubeNumber, False, RowMask, False, Nothing, False, False, AbortIfNoData, "", Format, LimitRows, ApplyFieldAliasing, "", Nothing, NoData) And RunReportByID
                If NoData And AbortIfNoData Then Exit For
            Next
            Exit Function
        End If

        Dim RPT As New CXLentReport
        RPT.OverRideHiddenReportsFlag = True
        PLLIBICast_definst.CastXBrowsable(RPT).Refresh()
        PLLIBICast_definst.CastXBrowsable(RPT).SSeek(ReportID)
        If PLLIBICast_definst.CastXBrowsable(RPT).NoData Then GLOB.AXLentAdmin.Errors.Item("REPORT_DOES_NOT_EXIST").RaiseMe(New Object() {ReportID})

        If RowMask > "" Then GSesh.Item("@ROWMASK@") = RowMask
        RPT.PreRunAssertions(Not IsSubReport, False)

        Dim rs As ADODB.Recordset
        If ExternalDataFile > "" AndAlso DoesFileExist(ExternalDataFile, False) Then
            rs = New ADODB.Recordset
            rs.Open(ExternalDataFile, "Provider=MSPersist")
        Else
            ' The report's parameters come off the parameter stack (-P or the request's string), else
            ' the prompt asks for them; a cancelled prompt ends the run.
            Dim vParams As Object = RPT.GetParamValues(ShellInfo, ParamStackString(GetReportParameterCount(ReportID)))
            If Not (IsNothing(vParams) Or IsArray(vParams)) Then Return False
            Dim oCon As CXLentCon = RPT.MyConnection
            Dim oExec As New CXLentExec
            oExec.Interative = True
            oExec.UIInfo = ShellInfo
            oExec.JobName = RPT.Name
            With CType(RPT.MyContainer, CXLentContainer)
                If .UseSQLPlannerForExec Then oExec.SQLPlannerObject = .MySQLPlannerWorker
            End With
            rs = oExec.Exec(oCon.ConnectionString, RPT.GetSQL(IIf(LimitRows, RPT.Toprows(-1), -1), oCon.DateFormatMask, oCon.DateDelimiter, "SQL", IsArray(vParams), vParams, True), False, -1, -1, RPT)
            If oExec.ErrorsOccurred Then GLOB.AXLentAdmin.Errors("SQL_EXEC_ERROR_0").RaiseMe(oExec.LastError)
        End If

        NoData = rs.EOF And rs.BOF
        If NoData And AbortIfNoData Then
            rs.Close()
            Return False
        End If

        If DataOnly Then
            Data = rs
            Return True
        End If

        Dim oRender As New CXLentRender
        oRender.ReportID = ReportID
        oRender.ReportName = RPT.Name
        oRender.ReportCode = RPT.ReportCode
        oRender.ParamsOnSecondSheet = RPT.ParameterSheetRequired
        oRender.OutputTemplate = RPT.TemplateFile
        oRender.OutputFile = OutputFile
        RunReportByID = oRender.RenderToXL(rs, -1, Not KeepBookOpen And OutputFile > "")
        rs.Close()

    End Function

End Module
