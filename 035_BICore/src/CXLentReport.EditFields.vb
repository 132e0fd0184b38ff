Option Strict Off
Option Explicit On

Imports PLLIB
Imports PLLIB.enumEditMethod
Imports BICore.ICX_ReportField.eReportFieldType
Imports BICore.ICX_ReportFilterParameter.eFieldValueType
Imports BICore.ICX_DataPumpParameter.ePumpFieldUsage
Imports BICore.modStringFunctions
Imports BICore.ICX_ExcelSheet.eReportFormatType
Imports BICore.Enums
Imports BICore.Constants
Imports BICore.ICX_ReportTable.eTableJoinType
Imports BICore.CXLentReport
Imports BICore.ICX_ReportTable
Imports BICore.ICX_Report.eLinkageType
Imports BICore.ICX_ReportField
Imports BICore.ICX_ReportSortOrder
Imports BICore.CXLConsolParameter
Imports BICore.ICX_ReportLayoutItem.DropBoxTypes
Imports BICore.ICX_TransferDependency.eObjectType
Imports BICore.MSXML

Partial Friend Class CXLentReport
    Implements IBrowsable, IEditable, IDeletable, IDescribable, IDisplay, ICopy, IParseable, ICustomMethods, ISignalUI, IMoveable, IPermissionCheck, _IExposeMandatoryFields
#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Builds a new Collection on every read and returns it as the editor's field list. Keys are
    ''' the field names, and a VB Collection throws ArgumentException when a key is added twice. So
    ''' each key may be added on at most one branch of any path, even when several branches add the
    ''' same column with different captions or edit methods. Fields enumerate in the order the Add
    ''' calls run.
    ''' </summary>
    ReadOnly Property EditFields As Collection Implements PLLIB.IEditable.EditFields
#Enable Warning IDE1006 ' Naming Styles
        Get
            Dim bIsStandardReport As Boolean
            Dim bIsConsolidationReport As Boolean
            Dim bIsSubQueryReport As Boolean
            Dim bIsUnionReport As Boolean
            Dim bIsCubeReport As Boolean
            Dim bIsCubeDefinition As Boolean
            Dim bIsExcelLinkReport As Boolean
            Dim bIsUsingBluePrintTemplate As Boolean
            Dim bIsDataPump As Boolean
            Dim bIsETLScript As Boolean
            Dim bIsDBCloner As Boolean
            Dim bIsETLPackage As Boolean
            Dim bShowXMLOptions As Boolean
            Dim bConsolConnSupported As Boolean
            Dim oFields As Collection
            Dim oField As Cfield
            Dim bFeatureSupported As Boolean
            Dim strObjectName As String
            Dim strHdrLocked As String
            Dim strClearGUID As String
            Dim strShowDistinctOnly As String
            Dim strShowTopRows As String
            Dim strExt As String
            Dim lngMacroLength As Integer

            ' Each kind test runs once here and the flags are reused below. Several later
            ' conditions combine these flags with other checks.
            bIsStandardReport = Me.IsStandardReport()
            bIsConsolidationReport = Me.IsConsolidationReport()
            bIsSubQueryReport = Me.IsSubQueryReport()
            bIsUnionReport = Me.IsUnionReport()
            bIsCubeReport = Me.IsCubeReport()
            bIsCubeDefinition = Me.IsCubeDefinition()
            bIsExcelLinkReport = Me.IsExcelLinkReport()
            bIsUsingBluePrintTemplate = Me.IsUsingBluePrintTemplate()
            bIsDataPump = Me.IsDataPump()
            bIsETLScript = Me.IsETLScript()
            bIsDBCloner = Me.IsDBCloner()
            bIsETLPackage = Me.IsETLPackage()
            bShowXMLOptions = Me.ShowXMLRenderingSupportForReport
            ' Reading EditFields has a side effect. The flag is cleared here on every build and
            ' set again only when the consolidation list field is added. It therefore reflects the
            ' most recent build of the list, not a stored setting.
            Me.mblnUsingConsolidationConnection = False
            strClearGUID = modAddInCLSIDs.GetGeneratorAlias()

            ' Only standard and sub-query reports ask the connection whether it is a tenant
            ' consolidation connection. For every other kind bConsolConnSupported keeps its
            ' default of False, so MyConnection is not cast for them.
            If SupportConsolidationConnections() Then
                If bIsStandardReport Or bIsSubQueryReport Then
                    bConsolConnSupported = XCast.CastXCon(Me.MyConnection).IsTenantConsolidationConnection()
                End If
            Else
                bConsolConnSupported = False
            End If

            ' The first matching kind wins, so a cube definition is always named as such even if
            ' another flag is also set. strObjectName feeds the ID, Name, Locked and Code captions
            ' below.
            If bIsCubeDefinition Then
                strObjectName = GLL("OBJ_CUBE_DEF")
            ElseIf bIsExcelLinkReport Then
                strObjectName = GLL("OBJ_XL_FILE_LINK")
            ElseIf bIsDataPump Then
                strObjectName = GLL("OBJ_ETL_UNIT")
            ElseIf bIsETLScript Then
                strObjectName = GLL("OBJ_ETL_ACTION_SCRIPT")
            ElseIf bIsDBCloner Then
                strObjectName = GLL("OBJ_ETL_DB_SNAPSHOT")
            ElseIf bIsETLPackage Then
                strObjectName = GLL("OBJ_ETL_PACKAGE")
            Else
                strObjectName = GLL("OBJ_REPORT")
            End If

            ' Under BI core the caption comes from the resource with strObjectName substituted for
            ' %1. Otherwise it is plain concatenation: "Report" gives "Report Locked".
            If IsBICore() Then
                strHdrLocked = GRR("REPORT", "REPORT_OBJECT_LOCKED", "%1 Locked", strObjectName)
            Else
                strHdrLocked = strObjectName & " Locked"
            End If

            ' Data loads reuse the distinct_rows and top_rows columns but with load-oriented
            ' captions.
            If bIsDataPump Then
                strShowDistinctOnly = GLL("PROP_LOAD_DISTINCT_ONLY")
                strShowTopRows = GLL("PROP_LOAD_LIMIT_ROWS")
            Else
                strShowDistinctOnly = GLL("PROP_SHOW_DISTINCT_ONLY")
                strShowTopRows = GLL("PROP_SHOW_TOP_ROWS")
            End If
            'UPGRADE_WARNING: Couldn't resolve default property of object oFields
            oFields = New Collection()
            With oFields
                ' Every field is added inside this check. When PermissionCheck returns False, the
                ' property still returns a Collection, but an empty one, never Nothing.
                If PermissionCheck(New Object() {eSecuredActions.ChangeReport, eSecuredActions.ChangeReportCode}, True) Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    .Add(FieldFactory("id", strObjectName & " ID", 3, 100, eDisplayOnlyField, False, Nothing, Nothing, "REPORT"), "id")

                    ' Cube definition names are limited to 24 characters; every other kind allows
                    ' 50.
                    If Me.IsCubeDefinition() Then
                        .Add(FieldFactory("name", strObjectName & " Name", 200, 24, eTextEntry, False, Nothing, Nothing, "REPORT"), "name")
                    Else
                        .Add(FieldFactory("name", strObjectName & " Name", 200, 50, eTextEntry, False, Nothing, Nothing, "REPORT"), "name")
                    End If

                    .Add(FieldFactory("description", "Description", 200, 1000, eTextEntry, False, Nothing, Nothing, "REPORT"), "description")

                    If FeatureSupported(eFeature.SDK_MANIPULATION) Then
                        If bConsolConnSupported Then
                            If Me.IsUnionReport() Or Me.IsStandardReport() Or Me.IsSubQueryReport() Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("extra_1", "Database Consolidation List", 200, 10000, eSDKData, False, Nothing, Nothing, "REPORT"), "extra_1")

                                ' This is the only place the flag becomes True. It stays in step
                                ' with whether "extra_1" is in the returned collection.
                                Me.mblnUsingConsolidationConnection = True
                            End If
                        End If
                    End If

                    If FeatureSupported(eFeature.REPORT_BLUEPRINT_TEMPLATING) Then
                        ' The user documentation link is added only when HelpDocument is
                        ' non-empty. A Nothing value compares as "" in VB and is also skipped.
                        If Me.HelpDocument > "" Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("ME.HelpDocument", "Report User Documentation", 200, 255, eTextLink, False, Nothing, Nothing, "REPORT"), "ME.HelpDocument")
                        End If
                    End If

                    If bIsCubeDefinition Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("ME.DefaultCubeFilePath", "Default Cube File Path", 200, 1000, eDisplayOnlyField, False, Nothing, Nothing, "REPORT"), "ME.DefaultCubeFilePath")

                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("cube_file", "Cube File Name", 200, 255, eSmartSaveDir, False, Nothing, Nothing, "REPORT"), "cube_file")

                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("last_refresh_dt_stamp", "Last Refreshed", 200, 255, eDisplayOnlyField, False, Nothing, Nothing, "REPORT"), "last_refresh_dt_stamp")
                    End If

                    ' "output_template" is added in exactly one of these two branches: as a file
                    ' location for Excel link reports, or as the report template for the kinds the
                    ' inner test allows.
                    If bIsExcelLinkReport Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("output_template", "File Location", 200, 255, eHardFilePath, False, Nothing, Nothing, "REPORT"), "output_template")
                    Else
                        ' The kinds that reach this branch are standard, union, consolidation and
                        ' cube reports.
                        If (Not bIsSubQueryReport) And (Not bIsCubeDefinition) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then
                            ' Excel Template Link:
                            If Me.TemplateFile > "" Then
                                strExt = GetExcelFormatDescription(GetExcelFileFormatFromExtension(Me.TemplateFile, True), True)
                            Else
                                strExt = ""
                            End If
                            ' Both storage-location fields are display-only. The
                            ' HideTemplateStorageLocation session setting suppresses only the
                            ' plain location, never the blueprint one.
                            If bIsUsingBluePrintTemplate Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("ME.TemplateFolder", "Dynamic Template Storage Location", 200, 255, eDisplayOnlyField, False, Nothing, Nothing, "REPORT"), "ME.DynamicTemplePath")
                            Else
                                If GSesh("HideTemplateStorageLocation") = False Then
                                    'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                    .Add(FieldFactory("ME.TemplateFolder", "Template Storage Location", 200, 255, eDisplayOnlyField, False, Nothing, Nothing, "REPORT"), "ME.ME.TemplateFolder")
                                End If
                            End If
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("output_template", GLL("REPORT_TEMPLATE", "Report Template") & IIf(strExt > "", " (" & strExt & ")", ""), 200, 255, eHardFilePath, False, Nothing, Nothing, "REPORT"), "output_template")
                        End If
                    End If

                    ' "params_to_sheet_2" is one column with two captions. Standard and union
                    ' reports see "Parameters on Second Sheet", consolidation and cube reports see
                    ' "Report Information on Second Sheet", and every other kind gets no field.
                    If (Not bIsConsolidationReport) And (Not bIsSubQueryReport) And (Not bIsCubeReport) And (Not bIsCubeDefinition) And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("params_to_sheet_2", "Parameters on Second Sheet", 3, 0, eBooleanYN, False, Nothing, Nothing, "REPORT"), "params_to_sheet_2")
                    ElseIf bIsConsolidationReport Or bIsCubeReport Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("params_to_sheet_2", "Report Information on Second Sheet", 3, 0, eBooleanYN, False, Nothing, Nothing, "REPORT"), "params_to_sheet_2")
                    End If

                    ' Both branches add the same "locked" field. The only kind left without it is
                    ' the Excel link report.
                    If bIsCubeDefinition Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("locked", strHdrLocked, 3, 0, eBooleanYN, (Not bIsDataPump) And (Not bIsETLPackage), Nothing, Nothing, "REPORT"), "locked")
                    ElseIf Not bIsExcelLinkReport Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("locked", strHdrLocked, 3, 0, eBooleanYN, (Not bIsDataPump) And (Not bIsETLPackage), Nothing, Nothing, "REPORT"), "locked")
                    End If

                    ' Reports that use a stored-procedure container also get no distinct-rows
                    ' option.
                    If (Not bIsConsolidationReport) And (Not bIsUnionReport) And (Not bIsETLPackage) And (Not Me.UsesSPContainer) And (Not bIsCubeReport) And (Not bIsCubeDefinition) And (Not bIsExcelLinkReport) And (Not bIsETLScript) And (Not bIsDBCloner) Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("distinct_rows", strShowDistinctOnly, 3, 0, eBooleanYN, Not bIsDataPump, Nothing, Nothing, "REPORT"), "distinct_rows")
                    End If

                    ' The row limit uses the same kind exclusions as distinct rows except the
                    ' container test, and also needs PIVOT_MAX_ROWS. Its length of 5 allows values
                    ' up to 99999.
                    If FeatureSupported(eFeature.PIVOT_MAX_ROWS) Then
                        If (Not bIsConsolidationReport) And (Not bIsUnionReport) And (Not bIsETLPackage) And (Not bIsCubeReport) And (Not bIsCubeDefinition) And (Not bIsExcelLinkReport) And (Not bIsETLScript) And (Not bIsDBCloner) Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("top_rows", strShowTopRows, 3, 5, eUINT, Not bIsDataPump, Nothing, Nothing, "REPORT"), "top_rows")
                        End If
                    End If

                    ' The pump columns change meaning with the object kind. "pump_targ_ddl_create"
                    ' is the pre-load target script for a data load, the whole SQL script for an
                    ' action script, and the pre-extract steps for a database snapshot.
                    ' "pump_key_fields" holds the unique key text for a data load but a source
                    ' connection choice for a snapshot. "pump_targ_sql" is the target SELECT for a
                    ' data load but the source table list for a snapshot. Code that reads these
                    ' columns must branch on the same kind checks.
                    If bIsDataPump Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_conn_name", "Target Connection", 200, 100, eSingleSelectds, False, GetConnections("id"),
                                GetConnections("name"), "REPORT"), "pump_targ_conn_name")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_sql", "Target SQL SELECT Statement (to receive data)", 200, 8000, eLargeScriptWindow, False, Nothing, Nothing, "REPORT"), "pump_targ_sql")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_object_check_exist", "Pre Data Load Script (against Source Connection)", 200, 65000, eScriptWindow, False, Nothing, Nothing, "REPORT"), "pump_targ_object_check_exist")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_ddl_create", "Pre Data Load Script (against Target Connection)", 200, 65000, eScriptWindow, False, Nothing, Nothing, "REPORT"), "pump_targ_ddl_create")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_key_fields", "Target Unique Key (comma separate for Composite key)", 200, 100, eTextEntryBox, False, Nothing, Nothing, "REPORT"),
                        "pump_key_fields")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_target_action", "Data Record Load Method", 3, 1, eSingleSelectds, False,
                             DataPumpLoadActionIDs(), DataPumpLoadActionDescs(), "REPORT"), "pump_target_action")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_truncate_first", "Delete Target Rows before Loading", 3, 1, eBooleanYN, False, Nothing, Nothing, "REPORT"),
                        "pump_targ_truncate_first")

                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("udf_int_3", "Trim String Padding on String Fields", 3, 1, eBooleanYN, False, Nothing, Nothing, "REPORT"),
                        "udf_int_3")

                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_post_scripts", "Post Data Load Script (against Target Connection)", 200, 65000, eScriptWindow, False, Nothing, Nothing, "REPORT"), "pump_post_scripts")
                    ElseIf bIsETLScript Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_conn_name", "Target Connection", 200, 100, eSingleSelectds, False, GetConnections("id"),
                                GetConnections("name"), "REPORT"), "pump_targ_conn_name")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_ddl_create", "SQL Script", 200, 65000, eScriptWindow, False, Nothing, Nothing, "REPORT"), "pump_targ_ddl_create")
                    ElseIf bIsDBCloner Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_key_fields", "Source Connection", 200, 100, eSingleSelectds, False, GetConnections("id"),
                                GetConnections("name"), "REPORT"), "pump_key_fields")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_conn_name", "Target Connection", 200, 100, eSingleSelectds, False, GetConnections("id"),
                                GetConnections("name"), "REPORT"), "pump_targ_conn_name")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_ddl_create", "Pre Data Extract Steps", 200, 65000, eScriptWindow, False, Nothing, Nothing, "REPORT"), "pump_targ_ddl_create")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("pump_targ_sql", "Source Table List (leave blank for all)", 200, 65000, eScriptList, False, Nothing, Nothing, "REPORT"), "pump_targ_sql")
                    End If

                    ' The caption differs for union reports, which format all data sheets rather
                    ' than the first. The field is left out entirely when rendering goes through
                    ' XML.
                    If bIsUnionReport Then

                        If Not RenderViaXML Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("auto_format_sheet_1", "Automatically Format Data Sheets", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "auto_format_sheet_1")
                        End If

                    Else
                        ' Recordset: auto_format
                        If (Not bIsSubQueryReport) And (Not bIsCubeReport) And (Not bIsCubeDefinition) And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then

                            If Not RenderViaXML Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("auto_format_sheet_1", "Automatically Format First Sheet", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "auto_format_sheet_1")
                            End If

                        End If
                    End If

                    ' Uses the same kind exclusions as the first "params_to_sheet_2" branch, so
                    ' only standard and union reports can hide the source data.
                    If (Not bIsConsolidationReport) And (Not bIsSubQueryReport) And (Not bIsCubeReport) And (Not bIsCubeDefinition) And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("hide_sheet_1", "Hide the Source Data in Report", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "hide_sheet_1")
                    End If

                    'Correct condition in case 48782 (SDK 8000 exception)
                    If (Not bIsSubQueryReport) And (Not bIsCubeDefinition) And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("protect_book", "Protect The Output Book", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "protect_book")

                        ' The password field depends on the protect_book value already stored in
                        ' RawData, not on the value just edited. Turning protection on shows the
                        ' password field only after the list is built again.
                        If RawData.Fields("protect_book").Value Then

                            bFeatureSupported = FeatureSupported(eFeature.REPORT_OPEN_BOOK_WITH_PASSWORD)

                            If bFeatureSupported Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("book_pswd", "Output Book Protection Password (Randomly Generated if Blank)", 200, 30,
                                          Switch(bFeatureSupported, ePassword, Not bFeatureSupported, eHidden), True, Nothing, Nothing, "REPORT"), "book_pswd")
                            End If

                        End If

                        ' Run-instance retention appears only when the session's InstancesOption
                        ' is set and the object is not an Excel link or ETL kind.
                        If GSesh("InstancesOption") And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("retain_run_instances", "Retain All Run Instances", 3, 0, IIf(GSesh("InstancesOption"), eBooleanYN, eHiddenField), True, {0, 1}, {"No", "Yes"}, "REPORT"), "retain_run_instances")
                        End If

                        ' The instance audit field appears only when the session's AuditOption is
                        ' set, with the same kind exclusions as run-instance retention.
                        If GSesh("AuditOption") And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("instance_audit", "Keep Original Instance Audit", 3, 0, IIf(GSesh("AuditOption"), eBooleanYN, eHiddenField), True, {0, 1}, {"No", "Yes"},
                        "REPORT"), "instance_audit")
                        End If

                    End If

                    ' The post-run fields below apply only to standard, union, consolidation and
                    ' cube reports. The macro and add-in fields are also skipped under XML
                    ' rendering.
                    If (Not bIsSubQueryReport) And (Not bIsCubeDefinition) And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then
                        If Not RenderViaXML Then

                            bFeatureSupported = FeatureSupported(eFeature.REPORT_RUN_MACROS_ON_COMPLETION)

                            ' The macro field's maximum length comes from GetTextFieldSize on the
                            ' post_macros column, using the bounds 255 and 65000, rather than a
                            ' fixed number.
                            lngMacroLength = GetTextFieldSize(Me.RawData, "post_macros", True, 255, 65000)
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("post_macros", "Run Macros On Completion", 200, lngMacroLength, Switch(bFeatureSupported, eTextEntryBox, Not bFeatureSupported, eHidden), True, Nothing, Nothing, "REPORT"), "post_macros")

                            bFeatureSupported = FeatureSupported(eFeature.ADD_IN_INVOKE_ON_REPORT_OPEN)
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("run_addins", "Run Add-Ins", 200, 10000,
                                        Switch(bFeatureSupported, eAddInsPopup, Not bFeatureSupported, eHidden),
                                        True, Nothing, Nothing, "REPORT"),
                                        "run_addins")
                        End If

                        ' From here on, an unsupported feature hides the field through eHidden
                        ' instead of leaving it out. The key is still present in the collection,
                        ' so code that looks up these keys by name finds them on every edition.
                        bFeatureSupported = FeatureSupported(eFeature.FILE_EXPORT_SUPORT)

                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("output_to", "Generate Output File", 200, 1000, Switch(bFeatureSupported, eSmartSaveDir, Not bFeatureSupported, eHidden), True, Nothing, Nothing, "REPORT"), "output_to")

                        bFeatureSupported = FeatureSupported(eFeature.REPORT_CLOSE_ON_COMPLETION)

                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("close_on_completion", "Close Book on Completion", 3, 0, Switch(bFeatureSupported, eBooleanYN, Not bFeatureSupported, eHidden), True, Nothing, Nothing, "REPORT"), "close_on_completion")

                        bFeatureSupported = FeatureSupported(eFeature.REPORT_BLUEPRINT_TEMPLATING)

                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("udf_chr_2", "Clear Additional Ranges on Save Excel Template", 200, 255, Switch(bFeatureSupported, eTextEntryBox, Not bFeatureSupported, eHidden), True, Nothing, Nothing, "REPORT"), "udf_chr_2")

                        bFeatureSupported = FeatureSupported(eFeature.REPORT_BLUEPRINT_TEMPLATING)

                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("udf_chr_3", "Clear Ranges on Export", 200, 255, Switch(bFeatureSupported, eTextEntryBox, Not bFeatureSupported, eHidden), True, Nothing, Nothing, "REPORT"), "udf_chr_3")
                    End If

                    ' Every kind except cube definitions and Excel link reports gets this field.
                    If (Not bIsCubeDefinition) And (Not bIsExcelLinkReport) Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("published", "Report Hidden", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "published")
                    End If

                    ' At most one "show_in_pastel" caption is chosen, depending on the product and
                    ' licence checks below. Some branches, such as SolutionID 5 and the VIP
                    ' product, add no field at all. The SolutionID numbers are compared as they
                    ' stand.
                    If Not bIsExcelLinkReport Then

                        If IsBICore() Then

                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("show_in_pastel", "Allow Report Viewer and External Access", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                        ElseIf IsIn(New Object() {eLicenseLevel.eDeveloper, eLicenseLevel.eMaster}, GSesh("LicenseLevel")) Then

                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("show_in_pastel", "Make Available via SDK", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                            ' Blueprint templating fields exist only on this Developer/Master
                            ' branch, and only for report kinds other than ETL objects and cube
                            ' definitions.
                            If FeatureSupported(eFeature.REPORT_BLUEPRINT_TEMPLATING) And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsCubeDefinition) And (Not bIsETLPackage) Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("udf_int_2", "Use Template Blue Printing", 3, 1, eBooleanYN, True, Nothing, Nothing, "REPORT"), "udf_int_2")

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("udf_chr_1", "Report User Documentation File", 200, 255, eSmartSaveDir, True, Nothing, Nothing, "REPORT"), "udf_chr_1")

                            End If

                        ElseIf IsIn(New Object() {eLicenseLevel.ePastelHighEnd, eLicenseLevel.ePastelLowEnd}, GSesh("LicenseLevel")) Then

                            ' Under the Pastel licence levels, a SolutionID that matches none of
                            ' these values adds no "show_in_pastel" field.
                            If GSesh("SolutionID") = 18 Or IsPastelV11BIProduct() Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Pastel Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")
                            ElseIf GSesh("SolutionID") = 19 Or IsPastelXpressV11BIProduct() Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Pastel Xpress Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"),
                                                                                                                                                                                                          "show_in_pastel")

                            ElseIf GSesh("SolutionID") = 1 Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Pastel Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")
                            ElseIf GSesh("SolutionID") = 10 Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Pastel Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")
                            ElseIf GSesh("SolutionID") = 4 Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Payroll Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")
                            ElseIf GSesh("SolutionID") = 13 Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Pastel Xpress Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"),
                                                                                                                                                                                                          "show_in_pastel")

                            ElseIf GSesh("SolutionID") = 17 Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Pastel Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                            ElseIf GSesh("SolutionID") = 2 Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Pastel Evolution Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"),
                                                                                                                                                                                                          "show_in_pastel")

                            ElseIf GSesh("SolutionID") = 26 Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Pastel Evolution Payroll Menu", 3, 0, eBooleanYN, True, Nothing, Nothing,
                                                                                                                                                    "REPORT"), "show_in_pastel")

                            End If
                        ElseIf GSesh("SolutionID") = 3 Then

                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("show_in_pastel", "Make Available via SDK", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")
                        ElseIf GSesh("SolutionID") = 6 Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("show_in_pastel", "Make Available via SDK", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                        ElseIf GSesh("SolutionID") = 5 Then
                            ' Nothing.
                        ElseIf IsVIPBIProduct() Then
                            ' Nothing.
                        Else

                            ' Only reached when none of the BI core, licence level or SolutionID
                            ' checks above matched. A product that matches none of these checks
                            ' gets no "show_in_pastel" field.
                            If IsCalvefenVisionBIProduct() Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in Calvefen Vision Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                            ElseIf IsEvdaviaWGE() Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available in WageEasy Menu", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                            ElseIf IsBIEngine() Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available via SDK", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                            ElseIf IsEvdaviaBSM() Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available via SDK", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")
                            ElseIf IsEvdaviaDCS() Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available via SDK", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                            ElseIf IsEvdaviaSIM() Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available via SDK", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                            ElseIf IsAllarixBI() Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("show_in_pastel", "Make Available via Report Viewer", 3, 0, eBooleanYN, True, Nothing, Nothing, "REPORT"), "show_in_pastel")

                            End If
                        End If
                    End If

                    ' Developer and Master licences outside BI core always get all three
                    ' classification fields. Every other case adds each one under its own session
                    ' flag. Each key is added by only one of the two branches.
                    If IsIn(New Object() {eLicenseLevel.eDeveloper, eLicenseLevel.eMaster}, GSesh("LicenseLevel")) And (Not bIsExcelLinkReport) And Not IsBICore() Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("system_code", "System Code Classification", 200, 20, eTextEntry, True, Nothing, Nothing, "REPORT"), "system_code")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("sys_module", "System Module Classification", 200, 20, eTextEntry, True, Nothing, Nothing, "REPORT"), "sys_module")
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("report_code", strObjectName & " Code", 200, 20, eTextEntry, True, Nothing, Nothing, "REPORT"), "report_code")
                    Else
                        If Not bIsExcelLinkReport Then
                            If GSesh("ShowSystemCode") Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("system_code", "System Code Classification", 200, 20, eTextEntry, True, Nothing, Nothing, "REPORT"),
                                                                                                                                                "system_code")
                            End If

                            If GSesh("ShowModuleCode") Then
                                ' The module code becomes display-only for Evolution products in
                                ' trial, and only once a value is already stored. MapNull turns a
                                ' Null column into "", so a Null or empty sys_module stays
                                ' editable.
                                If (IsEvolutionBICProduct() Or IsEvolutionPayrollBICProduct()) And (GSesh("EvoInTrial") = True) And ((MapNull(RawData.Fields("sys_module").Value, "") > "")) Then

                                    'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                    .Add(FieldFactory("sys_module", "System Module Classification", 200, 20, eDisplayOnlyField, True, Nothing, Nothing,
                                             "REPORT"), "sys_module")
                                Else
                                    'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                    .Add(FieldFactory("sys_module", "System Module Classification", 200, 20, eTextEntry, True, Nothing, Nothing, "REPORT"),
                                                                                                                                                   "sys_module")
                                End If
                            End If

                            If GSesh("ShowReportCode") Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("report_code", strObjectName & " Code", 200, 20, eTextEntry, True, Nothing, Nothing, "REPORT"),
                                                                                                                                               "report_code")
                            End If
                        End If
                    End If


                    ' The access level field is a visible single-select only when the session's
                    ' user access level ID equals 5. Otherwise it is added as eHiddenField, so the
                    ' key exists either way. The ShowVIPFeatures branch always adds it as a
                    ' visible select.
                    If FeatureSupported(eFeature.USE_USER_LIST_SECURITY) And (Not bIsExcelLinkReport) Then
                        If IsBICore() Then
                            If GIntegrator.FeatureSupport.UseUserLevelSecurityMode Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("access_level", "User Access level required to Run Report", 3, 1,
                                                  IIf(GSesh("@USER_ACCESS_LEVEL_ID@") = 5, eSingleSelectds, eHiddenField), True,
                                                  GetSecurityLevelIDs(), GetSecurityLevelDescs(), "REPORT"), "access_level")

                            End If
                        Else
                            If IsVIPBIProduct() Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("access_level", "User Access level required to Run Report", 3, 1,
                                                  IIf(GSesh("@USER_ACCESS_LEVEL_ID@") = 5, eSingleSelectds, eHiddenField), True,
                                                  GetSecurityLevelIDs(), GetSecurityLevelDescs(), "REPORT"), "access_level")

                            ElseIf IsEvdaviaWGE() Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("access_level", "User Access level required to Run Report", 3, 1,
                                                  IIf(GSesh("@USER_ACCESS_LEVEL_ID@") = 5, eSingleSelectds, eHiddenField), True,
                                                  GetSecurityLevelIDs(), GetSecurityLevelDescs(), "REPORT"), "access_level")

                            ElseIf GSesh("ShowVIPFeatures") Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("access_level", "User Access level required to Run Report", 3, 1, eSingleSelectds, True,
                                                  GetSecurityLevelIDs(), GetSecurityLevelDescs(), "REPORT"), "access_level")
                            End If
                        End If
                    End If

                    ' Under BI core the caption is taken from the white-labelling alias rather
                    ' than a fixed string.
                    If FeatureSupported(eFeature.REPORT_BLUEPRINT_TEMPLATING) And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then

                        If IsVIPBIProduct() Then
                            If GSesh("ShowVIPFeatures") Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("udf_int_1", "Apply VIP Field Aliasing to Pivot Tables", 3, 1, eBooleanYN, True, Nothing, Nothing, "REPORT"), "udf_int_1")
                            End If
                        ElseIf IsBICore() Then
                            ' Either the session setting or the integrator feature flag is enough
                            ' to show the field.
                            If GSesh("ShowOptionalPostRunProperty") Or GIntegrator.FeatureSupport.MakePostRunEventOptionalOnReports Then
                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("udf_int_1", GIntegrator.WhiteLabelling.PostRunEventOptionalOnReportsAlias, 3, 1, eBooleanYN, True, Nothing, Nothing,
                                                                   "REPORT"), "udf_int_1")
                            End If
                        End If
                    End If


                    If FeatureSupported(eFeature.REPORT_FUNCTIONAL_GUID) Then

                        ' ETL kinds, cube definitions and the Auditor product always show the
                        ' functional GUID when the feature is supported. Everything else shows it
                        ' only under a Master or Developer licence.
                        If IsDataPump() Or IsETLScript() Or IsDBCloner() Or IsCubeDefinition() Or IsETLPackage() Or IsEvdaviaAuditorProduct() Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("functional_guid", "Object Functional GUID", 200, 36, eSpecialForm, True, Nothing, Nothing,
                                          "REPORT"),
                                          "functional_guid")
                        ElseIf GSesh("LicenseLevel") = eLicenseLevel.eMaster Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("functional_guid", "Object Functional GUID", 200, 36, eSpecialForm, True, Nothing, Nothing,
                                          "REPORT"),
                                          "functional_guid")
                        ElseIf GSesh("LicenseLevel") = eLicenseLevel.eDeveloper Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("functional_guid", "Object Functional GUID", 200, 36, eSpecialForm, True, Nothing, Nothing,
                                          "REPORT"),
                                      "functional_guid")

                        End If

                    End If

                    ' bShowXMLOptions was read once at the start of the build from
                    ' ShowXMLRenderingSupportForReport.
                    If bShowXMLOptions Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("render_method", "Use Excel 2007 Open XML Rendering", 3, 0, eBooleanYN, True, Nothing, Nothing,
                                                                                                                                      "REPORT"), "render_method")
                    End If

                    If FeatureSupported(eFeature.LOCK_SECURE_REPORTS) Then

                        If (Not bIsExcelLinkReport) Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("unlock_report_on_copy", "Unlock Report on copy", 3, 0, eBooleanYN, True, Nothing, Nothing,
                                              "REPORT"), "unlock_report_on_copy")
                        End If

                    End If

                    ' The dependency flag is left out on the IsAllarixBI55 edition and for every
                    ' kind except standard, union and consolidation reports. Its caption is built
                    ' from the REQUIRES_OBJECT resource together with the generator alias.
                    If FeatureSupported(eFeature.APPLICATION_HARD_DEPENDENCY_ON_OBJECTS) Then
                        If Not IsAllarixBI55() Then

                            If (Not bIsSubQueryReport) And (Not bIsCubeDefinition) And (Not bIsCubeReport) And (Not bIsExcelLinkReport) And (Not bIsDataPump) And (Not bIsETLScript) And (Not bIsDBCloner) And (Not bIsETLPackage) Then

                                'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                .Add(FieldFactory("extra_int_1", GLL("REQUIRES_OBJECT", strClearGUID), 3, 0, eBooleanYN, True, Nothing, Nothing, ""),
                                                                                                                                                                                     "extra_int_1")
                            End If

                        End If

                    End If

                    ' This field is grouped under "CONTAINER" rather than "REPORT".
                    If SupportsShowHideReportsInConsolMode Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Add(FieldFactory("extra_int_2", GLL("SHOW_REPORT_ONLY_IN_CONSOLIDATION_MODE"), 3, 0, eBooleanYN, True, Nothing, Nothing,
                                      "CONTAINER"), "extra_int_2")

                    End If

                    ' Each revision-related field below is controlled by its own session setting,
                    ' so any subset can appear.
                    If FeatureSupported(eFeature.REPORT_INTERNAL_REVISION) Then

                        If GSesh("IncrementVersionOnExport") Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("extra_2", GLL("REPORT_INTERNAL_REVISION_NUMBER"), 200, 255, eTextData, True, Nothing, Nothing,
                                  ""),
                                  "extra_2")
                        End If

                        ' Lookup lists take the lookup file path from the session as a one-element
                        ' array.
                        If GSesh("RequirereportFunctionalType") Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("extra_3", GLL("REPORT_FUNCTIONAL_TYPE"), 200, 255, eLookupList, True,
                                          {GSesh("ReportFunctionalTypeLookupFile")}, Nothing, ""),
                                          "extra_3")
                        End If

                        If GSesh("RequireTargetConnectionSpecifier") Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("extra_4", GLL("REPORT_TARGET_IMPORT_CONNECTION"), 200, 255, eLookupList, True,
                                  {GSesh("TargetConnectionSpecifierFile")}, Nothing, ""),
                                  "extra_4")
                        End If

                        If GSesh("RequireTargetFolderSpecifier") Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object oFields().Add. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            .Add(FieldFactory("extra_5", GLL("REPORT_TARGET_IMPORT_FOLDER"), 200, 255, eLookupList, True,
                                  {GSesh("TargetFolderSpecifierFile")}, Nothing, ""),
                                  "extra_5")
                        End If

                    End If
                End If

            End With

            ' Returns the collection even when nothing was added.
            EditFields = oFields

        End Get
    End Property
End Class
