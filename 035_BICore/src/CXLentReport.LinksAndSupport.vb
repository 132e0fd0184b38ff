' Resolves the records a report is linked to and exposes report settings that other parts of the
' class and the UI read. The container, connection, connection type and group are found through
' chained lookups over report_entity, container, connection_info and group_detail, and each is
' returned as a freshly refreshed IBrowsable. The remaining properties read the report's current
' RawData record, feature lookups, or the session's ConTypDriverSupport table keyed by "CT" plus
' the connection type id. Most getters query the database on every call. ConTypeSupport is the
' exception: it caches its result per report ID in mobjConTypeSupport, with em holding the ID it
' was fetched for.
Imports PLLIB
Imports ADODB
Imports System.IO
Imports PLPLUGC.PLConnection
Imports System.Linq
Imports System.Xml
Imports System.Web
Imports BICore.CXLentOperator
Imports PLPLUGC.PLExcelTools

Partial Class CXLentReport
    Implements PLLIB.IBrowsable, PLLIB.IEditable, PLLIB.IDeletable, PLLIB.IDescribable, PLLIB.IDisplay,
               PLLIB.ICopy, PLLIB.IParseable, PLLIB.ICustomMethods, PLLIB.ISignalUI, PLLIB.IMoveable,
               PLLIB.IPermissionCheck, _IExposeMandatoryFields

    REM ETL


    Public ReadOnly Property MyConnectionType() As PLLIB.IBrowsable
        Get
            If gblnTracing Then TraceLogMsg("In MyConnectionType", "CALL ROUTINE")
            Dim lintContainerID As Integer
            Dim strSQL As String
            Dim lintConnectionInfoId As Integer
            Dim lintConnectionType As Integer
            Dim lConTyp As CXLentConTyp
            Dim lConTypBrows As PLLIB.IBrowsable
            'ConnectionTypes
            strSQL = "SELECT entity_id FROM report_entity WHERE report_id = " & ID & " AND report_entity_type_id = " & 1
            ' The report_entity row of type 1 carries the container id. When the value is 0 the
            ' property returns Nothing instead of following the chain, and SupportsLiterals relies
            ' on that Nothing check.
            lintContainerID = GData.GetDataValue(strSQL)
            If Not lintContainerID = 0 Then
                strSQL = "SELECT connection_info_id FROM [container] WHERE id = " & lintContainerID
                ' Two further single-value lookups go from container to connection_info and then
                ' to connection_type_id. Each step depends on the id found by the step before it.
                lintConnectionInfoId = GData.GetDataValue(strSQL)

                strSQL = "SELECT connection_type_id FROM [connection_info] WHERE id = " & lintConnectionInfoId
                lintConnectionType = GData.GetDataValue(strSQL)

                ' ThisConnection is assigned before Refresh, and the object is handed back through
                ' its IBrowsable interface rather than as CXLentCon.
                lConTyp = New CXLentConTyp
                lConTypBrows = lConTyp
                lConTyp.ThisConnection = lintConnectionType
                lConTypBrows.Refresh()
                MyConnectionType = lConTypBrows
            Else
                MyConnectionType = Nothing
            End If
            If gblnTracing Then TraceLogMsg("Out MyConnectionType", "CALL ROUTINE")
        End Get
    End Property

    Public ReadOnly Property MyConnection() As PLLIB.IBrowsable
        Get
            If gblnTracing Then TraceLogMsg("In My Connection", "CALL ROUTINE")
            Dim lintContainerID As Integer
            Dim strSQL As String
            Dim lintConnectionInfoId As Integer
            Dim objCon As CXLentCon
            Dim lConBrow As IBrowsable

            ' This follows the same container-to-connection_info chain as MyConnectionType, but
            ' there is no zero check on the container id here. A missing link shows up as a
            ' connection_info_id of 0 or less instead.
            strSQL = "SELECT entity_id FROM report_entity WHERE report_id = " & ID & " AND report_entity_type_id = " & 1
            lintContainerID = GData.GetDataValue(strSQL)
            strSQL = "SELECT connection_info_id FROM [container] WHERE id = " & lintContainerID
            lintConnectionInfoId = GData.GetDataValue(strSQL)

            ' An id of 0 or less raises INVALID_CONNECTION_ID with the id as its argument. If
            ' RaiseMe returns control, the property yields Nothing.
            If lintConnectionInfoId <= 0 Then
                GLOB.AXLentAdmin.Errors.Item("INVALID_CONNECTION_ID").RaiseMe(New Object() {lintConnectionInfoId})

                MyConnection = Nothing
            Else
                objCon = New CXLentCon
                lConBrow = objCon
                objCon.ThisConnection = lintConnectionInfoId
                lConBrow.Refresh()
                MyConnection = lConBrow
            End If
            If gblnTracing Then TraceLogMsg("Out My Connection", "CALL ROUTINE")
        End Get
    End Property

    Public ReadOnly Property MyContainer() As PLLIB.IBrowsable
        Get
            If gblnTracing Then TraceLogMsg("In MyContainer", "CALL ROUTINE")
            Dim lintContainerID As Integer
            Dim strSQL As String
            Dim lCont As CXLentContainer
            Dim lContBrow As PLLIB.IBrowsable

            strSQL = "SELECT entity_id FROM report_entity WHERE report_id = " & ID & " AND report_entity_type_id = " & 1
            lintContainerID = GData.GetDataValue(strSQL)

            ' The full container browser is refreshed first and then narrowed with IsInFilter on
            ' ID. UsesSPContainer and UsesSQLQueryContainer treat a result with both EOF and BOF
            ' set as having no container.
            lCont = New CXLentContainer
            lContBrow = lCont
            lContBrow.Refresh()
            lCont.IsInFilter("ID", lintContainerID)

            MyContainer = lContBrow
            If gblnTracing Then TraceLogMsg("In MyContainer", "CALL ROUTINE")
        End Get
    End Property

    Public ReadOnly Property MyGroup() As PLLIB.IBrowsable
        Get
            If gblnTracing Then TraceLogMsg("In MyGroup", "CALL ROUTINE")
            Dim strSQL As String
            Dim lintGroupID As Integer
            Dim lGrpBrow As PLLIB.IBrowsable
            Dim lGrpSet As PLLIB.IBrowsable
            Dim lnvGrp As CXLentGroup


            ' strSQL starts as Nothing, so this concatenation simply yields the query text.
            ' member_type is 2 for cube definitions and 1 for other reports, which lets the same
            ' group_detail table hold both kinds of member.
            strSQL = strSQL & "SELECT group_id FROM group_detail " & vbCrLf &
                 "WHERE member_id =" & ID & vbCrLf

            If Me.IsCubeDefinition Then
                strSQL = strSQL & "AND member_type = " & 2 & vbCrLf
            Else
                strSQL = strSQL & "AND member_type = " & 1 & vbCrLf
            End If

            lintGroupID = GData.GetDataValue(strSQL)

            lnvGrp = New CXLentGroup
            lGrpBrow = lnvGrp
            lGrpBrow.Refresh()
            lGrpSet = lGrpBrow
            ' The whole group set is refreshed, and SSeek then positions it on the report's group,
            ' so the caller receives the set at that record.
            lGrpSet.SSeek(lintGroupID)
            MyGroup = lGrpSet
            If gblnTracing Then TraceLogMsg("Out MyGroup", "CALL ROUTINE")
        End Get
    End Property

    Public ReadOnly Property MyDisplayFieldCount() As Integer
        Get
            If gblnTracing Then TraceLogMsg("In MyDisplayFieldCount", "CALL ROUTINE")
            Dim strSQL As String
            Dim lintDispFields As Integer

            ' This counts the report_entity rows of type 2, the same entity type that
            ' GetXLFormulae joins to expression for display columns.
            strSQL = "SELECT COUNT(*) FROM report_entity WHERE report_id = " & ID & " AND report_entity_type_id = " & 2
            lintDispFields = GData.GetDataValue(strSQL)

            MyDisplayFieldCount = lintDispFields
            If gblnTracing Then TraceLogMsg("Out MyDisplayFieldCount", "CALL ROUTINE")

        End Get
    End Property


    Public ReadOnly Property MandatoryFields() As Object Implements _IExposeMandatoryFields.MandatoryFields
        Get
            If Me.IsDataPump Then
                ' For data-pump reports, the four listed load actions also require
                ' pump_key_fields. Any other load action needs only the target connection name,
                ' the target SQL and the target action.
                If IsIn(New Object() {CXLentReport.eDataPumpAction.eUpdate, CXLentReport.eDataPumpAction.eDelete, CXLentReport.eDataPumpAction.eAppendOrUpdate, CXLentReport.eDataPumpAction.eAppendIfNotExist}, Me.DataPumpRecordLoadAction) Then
                    Return New Object() {"pump_targ_conn_name", "pump_targ_sql", "pump_target_action", "pump_key_fields"}
                Else
                    Return New Object() {"pump_targ_conn_name", "pump_targ_sql", "pump_target_action"}
                End If
            Else
                ' Non-pump reports have a mandatory field only when the consolidation-connection
                ' flag is set. Otherwise Nothing is returned, meaning no extra fields are
                ' enforced.
                If mblnUsingConsolidationConnection Then
                    Return New Object() {"extra_1"}
                Else
                    Return Nothing
                End If

            End If
        End Get
    End Property

    Public ReadOnly Property UsesCustomMandatoryAssertions() As Boolean Implements _IExposeMandatoryFields.UsesCustomMandatoryAssertions
        Get
            Return IsBIEngine()
        End Get
    End Property

    ''' <summary>
    ''' The IMoveable members describe moving a report through its gd_group_id parent key under the
    ''' entity name "report", with the generic move action turned off.
    ''' </summary>
    Public ReadOnly Property MoveableDisabled() As Boolean Implements PLLIB.IMoveable.MoveableDisabled
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property ParentKeyField() As String Implements PLLIB.IMoveable.ParentKeyField
        Get
            Return "gd_group_id"
        End Get
    End Property

    Public ReadOnly Property SVDEntityName() As String Implements PLLIB.IMoveable.SVDEntityName
        Get
            Return "report"
        End Get
    End Property

    Public ReadOnly Property UseGenericMoveAction() As Boolean Implements PLLIB.IMoveable.UseGenericMoveAction
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AddinCallArray As Object
        Get
            Dim arrFuncs As Object
            Dim arrRet As Object
            Dim intIndex As Integer
            Dim strFuncs As String

            ' This builds a two-row array for a picker: row 0 holds names and row 1 holds their
            ' positions. For example, run_addins "A;B" becomes "[Specify a New Add-In
            ' Function];A;B", which gives (0,0)=placeholder/(1,0)=0, (0,1)="A"/(1,1)=1 and
            ' (0,2)="B"/(1,2)=2.
            strFuncs = MapNull(GetFeatureOrUnsupportedValue(Me, eFeatures.run_addins, "run_addins"), "")

            ' The leading ";" is added only when add-ins exist. An empty setting therefore yields
            ' just the placeholder at index 0, with no blank entry after it.
            If strFuncs > "" Then strFuncs = ";" & strFuncs

            strFuncs = "[Specify a New Add-In Function]" & strFuncs

            arrFuncs = Split(strFuncs, ";")

            ReDim arrRet(1, UBound(arrFuncs))

            For intIndex = LBound(arrRet, 2) To UBound(arrRet, 2)
                arrRet(0, intIndex) = arrFuncs(intIndex)
                arrRet(1, intIndex) = intIndex
            Next

            Return arrRet

        End Get
    End Property

    Public ReadOnly Property GetXLFormulae(Optional ReturnColIndexes As Boolean = False) As Object
        Get
            'usage - call with a false or true arg.
            'if true the select clause will return an integer value based on the value of expression.is_raw_field (2 = Excel formula)
            Dim arrResults As Object
            Dim lintIndex As Integer
            Dim lstrSQL As String
            Dim llngReportID As Object
            Dim arrMerged As Object
            Dim CurrentArray As Object
            Dim lintUpper As Integer
            Dim lintLower As Integer
            Dim TempArray As Object
            Dim i As Integer

            ' A union report has no display columns of its own. Each child report listed by
            ' GetUnionQueryChildren is queried in turn, and the results are merged by column
            ' position.
            If IsUnionReport() Then
                llngReportID = GetUnionQueryChildren(Me, "entity_id")

                For lintIndex = LBound(llngReportID) To UBound(llngReportID)
                    If ReturnColIndexes Then
                        ' The SQL Server and SQL CE back ends get CASE WHEN, while other back ends
                        ' get the equivalent IIF. Both produce 1/0 flags or the source text,
                        ' depending on ReturnColIndexes.
                        If GSesh.Item("SQLSVD") Or GSesh.Item("SQLCESVD") Then
                            lstrSQL = "SELECT CASE WHEN expression.is_raw_field = 2 THEN 1 ELSE 0 END AS [IsExcel] "
                        Else
                            lstrSQL = "SELECT IIF(expression.is_raw_field = 2, 1,0) AS [IsExcel] "
                        End If

                    Else

                        If GSesh.Item("SQLSVD") Or GSesh.Item("SQLCESVD") Then
                            lstrSQL = "SELECT CASE WHEN expression.is_raw_field = 2 THEN expression.source ELSE NULL END  "
                        Else
                            lstrSQL = "SELECT IIF(expression.is_raw_field = 2, expression.source,NULL)  "
                        End If
                    End If

                    lstrSQL = lstrSQL & " FROM [expression] INNER JOIN [report_entity] ON [expression].[id] = [report_entity].[entity_id]  " &
                    "WHERE ((([report_entity].[report_entity_type_id])=2)) " &
                    "AND [report_entity].[report_id] = " & llngReportID(lintIndex) & " ORDER by sequence_id;"
                    CurrentArray = GData.GetDataArray(lstrSQL)

                    If IsArray(CurrentArray) Then
                        CurrentArray = Array2DTo1D(CurrentArray, -1)
                    End If


                    ' From the second child onward, the merged array is widened to the longer of
                    ' the two arrays, zero-filled, and then ORed position by position. For
                    ' example, flags {1,0} merged with {0,0,1} give {1,0,1}, so a column counts as
                    ' Excel if any child marks it.
                    If IsArray(arrMerged) Then

                        lintUpper = UBound(arrMerged)
                        lintLower = LBound(arrMerged)

                        If lintUpper < UBound(CurrentArray) Then lintUpper = UBound(CurrentArray)
                        ReDim TempArray(lintUpper)

                        For i = LBound(TempArray) To UBound(TempArray)
                            TempArray(i) = 0
                        Next i

                        For i = LBound(arrMerged) To UBound(arrMerged)
                            TempArray(i) = TempArray(i) Or arrMerged(i)
                        Next

                        For i = LBound(CurrentArray) To UBound(CurrentArray)
                            TempArray(i) = TempArray(i) Or CurrentArray(i)
                        Next

                        For i = LBound(TempArray) To UBound(TempArray)
                            ' Math.Abs keeps every merged element non-negative after the Or steps.
                            TempArray(i) = Math.Abs(TempArray(i))
                        Next

                        arrMerged = TempArray
                    Else

                        arrMerged = CurrentArray
                        ' TempArray is set on the first pass as well, so a union with a single
                        ' child returns that child's array unchanged.
                        TempArray = CurrentArray
                    End If
                Next

                Return TempArray

            End If 'IsUnionReport

            ' For an ordinary report, one row is returned per display column in sequence_id order.
            ' With the flag set, each row is 1 where is_raw_field = 2 and 0 otherwise. Without it,
            ' each row is the expression source.
            If ReturnColIndexes Then
                If GSesh.Item("SQLSVD") Or GSesh.Item("SQLCESVD") Then
                    lstrSQL = "SELECT CASE WHEN expression.is_raw_field = 2 THEN 1 ELSE 0 END AS [IsExcel] "
                Else
                    lstrSQL = "SELECT IIF(expression.is_raw_field = 2, 1,0) AS [IsExcel] "
                End If

            Else
                lstrSQL = "SELECT expression.source "
            End If
            lstrSQL = lstrSQL & " FROM [expression] INNER JOIN [report_entity] ON [expression].[id] = [report_entity].[entity_id]  " &
            "WHERE ((([report_entity].[report_entity_type_id])=2)) " &
            "AND [report_entity].[report_id] = " & ID & " ORDER by sequence_id;"

            arrResults = GData.GetDataArray(lstrSQL)
            If IsArray(arrResults) Then
                ' The single-column result is passed through Array2DTo1D. When GetDataArray does
                ' not return an array, that value is returned as it is.
                arrResults = Array2DTo1D(arrResults)
            End If
            Return arrResults
        End Get
    End Property

    Public Property UI() As Object Implements PLLIB.ISignalUI.UI
        Set(ByVal value As Object)
            moUI = value
        End Set
        Get
            UI = moUI
        End Get
    End Property

    Public ReadOnly Property HasTemplate() As Boolean
        Get
            Dim strTemp As String

            ' A template name made only of spaces is trimmed to empty and counts as no template,
            ' leaving the default False.
            strTemp = Trim(MapNull(RawData.Fields("output_template").Value, ""))

            If strTemp > "" Then HasTemplate = True
        End Get
    End Property

    Public WriteOnly Property Filter_Renamed() As String
        Set(ByVal Value As String)
            mstrFilter = Value
        End Set
    End Property

    Public ReadOnly Property ParallelSubQueryIDs(ByVal OperatorID As CXLentOperator.eOperators, Optional ByVal FieldToGet As String = "comparator") As Object
        Get
            'this property allows you to access the given field
            'of the input entities of ETL Maps or Union Reports
            'that use a particular OperatorID. It searches the [report_entity] table
            'for entities of this report with operator_id = OperatorID
            Dim strSQL As String
            Dim varSQL As Object

            ' FieldToGet is placed directly into the select list. For example, report 12 with
            ' operator 5 builds "SELECT comparator FROM report_entity WHERE report_id = 12 AND
            ' report_entity_type_id IN (3, 4, 7, 8) AND operator_id = 5".
            strSQL = "SELECT " & FieldToGet & " FROM report_entity WHERE report_id = " &
                ID & " AND report_entity_type_id IN " &
                "(" & 3 & ", " & 4 & ", " & 7 & ", " & 8 & ") AND operator_id = " & OperatorID

            varSQL = GData.GetDataArray(strSQL)
            ' An array result is flattened to one dimension. Nothing or any other non-array result
            ' is passed back untouched.
            If Not IsNothing(varSQL) Then
                If IsArray(varSQL) Then
                    varSQL = Array2DTo1D(varSQL)
                End If
            End If
            ParallelSubQueryIDs = varSQL
        End Get
    End Property

    Public Property DisallowLookups() As Boolean
        Get
            DisallowLookups = mblnDisallowLookups
        End Get
        Set(ByVal Value As Boolean)
            mblnDisallowLookups = Value
        End Set
    End Property

    Public ReadOnly Property ProtectBookPassword() As String
        Get
            ' A Null feature value becomes an empty string.
            Return MapNull(GetFeatureOrUnsupportedValue(Me, eFeatures.book_pswd, "book_pswd"), "")
        End Get
    End Property

    Public ReadOnly Property ParameterSheetRequired() As Boolean
        Get
            ' A Null params_to_sheet_2 column means no parameter sheet is required.
            ParameterSheetRequired = MapNull(RawData.Fields("params_to_sheet_2").Value, False)
        End Get

    End Property

    Public Property BrowseStandardReportsOnly() As Boolean
        Get
            BrowseStandardReportsOnly = mblnStandardReportsOnly
        End Get
        Set(ByVal value As Boolean)
            mblnStandardReportsOnly = value
        End Set
    End Property

    Public Property BrowseCubeDefsOnly() As Boolean
        Get
            BrowseCubeDefsOnly = mblnCubeDefsOnly
        End Get
        Set(ByVal value As Boolean)
            mblnCubeDefsOnly = value
        End Set
    End Property

    Public WriteOnly Property BrowseETLSubUnitsOnly() As Boolean
        Set(ByVal value As Boolean)
            mblnETLSubUnitsOnly = value
        End Set
    End Property

    Public WriteOnly Property ExcludeETLSubUnitsInBrowse() As String
        Set(ByVal value As String)
            mblnExcludeETLSubUnitsInBrowse = value
        End Set
    End Property

    Public WriteOnly Property OverRideHiddenReportsFlag() As Boolean
        Set(ByVal value As Boolean)
            Me.mblnOverRideHiddenFlag = value
        End Set
    End Property

    Public ReadOnly Property SupportsLiterals() As Boolean
        Get
            Dim thisConnectionTypeId As Integer

            ' Union reports and ETL packages have no connection type of their own, so they report
            ' no literal support. A report without a container also returns False here instead of
            ' failing.
            If IsUnionReport() Or IsETLPackage() Then Return False
            Dim lConTypBrows As PLLIB.IBrowsable = MyConnectionType
            If lConTypBrows Is Nothing Then Return False
            thisConnectionTypeId = lConTypBrows.ID
            ' Driver capabilities come from the session table, keyed "CT" plus the type id. For
            ' example, connection type 3 is looked up under "CT3".
            Return GSesh("ConTypDriverSupport")("CT" & thisConnectionTypeId).Literals
        End Get
    End Property

    Public ReadOnly Property SupportsSubquery() As Boolean
        Get
            ' Union reports and ETL packages always claim support. Any other report looks up its
            ' own connection type's Subquery flag.
            If IsUnionReport() Or IsETLPackage() Then Return True
            Dim thisConnectionTypeId As Integer = MyConnectionType.ID
            Return GSesh("ConTypDriverSupport")("CT" & MyConnectionType.ID).Subquery
        End Get
    End Property
    Public ReadOnly Property SupportsDistinct() As Boolean
        Get
            ' The same rule applies as for SupportsSubquery, but this reads the Distinct flag.
            If IsUnionReport() Or IsETLPackage() Then Return True
            Dim thisConnectionTypeId As Integer = MyConnectionType.ID
            Return GSesh("ConTypDriverSupport")("CT" & MyConnectionType.ID).Distinct
        End Get
    End Property
    Public ReadOnly Property SupportsNonAliasGroupBy() As Boolean
        'added to deal with mysql or other drivers that may not support groupby with an alias
        Get
            If IsUnionReport() Or IsETLPackage() Then Return True
            ' This is the inverse of the driver's GroupByAlias flag, read through the cached
            ' ConTypeSupport.
            Return Not ConTypeSupport.GroupByAlias
        End Get
    End Property

    Dim em As Integer
    Private ReadOnly Property ConTypeSupport() As CConTypSupportII
        Get
            ' em holds the report ID that mobjConTypeSupport was last fetched for. The three-query
            ' MyConnectionType chain runs only when the current ID differs from it, so repeated
            ' calls on the same record reuse the cached driver support.
            If em <> ID Then mobjConTypeSupport = GSesh("ConTypDriverSupport")("CT" & MyConnectionType.ID)
            ConTypeSupport = mobjConTypeSupport
            em = ID
        End Get
    End Property

    Public ReadOnly Property DistinctRows() As Boolean
        Get
            ' A Null distinct_rows column maps to 0, which converts to False. Any non-zero value
            ' converts to True.
            DistinctRows = MapNull(RawData.Fields("distinct_rows").Value, 0)
        End Get
    End Property

    Public ReadOnly Property UsesSPContainer() As Boolean
        Get
            Dim lContBrow As PLLIB.IBrowsable = MyContainer
            ' A container browser with both EOF and BOF set holds no record, so no
            ' stored-procedure container is assumed. Otherwise the answer comes from the container
            ' cast through XCast.
            If lContBrow.EOF And lContBrow.BOF Then
                UsesSPContainer = False
            Else
                UsesSPContainer = XCast.CastXContainer(lContBrow).IsStoredProc
            End If
            lContBrow = Nothing
        End Get
    End Property

    Public ReadOnly Property UsesSQLQueryContainer() As Boolean
        Get
            Dim lContBrow As PLLIB.IBrowsable = MyContainer
            ' This uses the same empty-browser test as UsesSPContainer but reads IsSQLQuery.
            If lContBrow.EOF And lContBrow.BOF Then
                UsesSQLQueryContainer = False
            Else
                UsesSQLQueryContainer = XCast.CastXContainer(lContBrow).IsSQLQuery
            End If
            lContBrow = Nothing
        End Get
    End Property

    Public Property ReportCode() As String
        Get
            ReportCode = MapNull(RawData.Fields("report_code").Value, "")
        End Get
        Set(ByVal value As String)
            ' The setter passes the current ID and the new code to ChangeReportCode instead of
            ' writing into RawData.
            ChangeReportCode(ID, value)
        End Set
    End Property

    Public ReadOnly Property TemplateFormat() As Integer
        'PLSlack defined:
        '   54 XLTX
        '   53 XMLSS (XML Spreadsheet 2003)
        '   52 PLFix Render via FixedText or CSV
        '   0 (zero) PLSlack no template specified
        Get
            Dim strTemplateFile As String

            strTemplateFile = TemplateFile
            ' When TemplateFile is empty, the getter never assigns a value, so the result stays 0,
            ' matching the "no template" value in the table above. Otherwise the format is derived
            ' from the file extension.
            If strTemplateFile > "" Then TemplateFormat = GetExcelFileFormatFromExtension(strTemplateFile, True)
        End Get
    End Property

    Public ReadOnly Property TemplateFile As String
        Get
            Dim strTemplateName As String

            strTemplateName = Trim(MapNull(RawData.Fields("output_template").Value, ""))

            ' The trimmed output_template name is resolved to a full path using the
            ' blueprint-template flag and the DynamicTemplePath derived field.
            Return modIxsaNixReport.GetFullTemplateFilePath(strTemplateName, IsUsingBluePrintTemplate(), DerivedField("DynamicTemplePath"))
        End Get
    End Property


    Public ReadOnly Property CanSupportXMLRendering() As Boolean
        Get
            'Adding support for XLTX template file and relevant new XMLSS option
            Return IsIn(New Object() {53, 54, 0}, TemplateFormat)
        End Get
    End Property

    Public ReadOnly Property ReportHasPostMacros() As Boolean
        Get
            ' Any non-empty post_macros value counts as having post macros. The same rule applies
            ' to run_addins below, which is read through GetSQLCESafeValue.
            Return MapNull(RawData.Fields("post_macros").Value, "") > ""
        End Get
    End Property

    Public ReadOnly Property ReportHasPostAddins() As Boolean
        Get
            Return MapNull(GetSQLCESafeValue(RawData, "run_addins"), "") > ""
        End Get
    End Property

    Private ReadOnly Property ShowXMLRenderingSupportForReport() As Boolean
        Get
            ' When the session-wide switch is off, the getter returns False at once, before any
            ' feature or report checks run.
            If GSesh("XMLRenderingSupport") = False Then
                'Global of user preference False - do not even show users (end user
                '   or front end developer) the fact that XML rendering is even
                '   supported on this machine
                Return False
            End If

            ' The option is offered when the feature is supported, the report is standard or
            ' union, the template format allows XML, and there are no post macros or post add-ins.
            If FeatureSupported(eFeatures.supports_xml_render) Then
                If IsStandardReport() Or IsUnionReport() Then
                    If CanSupportXMLRendering Then
                        If Not ReportHasPostMacros Then
                            If Not ReportHasPostAddins Then ShowXMLRenderingSupportForReport = True
                        End If
                    End If
                    ' A report already set to render via XML still shows the option, even if it
                    ' has post macros or add-ins.
                    If RenderViaXML Then ShowXMLRenderingSupportForReport = True
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property RenderViaXML() As Boolean
        Get
            ' The render_method column is honoured only when the feature, the report kind and the
            ' template format all allow XML rendering. In every other case the default False is
            ' returned.
            If FeatureSupported(eFeatures.supports_xml_render) Then
                If IsStandardReport() Or IsUnionReport() Then
                    If CanSupportXMLRendering Then
                        Return MapNull(RawData.Fields("render_method").Value, False)
                    End If
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property RunPostBridgeEvent() As Boolean
        Get
            ' When the feature is supported on BICore, udf_int_1 decides only if the integrator
            ' makes the post-run event optional; otherwise the result is True. When the feature is
            ' supported but IsBICore is false, no value is assigned and the default False is
            ' returned.
            If FeatureSupported(eFeatures.use_udf_int_1_for_co_report) Then
                If IsBICore() Then
                    If GIntegrator.FeatureSupport.MakePostRunEventOptionalOnReports Then
                        Return [MapNull](Me.RawData.Fields("udf_int_1").Value, False)
                    Else
                        Return True
                    End If
                End If
            Else
                Return False
            End If
        End Get
    End Property


End Class
