' Builds and opens the recordset used to browse reports, seeks a report within it, dispatches
' named custom actions, and deletes a report together with its template file, schedule rows, child
' objects and tenant access records. Refresh assembles a SELECT from fixed columns plus
' feature-gated ones, picks the FROM and WHERE by the kind of parent and the browse flags, then
' passes the text through licensing and tenant filters before opening an updateable recordset into
' rstData. SSeek and the group filter both act on that rstData, so Refresh must run first. Delete
' checks permissions and gets confirmations before it removes anything.
Imports ADODB
Imports PLLIB
Imports BICore.Enums

Partial Friend Class CXLentReport
    Implements IBrowsable
    Implements IEditable
    Implements IDeletable
    Implements IDescribable
    Implements IDisplay
    Implements ICopy
    Implements IParseable
    Implements ICustomMethods
    Implements ISignalUI
    Implements IMoveable
    Implements IPermissionCheck
    Implements _IExposeMandatoryFields


    Public Sub Refresh() Implements IBrowsable.Refresh
        Dim strSQL As String
        Dim strTables As String
        Dim strWhere As String

        ' Level follows nesting depth: a root report is 0 and a child is one deeper than its
        ' parent, so a parent at Level 2 gives 3.
        If Not moParent Is Nothing Then
            Me.Level = moParent.Level + 1
        Else
            Me.Level = 0
        End If

        ' An open recordset is closed before rstData is replaced by the one opened below.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        ' Base columns always present; each feature block below starts with its own leading comma,
        ' so any mix of enabled features still yields a valid column list.
        strSQL = "SELECT " & vbNewLine &
                    "rp.ID, " & vbNewLine &
                    "rp.name, " & vbNewLine &
                    "rp.Description, " & vbNewLine &
                    "rp.published, " & vbNewLine &
                    "rp.output_template, " & vbNewLine &
                    "rp.distinct_rows, " & vbNewLine &
                    "rp.auto_format_sheet_1, " & vbNewLine &
                    "rp.params_to_sheet_2, " & vbNewLine &
                    "rp.hide_sheet_1, " & vbNewLine &
                    "rp.protect_book, " & vbNewLine &
                    "rp.retain_run_instances, " & vbNewLine &
                    "rp.instance_audit, " & vbNewLine &
                    "rp.locked, " & vbNewLine &
                    "rp.add_dt_stamp, " & vbNewLine &
                    "rp.mod_dt_stamp " & vbNewLine

        If FeatureSupported(eFeatureConstants.eCubeFiles) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.cube_file "
            strSQL = strSQL & ", " & vbNewLine & "rp.last_refresh_dt_stamp "
            strSQL = strSQL & ", " & vbNewLine & "rp.locked_pswd "
            strSQL = strSQL & ", " & vbNewLine & "rp.top_rows "
        End If
        If FeatureSupported(eFeatureConstants.eDATATOOLSReports) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.pump_targ_conn_name "
            strSQL = strSQL & ", " & vbNewLine & "rp.pump_targ_sql "
            strSQL = strSQL & ", " & vbNewLine & "rp.pump_targ_truncate_first "
            strSQL = strSQL & ", " & vbNewLine & "rp.pump_targ_object_check_exist "
            strSQL = strSQL & ", " & vbNewLine & "rp.pump_targ_ddl_create "
            strSQL = strSQL & ", " & vbNewLine & "rp.pump_post_scripts "
            strSQL = strSQL & ", " & vbNewLine & "rp.pump_target_action "
            strSQL = strSQL & ", " & vbNewLine & "rp.pump_key_fields "
        End If
        If FeatureSupported(eFeatureConstants.eCoreInterface) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.functional_guid "
        End If
        If FeatureSupported(eFeatureConstants.eImageWriler) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.render_method "
        End If
        If FeatureSupported(eFeatureConstants.eLIVE) Then
            strSQL = strSQL & ", " & vbNewLine & "unlock_report_on_copy "
        End If
        If FeatureSupported(eFeatureConstants.ePostMacros) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.post_macros "
        End If
        If FeatureSupported(eFeatureConstants.eSpooling) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.output_to "
        End If
        If FeatureSupported(eFeatureConstants.eCloseOnCompletion) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.close_on_completion "
        End If
        If FeatureSupported(eFeatureConstants.eConsolidator) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.consolidator "
        End If
        If FeatureSupported(eFeatureConstants.eAddins) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.run_addins "
        End If
        If FeatureSupported(eFeatureConstants.ePubPass) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.BOOK_PSWD "
        End If
        If FeatureSupported(eFeatureConstants.eReportModule) Then
            ' One feature switch adds four module-related columns at once, including
            ' show_in_pastel used by the integrated-only filters.
            strSQL = strSQL & ", " & vbNewLine & "rp.sys_module, rp.system_code, rp.report_code, rp.show_in_pastel "
        End If
        If FeatureSupported(eFeatureConstants.eAccessLevels) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.access_level "
        End If
        If FeatureSupported(eFeatureConstants.eUDFsonSecondaryObjects) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.udf_int_1, rp.udf_int_2, rp.udf_int_3, rp.udf_chr_1, rp.udf_chr_2, rp.udf_chr_3 "
        End If
        If FeatureSupported(eFeatureConstants.eReportCategories) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.extra_1 "
        End If
        If FeatureSupported(eFeatureConstants.eCubeChangePage) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.extra_2 "
            strSQL = strSQL & ", " & vbNewLine & "rp.extra_3 "
            strSQL = strSQL & ", " & vbNewLine & "rp.extra_4 "
            strSQL = strSQL & ", " & vbNewLine & "rp.extra_5 "
        End If
        If FeatureSupported(eFeatureConstants.eCubeAction) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.extra_int_1 "
        End If
        If FeatureSupported(eFeatureConstants.eCubeSecurity) Then
            strSQL = strSQL & ", " & vbNewLine & "rp.extra_int_2 "
        End If

        ' Three query shapes follow: a group parent joins group_detail, any other parent lists all
        ' reports, and no parent starts an open WHERE that the type flags then narrow.
        If Not moParent Is Nothing Then

            If TypeOf moParent Is CXLentGroup Then

                ' Group-detail columns get a gd_ prefix so they stay apart from report columns of
                ' the same name (id, add_dt_stamp, mod_dt_stamp) and so the recordset filter after
                ' opening can name gd_group_id.
                strSQL = strSQL & ", " & vbNewLine & "gd.id AS gd_id, " & vbNewLine & _
                                           "gd.group_id AS gd_group_id, " & vbNewLine & _
                                           "gd.member_id AS gd_member_id, " & vbNewLine & _
                                           "gd.member_type AS gd_member_type, " & vbNewLine & _
                                           "gd.add_dt_stamp AS gd_add_dt_stamp, " & vbNewLine & _
                                           "gd.mod_dt_stamp AS gd_mod_dt_stamp " & vbNewLine

                ' strTables starts unset, so this concatenation yields just " report rp" before
                ' the join is wrapped around it.
                strTables = strTables & " report rp" & vbNewLine

                strTables = "(" & strTables & _
                                "INNER JOIN group_detail gd " & vbNewLine & _
                                    "ON rp.id = gd.member_id )" & vbNewLine

                ' OLAP launch mode or cube-definition browsing admits the broader report member
                ' type; otherwise only the strict report member type is matched.
                If (eLaunchMode = eRunMode.eOLAP) Or BrowseCubeDefsOnly Then
                    strWhere = strWhere & "member_type = " & GroupMemberTypes.eReportGT & vbNewLine
                Else
                    strWhere = strWhere & "member_type = " & GroupMemberTypes.eReportGTStrict & vbNewLine
                End If

                ' The ETL, cube-definition and standard-only flags are tested in that order and
                ' only the first set one applies; here standard includes query reports, unlike the
                ' no-parent branch.
                If mblnETLObjectsOnly Then
                    strWhere = strWhere & "AND ((rp.consolidator = " & ReportTypes.eTransform & ") OR (rp.consolidator = " & ReportTypes.ePump & ") OR (rp.consolidator = " & ReportTypes.ePumpTransform & "))" & vbNewLine
                ElseIf mblnCubeDefsOnly Then
                    strWhere = strWhere & "AND (rp.consolidator = " & ReportTypes.eCubeDef & ") " & vbNewLine
                ElseIf mblnStandardReportsOnly Then
                    strWhere = strWhere & "AND (rp.consolidator = " & ReportTypes.eStandard & " OR rp.consolidator = " & ReportTypes.eQuery & " OR rp.consolidator = " & ReportTypes.ePerspective & " OR rp.consolidator IS NULL) " & vbNewLine
                End If

                ' Hidden reports are dropped unless hidden reports are shown globally or this
                ' object overrides the hidden flag.
                If Not gblnShowHiddenReports And Not mblnOverRideHiddenFlag Then

                    strWhere = strWhere & "AND (rp.published <> " & CInt(eReportPublishedStatus.eHiddenPStatus) & ") " & vbNewLine

                End If

                ' Change made in Rev 6.2.1.5 Page 4 as agreed (meeting 09/11/2009)
                If ((GSesh("PastelRepsOnly") = "True") Or (GSesh("IntegratedRepsOnly") = True)) And Not mblnOverRidePastelOnlyFlag Then

                    strWhere = strWhere & "AND (rp.show_in_pastel = -1) " & vbNewLine

                End If

                ' When consolidation-mode show/hide is supported, an empty row mask keeps only
                ' reports with extra_int_2 = -1, and any row mask keeps those with 0 or null.
                If SupportsShowHideReportsInConsolMode Then
                    If GSesh("@ROWMASK@") <= "" Then
                        strWhere = strWhere & "AND (rp.extra_int_2 = -1) " & vbNewLine
                    Else
                        strWhere = strWhere & "AND (rp.extra_int_2 = 0 OR rp.extra_int_2 IS NULL) " & vbNewLine
                    End If
                End If

                strSQL = strSQL & " FROM " & strTables
                ' The WHERE keyword is added only when some condition was built; in this branch
                ' the member_type condition is always present.
                If Len(Trim(strWhere)) > 0 Then
                    strSQL = strSQL & " WHERE " & strWhere
                End If

            Else

                ' A parent that is not a group gets no membership join, so the integrated-only
                ' clause here must open the WHERE itself.
                strSQL = strSQL & "FROM report rp" & vbNewLine

                ' Change made in Rev 6.2.1.5 Page 4 as agreed (meeting 09/11/2009)
                If ((GSesh("PastelRepsOnly") = "True") Or (GSesh("IntegratedRepsOnly") = True)) And Not mblnOverRidePastelOnlyFlag Then

                    strSQL = strSQL & " WHERE (rp.show_in_pastel = -1) " & vbNewLine

                End If

            End If

        Else

            ' The always-true condition lets every following filter begin with AND whichever of
            ' them apply.
            strSQL = strSQL & "FROM report rp" & vbNewLine & "WHERE (1 = 1) " & vbNewLine

            ' Without a parent, standard-only also admits transform, pump, pump-transform and
            ' document types plus null, but not query.
            If mblnStandardReportsOnly Then
                strSQL = strSQL & "AND (rp.consolidator = " & ReportTypes.eStandard & " OR rp.consolidator = " & ReportTypes.ePerspective & " OR rp.consolidator = " & ReportTypes.eTransform &
                            " OR rp.consolidator = " & ReportTypes.ePump & " OR rp.consolidator = " & ReportTypes.ePumpTransform &
                            " OR rp.consolidator = " & ReportTypes.eDocument & " OR rp.consolidator IS NULL) " & vbNewLine
            End If

            If mblnCubeDefsOnly Then
                strSQL = strSQL & "AND (rp.consolidator = " & ReportTypes.eCubeDef & ") " & vbNewLine
            End If
            ' Restricts to transform and pump units; pump-transform is not included here.
            If mblnETLSubUnitsOnly Then
                strSQL = strSQL & "AND ((rp.consolidator = " & ReportTypes.eTransform & ") OR (rp.consolidator = " & ReportTypes.ePump & "))" & vbNewLine
            End If
            ' Excludes the ETL types and one further type code while still keeping rows whose
            ' consolidator is null.
            If mblnExcludeETLSubUnitsInBrowse Then
                strSQL = strSQL & "AND ((rp.consolidator <> " & ReportTypes.eTransform & ") AND (rp.consolidator <> " & ReportTypes.ePump & ") AND (rp.consolidator <> " & ReportTypes.ePumpTransform & ") AND (rp.consolidator <> " & 10 & ") OR rp.consolidator IS NULL)" & vbNewLine
            End If

            If Not gblnShowHiddenReports And Not mblnOverRideHiddenFlag Then

                ' The hidden-report clause continues the WHERE that follows the FROM.
                strSQL = strSQL & "AND (rp.published <> " & eReportPublishedStatus.eHiddenPStatus & ") " & vbNewLine

            End If

            If ((GSesh("PastelRepsOnly") = "True") Or (GSesh("IntegratedRepsOnly") = True)) And Not mblnOverRidePastelOnlyFlag Then

                ' This clause continues the WHERE that follows the FROM.
                strSQL = strSQL & "AND (rp.show_in_pastel = -1) " & vbNewLine

            End If

        End If

        ' Licensing screening runs on the finished WHERE before ORDER BY is appended.
        If ISEvolutionBICProduct() Or IsEvolutionPayrollBICProduct() Then
            strSQL = AppendEvolutionModuleLicensingScreen(strSQL, "rp")
        End If


        ' Ordering by name then id keeps reports that share a name in a stable order.
        strSQL = strSQL & "ORDER BY rp.name, rp.id" & vbNewLine
        strSQL = strSQL & ";" & vbNewLine

        'Change made for Tenant Plugin
        If Not GetTenant() Is Nothing Then
            ' The tenant filter receives the complete statement, including ORDER BY and
            ' terminator, together with the join it needs to the tenant access view.
            strSQL = GetTenant().FilterSQLForTenant(strSQL, eMetaDataObjectType.Report, "tenant_id", True, "LEFT JOIN vw_tenant_report_acc ta ON rp.id = ta.object_id")
        End If


        ' The recordset is opened updateable against the report table, so edits made through
        ' rstData can be written back.
        rstData = GData.GetUpdateableRecordset(strSQL, "report")

        If Not moParent Is Nothing Then
            If TypeOf moParent Is CXLentGroup Then
                ' The SQL itself does not restrict group_id, so this client-side filter is what
                ' limits rows to members of the parent group; without it members of every group
                ' would be listed.
                rstData.Filter = " gd_group_id = " & Me.Parent.ID
            End If
        Else
            ' A caller-supplied filter applies only when browsing without a parent.
            If mstrFilter > "" Then
                rstData.Filter = mstrFilter
            End If
        End If
    End Sub

    Public Function SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek

        ' Clearing the filter lets the seek reach any report, not only those in the current group
        ' or custom filter; the recordset stays unfiltered afterwards.
        rstData.Filter = FilterGroupEnum.adFilterNone
        rstData.MoveFirst()

        SeekRecordsetByFieldValue(rstData, "ID", ID)

        ' The result depends on SeekRecordsetByFieldValue leaving the cursor at EOF when no row
        ' has that ID.
        SSeek = Not rstData.EOF
    End Function

    ''' <summary>
    ''' Dispatches a custom action by its string name; any name not listed raises an error carrying
    ''' that name.
    ''' </summary>
    Public Sub ExecMethod(ByVal Name As Object) Implements ICustomMethods.ExecMethod

        Select Case Name
            Case "Export"
                AssertFeatureExpired(eTrialableFeautures.eExportReport)
                ExportRep("", "", True, True, False)
            ' The protected export differs from Export only in its final argument and is allowed
            ' only when ReportOwnedByCompany is true; otherwise a not-owned error is raised.
            Case "ExportProtect"
                AssertFeatureExpired(eTrialableFeautures.eExportReport)
                If ReportOwnedByCompany Then
                    ExportRep("", "", True, True, True)
                Else
                    GLOB.AXLentAdmin.Errors("CONTAINERS_NOT_OWNED_BY_EXPORTER").RaiseMe()
                End If
            Case "GenScheduleCmd"
                GenerateSchedulingCommand()
            Case "CleanTemplatePivotFields"
                ScrubTemplate()
            Case "ClearHistory"
                ClearHistory()
            Case "LogRequest"
                LogRequest()
            Case "ConvertToDataPump"
                ConvertToDataPump()
            Case "ScheduleReport"
                ScheduleReport()
            Case "PrivatiseReport"
                PrivatiseReport()
            Case "RunViaSaas"
                ' Opens a URL built from session settings, replacing %1 in the parameter string
                ' with this report's ID; for example parameters "rid=%1" and ID 42 give
                ' "site/page?rid=42".
                ShellToFileIntelligent(GSesh("SAAS_SITE_URL") & "/" & GSesh("SAAS_DCS_PAGE") & "?" & Replace(CStr(GSesh("SAAS_DCS_PARAMS")), "%1", CStr(ID)))
            Case "ExportSIRCReportDefinition"
                ExportSIRCReportDefinition()
            Case Else
                Err.Raise(vbObjectError, "", "Unsupported method " & Name & " was called.")
        End Select

    End Sub

    ''' <summary>
    ''' Despite the action's name, the report type is changed to the transform type.
    ''' </summary>
    Public Sub ConvertToDataPump()
        ChangeReportType(Me.ID, ReportTypes.eTransform)
    End Sub


    Public Sub Delete() Implements IDeletable.Delete

        ' Both deletion and load permissions are checked before any prompt or change.
        AssertPermissionCheck(New Object() {eSecuredActions.ReportDeletion, eSecuredActions.ReportLoad}, -1)

        ' The ID is captured first so the tenant-access cleanup at the end uses it after the
        ' report and its children have been deleted.
        Dim intID As Integer = Me.ID

        Dim strOutputTemplate As String = CStr(MapNull(RawData.Fields("output_template").Value, ""))

        Dim blnDeleteTemplate As Boolean

        ' With the prompt bypassed, the template is deleted whenever one is named; otherwise
        ' ShouldDeleteTemplate decides from the ID and template name.
        If mblnByPassDeleteTemplateOnDeletPrompt Then
            If strOutputTemplate > "" Then
                blnDeleteTemplate = True
            Else
                blnDeleteTemplate = False
            End If

        Else
            blnDeleteTemplate = ShouldDeleteTemplate(intID, strOutputTemplate)
        End If

        Dim blnOKToDelete As Boolean

        ' Union membership is checked before sub-query membership, so a report used in both gets
        ' only the union question; a report used in neither is deleted without asking.
        If GetUnionRepMemberShipCount(Me.ID) > 0 Then

            blnOKToDelete = GLOB.AXLentAdmin.AskYesNoQuestion("REPORT_USED_IN_UNIONS", Nothing, "") = MsgBoxResult.Yes
        Else
            If GetSubQueryMemberShipCount(Me.ID) > 0 Then
                blnOKToDelete = GLOB.AXLentAdmin.AskYesNoQuestion("REPORT_USED_IN_SUB_QUERY", Nothing, "") = MsgBoxResult.Yes
            Else
                blnOKToDelete = True
            End If
        End If

        If blnOKToDelete Then
            'Delete the report and all children objects.
            'Remember to delete the template if it was specified - i.e. no other reports are accessing it
            If blnDeleteTemplate Then
                Try
                    ' With absolute pathing the template name is joined to the default template
                    ' path, e.g. path "C:\T\" and template "a.xlt" give "C:\T\a.xlt"; otherwise
                    ' the stored name is used as the full path.
                    If CBool(GSesh("AbsolutePathing")) Then
                        Kill(GSesh("DefaultTemplatePath") & strOutputTemplate)
                    Else
                        Kill(strOutputTemplate)
                    End If
                Catch objEx As System.IO.FileNotFoundException
                    ' A template that is already gone needs no deleting.
                Catch objEx As System.IO.DirectoryNotFoundException
                    ' Nor does one whose folder is gone.
                Catch objEx As System.IO.IOException
                    ' Any other IOException is mapped to VB runtime error 70, which is Permission
                    ' denied. Other exceptions propagate unchanged.
                    Err.Raise(70)
                End Try
            End If

            Dim tblSimpleSchedule As String = "simple_schedule"

            ' Schedule rows are removed only when the simple_schedule table exists in the
            ' connected database.
            If DoesTableExist(tblSimpleSchedule, GData.Connection) = True Then
                GData.ExecTransaction("DELETE FROM simple_schedule WHERE report_id = " & Me.ID)
            End If

            'Delete the report and all children objects.
            DeleteIBrowsableAndChildren(CType(Me, IBrowsable), Nothing)

        Else
            ' A declined confirmation is reported as a USER_CANCELLED error rather than returning
            ' quietly.
            GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
        End If

        ' Delete tenant access if exists
        DeleteAllTenantAccessRecordsForObject(intID, eMetaDataObjectType.Report, -1)

    End Sub

End Class
