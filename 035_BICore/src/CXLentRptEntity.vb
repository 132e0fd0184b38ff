' Presents rows of the report_entity table as browsable, editable and reorderable nodes of an
' explorer tree. Each row is one part of a report, such as a column, filter, parameter, sort,
' union child report or cube item, and its report_entity_type_id picks the icon key, label, edit
' fields and custom actions. Refresh opens the shared recordset and narrows it to the parent group
' and report. Every property reads the current row, so Move*, SSeek and Reorder change what all of
' them return. Several columns take a different meaning per type: comparator, filt_type and
' boolean_or_filter are the main ones. Edits flow from EditFields to Update, and sequence changes
' go through Reorder inside one transaction.
Imports ADODB

''' <summary>
''' Implements six PLLIB interfaces on top of one recordset cursor, so the browse, edit, delete,
''' reorder, display and custom-method views all act on the same current row.
''' </summary>
Friend Class CXLentRptEntity
    Implements PLLIB.IBrowsable
    Implements PLLIB.IDeletable
    Implements PLLIB.IReorderable
    Implements PLLIB.IEditable
    Implements PLLIB.IDisplay
    Implements PLLIB.ICustomMethods

    ''' <summary>
    ''' Cursor over report_entity opened by Refresh. RawData hands out this same object, so moves
    ''' and updates made through RawData move and change this entity too.
    ''' </summary>
    Private rstData As ADODB.Recordset

    ''' <summary>
    ''' Tree parent set by the caller before Refresh. Refresh uses it to derive Level and the row
    ''' filter, and TypeName, TypeKEY, EditFields and DimensionTool read its own parent as the
    ''' owning report.
    ''' </summary>
    Private moParent As PLLIB.IBrowsable
    Private moChildren As PLLIB.IBrowsable
    Private moParentGroup As PLLIB.IBrowsable

    ''' <summary>
    ''' Depth in the explorer tree. Refresh computes it as the parent's Level plus one, or 0 with no
    ''' parent.
    ''' </summary>
    Private mlngExplorerLevel As Integer

    ''' <summary>
    ''' Closes the recordset only if it is still open, so a second close or a never-opened cursor
    ''' causes no error; errors are ignored during teardown.
    ''' </summary>
    Private Sub Class_Terminate()
        On Error Resume Next

        If rstData IsNot Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
    End Sub

    Public ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            BOF = rstData.BOF
        End Get
    End Property

    ''' <summary>
    ''' Report entities are leaves in the tree, so no child browser is returned.
    ''' </summary>
    Public ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Resolves computed columns by name for the browser, comparing names in upper case so any
    ''' letter case matches. A name that matches no case leaves the result as Nothing.
    ''' </summary>
    Public ReadOnly Property DerivedField(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get
            Select Case UCase(Name)
                Case UCase("Operator_Name")
                    DerivedField = Operator_Name
                Case UCase("AggregateFunction")
                    ' The same "AggregateFunction" column shows MeasureFunction for cube
                    ' definition measures, which treats a null aggregator as Sum and 0 as
                    ' Calculated, and AggregateFunction for every other type, where null or 0
                    ' shows as an empty string.
                    If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eCubeDefMeasure Then DerivedField = MeasureFunction Else DerivedField = AggregateFunction
                Case UCase("Use_OR_Logic")
                    DerivedField = Use_OR_Logic
                Case UCase("Comparator")
                    DerivedField = Comparator
                Case UCase("SuffixLogicBreaker")
                    DerivedField = SuffixLogicBreaker
                Case UCase("Logic_Expression")
                    DerivedField = Logic_Expression
                Case UCase("Output_Sheet")
                    DerivedField = Output_Sheet
            End Select
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property

    ''' <summary>
    ''' Reads the ID column of the current row; it raises if the cursor sits on BOF or EOF.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ID = CInt(rstData.Fields("ID").Value)
        End Get
    End Property

    Public Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    Public ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
        Get
            Name = CStr(rstData.Fields("Name").Value)
        End Get
    End Property

    ''' <summary>
    ''' True only when BOF and EOF are both set, which for an ADO recordset means the filtered set
    ''' holds no rows.
    ''' </summary>
    Public ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            NoData = rstData.EOF And rstData.BOF
        End Get
    End Property

    Public Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the recordset reference itself, not a copy, so callers that move it or write to it
    ''' affect this object's current row.
    ''' </summary>
    Public ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    ''' <summary>
    ''' Maps the entity type to the key used for icons (SmallIcon passes it to TryGetIcon). A type
    ''' outside the listed cases gets "Broken". Any error before the union-child case, such as a
    ''' missing column or an empty cursor, is re-raised as one generic error.
    ''' </summary>
    Public ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            On Error GoTo ErrorHandler

            Select Case RawData.Fields("report_entity_type_id").Value
                Case modMetaData.enumRptEntityGroups.eSourceContainer
                    TypeKEY = "ReportEnt"
                Case modMetaData.enumRptEntityGroups.eDisplay
                    TypeKEY = "ReportEnt"
                Case modMetaData.enumRptEntityGroups.eFilter
                    If IsParallelFilt Then
                        TypeKEY = "ReportEntParallelSub"
                    Else
                        ' Non-parallel filters get a separate key when the Aggregator column holds
                        ' a value above 0. A null is mapped to 0 first, so rows without an
                        ' aggregator use the plain key.
                        TypeKEY = IIf(MapNull(RawData.Fields("Aggregator").Value, 0) > 0, "ReportEntAgg", "ReportEnt")
                    End If
                Case modMetaData.enumRptEntityGroups.eParameter
                    If IsParallelFilt Then
                        TypeKEY = "ReportEntParallelSub"
                    Else
                        If IsExpressionPassThroughVariable Then
                            TypeKEY = "ReportEntPassThroughParam"
                        Else
                            TypeKEY = "ReportEnt"
                        End If
                    End If
                Case modMetaData.enumRptEntityGroups.eSort
                    ' Builds "RepSortAsc" or "RepSortDesc". A null descending value counts as
                    ' False and gives Asc; ToggleSortOrder flips this column.
                    TypeKEY = "RepSort" & IIf(MapNull(RawData.Fields("descending").Value, False) = False, "Asc", "Desc")
                Case modMetaData.enumRptEntityGroups.eAggFilter
                    TypeKEY = "ReportEnt"
                Case modMetaData.enumRptEntityGroups.eAggParameter
                    TypeKEY = "ReportEnt"
                Case modMetaData.enumRptEntityGroups.eUnionChildReport
                    TypeKEY = "UnionChildReport"
                    ' From here on errors are ignored, so if the grandparent cannot be cast to a
                    ' report or IsETLPackage fails, the key stays "UnionChildReport".
                    On Error Resume Next
                    If XCast.CastXReport(Parent.Parent).IsETLPackage() Then
                        TypeKEY = "PackageChildUnit"
                    End If
                Case modMetaData.enumRptEntityGroups.eCubeColDimension
                    TypeKEY = "DIMENSIONCOL"
                Case modMetaData.enumRptEntityGroups.eCubeRowDimension
                    TypeKEY = "DIMENSIONROW"
                Case modMetaData.enumRptEntityGroups.eCubeMeasure
                    TypeKEY = "MEASURE"
                Case modMetaData.enumRptEntityGroups.eCubeDefDimension
                    TypeKEY = "DIMENSIONDEF"
                Case modMetaData.enumRptEntityGroups.eCubeDefMeasure
                    TypeKEY = "MEASUREDEF"
                Case modMetaData.enumRptEntityGroups.eCubePageDimension
                    TypeKEY = "DIMENSIONPAGE"
                Case Else
                    TypeKEY = "Broken"
            End Select

            Exit Property

ErrorHandler:
            Err.Raise(vbObjectError, "CXLentRptEntity.TypeKey", "Can't identify Report Entity Type")
        End Get
    End Property

    ''' <summary>
    ''' Chooses the localized type label by the parent group's ID rather than by this row's type
    ''' column. Parent must be set, or reading Parent.ID raises. IDs not listed fall back to the
    ''' generic object label.
    ''' </summary>
    Public ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            Select Case Parent.ID
                Case 1
                    TypeName = GLL("OBJ_SOURCE_DATA_CONTAINER", Nothing)
                Case 2
                    TypeName = GLL("OBJ_COLUMN", Nothing)
                Case 3
                    TypeName = GLL("OBJ_DATA_FILTER", Nothing)
                Case 4
                    TypeName = GLL("OBJ_PARAMETER", Nothing)
                Case 5
                    TypeName = GLL("OBJ_SORT_FIELD", Nothing)
                Case 7
                    TypeName = GLL("OBJ_AGGREGATE_DATA_FILTER", Nothing)
                Case 8
                    TypeName = GLL("OBJ_AGGREGATE_DATA_PARAMETER", Nothing)
                Case 9
                    TypeName = GLL("OBJ_UNION_SUB_REPORT_LINK", Nothing)
                    ' Errors in the cast or the package check are swallowed here, so the union
                    ' sub-report label stands unless the grandparent is confirmed as a package.
                    On Error Resume Next
                    If XCast.CastXReport(Parent.Parent).IsETLPackage() Then
                        TypeName = GLL("OBJ_PACKAGE_ETL_UNIT_LINK", Nothing)
                    End If
                Case 13
                    TypeName = GLL("OBJ_DIMENSION", Nothing)
                Case 14
                    TypeName = GLL("OBJ_MEASURE", Nothing)
                Case 15
                    TypeName = GLL("OBJ_LEVEL", Nothing)
                Case Else
                    TypeName = GLL("OBJ_OBJECT", Nothing)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Lists the custom action names that ExecMethod dispatches on. Each case yields at most one
    ''' name. When a licensing or product check fails, or the type has no action, the result stays
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList
        Get
            Select Case RawData.Fields("report_entity_type_id").Value
                Case modMetaData.enumRptEntityGroups.eSourceContainer
                    If IsBICore() Then
                        ' In the core build the container jump is offered only when one of the two
                        ' licensing flags is set; other builds offer it unless the product check
                        ' excludes it.
                        If GIntegrator.Licensing.AdministratorToolLicensed Or GIntegrator.Licensing.UsesEvdaviaLicensing Then MethodCallList = New Object() {"SeekToCont"}
                    ElseIf Not IsVIPBIProduct() Then
                        MethodCallList = New Object() {"SeekToCont"}
                    End If
                Case modMetaData.enumRptEntityGroups.eUnionChildReport
                    If Not IsVIPBIProduct() Then MethodCallList = New Object() {"SeekToSubReport"}
                Case modMetaData.enumRptEntityGroups.eDisplay, modMetaData.enumRptEntityGroups.eFilter, modMetaData.enumRptEntityGroups.eParameter, modMetaData.enumRptEntityGroups.eSort, modMetaData.enumRptEntityGroups.eAggFilter, modMetaData.enumRptEntityGroups.eAggParameter
                    If Not IsVIPBIProduct() Then MethodCallList = New Object() {"SeekToExpr"}
                Case modMetaData.enumRptEntityGroups.eCubeDefDimension
                    MethodCallList = New Object() {"DimensionTool"}
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Supplies the user-facing captions for MethodCallList. The branches and conditions here
    ''' mirror that property one for one, so index 0 of both arrays describes the same action;
    ''' change the two together.
    ''' </summary>
    Public ReadOnly Property MethodDescList() As Object Implements PLLIB.ICustomMethods.MethodDescList
        Get
            Select Case RawData.Fields("report_entity_type_id").Value
                Case modMetaData.enumRptEntityGroups.eSourceContainer
                    If IsBICore() Then
                        If GIntegrator.Licensing.AdministratorToolLicensed Or GIntegrator.Licensing.UsesEvdaviaLicensing Then
                            ' Passes the admin tool description as the value for the %1
                            ' placeholder of the localized resource, with the English text as the
                            ' default.
                            MethodDescList = New Object() {GRR("RPTENTITY_FUNC", "GOTO_CONTAINER_IN_ADMINISTRATOR_TOOL", "Go to Container In %1", GetSolutionAdminToolDesc())}
                        End If
                    ElseIf Not IsVIPBIProduct() Then
                        MethodDescList = New Object() {"Go to Container In " & GetSolutionAdminToolDesc()}
                    End If
                Case modMetaData.enumRptEntityGroups.eUnionChildReport
                    If Not IsVIPBIProduct() Then MethodDescList = New Object() {GLL("GO_TO_SUB_REPORT", Nothing)}
                Case modMetaData.enumRptEntityGroups.eDisplay, modMetaData.enumRptEntityGroups.eFilter, modMetaData.enumRptEntityGroups.eParameter, modMetaData.enumRptEntityGroups.eSort, modMetaData.enumRptEntityGroups.eAggFilter, modMetaData.enumRptEntityGroups.eAggParameter
                    If Not IsVIPBIProduct() Then MethodDescList = New Object() {"Go to Expression In " & GetSolutionAdminToolDesc()}
                Case modMetaData.enumRptEntityGroups.eCubeDefDimension
                    MethodDescList = New Object() {"Dimension Tool"}
            End Select
        End Get
    End Property

    Public ReadOnly Property ToolbarPic(ByVal Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Icon lookup depends on TypeKEY, so this raises the same "Can't identify" error when the type
    ''' column cannot be read.
    ''' </summary>
    Public ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            Return TryGetIcon(TypeKEY)
        End Get
    End Property

    ''' <summary>
    ''' Builds the property-sheet field list for the current row. Each FieldFactory call describes
    ''' one column, and the collection key is the column name so callers can look fields up by name.
    ''' Fields named "ME.…" are computed properties; they are all added display-only, so Update
    ''' skips them and never writes them to the recordset.
    ''' </summary>
    Public ReadOnly Property EditFields() As Collection Implements PLLIB.IEditable.EditFields
        Get
            EditFields = New Collection
            Dim lobjOperator As CXLentOperator
            Dim lintContainerID As Integer
            Dim lblnIsParallel As Boolean = IsParallelFilt
            Dim lblnIsSubQuery As Boolean = IsSubQuery
            Dim lvarReportNames As Object
            Dim lvarReportIDs As Object
            Dim lblnColToCol As Boolean
            ' Feature 7 gates column-to-column filters. When it is off, lblnColToCol stays False
            ' and filt_type is ignored for comparator choices.
            Dim lblnSpecialFiltTypes As Boolean = FeatureSupported(7)
            If lblnSpecialFiltTypes Then lblnColToCol = MapNull(RawData.Fields("filt_type").Value, eSpecialFiltType.eNormal) = eSpecialFiltType.eColToCol
            Dim lblnPassThrough As Boolean
            Dim lblnNoReports As Boolean
            ' Report choices are fetched only for parallel or sub-query operators. If no sub-query
            ' report exists, lblnNoReports makes the comparator display-only instead of a list
            ' with no entries.
            If lblnIsParallel Or lblnIsSubQuery Then
                ' The name list and the ID list come from the same report query with different
                ' column expressions, so the two arrays line up by index as label and value.
                lvarReportNames = GetReportsArray("name & ' (Report ID - ' & ID & ')'", CXLentGroup.enumReportTypes.eSubQueryReport)
                lvarReportIDs = GetReportsArray("CLNG(id)", CXLentGroup.enumReportTypes.eSubQueryReport)
                lblnNoReports = IsNothing(lvarReportIDs)
            End If
            Dim lblnLookup As Boolean
            Dim lblnIsDate As Boolean

            With EditFields
                ' Sequence is shown but not editable here; it changes only through MoveMeUp,
                ' MoveMeDown and MoveMeTo.
                .Add(FieldFactory("sequence_id", "Sequence", 3, 0, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "sequence_id")

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eSourceContainer Then
                    ' Shows the container name looked up live through entity_id next to the name
                    ' stored on the row, so a renamed or deleted container is visible.
                    .Add(FieldFactory("ME.SourceConatinerName", "Source Container Name", 200, 1000, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "ME.SourceConatinerName")
                    .Add(FieldFactory("name", "Original Source Container Name", 200, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "name")
                    .Add(FieldFactory("entity_id", "Source Container ID", 3, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "entity_id")
                End If

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eDisplay Then
                    ' The name of a display column is editable except under one product check,
                    ' where it becomes display-only; the sort branch below follows the same rule.
                    If Not IsSimplyAccounting() Then
                        .Add(FieldFactory("name", "Name", 200, 50, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "name")
                    Else
                        .Add(FieldFactory("name", "Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "name")
                    End If
                    ' The aggregate choice is offered only when the source expression's container
                    ' and expression type allow it (see CanSourceBeAggregated). The two arrays
                    ' pair IDs with captions by position.
                    If CanSourceBeAggregated Then
                        .Add(FieldFactory("aggregator", "Aggregate Function", 200, 50, CType(9, PLLIB.enumEditMethod), False, New Object() {eAggregators.eNone, eAggregators.eAvg, eAggregators.eCount, eAggregators.eMax, eAggregators.eMin, eAggregators.eSum}, New Object() {"[None]", "Average", "Count", "Maximum", "Minimum", "Sum"}, "RPTENTITY"), "aggregator")
                    End If
                    ' Feature 21 gates the omit-from-group-by flag for display columns and the
                    ' mandatory and input-case options for parameters.
                    If FeatureSupported(21) Then
                        .Add(FieldFactory("ommit_in_group_by", GLL("OMIT_FROM_GROUP_BY", Nothing), 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "ommit_in_group_by")
                    End If
                    .Add(FieldFactory("ME.SourceExpressionName", "Source Expression Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "ME.SourceExpressionName")
                    .Add(FieldFactory("entity_id", "Source Expression ID", 3, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "entity_id")
                End If

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eFilter Then
                    .Add(FieldFactory("name", "Name", 200, 50, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "name")
                    lobjOperator = New CXLentOperator
                    .Add(FieldFactory("operator_id", "Comparison Operator", 200, 50, CType(9, PLLIB.enumEditMethod), False, lobjOperator.SupportedOperatorIDs, lobjOperator.SupportedOperatorAliases, "RPTENTITY"), "operator_id")
                    lobjOperator = Nothing
                    ' The comparator column holds a sub-query report ID for sub-query and parallel
                    ' operators, an expression chosen from the report's container for
                    ' column-to-column filters, and free text or a lookup value otherwise.
                    If lblnIsSubQuery Or lblnIsParallel Then
                        .Add(FieldFactory("comparator", "Sub Query Report ID", 200, 255, IIf(lblnNoReports, PLLIB.enumEditMethod.eDisplayOnly, CType(9, PLLIB.enumEditMethod)), False, lvarReportIDs, lvarReportNames, "RPTENTITY"), "comparator")
                    ElseIf lblnColToCol Then
                        ' Parent.Parent is cast to a report here, so this branch assumes the
                        ' entity sits under a group under a report, as Refresh sets up.
                        lintContainerID = XCast.CastXReport(Parent.Parent).MyContainer.ID
                        .Add(FieldFactory("comparator", "Filter Column", 200, 255, CType(9, PLLIB.enumEditMethod), False, GetContainerExpressions(lintContainerID, False), GetContainerExpressions(lintContainerID, True), "RPTENTITY"), "comparator")
                    Else
                        ' When the source expression has use_dropdown set, the value field uses a
                        ' lookup edit method instead of plain entry.
                        If CanLookupFromSource Then
                            .Add(FieldFactory("comparator", "Filter Value", 200, 255, CType(56, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "comparator")
                        Else
                            .Add(FieldFactory("comparator", "Filter Value", 200, 255, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "comparator")
                        End If
                    End If
                    ' OR logic and bracket breakers are hidden for parallel filters, because the
                    ' logic properties return empty or "Not Applicable" for those operators.
                    If Not lblnIsParallel Then
                        .Add(FieldFactory("boolean_or_filter", "Use 'OR' Logic", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "boolean_or_filter")
                        .Add(FieldFactory("pre_logic_breaker", "Prefix With Logic Break (", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "pre_logic_breaker")
                        .Add(FieldFactory("suf_logic_breaker", "Suffix With Logic Break )", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "suf_logic_breaker")
                    End If
                    .Add(FieldFactory("ME.SourceExpressionName", "Source Expression Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "ME.SourceExpressionName")
                    .Add(FieldFactory("entity_id", "Source Expression ID", 3, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "entity_id")
                    ' Filter type is offered only for ordinary operators. Without feature 7 it
                    ' falls back to the eDropDown method, which Update skips, so the column is
                    ' shown but not saved.
                    If Not (lblnIsParallel Or lblnIsSubQuery) Then
                        .Add(FieldFactory("filt_type", "Filter Type", 200, 1000, Switch(lblnSpecialFiltTypes, CType(9, PLLIB.enumEditMethod), Not lblnSpecialFiltTypes, PLLIB.enumEditMethod.eDropDown), False, SpecialFiltTypeIDs, SpecialFiltTypeDescs, "RPTENTITY"), "filt_type")
                    End If
                    .Add(FieldFactory("ME.Logic_Expression", "Logic Expression", 200, 255, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "ME.Logic_Expression")
                End If

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eParameter Then
                    ' The pass-through check is read once here and decides both the operator's
                    ' edit method and whether the OR and bracket options appear.
                    lblnPassThrough = IsExpressionPassThroughVariable
                    .Add(FieldFactory("name", "Name", 200, 50, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "name")
                    lobjOperator = New CXLentOperator
                    ' Pass-through parameters get a different edit method for the operator field
                    ' than other parameters; both use the same operator ID and alias lists.
                    .Add(FieldFactory("operator_id", "Comparison Operator", 200, 50, IIf(lblnPassThrough, CType(37, PLLIB.enumEditMethod), CType(9, PLLIB.enumEditMethod)), False, lobjOperator.SupportedOperatorIDs, lobjOperator.SupportedOperatorAliases, "RPTENTITY"), "operator_id")
                    lobjOperator = Nothing
                    If lblnIsSubQuery Or lblnIsParallel Then
                        .Add(FieldFactory("comparator", "Sub Query Report ID", 200, 255, IIf(lblnNoReports, PLLIB.enumEditMethod.eDisplayOnly, CType(9, PLLIB.enumEditMethod)), False, lvarReportIDs, lvarReportNames, "RPTENTITY"), "comparator")
                    Else
                        lblnLookup = CanLookupFromSource
                        If lblnLookup Then
                            .Add(FieldFactory("comparator", "Default/Prompt", 200, 255, CType(56, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "comparator")
                        Else
                            .Add(FieldFactory("comparator", "Default/Prompt", 200, 255, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "comparator")
                        End If
                    End If
                    ' The logic options are left out for parallel operators and for pass-through
                    ' parameters.
                    If Not lblnIsParallel And Not lblnPassThrough Then
                        .Add(FieldFactory("boolean_or_filter", "Use 'OR' Logic", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "boolean_or_filter")
                        .Add(FieldFactory("pre_logic_breaker", "Prefix With Logic Break (", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "pre_logic_breaker")
                        .Add(FieldFactory("suf_logic_breaker", "Suffix With Logic Break )", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "suf_logic_breaker")
                    End If
                    .Add(FieldFactory("ME.SourceExpressionName", "Source Expression Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "ME.SourceExpressionName")
                    .Add(FieldFactory("entity_id", "Source Expression ID", 3, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "entity_id")
                    ' lblnLookup is only set in the non-sub-query branch above, so for sub-query
                    ' or parallel parameters it stays False and the lookup validation option is
                    ' not shown.
                    If FeatureSupported(21) Then
                        .Add(FieldFactory("disabled", "Mandatory", 3, 100, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "disabled")
                        ' Date-typed parameters skip both lookup validation and text case options;
                        ' TreatEntityAsDate runs a repository query, so it is read once.
                        lblnIsDate = TreatEntityAsDate
                        If lblnLookup And Not lblnIsDate Then
                            .Add(FieldFactory("dimension_type", "Validate Parameter Input Against Lookup Results", 3, 100, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "dimension_type")
                        End If
                        If Not lblnIsDate Then
                            ' The dimension_type and level columns are reused here: level holds
                            ' the parameter input text case and dimension_type holds the lookup
                            ' validation flag.
                            .Add(FieldFactory("level", "Parameter Input Text Case", 3, 100, CType(9, PLLIB.enumEditMethod), False, SupportedParamEntryFormats, SupportedParamEntryFormatsDescriptions, "RPTENTITY"), "level")
                        End If
                    End If
                End If

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eSort Then
                    If Not IsSimplyAccounting() Then
                        .Add(FieldFactory("name", "Name", 200, 50, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "name")
                    Else
                        .Add(FieldFactory("name", "Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "name")
                    End If
                    ' Ascending or descending is stored in the descending column, which TypeKEY
                    ' and ToggleSortOrder read.
                    .Add(FieldFactory("descending", "Sort Descending", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"))
                    If CanSourceBeAggregated Then
                        .Add(FieldFactory("aggregator", "Aggregate Function", 200, 50, CType(9, PLLIB.enumEditMethod), False, New Object() {eAggregators.eNone, eAggregators.eAvg, eAggregators.eCount, eAggregators.eMax, eAggregators.eMin, eAggregators.eSum}, New Object() {"[None]", "Average", "Count", "Maximum", "Minimum", "Sum"}, "RPTENTITY"), "aggregator")
                    End If
                    .Add(FieldFactory("ME.SourceExpressionName", "Source Expression Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "ME.SourceExpressionName")
                    .Add(FieldFactory("entity_id", "Source Expression ID", 3, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "entity_id")
                End If

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eAggFilter Then
                    .Add(FieldFactory("name", "Name", 200, 50, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "name")
                    lobjOperator = New CXLentOperator
                    .Add(FieldFactory("operator_id", "Comparison Operator", 200, 50, CType(9, PLLIB.enumEditMethod), False, lobjOperator.SupportedOperatorIDs, lobjOperator.SupportedOperatorAliases, "RPTENTITY"), "operator_id")
                    lobjOperator = Nothing
                    If CanSourceBeAggregated Then
                        ' Aggregate filters have no "[None]" choice, unlike display columns and
                        ' sorts, so the stored aggregator is one of the five real functions.
                        .Add(FieldFactory("aggregator", "Aggregate Function", 200, 50, CType(9, PLLIB.enumEditMethod), False, New Object() {eAggregators.eAvg, eAggregators.eCount, eAggregators.eMax, eAggregators.eMin, eAggregators.eSum}, New Object() {"Average", "Count", "Maximum", "Minimum", "Sum"}, "RPTENTITY"), "aggregator")
                    End If
                    ' Same comparator choice as for plain filters, except that free text is used
                    ' even when the source supports lookups.
                    If lblnIsSubQuery Or lblnIsParallel Then
                        .Add(FieldFactory("comparator", "Sub Query Report ID", 200, 255, IIf(lblnNoReports, PLLIB.enumEditMethod.eDisplayOnly, CType(9, PLLIB.enumEditMethod)), False, lvarReportIDs, lvarReportNames, "RPTENTITY"), "comparator")
                    ElseIf lblnColToCol Then
                        lintContainerID = XCast.CastXReport(Parent.Parent).MyContainer.ID
                        .Add(FieldFactory("comparator", "Filter Column", 200, 255, CType(9, PLLIB.enumEditMethod), False, GetContainerExpressions(lintContainerID, False), GetContainerExpressions(lintContainerID, True), "RPTENTITY"), "comparator")
                    Else
                        .Add(FieldFactory("comparator", "Filter Value", 200, 255, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "comparator")
                    End If
                    If Not lblnIsParallel Then
                        .Add(FieldFactory("boolean_or_filter", "Use 'OR' Logic", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "boolean_or_filter")
                        .Add(FieldFactory("pre_logic_breaker", "Prefix With Logic Break (", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "pre_logic_breaker")
                        .Add(FieldFactory("suf_logic_breaker", "Suffix With Logic Break )", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "suf_logic_breaker")
                    End If
                    .Add(FieldFactory("ME.SourceExpressionName", "Source Expression Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "ME.SourceExpressionName")
                    .Add(FieldFactory("entity_id", "Source Expression ID", 3, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "entity_id")
                    If Not (lblnIsParallel Or lblnIsSubQuery) Then
                        .Add(FieldFactory("filt_type", "Filter Type", 200, 1000, Switch(lblnSpecialFiltTypes, CType(9, PLLIB.enumEditMethod), Not lblnSpecialFiltTypes, PLLIB.enumEditMethod.eDropDown), False, SpecialFiltTypeIDs, SpecialFiltTypeDescs, "RPTENTITY"), "filt_type")
                    End If
                End If

                ' Union child rows reuse comparator as the output sheet number and filt_type as
                ' the abort-if-no-data flag, matching the Output_Sheet and
                ' AbortUnionReportIfNoDataForThisChild properties.
                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eUnionChildReport Then
                    .Add(FieldFactory("comparator", "Output Sheet Number (Left to Right)", 200, 255, CType(31, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "comparator")
                    .Add(FieldFactory("entity_id", "Child Report ID", 3, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "entity_id")
                    .Add(FieldFactory("filt_type", "Abort Union Report If No Data", 3, 0, CType(4, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "filt_type")
                End If

                ' Cube row, column and page dimensions show only their name, read-only.
                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eCubeRowDimension Or RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eCubeColDimension Or RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eCubePageDimension Then
                    .Add(FieldFactory("name", "Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "name")
                End If

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eCubeMeasure Then
                    .Add(FieldFactory("name", "Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "name")
                End If

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eCubeDefDimension Then
                    .Add(FieldFactory("name", "Name", 200, 50, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "name")
                    ' The command box field runs the dimension level tool; Update skips command
                    ' boxes, so it never writes a "DimensionTool" column.
                    .Add(FieldFactory("DimensionTool", "Define Dimension Levels", 200, 10, PLLIB.enumEditMethod.eCommandBox, False, Nothing, Nothing, "RPTENTITY"), "DimensionTool")
                End If

                If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eCubeDefMeasure Then
                    .Add(FieldFactory("name", "Name", 200, 50, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "name")
                    ' For cube definition measures boolean_or_filter marks a calculated measure:
                    ' when set, comparator holds the function text; otherwise the measure comes
                    ' from a source expression with a fixed aggregate list.
                    If MapNull(RawData.Fields("boolean_or_filter").Value, False) = True Then
                        .Add(FieldFactory("comparator", "Function", 200, 255, CType(1, PLLIB.enumEditMethod), False, Nothing, Nothing, "RPTENTITY"), "comparator")
                    Else
                        .Add(FieldFactory("ME.SourceExpressionName", "Source Expression Name", 200, 50, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "ME.SourceExpressionName")
                        .Add(FieldFactory("entity_id", "Source Expression ID", 3, 100, PLLIB.enumEditMethod.eDisplayOnly, False, Nothing, Nothing, "RPTENTITY"), "entity_id")
                        .Add(FieldFactory("aggregator", "Aggregate Function", 200, 50, CType(9, PLLIB.enumEditMethod), False, New Object() {eAggregators.eSum, eAggregators.eMin, eAggregators.eMax, eAggregators.eCount}, New Object() {"Sum", "Min", "Max", "Count"}, "RPTENTITY"), "aggregator")
                    End If
                End If
            End With
        End Get
    End Property

    ''' <summary>
    ''' Looks up the display name of the row's operator. The operator list is loaded once per
    ''' instance into the Static variable and reused, and each call seeks it to the current
    ''' operator_id. A null operator_id raises in CInt.
    ''' </summary>
    Public ReadOnly Property Operator_Name() As String
        Get
            Static mobjOperatorEntity As PLLIB.IBrowsable

            If mobjOperatorEntity Is Nothing Then
                mobjOperatorEntity = New CXLentOperator
                mobjOperatorEntity.Refresh()
            End If

            mobjOperatorEntity.SSeek(CInt(RawData.Fields("operator_id").Value))
            Operator_Name = mobjOperatorEntity.Name
        End Get
    End Property

    ''' <summary>
    ''' Same cached-lookup pattern as Operator_Name, with its own Static list, but returns the
    ''' tech_op column of the operator row.
    ''' </summary>
    Public ReadOnly Property OperatorSymbol() As String
        Get
            Static mobjOperatorEntity As PLLIB.IBrowsable

            If mobjOperatorEntity Is Nothing Then
                mobjOperatorEntity = New CXLentOperator
                mobjOperatorEntity.Refresh()
            End If

            mobjOperatorEntity.SSeek(CInt(RawData.Fields("operator_id").Value))
            OperatorSymbol = CStr(mobjOperatorEntity.RawData.Fields("tech_op").Value)
        End Get
    End Property

    Public ReadOnly Property Use_OR_Logic() As String
        Get
            ' A null operator_id becomes -1 so the parallel-operator test below fails and the
            ' normal branch runs.
            Dim leOperator As CXLentOperator.eOperators = CType(MapNull(RawData.Fields("operator_id").Value, -1), CXLentOperator.eOperators)

            If IsIn(New Object() {CXLentOperator.eOperators.eNotInParallelQuery, CXLentOperator.eOperators.eInParallelQuery}, leOperator) Then
                'No meaningful return value for these operators
                Use_OR_Logic = "Not Applicable"
            Else
                ' Math.Abs accepts both 1 and -1 as true, since a true boolean column can come
                ' back as -1. For example, -1 gives 1 and the localized "yes". Any value other
                ' than 0 or ±1 shows the error heading.
                Select Case Math.Abs(MapNull(RawData.Fields("boolean_or_filter").Value, 0))
                    Case 1
                        Use_OR_Logic = GLL("STATE_YES_LCASE", Nothing)
                    Case 0
                        Use_OR_Logic = GLL("STATE_NO_LCASE", Nothing)
                    Case Else
                        Use_OR_Logic = GLL("ERROR_HEAD", Nothing)
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the localized AND or OR word joining this condition to the previous one, used as the
    ''' first part of Logic_Expression. Parallel operators get an empty string.
    ''' </summary>
    Public ReadOnly Property BooleanSuffix() As String
        Get
            Dim leOperator As CXLentOperator.eOperators = CType(MapNull(RawData.Fields("operator_id").Value, -1), CXLentOperator.eOperators)

            If IsIn(New Object() {CXLentOperator.eOperators.eNotInParallelQuery, CXLentOperator.eOperators.eInParallelQuery}, leOperator) Then
                'No meaningful return value for these operators
                BooleanSuffix = ""
            Else
                Select Case Math.Abs(MapNull(RawData.Fields("boolean_or_filter").Value, 0))
                    Case 1
                        BooleanSuffix = GLL("STATE_OR", Nothing)
                    Case 0 'And
                        BooleanSuffix = GLL("STATE_AND", Nothing)
                    Case Else
                        BooleanSuffix = GLL("ERROR_HEAD", Nothing)
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns "(" when pre_logic_breaker is set (1 or -1), "" when it is 0 or null, and the error
    ''' heading for other values. Parallel operators always get "".
    ''' </summary>
    Public ReadOnly Property PrefixLogicBreaker() As String
        Get
            Dim leOperator As CXLentOperator.eOperators = CType(MapNull(RawData.Fields("operator_id").Value, -1), CXLentOperator.eOperators)

            If IsIn(New Object() {CXLentOperator.eOperators.eNotInParallelQuery, CXLentOperator.eOperators.eInParallelQuery}, leOperator) Then
                'No meaningful return value for these operators
                PrefixLogicBreaker = ""
            Else
                Select Case Math.Abs(MapNull(RawData.Fields("pre_logic_breaker").Value, 0))
                    Case 1
                        PrefixLogicBreaker = "("
                    Case 0
                        PrefixLogicBreaker = ""
                    Case Else
                        PrefixLogicBreaker = GLL("ERROR_HEAD", Nothing)
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Mirrors PrefixLogicBreaker for suf_logic_breaker, returning ")" when it is set.
    ''' </summary>
    Public ReadOnly Property SuffixLogicBreaker() As String
        Get
            Dim leOperator As CXLentOperator.eOperators = CType(MapNull(RawData.Fields("operator_id").Value, -1), CXLentOperator.eOperators)

            If IsIn(New Object() {CXLentOperator.eOperators.eNotInParallelQuery, CXLentOperator.eOperators.eInParallelQuery}, leOperator) Then
                'No meaningful return value for these operators
                SuffixLogicBreaker = ""
            Else
                Select Case Math.Abs(MapNull(RawData.Fields("suf_logic_breaker").Value, 0))
                    Case 1
                        SuffixLogicBreaker = ")"
                    Case 0
                        SuffixLogicBreaker = ""
                    Case Else
                        SuffixLogicBreaker = GLL("ERROR_HEAD", Nothing)
                End Select
            End If
        End Get
    End Property

    Public ReadOnly Property Logic_Expression() As String
        Get
            ' Joins the parts with single spaces, and empty parts still leave their spaces. For a
            ' filter named Sales with boolean_or_filter 0, pre 1, suf 1 and comparator 100, the
            ' result is the STATE_AND text, "(", "Sales", the operator name, "100" and ")" in that
            ' order.
            Logic_Expression = BooleanSuffix & " " & PrefixLogicBreaker & " " & Name & " " & Operator_Name & " " & Comparator & " " & SuffixLogicBreaker
        End Get
    End Property

    Public ReadOnly Property Output_Sheet() As Integer
        Get
            ' For union child rows the comparator column is the output sheet; null gives sheet 1,
            ' and non-numeric text raises in CInt.
            Output_Sheet = CInt(MapNull(RawData.Fields("comparator").Value, 1))
        End Get
    End Property

    Public ReadOnly Property AbortUnionReportIfNoDataForThisChild() As Boolean
        Get
            ' Union child rows store the abort flag in filt_type; null means do not abort.
            AbortUnionReportIfNoDataForThisChild = CBool(MapNull(RawData.Fields("filt_type").Value, False))
        End Get
    End Property

    ''' <summary>
    ''' Gives the comparator for display. Column-to-column filters (only when feature 7 is
    ''' supported) get a "COL : Expr " prefix before the stored value, and null becomes an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property Comparator() As String
        Get
            Dim lblnColToCol As Boolean

            If FeatureSupported(7) Then
                If MapNull(RawData.Fields("filt_type").Value, eSpecialFiltType.eNormal) = eSpecialFiltType.eColToCol Then lblnColToCol = True
            End If

            If lblnColToCol Then
                Comparator = "COL : Expr " & MapNull(RawData.Fields("Comparator").Value, "")
            Else
                Comparator = CStr(MapNull(RawData.Fields("Comparator").Value, ""))
            End If
        End Get
    End Property

    ''' <summary>
    ''' Numeric codes stored in the aggregator column. The ID arrays built elsewhere list them in a
    ''' different order than their values, so always pair an ID array with its caption array by
    ''' position, not by value.
    ''' </summary>
    Public Enum eAggregators
        eNone = 0
        eMax = 1
        eMin = 2
        eSum = 3
        eAvg = 4
        eCount = 5
    End Enum

    ''' <summary>
    ''' IDs in the same order as the captions in SupportedAggregatorDescs.
    ''' </summary>
    Public ReadOnly Property SupportedAggregatorIDs() As Object
        Get
            SupportedAggregatorIDs = New Object() {eAggregators.eNone, eAggregators.eAvg, eAggregators.eCount, eAggregators.eMax, eAggregators.eMin, eAggregators.eSum}
        End Get
    End Property

    Public ReadOnly Property SupportedAggregatorDescs() As Object
        Get
            'The names must correspond to the eAggregators constants in the same order
            SupportedAggregatorDescs = New Object() {GLL("OBJ_AGG_NONE", Nothing), GLL("OBJ_AGG_AVG", Nothing), GLL("OBJ_AGG_COUNT", Nothing), GLL("OBJ_AGG_MAX", Nothing), GLL("OBJ_AGG_MIN", Nothing), GLL("OBJ_AGG_SUM", Nothing)}
        End Get
    End Property

    ''' <summary>
    ''' Maps the stored aggregator code to a localized caption, with null or eNone giving "". Switch
    ''' returns Nothing when no condition holds, so a code outside 0 to 5 yields Nothing.
    ''' </summary>
    Public ReadOnly Property AggregateFunction() As String
        Get
            'DEPRECATED
            'This should be obtained from the row in the prj_datacolumn table where the primary key matches the
            'datacolumn_id (field) of the report_entity table.  This requires access to the repository and is
            'contrary to the disconnected view of the data
            AggregateFunction = Switch(
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eNone) = eAggregators.eNone, "",
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eNone) = eAggregators.eAvg, GLL("OBJ_AGG_AVG", Nothing),
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eNone) = eAggregators.eCount, GLL("OBJ_AGG_COUNT", Nothing),
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eNone) = eAggregators.eMax, GLL("OBJ_AGG_MAX", Nothing),
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eNone) = eAggregators.eMin, GLL("OBJ_AGG_MIN", Nothing),
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eNone) = eAggregators.eSum, GLL("OBJ_AGG_SUM", Nothing)
                                   )
        End Get
    End Property

    ''' <summary>
    ''' Codes stored in the level column of parameter rows to choose the input text case.
    ''' </summary>
    Public Enum eParamEntryFormats
        eMixedCase = 0
        eUpperCase = 1
        eLowerCase = 2
    End Enum

    ''' <summary>
    ''' Values for the "Parameter Input Text Case" list in EditFields, paired by position with
    ''' SupportedParamEntryFormatsDescriptions.
    ''' </summary>
    Public ReadOnly Property SupportedParamEntryFormats() As Object
        Get
            'The supported formats
            SupportedParamEntryFormats = New Object() {eParamEntryFormats.eMixedCase, eParamEntryFormats.eUpperCase, eParamEntryFormats.eLowerCase}
        End Get
    End Property

    Public ReadOnly Property SupportedParamEntryFormatsDescriptions() As Object
        Get
            'The names must correspond to the eParamEntryFormats constants in the same order
            SupportedParamEntryFormatsDescriptions = New Object() {GLL("OBJ_MIXED_CASE", Nothing), GLL("OBJ_UPPER_CASE", Nothing), GLL("OBJ_LOWER_CASE", Nothing)}
        End Get
    End Property

    ''' <summary>
    ''' Queries the repository for the container named by entity_id. No row or a null name gives the
    ''' localized missing-container text in brackets with a trailing "!" so it stands out in the
    ''' grid.
    ''' </summary>
    Public ReadOnly Property SourceConatinerName() As String
        Get
            Dim lstrSQL As String
            Dim lvarTest As Object

            ' entity_id is placed into the SQL as is; a null entity_id leaves "id = " with no
            ' value.
            lstrSQL = "SELECT [name] FROM [container] WHERE id = " & RawData.Fields("entity_id").Value
            lvarTest = GData.GetDataValue(lstrSQL)

            If IsNothing(lvarTest) Or IsDBNull(lvarTest) Then
                Return "[" & GLL("HEAD_MISSING_CONTAINER", Nothing) & "]!"
            Else
                Return CStr(lvarTest)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as SourceConatinerName against the expression table, with a fixed English
    ''' placeholder when the expression is missing.
    ''' </summary>
    Public ReadOnly Property SourceExpressionName() As String
        Get
            Dim lstrSQL As String
            Dim lvarTest As Object

            lstrSQL = "SELECT [name] FROM [expression] WHERE id = " & RawData.Fields("entity_id").Value
            lvarTest = GData.GetDataValue(lstrSQL)

            If IsNothing(lvarTest) Or IsDBNull(lvarTest) Then
                Return "[Missing Expression]!"
            Else
                Return CStr(lvarTest)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Decides whether an aggregate function can be applied to the source expression. It joins the
    ''' expression to its container and reads the first row: a container of stored procedure or SQL
    ''' query type, or an Excel expression, rules it out. A missing expression gives False.
    ''' </summary>
    Public ReadOnly Property CanSourceBeAggregated() As Boolean
        Get
            Dim lstrSQL As String
            Dim lvarTest As Object

            lstrSQL = "SELECT [container].[is_join], [expression].[is_raw_field] " &
                      "FROM [container] INNER JOIN [expression] " &
                      "ON [container].[id] = [expression].[container_id] " &
                      "WHERE [expression].[id] = " & RawData.Fields("entity_id").Value

            ' GetDataArray returns a field-by-row array, so (0, 0) is is_join and (1, 0) is
            ' is_raw_field of the first row.
            lvarTest = GData.GetDataArray(lstrSQL)

            If IsNothing(lvarTest) Or IsDBNull(lvarTest) Then
                Return False
            Else
                Return IIf(
                        (lvarTest(0, 0) = CXLentContainer.eContainerTypes.eStoredProc) Or
                        (lvarTest(0, 0) = CXLentContainer.eContainerTypes.eSQLQuery) Or
                        (lvarTest(1, 0) = modIxsaNixExpr.eExpressionTypes.eExcelExpr),
                        False, True)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the expression's use_dropdown flag; a missing row or null flag gives False, which
    ''' makes EditFields offer plain text entry.
    ''' </summary>
    Public ReadOnly Property CanLookupFromSource() As Boolean
        Get
            Dim lstrSQL As String
            Dim lvarTest As Object

            lstrSQL = "SELECT [use_dropdown] FROM [expression] WHERE id = " & RawData.Fields("entity_id").Value
            lvarTest = GData.GetDataValue(lstrSQL)

            If IsNothing(lvarTest) Or IsDBNull(lvarTest) Then
                Return False
            Else
                Return CBool(lvarTest)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the expression's stored adType, or -1 when the expression or its type is missing.
    ''' </summary>
    Private ReadOnly Property GetExpressionDataType() As Integer
        Get
            Dim lstrSQL As String
            Dim lvarTest As Object

            lstrSQL = "SELECT [adType] FROM [expression] WHERE id = " & RawData.Fields("entity_id").Value
            lvarTest = GData.GetDataValue(lstrSQL)

            If IsNothing(lvarTest) Or IsDBNull(lvarTest) Then
                Return -1
            Else
                Return CInt(lvarTest)
            End If
        End Get
    End Property

    ''' <summary>
    ''' True when the expression's data type is in the TreatAsDates list; EditFields uses it to hide
    ''' text case and lookup validation for date parameters.
    ''' </summary>
    Private ReadOnly Property TreatEntityAsDate() As Boolean
        Get
            If IsIn(TreatAsDates(), GetExpressionDataType) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Enum eSpecialFiltType
        eNormal = 0             'Like "Sales > 100"
        eColToCol = 1           'Like "cost1 <> cost2"
    End Enum

    ''' <summary>
    ''' Reads filt_type through the feature helper for feature 7, the same feature that gates
    ''' column-to-column filters in EditFields and Comparator.
    ''' </summary>
    Public ReadOnly Property SpecialFiltType() As eSpecialFiltType
        Get
            SpecialFiltType = CType(GetFeatureOrUnsupportedValue(Me, 7, "filt_type"), eSpecialFiltType)
        End Get
    End Property

    ''' <summary>
    ''' IDs paired by position with SpecialFiltTypeDescs for the Filter Type list.
    ''' </summary>
    Public ReadOnly Property SpecialFiltTypeIDs() As Object
        Get
            SpecialFiltTypeIDs = New Object() {eSpecialFiltType.eNormal, eSpecialFiltType.eColToCol}
        End Get
    End Property

    Public ReadOnly Property SpecialFiltTypeDescs() As Object
        Get
            SpecialFiltTypeDescs = New Object() {"Nomal Filter", "Column to Column Filter"}
        End Get
    End Property

    Public ReadOnly Property IsParallelFilt() As Object
        Get
            ' Returns a Boolean boxed as Object. A null operator_id is treated as 0 before the
            ' membership test.
            IsParallelFilt = IsIn(New Object() {CXLentOperator.eOperators.eInParallelQuery, CXLentOperator.eOperators.eNotInParallelQuery}, MapNull(RawData.Fields("operator_id").Value, 0))
        End Get
    End Property

    Public ReadOnly Property IsSubQuery() As Object
        Get
            ' Same test as IsParallelFilt for the two sub-query operators. EditFields then offers
            ' a report list for the comparator.
            IsSubQuery = IsIn(New Object() {CXLentOperator.eOperators.eInSubQuery, CXLentOperator.eOperators.eNotInSubQuery}, MapNull(RawData.Fields("operator_id").Value, 0))
        End Get
    End Property

    ''' <summary>
    ''' Reads the expression's is_raw_field and compares it with the pass-through parameter type. A
    ''' missing row gives False, so TypeKEY falls back to the plain key.
    ''' </summary>
    Public ReadOnly Property IsExpressionPassThroughVariable() As Boolean
        Get
            Dim lstrSQL As String
            Dim lvarTest As Object

            lstrSQL = "SELECT [is_raw_field] FROM [expression] WHERE id = " & RawData.Fields("entity_id").Value
            lvarTest = GData.GetDataValue(lstrSQL)

            If IsNothing(lvarTest) Or IsDBNull(lvarTest) Then
                Return False
            Else
                Return IIf(lvarTest = modIxsaNixExpr.eExpressionTypes.ePassThroughParam, True, False)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Maps the aggregator code of a cube measure to its caption. Unlike AggregateFunction, null
    ''' defaults to Sum and 0 means "Calculated"; a code outside 0 to 5 yields Nothing from Switch.
    ''' </summary>
    Public ReadOnly Property MeasureFunction() As String
        Get
            'In this metadata object there are 3 important fields:
            'Aggregator - nominally 0 for an immeasurable, but aggregators other than 0 and 3 are available to unmeasureables in custom measures
            'Boolean_OR_Filter - use just like an aggregator except 1 means calculated and 0 is default

            'The semantic that properly differentiates between measurables and immeasurables
            'also accounting for their aggregation in custom measure :

            'a) Where its an IMMEASURABLE it is aggregated as requested (so everything other than 0 is fine in the aggregator field
            'b) Where it is a MEASURABLE, it is a measurable if boolean_OR_filter = 1 in which case any aggregator <> 0 or 3 is suspect
            'c) Where a field is MEASURABLE and is in a custom measure whose boolean_OR_filter <> 1, the aggregator tells you how to aggregate it

            MeasureFunction = Switch(
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eSum) = eAggregators.eNone, "Calculated",
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eSum) = eAggregators.eSum, "Sum",
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eSum) = eAggregators.eAvg, "Average",
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eSum) = eAggregators.eCount, "Count",
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eSum) = eAggregators.eMax, "Max",
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eSum) = eAggregators.eMin, "Min",
                                    MapNull(RawData.Fields("Aggregator").Value, eAggregators.eSum) = eAggregators.eSum, "Sum"
                                   )
        End Get
    End Property

    ''' <summary>
    ''' Loads the whole expression list and seeks it to this row's entity_id, returning that browser
    ''' positioned on the source expression. A null entity_id raises in CInt.
    ''' </summary>
    Public ReadOnly Property MyExpression() As CXLentExpr
        Get
            Dim mobjExpr As PLLIB.IBrowsable
            mobjExpr = New CXLentExpr
            mobjExpr.Refresh()
            mobjExpr.SSeek(CInt(RawData.Fields("entity_id").Value))
            MyExpression = mobjExpr
        End Get
    End Property

    ''' <summary>
    ''' The four moves pass straight to ADO, which raises when moving before BOF or past EOF, so
    ''' callers check BOF and EOF first.
    ''' </summary>
    Public Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub

    Public Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub

    Public Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub

    Public Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
        rstData.MovePrevious()
    End Sub

    ''' <summary>
    ''' Reopens the recordset and reapplies the parent-based filter. Parent must be set beforehand
    ''' for the filter to apply; with no parent the whole table is visible.
    ''' </summary>
    Public Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        Dim lstrSQL As String
        Dim lstrFilter As String

        ' Level is set before the data reload, so it is correct even if the query later fails.
        If moParent IsNot Nothing Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If

        'Nothing Rocket science, just refresh what we had before
        If rstData IsNot Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If

        ' Loads the whole table ordered by report, type and sequence. Reorder depends on this
        ' order: within the filtered set, MoveNext and MovePrevious reach the neighbours by
        ' sequence_id.
        lstrSQL = "SELECT re.* " & vbNewLine
        lstrSQL &= "FROM report_entity re" & vbNewLine
        lstrSQL &= "ORDER BY re.report_id, re.report_entity_type_id, re.sequence_id" & vbNewLine
        lstrSQL &= ";" & vbNewLine

        ' The session flag picks the SQL CE path, which passes the table name to the recordset
        ' helper; Update also branches on this flag.
        If Not GSesh("SQLCESVD") Then
            rstData = GData.GetUpdateableRecordset(lstrSQL, "")
        Else
            'Work around SQL CE bug
            rstData = GData.GetUpdateableRecordset(lstrSQL, "report_entity")
        End If

        ' The filter applies only under a report entity group, whose ID is the type id. Example:
        ' group 3 under report 12 gives "report_entity_type_id = 3 AND report_id = 12".
        If Parent IsNot Nothing Then
            If TypeOf Parent Is CXLentRptEntityGrp Then
                lstrFilter = "report_entity_type_id = " & Parent.ID
                If Parent.Parent IsNot Nothing Then
                    If TypeOf Parent.Parent Is CXLentReport Then lstrFilter = lstrFilter & " AND report_id = " & Parent.Parent.ID
                End If
            End If
        End If
        ' With no qualifying parent, lstrFilter is still empty, so no filter is set and every
        ' report_entity row is browsed.
        If lstrFilter <> "" Then rstData.Filter = lstrFilter
    End Sub

    ''' <summary>
    ''' Finds a row by ID in the whole table and returns whether it was found. Because the filter is
    ''' cleared first, the Refresh filter is gone afterwards, and later moves walk every report's
    ''' entities until Refresh runs again.
    ''' </summary>
    Public Overloads Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        ' Clearing the filter lets the seek find any entity, not just those of the current group.
        ' MoveFirst raises if the table is empty.
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()
        SeekRecordsetByFieldValue(rstData, "ID", ID)
        SSeek = Not rstData.EOF
    End Function

    ''' <summary>
    ''' Dispatches the names produced by MethodCallList; an unknown name raises an error naming it.
    ''' </summary>
    Public Sub ExecMethod(ByVal Name As Object) Implements PLLIB.ICustomMethods.ExecMethod
        Select Case Name
            Case "SeekToCont"
                ' Container and expression jumps pass this row's entity_id to SeekTo, which asks
                ' first and then starts the admin module with a seek command line.
                SeekTo("CXLentContainer", CStr(RawData.Fields("entity_id").Value), " ADMIN ")

            Case "SeekToExpr"
                SeekTo("CXLentExpr", CStr(RawData.Fields("entity_id").Value), " ADMIN ")

            Case "DimensionTool"
                DimensionTool()

            Case "SeekToSubReport"
                SeekReport()

            Case Else
                Err.Raise(vbObjectError, "", "Unsupported method " & Name & " was called.")
        End Select
    End Sub

    ''' <summary>
    ''' Navigates the admin explorer to the child report linked by the focused union-child entity.
    ''' It builds the dotted ID path of the focused node's report, group and root ancestors, looks
    ''' up the child report's folder, and seeks "1.&lt;folder&gt;.&lt;report&gt;" in the list.
    ''' </summary>
    Public Sub SeekReport()
        Dim mobjIxsaNixAdmin As frmIxsaNixAdmin 'THIS IS A FORM REFERENCE TO THE USER INTERFACE
        Dim lintTargetReportFolderID As Integer
        Dim lstrNodeID2 As String 'Node part corresponding to report
        Dim lstrNodeID1 As String 'Node part corresponding to container
        Dim lintContainerID As Integer
        Dim lobjNode As Object
        Dim lblnWasShowHidden As Boolean 'Guards against user being left with show hidden set to out of the box default mode

        'Make Reports Visible
        lblnWasShowHidden = gblnShowHiddenReports
        ' Hidden reports are made visible for the seek and the previous setting is restored at the
        ' end; an error in between leaves it set to True.
        gblnShowHiddenReports = True

        'Refresh objects in the admin tool in case something got dropped
        mobjIxsaNixAdmin = FindIxsaNixAdminForm(frmIxsaNixAdmin.enumModes.eRunRepots)

        ' Works from the explorer's focused item, not from this object's cursor, so the focused
        ' item must be a union child entity. Its great-grandparent ID is taken as the container
        ' ID.
        lobjNode = mobjIxsaNixAdmin.lstExplore.FocusedItem.Tag(0)
        lintContainerID = CInt(lobjNode.Parent.Parent.Parent.ID)

        ' Climbs to the root, prepending the ID of each root, group or report node. For example
        ' report 42 in group 7 under root 1 yields "1.7.42".
        While lobjNode IsNot Nothing
            If TypeOf lobjNode Is CXLentRoot Or TypeOf lobjNode Is CXLentGroup Or TypeOf lobjNode Is CXLentReport Then
                If lstrNodeID1 <> "" Then lstrNodeID1 = "." & lstrNodeID1
                lstrNodeID1 = lobjNode.ID & lstrNodeID1
            End If
            'MoveUp
            lobjNode = lobjNode.Parent
        End While

        'Start the seek, first determine if we have to look for a folder or content
        'in a folder we'll find the folder faster if we look for the parameters first
        lstrNodeID2 = CStr(mobjIxsaNixAdmin.lstExplore.FocusedItem.Tag(0).RawData("entity_id").Value)
        ' entity_id of the focused union child is the child report's ID; its folder ID decides
        ' whether the extra expansion below is needed.
        lintTargetReportFolderID = GetReportFolderID(CInt(lstrNodeID2))

        ' Expansion from the root runs only when the child report is in the same folder as the
        ' focused report and hidden reports were not already shown.
        If lintTargetReportFolderID = lintContainerID And Not lblnWasShowHidden Then

            'Move to the root content item to assist the user and seek relative to that
            mobjIxsaNixAdmin.lstExplore.Items(0).Selected = True
            mobjIxsaNixAdmin.lstExplore.Items(0).Focused = True
            mobjIxsaNixAdmin.SeekObject("1." & lintContainerID, False)
            mobjIxsaNixAdmin.ExpandNode(mobjIxsaNixAdmin.lstExplore.FocusedItem)

            'Expand the Folder relative to the root content item
            mobjIxsaNixAdmin.lstExplore.Items(0).Selected = True
            mobjIxsaNixAdmin.SeekObject(lstrNodeID1, True)
            mobjIxsaNixAdmin.ExpandNode(mobjIxsaNixAdmin.lstExplore.FocusedItem)

            'Expand the report group
            mobjIxsaNixAdmin.ExpandNode(mobjIxsaNixAdmin.lstExplore.Items(mobjIxsaNixAdmin.lstExplore.FocusedItem.Index + 1))
        End If

        'Look out for the report in the table of contents
        mobjIxsaNixAdmin.lstExplore.Items(1).Selected = True

        ' The final seek targets the child report by root, folder and report ID, regardless of
        ' whether the expansion ran.
        mobjIxsaNixAdmin.SeekObject("1." & lintTargetReportFolderID & "." & lstrNodeID2, True)
        'Restore Hidden Status
        gblnShowHiddenReports = lblnWasShowHidden

        mobjIxsaNixAdmin = Nothing
    End Sub

    ''' <summary>
    ''' Deletes this entity and its descendants. A cube definition dimension first removes
    ''' report_entity rows whose dimension_id points at it, its levels, so no level rows are left
    ''' referring to a deleted dimension.
    ''' </summary>
    Public Sub Delete() Implements PLLIB.IDeletable.Delete
        Dim lstrSQL As String

        'Delete link table rows in the case where they are used
        If RawData.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eCubeDefDimension Then
            ' GetDeleteSQL gives the start of a delete for the table, and the WHERE clause is
            ' appended straight after it.
            lstrSQL = GData.GetDeleteSQL("report_entity") & "WHERE dimension_id = " & ID
            GData.ExecTransaction(lstrSQL)
        End If

        'Now Delete yourself
        DeleteIBrowsableAndChildren(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Writes edited values back to the current row. Fields whose edit method is display-only, a
    ''' drop-down type, multi-line or a command box are skipped, which includes every "ME.…"
    ''' computed field from EditFields.
    ''' </summary>
    Public Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update
        ' A blank name is rejected before any column is written.
        AssertDisallowBlankFields(Fields, "name")

        Dim intRow As Integer
        Dim rstUpdate As ADODB.Recordset

        ' On the SQL CE path a separate whole-table recordset filtered to this ID is edited,
        ' instead of the browse recordset.
        If GSesh("SQLCESVD") Then
            rstUpdate = GData.GetUpdateableRecordsetForWholeTable(rstData.DataMember)
            rstUpdate.Filter = " id = " & rstData.Fields("id").Value
        Else
            rstUpdate = rstData
        End If

        For intRow = 1 To Fields.Count
            ' Field names must match report_entity columns, since the value is written by the
            ' field's Name.
            If Not IsIn(New Object() {PLLIB.enumEditMethod.eDisplayOnly, PLLIB.enumEditMethod.eDropDownOneRow, PLLIB.enumEditMethod.eMultiLineEntry, PLLIB.enumEditMethod.eDropDown, PLLIB.enumEditMethod.eCommandBox}, Fields(intRow).EditMethod) Then
                rstUpdate.Fields(Fields(intRow).Name).Value = Fields(intRow).value
            End If
        Next

        rstUpdate.Update()
        ' After the SQL CE write the browse recordset does not yet show the change, so the ID is
        ' saved, the cursor reloaded, and the same row found again. The reload via SSeek leaves
        ' the filter cleared.
        If GSesh("SQLCESVD") Then
            Dim lintEditedID As Integer = CInt(rstData.Fields("id").Value)
            rstUpdate.Close()
            Me.Refresh()
            Me.SSeek(lintEditedID)
        End If
    End Sub

    ''' <summary>
    ''' Swaps sequence_id with the next row in the current order.
    ''' </summary>
    Public Sub MoveMeDown() Implements PLLIB.IReorderable.MoveMeDown
        Reorder(1)
    End Sub

    ''' <summary>
    ''' Moves the entity by SequenceID positions, positive down and negative up, in one transaction
    ''' opened on the first step and committed on the last. Step n swaps with the row n away, so
    ''' with sequences A=1, B=2, C=3 and A moved by 2: step 1 gives A=2, B=1, then step 2 gives A=3,
    ''' C=2.
    ''' </summary>
    Public Sub MoveMeTo(ByVal SequenceID As Integer) Implements PLLIB.IReorderable.MoveMeTo
        Dim lintStep As Integer

        'move me up or down until i reach my desired location
        For lintStep = 1 To Math.Abs(SequenceID)
            If SequenceID > 0 Then
                Reorder(1, lintStep = 1, lintStep = Math.Abs(SequenceID), lintStep)
            Else
                Reorder(-1, lintStep = 1, lintStep = Math.Abs(SequenceID), lintStep)
            End If
        Next
    End Sub

    Public Sub MoveMeUp() Implements PLLIB.IReorderable.MoveMeUp
        Reorder(-1)
    End Sub

    ''' <summary>
    ''' Swaps sequence_id between the current row and the row Steps positions away in Direction,
    ''' then returns the cursor to the starting row. The recordset must be ordered by sequence
    ''' within the group, as Refresh sets up.
    ''' </summary>
    Private Sub Reorder(ByVal Direction As Integer, Optional ByRef StartTrans As Boolean = True, Optional ByRef CommitTrans As Boolean = True, Optional ByRef Steps As Integer = 1)
        ' Remembers whether this instance opened a transaction, so the error handler knows whether
        ' to roll back across several MoveMeTo steps.
        Static mblnStartTrans As Boolean

        On Error GoTo ErrorHandler

        ' MoveMeTo passes True only on its first step, so one transaction covers the whole move.
        If StartTrans Then
            RawData.ActiveConnection.BeginTrans()
            mblnStartTrans = True
        End If

        Dim llngOriginalID As Integer
        Dim llngCache As Integer
        Dim llngSwap As Integer
        Dim llngNewID As Integer

        llngOriginalID = ID
        llngCache = CInt(RawData.Fields("sequence_id").Value)

        ' The current row's sequence is nulled before the cursor moves. ADO saves the pending edit
        ' on the move, so during the swap the two rows never hold the same sequence at once.
        RawData.Fields("sequence_id").Value = System.DBNull.Value
        Dim i As Integer
        ' Steps rows are skipped in one pass, so the swap partner is that many rows away; moving
        ' past the end raises and triggers the rollback.
        For i = 1 To Steps
            If Direction < 0 Then
                MovePrevious()
            Else
                MoveNext()
            End If
        Next
        llngNewID = ID

        'Cross populate sequence ids
        llngSwap = CInt(RawData.Fields("sequence_id").Value)

        ' The neighbour takes the cached original sequence and is saved before the cursor goes
        ' back.
        RawData.Fields("sequence_id").Value = llngCache
        RawData.Update()

        'get back to where i was
        For i = 1 To Steps
            ' Moves the same number of rows the other way, relying on the order not changing until
            ' Requery at commit.
            If Direction < 0 Then
                MoveNext()
            Else
                MovePrevious()
            End If
        Next

        ' The original row gets the neighbour's old sequence, completing the swap.
        RawData.Fields("sequence_id").Value = llngSwap
        RawData.Update()

        ' Requery runs before commit so the new order is in the cursor; the cursor position after
        ' Requery is not restored here.
        If CommitTrans Then
            RawData.Requery()
            RawData.ActiveConnection.CommitTrans()
            mblnStartTrans = False
        End If

        Exit Sub

' The error is stored before rollback so rollback cannot overwrite it, then raised again to the
' caller and cleared.
ErrorHandler:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)
        If mblnStartTrans Then
            RawData.ActiveConnection.RollBackTrans()
        End If
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    ''' <summary>
    ''' Flips the descending flag, with null treated as False so a new sort becomes descending, and
    ''' saves at once; TypeKEY then changes between the Asc and Desc keys.
    ''' </summary>
    Public Sub ToggleSortOrder()
        RawData.Fields("descending").Value = Not MapNull(RawData.Fields("descending").Value, False)
        RawData.Update()
    End Sub

    ''' <summary>
    ''' After a yes/no question, builds a seek string for the given object type and ID and starts
    ''' the admin module with it as command line, using Prefix as the mode switch.
    ''' </summary>
    Private Sub SeekTo(ByVal ObjectType As String, ByVal ID As String, ByVal Prefix As String)
        'Purpose: Seek to another entity that is either a parameter or a filter by launching another
        'module with a command line parameter
        Dim lobjCommandLine As GALVALIO.CSeekBrowse

        If GLOB.AXLentAdmin.AskYesNoQuestion("LAUNCH_ADMIN_TOOL_WITH_SEEKER", Nothing, "") = MsgBoxResult.Yes Then
            Dim lstrResult As String

            lobjCommandLine = New GALVALIO.CSeekBrowse

            ' ID arrives as a string from ExecMethod and is converted back with CInt; a
            ' non-numeric value raises here.
            lstrResult = lobjCommandLine.SeekString(SVDConn(""), ObjectType, CInt(ID))

            LaunchModuleWithcommandLineParameters(Prefix, lstrResult)

            lobjCommandLine = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Adds a condition to the current ADO filter. A clear filter is replaced; otherwise the new
    ''' part is ANDed on in brackets, e.g. "report_entity_type_id = 3" plus "id &lt;&gt; 5" gives
    ''' "report_entity_type_id = 3 AND (id &lt;&gt; 5)".
    ''' </summary>
    Public Sub AddToFilter(ByVal NewFilter As String)
        ' Filter can hold either a string or an enum constant, so the type test comes first and
        ' AndAlso skips comparing a filter string with a number.
        If Not TypeOf rstData.Filter Is String AndAlso rstData.Filter = ADODB.FilterGroupEnum.adFilterNone Then
            rstData.Filter = NewFilter
        Else
            rstData.Filter = rstData.Filter & " AND (" & NewFilter & ")"
        End If
    End Sub

    ''' <summary>
    ''' Opens the external dimension level tool for this cube definition dimension. It checks that
    ''' the component is registered and unhooks the admin property add-in. It then gathers the
    ''' container's expressions, minus unsupported types and those already used as levels, and
    ''' passes them with the current levels to the tool.
    ''' </summary>
    Public Sub DimensionTool()
        Dim lobjDimension As Object
        Dim mobjIxsaNixAdmin As frmIxsaNixAdmin 'THIS IS A FORM REFERENCE TO THE USER INTERFACE
        Dim lobjSelectedMeasure As New CXLentExpr
        Dim lrstTEmp As ADODB.Recordset
        Dim lstrSQL As String
        Dim lvarNegativeMeasure As Object
        Dim lintIndex As Short
        Dim lintCol As Short
        Dim lvarDims As Object
        Dim lvarCurrentLevels As Object

        'ensure we have a cdimension component
        If Not IsComponentRegistered("GALVALIO.CDimension", "DimensionName") Then

            'Warn that a prerequisite is missing
            GLOB.AXLentAdmin.Errors("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe(New Object() {"GALVALIO.DLL (Evdavia Graphical Join Tool)"})

        Else
            'Don't let it clash with other open forms
            'Unhook form
            mobjIxsaNixAdmin = FindIxsaNixAdminForm(frmIxsaNixAdmin.enumModes.eOLAPManager)
            ' The tool runs only when UnHookPropertyAddIn returns False; otherwise nothing is
            ' launched.
            If Not UnHookPropertyAddIn(mobjIxsaNixAdmin) Then

                ' Created by late binding, so its properties and LaunchHook are resolved at run
                ' time.
                lobjDimension = CreateObject("GALVALIO.CDimension")

                Dim lvarAvailableColumns As Object

                'This is only used to identify the container
                lobjSelectedMeasure.Container = XCast.CastXReport(Parent.Parent).MyContainer.ID
                ' Container is set before Refresh because the expression browser uses it to narrow
                ' its rows to the report's container.
                UpgradeSupport.PLLIBICast_definst.CastXBrowsable(lobjSelectedMeasure).Refresh()

                'filter out unsupported measure expressions
                lvarNegativeMeasure = NotSupportedMeasureExprTypeIDs()

                ' Each unsupported expression type adds one "is_raw_field <> n" clause, ANDed
                ' through AddToFilter.
                For lintIndex = LBound(lvarNegativeMeasure) To UBound(lvarNegativeMeasure)
                    lobjSelectedMeasure.AddToFilter("is_raw_field <> " & lvarNegativeMeasure(lintIndex))
                Next lintIndex

                If Not UpgradeSupport.PLLIBICast_definst.CastXBrowsable(lobjSelectedMeasure).EOF Then
                    ' GetRows leaves the cursor after the last row, which is why MoveFirst runs
                    ' again before the second GetRows below.
                    lvarAvailableColumns = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(lobjSelectedMeasure).RawData.GetRows()
                End If

                'have to protect the main dimension table from changes in the tool
                lstrSQL = "Select rptent.id, rptent.name, rptent.entity_id, rptent.dimension_type, rptent.dimension_id, rptent.level, rptent.time_part, exp.name, exp.adType" &
                          " from report_entity rptent INNER JOIN expression exp on rptent.entity_id = exp.id" &
                          " WHERE rptent.report_entity_type_id = " & modMetaData.enumRptEntityGroups.eCubeDefLevel &
                          " AND rptent.dimension_id = " & ID &
                          " AND report_id = " & Parent.Parent.ID &
                          " ORDER BY rptent.level"

                ' Level rows are report_entity rows of the level type whose dimension_id is this
                ' entity and whose report is the grandparent report, ordered by level.
                lrstTEmp = GData.GetDataRecordset(lstrSQL)

                'exclude all the columns of different levels of this dimension
                If Not lrstTEmp.EOF Then
                    ' GetRows gives a field-by-row array, so index 2 is rptent.entity_id, the
                    ' third selected column; it stays Nothing when the dimension has no levels.
                    lvarCurrentLevels = lrstTEmp.GetRows()

                    ' Each expression already used as a level is excluded, so the tool only offers
                    ' unused expressions.
                    For lintCol = LBound(lvarCurrentLevels, 2) To UBound(lvarCurrentLevels, 2)
                        lobjSelectedMeasure.AddToFilter("id <> " & lvarCurrentLevels(2, lintCol))
                    Next lintCol
                End If
                lrstTEmp.Close()

                ' An empty filtered set leaves lvarDims as Nothing, and that is what the tool
                ' receives as available expressions.
                If Not (UpgradeSupport.PLLIBICast_definst.CastXBrowsable(lobjSelectedMeasure).BOF And UpgradeSupport.PLLIBICast_definst.CastXBrowsable(lobjSelectedMeasure).EOF) Then

                    ' The earlier GetRows left the cursor at EOF, so it is reset before the rows
                    ' are read again.
                    UpgradeSupport.PLLIBICast_definst.CastXBrowsable(lobjSelectedMeasure).MoveFirst()
                    'Slap it in a collection for the dimension
                    lvarDims = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(lobjSelectedMeasure).RawData.GetRows()

                End If

                ' The tool receives the connection, this dimension's name and ID, the free
                ' expressions, the current levels and the report ID, and is told to write its rows
                ' as the level entity type.
                With lobjDimension
                    .ConnString = SVDConn("")
                    .DimensionName = Name
                    .DimensionID = ID
                    .AvailableExpressions = lvarDims
                    .CurrentLevels = lvarCurrentLevels
                    ' report_id comes from this row, while the level query above used the
                    ' grandparent's ID; both name the same report when Refresh filtered by report.
                    .ReportID = RawData.Fields("report_id").Value
                    .EntityType = modMetaData.enumRptEntityGroups.eCubeDefLevel
                End With

                'Got the table of columns of current levels of that dimension! Now we can launch the tool.
                lobjDimension.LaunchHook()

                lobjDimension = Nothing
                mobjIxsaNixAdmin = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expression types that cannot be used as dimension levels or measures; DimensionTool filters
    ''' them out by is_raw_field.
    ''' </summary>
    Public Function NotSupportedMeasureExprTypeIDs() As Object
        NotSupportedMeasureExprTypeIDs = New Object() {modIxsaNixExpr.eExpressionTypes.eExcelExpr, modIxsaNixExpr.eExpressionTypes.ePassThroughParam}
    End Function

    ''' <summary>
    ''' Restricts the recordset to rows whose field equals one of the given values, combined with
    ''' any existing filter the same way as AddToFilter. A value that is not an array leaves the
    ''' filter unchanged.
    ''' </summary>
    Public Sub IsInFilter(ByVal FilterField As String, ByVal AllowedValues As Object)
        Dim lintCol As Integer
        Dim lstrFilter As String

        If IsArray(AllowedValues) Then
            For lintCol = LBound(AllowedValues) To UBound(AllowedValues)
                ' Each value is quoted and ORed, so FilterField "name" with {"A","B"} gives "name
                ' = 'A' OR name = 'B'"; a quote inside a value is not escaped.
                lstrFilter = lstrFilter & FilterField & " = '" & AllowedValues(lintCol) & "'"
                If UBound(AllowedValues) <> lintCol Then lstrFilter = lstrFilter & " OR "
            Next
            ' The OR list is wrapped in brackets when ANDed, so the existing filter still applies
            ' to every alternative.
            If Not TypeOf rstData.Filter Is String AndAlso rstData.Filter = ADODB.FilterGroupEnum.adFilterNone Then
                rstData.Filter = lstrFilter
            Else
                rstData.Filter = rstData.Filter & " AND (" & lstrFilter & ")"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the aggregator code to the current row and saves it at once, outside any transaction;
    ''' TypeKEY for filters and the aggregate captions read this column.
    ''' </summary>
    Public Sub ApplyAggregator(ByVal AggFunc As eAggregators)
        Dim lrsCommon As ADOR.Recordset

        lrsCommon = Me.RawData
        lrsCommon.Fields("aggregator").Value = AggFunc
        lrsCommon.Update()
        lrsCommon = Nothing
    End Sub
End Class
