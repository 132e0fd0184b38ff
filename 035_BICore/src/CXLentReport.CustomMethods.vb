' Adds custom behaviour to the report class: making a report private to the tenant, checking who
' owns the containers of a union report's sub reports, building tenant consolidation strings,
' listing context menu methods, exporting a SIRC report definition and building an Excel template.
' UnionChildrenReportsIds supplies the sub report ids to the ownership check.
' AddContextSensitiveItems is called once for method names and once for captions, and it builds
' both lists in the same order. The export turns each sub report's SQL, columns, parameters and
' measures into COM objects and passes the whole definition to a container's SQL planner worker.
Imports ADODB

Partial Friend Class CXLentReport
    Implements _IExposeMandatoryFields, PLLIB.IPermissionCheck
    Implements PLLIB.IBrowsable
    Implements PLLIB.IEditable
    Implements PLLIB.IDeletable
    Implements PLLIB.IDescribable
    Implements PLLIB.IDisplay
    Implements PLLIB.ICopy
    Implements PLLIB.IParseable
    Implements PLLIB.ICustomMethods
    Implements PLLIB.ISignalUI
    Implements PLLIB.IMoveable

#Region "UnionReportsCode"
    Public Function PrivatiseReport()
        ' Passes this report's ID and the current tenant's ID to PrivatiseObjectForTenant with the
        ' fixed argument 6.
        PrivatiseObjectForTenant(Me.ID, GetTenant.ID, 6)
    End Function
#End Region

#Region "IPermissionCheck"
    ''' <summary>
    ''' True only when the current user created the container of every sub report. With three sub
    ''' reports where one returns False, the result is False. With no sub reports the loop never
    ''' runs and the result stays True.
    ''' </summary>
    Private Function UnionChildrenContainerOwned() As Boolean

        Dim arrIds = UnionChildrenReportsIds()

        Dim RPT As New CXLentReport
        ' The browser must also see hidden reports, or SSeek could not reach a hidden sub report.
        RPT.OverRideHiddenReportsFlag = True
        PLLIBICast_definst.CastXBrowsable(RPT).Refresh()

        UnionChildrenContainerOwned = True

        ' The loop does not stop at the first False, so column 1 of arrIds is filled for every sub
        ' report.
        For i As Integer = LBound(arrIds) To UBound(arrIds)

            PLLIBICast_definst.CastXBrowsable(RPT).SSeek(arrIds(i, 0))
            ' SSeek moves RPT onto the sub report, so MyContainer here belongs to that sub report
            ' and not to this one.
            arrIds(i, 1) = XCast.CastXContainer(RPT.MyContainer).IsContainerCreator
            UnionChildrenContainerOwned = UnionChildrenContainerOwned And arrIds(i, 1)

        Next

    End Function

#End Region

#Region "Multi-Catalog"
    Private Function GetMultiCatalogListVarString() As String
        If FeatureSupported(eFeatureSet.eMultiCatalogTenantConsolidation) = True Then
            ' Reads the raw "extra_1" column of the current record and maps null to an empty
            ' string. When the feature is off nothing is assigned, and the function returns its
            ' default.
            GetMultiCatalogListVarString = MapNull(GetSQLCESafeValue(RawData, "extra_1"), "")
        End If
    End Function

    ''' <summary>
    ''' Returns a list of custom tenant fields as syntax to be used in the [TENANT_CONSOLIDATION]  expression
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMultiCatalogListStringFormatted() As String

        If FeatureSupported(eFeatureSet.eMultiCatalogTenantConsolidation) = True Then
            Dim strMultiCatalogList = GetMultiCatalogListVarString()
            ' Converts the stored tenant field list into picklist syntax through the tenant cache
            ' helper.
            GetMultiCatalogListStringFormatted = GetPICKLISTASyntaxForTenantCache(strMultiCatalogList)
        End If


    End Function

    Public Function GetMultiCatalogListVarStringFormatted()

        Dim strMultiCatalogList = GetMultiCatalogListStringFormatted()

        If strMultiCatalogList > "" Then

            strMultiCatalogList = "@TENANT_CONSOLIDATION@" & "=" + strMultiCatalogList

            GetMultiCatalogListVarStringFormatted = strMultiCatalogList

        End If

    End Function
#End Region

#Region "ICustomMethod"
    ''' <summary>
    ''' Appends entries to arrCustMethods. When GetDescriptions is False it appends method names,
    ''' and when True it appends menu captions. Both branches test the same flags in the same order,
    ''' so the name and the caption at a given index match. For example, outside trial mode and
    ''' BICore, with none of the protection products and no template, the names are Export,
    ''' GenScheduleCmd and ClearHistory.
    ''' </summary>
    Public Sub AddContextSensitiveItems(ByRef arrCustMethods As Object, Optional ByVal GetDescriptions As Boolean = False)

        Dim bAllowExport As Boolean
        Dim bAllowExportClosedShopService As Boolean
        Dim bSchedulable As Boolean

        ' Export is always allowed in free trial mode. Outside trial mode, BICore allows it only
        ' when the integrator supports exporting reports, and other products always allow it.
        If gblnInFreeLicenseTrialMode Then
            bAllowExport = True
        Else
            If IsBICore() Then
                If GIntegrator.FeatureSupport.ExportingReports Then
                    bAllowExport = True
                End If

            Else
                bAllowExport = True
            End If
        End If

        ' Protected export is never offered in trial mode. It also needs one of the Evolution
        ' products or report protection support, and BICore additionally requires exporting
        ' support.
        If Not gblnInFreeLicenseTrialMode And (ISEvolutionBICProduct() Or IsEvolutionPayrollBICProduct() Or SupportsReportProtection()) Then
            If IsBICore() Then
                If GIntegrator.FeatureSupport.ExportingReports Then
                    bAllowExportClosedShopService = True
                End If
            Else
                bAllowExportClosedShopService = True
            End If
        End If

        ' Scheduling follows the same rules as export outside trial mode, but it is never offered
        ' in trial mode.
        If Not gblnInFreeLicenseTrialMode Then
            If IsBICore() Then
                If GIntegrator.FeatureSupport.SchedulingReports Then
                    bSchedulable = True
                End If
            Else
                bSchedulable = True
            End If
        End If

        Dim bHasRepTemp As Boolean = (HasTemplate)

        If GetDescriptions = False Then

            ' Export
            If bAllowExport = True Then
                arrCustMethods = AddToArray(arrCustMethods, "Export")
            End If

            If bAllowExportClosedShopService = True Then
                arrCustMethods = AddToArray(arrCustMethods, "ExportProtect")
            End If

            If bSchedulable = True Then
                arrCustMethods = AddToArray(arrCustMethods, "GenScheduleCmd")
            End If

            'Clean up Excel talk
            If bHasRepTemp = True Then
                arrCustMethods = AddToArray(arrCustMethods, "CleanTemplatePivotFields")
            End If
            ' ClearHistory is added in every case, so the list is never left without an entry.
            arrCustMethods = AddToArray(arrCustMethods, "ClearHistory")
        Else

            ' Export
            If bAllowExport = True Then
                ' The suffix comes from the trialable feature helper, so captions can show a trial
                ' marker while names stay fixed.
                arrCustMethods = AddToArray(arrCustMethods, GetExportDesc() & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eExportReport))
            End If

            If bAllowExportClosedShopService = True Then
                arrCustMethods = AddToArray(arrCustMethods, GetExportDesc() & " and Protect" & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eExportReport))
            End If

            If bSchedulable = True Then
                arrCustMethods = AddToArray(arrCustMethods, "Generate Scheduler Command" & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eSchedulerCommand))
            End If

            'Clean up Excel talk
            If bHasRepTemp = True Then
                arrCustMethods = AddToArray(arrCustMethods, "Clean Pivot Fields")
            End If
            arrCustMethods = AddToArray(arrCustMethods, "Clear Report History")
        End If

    End Sub
    Private Function GetExportDesc() As String

        ' ETL packages, ETL scripts, data pumps and DB cloners get the plain caption "Export". All
        ' other report kinds get "Export Report".
        If IsETLPackage() Or IsETLScript() Or IsDataPump() Or IsDBCloner() Then
            GetExportDesc = "Export"
        Else
            GetExportDesc = "Export Report"
        End If


    End Function
    Private Sub PrintDebugArray(ByRef arrCustMethods As Object)

        For i As Integer = LBound(arrCustMethods) To UBound(arrCustMethods)
        Next i

    End Sub
    Private Sub ExportSIRCReportDefinition()

        ' Asks for a .repdef save path. If the user cancels, the path is empty and the whole
        ' export is skipped.
        Dim strDestination As String = GetFileName("SAVE", "", "", "Save As", "repdef", Me.Name, True)
        Dim strTemplateFile As String = Me.TemplateFile
        Dim strExcelWorkbookPath As String = ""
        Dim blnCopied As Boolean
        Dim colRelationships As Object
        Dim arrChildren As String()
        Dim arrTargetSheetIndex As String()
        Dim arrSubReportNames As String()
        Dim colChildrenID As Object
        Dim XCon As CXLentCon
        Dim objChildren As PLLIB.IBrowsable
        Dim strRestSQLLibraryPath As String
        Dim strDllName As String
        Dim strClassId As String
        Dim i As Short
        Dim lngCount As Short

        ' A GUID file name in the temp folder keeps the workbook copy from clashing with other
        ' exports.
        strExcelWorkbookPath = WinTempPath() & GetGUID() & ".xlsx"

        If Len(strDestination) > 0 Then

            'Keep a copy of the original document
            blnCopied = CreateExcelFileForSIRCReport(strTemplateFile, strExcelWorkbookPath)

            Dim objRESTSQLBody As Object = CreateObject("SI.NET45.COM.RestSQLReportDefinition")

            ' Union reports produce one sub report per child. Any other report produces a single
            ' sub report at index 1.
            If IsUnionReport() Then

                colRelationships = GetPowerBIDataModelRelationships(Me.ID)

                ' Child ids come back as an array, and the three parallel arrays are sized to its
                ' upper bound so that each child keeps the same index in all of them.
                colChildrenID = GetUnionQueryChildren(Me, "entity_id")

                ReDim arrChildren(UBound(colChildrenID))
                ReDim arrTargetSheetIndex(UBound(colChildrenID))
                ReDim arrSubReportNames(UBound(colChildrenID))

                For i = LBound(colChildrenID) To UBound(colChildrenID)
                    Dim CXLreport As CXLentReport = GetReport(colChildrenID(i))
                    ' Each child's own SQL is taken, so the definition holds one query per child.
                    arrChildren(i) = CXLreport.GetSQL(-1, "", "", "SQL", False, Nothing, True, False)


                    Dim lngInsertAt As Integer
                    Dim strSubReportName As String
                    If IsUnionReport() Then
                        ' On the first child, the Children browser is positioned and refreshed
                        ' once. Each later child then reads the next row of objChildren.Children.
                        If i = LBound(colChildrenID) Then
                            Children.SSeek(9)
                            objChildren = Children
                            objChildren.Refresh()
                            If objChildren.NoData = True Then
                            Else
                                objChildren.MoveFirst()
                            End If
                            objChildren.Children.Refresh()
                        End If

                        If objChildren.NoData = True Then
                        Else
                            With objChildren.Children


                                If .EOF = False Then
                                    ' The "comparator" column gives the target sheet index, with 1
                                    ' when it is null. The "name" column gives the sub report
                                    ' name. MoveNext then advances to the next child's row.
                                    lngInsertAt = MapNull(objChildren.Children.RawData.Fields("comparator").Value, "1")
                                    strSubReportName = MapNull(objChildren.Children.RawData.Fields("name").Value, "")
                                    .MoveNext()
                                End If

                            End With
                        End If
                    Else
                        lngInsertAt = 1
                    End If

                    arrTargetSheetIndex(i) = lngInsertAt
                    arrSubReportNames(i) = strSubReportName

                Next

                ' The connection of the child at index 1 is used for the whole definition.
                XCon = XCast.CastXCon(GetReport(colChildrenID(1)).MyConnection)

            Else

                ReDim arrChildren(1)
                ReDim arrTargetSheetIndex(1)
                ReDim arrSubReportNames(1)
                ReDim colChildrenID(1)

                arrChildren(1) = GetSQL(-1, "", "", "SQL", False, Nothing, True, False)


                arrTargetSheetIndex(1) = 1
                colChildrenID(1) = Me.ID
                arrSubReportNames(1) = Me.Name

                XCon = XCast.CastXCon(Me.MyConnection)

            End If


            Dim avValues As Object = New Object() {New Object() {1}}


            With XCon

                ' The Server value is comma-separated and must have at least two parts, otherwise
                ' the export raises an error. For "a,b,c" the DLL name is "b" and the class id is
                ' "c".
                Dim arrServerDetails As Object = Split(.Server, ",")

                If UBound(arrServerDetails) < 1 Then
                    Err.Raise(vbObjectError, "", "The connection for this Rest SQL connection is invalid. Please fill in with the DLL name and ClassId seperatedf by a comma.")
                End If

                strDllName = arrServerDetails(LBound(arrServerDetails) + 1)
                strClassId = arrServerDetails(UBound(arrServerDetails))

            End With

            With objRESTSQLBody

                .Name = Me.Name
                .FileName = strDestination
                .DataServiceDefinitionPath = XCon.Catalog
                .ExcelWorkbookTemplate = strExcelWorkbookPath
                .RestSQLIntegrationLibraryDetailsPath = strRestSQLLibraryPath
                .RestSQLIntegrationLibraryDetailsDllName = strDllName
                .RestSQLIntegrationLibraryDetailsClassId = strClassId

                For i = LBound(colChildrenID) To UBound(colChildrenID)
                    ' A sub report object is built for each entry of colChildrenID, using the
                    ' parallel arrays at the same index.
                    Dim objSubReport = CreateObject("SI.NET45.COM.RestSQLSubReport")

                    With objSubReport
                        .ID = GetGUID()
                        .Name = MapNull(arrSubReportNames(i), "")
                        .SQL = arrChildren(i)
                        .TargetSheetIndex = arrTargetSheetIndex(i)

                    End With

                    Dim arrAliasAndColumnNames As ADODB.Recordset = GetReportAliasesAndColumnNames(colChildrenID(i))
                    arrAliasAndColumnNames.MoveFirst()
                    If Not (arrAliasAndColumnNames.EOF And arrAliasAndColumnNames.BOF) Then

                        Do Until arrAliasAndColumnNames.EOF

                            Dim objSubReportColumn = CreateObject("SI.NET45.COM.RestSQLSubReportColumn")

                            ' A second column containing "@" carries Power BI settings. For
                            ' "Amount@#,0@MonthNo", the display format is "#,0" and the sort-by
                            ' column is "MonthNo". When there is no third part, the sort-by column
                            ' is empty.
                            If InStr(1, arrAliasAndColumnNames.Fields(1).Value, "@") > 0 Then
                                objSubReportColumn.Name = arrAliasAndColumnNames.Fields(0).Value
                                objSubReportColumn.PowerBIDisplayFormat = Trim(Split(arrAliasAndColumnNames.Fields(1).Value, "@")(1))
                                If UBound(Split(arrAliasAndColumnNames.Fields(1).Value, "@")) > 1 Then
                                    objSubReportColumn.PowerBISortByColumn = Trim(Split(arrAliasAndColumnNames.Fields(1).Value, "@")(2))
                                Else
                                    objSubReportColumn.PowerBISortByColumn = ""
                                End If
                            Else
                                objSubReportColumn.Name = arrAliasAndColumnNames.Fields(0).Value
                                objSubReportColumn.PowerBIDisplayFormat = ""
                                objSubReportColumn.PowerBISortByColumn = ""
                            End If


                            objSubReport.AddColumn(objSubReportColumn)

                            arrAliasAndColumnNames.MoveNext()
                        Loop
                    End If

                    arrAliasAndColumnNames.Close()
                    arrAliasAndColumnNames = Nothing

                    ' Parameter definitions form a 2-D array with one column per parameter. Rows 1
                    ' to 4 hold the ID, name, type and lookup SQL.
                    Dim arrVariables As Object = GetRQEParamDefs(colChildrenID(i))

                    If IsArray(arrVariables) = True Then
                        For lngCount = LBound(arrVariables, 2) To UBound(arrVariables, 2)

                            Dim objRESTSQLSubReportParameter As Object = CreateObject("SI.NET45.COM.RestSQLSubReportParameter")
                            objRESTSQLSubReportParameter.ID = arrVariables(1, lngCount)
                            objRESTSQLSubReportParameter.Name = arrVariables(2, lngCount)
                            objRESTSQLSubReportParameter.Type = arrVariables(3, lngCount)
                            objRESTSQLSubReportParameter.LookupSQL = arrVariables(4, lngCount)

                            objSubReport.AddParamater(objRESTSQLSubReportParameter)

                        Next
                    End If

                    ' Runs after the parameters are added, and passes the full list of child ids
                    ' along with the SQL so pass-through variables can be replaced with parameter
                    ' placeholders.
                    objSubReport.SQL = SubstituteRQESQLStatementPassthroughVarsWithParamPlaceholders(objSubReport.SQL, colChildrenID)

                    ' Measures are read the same way as parameters. Rows 1 to 3 hold the name, DAX
                    ' expression and format string.
                    Dim arrPowerBIDataModelMeasures As Object = GetPowerBIDataModelMeasures(colChildrenID(i))

                    If IsArray(arrPowerBIDataModelMeasures) = True Then
                        For lngCount = LBound(arrPowerBIDataModelMeasures, 2) To UBound(arrPowerBIDataModelMeasures, 2)
                            Dim objRESTSQLSubReportPowerBIMeasure As Object = CreateObject("SI.NET45.COM.RestSQLSubReportPowerBIMeasure")

                            objRESTSQLSubReportPowerBIMeasure.Name = arrPowerBIDataModelMeasures(1, lngCount)
                            objRESTSQLSubReportPowerBIMeasure.DAXExpression = arrPowerBIDataModelMeasures(2, lngCount)
                            objRESTSQLSubReportPowerBIMeasure.FormatString = arrPowerBIDataModelMeasures(3, lngCount)

                            objSubReport.AddPowerBIMeasure(objRESTSQLSubReportPowerBIMeasure)
                        Next
                    End If

                    .AddSubReport(objSubReport)

                    objSubReport = Nothing

                Next

                ' Relationships are attached once to the whole definition, not to each sub report.
                ' They are only present for union reports.
                If IsArray(colRelationships) = True Then
                    For i = LBound(colRelationships, 2) To UBound(colRelationships, 2)

                        Dim objRESTSQLSubReportPowerBIDataModelRelationship As Object = CreateObject("SI.NET45.COM.RestSQLSubReportPowerBIDataModelRelationship")


                        objRESTSQLSubReportPowerBIDataModelRelationship.FromTableName = colRelationships(1, i)
                        objRESTSQLSubReportPowerBIDataModelRelationship.FromColumnName = colRelationships(2, i)
                        objRESTSQLSubReportPowerBIDataModelRelationship.ToTableName = colRelationships(3, i)
                        objRESTSQLSubReportPowerBIDataModelRelationship.ToColumnName = colRelationships(4, i)

                        .AddPowerBIDataModelRelationship(objRESTSQLSubReportPowerBIDataModelRelationship)

                    Next
                End If

            End With

            ' The finished definition is exported through the SQL planner worker of the container
            ' that owns the child at index 1.
            XCast.CastXContainer(GetReport(colChildrenID(1)).MyContainer).MySQLPlannerWorker.ExportRestSQLReportDefinition(objRESTSQLBody)

            objRESTSQLBody = Nothing

            'Clean up
            If blnCopied = True Then
                If DoesFileExist(strExcelWorkbookPath, False) = True Then
                    Kill(strExcelWorkbookPath)
                End If
            End If

            MsgBox("The Report Definition for use in SIRC has been successfuly exported.", MsgBoxStyle.Information, "Created", "", 0)

        End If

    End Sub

    Private Function GetColumnName(ReportColumnName As String) As String
    End Function
#End Region
    ''' <summary>
    ''' The ids of this union report's sub reports in column 0, one row each; column 1 is left for
    ''' the caller. No sub reports give no rows.
    ''' </summary>
    Private Function UnionChildrenReportsIds() As Object(,)
        Dim vIds As Object = GetUnionQueryChildren(Me)
        ' A missing or non-array result gives an array whose upper bound is -1, so callers'
        ' LBound-to-UBound loops run zero times.
        If Not IsArray(vIds) Then Return New Object(-1, 1) {}
        Dim arrIds(UBound(vIds), 1) As Object
        ' Assumes the array from GetUnionQueryChildren starts at index 0.
        For i As Integer = 0 To UBound(vIds)
            arrIds(i, 0) = vIds(i)
        Next
        Return arrIds
    End Function

    ''' <summary>
    ''' Makes the report's Excel template: the query is run for no rows, its headings are rendered
    ''' into a book that is saved, in the template format of its extension, as the report's
    ''' template file. TemplateFile returns the file.
    ''' </summary>
    Public Function MakeTemplate(ByRef TemplateFile As Object) As Boolean
        Dim oExec As New CXLentExec
        Dim oRender As New CXLentRender
        Dim rs As ADODB.Recordset
        TemplateFile = Me.TemplateFile
        ' When the report has no template path, it defaults to the report code with an .xlt
        ' extension in the template folder. For example, code R1 gives R1.xlt there.
        If TemplateFile = "" Then TemplateFile = WrapPath(TemplateFolder) & ReportCode & ".xlt"
        rs = oExec.Exec(XCast.CastXCon(MyConnection).ConnectionString, GetSQL(0), False, -1, 0, Me)
        ' RenderToXL leaves the rendered book as Excel's active workbook, which is why the next
        ' step saves ActiveWorkbook.
        MakeTemplate = oRender.RenderToXL(rs, 0, False)
        ' The recordset is closed before saving, because rendering has already copied what it
        ' needs.
        rs.Close()
        If MakeTemplate Then
            With goIxsaNixFactory.Application.ActiveWorkbook
                ' The file format comes from the extension of TemplateFile, so a path chosen by
                ' the caller sets its own format.
                .SaveAs(TemplateFile, GetExcelFileFormatFromExtension(TemplateFile, True))
                ' Closing with False discards further changes, since the book has just been saved.
                .Close(False)
            End With
        Else
            ' A failed render raises the renderer's last error, so the caller gets an error
            ' instead of a False result.
            Err.Raise(vbObjectError, , oRender.LastError)
        End If
    End Function

End Class
