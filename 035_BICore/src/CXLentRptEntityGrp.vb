' Represents the fixed set of report entity groups that appear under a report in a browsable tree,
' such as columns, filters, parameters, sorts, cube dimensions and the source container. The
' groups live in an in-memory ADO recordset that Refresh builds and then filters to suit the
' parent report's kind. ID, Name, EOF and SSeek all read the current row of that recordset, so
' Parent must be set to a report and Refresh must run before any of them is used. UserAdd adds
' items to the group on the current row. It prompts the user through selection dialogs for
' reports, cube schema objects, container expressions, operators and values, or a data container,
' then passes the narrowed selection to CreateReportExpressions. Children returns a report entity
' browser parented to this object, and Delete removes this object together with its children.
Option Strict Off
Option Explicit On

Imports PLLIB
Imports BICore.modGlobalisation
Imports BICore.modCommonExtensions
Imports BICore.XCast
Imports stdole

''' <summary>
''' Implements IBrowsable for tree navigation over rstData, IAddChildren through UserAdd, IDeletable
''' through Delete, IDisplay for icons, and _IDeleteableOverride through AllowDelete, which protects
''' the source container group from deletion.
''' </summary>
Friend Class CXLentRptEntityGrp
	Implements IBrowsable
    Implements IAddChildren
    Implements IDeletable
    Implements IDisplay
    Implements _IDeleteableOverride

    ''' <summary>The group IDs (modMetaData.enumRptEntityGroups) under the names the UI uses.</summary>
    Public Enum enumType
        ''' <summary>
        ''' Each member takes its value straight from modMetaData.enumRptEntityGroups, so it can be
        ''' compared with the ids stored in rstData without conversion. The source container and
        ''' cube definition level groups that Refresh lists have no member here.
        ''' </summary>
        DISPLAY = modMetaData.enumRptEntityGroups.eDisplay
        FILTER = modMetaData.enumRptEntityGroups.eFilter
        PARAMETER = modMetaData.enumRptEntityGroups.eParameter
        SORT = modMetaData.enumRptEntityGroups.eSort
        AGG_FILTER = modMetaData.enumRptEntityGroups.eAggFilter
        AGG_PARAMETER = modMetaData.enumRptEntityGroups.eAggParameter
        UNION_LINK = modMetaData.enumRptEntityGroups.eUnionChildReport
        COL_DIMENSION = modMetaData.enumRptEntityGroups.eCubeColDimension
        ROW_DIMENSION = modMetaData.enumRptEntityGroups.eCubeRowDimension
        MEASURE = modMetaData.enumRptEntityGroups.eCubeMeasure
        CUBE_DEF_DIMENSION = modMetaData.enumRptEntityGroups.eCubeDefDimension
        CUBE_DEF_MEASURE = modMetaData.enumRptEntityGroups.eCubeDefMeasure
        PAGE_DIMENSION = modMetaData.enumRptEntityGroups.eCubePageDimension
    End Enum

    ''' <summary>
    ''' Disconnected in-memory recordset with one id/name row per group, created by Refresh. Its
    ''' current row is the group this object stands for, and its Filter decides which groups are
    ''' visible.
    ''' </summary>
    Private rstData As ADODB.Recordset
	''' <summary>
	''' Set through Parent. Refresh and UserAdd cast it with XCast.CastXReport, so it is expected to
	''' be a report.
	''' </summary>
	Private moParent As IBrowsable
	''' <summary>
	''' Created lazily by Children and reused on later calls instead of being rebuilt.
	''' </summary>
	Private moChildren As IBrowsable
	Private moParentGroup As IBrowsable
	
	''' <summary>
	''' Tree depth. Refresh sets it to the parent's level plus one, or to 0 when there is no parent.
	''' </summary>
	Private mlngExplorerLevel As Integer
    ''' <summary>
    ''' Read only by Refresh for cube definitions, where it decides whether the Levels group is
    ''' shown.
    ''' </summary>
    Private mblnIncludeLevels As Boolean
	
	''' <summary>
	''' Closes and releases the recordset. On Error Resume Next means a failure during teardown is
	''' ignored rather than raised.
	''' </summary>
	Private Sub Class_Terminate()
        On Error Resume Next
        ' Close runs only on an open recordset, because calling Close on one that is already
        ' closed raises an ADO error.
        If rstData IsNot Nothing Then If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
        rstData = Nothing
		
	End Sub

    ''' <summary>
    ''' Adds items to the group on the current row. It returns False when the user cancels or
    ''' nothing is chosen, -2 when a display or sort group has no expressions to offer, and
    ''' otherwise whatever CreateReportExpressions returns. Both cube and container-based paths can
    ''' jump to the getContainer label so the user picks a container first.
    ''' </summary>
    Public Function UserAdd() Implements IAddChildren.UserAdd
        Dim oXRpt As CXLentReport
        Dim strSource As String
        Dim strLookupCon As String
        Dim blnUseTimeWithDates As Boolean
        Dim oPlanner As CSQLPlanner
        Dim vntSelectedItems As Object
        Dim vntSelectedOperators As Object
        Dim vntSelectedResults As Object
        Dim blnMultiSelect As Boolean
        Dim oXBrws As IBrowsable
        Dim oXExpr As CXLentExpr
        Dim oBrws As IBrowsable
        Dim lngContainerID As Integer
        Dim vntReturn As Object
        Dim lngMY_ID As Integer
        Dim oContainer As CXLentContainer
        Dim oBrws_Container As IBrowsable
        Dim oConnection As CXLentCon
        Dim oXBrwsConnection As IBrowsable
        Dim vntColumnWidths As Object
        Dim blnIsETLPackage As Boolean
        Dim eLookupButtonMode As modPLGUI.LookupButtonMode

        ' False is the default, so every cancelled dialog and every early Exit Function reports
        ' that nothing was added.
        UserAdd = False
        ' The group id is captured once here. Later SSeek calls move rstData, so the branches
        ' below must use this copy and not ID.
        lngMY_ID = ID

        ' Union sub-report group. The user picks whole reports, or ETL units when the parent is an
        ' ETL package.
        If lngMY_ID = modMetaData.enumRptEntityGroups.eUnionChildReport Then 'Union Child Reports
            oXRpt = New CXLentReport
            oXBrws = oXRpt
            ' Widths for the six columns of the selection grid. The same array is reused when
            ' choosing a container.
            vntColumnWidths = New Object() {7800, 3500, 3000, 2500, 2500, 500}

            With oXRpt
                ' Restricts the browser to standard reports and also shows hidden ones. Depending
                ' on the parent, it then keeps only ETL sub-units or excludes them.
                .BrowseStandardReportsOnly = True
                .OverRideHiddenReportsFlag = True
                blnIsETLPackage = XCast.CastXReport(Parent).IsETLPackage
                If blnIsETLPackage Then
                    .BrowseETLSubUnitsOnly = True
                Else
                    .ExcludeETLSubUnitsInBrowse = True
                End If

                ' The browse flags are set first and Refresh runs after them, so the list offered
                ' to the user is loaded under those settings.
                oXBrws.Refresh()

                ' Full-node multi-select dialog. The prompt text depends on whether the parent is
                ' an ETL package.
                vntReturn = UserSelectMultiple(oXBrws, _
                                               True, _
                                               modPLGUI.enumSelectMode.eFullNodeMultiSelect, _
                                               IIf(blnIsETLPackage, GLL("PROMPT_SELECT_UNITS_FOR_ETL_PACK"), GLL("PROMPT_SELECT_REPS_FOR_UNION")), _
                                               Nothing, Nothing, Nothing, 0, "", vntColumnWidths, "", "", _
                                               modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

                ' Processes pending window messages so the screen repaints after the dialog
                ' closes, before the expressions are created.
                System.Windows.Forms.Application.DoEvents()

                ' A non-array return is treated as a cancel, and the method returns False.
                If IsArray(vntReturn) Then
                    ' Narrows the same report browser to the chosen ids, so it can be handed
                    ' directly to CreateReportExpressions as the record source.
                    .IsInFilter("id", vntReturn)
                    If oXBrws.NoData = False Then
                        oXBrws.MoveFirst()
                        ' MoveFirst first, so creation starts at the first selected report. The
                        ' parent report id becomes the owner of the new entries.
                        UserAdd = CreateReportExpressions(oXBrws, _
                                                          modMetaData.enumRptEntityGroups.eUnionChildReport, _
                                                          Parent.ID, Nothing, 1, Nothing, "")
                    End If
                Else
                    UserAdd = False
                End If

            End With

        Else
            ' Used only by the cube branch, to list the entities the parent report already has so
            ' they can be hidden from the choice list.
            Dim oTempQuery As New CXLentRptEntity

            ' Cube row, column, page and measure groups. Their items come from the OLAP schema of
            ' the report's connection, not from container expressions.
            If IsIn(New Object() {modMetaData.enumRptEntityGroups.eCubeRowDimension, _
                                  modMetaData.enumRptEntityGroups.eCubeColDimension, _
                                  modMetaData.enumRptEntityGroups.eCubeMeasure, _
                                  modMetaData.enumRptEntityGroups.eCubePageDimension}, lngMY_ID) Then

                'Code for definition of cube actuals  ############################################################
                oContainer = XCast.CastXReport(Parent).MyContainer

                ' If the report has no container, the user may pick one now by jumping to
                ' getContainer. In that case the cube objects themselves are not prompted for
                ' during this call.
                If oContainer Is Nothing Then
                    If GLOB.AXLentAdmin.AskYesNoQuestion("NO_CONTAINER") = MsgBoxResult.Yes Then
                        GoTo getContainer
                    Else
                        Exit Function
                    End If
                End If

                oBrws_Container = oContainer

                ' The report's connection supplies the connection string the schema browser
                ' queries.
                oConnection = XCast.CastXReport(Parent).MyConnection
                oXBrwsConnection = oConnection

                'Now need to find the dimensions from the connection
                UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oTempQuery).Refresh()

                ' Limits the existing entities to this report, so only objects already on it are
                ' subtracted from the list below.
                oTempQuery.AddToFilter("report_id = " & Parent.ID)

                ' Schema browser that reads dimensions or measures from the connection. It is
                ' reached through its IBrowsable view for Refresh, navigation and the dialog.
                Dim oXBrwsSchema As New CXLentSchema
                Dim oBrwsSchema As IBrowsable
                oBrwsSchema = oXBrwsSchema

                ' The dimension groups and the measure group differ in which existing entities are
                ' subtracted and which schema type is read.
                Select Case lngMY_ID
                    Case modMetaData.enumRptEntityGroups.eCubeRowDimension _
                      , modMetaData.enumRptEntityGroups.eCubeColDimension _
                      , modMetaData.enumRptEntityGroups.eCubePageDimension

                        ' Leaves out existing measure entities, so only dimension names already on
                        ' the report are removed from the dimension list.
                        oTempQuery.AddToFilter("report_entity_type_id <> " & modMetaData.enumRptEntityGroups.eCubeMeasure)

                        With oXBrwsSchema
                            .ConnectionString = oConnection.ConnectionString
                            ' Query timeout comes from the session setting, not a fixed value.
                            .CommandTimeout = GSesh("SQLExecTimeoutDefault")
                            .SchemaType = CXLentSchema.eSchemaType.eDimensions
                            'get list of dimensions for this cube - view it as a source
                            strSource = oBrws_Container.RawData.Fields("source").Value
                            ' Only the third restriction is set: the cube source stored on the
                            ' container. The first two stay open. In OLE DB for OLAP dimension and
                            ' measure schema rowsets, that position is the cube name.
                            .SchemaConstraints = New Object() {Nothing, Nothing, strSource}
                        End With

                        'get permitted dimensions
                        'then get list of dimensions used in this report from oReportDimensions

                        'Populate list for chose expression
                        'This is the opposite of above as we want to SHOW the fields that have already
                        ' been added to the report so remove all fields that aren't in Report_entitys
                        oBrwsSchema.Refresh()

                        'only ask for dimensions if they're not already in the report

                        oXBrwsSchema.AddToFilter("DIMENSION_TYPE <> 2") 'Dimension_Handler.MeasuresDimension


                        ' Adds one exclusion per entity already on the report. For example, a
                        ' report holding dimensions Time and Region also gets DIMENSION_NAME <>
                        ' 'Time' and DIMENSION_NAME <> 'Region', next to the DIMENSION_TYPE
                        ' exclusion. With no existing entities the loop body never runs.
                        Do Until UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oTempQuery).EOF
                            'Get the source to filter out from list box
                            oXBrwsSchema.AddToFilter("DIMENSION_NAME <> '" & UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oTempQuery).RawData.Fields("name").Value & "'")
                            ' Advancing the temp query is what ends the loop at EOF.
                            UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oTempQuery).MoveNext()
                        Loop

                    ' Keeps only existing measure entities, the opposite of the dimension case, so
                    ' only measure names are subtracted.
                    Case modMetaData.enumRptEntityGroups.eCubeMeasure
                        oTempQuery.AddToFilter("report_entity_type_id = " & modMetaData.enumRptEntityGroups.eCubeMeasure)

                        With oXBrwsSchema
                            .ConnectionString = oConnection.ConnectionString
                            .CommandTimeout = GSesh("SQLExecTimeoutDefault")
                            .SchemaType = CXLentSchema.eSchemaType.eMeasures
                            'get list of measures for this cube - view it as a source
                            strSource = oBrws_Container.RawData.Fields("source").Value
                            .SchemaConstraints = New Object() {Nothing, Nothing, strSource}
                        End With

                        'Populate list for chose expression
                        'This is the opposite of above as we want to SHOW the fields that have already
                        ' been added to the report so remove all fields that aren't in Report_entitys
                        oBrwsSchema.Refresh()

                        'only ask for measures if they're not already in the report

                        Do Until UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oTempQuery).EOF
                            'Get the source to filter out from list box
                            oXBrwsSchema.AddToFilter("MEASURE_NAME <> '" & UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oTempQuery).RawData.Fields("name").Value & "'")
                            UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oTempQuery).MoveNext()
                        Loop

                End Select

                ' The nested IIf picks the prompt object name: row, column or page dimension, with
                ' measure as the fallback for the only remaining group.
                vntReturn = UserSelectMultiple(oBrwsSchema, _
                                              False, _
                                              modPLGUI.enumSelectMode.eInputMultiple, _
                                              GLL("CHOOSE_OBJECT", IIf(lngMY_ID = modMetaData.enumRptEntityGroups.eCubeRowDimension, GLL("OBJ_ROW_DIMENSION"), IIf(lngMY_ID = modMetaData.enumRptEntityGroups.eCubeColDimension, GLL("OBJ_COL_DIMENSION"), IIf(lngMY_ID = modMetaData.enumRptEntityGroups.eCubePageDimension, GLL("OBJ_PAGE_DIMENSION"), GLL("OBJ_MEASURE"))))), _
                                              Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", _
                                              modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

                System.Windows.Forms.Application.DoEvents()

                ' The dialog returns names rather than ids, so the schema list is narrowed on
                ' MEASURE_NAME or DIMENSION_NAME according to the group.
                If IsArray(vntReturn) Then
                    If lngMY_ID = modMetaData.enumRptEntityGroups.eCubeMeasure Then
                        oXBrwsSchema.IsInFilter("MEASURE_NAME", vntReturn)
                    Else
                        oXBrwsSchema.IsInFilter("DIMENSION_NAME", vntReturn)
                    End If

                    ' Creation runs only if the name filter leaves at least one schema row.
                    If Not (oBrwsSchema.EOF And oBrwsSchema.BOF) Then
                        oBrwsSchema.MoveFirst()
                        ' The group id is cast to the metadata enum, so each new entity is typed
                        ' as a row, column, page dimension or measure.
                        UserAdd = CreateReportExpressions(oBrwsSchema, CType(lngMY_ID, modMetaData.enumRptEntityGroups), Parent.ID, Nothing, Nothing, Nothing, "")
                    End If

                Else
                    UserAdd = False
                End If

                ' Drops the local references to the container and connection objects once the cube
                ' work is done.
                oContainer = Nothing
                oBrws_Container = Nothing
                oConnection = Nothing
                oXBrwsConnection = Nothing

                'Always use container for cubes

                'End code for definition of cube actuals  ############################################################
            Else 'NOT UNION or OLAP Child report

                ' Positions this object on the source container row, which also clears the
                ' recordset filter. The report entity browser parented to this object below then
                ' sees that group as current.
                Call SSeek(modMetaData.enumRptEntityGroups.eSourceContainer)

                ' Loads the report's entities through this object as parent. Its first row holds
                ' the report's source container.
                Dim oReportEntity As New CXLentRptEntity
                Dim oBrws_ds As IBrowsable
                oBrws_ds = oReportEntity
                'Find the connection ID
                oBrws_ds.Parent = Me 'Need this to identify the selected report ID

                'Filters out for report only, but for all rptEntities
                '   and not rptExpressions work by connection(all ent's) or container(exprs)
                oBrws_ds.Refresh()

                'the field won't exist when report add is being executed
                If Not lngMY_ID = modMetaData.enumRptEntityGroups.eSourceContainer Then 'eSourceConnection
                    ' No entity row means the report has no container yet. The user is offered the
                    ' same container prompt as in the cube branch.
                    If oBrws_ds.RawData.RecordCount = 0 Then
                        If GLOB.AXLentAdmin.AskYesNoQuestion("NO_CONTAINER") = MsgBoxResult.Yes Then
                            GoTo getContainer
                        Else
                            Exit Function
                        End If
                    End If

                    ' The container id comes from entity_id on the first row. The expression list
                    ' below is drawn from that container.
                    lngContainerID = CInt(oBrws_ds.RawData.Fields("entity_id").Value)

                    ' Expression browser over the container. Its current row later supplies the
                    ' Lookup, Source, adtype and use_dropdown values for the chosen expression.
                    oXExpr = New CXLentExpr
                    oBrws = oXExpr

                    With oBrws
                        oXExpr.Container = lngContainerID
                        .Refresh()

                        'Now must filter out the default expressions that are added in by the
                        ' rptExpr trigger
                        If lngMY_ID <> modMetaData.enumRptEntityGroups.eDisplay Then
                            ' Default column expressions are offered only to the display group,
                            ' and default parameter expressions only to the parameter group. A
                            ' filter group loses both, the display group loses only default
                            ' parameters, and the parameter group loses only default columns.
                            oXExpr.AddToFilter("is_raw_field <> " & CXLentExpr.eIsRawField.eDefaultCols)
                        End If
                        If Not IsIn(New Object() {modMetaData.enumRptEntityGroups.eParameter}, lngMY_ID) Then
                            oXExpr.AddToFilter("is_raw_field <> " & CXLentExpr.eIsRawField.eDefaultPars)
                        End If

                        ' Display and sort groups share one path. They differ only in the usage
                        ' flag filtered on and in the dialog prompt.
                        If lngMY_ID = modMetaData.enumRptEntityGroups.eDisplay Or lngMY_ID = modMetaData.enumRptEntityGroups.eSort Then

                            If lngMY_ID = modMetaData.enumRptEntityGroups.eDisplay Then
                                oXExpr.AddToFilter("use_display <> 0")
                            ElseIf lngMY_ID = modMetaData.enumRptEntityGroups.eSort Then
                                oXExpr.AddToFilter("use_sort <> 0")
                            End If

                            ' Sub-query reports choose display fields with a plain multi-select
                            ' and their own prompt. This path skips the empty-list check.
                            If XCast.CastXReport(Parent).IsSubQueryReport And lngMY_ID = modMetaData.enumRptEntityGroups.eDisplay Then
                                vntSelectedItems = UserSelectMultiple(oBrws, _
                                                                True, _
                                                                modPLGUI.enumSelectMode.eMultiSelect, _
                                                                GLL("CHOOSE_DISPLAY_FIELDS"), _
                                                                Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", _
                                                                modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

                                System.Windows.Forms.Application.DoEvents()
                            Else
                                ' No usable expressions gives -2, and the selection stays unset,
                                ' so no entries are created further down.
                                If oBrws.NoData Then
                                    UserAdd = -2
                                Else
                                    vntSelectedItems = UserSelectMultiple(oBrws, _
                                                                    True, _
                                                                    modPLGUI.enumSelectMode.eInputMultiple, _
                                                                    GLL("CHOOSE_OBJECT", IIf(lngMY_ID = modMetaData.enumRptEntityGroups.eDisplay, GLL("OBJ_COLUMN_FIELDS"), GLL("OBJ_SORTS"))), _
                                                                    Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", _
                                                                    modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
                                End If

                                System.Windows.Forms.Application.DoEvents()
                            End If

                            ' The Or of the two negated flags is true unless the narrowed list is
                            ' empty, so creation runs for any non-empty selection.
                            If IsArray(vntSelectedItems) Then
                                oXExpr.IsInFilter("id", vntSelectedItems)
                                If oBrws.EOF = False Or oBrws.BOF = False Then
                                    oBrws.MoveFirst()
                                    UserAdd = CreateReportExpressions(oBrws, CType(lngMY_ID, modMetaData.enumRptEntityGroups), Parent.ID, Nothing, Nothing, Nothing, "")
                                End If
                            End If

                        ElseIf IsIn(New Object() {modMetaData.enumRptEntityGroups.eFilter, _
                                                  modMetaData.enumRptEntityGroups.eParameter, _
                                                  modMetaData.enumRptEntityGroups.eAggFilter, _
                                                  modMetaData.enumRptEntityGroups.eAggParameter}, lngMY_ID) Then

                            ' Filter, parameter and aggregate groups offer only expressions
                            ' flagged as usable in filters.
                            oXExpr.AddToFilter("use_filter <> 0")

                            ' The main MDI form is passed as the dialog owner, unlike the display
                            ' and sort prompts.
                            vntSelectedItems = UserSelectMultiple(oBrws, _
                                                                 True, _
                                                                 modPLGUI.enumSelectMode.eMultiSelect, _
                                                                 GLL("CHOOSE_OBJECT", GLL("OBJ_FILTER_FIELDS")), _
                                                                 Nothing, Nothing, My.Forms.mdiMain, 0, "", Nothing, "[Null]", "", _
                                                                 modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

                            System.Windows.Forms.Application.DoEvents()

                            If IsArray(vntSelectedItems) Then
                                ' The expression list is narrowed to the chosen ids. The lookup
                                ' settings below are read from its current row.
                                oXExpr.IsInFilter("id", vntSelectedItems)

                                Dim oBrws_UserOpSelect As IBrowsable
                                ' Operator list. It is reached both through IBrowsable for the
                                ' dialog and seek and as CXLentOperator.
                                oBrws_UserOpSelect = New CXLentOperator

                                Dim oXOp_UserOpSelect As CXLentOperator

                                oXOp_UserOpSelect = oBrws_UserOpSelect
                                oBrws_UserOpSelect.Refresh()

                                ' Pass-through parameters skip the operator dialog and always use
                                ' equal-to.
                                If Not oXExpr.IsPassThrougParam Then

                                    vntSelectedOperators = UserSelectMultiple(oBrws_UserOpSelect, _
                                                                             True, _
                                                                             modPLGUI.enumSelectMode.eMultiSelect, _
                                                                             GLL("CHOOSE_OBJECT", GLL("OBJ_COMPARISON_METHOD")), _
                                                                             Nothing, Nothing, My.Forms.mdiMain, 0, "", Nothing, "[Null]", "", _
                                                                             modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

                                    System.Windows.Forms.Application.DoEvents()

                                Else
                                    vntSelectedOperators = New Object() {CXLentOperator.eOperators.eEqualTo}
                                End If

                                ' Only the first selected operator is used. Seeking to it makes
                                ' its row current, so needs_comparator and ID describe that
                                ' operator.
                                If IsArray(vntSelectedOperators) Then

                                    'now fill in the compatible expression field
                                    Call oBrws_UserOpSelect.SSeek(vntSelectedOperators(LBound(vntSelectedOperators)))
                                    ' Operators that take no value skip the value prompt and
                                    ' continue with an empty value.
                                    If Not oBrws_UserOpSelect.RawData.Fields("needs_comparator").Value Then
                                        GoTo noComparator
                                    End If

                                    ' A value lookup is prepared only for operators that compare
                                    ' against a value, not sub-query or parallel-query membership,
                                    ' and never for aggregate parameters. In the excluded cases
                                    ' strLookupCon and strSource stay unassigned.
                                    If Not IsIn(New Object() {CXLentOperator.eOperators.eInSubQuery, CXLentOperator.eOperators.eNotInSubQuery, _
                                                              CXLentOperator.eOperators.eInParallelQuery, CXLentOperator.eOperators.eNotInParallelQuery}, oBrws_UserOpSelect.ID) _
                                      And Not IsIn(New Object() {modMetaData.enumRptEntityGroups.eAggParameter}, lngMY_ID) Then

                                        'Filter is correct for these as prompting for values
                                        Dim oXRpt_gL As CXLentReport
                                        Dim oCon_gl As CXLentCon

                                        oXRpt_gL = Parent

                                        oCon_gl = oXRpt_gL.MyConnection

                                        ' The lookup source passed to the value dialog is a tag
                                        ' plus the expression's Lookup text, with Null mapped to
                                        ' an empty string. For example, a CSV list lookup holding
                                        ' A,B gives "<CSVLIST>:A,B". Derived base tables build
                                        ' their SQL for the connection type. Any other type falls
                                        ' through to GetLookupSQL on the expression's Source, with
                                        ' distinct support defaulting to True when Null and the
                                        ' final flag True only for the filter group.
                                        If XCast.CastXExpr(oBrws).LookupType = CXLentExpr.eLookupTypes.eSQLLookup Then
                                            strLookupCon = "<SQL>:" & MapNull(oBrws.RawData.Fields("Lookup").Value, "")
                                        ElseIf XCast.CastXExpr(oBrws).LookupType = CXLentExpr.eLookupTypes.eSQLLookupPair Then
                                            strLookupCon = "<SQLPAIR>:" & MapNull(oBrws.RawData.Fields("Lookup").Value, "")
                                        ElseIf XCast.CastXExpr(oBrws).LookupType = CXLentExpr.eLookupTypes.eSQLLookupMultiselect Then
                                            strLookupCon = "<SQLMULTISELECT>:" & MapNull(oBrws.RawData.Fields("Lookup").Value, "")
                                        ElseIf XCast.CastXExpr(oBrws).LookupType = CXLentExpr.eLookupTypes.eSQLLookupPairMultiselect Then
                                            strLookupCon = "<SQLPAIRMULTISELECT>:" & MapNull(oBrws.RawData.Fields("Lookup").Value, "")
                                        ElseIf XCast.CastXExpr(oBrws).LookupType = CXLentExpr.eLookupTypes.eDerivedBaseTable Then
                                            strLookupCon = "<SQL>:" & XCast.CastXExpr(oBrws).LookupSQLBaseTable(XCast.CastXReport(Parent).MyConnectionType.ID)
                                        ElseIf XCast.CastXExpr(oBrws).LookupType = CXLentExpr.eLookupTypes.eTextFile Then
                                            strLookupCon = "<FILE>:" & MapNull(oBrws.RawData.Fields("Lookup").Value, "")
                                        ElseIf XCast.CastXExpr(oBrws).LookupType = CXLentExpr.eLookupTypes.eCSVList Then
                                            strLookupCon = "<CSVLIST>:" & MapNull(oBrws.RawData.Fields("Lookup").Value, "")
                                        Else
                                            'over most table rows we have [SQLName] , [CODE_NAME]
                                            'but over views we have in [CODE_NAME] only but we need both
                                            'So the returned SQL must always have both with the alias of the
                                            '   first being [CODE_NAME] and the second being [DESCRIPTION]
                                            strLookupCon = oXRpt_gL.GetLookupSQL _
                                               (oBrws.RawData.Fields("Source").Value _
                                              , MapNull(XCast.CastXReport(Parent).MyConnectionType.RawData.Fields("distinct_support").Value, True) _
                                              , IIf(lngMY_ID = modMetaData.enumRptEntityGroups.eFilter, True, False) _
                                              )
                                        End If

                                        ' Whether dates carry a time part, and the connection
                                        ' string, are both passed to the value dialog.
                                        blnUseTimeWithDates = oCon_gl.UseTimeWithDates

                                        strSource = oCon_gl.ConnectionString

                                        oXRpt_gL = Nothing
                                        oCon_gl = Nothing

                                    End If
' Re-entered after a value fails the type check, so the value prompt repeats. blnMultiSelect is
' only ever set to True here and never cleared.
checkResult:
                                    ' In and Not In take a list of values, so the dialog allows
                                    ' several picks. Multiselect lookup types force the same.
                                    If IsIn(New Object() {CXLentOperator.eOperators.eIn, CXLentOperator.eOperators.eNotIn}, oBrws_UserOpSelect.ID) Then
                                        blnMultiSelect = True
                                    End If
                                    If IsIn(New Object() {CXLentExpr.eLookupTypes.eSQLLookupMultiselect, CXLentExpr.eLookupTypes.eSQLLookupPairMultiselect}, XCast.CastXExpr(oBrws).LookupType) Then
                                        blnMultiSelect = True
                                    End If

                                    ' Pair lookups show codes next to descriptions. For example, a
                                    ' pair lookup with In gives the multiple-with-code mode, while
                                    ' a plain SQL lookup with equal-to gives the combo mode.
                                    If IsIn(New Object() {CXLentExpr.eLookupTypes.eSQLLookupPair, CXLentExpr.eLookupTypes.eSQLLookupPairMultiselect}, XCast.CastXExpr(oBrws).LookupType) Then
                                        If blnMultiSelect Then
                                            'multiple-select combo
                                            eLookupButtonMode = modPLGUI.LookupButtonMode.eLookupMultipleWithCode
                                        Else
                                            eLookupButtonMode = modPLGUI.LookupButtonMode.eLookupSingleWithCode
                                            'combo
                                        End If
                                    Else
                                        If blnMultiSelect Then
                                            eLookupButtonMode = modPLGUI.LookupButtonMode.eLookupMultiple
                                        Else
                                            eLookupButtonMode = modPLGUI.LookupButtonMode.eLookupCombo
                                        End If
                                    End If

                                    ' Comparison operators prompt for a value. Sub-query and
                                    ' parallel-query operators instead ask for a sub-query report.
                                    If Not IsIn(New Object() {CXLentOperator.eOperators.eInSubQuery, CXLentOperator.eOperators.eNotInSubQuery, _
                                                              CXLentOperator.eOperators.eInParallelQuery, CXLentOperator.eOperators.eNotInParallelQuery}, oBrws_UserOpSelect.ID) Then

                                        'SQLPlanner Support
                                        If XCast.CastXContainer(XCast.CastXReport(Parent).MyContainer).UseSQLPlannerForExec Then
                                            ' The container's SQL planner worker, when it uses
                                            ' one, is passed as the dialog's last argument.
                                            ' Otherwise Nothing is passed.
                                            oPlanner = XCast.CastXContainer(XCast.CastXReport(Parent).MyContainer).MySQLPlannerWorker
                                        End If

                                        ' The parameter array holds the lookup source, connection
                                        ' string, session lookup limit, the expression's ADO type
                                        ' and the date-time flag. use_dropdown chooses combo input
                                        ' over a plain single input. Switch always matches,
                                        ' because only the four filter and parameter groups reach
                                        ' this point.
                                        vntSelectedResults = UserSelectMultiple(Nothing, _
                                                                                False, _
                                                                                IIf(CBool(UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oXExpr).RawData.Fields("use_dropdown").Value), modPLGUI.enumSelectMode.eComboInput, modPLGUI.enumSelectMode.eInputSingle), _
                                                                                Switch(lngMY_ID = modMetaData.enumRptEntityGroups.eFilter, GLL("PROMPT_COMPARISON_VALUE"), _
                                                                                       lngMY_ID = modMetaData.enumRptEntityGroups.eParameter, GLL("PROMPT_OPTIONAL_DEFAULT"), _
                                                                                       lngMY_ID = modMetaData.enumRptEntityGroups.eAggFilter, GLL("PROMPT_COMPARISON_VALUE"), _
                                                                                       lngMY_ID = modMetaData.enumRptEntityGroups.eAggParameter, GLL("PROMPT_OPTIONAL_DEFAULT")), _
                                                                                Nothing, _
                                                                                New Object() {strLookupCon, strSource, GSesh("LookupLimit"), UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oXExpr).RawData.Fields("adtype").Value, blnUseTimeWithDates}, _
                                                                                My.Forms.mdiMain, 0, "", Nothing, "[Null]", "", _
                                                                                eLookupButtonMode, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, oPlanner)
                                        'with multiselect enable, result will arrive as an array of selected items

                                        oPlanner = Nothing

                                        System.Windows.Forms.Application.DoEvents()

                                    Else
                                        ' Lets the user pick a report of the sub-query type. The
                                        ' choice becomes the comparison value.
                                        vntSelectedResults = UserSelectReport(My.Forms.mdiMain, CXLentGroup.enumReportTypes.eSubQueryReport, False)
                                        System.Windows.Forms.Application.DoEvents()
                                    End If

                                    ' Only the first returned value is kept. A non-array return,
                                    ' meaning cancel, leaves the value Nothing.
                                    If IsArray(vntSelectedResults) Then
                                        vntSelectedResults = vntSelectedResults(LBound(vntSelectedResults))
                                    Else
                                        vntSelectedResults = Nothing
                                    End If

                                    ' Jumps past noComparator so the value just obtained is not
                                    ' cleared.
                                    GoTo doneGetCriteria
noComparator:
                                    ' Operators without a comparator continue here with no value.
                                    vntSelectedResults = Nothing
doneGetCriteria:

                                    'If NO OVERIDE OF THE STANDARD OPERATOR is required then go straight to creating expressions
                                    If (Not IsNothing(vntSelectedResults)) _
                                          Or (Not oBrws_UserOpSelect.RawData.Fields("needs_comparator").Value) Then
                                        ' Expressions are created when a value was given or the
                                        ' operator needs none, so cancelling a needed value adds
                                        ' nothing. The type check applies only to filter and
                                        ' aggregate filter groups that have a value.
                                        If (lngMY_ID = modMetaData.enumRptEntityGroups.eFilter Or lngMY_ID = modMetaData.enumRptEntityGroups.eAggFilter) And Not IsNothing(vntSelectedResults) Then

                                            ' A value is rejected only when three things hold:
                                            ' after system variable substitution it does not
                                            ' convert to the column's ADO type, the operator is
                                            ' not In or Not In (whose list text is not checked),
                                            ' and it is not wrapped in @ at both ends. For
                                            ' example, abc for a numeric column with equal-to is
                                            ' rejected, while any @...@ value passes.
                                            If Not IsCorrectType(SubstituteSysVars(CStr(vntSelectedResults)), CInt(oBrws.RawData.Fields("adtype").Value)) _
                                              And Not IsIn(New Object() {CXLentOperator.eOperators.eIn, CXLentOperator.eOperators.eNotIn}, oBrws_UserOpSelect.ID) _
                                              And Not (Left(CStr(vntSelectedResults), 1) = "@" And Right(CStr(vntSelectedResults), 1) = "@") Then
                                                modMain.MsgBox(GLOB.AXLentAdmin.GetLabel("INVALID_DATATYPE", New Object() {vntSelectedResults, UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oXExpr).Name}), _
                                                               MsgBoxStyle.Information, _
                                                               GLL("HEAD_INVALID_TYPE"), _
                                                               "", _
                                                               0)
                                                ' Shows the message and goes back to the value
                                                ' prompt. This repeats until the value passes or the
                                                ' user cancels.
                                                GoTo checkResult
                                            End If

                                        End If

                                        ' Aggregate filters and aggregate parameters are created
                                        ' with the count aggregator. The other groups pass
                                        ' Nothing.
                                        If Not (oBrws.EOF And oBrws.BOF) Then
                                            oBrws.MoveFirst()
                                            UserAdd = CreateReportExpressions(oBrws, lngMY_ID, Parent.ID, oBrws_UserOpSelect.ID, vntSelectedResults, _
                                              IIf(IsIn(New Object() {modMetaData.enumRptEntityGroups.eAggFilter, modMetaData.enumRptEntityGroups.eAggParameter}, lngMY_ID), CXLentRptEntity.eAggregators.eCount, Nothing), "")
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf lngMY_ID = modMetaData.enumRptEntityGroups.eCubeDefDimension Then
                            'Prompt for new Dimension NAME
                            If GSesh("MaxCubeDimensions") > -1 Then
                                'Check if too many dimensions in report
                                'Check if defined max is exceeded
                                If XCast.CastXReport(Parent).DimensionCount >= GSesh("MaxCubeDimensions") Then
                                    'RaiseMe Error
                                    GLOB.AXLentAdmin.Errors("MAX_CONFIGURED_DIMENSION_COUNT_EXCEEDED").RaiseMe(New Object() {GSesh("MaxCubeDimensions")})
                                End If
                            End If

                            ' When the MaxCubeDimensions setting is not -1, the check above raises
                            ' an error once the definition already has that many dimensions, so no
                            ' name is asked for. These locals serve the single-name prompt and the
                            ' new dimension's id.
                            Dim oBrws_Dimension As IBrowsable
                            Dim vntDimensionNAME As Object
                            Dim vntNewDimension As Object

                            'Note : this dimension must be checking against a master LIST
                            'of potential coded dimensions.

                            vntDimensionNAME = UserSelectMultiple(Nothing, _
                                                                 False, _
                                                                 modPLGUI.enumSelectMode.eInputSingle, _
                                                                 GLL("PROMPT_NAME_FOR_OBJECT", GLL("OBJ_DIMENSION")), _
                                                                 Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", _
                                                                 modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)

                            System.Windows.Forms.Application.DoEvents()

                            ' Only the first entry of the name dialog's result is used, and
                            ' creation happens only for a non-blank name.
                            If IsArray(vntDimensionNAME) Then
                                vntDimensionNAME = vntDimensionNAME(LBound(vntDimensionNAME))
                                If vntDimensionNAME > "" Then
                                    'We should be selecting ONE from the actual available LIST of pre-defined coded dims

                                    'once the dimension name is entered then create a report dimension according to that single dim definition
                                    vntNewDimension = CreateReportExpressions(oBrws_Dimension, modMetaData.enumRptEntityGroups.eCubeDefDimension, Parent.ID, Nothing, Nothing, Nothing, CStr(vntDimensionNAME))
                                    ' The new dimension is created from the name alone. The
                                    ' returned array's first element is its id, which a fresh
                                    ' report entity browser parented to this group seeks to.
                                    Dim oReportDimension As CXLentRptEntity

                                    'It does not seem that you can create a report entity without casting
                                    ' as CXLentRptEntity
                                    'As below
                                    oReportDimension = New CXLentRptEntity
                                    Dim oBrwsReportDimension As IBrowsable
                                    oBrwsReportDimension = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oReportDimension)
                                    With oBrwsReportDimension
                                        'Take care to specify "SourceContainerID" and "parentReportID"

                                        oBrwsReportDimension.Parent = Me

                                        ' Refresh loads the report's entities through this group
                                        ' as parent. SSeek then makes the new dimension the
                                        ' current row before the dimension tool opens on it.
                                        .Refresh()

                                        Call .SSeek(CInt(vntNewDimension(LBound(vntNewDimension))))

                                    End With
                                    oBrwsReportDimension = Nothing

                                    ' The result is the new dimension's id, not a Boolean.
                                    UserAdd = vntNewDimension(LBound(vntNewDimension))

                                    Call oReportDimension.DimensionTool()
                                End If
                            End If

                        ElseIf lngMY_ID = modMetaData.enumRptEntityGroups.eCubeDefMeasure Then

                            'Prompt for new measure NAME

                            vntSelectedItems = UserSelectMultiple(oBrws, _
                                                                True, _
                                                                modPLGUI.enumSelectMode.eInputMultiple, _
                                                                GLL("CHOOSE_MEASURE_FIELDS"), _
                                                                Nothing, Nothing, My.Forms.mdiMain, 0, "", Nothing, "[Null]", "", _
                                                                modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
                            ' The measure definition path chooses source expressions first and
                            ' then a single aggregation function for all of them.
                            System.Windows.Forms.Application.DoEvents()

                            If IsArray(vntSelectedItems) Then
                                Dim lngAggType_Result As Short
                                Dim aAggType_Values As Integer()
                                Dim aAggType_Lookups As String()
                                ' The values and labels are parallel arrays: position n in each
                                ' describes the same option offered by UserSelectOption.
                                aAggType_Values = New Integer() {CXLentExpr.eAggregationTypes.eSumMeasure _
                                                               , CXLentExpr.eAggregationTypes.eMinMeasure _
                                                               , CXLentExpr.eAggregationTypes.eMaxMeasure _
                                                               , CXLentExpr.eAggregationTypes.eCountMeasure}

                                aAggType_Lookups = New String() {GLL("OBJ_AGG_SUM"), _
                                                                 GLL("OBJ_AGG_MIN"), _
                                                                 GLL("OBJ_AGG_MAX"), _
                                                                 GLL("OBJ_AGG_COUNT")}

                                lngAggType_Result = UserSelectOption(aAggType_Values, _
                                                       aAggType_Lookups, _
                                                       GLL("PROMPT_SELECT_FUNC_FOR_MEASURE"))
                                System.Windows.Forms.Application.DoEvents()

                                ' A result of -1 means the option prompt was cancelled, and
                                ' nothing is created. Otherwise the result is passed as the
                                ' aggregation for every chosen expression.
                                If lngAggType_Result > -1 Then
                                    oXExpr.IsInFilter("id", vntSelectedItems)

                                    If Not (oBrws.EOF And oBrws.BOF) Then
                                        oBrws.MoveFirst()
                                        UserAdd = CreateReportExpressions(oBrws, lngMY_ID, Parent.ID, Nothing, Nothing, lngAggType_Result, "")
                                    End If

                                End If

                            End If
                        ElseIf lngMY_ID <> modMetaData.enumRptEntityGroups.eSourceContainer Then
                            ' Any other group, for example Levels, returns False without
                            ' prompting.
                            Exit Function
                        End If
                    End With

                Else
' Reached either when the current group is the source container or by a jump after the user agreed
' to choose a missing container.
getContainer:
                    oContainer = New CXLentContainer
                    oBrws_Container = oContainer
                    vntColumnWidths = New Object() {7800, 3500, 3000, 2500, 2500, 500}

                    ' The container list also shows the parent connection's description, matching
                    ' the extra column caption in the dialog.
                    XCast.CastXContainer(oBrws_Container).IncludeConnDescInDetails = True
                    oBrws_Container.Refresh()

                    ' Only when this feature check passes is the list narrowed by OLAP type. Cube
                    ' reports see only local cube and OLAP services containers. Cube definitions
                    ' see non-OLAP containers whose is_join is neither 4 nor 5. All other reports
                    ' see non-OLAP containers only.
                    If FeatureSupported(21) Then
                        If XCast.CastXReport(Parent).IsCubeReport Then
                            oContainer.IsInFilter("olap_type_id", New Object() {CXLentConTyp.eOLAPConType.eLocalCube, CXLentConTyp.eOLAPConType.eOLAPServices})
                        ElseIf XCast.CastXReport(Parent).IsCubeDefinition Then
                            oContainer.AddToFilter("olap_type_id = null")
                            oContainer.AddToFilter("is_join <> 5")
                            oContainer.AddToFilter("is_join <> 4")
                        Else
                            oContainer.AddToFilter("olap_type_id = null")
                        End If
                    End If

                    ' Single full-node selection with description, parent connection and id
                    ' columns.
                    vntReturn = UserSelectMultiple(oBrws_Container, _
                                                   True, _
                                                   modPLGUI.enumSelectMode.eFullNodeSelect, _
                                                   GLL("PROMPT_SELECT_DATA_CONTAINER"), _
                                                   New Object() {"Description", "Parent Connection", "ID"}, _
                                                   Nothing, Nothing, 0, "", vntColumnWidths, "", "", _
                                                   modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, True, -1, Nothing)

                    System.Windows.Forms.Application.DoEvents()

                    If IsArray(vntReturn) Then
                        ' Clears the ADO filter set on the container list, so narrowing to the
                        ' chosen id starts from the whole list.
                        oBrws_Container.RawData.Filter = ""
                        oContainer.IsInFilter("id", vntReturn)
                        ' Checks the user's permission for the secured action with this code on
                        ' the chosen container before anything is created.
                        XCast.CastIPermissionCheck(oContainer).AssertPermissionCheck(CType(10302, PLLIB.eSecuredActions), -1)
                        If Not oBrws_Container.NoData Then
                            oBrws_Container.MoveFirst()
                            ' Creates the source container entity for the parent report from the
                            ' selected container row.
                            UserAdd = CreateReportExpressions(oBrws_Container, modMetaData.enumRptEntityGroups.eSourceContainer, Parent.ID, Nothing, Nothing, Nothing, "")
                        End If
                    Else
                        UserAdd = False
                    End If
                End If
            End If
        End If

    End Function

    ReadOnly Property BOF() As Boolean Implements IBrowsable.BOF
        Get
            ' Reads rstData directly, so it fails if Refresh has not yet created the recordset.
            BOF = rstData.BOF
        End Get
    End Property

    ''' <summary>
    ''' Each access sets this group as the child browser's parent, so the child list follows
    ''' whichever group row is current.
    ''' </summary>
    ReadOnly Property Children() As IBrowsable Implements IBrowsable.Children
        Get
            If moChildren Is Nothing Then
                moChildren = New CXLentRptEntity
            End If

            moChildren.Parent = Me

            Children = moChildren

        End Get
    End Property

    ReadOnly Property DerivedField(ByVal Name As String) As Object Implements IBrowsable.Item
        Get

        End Get
    End Property

    ''' <summary>
    ''' Reads rstData directly, so it fails if Refresh has not yet created the recordset.
    ''' </summary>
    ReadOnly Property EOF() As Boolean Implements IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property

    ReadOnly Property ID() As Integer Implements IBrowsable.ID
        Get
            ' ADO field lookup ignores case, so "ID" finds the "id" column built in Refresh.
            ID = rstData.Fields("ID").Value

        End Get
    End Property

    ''' <summary>
    ''' Refresh sets this, so a value assigned beforehand is overwritten on the next Refresh.
    ''' </summary>
    Public Property Level() As Integer Implements IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    ReadOnly Property Name() As String Implements IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property

    ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
        Get
            ' True when the current filter leaves no visible group, not only when the recordset
            ' has no rows.
            NoData = rstData.EOF And rstData.BOF
        End Get
    End Property

    ''' <summary>
    ''' Must be a report before Refresh or UserAdd runs, because both cast it to CXLentReport.
    ''' </summary>
    Property Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property

    ReadOnly Property RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            ' Returns the live recordset, so a caller that changes its Filter or position also
            ' moves this object's current group.
            RawData = rstData
        End Get
    End Property

    ReadOnly Property TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            ' Fixed key used by SmallIcon to find the icon for group nodes.
            TypeKEY = "ReportEntTyp"
        End Get
    End Property

    ReadOnly Property TypeName() As String Implements IBrowsable.TypeName
        Get
            ' The caption label receives the current group id as its argument.
            TypeName = GLL("OBJ_REP_ENT_TYPE_GROUP", ID)
        End Get
    End Property
    Public ReadOnly Property AllowDelete() As Boolean Implements _IDeleteableOverride.AllowDelete
        Get
            ' Only the source container row refuses deletion. The check uses the current row.
            If ID = modMetaData.enumRptEntityGroups.eSourceContainer Then 'eSourceConnection
                AllowDelete = False
            Else
                AllowDelete = True
            End If
        End Get
    End Property

    ''' <summary>
    ''' No large icon is provided.
    ''' </summary>
    ReadOnly Property LargeIcon() As StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get
            LargeIcon = Nothing
        End Get
    End Property

    ''' <summary>
    ''' No preview picture is provided.
    ''' </summary>
    ReadOnly Property Preview() As StdPicture Implements PLLIB.IDisplay.Preview
        Get
            Preview = Nothing
        End Get
    End Property

    ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            ' The icon is looked up by the fixed TypeKEY, so every group row shows the same icon.
            Return TryGetIcon(TypeKEY)
        End Get
    End Property

    ''' <summary>
    ''' Takes effect only at the next Refresh, and only for cube definition reports.
    ''' </summary>
    WriteOnly Property IncludeLevels() As Boolean
        Set(ByVal value As Boolean)
            mblnIncludeLevels = value
        End Set
    End Property

    Sub MoveFirst() Implements IBrowsable.MoveFirst
        ' Moves within the visible rows. On an empty filtered set ADO raises an error.
        rstData.MoveFirst()
    End Sub

    Sub MoveLast() Implements IBrowsable.MoveLast
        ' Moves within the visible rows. On an empty filtered set ADO raises an error.
        rstData.MoveLast()
    End Sub

    Sub MoveNext() Implements IBrowsable.MoveNext
        ' Moves within the visible rows. Past the last row EOF becomes True.
        rstData.MoveNext()
    End Sub

    Sub MovePrevious() Implements IBrowsable.MovePrevious
    End Sub

    ''' <summary>
    ''' Rebuilds the whole group list from scratch each time. The captions and the visible set
    ''' depend on the parent report's kind at the moment of the call.
    ''' </summary>
    Sub Refresh() Implements IBrowsable.Refresh

        If Not moParent Is Nothing Then
            ' Tree depth is one deeper than the parent, or 0 at the root.
            Level = moParent.Level + 1
        Else
            Level = 0
        End If

        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If

        Dim sSQL As String

        Dim oXRpt As CXLentReport
        ' The ETL package and data pump flags are read once, up front, and only affect captions.
        oXRpt = XCast.CastXReport(Parent)

        Dim blnETLPackage As Boolean = oXRpt.IsETLPackage
        Dim blnDataPump As Boolean = oXRpt.IsDataPump
        oXRpt = Nothing 'clean up pointer

        ' Fields are appended before Open with no source, which in ADO gives an in-memory
        ' recordset holding only the rows added here.
        rstData = New ADODB.Recordset
        With rstData
            'Define recordset - Table
            .Fields.Append("id", ADODB.DataTypeEnum.adInteger)
            .Fields.Append("name", ADODB.DataTypeEnum.adVarChar, 100)
            'Create New Recordset
            .Open()
            'Add new records
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eSourceContainer, TranslateCaption("Source Container", "TABDESC")}) '"Source Connection"
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eDisplay, IIf(blnDataPump, TranslateCaption("Source Fields", "TABDESC"), TranslateCaption("Columns", "TABDESC"))})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eCubeDefDimension, TranslateCaption("Dimensions", "TABDESC")}) 'Dimensions
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eCubeDefMeasure, TranslateCaption("Measures", "TABDESC")})  'Measures
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eCubeDefLevel, TranslateCaption("Levels", "TABDESC")}) 'Levels
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eFilter, TranslateCaption("Filters", "TABDESC")})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eParameter, TranslateCaption("Parameters", "TABDESC")})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eSort, TranslateCaption("Sort Fields", "TABDESC")})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eAggFilter, TranslateCaption("Aggregate Filters", "TABDESC")})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eUnionChildReport, IIf(blnETLPackage, TranslateCaption("Package ETL Units", "TABDESC"), TranslateCaption("Union Sub Reports", "TABDESC"))})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eCubePageDimension, TranslateCaption("Cube Page", "TABDESC")})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eCubeRowDimension, TranslateCaption("Cube Row", "TABDESC")})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eCubeColDimension, TranslateCaption("Cube Column", "TABDESC")})
            .AddNew(New Object() {"id", "name"}, New Object() {modMetaData.enumRptEntityGroups.eCubeMeasure, TranslateCaption("Cube Measure", "TABDESC")})

            ' Order matters. Union, ETL and Fusion HTML reports are tested first and show only the
            ' sub-report group, even if they are also cube reports.
            If XCast.CastXReport(Parent).IsUnionReport Or XCast.CastXReport(Parent).IsETLPackage Or XCast.CastXReport(Parent).IsFusionHTMLReport Then
                .Filter = "id = " & modMetaData.enumRptEntityGroups.eUnionChildReport
            ElseIf XCast.CastXReport(Parent).UsesSPContainer Or XCast.CastXReport(Parent).UsesSQLQueryContainer Then
                ' Stored procedure and SQL query containers show only the container, display and
                ' parameter groups.
                .Filter = "(id = " & modMetaData.enumRptEntityGroups.eSourceContainer & ") OR (id = " & modMetaData.enumRptEntityGroups.eDisplay & ") OR (id = " & modMetaData.enumRptEntityGroups.eParameter & ")"
            ElseIf XCast.CastXReport(Parent).IsCubeReport Then 'put this at end because union might also be a cube report
                ' A cube report with an output template shows only the container. Without one,
                ' Analysis Server cube reports also show only the container, and the others add
                ' the four cube groups.
                If MapNull(Parent.RawData.Fields("output_template").Value, "") = "" Then
                    If CheckIsAnalysisServerCubeReport() Then
                        .Filter = "(id = " & modMetaData.enumRptEntityGroups.eSourceContainer & ")"
                    Else
                        .Filter = "(id = " & modMetaData.enumRptEntityGroups.eSourceContainer & ") OR (id = " & modMetaData.enumRptEntityGroups.eCubeRowDimension & ") OR (id = " & modMetaData.enumRptEntityGroups.eCubeColDimension & ") OR (id = " & modMetaData.enumRptEntityGroups.eCubePageDimension & ")  OR (id = " & modMetaData.enumRptEntityGroups.eCubeMeasure & ")"
                    End If
                Else
                    .Filter = "(id = " & modMetaData.enumRptEntityGroups.eSourceContainer & ")" 'for output templates - just need a container, default to excel
                End If
            ElseIf XCast.CastXReport(Parent).IsCubeDefinition Then
                ' Cube definitions show the container, dimension, measure, filter and parameter
                ' groups, plus Levels when IncludeLevels was set.
                If mblnIncludeLevels Then
                    .Filter = "(id = " & modMetaData.enumRptEntityGroups.eSourceContainer & ") OR (id = " & modMetaData.enumRptEntityGroups.eCubeDefDimension & ") OR (id = " & modMetaData.enumRptEntityGroups.eCubeDefMeasure & ") OR (id = " & modMetaData.enumRptEntityGroups.eCubeDefLevel & ") OR (id = " & modMetaData.enumRptEntityGroups.eFilter & ") OR (id = " & modMetaData.enumRptEntityGroups.eParameter & ")"
                Else
                    .Filter = "(id = " & modMetaData.enumRptEntityGroups.eSourceContainer & ") OR (id = " & modMetaData.enumRptEntityGroups.eCubeDefDimension & ") OR (id = " & modMetaData.enumRptEntityGroups.eCubeDefMeasure & ") OR (id = " & modMetaData.enumRptEntityGroups.eFilter & ") OR (id = " & modMetaData.enumRptEntityGroups.eParameter & ")"
                End If
            Else
                'Filters so that when you refresh the form, you also refresh the Union report child expressions
                ' which are created in the trigger/stored proc that runs on rptInsert
                .Filter = "id <> " & modMetaData.enumRptEntityGroups.eUnionChildReport _
                        & " AND id <> " & modMetaData.enumRptEntityGroups.eCubeRowDimension _
                        & " And id <> " & modMetaData.enumRptEntityGroups.eCubeColDimension _
                        & " And id <> " & modMetaData.enumRptEntityGroups.eCubePageDimension _
                        & " And id <> " & modMetaData.enumRptEntityGroups.eCubeMeasure _
                        & " And id <> " & modMetaData.enumRptEntityGroups.eCubeDefDimension _
                        & " And id <> " & modMetaData.enumRptEntityGroups.eCubeDefMeasure _
                        & " AND id <> " & modMetaData.enumRptEntityGroups.eCubeDefLevel
            End If

            ' Commits the added rows into the in-memory recordset. There is no database behind it.
            .UpdateBatch()

            ' Positions on the first visible group when the filter leaves any.
            If Not .EOF Then
                .MoveFirst()
            End If

        End With
    End Sub

    ''' <summary>
    ''' Clears the filter before searching, so groups hidden by Refresh become visible and findable
    ''' again. Returns True when the row exists. For example, SSeek of the filter group id leaves
    ''' that row current and returns True.
    ''' </summary>
    Function SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek

        With rstData
            .Filter = ADODB.FilterGroupEnum.adFilterNone
            ' Find searches forward from the current row, so the search starts from the first row
            ' to cover them all.
            .MoveFirst()

            .Find(" ID = " & ID)

            SSeek = Not rstData.EOF
        End With

    End Function

    Public Sub Delete() Implements IDeletable.Delete
        ' Removes this object and its child entities through the shared helper.
        Call DeleteIBrowsableAndChildren(Me)
    End Sub

    ''' <summary>
    ''' Any error from the Analysis Server check leaves the result False, so that cube report gets
    ''' the full set of cube groups in Refresh.
    ''' </summary>
    Private Function CheckIsAnalysisServerCubeReport() As Boolean
        On Error Resume Next
        CheckIsAnalysisServerCubeReport = False
        CheckIsAnalysisServerCubeReport = IsAnalysisServerCubeReport(Parent)
    End Function

End Class
