' Checks a report definition before it runs and reports each failed rule by calling RaiseMe on a
' named entry of GLOB.AXLentAdmin.Errors. It first picks the template file to verify. It then
' applies checks chosen by report kind: cube definitions; single-source reports (container,
' display fields, expressions, DISTINCT and subquery support); subquery reports; union, ETL and
' fusion reports with their child reports; and cube reports. After that come mandatory-field,
' licensing, Excel-generator and user-access checks. Most rules are counts or lookups on
' report_entity rows keyed by Me.ID, read through GData.
Imports System.Runtime.InteropServices
Imports ADODB
Imports PLLIB.CError
Imports System.IO
Imports PLSERIALLib.CKeyCypher
Imports PLSERIALLib.CSerial
Imports System.Text.RegularExpressions


Partial Friend Class CXLentReport

#Region "Public Methods"

    ''' <summary>
    ''' blnDoCheck gates the cube-file checks: the .cub extension, another definition writing the
    ''' same file, and the overwrite question. blnIsExportReport is passed to AssertMandatoryFields
    ''' and also stops the missing-catalog-list error. Neither argument is assigned here, despite
    ''' ByRef.
    ''' </summary>
    Public Sub PreRunAssertions(Optional ByRef blnDoCheck As Boolean = True, Optional ByRef blnIsExportReport As Boolean = False)
        Dim strTemplateFile As String

        ' With a blueprint template, TemplateFile wins if it exists on disk, otherwise
        ' BluePrintTemplateFile is used. So if both are missing, MISSING_TEMPLATE below names the
        ' blueprint path.
        If IsUsingBluePrintTemplate() Then
            If DoesFileExist(TemplateFile, False) Then
                strTemplateFile = TemplateFile
            Else
                strTemplateFile = BluePrintTemplateFile
            End If
        Else
            strTemplateFile = TemplateFile
        End If

        'Check if BI Engine is Activated
        If Not (IsBIEngine()) Then
            'PASS 0 - Assert that if specified, the product supports it
            If IsDataPump() Then
                ' The data-pump configuration is asserted only when the BI engine is not active.
                AssertDataPumpConfigured()
            End If
        End If

        Dim strSql As String
        Dim varID As Object
        Dim oReport As CXLentReport
        Dim oBrowseReport As PLLIB.IBrowsable
        Dim oContainer As PLLIB.IBrowsable
        Dim oConnectionType As PLLIB.IBrowsable
        Dim oConnection As PLLIB.IBrowsable
        Dim rs As ADODB.Recordset
        Dim rs2 As ADODB.Recordset = Nothing
        Dim sSQLCEBookmark As Object = Nothing
        Dim iReportEntityID As Integer
        Dim varConsolidator As Short
        Dim varComparator As Object
        Dim oMandatory As _IExposeMandatoryFields

        'If the report is using a template file

        ' please check that it exists
        If strTemplateFile > "" Then
            ' A String compared with > "" is false for both "" and Nothing, so a report without a
            ' template skips the existence test.
            If Not (DoesFileExist(strTemplateFile, False)) Then
                GLOB.AXLentAdmin.Errors("MISSING_TEMPLATE").RaiseMe(strTemplateFile)
            End If
        End If

        ' A separate instance acts as a browser over other report rows, so filtering and
        ' refreshing it leaves Me untouched.
        oReport = New CXLentReport

        'If the report is a Cube Definition....

        If IsCubeDefinition() Then


            Dim strCubeFile As String = Nothing
            Dim iCount As Integer

            Dim fldTemp As ADODB.Field

            If blnDoCheck Then

                'Check if the cube file has a .CUB extension
                strCubeFile = CubeFile
                ' Only the last four characters are compared with ".cub", so a file name without
                ' any extension fails here.
                If Right(strCubeFile, 4) <> ".cub" Then
                    GLOB.AXLentAdmin.Errors("INVALID_CUBE_EXT").RaiseMe(strCubeFile)
                End If

                'Check if NOT more than one cube def acts on the same cube
                oBrowseReport = oReport
                ' Single quotes in the path are doubled so the path stays one SQL literal, and the
                ' report's own ID is excluded. Any row left means another cube definition targets
                ' the same file; the error names that report.
                oReport.Filter_Renamed = "cube_file = '" & Replace(strCubeFile, "'", "''") & "' AND id <> " & CStr(Me.ID)
                oBrowseReport.Refresh()
                If (Not oBrowseReport.EOF) Then
                    GLOB.AXLentAdmin.Errors("CUBE_OUTPUT_CONFLICT").RaiseMe(strCubeFile, oBrowseReport.Name)
                End If
            End If

            'Check if each Dimension has at least one Level
            strSql = "SELECT * FROM report_entity " & _
                "WHERE report_id = " & CStr(Me.ID) & " AND report_entity_type_id = " & _
                enumCXLentReportEntityType.eDimension

            ' Every dimension of this cube definition must own at least one level row whose
            ' dimension_id is the dimension's id. Example: dimension id 7 with no matching level
            ' rows gives CUBEDEF_NO_LEVELS with that dimension's name.
            rs = CType(GData.GetDataRecordset(strSql), ADODB.Recordset)

            If rs.EOF Then
                GLOB.AXLentAdmin.Errors("CUBEDEF_NO_DIMENSIONS").RaiseMe(Name)
            Else
                Do While Not rs.EOF
                    strSql = "SELECT COUNT(*) FROM report_entity " & _
                        "WHERE report_id = " & CStr(Me.ID) & " AND " & _
                        "report_entity_type_id = " & _
                        enumCXLentReportEntityType.eLevel & _
                        " AND dimension_id = " & rs.Fields("id").Value


                    ' GetDataValue returns the single COUNT(*) value, converted with CInt.
                    iCount = CInt(GData.GetDataValue(strSql))
                    If iCount = 0 Then
                        With GLOB.AXLentAdmin.Errors("CUBEDEF_NO_LEVELS")
                            fldTemp = rs.Fields("name")
                            .RaiseMe(fldTemp.Value)
                        End With

                    End If
                    rs.MoveNext()
                Loop
            End If

            'CLOSE dimensions recordset
            rs = Nothing

            'Check if there is any Measures
            strSql = "SELECT COUNT(*) FROM report_entity " & _
                "WHERE report_id = " & CStr(Me.ID) & " AND " & _
                "report_entity_type_id = " & _
                enumCXLentReportEntityType.eMeasure

            ' A cube definition also needs at least one measure entity.
            iCount = CInt(GData.GetDataValue(strSql))
            If iCount = 0 Then
                GLOB.AXLentAdmin.Errors("CUBEDEF_NO_MEASURES").RaiseMe(Name)
            End If

            'release COM object from memory
            rs = Nothing

            ' strCubeFile is only filled when blnDoCheck is true, which is why the overwrite
            ' question is gated the same way. Unattended execution skips the question. Answering
            ' No raises CUBE_GENERATE_CANCELLED.
            If blnDoCheck Then
                If DoesFileExist(strCubeFile, False) Then
                    If Not gblnUnattendedExec Then
                        If GLOB.AXLentAdmin.AskYesNoQuestion("OVERWRITE_CUBE", New Object() {strCubeFile}, "") = MsgBoxResult.No Then
                            GLOB.AXLentAdmin.Errors("CUBE_GENERATE_CANCELLED").RaiseMe()
                        End If
                    End If
                End If
            End If

        End If

        ' Pass 1 and 2 apply only to report kinds built on one source container. Consolidation,
        ' union, ETL package, cube definition, Excel link, ETL script, DB cloner and fusion HTML
        ' reports are excluded.
        If (Not IsConsolidationReport() And Not IsUnionReport() And _
            Not IsETLPackage() And Not IsCubeDefinition() And Not IsExcelLinkReport() And Not IsETLScript() _
            And Not IsDBCloner() And Not IsFusionHTMLReport()) Then

            ''''''''''''''''''''''''''''''''''
            '  Validation Pass 1 & 2
            ''''''''''''''''''''''''''''''''''
            'First Check if a source table has been allocated
            oContainer = MyContainer
            ' The connection type is kept for the driver name used in the DISTINCT and subquery
            ' error messages, after the container reference is released.
            oConnectionType = MyConnectionType
            ' NoData marks a report with no source container; otherwise the user must hold
            ' CanViewReportsData on that container.
            If oContainer.NoData Then
                GLOB.AXLentAdmin.Errors("NO_SOURCE_CONTAINER").RaiseMe(Name)
            Else
                XCast.CastIPermissionCheck(oContainer).AssertPermissionCheck(PLLIB.eSecuredActions.CanViewReportsData, -1)
            End If

            ' Display fields are not required when the container is a stored procedure or the
            ' report is a cube report.
            If MyDisplayFieldCount <= 0 And Not XCast.CastXContainer(oContainer).IsStoredProc And Not IsCubeDefinition() And Not IsCubeReport() Then
                GLOB.AXLentAdmin.Errors("NO_DISPLAY_FIELDS").RaiseMe(Name)
            End If

            oContainer = Nothing
            'Pass 2.1
            'Check if Container Expression refernced in Filter/Group/Expression but
            'has been deleted
            strSql = "SELECT TOP 1 [name] FROM report_entity " & _
                "WHERE  report_id = " & ID & " AND report_entity_type_id IN (" & enumCXLentReportEntityType.eDisplayField & _
                ", " & enumCXLentReportEntityType.eFilter & ", " & enumCXLentReportEntityType.eSortOrder & ", " & enumCXLentReportEntityType.eauxSort & _
                ", " & enumCXLentReportEntityType.eGroupBy & ", " & enumCXLentReportEntityType.eFixedExpression & _
                ") AND entity_id NOT IN " & _
                "(SELECT id FROM [expression] WHERE container_id = " & CStr(MyContainer.ID) & ")"

            'check the data.
            varID = GData.GetDataValue(strSql)

            ' The query returns the name of a display, filter, sort, group or fixed-expression
            ' entity whose entity_id is not an expression of the current container. Any
            ' non-Nothing result is reported as a reference to a deleted expression.
            If Not IsNothing(varID) Then
                GLOB.AXLentAdmin.Errors("DELETED_EXPR_REFERENCED").RaiseMe(New Object() {varID})
            End If
            'check if User is specifying a Distinct query but using a driver that does not support Distinct

            If DistinctRows Then
                ' A DISTINCT request is rejected when the connection's driver lacks DISTINCT
                ' support.
                If Not SupportsDistinct Then
                    GLOB.AXLentAdmin.Errors("DRIVER_NOT_SUPPORT_DISTINCT").RaiseMe(New Object() _
                        {Name, ID, oConnectionType.Name})
                End If
            End If

            'check if User is specifying a Subquery using a driver that does not support Subquery

            strSql = "SELECT comparator, operator_id FROM report_entity " & _
                "WHERE  report_id = " & ID & " AND report_entity_type_id IN (" & enumCXLentReportEntityType.eFilter & _
                ", " & enumCXLentReportEntityType.eSortOrder & ", " & enumCXLentReportEntityType.eGroupBy & _
                ", " & enumCXLentReportEntityType.eFixedExpression & _
                ") AND operator_id IN (" & CXLentOperator.eOperators.eInSubQuery & _
                 ", " & CXLentOperator.eOperators.eBetweenSubQuery & _
                 ", " & CXLentOperator.eOperators.eNotInSubQuery & _
                 ", " & CXLentOperator.eOperators.eNotBetweenSubQuery & ")"

            ' GetDataArray yields a two-dimensional array indexed (column, row). Column 0 is
            ' comparator and column 1 is operator_id, as in the SELECT, so the loop walks
            ' dimension 2.
            varComparator = GData.GetDataArray(strSql)

            If Not IsNothing(varComparator) Then
                If IsArray(varComparator) Then

                    Dim InnerRep As PLLIB.IBrowsable
                    Dim InnerRepX As CXLentReport

                    ' One browser is reused for every subquery reference.
                    ' OverRideHiddenReportsFlag is set before Refresh so SSeek can also find
                    ' reports hidden from normal browsing.
                    InnerRep = New CXLentReport
                    InnerRepX = CType(InnerRep, CXLentReport)

                    InnerRepX.OverRideHiddenReportsFlag = True

                    Dim InnerRepParseable As PLLIB.IParseable
                    InnerRepParseable = CType(InnerRep, PLLIB.IParseable)

                    InnerRep.Refresh()


                    For iReportEntityID = LBound(varComparator, 2) To UBound(varComparator, 2)
                        ' Driver subquery support is required only for In and NotIn subquery
                        ' operators. The Between variants skip this test but their referenced
                        ' report is still validated below.
                        If IsIn(New Object() {CXLentOperator.eOperators.eInSubQuery, CXLentOperator.eOperators.eNotInSubQuery}, varComparator(1, iReportEntityID)) Then
                            If Not SupportsSubquery Then
                                GLOB.AXLentAdmin.Errors("DRIVER_NOT_SUPPORT_SUBQUERY").RaiseMe(New Object() _
                                    {Name, ID, oConnectionType.Name})
                            End If
                        End If

                        ' For subquery operators, comparator holds the id of the referenced
                        ' report, so it must be numeric before it can be sought.
                        If Not IsNumeric(varComparator(0, iReportEntityID)) Then
                            GLOB.AXLentAdmin.Errors("NONNUMERIC_SUBQUERY_ID").RaiseMe(New Object() {varComparator(0, iReportEntityID)})
                        Else

                            ' A found report must be of subquery type and must parse cleanly.
                            ' Parse returns a non-empty message on a problem, and that text is
                            ' passed to the error. An id with no report is reported as orphaned.
                            If InnerRep.SSeek(varComparator(0, iReportEntityID)) Then
                                If Not InnerRepX.IsSubQueryReport() Then
                                    GLOB.AXLentAdmin.Errors("SUBQUERY_REPORT_NOT_SUBQUERY_TYPE").RaiseMe(New Object() {InnerRep.Name, InnerRep.ID})
                                End If
                                Dim strParseMeString As String = InnerRepParseable.Parse()
                                If strParseMeString > "" Then
                                    GLOB.AXLentAdmin.Errors("PROBLEM_PARSING_SUBQUERY").RaiseMe(New Object() {strParseMeString})
                                End If
                            Else
                                GLOB.AXLentAdmin.Errors("ORPHANED_SUBQUERY").RaiseMe(New Object() {varComparator(0, iReportEntityID)})
                            End If

                        End If

                    Next

                    ' Only the subquery browser references are released here.
                    InnerRep = Nothing
                    InnerRepX = Nothing
                    InnerRepParseable = Nothing

                End If
            End If



        End If

        'check if Subquery Report and that there is only 1 Display Field
        If IsSubQueryReport() Then

            ' A subquery report may expose only one display field. The error receives the count,
            ' the name and the surplus. Example: 3 display fields gives arguments 3, Name, 2.
            strSql = "SELECT COUNT(*) FROM report_entity " & _
                "WHERE report_id = " & CStr(Me.ID) & " AND " & _
                "report_entity_type_id IN (" & enumCXLentReportEntityType.eDisplayField & ") "

            ' The count comes back as an Object, so the > 1 test below uses late-bound comparison.
            varID = GData.GetDataValue(strSql)

            If varID > 1 Then
                GLOB.AXLentAdmin.Errors("TOO_MANY_DSIPLAY_FIELLDS_FOR_SUBQUERY").RaiseMe(New Object() {varID, Name, varID - 1})
            End If
        End If

        'check if Pastel Union - Then there must be at least one child report
        'Also there cannot be both Parameter and DAta for Symbols
        If IsUnionReport() Or IsETLPackage() Or IsFusionHTMLReport() Then

            ' Union, ETL package and fusion HTML reports need at least one child report entity.
            strSql = "SELECT COUNT(*) FROM report_entity " & _
                "WHERE report_id = " & CStr(Me.ID) & " AND " & _
                "report_entity_type_id IN (" & enumCXLentReportEntityType.eReport & ") "

            varID = GData.GetDataValue(strSql)

            If varID <= 0 Then
                GLOB.AXLentAdmin.Errors("NO_CHILD_REPORTS_FOR_UNION").RaiseMe()
            End If

            ' When a parameter sheet is required, any child report whose comparator is '2' is
            ' reported as a conflict.
            If ParameterSheetRequired Then
                strSql = "SELECT COUNT(*) FROM report_entity " & _
                "WHERE report_id = " & CStr(Me.ID) & " AND " & _
                "report_entity_type_id IN (" & enumCXLentReportEntityType.eReport & ") " & _
                "AND comparator = '2'"

                varID = GData.GetDataValue(strSql)

                If varID > 0 Then
                    GLOB.AXLentAdmin.Errors("PARAM_AND_DATA_SHEET_CONFLICT").RaiseMe()
                End If
            End If

            ' Feature-gated sheet-conflict check across child reports. The session flags pick the
            ' SQL shape: SQLSVD uses quoted aliases, SQLCESVD unquoted aliases, and the default
            ' has no aliases, so the key is read as report_entity.id.
            If FeatureSupported(enumFeatureSupport.XLE_FEATURE_UNIONS_AND_SEQUENCE_IMPROVEMENT) Then
                'check if the additional properties are empty
                'if so, prompt the user to insert the missing properties
                'for the reports
                If CBool(GSesh("SQLSVD")) Then
                    strSql = "Select report_entity.id AS 'pk_report_entity', report.id AS 'pk_report', * FROM report_entity " & _
                        "INNER JOIN report ON report_entity.entity_id = report.id " & _
                        "WHERE report_id = " & CStr(ID) & " AND " & _
                    "report_entity_type_id IN (" & CStr(enumCXLentReportEntityType.eReport) & ")"
                ElseIf CBool(GSesh("SQLCESVD")) Then
                    strSql = "Select report_entity.id AS pk_report_entity, report.id AS pk_report, * FROM report_entity " & _
                    "INNER JOIN report ON report_entity.entity_id = report.id " & _
                    "WHERE report_id = " & CStr(ID) & " AND " & _
                        "report_entity_type_id IN (" & CStr(enumCXLentReportEntityType.eReport) & ")"
                Else
                    strSql = "Select * FROM report_entity " & _
                    "INNER JOIN report ON report_entity.entity_id = report.id " & _
                    "WHERE report_id = " & CStr(ID) & " AND " & _
                        "report_entity_type_id IN (" & CStr(enumCXLentReportEntityType.eReport) & ")"
                End If

                rs = CType(GData.GetDataRecordset(strSql), ADODB.Recordset)
                ' Under SQLCESVD a second recordset over the same rows takes the filters, so the
                ' position of rs is never disturbed. The other modes filter rs itself and rely on
                ' the saved bookmark.
                If CBool(GSesh("SQLCESVD")) Then rs2 = CType(GData.GetDataRecordset(strSql), ADODB.Recordset)
                Do While Not rs.EOF
                    If Not GSesh("SQLCESVD") Then
                        ' A null consolidator counts as a normal report and a null comparator as
                        ' 1.
                        varConsolidator = MapNull(rs.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport)
                        varComparator = MapNull(rs.Fields("comparator").Value, 1)
                        If GSesh("SQLSVD") Or GSesh("SQLCESVD") Then
                            iReportEntityID = CInt(rs.Fields("pk_report_entity").Value)
                        Else
                            iReportEntityID = CInt(rs.Fields("report_entity.id").Value)
                        End If
                        ' The current row's bookmark is saved before Filter repositions rs, so the
                        ' walk can resume from the same row.
                        sSQLCEBookmark = rs.Bookmark
                    Else
                        ' SQL CE values are read through GetSQLCESafeValue on the recordset cast
                        ' to ADOR, always using the pk_report_entity alias.
                        varConsolidator = MapNull(GetSQLCESafeValue(CType(rs, ADOR.Recordset), "consolidator"), CXLentGroup.enumReportTypes.eNormalReport)
                        varComparator = MapNull(GetSQLCESafeValue(CType(rs, ADOR.Recordset), "comparator"), 1)
                        iReportEntityID = CInt(GetSQLCESafeValue(CType(rs, ADOR.Recordset), "pk_report_entity"))
                    End If
                    ' An enterprise child conflicts with any other child sharing its comparator
                    ' (null treated as 1). Example: enterprise child at comparator 3 plus another
                    ' child at 3 leaves one row after filtering.
                    If varConsolidator = CXLentGroup.enumReportTypes.eEnterpriseReport Then

                        If IsDBNull(varComparator) Or varComparator = 1 Then
                            If CBool(GSesh("SQLSVD")) Then
                                rs.Filter = "(comparator = null AND pk_report_entity <> " & iReportEntityID & ") OR (comparator = 1 AND pk_report_entity <> " & iReportEntityID & ")"
                            ElseIf CBool(GSesh("SQLCESVD")) Then
                                rs2.Filter = "(comparator = null AND pk_report_entity <> " & iReportEntityID & ") OR (comparator = 1 AND pk_report_entity <> " & iReportEntityID & ")"
                            Else
                                rs.Filter = "(comparator = null AND report_entity.id <> " & iReportEntityID & ") OR (comparator = 1 AND report_entity.id <> " & iReportEntityID & ")"
                            End If
                        Else
                            If CBool(GSesh("SQLSVD")) Then
                                rs.Filter = "comparator = " & varComparator & " AND pk_report_entity <> " & iReportEntityID
                            ElseIf CBool(GSesh("SQLCESVD")) Then
                                rs2.Filter = "comparator = " & varComparator & " AND pk_report_entity <> " & iReportEntityID
                            Else
                                rs.Filter = "comparator = " & varComparator & " AND report_entity.id <> " & iReportEntityID
                            End If

                        End If
                    Else


                        ' For a non-enterprise child, comparator 1 (or null) conflicts with
                        ' another enterprise child at 1. Any other comparator conflicts with
                        ' another cube-report child at the same comparator.
                        If IsDBNull(varComparator) Or varComparator = 1 Then
                            If CBool(GSesh("SQLSVD")) Then
                                rs.Filter = "(comparator = null AND pk_report_entity <> " & iReportEntityID & " AND consolidator = " & CStr(CXLentGroup.enumReportTypes.eEnterpriseReport) & ") OR (comparator = 1 AND pk_report_entity <> " & iReportEntityID & " AND consolidator = " & CStr(CXLentGroup.enumReportTypes.eEnterpriseReport) & ")"
                            ElseIf CBool(GSesh("SQLCESVD")) Then
                                rs2.Filter = "(comparator = null AND pk_report_entity <> " & iReportEntityID & " AND consolidator = " & CStr(CXLentGroup.enumReportTypes.eEnterpriseReport) & ") OR (comparator = 1 AND pk_report_entity <> " & iReportEntityID & " AND consolidator = " & CStr(CXLentGroup.enumReportTypes.eEnterpriseReport) & ")"
                            Else
                                rs.Filter = "(comparator = null AND report_entity.id <> " & iReportEntityID & " AND consolidator = " & CStr(CXLentGroup.enumReportTypes.eEnterpriseReport) & ") OR (comparator = 1 AND report_entity.id <> " & iReportEntityID & " AND consolidator = " & CStr(CXLentGroup.enumReportTypes.eEnterpriseReport) & ")"
                            End If
                        Else
                            If CBool(GSesh("SQLSVD")) Then
                                rs.Filter = "comparator = " & varComparator & " AND pk_report_entity <> " & iReportEntityID & " AND consolidator = " & CXLentGroup.enumReportTypes.eCubeReport
                            ElseIf CBool(GSesh("SQLCESVD")) Then
                                rs2.Filter = "comparator = " & varComparator & " AND pk_report_entity <> " & iReportEntityID & " AND consolidator = " & CXLentGroup.enumReportTypes.eCubeReport
                            Else
                                rs.Filter = "comparator = " & varComparator & " AND report_entity.id <> " & iReportEntityID & " AND consolidator = " & CXLentGroup.enumReportTypes.eCubeReport
                            End If
                        End If

                    End If

                    ' After Filter, RecordCount counts only matching rows, so any match is a
                    ' conflict. Without a match the filter is cleared so the walk covers the full
                    ' row set again.
                    If If(CBool(GSesh("SQLCESVD")), rs2, rs).RecordCount > 0 Then
                        GLOB.AXLentAdmin.Errors("CUBE_DATA_SHEET_CONFLICT").RaiseMe()
                    Else
                        If Not GSesh("SQLCESVD") Then
                            rs.Filter = ""
                        Else
                            rs2.Filter = ""
                        End If

                    End If
                    ' Clearing a filter moves the cursor, so rs returns to the saved row before
                    ' MoveNext. In SQL CE mode rs was never filtered.
                    If Not GSesh("SQLCESVD") Then rs.Bookmark = sSQLCEBookmark
                    rs.MoveNext()
                Loop
            End If
        End If

        'Pass Cube Report Specific Assertions
        'Make sure that the required CUB file exists
        If IsCubeReport() Then

            ' Blank server and catalog mean the cube definition has not produced output yet. A
            ' server ending in .cub with a catalog must exist on disk after system-variable
            ' substitution. Other servers skip the file test.
            oConnection = MyConnection
            With XCast.CastXCon(oConnection)
                If .Server = "" And .Catalog = "" Then
                    GLOB.AXLentAdmin.Errors("CUBEDEF_NOT_YET_RUN").RaiseMe()
                ElseIf .Server Like "*.cub" And .Catalog > "" Then
                    If Not DoesFileExist(SubstituteSysVars(.Server, False, False, False, Nothing, Nothing, False), False) Then
                        GLOB.AXLentAdmin.Errors("CUBE_FILE_NOT_EXIST").RaiseMe(New Object() _
                                        {Name})
                    End If
                End If
            End With

        End If

        ' Through _IExposeMandatoryFields a report can supply its own mandatory-field rules
        ' instead of the generic AssertMandatoryFields.
        oMandatory = Me
        If oMandatory.UsesCustomMandatoryAssertions Then
            oMandatory.CustomMandatoryAssertions()
        Else
            AssertMandatoryFields(Me, blnIsExportReport)
        End If

        If (IsStandardReport() Or IsSubQueryReport()) Then

            'helper code to assert that the appropriate license is activated

            oConnection = MyConnection
            ' Standard and subquery reports on a tenant consolidation connection need an
            ' administrator licence. The test depends on the detected product build and on the
            ' licensing scheme reported by GIntegrator.Licensing.
            If XCast.CastXCon(oConnection).IsTenantConsolidationConnection() Then
                If IsAllarixBI() Then
                    If Not IsAllaRixBIANDConnectLicensed() Then
                        GLOB.AXLentAdmin.Errors("CONSOLIDATION_NOT_AVAILABLE_WITHOUT_ADMIN_LIC").RaiseMe()
                    End If
                ElseIf IsBICore() Then
                    If Not GIntegrator.Licensing.UsesEvdaviaLicensing Then
                        If Not GIntegrator.Licensing.AdministratorToolLicensed Then
                            GLOB.AXLentAdmin.Errors("BICORE_CONSOLIDATION_NOT_AVAILABLE_WITHOUT_ADMIN_LIC").RaiseMe(New Object() {GetSolutionAdminToolDesc(), GIntegrator.ProductName})
                        End If
                    Else
                        If Not IsAdminToolLicensed() Then
                            GLOB.AXLentAdmin.Errors("BICORE_CONSOLIDATION_NOT_AVAILABLE_WITHOUT_ADMIN_LIC").RaiseMe(New Object() {GetSolutionAdminToolDesc(), GIntegrator.ProductName})
                        End If
                    End If

                End If


                ' Such a connection also needs a non-empty multi-catalog list, except when the
                ' report is being exported.
                If Not GetMultiCatalogListVarString() > "" Then
                    If Not blnIsExportReport Then
                        GLOB.AXLentAdmin.Errors("NO_DBS_SPECIFIED_FOR_TENANT_CONSOL_CONNECT").RaiseMe()
                    End If
                End If
            End If

        End If

        ' Reports needing the Excel generator fail when it is not installed. The product build
        ' decides between a product-specific error and a generic one naming GetGeneratorAlias.
        If RequiresExcelGenerator Then
            If Not IsExcelGeneratorInstalled() Then
                If IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
                    GLOB.AXLentAdmin.Errors("PASTEL_GENIE_NOT_INSTALLED").RaiseMe()
                Else
                    GLOB.AXLentAdmin.Errors("COMPONENT_NOT_INSTALLED").RaiseMe(New Object() {GetGeneratorAlias()})
                End If
            End If
        End If

        ' Last step: the session's user access level must allow CanRunReports, checked after all
        ' definition rules.
        SecurityAssertUserLevel(CInt(GSesh("@USER_ACCESS_LEVEL_ID@")), PLLIB.eSecuredActions.CanRunReports)
    End Sub


#End Region


End Class
