Option Explicit On
Imports ADODB
Imports ADOR
Imports PLLIB
Imports PLLIB.CFilterToolbar.enumDBPart
Imports PLLIB.CFilterToolbar.eFilterPartType
Imports PLLIB.CResultDictionary


Friend Class CXLentExpr
    Implements IBrowsable, IEditable, IDeletable, IDisplay, ICopy, IParseable, ICustomMethods
    ''' <summary>
    ''' This value is passed to GetDataSample when the connection does not require its own isolation
    ''' level.
    ''' </summary>
    Private Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = -2
#Region "Local variables"
    Private rstData As ADODB.Recordset
    Private moParent As PLLIB.IBrowsable
    Private moChildren As PLLIB.IBrowsable
    Private mlngContainerID As Integer
    Private mlngThisExprID As Integer
    ' The Workspace.ExplorerLevel property does not really work
    ' for listbox's with itemsized drawn tred.
    ' We therefotre store the true level of a record in an
    ' additional field.
    Private mlngExplorerLevel As Integer

    Private mblnIgnoreLockedStatus As Boolean

#End Region

#Region "Constructor/destructor section"
    ''' <summary>
    ''' A value of -1 for either ID means no restriction, so Refresh loads without that WHERE
    ''' condition.
    ''' </summary>
    Private Sub Class_Initialize()
        mlngContainerID = -1
        mlngThisExprID = -1
        mblnIgnoreLockedStatus = False 'false by default
    End Sub
    Public Sub New()
        Class_Initialize()
    End Sub
    Private Sub Class_Terminate()
        ' Errors are ignored so a failed close cannot escape during cleanup.
        On Error Resume Next
        '== Closes all open recordsets/tables.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
    End Sub
#End Region
#Region "IBrowsable Interface"
    '== These properties/functions allow this class
    '== to participate in a datadriven tree
    '== (one that uses IBrowsable objects).
    Public ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            BOF = rstData.BOF
        End Get
    End Property

    Public ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            '== Not yet implemented, but could be for drill down features.
            If moChildren Is Nothing Then moChildren = Nothing
            Children = moChildren
        End Get
    End Property
    Public ReadOnly Property DerivedField(ByVal Name As String) As Object Implements IBrowsable.Item
        '== NOTES: This Property used by the FieldFormat class to obtain
        '== 'Derived Field' values. This way the class can provide dynmically
        '== calculated fields.
        Get
            ' Names are matched case-insensitively, and an unknown name returns Nothing.
            Select Case UCase$(Name)
                Case "LOOKUPSQLBASETABLE"
                    DerivedField = LookupSQLBaseTable(-1)
            End Select
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property

    Public Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get
            '== The PLEXPLR control uses this Property to
            '== figure out how to draw tree's and determine
            '== the level we are drilling into.
            '== Typically this return will be hard coded or this
            '== property will not exist.
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            '== the PLEXPLR control uses this Property to
            '== figure out how to draw tree's and determine
            '== the level we are drilling into.
            mlngExplorerLevel = Value
        End Set
    End Property

    Public ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property
    Public ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            ' Both BOF and EOF being true means the recordset has no rows.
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
    Public ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            ' CUSTOMIZE THIS AREA
            RawData = rstData
        End Get
    End Property

    Public Property Container() As Integer
        Get
            Container = mlngContainerID
        End Get
        Set(ByVal Value As Integer)
            mlngContainerID = Value
        End Set
    End Property
    Public ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY


        Get
            '== TypeKEY is used by the DataTree - On-Demand
            '== population feature, as well as the Scripting
            '== Process Explorer window, and many other features.
            '== It is also used to obtain a System MnemonicID
            '== for things like Toolbar Buttons (Menu items merge with
            '== Toolbar buttons that share the same key with that
            '== are unique).
            '== It is also used to dynamically call the function
            '== GetIcon, to get the SmallIcon which is displayed by
            '== the explorer window.

            '== This feature can be used to vary the icons in the
            '== explorer by having more then one TypeKEY for a class.
            Dim objParent As CXLentContainer = XCast.CastXContainer(Parent)
            ' A locked container always gives "ExprLocked", whatever the expression type. This key
            ' also selects the icon and toolbar entries.
            If objParent.CanViewChildren Then

                ' Math.Abs folds a negative stored type onto its positive value, so a Boolean True
                ' saved as -1 reads as 1. A null type counts as a raw field.
                Select Case Math.Abs(MapNull(RawData.Fields.Item("is_raw_field").Value, modIxsaNixExpr.eExpressionTypes.eRawField))
                    Case modIxsaNixExpr.eExpressionTypes.eRawField
                        TypeKEY = "Expr"
                    Case modIxsaNixExpr.eExpressionTypes.eSQLExpr
                        TypeKEY = "ExprNotBase"
                    Case modIxsaNixExpr.eExpressionTypes.eExcelExpr
                        TypeKEY = "ExprExcel"
                    Case modIxsaNixExpr.eExpressionTypes.ePassThroughParam
                        TypeKEY = "PassThroughParam"

                    Case Else
                        TypeKEY = "UNKNOWN"
                End Select
            Else
                TypeKEY = "ExprLocked"
            End If
        End Get
    End Property
    Public ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            '== This value is only used in the Scripting Process Explorer
            '== to identify the KEY field in the table that stores object
            '== variables of this type.  For example, on the Container
            '== object variables, the collection object array is typically set to
            '== these three values:
            '== Array("Container Variables", "con_tab", "CT")
            '== The second is what is being returned by this function.
            TypeName = "Expression"
        End Get
    End Property
    Public ReadOnly Property CopyInstructs() As PLLIB.CCopyInstructions Implements PLLIB.ICopy.CopyInstructs
        Get
            Dim objParent As CXLentContainer = XCast.CastXContainer(Parent)
            If objParent.CanViewChildren Then
                CopyInstructs = XCast.XGetCopyInstructObject(Me, 2, 3, "container_id")
            Else
                'protected
                GLOB.AXLentAdmin.Errors("CANNOT_COPY_PROTECTED_EXPRESSION").RaiseMe()
            End If
        End Get
    End Property
    ''' <summary>
    ''' This must use the same conditions in the same order as MethodDescList, so that each call key
    ''' lines up with its menu text. It returns Nothing when neither method applies.
    ''' </summary>
    Public ReadOnly Property MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList
        Get
            If SupportSampleData() Then
                MethodCallList = AddToArray(MethodCallList, "Sample")
            End If
            If SupportLookups() And CanDropDown Then
                MethodCallList = AddToArray(MethodCallList, "TestLookup")
            End If
        End Get
    End Property
    Public ReadOnly Property MethodDescList() As Object Implements PLLIB.ICustomMethods.MethodDescList
        Get
            If SupportSampleData() Then
                MethodDescList = AddToArray(MethodDescList, "Sample Data")
            End If
            If SupportLookups() And CanDropDown Then
                MethodDescList = AddToArray(MethodDescList, "Test Lookup")
            End If
        End Get
    End Property
    Public ReadOnly Property ToolbarPic(ByVal Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        Get
            ' A key with no icon returns Nothing instead of raising.
            On Error Resume Next
            ToolbarPic = UpgradeHelpers.System_Drawing_Icon.IconToPicture(Key)
        End Get
    End Property
    Public ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        Get
            UsesToolbar = True
        End Get
    End Property
    Public ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon

        Get
            Dim ico As stdole.StdPicture
            '== called by explorer because it only uses TypeKey property
            '== This function returns the large Icon representing the object.
            LargeIcon = ico
        End Get
    End Property
    Public ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview

        Get
            Dim ico As stdole.StdPicture
            '== not currently used for now... may use this for something else like
            '== a thumbnail for pictures, or for the user to use their own icons.
            '== I put it in in case I want to support user defined icons at a later
            '== date.
            Preview = ico
        End Get
    End Property
    Public ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon

        Get
            '== called by explorer because it only uses TypeKey property
            '== This function returns the small Icon representing the object.
            SmallIcon = TryGetIcon(TypeKEY)
        End Get
    End Property
#End Region

#Region "IEditable Interface"
    Public ReadOnly Property EditFields() As Microsoft.VisualBasic.Collection Implements PLLIB.IEditable.EditFields
        Get
            Dim colFields As New Microsoft.VisualBasic.Collection

            Dim blnIsRawData As Boolean
            Dim blnIsStoredProc As Boolean
            Dim blnIsSQLQuery As Boolean
            Dim eContType As CXLentContainer.eContainerTypes

            Dim blnCasualLookups As Boolean
            Dim blnShowHiddenLookups As Boolean

            Dim objParent As CXLentContainer = XCast.CastXContainer(Parent)
            With objParent
                blnIsRawData = .CanViewChildren
                blnIsStoredProc = .IsStoredProc
                blnIsSQLQuery = .IsSQLQuery
                eContType = .ContainerSourceType ' (-1)
            End With
            ' The parent flags are copied first so the container reference can be released before
            ' the fields are built.
            objParent = Nothing

            colFields.Add(FieldFactory("ID", "Expression ID", _
                3, 100, enumEditMethod.eemLabel, False, , , "EXPR"), "id")
            colFields.Add(FieldFactory("Name", "Expression Name", _
                200, 50, IIf(blnIsRawData, enumEditMethod.eemTextCtl, enumEditMethod.eemLabel), False, , , "EXPR"), "name")

            ' Only containers that allow viewing children get editable source and type fields.
            ' Locked containers show just the ID and a read-only name.
            If blnIsRawData Then

                If Me.IsBaseField Then
                    colFields.Add(FieldFactory("Source", "Expression Source", _
                           200, 65000, CType(32, enumEditMethod), False, , , "EXPR"), "source")
                Else
                    colFields.Add(FieldFactory("Source", "Expression Source", _
                        200, 65000, CType(27, enumEditMethod), False, , , "EXPR"), "source")
                End If

                colFields.Add(FieldFactory("is_raw_field", "Expression Type", _
                    3, 0, enumEditMethod.eemSelect, False, modIxsaNixExpr.SupportedExprTypeIDs(eContType), modIxsaNixExpr.SupportedExprTypeDescs(eContType), "EXPR"), "is_raw_field")

                ' This reads the type saved on the current record, not the value being edited. A
                ' changed expression or lookup type only shows its own fields after it is saved
                ' and the edit fields are rebuilt.
                If Not IsIn(New Object() {modIxsaNixExpr.eExpressionTypes.eExcelExpr, modIxsaNixExpr.eExpressionTypes.ePassThroughParam}, ExprTypeID) Then

                    colFields.Add(FieldFactory("use_display", "Allow Viewing", _
                        3, 0, enumEditMethod.eemCheckbox, False, , , "EXPR"), "use_display")


                    ' Stored procedures and SQL queries get no filter, sort or lookup options,
                    ' leaving only viewing and the data type.
                    If Not blnIsStoredProc And Not blnIsSQLQuery Then
                        'set parameter to false for standard 
                        'reports to avoid GROUP BY being
                        'an option.

                        colFields.Add(FieldFactory("use_filter", "Allow Filtering", _
                            3, 0, enumEditMethod.eemCheckbox, False, , , "EXPR"), "use_filter")

                        colFields.Add(FieldFactory("use_sort", "Allow Sorting", _
                            3, 0, enumEditMethod.eemCheckbox, False, , , "EXPR"), "use_sort")

                        colFields.Add(FieldFactory("use_dropdown", "Allow Lookups", _
                            3, 0, enumEditMethod.eemCheckbox, False, , , "EXPR"), "use_dropdown")

                        If CanDropDown Then

                            blnCasualLookups = FeatureSupported(eFeature.CasualLookups)
                            blnShowHiddenLookups = FeatureSupported(eFeature.CloakedLookupContainers)

                            '== Only show these lookup types if the feature is supported.
                            colFields.Add(FieldFactory("lookup_type", "Lookup Type", _
                                3, 0, Switch(blnCasualLookups, enumEditMethod.eemSelect, _
                                    Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, GetLookupTypeIDs, GetLookupTypeDescs, "EXPR"), "lookup_type")
                            'IF CASUAL LOOKUP FEATURE IS SUPPORTED
                            If blnCasualLookups Then

                                Select Case LookupType
                                    ' Direct-container lookups need no lookup text, so no extra
                                    ' field is added for them.
                                    Case eLookupTypes.eDirectContainer

                                    Case eLookupTypes.eSQLLookup
                                        colFields.Add(FieldFactory("lookup", "Lookup SQL SELECT Statement", _
                                            200, IIf(blnShowHiddenLookups, 65000, 255), Switch(blnCasualLookups, enumEditMethod.eemTextCtlScroll, Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, , , "EXPR"), "lookup")
                                        'LOOKUP CODE AND DESC PAIR
                                    Case eLookupTypes.eSQLLookupPair
                                        colFields.Add(FieldFactory("lookup", "Lookup Pair SQL SELECT Statement", _
                                                                    200, IIf(blnShowHiddenLookups, 65000, 255), Switch(blnCasualLookups, enumEditMethod.eemTextCtlScroll, Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, , , "EXPR"), "lookup")

                                    Case eLookupTypes.eDerivedBaseTable
                                        colFields.Add(FieldFactory("ME.LookupSQLBaseTable", "Lookup SQL SELECT Statement", _
                                            200, IIf(blnShowHiddenLookups, 65000, 255), Switch(blnCasualLookups, CType(29, enumEditMethod), Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, , , "EXPR"), "ME.LookupSQLBaseTable")
                                    Case eLookupTypes.eTextFile
                                        'TEXT FILE LOOKUP
                                        colFields.Add(FieldFactory("lookup", "Lookup Text File", _
                                            200, IIf(blnShowHiddenLookups, 65000, 255), Switch(blnCasualLookups, enumEditMethod.eemBrowse_Btn, Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, , , "EXPR"), "lookup")

                                    Case eLookupTypes.eCSVList
                                        'COMMA SEPERATED LIST OF STRING VALUES.
                                        colFields.Add(FieldFactory("lookup", "Lookup Comma Seperated List", _
                                            200, IIf(blnShowHiddenLookups, 65000, 255), Switch(blnCasualLookups, enumEditMethod.eemTextCtl, Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, , , "EXPR"), "lookup")


                                    Case eLookupTypes.eSQLLookupMultiselect
                                        colFields.Add(FieldFactory("lookup", "Lookup SQL SELECT Statement Multiselect", _
                                            200, IIf(blnShowHiddenLookups, 65000, 255), Switch(blnCasualLookups, enumEditMethod.eemTextCtlScroll, Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, , , "EXPR"), "lookup")

                                    Case eLookupTypes.eSQLLookupPairMultiselect
                                        colFields.Add(FieldFactory("lookup", "Lookup Pair SQL SELECT Statement Multiselect", _
                                            200, IIf(blnShowHiddenLookups, 65000, 255), Switch(blnCasualLookups, enumEditMethod.eemTextCtlScroll, Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, , , "EXPR"), "lookup")


                                End Select
                            End If
                        End If

                    End If

                    colFields.Add(FieldFactory("adType", "Data Type", _
                     3, 50, enumEditMethod.eemSelect, False, GetDataTypeArrayIDs(), GetDataTypeArrayDesc(), "EXPR"), "adType")

                ElseIf ExprTypeID = eExpressionTypes.ePassThroughParam Then
                    colFields.Add(FieldFactory("adType", "Data Type", _
                                3, 50, enumEditMethod.eemSelect, False, GetDataTypeArrayIDs(), GetDataTypeArrayDesc(), "EXPR"), "adType")
                    blnCasualLookups = FeatureSupported(eFeature.CasualLookups)
                    blnShowHiddenLookups = FeatureSupported(eFeature.CloakedLookupContainers)
                    If blnCasualLookups Then
                        colFields.Add(FieldFactory("use_dropdown", "Allow Lookups", _
                        3, 0, enumEditMethod.eemCheckbox, False, , , "EXPR"), "use_dropdown")

                        If CanDropDown Then
                            colFields.Add(FieldFactory("lookup_type", "Lookup Type", _
                                    3, 0, enumEditMethod.eemSelect, False, GetLookupTypeIDs, GetLookupTypeDescs, "EXPR"), "lookup_type")

                            Select Case LookupType
                                Case eLookupTypes.eSQLLookup
                                    colFields.Add(FieldFactory("lookup", "Lookup SQL SELECT Statement", _
                                                200, IIf(blnShowHiddenLookups, 65000, 255), enumEditMethod.eemTextCtlScroll, False, , , "EXPR"), "lookup")
                                Case eLookupTypes.eSQLLookupPair
                                    colFields.Add(FieldFactory("lookup", "Lookup Pair SQL SELECT Statement", _
                                                200, IIf(blnShowHiddenLookups, 65000, 255), enumEditMethod.eemTextCtlScroll, False, , , "EXPR"), "lookup")

                                Case eLookupTypes.eTextFile
                                    colFields.Add(FieldFactory("lookup", "Lookup Text File", _
                                        200, IIf(blnShowHiddenLookups, 65000, 255), enumEditMethod.eemBrowse_Btn, False, , , "EXPR"), "lookup")
                                Case eLookupTypes.eCSVList
                                    colFields.Add(FieldFactory("lookup", "Lookup Comma Seperated List", _
                                        200, IIf(blnShowHiddenLookups, 65000, 255), Switch(blnCasualLookups, enumEditMethod.eemTextCtl, Not blnCasualLookups, enumEditMethod.eemSecureReadOnly), False, , , "EXPR"), "lookup")

                                Case eLookupTypes.eSQLLookupMultiselect
                                    colFields.Add(FieldFactory("lookup", "Lookup SQL SELECT Statement Multiselect", _
                                        200, IIf(blnShowHiddenLookups, 65000, 255), enumEditMethod.eemTextCtlScroll, False, , , "EXPR"), "lookup")

                                Case eLookupTypes.eSQLLookupPairMultiselect
                                    colFields.Add(FieldFactory("lookup", "Lookup Pair SQL SELECT Statement Multiselect", _
                                        200, IIf(blnShowHiddenLookups, 65000, 255), enumEditMethod.eemTextCtlScroll, False, , , "EXPR"), "lookup")
                            End Select
                        End If
                    End If

                End If

            End If
            '== end if blncand_israwdata is it a raw_data container
            EditFields = colFields
        End Get
    End Property

#End Region

#Region "BaseFieldType property"

    Public ReadOnly Property BaseFieldType() As String
        Get

            BaseFieldType = GetDataTypeAttribute(RawData.Fields("adtype").Value, "TECHDESC", "")


        End Get
    End Property

#End Region

    Public ReadOnly Property IsBaseField() As Boolean
        Get
            ' The stored type is converted to Boolean: null and every non-zero value give True,
            ' and only zero gives False.
            IsBaseField = MapNull(RawData.Fields("is_raw_field").Value, True)
        End Get
    End Property

    Public ReadOnly Property IsPassThrougParam() As Boolean
        Get
            ' This compares without Math.Abs, so only an exact match to the pass-through value
            ' counts. A null type maps to 0.
            IsPassThrougParam = MapNull(RawData.Fields("is_raw_field").Value, 0) = eExpressionTypes.ePassThroughParam
        End Get
    End Property

    Public ReadOnly Property ExprTypeID() As modIxsaNixExpr.eExpressionTypes
        Get
            ' This uses the same folding as TypeKEY: a stored -1 reads as 1, and a null type
            ' defaults to 1.
            ExprTypeID = Math.Abs(MapNull(RawData.Fields("is_raw_field").Value, 1))
        End Get
    End Property

#Region "LookupSQLBaseTable"
    Private ReadOnly Property GetLookupTypeIDs() As Object


        Get
            ' Pass-through lists depend on the parent container. Simply Accounting without a
            ' stored procedure loses the pair multiselect type, and a missing parent gives only
            ' the first four types.
            If IsPassThrougParam Then
                If Parent IsNot Nothing Then
                    Dim parentCon As CXLentContainer
                    parentCon = XCast.CastXContainer(Parent)
                    With parentCon
                        If .IsStoredProc Then
                            Return New Object() {eLookupTypes.eSQLLookup, eLookupTypes.eSQLLookupPair, eLookupTypes.eTextFile, eLookupTypes.eCSVList, eLookupTypes.eSQLLookupMultiselect, eLookupTypes.eSQLLookupPairMultiselect}
                        Else
                            If Not IsSimplyAccounting() Then
                                Return New Object() {eLookupTypes.eSQLLookup, eLookupTypes.eSQLLookupPair, eLookupTypes.eTextFile, eLookupTypes.eCSVList, eLookupTypes.eSQLLookupMultiselect, eLookupTypes.eSQLLookupPairMultiselect}
                            Else
                                Return New Object() {eLookupTypes.eSQLLookup, eLookupTypes.eSQLLookupPair, eLookupTypes.eTextFile, eLookupTypes.eCSVList, eLookupTypes.eSQLLookupMultiselect}
                            End If
                        End If

                    End With

                Else
                    Return New Object() {eLookupTypes.eSQLLookup, eLookupTypes.eSQLLookupPair, eLookupTypes.eTextFile, eLookupTypes.eCSVList}
                End If


            Else
                If IsBaseField Then
                    GetLookupTypeIDs = New Object() {eLookupTypes.eDirectContainer, eLookupTypes.eSQLLookup, eLookupTypes.eSQLLookupPair, eLookupTypes.eDerivedBaseTable, eLookupTypes.eTextFile, eLookupTypes.eCSVList}

                Else
                    GetLookupTypeIDs = New Object() {eLookupTypes.eDirectContainer, eLookupTypes.eSQLLookup, eLookupTypes.eSQLLookupPair, eLookupTypes.eTextFile, eLookupTypes.eCSVList}

                End If

            End If

        End Get
    End Property

    ''' <summary>
    ''' This must return its labels in the same order and count as GetLookupTypeIDs, because the
    ''' select pairs them by position.
    ''' </summary>
    Private ReadOnly Property GetLookupTypeDescs() As Object


        Get
            If IsPassThrougParam Then
                If Parent IsNot Nothing Then
                    Dim parentCon As CXLentContainer

                    parentCon = XCast.CastXContainer(Parent)

                    With parentCon
                        If .IsStoredProc Then
                            Return New Object() {GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_CODE_DESC_PAIR", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_TEXT_FILE", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_COMMA_LIST", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_MULTI_SELECT", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_MULTI_SELECT_CODE_DESC_PAIR", Nothing)}
                        Else
                            If Not IsSimplyAccounting() Then
                                Return New Object() {GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_CODE_DESC_PAIR", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_TEXT_FILE", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_COMMA_LIST", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_MULTI_SELECT", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_MULTI_SELECT_CODE_DESC_PAIR", Nothing)}
                            Else
                                Return New Object() {GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_CODE_DESC_PAIR", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_TEXT_FILE", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_COMMA_LIST", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_MULTI_SELECT", Nothing)}
                            End If
                        End If

                    End With

                Else
                    Return New Object() {GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_CODE_DESC_PAIR", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_TEXT_FILE", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_COMMA_LIST", Nothing)}
                End If


            Else
                If IsBaseField Then
                    GetLookupTypeDescs = New Object() {GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_DIRECT_CONTAINER", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_CUST_SQL_STATEMENT", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_CUST_SQL_STATEMENT_CODE_PAIR_DESC", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_ASSUMED_FROM_BASE_TABLE", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_TEXT_FILE", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_COMMA_LIST", Nothing)}
                Else
                    GetLookupTypeDescs = New Object() {GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_DIRECT_CONTAINER", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_SQL_DEFINED_CODE_DESC_PAIR", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_TEXT_FILE", Nothing), GLOB.AXLentAdmin.GetLabel("OBJ_LOOKUP_COMMA_LIST", Nothing)}

                End If


            End If
        End Get
    End Property
    Public Enum eLookupTypes
        eDirectContainer = 1
        eSQLLookup = 2
        eDerivedBaseTable = 3
        eTextFile = 4
        eSQLLookupPair = 5
        eCSVList = 6
        eSQLLookupMultiselect = 7
        eSQLLookupPairMultiselect = 8
    End Enum

    Public Enum eExprLookupDisplayType
        eSimple = eLookupTypes.eDirectContainer
    End Enum

    ''' <summary>The measure functions a new cube measure is made with.</summary>
    Public Enum eAggregationTypes
        eSumMeasure = CXLentRptEntity.eAggregators.eSum
        eMinMeasure = CXLentRptEntity.eAggregators.eMin
        eMaxMeasure = CXLentRptEntity.eAggregators.eMax
        eCountMeasure = CXLentRptEntity.eAggregators.eCount
    End Enum

    ''' <summary>
    ''' is_raw_field values of the default column and parameter expressions the report-entity
    ''' trigger adds, after the expression types (modIxsaNixExpr.eExpressionTypes).
    ''' </summary>
    Public Enum eIsRawField
        eDefaultCols = 4
        eDefaultPars = 5
    End Enum


    Public ReadOnly Property LookupType() As CXLentExpr.eLookupTypes

        Get
            'CANNOT RECOGNIZE SQL EXPRESSIONS, SO WE DON'T DO THESE CHECKS YET.

            '== This function is called by GetLookupList, when the second argument
            '== is omitted. It is responsible for evaluating the lookup source
            '== Expression and providing the SQL / or CSVList that is to be
            '== Used to invoke would be lookups.
            '== See the function GetLookupList for more information.

            Dim blnCasualLookups As Boolean


            blnCasualLookups = FeatureSupported(eFeature.CasualLookups)


            ' Without the casual-lookup feature the stored lookup type is ignored and every
            ' expression behaves as a direct-container lookup. A null type does the same.
            If blnCasualLookups Then
                '== Lookups are enabled
                LookupType = MapNull(RawData.Fields.Item("lookup_type").Value, eLookupTypes.eDirectContainer)

            Else
                LookupType = eLookupTypes.eDirectContainer

            End If

        End Get
    End Property


    Public ReadOnly Property LookupSQLBaseTable(Optional ByVal ConTypID As Integer = -1) As Object

        Get
            '== This function is used by GetLookup data when
            '== used in conjunction with a lookup that is direct to
            '== a container's field, when the container is not in
            '== use (i.e. we cannot determin UID or BaseTable).  See
            '== GetLookupList (Build Lookup Query), and
            '== GetLookupData for more information.


            Dim strTemp As String
            Dim strTable As String
            Dim strDBOwner As String
            Dim vaArray As Object
            strTemp = Trim$(MapNull(GetSQLCESafeValue(RawData, "source"), ""))
            ' This is a string comparison, so any non-empty trimmed source passes and an empty or
            ' null source leaves the property unset.
            If strTemp > "" Then
                ' Split on the dot. The first part is used as the table and the last part as the
                ' column. For example, "customers.city" gives "SELECT DISTINCT customers.city FROM
                ' customers ORDER BY customers.city". With no dot, both parts are the same
                ' element.
                vaArray = Split(strTemp, ".")

                'If applcaiton is linked to an MS SQL Server Database
                'Determin if we have user options that could be prepended
                'to the lookup SQL.
                Dim blnSupportsDistinct As Boolean
                Dim lngConTypID As Integer
                ' A value of -1 takes the connection type from three levels up the tree
                ' (expression, container, connection, connection type). That ID picks the driver
                ' entry, e.g. 4 looks up "CT4".
                If ConTypID = -1 Then

                    lngConTypID = Parent.Parent.Parent.ID

                Else
                    lngConTypID = ConTypID

                End If

                ' DISTINCT is only emitted when the driver entry for this connection type reports
                ' support for it.
                blnSupportsDistinct = GSesh.Item("ConTypDriverSupport")("CT" & lngConTypID).Distinct


                If IsArray(vaArray) Then
                    strDBOwner = vaArray(LBound(vaArray))
                    strTable = vaArray(UBound(vaArray))
                    LookupSQLBaseTable = "SELECT " & IIf(blnSupportsDistinct, "DISTINCT ", "") & strDBOwner & "." & strTable & " FROM " & strDBOwner & " ORDER BY " & strDBOwner & "." & strTable
                End If
            End If



        End Get
    End Property
#End Region


    Public WriteOnly Property ThisID() As Integer
        Set(ByVal value As Integer)
            mlngThisExprID = value
        End Set
    End Property

    Public Property IgnoreLockedStatus() As Boolean
        Get
            IgnoreLockedStatus = mblnIgnoreLockedStatus
        End Get
        Set(ByVal value As Boolean)
            mblnIgnoreLockedStatus = value
        End Set
    End Property

    Public ReadOnly Property CanDropDown() As Boolean
        Get
            ' A null use_dropdown value allows lookups.
            CanDropDown = MapNull(RawData.Fields.Item("use_dropdown").Value, True)
        End Get
    End Property


    Public ReadOnly Property IsNumeric_Renamed() As Boolean
        Get
            ' A null adType is looked up as -1.
            IsNumeric_Renamed = IsIn(TreatAsNumerics(), _
                        MapNull(RawData.Fields.Item("adType").Value, -1))
        End Get
    End Property
#Region "Recordset navigation associates"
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
    End Sub
#End Region
#Region "Data Access Associates"
    '== NOTES: These functions and subs are required instead of normal
    '== data access, because we need to abstract these operations to
    '== deal with casting the data object when required.  This allows
    '== us to append CUSTOM fields to the DATA object.
    Public Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        Dim strSQL As String
        ' The tree level is one more than the parent's level, or 0 with no parent.
        If Not moParent Is Nothing Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If

        '== refreshes the entire data tree
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        strSQL = "SELECT ex.* " & vbNewLine & _
                "FROM expression ex " & vbNewLine
        ' A value of -1 for either ID leaves that condition out. Container 12 and expression 5
        ' give "WHERE container_id = 12 AND ex.ID = 5".
        If mlngContainerID <> -1 Then
            strSQL = strSQL & "WHERE container_id = " & mlngContainerID & vbNewLine
        End If
        If mlngThisExprID <> -1 Then
            strSQL = strSQL & IIf(mlngContainerID <> -1, " AND ", " WHERE ") & "ex.ID = " & mlngThisExprID & vbNewLine
        End If
        strSQL = strSQL & "ORDER BY name;"

        If Not GSesh.Item("SQLCESVD") Then
            rstData = GData.GetUpdateableRecordset(strSQL, "")
        Else
            rstData = GData.GetUpdateableRecordset(strSQL, "expression")
        End If
        '== engineers the filter if we are in a container,
        '== MUST PLACE WHERE CLAUSE BEFORE THIS CAN BE DONE
        '== OTHERWISE OLE DB WILL THROW AN UNKNOWN EXCEPTION
        If Not moParent Is Nothing Then
            rstData.Filter = " container_id = " & moParent.ID
        End If
    End Sub
    Public Sub CreateNew(ByRef Name As String, ByRef ContainerID As Integer, _
        ByRef Source As String, ByRef UseDisplay As Short, ByRef UseFilter As Short, _
        ByRef UseGroup As Short, ByRef UseSort As Short, ByRef UseAggregate As Short, _
        ByRef UseDropdown As Short, ByRef TType As Short, ByRef InputMask As String)
        'WARNING - ADDITION BRICKED BY GROUP DIAGRAMATTER
        Dim strSQL As String

        ' The column names and values are matched by position. String values have their quotes
        ' doubled, so O'Brien is stored as 'O''Brien'.
        strSQL = GData.GetInsertSQL("expression", New Object() {"name", "container_id", "source", "use_display", "use_filter", "use_group", "use_sort", "use_aggregate", "use_dropdown", "adType", "input_mask"}, New Object() {"'" & Replace(Name, "'", "''") & "'", ContainerID, "'" & Replace(Source, "'", "''") & "'", UseDisplay, UseFilter, UseGroup, UseSort, UseAggregate, UseDropdown, TType, "'" & Replace(InputMask, "'", "''") & "'"})
        GData.ExecTransaction(strSQL)
        '== repopulate the object property
        Refresh()
    End Sub
    Public Sub UpdateExisting(ByRef ID As Integer, ByRef Name As String, ByRef ContainerID As Integer, ByRef Source As String, ByRef UseDisplay As Short, ByRef UseFilter As Short, ByRef UseGroup As Short, ByRef UseSort As Short, ByRef UseAggregate As Short, ByRef UseDropdown As Short, ByRef TType As Short, ByRef InputMask As String)
        '== This function updates STATIC properties only.
        '== it does not alter any other data (i.e. view
        '== properties, link properties. These are handled
        '== by CONTAINERS collection object, that created
        '== the object.
        Dim strSQL As String
        strSQL = GData.GetUpdateSQL("expression", New Object() {"name", "container_id", "source", "use_display", "use_filter", "use_group", "use_sort", "use_aggregate", "use_dropdown", "adType", "input_mask"}, New Object() {"'" & Replace(Name, "'", "''") & "'", ContainerID, "'" & Replace(Source, "'", "''") & "'", UseDisplay, UseFilter, UseGroup, UseSort, UseAggregate, UseDropdown, TType, "'" & Replace(InputMask, "'", "''") & "'"})
        ' The ID is written as a quoted literal, e.g. WHERE id = '42'.
        strSQL = strSQL & "WHERE id = '" & ID & "'" & vbNewLine
        GData.ExecTransaction(strSQL)
        '== Rebuilds the entire record set; this way
        '== the user has on the fly control not only over all expressions
        '== but all containers that are apart of the workspace.
        Refresh()
    End Sub
    Public Sub DeleteExisting(ByRef Name As String)
        '== This cannot be called from the datacontrol
        '== active DataGrid, because it deletes recursively.
        '== This function deletes only based on the Record name field.
        Dim strSQL As String
        strSQL = GData.GetDeleteSQL("expression")
        ' Deletion is by name only, so every expression row with this name is removed whatever its
        ' container.
        strSQL = strSQL & "WHERE name = '" & Replace(Name, "'", "''") & "'" & vbNewLine
        GData.ExecTransaction(strSQL)
        '== Rebuilds the entire record set; this way
        '== the user has on the fly control not only over
        '== expressions but all containers
        '== that are apart of the workspace.
        Refresh()
    End Sub


#End Region
#Region "Data Manipulation Associates"
    Public Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        '== This is a strict seek, which means functions that use
        '== it, must either deal with the child depth level, or the need for
        '== a record stamped by instance (as we might have child records with
        '== the same ID field but at a different level in the tree.)

        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        If Not (NoData) Then
            SeekRecordsetByFieldValue(rstData, "ID", ID)
            ' Returns False when the recordset is empty or no row has that ID.
            SSeek = Not rstData.EOF
        End If

    End Function

    '== This function performs a 'non standard' function.
    '== It takes no arguments, but behind the scenes it adds the MethodCallList items
    '== to the contextual menu and when selected, the click event calls
    '== this function with the method arguemnt indicating which KEY was
    '== clicked on.

    Public Sub ExecMethod(ByVal Name As Object) Implements PLLIB.ICustomMethods.ExecMethod

        ' The keys here must match the entries produced by MethodCallList.
        Select Case Name
            Case "Sample"
                Dim conCon As CXLentContainer

                conCon = XCast.CastXContainer(Parent)
                SampleData(conCon.QueryGovernorLimit, GSesh.Item("SampleLimit"))

            Case "TestLookup"
                TestLookup()
            Case Else
                Err.Raise(vbObjectError, "PLexpression.ExecMethod", "Unsupported Custom Method " & Name & ".")
        End Select
    End Sub
    Public Sub Delete() Implements PLLIB.IDeletable.Delete
        ' An expression counted in report_entity cannot be deleted. The usage check runs before
        ' the locked-container check.
        If IsExpressionUsed() Then
            GLOB.AXLentAdmin.Errors.Item("EXPRESSION_IN_USE").RaiseMe()
            Exit Sub
        End If
        Dim objParent As CXLentContainer = XCast.CastXContainer(Parent)
        'only some containers are editable (i.e. return true for 'canviewchildren')
        'expressions are linked inside these containers,
        'so to modify we check the properties of the parent container.
        If objParent.CanViewChildren Or mblnIgnoreLockedStatus = True Then
            DeleteIBrowsableAndChildren(Me, Nothing)
        Else
            'protected data, that cannot be deleted or modified.
            GLOB.AXLentAdmin.Errors.Item("EXPRESSIONS_PROTECTED_MODIFY").RaiseMe()
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. The blank-name check runs first, then the lookup fields in Fields are
    ''' adjusted, and only then is the record written. Every adjustment compares the type still
    ''' stored in RawData with the new value from the edit form.
    ''' </summary>
    Public Sub Update(ByVal Fields As Microsoft.VisualBasic.Collection) Implements PLLIB.IEditable.Update
        AssertDisallowBlankFields(Fields, "name")
        If FeatureSupported(eFeature.CasualLookups) Then
            Dim currLookupType As CXLentExpr.eLookupTypes
            Dim newLookuptype As CXLentExpr.eLookupTypes
            Dim currFieldType As modIxsaNixExpr.eExpressionTypes
            Dim newFieldType As modIxsaNixExpr.eExpressionTypes
            currLookupType = LookupType()
            newLookuptype = GetEditPropertyValueOrDefault(Fields, "lookup_type", CXLentExpr.eLookupTypes.eDirectContainer)
            currFieldType = ExprTypeID
            newFieldType = GetEditPropertyValueOrDefault(Fields, "is_raw_field", modIxsaNixExpr.eExpressionTypes.eRawField)
            'raw field if changed from sql expr to another expr type 
            'then lookup type should be set to a direct container
            If currFieldType = modIxsaNixExpr.eExpressionTypes.eRawField And newFieldType = modIxsaNixExpr.eExpressionTypes.eSQLExpr Then
                'CHANGES MADE IN THE EDIT FIELDS OVERDO THE LOOKUP 
                If newLookuptype = eLookupTypes.eDerivedBaseTable Then
                    Fields.Item("lookup_type").Value = eLookupTypes.eSQLLookup
                    newLookuptype = eLookupTypes.eSQLLookup
                End If
            End If
            'FIXES FOR WHEN LOOKUPTYPE IS SET TO SQL LOOKUP THEN
            'IF THE CONTAINER IS A RAW DATA OR THE SOURCE IS DYNAMIC
            'THEN LOOKUP DOM SHOULD BE SET TO EMPTY.
            If newLookuptype = eLookupTypes.eSQLLookup And _
                (currLookupType = eLookupTypes.eDerivedBaseTable _
                Or currLookupType = eLookupTypes.eDirectContainer) Then
                If MapNull(RawData.Fields.Item("Lookup").Value, "") = "" Then
                    Fields.Add(FieldFactory("lookup", "Lookup SQL", _
                        3, 255, enumEditMethod.eemTextCtl, False, , , ""), "lookup")
                    Fields.Item("lookup").Value = LookupSQLBaseTable
                End If
            End If
            ' A text-file lookup stores a file path in "lookup", so entering that type clears any
            ' SQL left over from the previous lookup type.
            If newLookuptype = eLookupTypes.eTextFile And currLookupType <> eLookupTypes.eTextFile Then
                If Not IsInEditsCollection(Fields, "lookup") Then
                    Fields.Add(FieldFactory("lookup", "Lookup SQL", _
                        3, 255, enumEditMethod.eemTextCtl, False, , , ""), "lookup")
                End If
                Fields.Item("lookup").Value = ""
            End If
            ' Leaving a text-file lookup replaces the stored path with the generated base-table
            ' SELECT. This assumes the edit form already carries a "lookup" field.
            If newLookuptype <> eLookupTypes.eTextFile And currLookupType = eLookupTypes.eTextFile Then
                Fields.Item("lookup").Value = LookupSQLBaseTable
            End If
        End If
        msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)
    End Sub

    Public Sub IsInFilter(ByVal FilterField As String, ByVal AllowedValues As Object)
        Dim strFilter As String
        Dim lngIdx As Integer

        ' Each allowed value becomes a quoted equality joined by OR, e.g. "name = 'a' OR name =
        ' 'b'". A non-array argument leaves the filter unchanged.
        If IsArray(AllowedValues) Then
            For lngIdx = LBound(AllowedValues) To UBound(AllowedValues)
                strFilter = strFilter & FilterField & " = '" & Replace(AllowedValues(lngIdx), "'", "''") & "'"
                If UBound(AllowedValues) <> lngIdx Then
                    strFilter = strFilter & " OR "
                End If
            Next lngIdx
            ' ADO reports an unset filter as the number adFilterNone and a set filter as a string.
            ' Only the unset case takes the new filter alone.
            If IsNumeric(rstData.Filter) Then
                If rstData.Filter = ADODB.FilterGroupEnum.adFilterNone Then
                    rstData.Filter = strFilter
                Else
                    rstData.Filter = DistributeFilter(rstData.Filter, FilterField, AllowedValues)
                End If
            Else
                rstData.Filter = DistributeFilter(rstData.Filter, FilterField, AllowedValues)
            End If
        End If
    End Sub
    ''' <summary>
    ''' ADO cannot AND a grouped OR list, so the existing filter is repeated inside each OR group.
    ''' </summary>
    Private Function DistributeFilter(ByVal ExistingFilter As String, ByVal FilterField As String, ByVal AllowedValues As Object) As String
        Dim strResult As String = ""
        Dim lngIdx As Integer
        For lngIdx = LBound(AllowedValues) To UBound(AllowedValues)
            If lngIdx <> LBound(AllowedValues) Then strResult = strResult & " OR "
            strResult = strResult & "(" & ExistingFilter & " AND " & FilterField & " = '" & Replace(AllowedValues(lngIdx), "'", "''") & "')"
        Next lngIdx
        DistributeFilter = strResult
    End Function
    Public Sub AddToFilter(ByVal NewFilter As String)
        '== This sub is used to support the TreeFilter
        '== feature. It is also public to all descendants.
        If IsNumeric(rstData.Filter) Then
            If rstData.Filter = ADODB.FilterGroupEnum.adFilterNone Then
                rstData.Filter = NewFilter
            Else
                rstData.Filter = rstData.Filter & " AND (" & NewFilter & ")"
            End If
        Else
            rstData.Filter = rstData.Filter & " AND (" & NewFilter & ")"
        End If
    End Sub

    ''' <summary>
    ''' This is paired by position with GetDataTypeArrayIDs. Both hold 38 entries, and adding or
    ''' reordering one requires the same change in the other.
    ''' </summary>
    Public Function GetDataTypeArrayDesc() As Object
        'VB.RECORDSET STRING TYPES
        Dim rgADRSTypes As Object
        rgADRSTypes = New Object() {"Array", "BigInt", "Binary", "Boolean", "BSTR", "Chapter", "Char", "Currency", "Date", "DBDate", "DBTime", "DBTimeStamp", "Decimal", "Double", "Empty", "Error", "FileTime", "GUID", "IDispatch", "Integer", "IUnknown", "LongVarBinary", "Numeric", "PropVariant", "Single", "SmallInt", "TinyInt", "UnsignedBigInt", "UnsignedInt", "UnsignedSmallInt", "UnsignedTinyInt", "UserDefined", "VarBinary", "VarChar", "Variant", "VarNumeric", "VarWChar", "WChar"}


        GetDataTypeArrayDesc = rgADRSTypes
    End Function

    ''' <summary>
    ''' Each ID must sit at the same index as its name in GetDataTypeArrayDesc.
    ''' </summary>
    Public Function GetDataTypeArrayIDs() As Object
        'ADO DATATYPEENUM VALUES.
        Dim rgADRSTypeIDs As Object
        rgADRSTypeIDs = New Object() {ADODB.DataTypeEnum.adArray, ADODB.DataTypeEnum.adBigInt, ADODB.DataTypeEnum.adBinary, ADODB.DataTypeEnum.adBoolean, ADODB.DataTypeEnum.adBSTR, ADODB.DataTypeEnum.adChapter, ADODB.DataTypeEnum.adChar, ADODB.DataTypeEnum.adCurrency, ADODB.DataTypeEnum.adDate, ADODB.DataTypeEnum.adDBDate, ADODB.DataTypeEnum.adDBTime, ADODB.DataTypeEnum.adDBTimeStamp, ADODB.DataTypeEnum.adDecimal, ADODB.DataTypeEnum.adDouble, ADODB.DataTypeEnum.adEmpty, ADODB.DataTypeEnum.adError, ADODB.DataTypeEnum.adFileTime, ADODB.DataTypeEnum.adGUID, ADODB.DataTypeEnum.adIDispatch, ADODB.DataTypeEnum.adInteger, ADODB.DataTypeEnum.adIUnknown, ADODB.DataTypeEnum.adLongVarBinary, ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adPropVariant, ADODB.DataTypeEnum.adSingle, ADODB.DataTypeEnum.adSmallInt, ADODB.DataTypeEnum.adTinyInt, ADODB.DataTypeEnum.adUnsignedBigInt, ADODB.DataTypeEnum.adUnsignedInt, ADODB.DataTypeEnum.adUnsignedSmallInt, ADODB.DataTypeEnum.adUnsignedTinyInt, ADODB.DataTypeEnum.adUserDefined, ADODB.DataTypeEnum.adVarBinary, ADODB.DataTypeEnum.adVarChar, ADODB.DataTypeEnum.adVariant, ADODB.DataTypeEnum.adVarNumeric, ADODB.DataTypeEnum.adVarWChar, ADODB.DataTypeEnum.adWChar}

        GetDataTypeArrayIDs = rgADRSTypeIDs
    End Function

#End Region
#Region "Parser Associates"
    '== NOTES:
    '== Parse returns this objects source as a SQL
    '== string. The SQL expression assumes it may need to
    '== load joins to FK_ references.
    Public Function Parse() As String Implements PLLIB.IParseable.Parse
        '== Parse returns this objects source as a SQL
        '== string. The SQL expression assumes it may need to
        '== load joins to FK_ references.
        Dim strExpression As String
        Dim strSource As String
        Dim strConstr As String
        Dim strSQL As String
        Dim objExec As CXLentExec
        Dim varSys As Object
        Dim cursorType As ADODB.CursorLocationEnum
        Dim varPlan As CSQLPlanner

        ' Excel expressions are wrapped as a quoted literal, so source A1+B1 becomes '=A1+B1' and
        ' the database sees a string rather than a column expression.
        strExpression = IIf(RawData.Fields.Item("is_raw_field").Value = modIxsaNixExpr.eExpressionTypes.eExcelExpr, "'=", "") & _
            GetSQLCESafeValue(RawData, "source") & _
            IIf(RawData.Fields.Item("is_raw_field").Value = modIxsaNixExpr.eExpressionTypes.eExcelExpr, "'", "")
        ' Parse returns an empty string when the expression is valid and a message otherwise.
        ' Pass-through codes are only checked for their @ delimiters and against the reserved
        ' system variable names. They are not run against the database.
        If IsPassThrougParam Then
            If Not (Left(strExpression, 1) = "@") Or (Not Right(strExpression, 1) = "@") Then
                Parse = "Pass Through Variable Expressions must begin and end with an @ symbol."
            Else
                'system variable like @LYEAR@ and @TODAY@ etc.
                varSys = SubstituteSysVars("", True, False, False, Nothing, Nothing, False)
                varSys = Array2DTo1D(varSys, 2)
                If IsIn(varSys, strExpression) Then
                    Parse = "The Pass Through Variable code specified (" & strExpression & ") is a reserved System Variable. Please use another code fro the Variable."
                End If
            End If
        Else
            XCast.CastXCon(Parent.Parent).CacheAllConnectionVariables(True)
            With XCast.CastXContainer(Parent)
                strSource = .SourceExpr(-1)
                If .UseSQLPlannerForExec Then varPlan = .MySQLPlannerWorker
            End With
            ' System variables are substituted twice, around the pass-through substitution. The
            ' second pass catches system variables that only appear once pass-through values have
            ' been inserted.
            strSource = SubstituteSysVars(strSource, False, False, False, Nothing, Nothing, False)
            strSource = SubstituteUserSelectPassThroughVars(strSource, Parent.ID, GetContainerSysVarList(Parent.ID, False))
            strSource = SubstituteSysVars(strSource, False, False, False, Nothing, Nothing, False)

            ' Stored procedures and SQL queries cannot take a wrapped column list, so their source
            ' is executed as it is.
            If XCast.CastXContainer(Parent).IsStoredProc Or XCast.CastXContainer(Parent).IsSQLQuery Then
                strSQL = strSource
            Else
                ' The appended 1 = 0 returns no rows, so the database only checks that the
                ' expression is valid against the source. For example, source "orders WHERE region
                ' = 1" with expression amt gives "SELECT amt FROM orders WHERE region = 1 AND 1 =
                ' 0".
                strSQL = "SELECT " & strExpression & " FROM " & strSource & " " & _
                    IIf(DoesContainWhereClause(strSource), "AND", "WHERE") & " 1 = 0"
            End If
            strSQL = SubstituteUserSelectPassThroughVars(strSQL, -1, Nothing)

            With XCast.CastXCon(Parent.Parent)
                strConstr = .ConnectionString
                cursorType = .UseCursorTypeOnDataQueries()
            End With

            objExec = New CXLentExec
            With XCast.CastXCon(Parent.Parent)
                objExec.UsingPastelAutoConnectionSystem = .IsPVSAutoConnect
                If .RequiresIsolationLevelToBeSet() Then
                    objExec.IsolationLevel = .RequestedIsolationLevel()
                End If
            End With

            If varPlan IsNot Nothing Then
                objExec.SQLPlannerObject = varPlan
            End If
            objExec.SQLPlannerObject = varPlan

            If Not Parent Is Nothing Then
                ' The container's on-connect script runs before the validation query so the
                ' session is set up the same way as for real queries.
                If XCast.CastXContainer(Parent).OnConnectScript > "" Then
                    XCast.CastXContainer(Parent).ExecuteOnConnectScript("")
                End If
            End If

            objExec.Exec(strConstr, strSQL, False, 0, -1, Nothing, False, False, _
                GSesh.Item("DisableSQLParse"), cursorType, ADODB.CursorTypeEnum.adOpenStatic)
            '== This allows the editor form to determine if a record actually
            '== matches the rendered SQL, before updating the record.
            If objExec.ErrorsOccurred Then
                Parse = objExec.LastError
                If GLOB.IsPVSDBConnectionError(objExec.LastErrorNum) Then
                    GLOB.AXLentAdmin.Errors.Item("NO_PERVASIVE_DATABASE_NAME").RaiseMe()
                ElseIf GLOB.IsMissingDateDimError(objExec.LastErrorNum) Then
                    GLOB.AXLentAdmin.Errors.Item("ALC_DATE_DIM_TABLE_DOES_NOT_EXIST").RaiseMe(New Object() {"ixmerix_tbl_date_dimension"})
                ElseIf GLOB.IsMissingDateDimErrorII(objExec.LastErrorNum) Then
                    GLOB.AXLentAdmin.Errors.Item("ALC_DATE_DIM_TABLE_II_DOES_NOT_EXIST").RaiseMe(New Object() {"ixmerix_date_dim"})
                End If
            Else
                Parse = ""
            End If

            objExec = Nothing
        End If
    End Function

    Private Function IsExpressionUsed() As Boolean
        Dim strSQL As String
        Dim lngUsage As Long
        ' Counts report_entity rows that point at this ID, excluding two entity types. Any count
        ' above zero means the expression is in use.
        strSQL = "SELECT COUNT(id) FROM report_entity WHERE entity_id = " & ID & " AND report_entity_type_id <> " & 1 & " AND report_entity_type_id <> " & 9
        lngUsage = GData.GetDataValue(strSQL)
        Return lngUsage > 0

    End Function
#End Region

    Public Sub SampleData(ByVal QueryGovernorLimit As Integer, ByVal SampleSize As Integer)
        Dim rstTemp As ADODB.Recordset

        '== Switches the connection FullSchema coll.
        '== If we are called being one another object requires
        '== the pervasive connection, we are asked to change
        '== it before we fill the parent coll.
        '== NOTES: Switch up by one from this objects perspective.
        If Not Parent Is Nothing Then
            If Not Parent.Parent Is Nothing Then
                If XCast.CastXCon(Parent.Parent).OnConnectScript > "" Then
                    XCast.CastXCon(Parent.Parent).ExecuteOnConnectScript()
                End If
            End If
        End If

        If Not Parent Is Nothing Then
            If XCast.CastXContainer(Parent).OnConnectScript > "" Then
                XCast.CastXContainer(Parent).ExecuteOnConnectScript("")
            End If
        End If
        rstTemp = CType(GetSample(QueryGovernorLimit, SampleSize, ""), ADODB.Recordset)
        If Not rstTemp Is Nothing Then
            ' Stored procedures and SQL queries also pass the expression source to the sample
            ' display.
            If XCast.CastXContainer(Parent).IsStoredProc Or XCast.CastXContainer(Parent).IsSQLQuery Then
                ShowSampleData(rstTemp, Me.Name, SampleSize, True, New Object() {GetSQLCESafeValue(RawData, "source")}, True, -1)
            Else
                ShowSampleData(rstTemp, Me.Name, SampleSize, True, Nothing, True, -1)
            End If
        End If
        If Not rstTemp Is Nothing Then
            If rstTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstTemp.Close()
            End If
        End If
        rstTemp = Nothing
    End Sub
    Public Sub TestLookup()
        ' This local recordset hides the class field of the same name, so testing a lookup never
        ' closes or moves the tree's own recordset.
        Dim rstData As ADODB.Recordset
        rstData = GetLookupData("")

        ' For direct-container lookups GetLookupData shows the sample itself and returns Nothing,
        ' so nothing further is shown here.
        If Not rstData Is Nothing Then
            ShowSampleData(rstData, Me.Name, -1, True, Nothing, True, -1)
            If Not rstData Is Nothing Then
                If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                    rstData.Close()
                End If
            End If
            rstData = Nothing
        End If

    End Sub

    Public Function GetLookupData(Optional ByVal OverrideSource As String = "") As ADODB.Recordset
        Dim strLookupSrc As String
        Dim varPlan As CSQLPlanner
        Dim strConstr As String
        Dim cursorType As ADODB.CursorLocationEnum
        '== Is called when we need a lookup recordset with real e data
        '== this is typically done, for example, by a value list to
        '== return the recordset which is assigned to the value list
        '== to generate the list.
        Select Case Me.LookupType
            ' A direct-container lookup shows a sample of the field using the lookup timeout and
            ' lookup row limit, then returns Nothing instead of a recordset.
            Case eLookupTypes.eDirectContainer
                'LIMIT TO SAMPLE SIZE 
                SampleData(GSesh.Item("SQLLookupTimeout"), GSesh.Item("LookupLimit"))
                Exit Function
            Case eLookupTypes.eSQLLookup
                strLookupSrc = MapNull(RawData.Fields.Item("lookup").Value, "")

            Case eLookupTypes.eSQLLookupPair
                strLookupSrc = MapNull(RawData.Fields.Item("lookup").Value, "")
                'Like familiy not fully implemented yet.
            Case eLookupTypes.eSQLLookupMultiselect
                strLookupSrc = MapNull(RawData.Fields.Item("lookup").Value, "")
            Case eLookupTypes.eSQLLookupPairMultiselect
                strLookupSrc = MapNull(RawData.Fields.Item("lookup").Value, "")

            Case eLookupTypes.eDerivedBaseTable
                strLookupSrc = LookupSQLBaseTable

            Case eLookupTypes.eTextFile
                strLookupSrc = MapNull(RawData.Fields.Item("lookup").Value, "")
            Case eLookupTypes.eCSVList
                strLookupSrc = MapNull(RawData.Fields.Item("lookup").Value, "")
        End Select
        ' A non-empty override replaces the lookup source for every lookup type, including file
        ' paths and comma lists.
        If OverrideSource > "" Then
            strLookupSrc = OverrideSource
        End If

        ' File and comma-list lookups are turned into a one-column "name" recordset and cloned, so
        ' the caller gets a recordset detached from the temporary browsable object.
        If Me.LookupType = eLookupTypes.eTextFile Then

            GetLookupData = ArrayToIBrowsable(GetLookupFromFile(strLookupSrc), New Object() {"name"}).RawData.Clone(ADOR.LockTypeEnum.adLockUnspecified)
        ElseIf Me.LookupType = eLookupTypes.eCSVList Then


            GetLookupData = ArrayToIBrowsable(GetLookupFromCSVList(strLookupSrc), New Object() {"name"}).RawData.Clone(ADOR.LockTypeEnum.adLockUnspecified)
        Else

            With XCast.CastXContainer(Parent)
                If .UseSQLPlannerForExec Then varPlan = .MySQLPlannerWorker
            End With

            With XCast.CastXCon(Parent.Parent)
                'A connection can invoke its own PervasiveAutoConnection
                'script if any object uses the property (IsPervasiveAutoConnect) which
                'is specified on the connection.  One object is a report
                'and the other is a link objct to a stored proc or sql query
                'or link query.
                .CacheAllConnectionVariables(True)

                strConstr = .ConnectionString
                cursorType = .UseCursorTypeOnDataQueries()
            End With
            ' System variables are replaced before pass-through variables. The SQL hook then runs
            ' only under BICore and never for Simply Accounting.
            strLookupSrc = SubstituteSysVars(strLookupSrc, False, False, False, Nothing, Nothing, False)
            strLookupSrc = SubstituteUserSelectPassThroughVars(strLookupSrc, -1, Nothing)
            If Not IsSimplyAccounting() Then
                If IsBICore() Then
                    If gblnTracing Then TraceLogMsg("GIntegrator.EventHandling.ParseContainerSQL strSQL", "CALL ROUTINE")
                    GIntegrator.EventHandling.ParseContainerSQL(strLookupSrc)
                End If
            End If
            GetLookupData = goIxsaNixFactory.GetLookupData(strConstr, strLookupSrc, GSesh.Item("LookupLimit"), _
                GSesh.Item("SQLLookupTimeout"), True, XCast.CastXCon(Parent.Parent).IsPVSAutoConnect, cursorType, varPlan)
            varPlan = Nothing
        End If

    End Function

    Public Function GetSample(ByVal QueryGovernorLimit As Integer, ByVal SampleSize As Integer, Optional ByVal OverRideSourceString As String = "") As Object
        Dim strSource As String
        Dim varPlan As CSQLPlanner
        Dim strOverRide As String
        Dim cursorType As ADODB.CursorLocationEnum
        Dim strConstring As String
        Dim lngTransIso As Integer

        With XCast.CastXContainer(Parent)
            strSource = .SourceExpr(-1)
            If .UseSQLPlannerForExec Then varPlan = .MySQLPlannerWorker
        End With
        ' An override replaces the expression source only. The container source still comes from
        ' SourceExpr.
        If OverRideSourceString > "" Then
            strOverRide = OverRideSourceString
        Else
            strOverRide = MapNull(GetSQLCESafeValue(RawData, "source"), "")
        End If

        XCast.CastXCon(Parent.Parent).CacheAllConnectionVariables(True)
        strSource = SubstituteSysVars(strSource, False, False, False, Nothing, Nothing, False)
        strSource = SubstituteUserSelectPassThroughVars(strSource, Parent.ID, GetContainerSysVarList(Parent.ID, False))
        strOverRide = SubstituteSysVars(strOverRide, False, False, False, Nothing, Nothing, False)
        strOverRide = SubstituteUserSelectPassThroughVars(strOverRide, Parent.ID, GetContainerSysVarList(Parent.ID, False))

        With XCast.CastXCon(Parent.Parent)
            strConstring = .ConnectionString
            cursorType = .UseCursorTypeOnDataQueries()
            ' When the connection does not ask for an isolation level, the driver-default constant
            ' is passed instead.
            If .RequiresIsolationLevelToBeSet() Then
                lngTransIso = .RequestedIsolationLevel()
            Else
                lngTransIso = CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL
            End If
        End With
        If Not IsSimplyAccounting() Then
            If IsBICore() Then
                If gblnTracing Then TraceLogMsg("GIntegrator.EventHandling.ParseContainerSQL strSQL", "CALL ROUTINE")
                GIntegrator.EventHandling.ParseContainerSQL(strSource)
            End If
        End If

        GetSample = GetDataSample(strConstring, strSource, strOverRide, SampleSize, XCast.CastXContainer(Parent).IsStoredProc, QueryGovernorLimit, XCast.CastXCon(Parent.Parent).IsPVSAutoConnect, XCast.CastXContainer(Parent).IsSQLQuery, GSesh.Item("DisableSQLParse"), cursorType, varPlan, -1, lngTransIso)

    End Function

    Private Function SupportSampleData() As Boolean
        Dim varTemp As Object
        ' Stored procedures support samples only for raw fields. Other containers also allow SQL
        ' expressions, and Excel and pass-through types never get samples.
        If XCast.CastXContainer(Parent).IsStoredProc Then
            varTemp = New Object() {modIxsaNixExpr.eExpressionTypes.eRawField}
            SupportSampleData = IsIn(varTemp, Math.Abs(MapNull(RawData.Fields.Item("is_raw_field").Value, modIxsaNixExpr.eExpressionTypes.eRawField)))
        Else
            varTemp = New Object() {modIxsaNixExpr.eExpressionTypes.eRawField, modIxsaNixExpr.eExpressionTypes.eSQLExpr}
            SupportSampleData = IsIn(varTemp, Math.Abs(MapNull(RawData.Fields.Item("is_raw_field").Value, modIxsaNixExpr.eExpressionTypes.eRawField)))
        End If
    End Function
    Public Function SupportLookups() As Boolean
        Dim varTemp As Object
        ' Every type except Excel expressions supports lookups. A null type counts as a raw field.
        varTemp = New Object() {modIxsaNixExpr.eExpressionTypes.eRawField, modIxsaNixExpr.eExpressionTypes.eSQLExpr, modIxsaNixExpr.eExpressionTypes.ePassThroughParam}
        SupportLookups = IsIn(varTemp, Math.Abs(MapNull(RawData.Fields.Item("is_raw_field").Value, modIxsaNixExpr.eExpressionTypes.eRawField)))

    End Function

End Class
