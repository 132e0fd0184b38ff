#Region " IMPORTS "

Imports PLLIB

Imports BICore.modSharedEvdaviaConstants


#End Region

Friend Class CXLentCon
    Implements PLLIB.IBrowsable
    Implements PLLIB.IEditable
    Implements PLLIB.IDeletable
    Implements PLLIB.IAddChildren
    Implements PLLIB.IDescribable
    Implements PLLIB.IDisplay
    Implements PLLIB.IPasteInto
    Implements PLLIB.IParseable
    Implements PLLIB.ICustomMethods
    Implements PLLIB.IMoveable
    Implements PLLIB.IPermissionCheck


    ''' <summary>
    ''' Encrypt and Decrypt both use this as the cipher key, so a password stored with the ENCRYPT:
    ''' prefix can only be read back while this value stays the same.
    ''' </summary>
    Private Const PSWD_ENCRYPT_KEY As String = "YOUR_PASSWORD_ENCRYPTION_KEY"
    ''' <summary>
    ''' ConnectionString appends this as a trailing Key= pair, and only when IsMYOBConnectionType
    ''' finds its marker in the format column.
    ''' </summary>
    Private Const MYOB_DEVELOPER_KEY As String = "YOUR_MYOB_DEVELOPER_KEY"

    ''' <summary>
    ''' The hex literal is -2 as a signed Integer. It is the sentinel for the driver's own isolation
    ''' level: RequestedIsolationLevel falls back to it, and RequiresIsolationLevelToBeSet returns
    ''' False only for it.
    ''' </summary>
    Private Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = &HFFFFFFFE

    ''' <summary>
    ''' Updatable recordset filled by Refresh. ID, Name, NoData and every column-based property read
    ''' its current record, so it must be refreshed and positioned (SSeek or Move*) before they are
    ''' used.
    ''' </summary>
    Private rstData As ADODB.Recordset
    ''' <summary>
    ''' Connection-type node above this one. Refresh filters rows to its ID and sets Level from it,
    ''' and EditFields, ConnectionString and the add methods read its RawData columns.
    ''' </summary>
    Private moParent As PLLIB.IBrowsable
    ''' <summary>
    ''' Created on first use by Children and reused after that.
    ''' </summary>
    Private moChildren As PLLIB.IBrowsable
    ''' <summary>
    ''' -1 leaves Refresh unrestricted, so it loads all connections; ThisConnection stores a single
    ''' row ID that Refresh adds as a WHERE clause.
    ''' </summary>
    Private mlngConnectionID As Integer
    Private mlngExplorerLevel As Integer
    ''' <summary>
    ''' ConnectionString writes these from what ConStringSubs hands back through its third argument;
    ''' for a multi-catalog picklist, PickListCat holds the selected sources joined with ' &amp; '.
    ''' They hold current values only after ConnectionString has run.
    ''' </summary>
    Public PickListCat As String
    Public PickListServer As String
    Public PickListUID As String



    ''' <summary>
    ''' Sets the no-restriction marker, so a new object loads every connection until ThisConnection
    ''' says otherwise.
    ''' </summary>
    Private Sub Class_Initialize()
        mlngConnectionID = -1
    End Sub


    ''' <summary>
    ''' Calls Class_Initialize explicitly so the -1 default is in place before any Refresh.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    ''' <summary>
    ''' Closes the recordset only if it is still open. On Error Resume Next keeps teardown from
    ''' raising when the ADO object can no longer be used.
    ''' </summary>
    Private Sub Class_Terminate()
        ' UPGRADE_NOTE: Be very careful, setting an object to Nothing can cause problems. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AA8B14-5CC8-47BD-BA4A-5503FC47693A"'
        On Error Resume Next
        If rstData IsNot Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
    End Sub

    ''' <summary>
    ''' Adds a child container to this connection. It needs view and add-container rights, then
    ''' picks a container type: a cube for OLAP-backed types, otherwise one chosen in a prompt. It
    ''' hands off to the matching UserAdd* helper and returns whatever that helper returns; a
    ''' cancelled prompt returns Nothing.
    ''' </summary>
    Public Function UserAdd() As Object Implements PLLIB.IAddChildren.UserAdd
        AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.SAConnectionView, PLLIB.eSecuredActions.SAConnectionAddContainer})
        Dim oRValue As Object, tSchema As CXLentSchema, tBrow As PLLIB.IBrowsable
        Dim ReturnedContainerType As CXLentContainer.eContainerTypes
        ' OlapTypeID is -1 unless the OLAP feature is on and the type has an olap_type_id, so
        ' non-OLAP connections always fall through to the prompt.
        If modCommonExtensions.IsIn(New Object() {CXLentConTyp.eOLAPConType.eLocalCube, CXLentConTyp.eOLAPConType.eOLAPServices}, OlapTypeID()) Then
            ReturnedContainerType = CXLentContainer.eContainerTypes.eCube
        Else
            Dim ContainerTyps() As Integer = modIxsaNixContainer.SupportedContTypeIDs
            Dim ContainerDescs() As String = modIxsaNixContainer.SupportedContTypeDescs
            ' UserSelectOption shows the parallel ID and description arrays and returns the chosen
            ' ID; a return of -1 is treated below as a cancel.
            ReturnedContainerType = modOptionSelector.UserSelectOption(ContainerTyps, ContainerDescs, GLOB.AXLentAdmin.GetLabel("PROMPT_SELECT_CON_TYPE"))
        End If
        'UPGRADE_NOTE: DoEvents was upgraded to System.Windows.Forms.Application.DoEvents. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        System.Windows.Forms.Application.DoEvents()
        ' Leaving here skips the assignment at the end, so the function result stays Nothing.
        If ReturnedContainerType = -1 Then
            Exit Function
        Else
            ' Each branch maps one container type to its helper. A type not listed leaves oRValue
            ' unset, so the result is Nothing.
            If ReturnedContainerType = CXLentContainer.eContainerTypes.eTable Then
                oRValue = UserAddTable()
            ElseIf ReturnedContainerType = CXLentContainer.eContainerTypes.eView Then
                oRValue = UserAddView()
            ElseIf ReturnedContainerType = CXLentContainer.eContainerTypes.eJoin Then
                oRValue = UserAddSQLJoin()
            ElseIf ReturnedContainerType = CXLentContainer.eContainerTypes.eERModel Then
                oRValue = UserAddERModelJoin()
            ElseIf ReturnedContainerType = CXLentContainer.eContainerTypes.eStoredProc Then
                oRValue = UserAddSP()
            ElseIf ReturnedContainerType = CXLentContainer.eContainerTypes.eSQLQuery Then
                oRValue = UserAddSQLQuery()
            ElseIf ReturnedContainerType = CXLentContainer.eContainerTypes.eCube Then
                oRValue = UserAddCube()
            End If
        End If
        UserAdd = oRValue
        Exit Function

    End Function


    ''' <summary>
    ''' Reads straight from the recordset, so Refresh must have run first or rstData is Nothing.
    ''' </summary>
    Public ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            BOF = rstData.BOF
        End Get
    End Property

    ''' <summary>
    ''' Lazily creates one CXLentContainer browser and keeps it for later calls.
    ''' </summary>
    Public ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            If moChildren Is Nothing Then
                moChildren = New CXLentContainer
            End If
            ' Parent is reassigned on every access, so the shared child browser points back at
            ' this node whenever it is handed out.
            moChildren.Parent = Me
            Children = moChildren
        End Get
    End Property



    Public ReadOnly Property DerivedField(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get

    End Property

    ''' <summary>
    ''' Reads the ID column of the current row, so the value follows the cursor. ConnectionString,
    ''' the permission checks and the session keys built from ID all depend on where the cursor is.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property

    ''' <summary>
    ''' Depth in the explorer tree. Refresh sets it to the parent's level plus one, or to 0 when
    ''' there is no parent.
    ''' </summary>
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
            Name = rstData.Fields("Name").Value
        End Get
    End Property

    ''' <summary>
    ''' ADO reports both BOF and EOF only when the recordset has no rows, so this is the emptiness
    ''' test.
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
    ''' Returns the same recordset reference, so moving or filtering it through RawData also moves
    ''' this object's current row.
    ''' </summary>
    Public ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    ''' <summary>
    ''' SmallIcon passes this short key to TryGetIcon to find the tree icon.
    ''' </summary>
    Public ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            TypeKEY = "Con"
        End Get
    End Property

    Public ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            TypeName = "Connection"
        End Get
    End Property

    ''' <summary>
    ''' Internal action names for the toolbar. The conditions and their order must match
    ''' MethodDescList exactly, because the two arrays are read side by side by index, and
    ''' ExecMethod dispatches on these names.
    ''' </summary>
    Public ReadOnly Property MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList
        Get

            Dim items As Object

            ' Import is withheld in the trial and limited licence modes. Under IsBICore it also
            ' needs the integrator to report support for report import.
            If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() And Not IsAllaRixBIAndOnlyReportViewerWithNoConnecorOrRMNGLicensed() Then
                If IsBICore() Then
                    If GIntegrator.FeatureSupport.ImportingReports Then
                        items = AddToArray(items, "Import")
                    End If
                Else
                    items = AddToArray(items, "Import")
                End If

            End If


            ' Reads the parent type's name, so Parent must be set here. The match is a
            ' case-sensitive substring test.
            If InStr(Me.Parent.Name, "Pervasive") > 0 Then
                items = AddToArray(items, "PVSCONNMGR")
            End If

            ' Connection properties are offered when the session asks to show the auto-connect
            ' server, or the product is neither of the two checked editions. They are never
            ' offered for bridged connections or when the session disables the view.
            If GSesh("ShowAutoConnectServer") = True Or Not (IsAllarixBI() Or IsBICore()) Then
                If Not IsIntegratedBridgedConnection() Then
                    If GSesh("DisableViewConnectionProps") = False Then
                        items = AddToArray(items, "ConnectionProperties")
                    End If
                End If
            End If

            ' Direct query needs the master licence level, a run inside the IDE, or the DCS
            ' edition.
            If IsIn(New Object() {eLicenseLevel.eMaster}, GSesh("LicenseLevel")) Or RunningInIDE() Or IsEvdaviaDCS() Then
                items = AddToArray(items, "DirectQuery")
            End If

            ' MyConnectionType queries the database and builds a new type object, so each of these
            ' With blocks costs a lookup.
            If GSesh("IsOLAPOn") Then
                With XCast.CastXConTyp(Me.MyConnectionType)
                    If .IsSQLServerConnTyp Then
                        items = AddToArray(items, "DateDimTool")
                    ElseIf .IsPervasiveConnTyp Then
                        items = AddToArray(items, "DateDimTool")
                    End If
                End With
            End If

            ' Offered only outside BICore, and only for types whose IsSQLServerConnTyp is set.
            If GSesh("IsETLOn") And Not IsBICore() Then
                With XCast.CastXConTyp(Me.MyConnectionType)
                    If .IsSQLServerConnTyp Then
                        items = AddToArray(items, "WarehouseToolBox")
                    End If
                End With
            End If

            If IsAllarixBI() Or IsEvdaviaSTD() Then
                items = AddToArray(items, "PurgeViewsCreatedByMetaDataSet")
            End If


            ' items starts as an unset Object, so when no action qualifies the result is Nothing
            ' rather than an empty array.
            MethodCallList = items

        End Get
    End Property

    ''' <summary>
    ''' Display labels for the toolbar actions, built under the same conditions and in the same
    ''' order as MethodCallList, so index i in both arrays names the same action. A change to one
    ''' list must be mirrored in the other.
    ''' </summary>
    Public ReadOnly Property MethodDescList() As Object Implements PLLIB.ICustomMethods.MethodDescList
        Get

            Dim items As Object

            If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() And Not IsAllaRixBIAndOnlyReportViewerWithNoConnecorOrRMNGLicensed() Then
                If IsBICore() Then
                    If GIntegrator.FeatureSupport.ImportingReports Then
                        items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_IMPORT_REP"))
                    End If
                Else
                    items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_IMPORT_REP"))
                End If

            End If

            If InStr(Me.Parent.Name, "Pervasive") > 0 Then
                items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_PVS_DB_MNGR"))
            End If

            If GSesh("ShowAutoConnectServer") = True Or Not (IsAllarixBI() Or IsBICore()) Then
                If Not IsIntegratedBridgedConnection() Then
                    If GSesh("DisableViewConnectionProps") = False Then
                        items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_CONN_DRV_PROP"))
                    End If
                End If
            End If

            If IsIn(New Object() {eLicenseLevel.eMaster}, GSesh("LicenseLevel")) Or RunningInIDE() Or IsEvdaviaDCS() Then
                items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_QUERY_CON_DIRECT"))
            End If

            If CBool(GSesh("IsOLAPOn")) Then
                With XCast.CastXConTyp(Me.MyConnectionType)
                    If .IsSQLServerConnTyp Then
                        items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_DATE_DIM_TOOL"))
                    ElseIf .IsPervasiveConnTyp Then
                        items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_DATE_DIM_TOOL"))
                    End If
                End With
            End If

            If (GSesh("IsETLOn") And Not IsBICore()) Then
                With XCast.CastXConTyp(Me.MyConnectionType)
                    If .IsSQLServerConnTyp Then
                        items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_WAREHOUSE_TOOLBOX"))

                    End If
                End With
            End If

            If IsAllarixBI() Or IsEvdaviaSTD() Then
                items = AddToArray(items, GLOB.AXLentAdmin.GetLabel("ACT_DROP_VIEWS"))
            End If


            MethodDescList = items

        End Get
    End Property

    ''' <summary>
    ''' Errors are swallowed, so a key with no matching icon yields Nothing instead of raising.
    ''' </summary>
    Public ReadOnly Property ToolbarPic(ByVal Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        Get
            On Error Resume Next
            ToolbarPic = UpgradeHelpers.System_Drawing_Icon.IconToPicture(Key)

        End Get
    End Property

    Public ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        Get

            UsesToolbar = True

        End Get
    End Property

    ''' <summary>
    ''' Text comes from the admin label table under D_CONNECTION.
    ''' </summary>
    Public ReadOnly Property Description() As Object Implements PLLIB.IDescribable.Description
        Get

            Description = GLOB.AXLentAdmin.Labels("D_CONNECTION").Value

        End Get
    End Property

    Public ReadOnly Property Explain() As Object Implements PLLIB.IDescribable.Explain
        Get

            'Do not override Parent!

        End Get
    End Property

    Public ReadOnly Property Help() As Object Implements PLLIB.IDescribable.Help
        Get

            'Do not override Parent!

        End Get
    End Property

    Public ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get

            'Do not override parent!

        End Get
    End Property

    Public ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get

            'Do not override parent!

        End Get
    End Property

    ''' <summary>
    ''' Looks up the icon by the 'Con' TypeKEY.
    ''' </summary>
    Public ReadOnly Property SmallIcon() As Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get

            Return TryGetIcon(TypeKEY)

        End Get
    End Property

    ''' <summary>
    ''' Builds the edit form's field list for the current row. The parent type's alias columns set
    ''' the labels and visibility of server, catalog, user and password. Its select methods choose
    ''' each editor. Auto-connect and consolidation rows become read-only. Without view and edit
    ''' rights an empty Collection is returned.
    ''' </summary>
    Public ReadOnly Property EditFields() As Collection Implements PLLIB.IEditable.EditFields
        Get
            ' Static locals live as long as this instance, so the connection-type IDs and names
            ' are read from the database once and reused on later calls.
            Static ConnectionTypeIDs As Object
            Static ConnectionTypeNames As Object

            Dim Fields As Collection
            Dim DoServer As Boolean, DoCatalog As Boolean, DoUid As Boolean, DoPwd As Boolean, DoParentValues As Boolean
            Dim ServerLabel As String, CatalogLabel As String, UidLabel As String, PwdLabel As String, AutoConnectServerField As PLLIB.Cfield
            ' Feature numbers are passed as given. Each flag gates a group of fields below and has
            ' to match the gate used wherever the same column is read back, for example in
            ' UseTimeWithDates and UseConnectionVariableCaching.
            Dim PVSAutoConnect As Boolean = FeatureSupported(18)
            Dim ConsolidationConnecitons As Boolean = FeatureSupported(42) And SupportConsolidationConnections()
            Dim MyobDriver As Boolean
            Dim AdvisorBridgedConnections As Boolean = BridgedIntegratedConnectionsSupported()
            Dim IsolationLevelSupport As Boolean = FeatureSupported(49) And modFeatureSuport.SupportsIsolationLevels()
            Dim SvrSelectMeth As CXLentConTyp.eConAddFlags
            Dim CatSelectMeth As CXLentConTyp.eConAddFlags
            Dim AutoConnectParentName As String


            ' Both queries sort by name, so the ID and name arrays stay aligned index for index
            ' for the Connection Type drop list.
            If Not IsArray(ConnectionTypeIDs) Then
                ConnectionTypeIDs = GData.GetDataRecordset("SELECT id FROM connection_type ORDER BY name;").GetRows(-1)
                ConnectionTypeIDs = Array2DTo1D(ConnectionTypeIDs)
            End If


            If Not IsArray(ConnectionTypeNames) Then
                ConnectionTypeNames = GData.GetDataRecordset("SELECT name FROM connection_type ORDER BY name;").GetRows(-1)
                ConnectionTypeNames = Array2DTo1D(ConnectionTypeNames)
            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''
            ' LOAD PARENT PROPERTIEES INTO THE FIELDS
            '''''''''''''''''''''''''''''''''''''''''''''''''

            With GLOB.AXLentAdmin
                ' Default captions; the parent's alias columns may replace them below.
                ServerLabel = .GetLabel("OBJ_SERVER")
                CatalogLabel = .GetLabel("OBJ_CATALOG")
                UidLabel = .GetLabel("OBJ_USER_ID")
                PwdLabel = .GetLabel("OBJ_PASSWORD")
            End With


            DoParentValues = True
            If Not (Me.Parent Is Nothing) Then
                With Me.Parent
                    ' Same rule for each credential alias: empty keeps the default label; 'N/A' in
                    ' any case, or a bridged connection, hides the field; any other text becomes
                    ' the label. For example, svr_alias 'Data Folder' relabels the server field as
                    ' 'Data Folder'.
                    If MapNull(.RawData.Fields("svr_alias").Value, "") > "" Then
                        If UCase(.RawData.Fields("svr_alias").Value) = "N/A" Or IsIntegratedBridgedConnection() Then
                            DoServer = True
                        Else
                            ServerLabel = CStr(.RawData.Fields("svr_alias").Value)
                        End If
                    End If
                    If MapNull(.RawData.Fields("cat_alias").Value, "") > "" Then
                        If UCase(.RawData.Fields("cat_alias").Value) = "N/A" Or IsIntegratedBridgedConnection() Then
                            DoCatalog = True
                        Else
                            CatalogLabel = CStr(.RawData.Fields("cat_alias").Value)
                        End If
                    End If
                    If MapNull(.RawData.Fields("uid_alias").Value, "") > "" Then
                        If UCase(.RawData.Fields("uid_alias").Value) = "N/A" Or IsIntegratedBridgedConnection() Then
                            DoUid = True
                        Else
                            UidLabel = CStr(.RawData.Fields("uid_alias").Value)
                        End If
                    End If
                    If MapNull(.RawData.Fields("pswd_alias").Value, "") > "" Then
                        If UCase(.RawData.Fields("pswd_alias").Value) = "N/A" Or IsIntegratedBridgedConnection() Then
                            DoPwd = True
                        Else
                            PwdLabel = CStr(.RawData.Fields("pswd_alias").Value)
                        End If
                    End If
                    With .RawData
                        If (PVSAutoConnect) Then
                            If CBool(MapNull(.Fields("can_pvs_auto_connect").Value, False)) Then
                                DoParentValues = True
                            Else
                                DoParentValues = True
                            End If
                        End If
                    End With

                    ' The parent's select methods decide which editor the server and catalog
                    ' fields get. With no Parent they keep the enum's default value.
                    With XCast.CastXConTyp(Me.Parent)
                        CatSelectMeth = .CatalogSelectMethod
                        SvrSelectMeth = .ServerSelectMethod
                        MyobDriver = .IsMYOBODBCConnTyp
                    End With
                    AutoConnectParentName = XCast.CastXConTyp(Me.Parent).AutoConnectSystemAlias

                End With

            End If

            '''''''''''''''''''''''''''''''''''''''''''''''''
            ' START LOADING THE FIELDS
            '''''''''''''''''''''''''''''''''''''''''''''''''


            Fields = New Collection

            Dim IsPvsAutoConnectou As Boolean
            Dim IsSimplyConsolidationConnection As Boolean
            ' Read only when the feature is on. Otherwise the flag stays False and no field is
            ' made read-only for auto-connect.
            If (PVSAutoConnect) Then
                IsPvsAutoConnectou = CBool(MapNull(RawData.Fields("is_pvs_auto_connect").Value, False))
            End If
            ' extra_1_int holds the consolidation flag. When it is set, the catalog is shown
            ' read-only below, because Update forces it to a token.
            If (ConsolidationConnecitons) Then
                IsSimplyConsolidationConnection = CBool(MapNull(RawData.Fields("extra_1_int").Value, False))
            End If

            ' PermissionCheck turns a failed assertion into False, so users without view and edit
            ' rights get an empty field list instead of an error.
            If PermissionCheck(New Object() {PLLIB.eSecuredActions.SAConnectionView, PLLIB.eSecuredActions.SAConnectionEdit}) Then

                ' Each field is keyed by its column name, which is how Update finds it later with
                ' IsInEditsCollection.
                Fields.Add(FieldFactory("id", "Connection ID", 200, 100, enumEditMethod.eEditReadOnly), "id")
                Fields.Add(FieldFactory("connection_type_id", "Connection Type ID", 3, 100, enumEditMethod.eEditReadOnly), "connection_type_id")
                Fields.Add(FieldFactory("name", "Connection Name", 200, 50, enumEditMethod.eEditNormal), "name")

                ' Without a parent, the auto-connect option depends on the session flag; with one,
                ' it depends on the parent type's own AutoConnectAvailable.
                If Me.Parent Is Nothing Then
                    If PVSAutoConnect And DoParentValues And GSesh("AutoConnectAvailable") = True And Not IsIntegratedBridgedConnection() Then
                        Fields.Add(FieldFactory("is_pvs_auto_connect", "Use " & AutoConnectParentName, 3, 0, enumEditMethod.eEditYesNo), "is_pvs_auto_connect")
                    End If
                Else
                    With XCast.CastXConTyp(Me.Parent)
                        If PVSAutoConnect And DoParentValues And .AutoConnectAvailable And Not IsIntegratedBridgedConnection() Then
                            Fields.Add(FieldFactory("is_pvs_auto_connect", "Use " & AutoConnectParentName, 3, 0, enumEditMethod.eEditYesNo), "is_pvs_auto_connect")
                        End If
                    End With

                End If

                ' Server editor: read-only while auto-connect supplies the value, otherwise chosen
                ' by the parent's ServerSelectMethod. A method not listed adds no server field.
                If Not DoServer Then

                    If IsPvsAutoConnectou Then
                        Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditReadOnly), "SERVER")
                    Else
                        If SvrSelectMeth = CXLentConTyp.eConAddFlags.eFile Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditFileSelect), "SERVER")
                        ElseIf SvrSelectMeth = CXLentConTyp.eConAddFlags.ePath Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditPathSelect), "SERVER")
                        ElseIf SvrSelectMeth = CXLentConTyp.eConAddFlags.eType Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditNormal), "SERVER")
                        ElseIf SvrSelectMeth = CXLentConTyp.eConAddFlags.eDSN Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditDSNSelect), "SERVER")
                        ElseIf SvrSelectMeth = CXLentConTyp.eConAddFlags.ePVDB Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditPvdbSelect), "SERVER")
                        ElseIf SvrSelectMeth = CXLentConTyp.eConAddFlags.eSRV Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditSrvSelect), "SERVER")
                        ElseIf SvrSelectMeth = CXLentConTyp.eConAddFlags.ePVDBAUTOCREATEPATH Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditPathSelect), "SERVER")
                        ElseIf SvrSelectMeth = CXLentConTyp.eConAddFlags.eODBCDriver Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditOdbcDriverSelect), "SERVER")
                        ElseIf SvrSelectMeth = CXLentConTyp.eConAddFlags.eMYOBODBCDriver Then
                            Fields.Add(FieldFactory("SERVER", ServerLabel, 200, 255, enumEditMethod.eEditMyobOdbcDriverSelect), "SERVER")
                        End If
                    End If
                End If

                If Not DoCatalog Then
                    ' Consolidation and auto-connect both make the catalog read-only, because
                    ' Update replaces it with a token in those modes.
                    If IsSimplyConsolidationConnection Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditReadOnly), "catalog")
                    ElseIf IsPvsAutoConnectou Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditReadOnly), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.eFile Then
                        ' A file-select catalog under an IsMYOBODBCConnTyp parent is limited to
                        ' 128 characters; every other catalog editor allows 65000.
                        If MyobDriver Then
                            Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 128, enumEditMethod.eEditFileSelect), "catalog")
                        Else
                            Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditFileSelect), "catalog")
                        End If
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.ePath Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditPathSelect), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.eType Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditNormal), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.eDSN Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditDSNSelect), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.ePVDB Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditPvdbSelect), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.eSRV Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditSrvSelect), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.eOLAPDB Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditOLAPDBSelect), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.ePVDBAUTOCREATEPATH Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditPathSelect), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.eODBCDriver Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditOdbcDriverSelect), "catalog")
                    ElseIf CatSelectMeth = CXLentConTyp.eConAddFlags.eMYOBODBCDriver Then
                        Fields.Add(FieldFactory("catalog", CatalogLabel, 200, 65000, enumEditMethod.eEditMyobOdbcDriverSelect), "catalog")
                    End If
                End If

                ' Bridged connections get no user ID or password fields at all.
                If Not IsIntegratedBridgedConnection() Then
                    If Not DoUid Then
                        If IsPvsAutoConnectou Then
                            Fields.Add(FieldFactory("UID", UidLabel, 200, 100, enumEditMethod.eEditReadOnly), "UID")
                        Else
                            Fields.Add(FieldFactory("UID", UidLabel, 200, 100, enumEditMethod.eEditNormal), "UID")
                        End If
                    End If
                    If Not DoPwd Then
                        If IsPvsAutoConnectou Then
                            ' Update passes this field's Length to EncryptPassword as the maximum
                            ' plain-text length.
                            Fields.Add(FieldFactory("PWD", PwdLabel, 3, 100, enumEditMethod.eEditReadOnly), "PWD")
                        Else
                            Fields.Add(FieldFactory("PWD", PwdLabel, 3, 100, enumEditMethod.eEditPassword), "PWD")
                        End If
                    End If
                End If


                Dim UseDateTimeFmtSupport As Boolean = FeatureSupported(17)
                ' Switch picks eEditYesNo when the feature is on and eEditHidden when it is off,
                ' so the column is always present but visible only with support.
                Fields.Add(FieldFactory("use_date_time_format", "Use Time with Dates", 3, 0, _
                                        Switch(UseDateTimeFmtSupport, enumEditMethod.eEditYesNo, Not UseDateTimeFmtSupport, enumEditMethod.eEditHidden), True), "use_date_time_format")

                If UseDateTimeFmtSupport Then

                    ' Only one of date_format and datetime_format is editable at a time, following
                    ' the stored use_date_time_format flag. DateFormatMask reads the same flag to
                    ' choose between them.
                    If CBool(MapNull(RawData.Fields("use_date_time_format").Value, False)) Then
                        Fields.Add(FieldFactory("date_format", "Date Format (to pass to Driver) - Disabled", 200, 100, enumEditMethod.eEditReadOnly, True), "date_format")
                        Fields.Add(FieldFactory("datetime_format", "Date Time Format (to pass to Driver)", 200, 100, enumEditMethod.eEditNormal, True), "datetime_format")
                    Else
                        Fields.Add(FieldFactory("date_format", "Date Format (to pass to Driver)", 200, 100, enumEditMethod.eEditNormal, True), "date_format")
                        Fields.Add(FieldFactory("datetime_format", "Date Time Format (to pass to Driver) - Disabled", 200, 100, enumEditMethod.eEditReadOnly, True), "datetime_format")
                    End If
                Else
                    Fields.Add(FieldFactory("date_format", "Date Format (to pass to Driver)", 200, 100, enumEditMethod.eEditNormal, True), "date_format")
                End If
                ' DateDelimiter trims the stored value, so a blank entry here ends up as no
                ' delimiter.
                Fields.Add(FieldFactory("datetime_delimeter", "Date/Time Delimiter (to pass to Driver)", 200, 100, enumEditMethod.eEditNormal, True), "datetime_delimeter")


                ' Same column as the read-only field above, added again under the key
                ' assign_con_typ as a drop list over the cached type IDs and names.
                Fields.Add(FieldFactory("connection_type_id", "Connection Type", 3, 0, enumEditMethod.eEditDropList, True, ConnectionTypeIDs, ConnectionTypeNames), "assign_con_typ")

                ' Connection variables and the on-connect script share one feature gate, matching
                ' UseConnectionVariableCaching and OnConnectScript. The script box also needs
                ' EnableScriptMods.
                If FeatureSupported(38) Then
                    Fields.Add(FieldFactory("use_variable_caching", "Use Connection Variables", 3, 0, enumEditMethod.eEditYesNo, True), "use_variable_caching")
                    If CBool(GSesh("EnableScriptMods")) Then
                        Fields.Add(FieldFactory("exec_script_on_connect", "Exec Script on Connect", 200, 65000, enumEditMethod.eEditBigText, True), "exec_script_on_connect")
                    End If
                End If

                ' The consolidation flag is stored in extra_1_int and is not offered for bridged
                ' connections.
                If ConsolidationConnecitons Then
                    If Not IsIntegratedBridgedConnection() Then
                        Fields.Add(FieldFactory("extra_1_int", "Consolidation Connection", 3, 0, enumEditMethod.eEditYesNo, True), "extra_1_int")
                    End If
                End If
                If AdvisorBridgedConnections Then
                    Fields.Add(FieldFactory("extra_2_int", "Application Bridged Connection", 3, 0, enumEditMethod.eEditYesNo, True), "extra_2_int")
                End If
                ' The isolation level lives in extra_3_int; RequestedIsolationLevel reads it back
                ' under the same feature test.
                If IsolationLevelSupport Then
                    Fields.Add(FieldFactory("extra_3_int", "Isolation Level", 3, 0, enumEditMethod.eEditDropList, True, GetSupportedIsolationLevelIDs(), GetSupportedIsolationLevelNames()), "extra_3_int")
                End If


            End If

            ' Returns an empty Collection when the permission check failed.
            EditFields = Fields

        End Get
    End Property

    ''' <summary>
    ''' Only stores the ID; the next Refresh applies it as a WHERE filter.
    ''' </summary>
    Public WriteOnly Property ThisConnection() As Integer
        Set(ByVal Value As Integer)
            mlngConnectionID = Value

        End Set
    End Property

    Public ReadOnly Property ConnectionString() As String
        Get
            'Returns the complete connection string with validation
            Dim CacheAndCleanConVariable As String = Nothing
            On Error GoTo CSErr
            Dim LocationString As String
            Dim Server As String
            Dim UID As String
            Dim Pwd As String
            Dim connStr As String
            Dim SelCat As Object
            Dim ServerRealm As String
            Dim CatRealm As String

            ' For parents whose IsVIPODBCConnTyp is set, a DSN is made or refreshed before the
            ' string is used, and a C:\Temp folder is created first if it is missing.
            If IsVIPBIProduct() Then
                If Not Parent Is Nothing Then
                    With XCast.CastXConTyp(Me.Parent)
                        If .IsVIPODBCConnTyp Then
                            'For ODBC connections, in Evdavia VIP version, validations are performed without the DSN. 
                            'So, to perform the validations (test connections), we create (if it doesn't exist) and switch to this 
                            'dsn before performing these validations and then switch back to the same DSN at the end of this function or wherever this function is exited 
                            If Not Dir("C:\Temp", vbDirectory) > "" Then
                                On Error Resume Next
                                MkDir("C:\Temp")
                                On Error GoTo 0
                            End If

                            ' Recreate is False here, but CreateOrConnectVIPDSN still rebuilds the
                            ' DSN when the session setting asks for it every time.
                            CreateOrConnectVIPDSN(False, False)
                        End If
                    End With
                End If
            End If


            ' SELECTS THE PICKLIST
            If IsMultiCatPicklist() And (eLaunchMode = eRunMode.eShortCut Or eLaunchMode = eRunMode.eClient Or eLaunchMode = eRunMode.eShortCutGroup Or eLaunchMode = eRunMode.eShortCutGroupNoAbort Or eLaunchMode = eRunMode.ePipFile Or eLaunchMode = eRunMode.eActiveX) Then
                If eLaunchMode = eRunMode.eRunReportRequest Or eLaunchMode = eRunMode.eRunReportRequestCmd Then
                    On Error GoTo 0
                    GLOB.AXLentAdmin.Errors("PICKLIST_NOT_SUPPORTED_BY_REQUESTOR").RaiseMe()
                End If
                ' The first argument lets the listed launch modes reuse a cached selection. The
                ' second selects everything automatically for PICKLISTA= and PICKLISTACACHE=
                ' catalogs.
                SelCat = ChoosePickEntries(IsIn(New Object() {eRunMode.eShortCut, eRunMode.ePipFile, eRunMode.eShortCutGroup, eRunMode.eShortCutGroupNoAbort, eRunMode.eActiveX}, eLaunchMode), IsMultiCatPicklistAuto() Or IsMultiCatCachedPicklistAuto(), False)
                ' The marker takes the place of a real database in the %CAT% slot of the template.
                ' The chosen sources go to PickListCat, e.g. 'a & b & c'.
                LocationString = "<-LOOP->"
                PickListCat = Array1DToString(SelCat, " & ", False, False)
            Else
                ' GetSQLCESafeValue reads the Catalog column, and a Null becomes an empty string.
                LocationString = CStr(MapNull(GetSQLCESafeValue(Me.RawData, "Catalog"), ""))

                ' The consolidation token that Update stores is expanded here into a picklist
                ' command built with the '*' indicator.
                If LocationString = "@TENANT_CONSOLIDATION@" Then
                    'Tenant consolidation securityhack. We use a specialised pick list command, with the "*" indicator.
                    'This enables using a picklist that picks all the relavent catalogs.
                    LocationString = GetPICKLISTASyntaxForTenantCache("*")
                End If


                ' When IsSimplyAccountingConnectionType is True, the auto-connect token is kept.
                ' The block further down then reduces the session catalog through
                ' GetSimplyDBFromServiceManager before the token is replaced.
                If IsSimplyAccountingConnectionType() Then
                Else
                    LocationString = Replace(LocationString, "@AUTO_CONN_CATALOG@", GSesh("@AUTO_CONN_CATALOG@"))
                End If

                ' 'CAT' & ID (CAT12 for ID 12) names this value for ConStringSubs, which returns
                ' the substituted text and fills CacheAndCleanConVariable; that value is copied
                ' into PickListCat.
                LocationString = ConStringSubs(LocationString, "CAT" & ID, CacheAndCleanConVariable)
                PickListCat = CacheAndCleanConVariable
            End If
            ' Server and UID go through the same substitution under the keys SERVER<id> and
            ' UID<id>, each filling its own PickList field.
            Server = ConStringSubs(CStr(Me.RawData.Fields("Server").Value), "SERVER" & ID, CacheAndCleanConVariable)
            PickListServer = CacheAndCleanConVariable
            UID = ConStringSubs(CStr(Me.RawData.Fields("UID").Value), "UID" & ID, CacheAndCleanConVariable)
            PickListUID = CacheAndCleanConVariable
            Pwd = CStr(MapNull((Me.RawData.Fields("PWD").Value), ""))
            ' Only values with the ENCRYPT: prefix are decrypted. Plain values and tokens such as
            ' @AUTO_CONN_PASSWORD@ pass through unchanged, then get the PWD<id> substitution
            ' without a cached copy.
            If Left(Pwd, 8) = "ENCRYPT:" Then
                Pwd = Decrypt(Pwd)
            End If
            Pwd = ConStringSubs(Pwd, "PWD" & ID)

            ' When the type auto-creates a database, the server and catalog values go to
            ' SetUpPVDB, the server is blanked, and the catalog becomes ALCPVDB<id>. Rows that
            ' still hold the auto-connect tokens are left alone.
            If UsePVDBAutoCreation And LocationString <> "@AUTO_CONN_CATALOG@" And Server <> "@AUTO_CONN_SERVER@" Then
                SetUpPVDB(PVDBAutoCreationName, Server, LocationString)
                Server = ""
                LocationString = PVDBAutoCreationName
            End If

            ' The session values are read once, so every token replacement below uses the same
            ' server and catalog, possibly adjusted just below.
            ServerRealm = CStr(GSesh("@AUTO_CONN_SERVER@"))
            CatRealm = CStr(GSesh("@AUTO_CONN_CATALOG@"))

            ' A folder or company-file path is reduced to the database name it is served under.
            ' When the catalog is the token, the session catalog is reduced instead, and the token
            ' replacement later inserts it.
            If IsSimplyAccountingConnectionType() And Not IsMultiCatPicklist() Then

                If LocationString = "@AUTO_CONN_CATALOG@" Then
                    CatRealm = GetSimplyDBFromServiceManager(CatRealm)
                Else
                    LocationString = GetSimplyDBFromServiceManager(LocationString)
                End If

            End If

            ' Template placeholders are replaced in the order %CAT%, %UID%, %PWD%, %SERVER%.
            ' Example: the format 'Server=%SERVER%;Database=%CAT%;Uid=%UID%;Pwd=%PWD%;' with
            ' server S1, catalog Sales, user u and password p gives
            ' 'Server=S1;Database=Sales;Uid=u;Pwd=p;'.
            connStr = Replace(Replace(Replace(Replace(CStr(Me.RawData.Fields("Format").Value), _
                                      "%CAT%", LocationString), "%UID%", UID), "%PWD%", Pwd), "%SERVER%", Server)

            ' The @PVSSERVER@ token that Update can store becomes the session's remote server
            ' name, or is removed when no remote server is in use.
            If CBool(GSesh("UseRemotePervasiveServer")) Then
                connStr = Replace(connStr, "@PVSSERVER@", CStr(GSesh("PervasiveServer")))
            Else
                connStr = Replace(connStr, "@PVSSERVER@", "")
            End If

            connStr = Replace(connStr, "@PVSDB@", CStr(GSesh("PastelDatabase")))
            ' Auto-connect tokens, whether they came from the template or from the substituted
            ' values, are filled from the session.
            connStr = Replace(connStr, "@AUTO_CONN_SERVER@", ServerRealm)
            connStr = Replace(connStr, "@AUTO_CONN_CATALOG@", CatRealm)
            connStr = Replace(connStr, "@AUTO_CONN_USER@", CStr(GSesh("@AUTO_CONN_USER@")))
            connStr = Replace(connStr, "@AUTO_CONN_PASSWORD@", CStr(GSesh("@AUTO_CONN_PASSWORD@")))

            connStr = Replace(connStr, "@AUTO_CONN_DW_SERVER@", CStr(GSesh("@AUTO_CONN_DW_SERVER@")))
            connStr = Replace(connStr, "@AUTO_CONN_DW_CATALOG@", CStr(GSesh("@AUTO_CONN_DW_CATALOG@")))
            connStr = Replace(connStr, "@AUTO_CONN_DW_USER@", CStr(GSesh("@AUTO_CONN_DW_USER@")))
            connStr = Replace(connStr, "@AUTO_CONN_DW_PASSWORD@", CStr(GSesh("@AUTO_CONN_DW_PASSWORD@")))
            connStr = Replace(connStr, "@AUTO_CONN_CUBES_FOLDER@", CStr(GSesh("@AUTO_CONN_CUBES_FOLDER@")))

            ' System variables are expanded last, after every fixed token has been replaced.
            connStr = CStr(SubstituteSysVars(connStr, False, False, False, Nothing, Nothing, False))

            If IsMYOBConnectionType() Then
                connStr = connStr & "Key=" & MYOB_DEVELOPER_KEY & ";"
            End If

            ConnectionString = connStr

            ' Keeps the connection ID, type ID and type name, and the resolved server, catalog and
            ' user, in session state once the string is built.
            GSesh("LastActiveConnectionUsesPVSAutoConnect") = MapNull(Me.RawData.Fields("is_pvs_auto_connect").Value, False)
            GSesh("LastActiveConnectionID") = ID
            If Not Me.Parent Is Nothing Then
                With Parent
                    GSesh("LastActiveConnectionTypeID") = .ID
                    GSesh("LastActiveConnectionTypeName") = .Name
                End With
            End If

            ' Stored with the auto-connect tokens resolved; for example, a catalog of
            ' @AUTO_CONN_CATALOG@ is stored as the session's current catalog value.
            GSesh("@LAST_CONN_CATALOG@") = Replace(LocationString, "@AUTO_CONN_CATALOG@", GSesh("@AUTO_CONN_CATALOG@"))
            GSesh("@LAST_CONN_SERVER@") = Replace(Server, "@AUTO_CONN_SERVER@", GSesh("@AUTO_CONN_SERVER@"))
            GSesh("@LAST_CONN_USER@") = Replace(UID, "@AUTO_CONN_USER@", GSesh("@AUTO_CONN_USER@"))
            Exit Property

' Errors are pushed onto the error stack and re-raised, so callers see the original error number,
' including CANCELLED_PICKLIST when the user cancels the picklist.
CSErr:
            PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
            If Err.Number = GLOB.AXLentAdmin.Errors("CANCELLED_PICKLIST").Number Then
                PopError(CError.RaiseActions.eRaiseAndClear)
            Else
                PopError(CError.RaiseActions.eRaiseAndClear)
            End If

        End Get

    End Property

    ''' <summary>
    ''' Moving a connection is turned off in the CICS build.
    ''' </summary>
    Public ReadOnly Property MoveableDisabled() As Boolean Implements PLLIB.IMoveable.MoveableDisabled
        Get

            If Is_CICS_Build() Then
                MoveableDisabled = True
            Else
                MoveableDisabled = False
            End If

        End Get
    End Property

    ''' <summary>
    ''' ParentKeyField and SVDEntityName tell the generic mover which table and column to update to
    ''' put a connection under another type.
    ''' </summary>
    Public ReadOnly Property ParentKeyField() As String Implements PLLIB.IMoveable.ParentKeyField
        Get
            ParentKeyField = "connection_type_id"
        End Get
    End Property

    Public ReadOnly Property SVDEntityName() As String Implements PLLIB.IMoveable.SVDEntityName
        Get
            SVDEntityName = "connection_info"
        End Get
    End Property

    Public ReadOnly Property UseGenericMoveAction() As Boolean Implements PLLIB.IMoveable.UseGenericMoveAction
        Get
            UseGenericMoveAction = True
        End Get
    End Property


    ''' <summary>
    ''' Asks for the picklist selection, which may prompt or reuse the cached one, and reports
    ''' whether it yielded an array. It is False for non-picklist catalogs or for a picklist with no
    ''' rows.
    ''' </summary>
    Public ReadOnly Property MultipleDataSelected() As Boolean
        Get

            If IsMultiCatPicklist() Then
                MultipleDataSelected = IsArray(ChoosePickEntries(IsIn(New Object() {eRunMode.eShortCut, eRunMode.ePipFile, eRunMode.eShortCutGroup, eRunMode.eShortCutGroupNoAbort, eRunMode.eActiveX}, eLaunchMode), IsMultiCatPicklistAuto() Or IsMultiCatCachedPicklistAuto(), False))
            Else
                MultipleDataSelected = False
            End If


        End Get

    End Property

    ''' <summary>
    ''' Returns the mask used for date literals: the datetime mask when UseTimeWithDates is on, the
    ''' date mask otherwise. Blank columns fall back to ODBC escape formats, and the word ANSI92
    ''' expands to the same ones; for example, date_format 'ANSI92' yields {d 'YYYY-MM-DD'}.
    ''' </summary>
    Public ReadOnly Property DateFormatMask() As String
        Get
            ' Trim matters because Update stores an empty date_format as a single space. Trimming
            ' turns it back into an empty string so the default applies.
            Dim DF As String = Trim(CStr(MapNull(RawData.Fields("date_format").Value, "")))
            Dim TF As String = Trim(CStr(MapNull(RawData.Fields("time_format").Value, "")))
            Dim DTF As String = Trim(CStr(MapNull(RawData.Fields("datetime_format").Value, "")))

            If DF = "" Then
                DF = "{d 'YYYY-MM-DD'}"
            End If

            If TF = "" Then
                TF = "{t 'hh:mm:ss'}"
            End If

            If DTF = "" Then
                DTF = "{ts 'YYYY-MM-DD hh:mm:ss'}"
            End If

            TF = Replace(TF, "ANSI92", "{t 'hh:mm:ss'}")
            DF = Replace(DF, "ANSI92", "{d 'YYYY-MM-DD'}")
            DTF = Replace(DTF, "ANSI92", "{ts 'YYYY-MM-DD hh:mm:ss'}")

            If Me.UseTimeWithDates Then
                DateFormatMask = DTF
            Else
                DateFormatMask = DF
            End If

        End Get
    End Property

    ''' <summary>
    ''' Trimmed datetime_delimeter column. A stored single space, which is what Update writes for an
    ''' empty entry, comes back as an empty string.
    ''' </summary>
    Public ReadOnly Property DateDelimiter() As String
        Get

            Dim DFlim As String = Trim(CStr(MapNull(RawData.Fields("datetime_delimeter").Value, "")))

            If DFlim = "" Then
                DFlim = ""
            End If

            DateDelimiter = DFlim


        End Get
    End Property

    ''' <summary>
    ''' False whenever the feature is off, whatever the stored flag says, so DateFormatMask then
    ''' always uses the date mask.
    ''' </summary>
    Public ReadOnly Property UseTimeWithDates() As Boolean
        Get
            Dim UseDateTimeFmtSupport As Boolean = FeatureSupported(17)
            If UseDateTimeFmtSupport Then
                Return MapNull(RawData.Fields("use_date_time_format").Value, False)

            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' True only when the feature is on, a Parent exists, the parent's AutoConnectType is
    ''' eAutoConnPastelPartner, and the row's is_pvs_auto_connect flag is set.
    ''' </summary>
    Public ReadOnly Property IsPVSAutoConnect() As Boolean
        Get
            Dim PVSAutoConnect As Boolean = False

            If FeatureSupported(18) Then
                If Not Me.Parent Is Nothing Then
                    With XCast.CastXConTyp(Me.Parent)
                        If .AutoConnectType = CXLentConTyp.eAutoConnectionSystem.eAutoConnPastelPartner Then
                            PVSAutoConnect = CBool(MapNull(Me.RawData.Fields("is_pvs_auto_connect").Value, False))
                        End If
                    End With
                End If
            End If

            IsPVSAutoConnect = PVSAutoConnect

        End Get
    End Property

    ''' <summary>
    ''' Server column with only the auto-connect server token resolved; the PVSCONNMGR action uses
    ''' it.
    ''' </summary>
    Private ReadOnly Property ServerName() As String
        Get

            Dim Server As String

            Server = CStr(MapNull((Me.RawData.Fields("Server").Value), ""))
            Server = Replace(Server, "@AUTO_CONN_SERVER@", CStr(GSesh("@AUTO_CONN_SERVER@")))

            ServerName = Server

        End Get
    End Property

    ''' <summary>
    ''' Looks up this row's connection_type_id again and returns a freshly refreshed CXLentConTyp
    ''' for it. It works without a Parent, but each access costs a query and a type load.
    ''' </summary>
    Public ReadOnly Property MyConnectionType() As IBrowsable
        Get

            Dim ConTypSQL As String = "SELECT connection_type_id FROM [connection_info] WHERE id = " & Me.ID
            Dim ConnectionTypeID As Integer = GData.GetDataValue(ConTypSQL)
            Dim ConTyp As New CXLentConTyp
            Dim T As IBrowsable = ConTyp
            ConTyp.ThisConnection = ConnectionTypeID
            T.Refresh()
            MyConnectionType = T
            ConTyp = Nothing
            T = Nothing

        End Get
    End Property

    ''' <summary>
    ''' Raw server column with no token substitution. GetSQLPlannerWorker splits it by commas for
    ''' REST types.
    ''' </summary>
    Public ReadOnly Property Server() As String
        Get
            Server = CStr(MapNull(RawData.Fields("server").Value, ""))
        End Get
    End Property

    ''' <summary>
    ''' Catalog column with the tenant-consolidation token expanded; picklist and auto-connect
    ''' tokens are left as stored.
    ''' </summary>
    Public ReadOnly Property Catalog() As String
        Get
            Return ApplyTenantConsolidation(CStr(MapNull(RawData.Fields("catalog").Value, "")))
        End Get
    End Property

    Public ReadOnly Property UseConnectionVariableCaching() As Boolean
        Get

            If FeatureSupported(38) Then
                Return CBool(MapNull(RawData.Fields("use_variable_caching").Value, False))
            Else
                Return False
            End If

        End Get
    End Property

    Public ReadOnly Property OnConnectScript() As String
        Get

            If FeatureSupported(38) Then
                Return CStr(MapNull(RawData.Fields("exec_script_on_connect").Value, ""))
            Else
                Return ""
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns a CData set up for this connection: the connection string and the auto-connect flag,
    ''' plus the type ID and bridge events under IsBICore. connExecData is cleared before returning,
    ''' so every call builds and configures a new CData.
    ''' </summary>
    ReadOnly Property ConnectionExec(Optional ByVal ConnectionString As String = "") As CData
        'single executor - used through out the library for DB transactions including ETL and OLAP
        Get
            Static connExecData As CData
            If connExecData Is Nothing Then
                connExecData = New CData
                With connExecData
                    If IsBICore() Then
                        .ConnectionTypeID = ID
                        .FirecBridgeConnectEvents = True
                    End If
                    ' A non-empty argument is used as the connection string, which avoids
                    ' rerunning ConnectionString and any picklist prompt it could raise.
                    If ConnectionString > "" Then
                        .ConnectionString = ConnectionString
                    Else
                        .ConnectionString = Me.ConnectionString
                    End If
                    .UsingPastelAutoConnectionSystem = IsPVSAutoConnect
                End With
            End If

            ConnectionExec = connExecData
            connExecData = Nothing
        End Get

    End Property

    ''' <summary>
    ''' Asks the type loaded by MyConnectionType, so it works even when Parent is not set.
    ''' </summary>
    Public ReadOnly Property UsePVDBAutoCreation() As Boolean
        Get
            Dim ConTyp As CXLentConTyp
            ConTyp = Me.MyConnectionType
            UsePVDBAutoCreation = XCast.CastXConTyp(ConTyp).UsePVDBAutoCreation
        End Get
    End Property

    ''' <summary>
    ''' Name of the auto-created database, unique per connection; ID 7 gives ALCPVDB7.
    ''' </summary>
    Public ReadOnly Property PVDBAutoCreationName() As String
        Get
            PVDBAutoCreationName = "ALCPVDB" & ID
        End Get
    End Property

    ''' <summary>
    ''' Builds a CSQLPlanner for this connection; its first settings are fixed values. For REST
    ''' types the Server column holds 'dll,classId[,apiKey[,securityType]]' and the Catalog column
    ''' may name a folder of JSON configs. Example: the server 'rest.dll,Cls,k,basic' gives rest.dll
    ''' in the application folder, class Cls, key k and security type basic.
    ''' </summary>
    Private ReadOnly Property GetSQLPlannerWorker() As CSQLPlanner
        Get
            Dim Planner As New CSQLPlanner

            With Planner
                .CachCBTypeID = 113
                .LeftJoinsSupported = 9
                .ODBCJoinStyle = True
                .KeepWorkerDBAlive = False
                .VIPMode = XCast.CastXConTyp(Me.MyConnectionType).IsVIPODBCConnTyp

                If XCast.CastXConTyp(Me.MyConnectionType).IsRESTAPIConnTyp Then

                    .RESTServiceMode = True
                    ' The DLL and class parts must both be present; the third and fourth parts are
                    ' read only when the split yields them.
                    Dim X As Object = Split(Server, ",")

                    Dim IntegrationDLL As String = WrapPath(My.Application.Info.DirectoryPath) & X(LBound(X))
                    Dim RESTIntegratorClassId As String = X(LBound(X) + 1)

                    If UBound(X) >= LBound(X) + 2 Then .RESTApiKey = X(LBound(X) + 2)
                    If UBound(X) >= LBound(X) + 3 Then .RESTSecurityType = X(LBound(X) + 3)

                    .RESTIntegrationDll = IntegrationDLL
                    .RESTIntegratorClassId = RESTIntegratorClassId

                    ' A catalog containing a backslash is taken as the config folder; otherwise
                    ' the JsonConfigFiles folder beside the application is used.
                    If InStr(Me.Catalog, "\") > 0 Then
                        .RESTAPIFilePath = Me.Catalog
                    Else
                        .RESTAPIFilePath = WrapPath(My.Application.Info.DirectoryPath) & "JsonConfigFiles"
                    End If
                    ' Credentials come from the raw columns, without the ConStringSubs
                    ' substitution that ConnectionString applies.
                    .RESTUserName = CStr(MapNull(RawData.Fields("UID").Value, ""))
                    Dim Pswd As String
                    Pswd = CStr(MapNull(RawData.Fields("PWD").Value, ""))
                    ' Only values with the "ENCRYPT:" prefix go through the cipher. Bare stored
                    ' values are used as they are.
                    If Left(Pswd, 8) = "ENCRYPT:" Then
                        Pswd = Decrypt(Pswd)
                    End If
                    .RESTPassword = Pswd

                End If

            End With

            Return Planner

        End Get
    End Property

    ''' <summary>
    ''' Cursor moves go straight to the recordset, so they change what ID, Name and RawData report.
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

    End Sub

    ''' <summary>
    ''' Reloads the rows for this object. It closes any open recordset, queries connection_info
    ''' left-joined to connection_type, limits the query to mlngConnectionID when that is set, then
    ''' filters the loaded rows to the parent's type. It must run before any row property is read.
    ''' </summary>
    Public Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        If moParent IsNot Nothing Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If

        If rstData IsNot Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        Dim TSql As String
        ' When bridged connections are supported, rows whose extra_2_int is 1 or -1 get the format
        ' 'BRIDGED' in place of the type's template. ABS covers both stored forms of True.
        If BridgedIntegratedConnectionsSupported() Then
            TSql = "SELECT " & vbCrLf & _
                      "ci.*, " & vbCrLf & _
                      "iif(ABS(ci.extra_2_int) = 1, 'BRIDGED', ct.format) AS format "
        Else
            TSql = "SELECT " & vbCrLf & _
                      "ci.*, " & vbCrLf & _
                      "ct.format  "
        End If

        ' olap_type_id is selected only under this feature test, and OlapTypeID reads the column
        ' under the same test, so the two must stay in step.
        If FeatureSupported(21) Then
            TSql = TSql & ", " & vbCrLf & "ct.olap_type_id "
        End If

        TSql = TSql & vbCrLf & "FROM connection_info ci " & vbCrLf & _
                      "LEFT JOIN connection_type ct " & vbCrLf & "ON ci.connection_type_id = ct.id " & vbCrLf

        If mlngConnectionID <> -1 Then
            TSql = TSql & "WHERE ci.id = " & mlngConnectionID & vbCrLf
        End If

        TSql = TSql & "ORDER BY ci.name " & vbCrLf


        ' Opened against connection_info as the table that updates are written to.
        rstData = GData.GetUpdateableRecordset(TSql, "connection_info")
        ' The ADO Filter works on the rows already loaded, so SSeek, which clears it, can reach
        ' connections of other types.
        If moParent IsNot Nothing Then
            rstData.Filter = " connection_type_id = " & moParent.ID
        End If

    End Sub

    ''' <summary>
    ''' Wraps a value in single quotes and doubles any embedded quote, e.g. it's becomes 'it''s'.
    ''' </summary>
    Private Function SqlQuote(ByVal Value As String) As String
        Return "'" & Replace(Value, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Inserts a connection row from explicit values rather than an edit collection, then reloads
    ''' the recordset. The password is stored exactly as passed; no encryption happens here.
    ''' </summary>
    Public Sub CreateNew(ByRef Name As String, ByRef ConnectionType As Integer, ByRef UID As String, ByRef PWD As String, ByRef cat As String, ByRef Server As String)

        Dim Sql As String
        'this is similar to the IEditable implementation but here we have the parameters passed
        'to this function (unlike IEditable) - so that explicit credentials can be passed to this currently,
        'this is used as a work-around for elgn=hard for the first Containers for Licensing -- yes I know hackish ;)

        Sql = GData.GetInsertSQL("connection_info", _
              New Object() {"name", "connection_type_id", "uid", "pwd", "catalog", "server"}, _
              New Object() {SqlQuote(Name), ConnectionType, SqlQuote(UID), SqlQuote(PWD), SqlQuote(cat), SqlQuote(Server)})


        GData.ExecTransaction(Sql)

        'RECREATE RECORDSET
        Refresh()


    End Sub

    ''' <summary>
    ''' Updates the rows whose name equals Name. Because the name is the match key and is written
    ''' back unchanged, this method cannot rename a connection. Reloads afterwards.
    ''' </summary>
    Public Sub UpdateExisting(ByRef Name As String, ByRef ConnectionType As Integer, ByRef UID As String, ByRef PWD As String, ByRef cat As String, ByRef Server As String)

        Dim Sql As String

        Sql = GData.GetUpdateSQL("connection_info", _
              New Object() {"name", "connection_type_id", "uid", "pwd", "catalog", "server"}, _
              New Object() {SqlQuote(Name), ConnectionType, SqlQuote(UID), SqlQuote(PWD), SqlQuote(cat), SqlQuote(Server)})

        Sql = Sql & "WHERE name = " & SqlQuote(Name) & vbCrLf


        GData.ExecTransaction(Sql)

        'RECREATE RECORDSET
        Refresh()

    End Sub

    ''' <summary>
    ''' Deletes every row with this name, then reloads.
    ''' </summary>
    Public Sub DeleteExisting(ByRef Name As String)

        Dim Sql As String

        Sql = GData.GetDeleteSQL("connection_info")
        Sql = Sql & "WHERE name = " & SqlQuote(Name) & vbCrLf

        GData.ExecTransaction(Sql)

        'RECREATE RECORDSET
        Refresh()

    End Sub

    ''' <summary>
    ''' Puts the cursor on the row with the given ID and returns whether it was found. The filter is
    ''' cleared first, so afterwards every loaded row is visible and the parent-type filter is gone
    ''' until the next Refresh.
    ''' </summary>
    Public Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()
        ' Recordset.Find is used normally; when the SQLCESVD session flag is set, a manual scan
        ' from the first row is used instead.
        If Not GSesh("SQLCESVD") Then
            rstData.Find(" ID = " & ID)
        Else
            Do Until rstData.EOF
                If rstData.Fields("ID").Value = ID Then Exit Do
                rstData.MoveNext()
            Loop
        End If

        ' A missing ID leaves the cursor at EOF, which gives False.
        SSeek = Not rstData.EOF
    End Function

    ''' <summary>
    ''' Runs the action named by a MethodCallList entry. An unknown name raises vbObjectError with
    ''' the name in the message.
    ''' </summary>
    Public Sub ExecMethod(ByVal Name) Implements PLLIB.ICustomMethods.ExecMethod
        Select Case Name
            Case "Import" : Call ImportReport()
            Case "ConnectionProperties" : Call ConnectionProperties()
            Case "PVSCONNMGR" : LaunchPVSConnMngr(ServerName)
            Case "DirectQuery" : Call DirectQuery()
            Case "DateDimTool" : Call DateDimTool()
            Case "WarehouseMappingTool" : Call WarehouseMappingTool()
            Case "WarehouseToolBox" : Call WarehouseToolBox()
            Case "PurgeViewsCreatedByMetaDataSet" : Call PurgeViewsCreatedByMetaDataSet()
            Case Else : Err.Raise(vbObjectError, "", "Unsupported method " & Name & " was called.")
        End Select
    End Sub

    ''' <summary>
    ''' Checks view and delete rights, then removes this connection together with its children.
    ''' </summary>
    Public Sub Delete() Implements PLLIB.IDeletable.Delete

        AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.SAConnectionView, PLLIB.eSecuredActions.SAConnectionDelete})
        DeleteIBrowsableAndChildren(CType(Me, IBrowsable), Nothing)

    End Sub

    ''' <summary>
    ''' Saves an edit collection for the current row. Before the generic save it rewrites
    ''' auto-connect and consolidation tokens and encrypts the password. It captures the current ID
    ''' and seeks it again after Refresh, so the cursor stays on the edited row.
    ''' </summary>
    Public Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update
        'Raise an error if the fields are left blank

        AssertDisallowBlankFields(Fields, New Object() {"name"})
        ' An empty delimiter or date format is stored as a single space; DateFormatMask and
        ' DateDelimiter trim it back to empty.
        MapZeroLengthCollectionValues(Fields, New Object() {"datetime_delimeter", "date_format"}, " ")


        ' Auto-connect changes are detected by comparing the submitted flag with the stored one.
        ' If the flag is unchanged, the credentials are saved as edited.
        If IsInEditsCollection(Fields, "is_pvs_auto_connect") Then
            If (MapNull(Fields("is_pvs_auto_connect").value, False) = True) And (MapNull(RawData.Fields("is_pvs_auto_connect").Value, False) = False) Then
                ' Without a Parent, the type is loaded through MyConnectionType so its
                ' auto-connect type can be read.
                If Me.Parent Is Nothing Then
                    Me.Parent = Me.MyConnectionType
                End If

                With XCast.CastXConTyp(Me.Parent)
                    ' eAutoConnPastelPartner types store only server and catalog tokens. Other
                    ' types store tokens for all four credentials, which ConnectionString later
                    ' fills from the session.
                    If .AutoConnectType = CXLentConTyp.eAutoConnectionSystem.eAutoConnPastelPartner Then
                        If IsInEditsCollection(Fields, "server") Then
                            Fields("server").value = "@PVSSERVER@"
                        End If
                        If IsInEditsCollection(Fields, "catalog") Then
                            Fields("catalog").value = "@PVSDB@"
                        End If
                    Else
                        If IsInEditsCollection(Fields, "server") Then
                            Fields("server").value = "@AUTO_CONN_SERVER@"
                        End If
                        If IsInEditsCollection(Fields, "catalog") Then
                            Fields("catalog").value = "@AUTO_CONN_CATALOG@"
                        End If
                        If IsInEditsCollection(Fields, "UID") Then
                            Fields("UID").value = "@AUTO_CONN_USER@"
                        End If
                        If IsInEditsCollection(Fields, "PWD") Then
                            Fields("PWD").value = "@AUTO_CONN_PASSWORD@"
                        End If
                    End If
                End With
            ElseIf (MapNull(Fields("is_pvs_auto_connect").value, False) = False) And (MapNull(RawData.Fields("is_pvs_auto_connect").Value, False) = True) Then
                If IsInEditsCollection(Fields, "server") Then
                    Fields("server").EditMethod = enumEditMethod.eEditNormal
                End If
                If IsInEditsCollection(Fields, "server") Then
                    Fields("server").value = ""
                End If
                If IsInEditsCollection(Fields, "catalog") Then
                    Fields("catalog").EditMethod = enumEditMethod.eEditNormal
                End If
                If IsInEditsCollection(Fields, "catalog") Then
                    Fields("catalog").value = ""
                End If
                If IsInEditsCollection(Fields, "UID") Then
                    Fields("UID").EditMethod = enumEditMethod.eEditNormal
                End If
                If IsInEditsCollection(Fields, "UID") Then
                    Fields("UID").value = ""
                End If
                If IsInEditsCollection(Fields, "PWD") Then
                    Fields("PWD").EditMethod = enumEditMethod.eEditNormal
                End If
                If IsInEditsCollection(Fields, "PWD") Then
                    Fields("PWD").value = ""
                End If
            End If
        End If

        ' Runs after the auto-connect block, so for consolidation connections the catalog token
        ' set here replaces any auto-connect catalog token. The flag being set either now or
        ' before keeps the catalog on the token.
        If FeatureSupported(42) And SupportConsolidationConnections() Then
            If IsInEditsCollection(Fields, "extra_1_int") Then
                If (MapNull(Fields("extra_1_int").value, False) = True) Or (MapNull(RawData.Fields("extra_1_int").Value, False) = True) Then
                    If IsInEditsCollection(Fields, "catalog") Then
                        Fields("catalog").value = "@TENANT_CONSOLIDATION@"

                    End If


                End If
            End If
        End If


        ' Encrypting last keeps the tokens written above readable. EncryptPassword leaves values
        ' shaped @...@, such as @AUTO_CONN_PASSWORD@, unchanged, as well as values that already
        ' have the ENCRYPT: prefix.
        If IsInEditsCollection(Fields, "PWD") Then
            Fields("PWD").value = EncryptPassword(Fields("PWD").value, Fields("PWD").Length)
        End If


        ' Captured before the save, because Refresh reloads the recordset and loses the current
        ' position.
        Dim TID As Integer = ID




        msub_IEditable_Update(Fields, Me, True, False, "", Nothing, True)
        Refresh()
        SSeek(TID)
        'sets the object cursor to refer to an object, - this only works for IBrowsable data

    End Sub


    Public Function ActionMove(ByVal OriginalPlaceID As Integer, ByVal NewPlaceID As Integer) As Object Implements PLLIB.IMoveable.ActionMove
        ' UPGRADE_NOTE: Object ActionMove may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
    End Function

    ''' <summary>
    ''' Checks view and move rights, then hands off to the generic mover; the result is
    ''' MoveIMoveable's return code.
    ''' </summary>
    Public Function Move() As Object Implements PLLIB.IMoveable.Move
        AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.SAConnectionView, PLLIB.eSecuredActions.SAConnectionMove})

        Dim OldParent As Integer = Me.Parent.ID
        Dim rCode As Integer

        rCode = MoveIMoveable(Me, 1, -1)

        Move = rCode

    End Function

    ''' <summary>
    ''' Validates the connection by opening it: it returns the error description on failure and
    ''' Nothing on success. On Error Resume Next also captures errors raised while building
    ''' ConnectionString, such as a cancelled picklist.
    ''' </summary>
    Public Function Parse() As String Implements PLLIB.IParseable.Parse
        Dim tData As New CData
        On Error Resume Next
        With tData
            If IsBICore() Then
                If Not Me.Parent Is Nothing Then
                    .ConnectionTypeID = Me.Parent.ID
                End If
                .FirecBridgeConnectEvents = True
            End If

            .ConnectionString = Me.ConnectionString
            .UsingPastelAutoConnectionSystem = Me.IsPVSAutoConnect


            ' The isolation level is set only when a value other than the driver-default sentinel
            ' is stored.
            If Me.RequiresIsolationLevelToBeSet Then
                .IsolationLevel = Me.RequestedIsolationLevel()
            End If

            ' REST types are not opened here, so for them only errors from building the string are
            ' reported.
            If Not Me.IsRESTAPIConnTyp() Then
                .Connection()
            End If
            If Err.Number Then
                Parse = Err.Description
            End If
            On Error GoTo 0
        End With
        tData = Nothing

    End Function

    ''' <summary>
    ''' Only container clones can be pasted onto a connection.
    ''' </summary>
    Public Function CanPasteThis(ByRef CopyInstructs As PLLIB.CCopyInstructions) As Boolean Implements PLLIB.IPasteInto.CanPasteThis
        CanPasteThis = TypeOf CopyInstructs.ObjectClone Is CXLentContainer
    End Function

    ''' <summary>
    ''' Clones the copied object under this connection as 'Copy of &lt;name&gt;' inside one
    ''' transaction on the repository connection and returns the new ID. On failure the transaction
    ''' is rolled back and the error re-raised.
    ''' </summary>
    Public Function Paste(ByRef CopyInstructs As PLLIB.CCopyInstructions) As Object Implements PLLIB.IPasteInto.Paste
        Dim NewID As Integer, TransError As Boolean
        On Error GoTo ErrHandler
        GData.Connection.BeginTrans()
        ' Set only after BeginTrans succeeds and cleared after commit, so the handler rolls back
        ' only a transaction that was actually started.
        TransError = True
        NewID = XCast.XCloneObject(CopyInstructs, Me, "Copy of " & CopyInstructs.ObjectClone.Name, False)
        GData.Connection.CommitTrans()
        TransError = False
        Paste = NewID
        Exit Function
ErrHandler:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        If TransError Then
            GData.Connection.RollbackTrans()
        End If
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Function

    ''' <summary>
    ''' Returns the selected picklist sources for this connection as an array and caches them in the
    ''' session under PICKLIST_SELECTION_&lt;id&gt;. A cached array is reused only when
    ''' UseCacheSelection is True. Otherwise the list is shown, or every entry is taken when
    ''' AutoSelectAll is set.
    ''' </summary>
    Public Function ChoosePickEntries(Optional ByVal UseCacheSelection As Boolean = False, Optional ByVal AutoSelectAll As Boolean = False, Optional ByVal PerformAdditionalStuffIfSimplyAccounting As Boolean = False) As Object

        Dim tPick As CXLentPickList, tBrow As PLLIB.IBrowsable
        Dim tDynamicSelection As String = "PICKLIST_SELECTION_" & ID
        Dim i As Integer, Sel
        ' Rebuilds unless a cached array exists and reuse was requested. SSeek(1) below places the
        ' picklist on ID 1 before its children are loaded.
        If Not IsArray(GSesh(tDynamicSelection)) Or Not UseCacheSelection Then
            tPick = New CXLentPickList
            tBrow = tPick
            tBrow.Parent = Me
            tBrow.Refresh()
            tBrow.SSeek(1)
            tBrow.Children.Refresh()
            ' When the picklist has no child rows, Sel stays Nothing, and Nothing is returned and
            ' cached.
            If Not tBrow.Children.NoData Then
                If Not AutoSelectAll Then
                    ' The initialisation screen is hidden first so it does not cover the selection
                    ' dialog; failures while hiding it are ignored.
                    If GIntegrator.ReportInitialiseScreenLoaded Then
                        On Error Resume Next
                        GIntegrator.HideReportInitialisationScreen()
                        On Error GoTo 0
                    End If
                    Sel = UserSelectMultiple(tBrow.Children, True, modPLGUI.enumSelectMode.eSelectAllNone, GLOB.AXLentAdmin.GetLabel("SELECT_DATASOURCES"))
                    If IsArray(Sel) Then
                        ' The dialog returns child IDs, and each one is replaced in place by that
                        ' child's source column value.
                        For i = LBound(Sel) To UBound(Sel)
                            tBrow.Children.SSeek(Sel(i))
                            Sel(i) = tBrow.Children.RawData.Fields("source").Value
                        Next
                    Else
                        ' A cancelled dialog raises CANCELLED_PICKLIST, which ConnectionString
                        ' passes on to its caller.
                        GLOB.AXLentAdmin.Errors("CANCELLED_PICKLIST").RaiseMe()
                    End If
                Else
                    Dim X
                    tBrow.Children.RawData.MoveFirst()
                    ' GetRows over the source column gives a 2-D array, which is flattened and
                    ' rebased to start at 1.
                    X = tBrow.Children.RawData.GetRows(-1, , "source")
                    Sel = Array1DChangeBase(Array2DTo1D(X), 1)
                End If
            End If
        Else
            Sel = GSesh(tDynamicSelection)
        End If

        ' Only entries that name an existing directory are reduced to a database name; other
        ' entries stay as they are.
        If PerformAdditionalStuffIfSimplyAccounting = True Then
            If IsArray(Sel) Then
                If IsSimplyAccountingConnectionType() Then
                    For i = LBound(Sel) To UBound(Sel)
                        If Dir(Sel(i), vbDirectory) <> "" Then
                            Sel(i) = GetSimplyDBFromServiceManager(Sel(i))
                        End If
                    Next
                End If
            End If
        End If


        ChoosePickEntries = Sel


        ' The result is cached even when it is Nothing, so a later call that asks for the cached
        ' selection still rebuilds.
        GSesh(tDynamicSelection) = Sel


    End Function

    ''' <summary>
    ''' True when the catalog, after expanding tenant consolidation and an exact auto-connect
    ''' catalog token, starts with one of the five picklist prefixes.
    ''' </summary>
    Public Function IsMultiCatPicklist() As Boolean

        Dim Cat As String, IsPicklist As Boolean

        Cat = CStr(MapNull(GetSQLCESafeValue(Me.RawData, "Catalog"), ""))
        Cat = ApplyTenantConsolidation(Cat)

        If Cat = "@AUTO_CONN_CATALOG@" Then Cat = GSesh("@AUTO_CONN_CATALOG@")

        IsPicklist = Cat Like "PICKLISTM=*" Or Cat Like "PICKLISTA=*" _
              Or Cat Like "PICKLISTMDSN=*" Or Cat Like "PICKLISTACACHE=*" _
              Or Cat Like "PICKLISTMCACHE=*"

        IsMultiCatPicklist = IsPicklist

    End Function

    ''' <summary>
    ''' Case-insensitive replacement of the tenant consolidation token with its session value. The
    ''' parameter is ByVal, so the caller's string is untouched.
    ''' </summary>
    Private Function ApplyTenantConsolidation(Data As String) As String
        Data = Replace(Data, "@TENANT_CONSOLIDATION@", GSesh("@TENANT_CONSOLIDATION@"), , , CompareMethod.Text)
        Return Data
    End Function

    ''' <summary>
    ''' True only for the PICKLISTA= prefix. A PICKLISTACACHE= catalog does not match here, because
    ''' its tenth character is C rather than =.
    ''' </summary>
    Public Function IsMultiCatPicklistAuto() As Boolean
        Return Replace(ApplyTenantConsolidation(CStr(RawData.Fields("Catalog").Value)), "@AUTO_CONN_CATALOG@", GSesh("@AUTO_CONN_CATALOG@")) Like "PICKLISTA=*"
    End Function


    Public Function IsMultiCatCachedPicklistAuto() As Boolean
        Return Replace(ApplyTenantConsolidation(CStr(RawData.Fields("Catalog").Value)), "@AUTO_CONN_CATALOG@", GSesh("@AUTO_CONN_CATALOG@")) Like "PICKLISTACACHE=*"
    End Function

    ''' <summary>
    ''' False when the feature is off, because the result is then never assigned.
    ''' </summary>
    Public Function IsTenantConsolidationConnection() As Boolean

        If FeatureSupported(42) Then
            IsTenantConsolidationConnection = CBool(MapNull(RawData.Fields("extra_1_int").Value, False))
        End If

    End Function

    ''' <summary>
    ''' Shows the driver's property list for this connection, with any password inside Extended
    ''' Properties masked. The plug-in object is created by ProgID and returns the properties as a
    ''' recordset.
    ''' </summary>
    Public Sub ConnectionProperties()
        Dim oConnectionExt As Object, rst As ADODB.Recordset
        Dim i As Integer, Prefix As String, Sfx As String
        oConnectionExt = CreateObject("PLPLUGA.PLConnectionExt")
        rst = oConnectionExt.ConnectionProps(ConnectionString)
        rst.Sort = "name"
        With rst
            .Find("Name = 'Extended Properties'")
            If Not (.EOF And .BOF) Then
                'UPGRADE_WARNING: Couldn't resolve default property of object .Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                i = InStr(UCase(.Fields("Value").Value), "PWD=")
                ' Masking example: for 'DSN=x;PWD=abc;UID=u', PWD= is found at 7, so Prefix is
                ' 'DSN=x;' and Sfx is 'PWD=abc;UID=u'. The first ; in Sfx is at 8, which gives
                ' 'PWD=*******;UID=u'. A ; at position 5 means an empty password, which is left as
                ' is; with no ; the mask runs to the end.
                If i > 0 Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object .Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Prefix = Left(.Fields("Value").Value, i - 1)
                    'UPGRADE_WARNING: Couldn't resolve default property of object .Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Sfx = Mid(.Fields("Value").Value, i)
                    i = InStr(Sfx, ";")
                    If i = 5 Then
                        Sfx = Sfx
                    ElseIf i > 0 Then
                        Sfx = Left(Sfx, 4) & "*******" & Mid(Sfx, i)
                    Else
                        Sfx = Left(Sfx, 4) & "*******"
                    End If
                    'UPGRADE_WARNING: Couldn't resolve default property of object .Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    .Fields("Value").Value = Prefix & Sfx
                End If
            End If

            ' Commits the edited field on the recordset before it is shown.
            rst.Update()

            rst.MoveFirst()

        End With

        ' Shows up to 1000 rows under a caption built from two labels.
        ShowSampleData(rst, GLOB.AXLentAdmin.GetLabel("OBJ_CONNECTION") + " " + GLOB.AXLentAdmin.GetLabel("OBJ_PROPERTIES"), 1000, False)

        ' UPGRADE_NOTE: Object rst may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'

        If rst IsNot Nothing Then
            If rst.State = ADODB.ObjectStateEnum.adStateOpen Then
                rst.Close()
            End If
            rst = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Checks view and import rights, runs ElgnodChk when a company exists, then imports with this
    ''' connection's ID, name and parent type name; Parent must be set.
    ''' </summary>
    Public Sub ImportReport()
        AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.SAConnectionView, PLLIB.eSecuredActions.SAConnectionImportReports})

        If IsCompanyCreated() Then
            ElgnodChk()
        End If

        ImportEvdaviaReport(ID, Name, Parent.Name, "", "", False, "", False)
    End Sub

    ''' <summary>
    ''' Raises when the action is not allowed. A single action is wrapped into an array.
    ''' SecurityAssertionFCE then gets the action list, and SecurityAssertionACE gets this row's ID
    ''' and name, or OverrideID with an empty name when one is given.
    ''' </summary>
    Public Sub AssertPermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = -1) Implements PLLIB.IPermissionCheck.AssertPermissionCheck

        If Not IsArray(Action) Then
            Action = New Object() {Action}
        End If

        If OverrideID = -1 Then
            SecurityAssertionFCE(GSECURER_CON, Action)
        Else
            SecurityAssertionFCE(GSECURER_CON, Action)
        End If

        If OverrideID = -1 Then
            SecurityAssertionACE(GSECURER_CON, ID, Action, Name)
        Else
            SecurityAssertionACE(GSECURER_CON, OverrideID, Action, "")
        End If

    End Sub

    ''' <summary>
    ''' Non-raising form of the check: any error from the assertion, not only a refusal, turns into
    ''' False.
    ''' </summary>
    Public Function PermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = -1) As Boolean Implements PLLIB.IPermissionCheck.PermissionCheck
        On Error Resume Next
        AssertPermissionCheck(Action, OverrideID)
        PermissionCheck = (Err.Number = 0)
    End Function

    ''' <summary>
    ''' Prompts for a name and creates an empty container of the given type. The prompt returns an
    ''' array whose first element is the name; an empty name or a cancelled prompt gives False. The
    ''' last argument lets planner-backed types default their child containers to the SQL planner.
    ''' </summary>
    Private Function UserAddJoin(ByVal TType As CXLentContainer.eContainerTypes) As Object
        Dim Name
        With GLOB.AXLentAdmin
            Name = UserSelectMultiple(Nothing, False, modPLGUI.enumSelectMode.eSelectSpecial, .GetLabel("SPECIFY_NAME_FOR_ITEM", .GetLabel("OBJ_CONTAINER")), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
        End With
        'UPGRADE_NOTE: DoEvents was upgraded to System.Windows.Forms.Application.DoEvents. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        System.Windows.Forms.Application.DoEvents()
        Dim ContainerCreateType As CXLentContainer.eContainerTypes = TType
        If IsArray(Name) Then
            Name = Name(LBound(Name))
            If Name > "" Then 'ADD + EDIT CONTAINER
                UserAddJoin = modIxsaNixContainer.CreateBlankContainer(Me, CStr(Name), ContainerCreateType, "", True, ShouldDefaultChildContainersToSQLPlanner())
            Else
                UserAddJoin = False
            End If
        Else
            UserAddJoin = False
        End If

    End Function

    ''' <summary>
    ''' Lets the user pick tables or views from the connection's schema and creates containers for
    ''' the selection through CreateContainers. The schema browser gets this connection's string,
    ''' the parent's sql_standard_id, the session timeout, and a driver quirk derived from the
    ''' parent type's name. REST types also get a SQL planner and are created in bulk.
    ''' </summary>
    Private Function UserAddTableOrView(ByVal SchemaType As CXLentSchema.eSchemaType) As Object

        Dim tSchema As New CXLentSchema, tBrow As PLLIB.IBrowsable, AddList
        Dim ReturnedContainerType As CXLentContainer.eContainerTypes
        Dim AddBulk As Boolean
        ' UPGRADE_NOTE: connType was upgraded to connType_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim connType_Renamed As String

        tBrow = tSchema
        With tSchema
            ' Under IsBICore the schema is told the connection type ID, which is loaded through
            ' MyConnectionType.
            If IsBICore() Then .ConnectionTypeID = MyConnectionType.ID
            ' Requires Parent, whose sql_standard_id is handed to the schema browser.
            .SQLStandardID = Parent.RawData.Fields("sql_standard_id").Value
            .ConnectionString = ConnectionString
            .CommandTimeout = GSesh("SQLExecTimeoutDefault")
            .SchemaType = SchemaType
            .UsingPastelAutoConnectionSystem = IsPVSAutoConnect

            If Not Me.Parent Is Nothing Then
                ' UPGRADE_WARNING: Couldn't resolve default property of object .Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                connType_Renamed = Me.Parent.Name
                ' UPGRADE_WARNING: Couldn't resolve default property of object GetProblematicDriverIDFromName(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                .ProblematicDriver = GetProblematicDriverIDFromName(connType_Renamed)
                If .ProblematicDriver = CXLentSchema.enumProblematicConnectionDriver.eRESTAPI Then
                    .SQLPlannerObject = GetSQLPlannerWorker()
                End If
            End If

        End With

        ' Refresh runs the schema query over the configured connection; the chooser then shows the
        ' catalog, schema and type columns at fixed widths.
        tBrow.Refresh()
        'SELECT TABLES/VIEWS
        AddList = UserSelectMultiple(tBrow, True, modPLGUI.enumSelectMode.eSelectMultipleButNotAll, GLOB.AXLentAdmin.GetLabel("ACT_PUBLISH_DATA"), New Object() {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_TYPE"}, , mdiMain, , , New Object() {6000, 4000, 2000, 1200, 1200, 1200})
        'UPGRADE_NOTE: DoEvents was upgraded to System.Windows.Forms.Application.DoEvents. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        System.Windows.Forms.Application.DoEvents()

        If IsArray(AddList) Then
            If IsRESTAPIConnTyp() Then
                AddBulk = True
            Else
                AddBulk = False
            End If
            ' Narrows the schema browser to the chosen IDs, so CreateContainers walks only the
            ' selection, starting at the first row.
            tSchema.IsInFilter("id", AddList)
            If Not (tBrow.EOF And tBrow.BOF) Then
                tBrow.MoveFirst()
                UserAddTableOrView = CreateContainers(UpgradeSupport.PLLIBICast_definst.CastXBrowsable(Me), tBrow, Parent.RawData.Fields("sql_standard_id").Value, AddBulk)
            End If
        Else
            UserAddTableOrView = False
        End If

        tSchema = Nothing
        tBrow = Nothing


    End Function

    ''' <summary>
    ''' Same flow as UserAddTableOrView but for cubes. It creates one container from the first
    ''' matching cube row and uses CUBE_NAME as both the container name and its source.
    ''' </summary>
    Private Function UserAddCube() As Object
        Dim tSchema As New CXLentSchema, tBrow As PLLIB.IBrowsable, AddList
        Dim ReturnedContainerType As CXLentContainer.eContainerTypes

        tBrow = tSchema
        With tSchema
            .SQLStandardID = Parent.RawData.Fields("sql_standard_id").Value
            .ConnectionString = ConnectionString
            .CommandTimeout = GSesh("SQLExecTimeoutDefault")
            .SchemaType = CXLentSchema.eSchemaType.eCubes
            .UsingPastelAutoConnectionSystem = IsPVSAutoConnect
        End With

        tBrow.Refresh()
        'SELECT TABLES/VIEWS
        AddList = UserSelectMultiple(tBrow, True, modPLGUI.enumSelectMode.eSelectMultipleButNotAll, GLOB.AXLentAdmin.GetLabel("ACT_PUBLISH_DATA"), New Object() {"CATALOG_NAME", "DESCRIPTION", "CUBE_TYPE"}, , mdiMain, , , New Object() {6000, 4000, 2000, 1200, 1200, 1200})
        'UPGRADE_NOTE: DoEvents was upgraded to System.Windows.Forms.Application.DoEvents. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        System.Windows.Forms.Application.DoEvents()


        If IsArray(AddList) Then
            tSchema.IsInFilter("id", AddList)
            If Not (tBrow.EOF And tBrow.BOF) Then
                tBrow.MoveFirst()
                UserAddCube = modIxsaNixContainer.CreateBlankContainer(UpgradeSupport.PLLIBICast_definst.CastXBrowsable(Me), CStr(tBrow.RawData.Fields("CUBE_NAME").Value), _
                                                                                 CXLentContainer.eContainerTypes.eCube, CStr(tBrow.RawData.Fields("CUBE_NAME").Value), True, False)
            End If
        Else
            UserAddCube = False
        End If

        tSchema = Nothing
        tBrow = Nothing

    End Function


    Private Function UserAddTable() As Object
        UserAddTable = UserAddTableOrView(CXLentSchema.eSchemaType.eContainer)
    End Function

    Private Function UserAddView() As Object
        UserAddView = UserAddTableOrView(CXLentSchema.eSchemaType.eContainerView)
    End Function

    Private Function UserAddSQLJoin() As Object
        UserAddSQLJoin = UserAddJoin(CXLentContainer.eContainerTypes.eJoin)
    End Function

    Private Function UserAddERModelJoin() As Object
        'this adds a blank model into the repository
        UserAddERModelJoin = UserAddJoin(CXLentContainer.eContainerTypes.eERModel)
    End Function

    ''' <summary>
    ''' Prompts for a name, then for a stored procedure through UserSelectSP. A stored-procedure
    ''' container, with the procedure as its source, is created only when both are non-empty.
    ''' </summary>
    Private Function UserAddSP() As Object
        Dim Name
        Dim SP As String
        With GLOB.AXLentAdmin
            Name = UserSelectMultiple(Nothing, False, modPLGUI.enumSelectMode.eSelectSpecial, .GetLabel("SPECIFY_NAME_FOR_ITEM", .GetLabel("OBJ_CONTAINER")), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
        End With
        'UPGRADE_NOTE: DoEvents was upgraded to System.Windows.Forms.Application.DoEvents. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        System.Windows.Forms.Application.DoEvents()
        Dim ContainerCreateType As CXLentContainer.eContainerTypes = CXLentContainer.eContainerTypes.eStoredProc
        If IsArray(Name) Then
            Name = Name(LBound(Name))
            If Name > "" Then 'ADD + EDIT SP
                SP = UserSelectSP()
                If SP > "" Then
                    UserAddSP = modIxsaNixContainer.CreateBlankContainer(Me, CStr(Name), ContainerCreateType, SP, True, False)
                Else
                    UserAddSP = False
                End If
            Else
                UserAddSP = False
            End If
        Else
            UserAddSP = False
        End If


    End Function

    ''' <summary>
    ''' Same as UserAddJoin, using the SQL query container type.
    ''' </summary>
    Private Function UserAddSQLQuery() As Object
        Dim Name
        With GLOB.AXLentAdmin
            Name = UserSelectMultiple(Nothing, False, modPLGUI.enumSelectMode.eSelectSpecial, .GetLabel("SPECIFY_NAME_FOR_ITEM", .GetLabel("OBJ_CONTAINER")), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
        End With
        'UPGRADE_NOTE: DoEvents was upgraded to System.Windows.Forms.Application.DoEvents. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        System.Windows.Forms.Application.DoEvents()
        Dim ContainerCreateType As CXLentContainer.eContainerTypes = CXLentContainer.eContainerTypes.eSQLQuery
        If IsArray(Name) Then
            Name = Name(LBound(Name))
            If Name > "" Then 'ADD + EDIT CONTAINER
                UserAddSQLQuery = modIxsaNixContainer.CreateBlankContainer(Me, CStr(Name), ContainerCreateType, "", True, ShouldDefaultChildContainersToSQLPlanner())
            Else
                UserAddSQLQuery = False
            End If
        Else
            UserAddSQLQuery = False
        End If

    End Function


    ''' <summary>
    ''' Opens the SQL debug window for this connection. Without EditObject the form is run through
    ''' Application.Run and the function returns Nothing. With an EditObject it is shown as a
    ''' maximised dialog, and its SQL is returned only when the user applies the changes.
    ''' </summary>
    Public Function DirectQuery(Optional ByRef EditObject As PLLIB.IBrowsable = Nothing, Optional ByVal ContainerEdit As Boolean = False, Optional ByVal ExpressionEdit As Boolean = False, Optional ByVal DefaultSQL As String = "", _
                                Optional ByRef QueryGovLimit As Integer = -1, Optional ByRef ResultSampleSize As Integer _
                                = -1, Optional ByVal SourceField As String = "", Optional ByVal ShowResults As Boolean = True, Optional ByVal ETLEditMode As Boolean = False, Optional ByVal ConnectionEditMode As Boolean = False, Optional ByVal ContainerEditMode As Boolean = False) As String

        Dim f As frmSQLDebug

        ' Only view rights are needed, checked through the IPermissionCheck cast.
        XCast.CastIPermissionCheck(Me).AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.SAConnectionView}, -1)

        f = New frmSQLDebug
        With f
            .SourceField = SourceField
            .QueryGovLimit = QueryGovLimit
            .SampleSize = ResultSampleSize
            .ContainerEditMode = ContainerEdit
            .ExpresionEditMode = ExpressionEdit
            .ETLEditMode = ETLEditMode
            .ConnectionEditMode = ConnectionEditMode
            .ContainerEditMode = ContainerEditMode
            .EditObject = EditObject
            .ShowResults = ShowResults

            .ConnectionName = Name
            .ConnString = ConnectionString
            ' Connections using the CE provider get a server-side cursor and all others a
            ' client-side one; see UseCursorTypeOnDataQueries.
            .CursorLocation = UseCursorTypeOnDataQueries()
            .IsPVSAutoConnect = IsPVSAutoConnect

            ' Skips both 0 and CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL.
            If Me.RequestedIsolationLevel() <> 0 AndAlso Me.RequiresIsolationLevelToBeSet Then
                .IsolationLevel = Me.RequestedIsolationLevel()
            End If

            ' Without a Parent, the SQL standard, async support and type name are looked up by
            ' joining connection_info to connection_type on this ID; with a Parent they are read
            ' from its record.
            If Me.Parent Is Nothing Then
                .SQLStdID = GData.GetDataValue("SELECT sql_standard_id FROM connection_type ct INNER JOIN connection_info ci ON ct.id = ci.connection_type_id WHERE ci.id = " & ID)
                .AsyncExec = GData.GetDataValue("SELECT supports_async_exec FROM connection_type ct INNER JOIN connection_info ci ON ct.id = ci.connection_type_id WHERE ci.id = " & ID)

                Dim CTName As String = GData.GetDataValue("SELECT ct.name FROM connection_type ct INNER JOIN connection_info ci ON ct.id = ci.connection_type_id WHERE ci.id = " & ID)
                ' Type names matching this pattern get the SQL planner here, the counterpart of
                ' IsProvidexConnTyp in the Parent branch.
                If CTName Like "*MAS 90*" Then
                    .UseSQLPlannerForExec = True
                    .SQLPlannerObject = GetSQLPlannerWorker()
                End If
            Else
                .SQLStdID = Parent.RawData.Fields("sql_standard_id").Value
                .AsyncExec = CBool(MapNull(Parent.RawData.Fields("supports_async_exec").Value, False))
                If XCast.CastXConTyp(Me.Parent).IsProvidexConnTyp Then
                    .UseSQLPlannerForExec = True
                    .SQLPlannerObject = GetSQLPlannerWorker()
                End If
            End If

            ' The default SQL is loaded when given, and always in edit mode, even when it is
            ' empty.
            If DefaultSQL > "" Or EditObject IsNot Nothing Then
                .SQL = DefaultSQL
            End If

            ' Connection variables are loaded into GWSVariables before the window opens; errors
            ' are only logged.
            CacheAllConnectionVariables(True)

            modContentLinks.Load(f)


            If EditObject Is Nothing Then

                System.Windows.Forms.Application.Run(f)

            Else

                ' In edit mode the close, maximise and minimise items are removed from the system
                ' menu and the file menus are hidden, leaving the edit buttons as the way out.
                modControlBox.HideControlBoxMenu(.Handle.ToInt32, modControlBox.eControlBoxItems.SC_CLOSE)
                modControlBox.HideControlBoxMenu(.Handle.ToInt32, modControlBox.eControlBoxItems.SC_MAXIMIZE)
                modControlBox.HideControlBoxMenu(.Handle.ToInt32, modControlBox.eControlBoxItems.SC_MINIMIZE)

                .fraEditButtons.Visible = True
                .mnuSave.Visible = False
                .mnuSaveAs.Visible = False
                .mnuOpen.Visible = False
                .mnuDiv1.Visible = False
                .mnuFile.Visible = False

                .Text = IIf(ContainerEdit, GLOB.AXLentAdmin.GetLabel("ACT_EDIT_ITEM", GLOB.AXLentAdmin.GetLabel("OBJ_CONTAINER") & " : "), _
                             IIf(ExpressionEdit, GLOB.AXLentAdmin.GetLabel("ACT_EDIT_ITEM", GLOB.AXLentAdmin.GetLabel("OBJ_EXPRESSION") & " : "), "")) & EditObject.Name


                .WindowState = FormWindowState.Maximized
                .ShowDialog()

                ' Only applied changes set the result; otherwise the function returns Nothing.
                If .MustApplyChanges Then DirectQuery = .SQL

                ' UPGRADE_NOTE: Object f may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                f.Close()

            End If
        End With

        ' UPGRADE_NOTE: Object f may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        f = Nothing

    End Function

    ''' <summary>
    ''' ANDs a new condition onto the recordset's current filter. When no filter is set (compared as
    ''' the string form of adFilterNone), the new condition becomes the whole filter. Example:
    ''' filter 'a = 1' plus 'b = 2' gives 'a = 1 AND (b = 2)'.
    ''' </summary>
    Public Sub AddToFilter(ByVal NewFilter As String)
        If CStr(rstData.Filter) = CStr(ADODB.FilterGroupEnum.adFilterNone) Then
            rstData.Filter = NewFilter
        Else
            ' UPGRADE_WARNING: Couldn't resolve default property of object rstData.Filter. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            rstData.Filter = rstData.Filter & " AND (" & NewFilter & ")"
        End If
    End Sub


    ''' <summary>
    ''' -1 when the OLAP feature is off or the column is Null. Refresh selects olap_type_id only
    ''' under the same feature test.
    ''' </summary>
    Public Function OlapTypeID() As Integer

        If FeatureSupported(21) Then
            OlapTypeID = MapNull(RawData.Fields("olap_type_id").Value, -1)
        Else
            OlapTypeID = -1
        End If

    End Function

    ''' <summary>
    ''' Strips an optional ENCRYPT: prefix (8 characters, so the cipher text starts at position 9),
    ''' then decrypts with the shared key.
    ''' </summary>
    Private Function Decrypt(ByVal EncString As String) As String


        Dim ourCipher As New clsBlowfish


        If Left(EncString, 8) = "ENCRYPT:" Then
            EncString = Mid(EncString, 9)
        End If

        EncString = ourCipher.DecryptString(EncString, PSWD_ENCRYPT_KEY, False)

        ' UPGRADE_NOTE: Object ourCipher may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        ourCipher = Nothing

        Return EncString


    End Function

    ''' <summary>
    ''' Encrypts with the shared key and adds the ENCRYPT: prefix, the marker that ConnectionString,
    ''' GetSQLPlannerWorker and EncryptPassword test for.
    ''' </summary>
    Private Function Encrypt(ByVal EncString As String) As String


        Dim ourCipher As New clsBlowfish
        EncString = ourCipher.EncryptString(EncString, PSWD_ENCRYPT_KEY, False, 10)
        EncString = "ENCRYPT:" & EncString

        ' UPGRADE_NOTE: Object ourCipher may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        ourCipher = Nothing

        Return EncString


    End Function

    ''' <summary>
    ''' Returns the stored form of a password. Ordinary text is encrypted; empty values, tokens
    ''' shaped @...@ and values already prefixed ENCRYPT: are returned unchanged. Raises
    ''' PASSWORD_TOO_LONG when the plain text is longer than MaxLen.
    ''' </summary>
    Friend Function EncryptPassword(ByVal Pswd As String, ByVal MaxLen As Integer) As String

        Dim ResPswd As String, EncPswd As String

        ResPswd = Pswd
        EncPswd = Encrypt(Pswd)

        ' Example with MaxLen 100: 'secret' becomes 'ENCRYPT:' plus cipher text,
        ' '@AUTO_CONN_PASSWORD@' and '' come back as given, and a 101-character password raises.
        ' The length is checked on the plain text, before encryption adds to it.
        If Not (Pswd Like "@*@") And (Pswd > "") And Not (Pswd Like "ENCRYPT:*") Then
            If Len(Pswd) > MaxLen Then
                GLOB.AXLentAdmin.Errors("PASSWORD_TOO_LONG").RaiseMe()
            Else
                ResPswd = EncPswd
            End If
        End If

        EncryptPassword = ResPswd


    End Function

    ''' <summary>
    ''' Launches the date dimension tool. Types whose IsPervasiveConnTyp is set use a fixed table
    ''' name; others use the DateDimTableRequiredName session setting.
    ''' </summary>
    Public Sub DateDimTool()
        Dim IsPervasive As Boolean
        Dim ctyp As CXLentConTyp = Me.MyConnectionType
        IsPervasive = XCast.CastXConTyp(ctyp).IsPervasiveConnTyp
        LaunchDateDimTool(ID, CStr(IIf(IsPervasive, "ixmerix_date_dim", GSesh("DateDimTableRequiredName"))))
    End Sub

    Public Sub WarehouseMappingTool()
        LaunchWarehouseMappingTool(ID)
    End Sub

    Public Sub WarehouseToolBox()
        LaunchWarehouseToolBox(ID)
    End Sub

    ''' <summary>
    ''' Runs the on-connect script, if there is one, as a batch on a new CData for this connection.
    ''' Comments are removed first, and the script is split into statements at each '&gt;&gt;'.
    ''' </summary>
    Public Sub ExecuteOnConnectScript()
        If OnConnectScript > "" Then
            Dim execData As CData = Me.ConnectionExec()
            Dim X As Object
            X = Split(RemoveScriptComments(OnConnectScript), ">>")
            execData.ExecConditionalTransactionBatch(X, False, "Progress", False, "", False, False, 0, False)
            execData = Nothing
        End If
    End Sub

    Public Sub CacheAllConnectionVariables(Optional ByVal IgnoreErrors As Boolean = True)
        'Caches all connection variables
        If IgnoreErrors Then
            On Error GoTo SKIP
        End If

        If Me.UseConnectionVariableCaching Then
            ' The shared variable session is created on first use.
            If GWSVariables Is Nothing Then GWSVariables = New CSession()

            Dim connData As CData = Me.ConnectionExec(), rs As ADODB.Recordset
            If DoesTableExist("ws_variables", connData.Connection) Then
                rs = connData.GetDataRecordset("SELECT code, var_value, ttype FROM ws_variables")
                With rs
                    Do While Not .EOF
                        ' ttype 1 means var_value is a query: it is run on this connection and its
                        ' scalar result is stored. Any other ttype stores var_value itself.
                        ' Example: code REGION with ttype 0 and value North stores North under
                        ' @REGION@.
                        If MapNull(.Fields("ttype").Value, 0) = 1 Then
                            GWSVariables("@" & .Fields("code").Value & "@") = MapNull(connData.GetDataValue(CStr(MapNull(.Fields("var_value").Value, ""))), "")
                        Else
                            GWSVariables("@" & .Fields("code").Value & "@") = MapNull(.Fields("var_value").Value, "")
                        End If
                        .MoveNext()
                    Loop
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                End With
                rs = Nothing
            End If

        End If
        ' Skips the logging block on success.
        Exit Sub

SKIP:
        If GLOB IsNot Nothing Then
            If GLOB.Logger IsNot Nothing Then
                GLOB.Logger.LogMessage("Attempt ws_variable caching failed : " & Err.Description)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Drops any database of that name before creating it, so each ConnectionString call rebuilds
    ''' it from the current server and catalog values.
    ''' </summary>
    Private Sub SetUpPVDB(ByVal PVDBName As String, ByVal DDFs As String, ByVal DATs As String)
        TryDropSAASPVDB(PVDBName)
        TryCreateSAASPVDB(PVDBName, DDFs, DATs)
    End Sub


    ''' <summary>
    ''' Returns the last '::' part of the first ';'-separated entry that follows the catalog's first
    ''' ';'. Example: 'PICKLISTM=x;A::db1;B::db2' gives db1. A catalog with no ';' returns an empty
    ''' string. When IsSimplyAccountingConnectionType is True, it also sets the session's
    ''' auto-connect catalog from that entry.
    ''' </summary>
    Public Function GetFirstDatabaseInMultiPicklist() As String
        Dim FirstDataBase As String, Cat As String, i As Integer, Catalogs As Object, Record As Object, FirstRecord As String

        Cat = Me.Catalog

        i = InStr(Cat, ";")
        If i > 0 Then
            Cat = Mid(Cat, i + 1)
            Catalogs = Split(Cat, ";")
            FirstRecord = Catalogs(LBound(Catalogs))
            Record = Split(FirstRecord, "::")
            FirstRecord = Record(UBound(Record))
            If IsSimplyAccountingConnectionType() Then
                ConnectTo2Simply(FirstRecord, FirstRecord, "")
            End If
            FirstDataBase = FirstRecord
        End If

        GetFirstDatabaseInMultiPicklist = FirstDataBase

    End Function

    ''' <summary>
    ''' Lists the views recorded for this connection by the metadata set and keeps those that still
    ''' exist. It lets the user pick, then drops each picked view after checking again that it
    ''' exists. When nothing is left to drop, a message says so.
    ''' </summary>
    Public Sub PurgeViewsCreatedByMetaDataSet()

        Dim Views As Object, i As Integer, SelectedViews As Object, Sql As String, BViews As Object
        Dim tBrow As PLLIB.IBrowsable

        Views = GetMetaDataCreatedViewList(ID)

        If IsArray(Views) Then
            For i = LBound(Views) To UBound(Views)
                ' Each ConnectionExec access builds a new CData, so each check and drop runs
                ' through its own configured executor.
                If ConnectionExec.DoesViewExist(Views(i)) Then
                    BViews = AddToArray(BViews, Views(i))
                End If
            Next
            If IsArray(BViews) Then
                tBrow = ArrayToIBrowsable(Array1DTo2D(BViews, True), New Object() {"name"})
                SelectedViews = UserSelectMultiple(tBrow, False, modPLGUI.enumSelectMode.eSelectAllNone, GLOB.AXLentAdmin.GetLabel("SELECT_VIEWS_DELETE"), Nothing, Nothing, Nothing, 0, "", New Object() {4500, 3500}, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
                If IsArray(SelectedViews) Then
                    For i = LBound(SelectedViews) To UBound(SelectedViews)
                        If ConnectionExec.DoesViewExist(SelectedViews(i)) Then
                            ' View names are placed into the DROP VIEW statement exactly as they
                            ' were listed.
                            Sql = "DROP VIEW " & SelectedViews(i)
                            ConnectionExec.ExecTransaction(Sql)
                        End If
                    Next
                End If
            Else
                modMain.MsgBox(GLOB.AXLentAdmin.GetLabel("MSG_NO_VIEWS_TO_DROP"), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("HEAD_NO_VIEWS"), "", 0)
            End If
        Else
            modMain.MsgBox(GLOB.AXLentAdmin.GetLabel("MSG_NO_VIEWS_TO_DROP"), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("HEAD_NO_VIEWS"), "", 0)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the cursor location for data queries: server-side when the format column names the
    ''' CE OLE DB provider (compared case-insensitively), client-side otherwise.
    ''' </summary>
    Friend Function UseCursorTypeOnDataQueries() As ADODB.CursorTypeEnum
        Dim ConType As String
        Dim IsSQLCE As Boolean


        ConType = CStr(MapNull(Me.RawData.Fields("format").Value, ""))

        IsSQLCE = InStr(UCase(ConType), UCase("Microsoft.SQLSERVER.CE.OLEDB.3.5")) <> 0

        'EXPLANATION FOR SQLCE + SQLCEHACKS MODE - THE SQLCE OLEDB DRIVER HAS A NASTY SIDE-EFFECT - NL DB QUERIES TERMINATE PREMATURELY THE ORIGINAL EXEC QUERY WHEN CURSOR TYPE IS NOT SET TO SERVER - SO THIS IS THE WORK-AROUND.
        If IsSQLCE Then
            UseCursorTypeOnDataQueries = ADODB.CursorLocationEnum.adUseServer
        Else
            UseCursorTypeOnDataQueries = ADODB.CursorLocationEnum.adUseClient
        End If

    End Function

    ''' <summary>
    ''' True when the format column contains the tested marker in any case. The format is the type's
    ''' template, or 'BRIDGED' when Refresh substituted it.
    ''' </summary>
    Friend Function IsMYOBConnectionType() As Boolean
        Dim ConType As String, IsMYOB As Boolean

        ConType = CStr(MapNull(Me.RawData.Fields("format").Value, ""))

        IsMYOB = InStr(UCase(ConType), UCase("TYPE=MYOB")) <> 0

        IsMYOBConnectionType = IsMYOB


    End Function


    ''' <summary>
    ''' Case-insensitive substring test on the format column; IsProvidexConnectionType combines it
    ''' with the next test.
    ''' </summary>
    Friend Function IsMAS90ConnectionType() As Boolean
        Dim ConType As String

        ConType = CStr(MapNull(Me.RawData.Fields("format").Value, ""))

        IsMAS90ConnectionType = InStr(UCase(ConType), UCase("MAS 90")) <> 0
    End Function

    Friend Function IsMAS200ConnectionType() As Boolean
        Dim ConType As String

        ConType = CStr(MapNull(Me.RawData.Fields("format").Value, ""))

        IsMAS200ConnectionType = InStr(UCase(ConType), UCase("MAS 200")) <> 0
    End Function

    Friend Function IsProvidexConnectionType() As Boolean
        IsProvidexConnectionType = IsMAS90ConnectionType() Or IsMAS200ConnectionType()
    End Function

    ''' <summary>
    ''' Reads the parent type's flag; without a Parent the result is False.
    ''' </summary>
    Friend Function IsRESTAPIConnTyp() As Boolean

        Dim ContainerParent As CXLentConTyp

        If Not (Me.Parent Is Nothing) Then
            ContainerParent = XCast.CastXConTyp(Me.Parent)
            If ContainerParent.IsRESTAPIConnTyp Then
                IsRESTAPIConnTyp = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Like IsRESTAPIConnTyp, but without a Parent it loads all connection types, seeks the row's
    ''' connection_type_id (a Null becomes 0) and asks that record.
    ''' </summary>
    Friend Function IsRESTAPIConnTyp2() As Boolean
        ' THIS VERSION VALIDATES THAT THE CONNECTION TYPE EXISTS IN THE CONNECTION TYPE TABLE

        Dim TypeID As Integer, ContainerParent As CXLentConTyp

        If Not (Me.Parent Is Nothing) Then
            ContainerParent = XCast.CastXConTyp(Me.Parent)
            If ContainerParent.IsRESTAPIConnTyp Then
                IsRESTAPIConnTyp2 = True
            End If
        Else
            TypeID = MapNull(Me.RawData.Fields("connection_type_id").Value, 0)

            Dim SearchFilter As IBrowsable = New CXLentConTyp
            With SearchFilter
                .Refresh()
                .SSeek(TypeID)
            End With

            IsRESTAPIConnTyp2 = XCast.CastXConTyp(SearchFilter).IsRESTAPIConnTyp
            SearchFilter = Nothing

        End If


    End Function

    ''' <summary>
    ''' Child containers default to the SQL planner only under the feature test, and only for
    ''' providex-format or REST types; otherwise the result is False.
    ''' </summary>
    Private Function ShouldDefaultChildContainersToSQLPlanner() As Boolean

        If FeatureSupported(43) Then
            If IsProvidexConnectionType() Then
                ShouldDefaultChildContainersToSQLPlanner = True
            End If

            If IsRESTAPIConnTyp() Then
                ShouldDefaultChildContainersToSQLPlanner = True
            End If
        End If


    End Function

    ''' <summary>
    ''' Compares the row's connection_type_id with the fixed ID 118; a Null becomes 0 and never
    ''' matches.
    ''' </summary>
    Friend Function IsSimplyAccountingConnectionType() As Boolean

        Dim TypeID As Integer

        TypeID = MapNull(Me.RawData.Fields("connection_type_id").Value, 0)
        IsSimplyAccountingConnectionType = TypeID = 118

    End Function

    ''' <summary>
    ''' True only under IsBICore, with an integrator present that reports integrated database
    ''' connections.
    ''' </summary>
    Private Function BridgedIntegratedConnectionsSupported() As Boolean
        Dim Val As Boolean = False

        If IsBICore() Then
            If Not GIntegrator Is Nothing Then
                Val = GIntegrator.FeatureSupport.UsesIntegratedDatabaseConnection
            End If
        End If

        Return Val
    End Function

    ''' <summary>
    ''' The extra_2_int flag, read only when bridged connections are supported; otherwise False.
    ''' </summary>
    Public Function IsIntegratedBridgedConnection() As Boolean
        Dim Value As Boolean = False

        If BridgedIntegratedConnectionsSupported() Then
            Value = CBool(MapNull(Me.RawData.Fields("extra_2_int").Value, False))
        End If

        Return Value
    End Function

    Public Function CanUsingIsolationLevels() As Boolean
        CanUsingIsolationLevels = FeatureSupported(49) And modFeatureSuport.SupportsIsolationLevels()
    End Function

    ''' <summary>
    ''' extra_3_int when isolation levels are available, otherwise the -2 sentinel; a Null column
    ''' also gives the sentinel. A stored 0 is returned as 0.
    ''' </summary>
    Public Function RequestedIsolationLevel() As Integer
        Return If(Me.CanUsingIsolationLevels, MapNull(Me.RawData.Fields("extra_3_int").Value, CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL), CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL)
    End Function

    ''' <summary>
    ''' True for any value other than the sentinel, including 0. DirectQuery also skips 0, but Parse
    ''' applies whatever this reports.
    ''' </summary>
    Public Function RequiresIsolationLevelToBeSet() As Boolean
        Return Not (Me.RequestedIsolationLevel = CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL)
    End Function

    ''' <summary>
    ''' Makes the VIP company's DSN when it is missing, or each time when the CreateVIPDSNEveryTime
    ''' setting (or Recreate) asks for it. Raises COULD_NOT_CREATE_VIP_DSN when it cannot be made.
    ''' </summary>
    Private Sub CreateOrConnectVIPDSN(ByVal Recreate As Boolean, ByVal SystemDSN As Boolean)
        Dim strDSN As String = Me.Name
        ' MapBlank defaults the setting to 1, so the DSN is rebuilt on every call unless
        ' CreateVIPDSNEveryTime holds another value. The DSN takes the connection's name and is
        ' built from its catalog and server.
        If Recreate Or CInt(MapBlank(GSesh("CreateVIPDSNEveryTime"), 1)) = 1 Or Not DoesDSNExist(strDSN) Then
            If Not CreateDSN(strDSN, "VIPGT ODBC DRIVER", New Object() {"DATABASE=" & Me.Catalog, "SERVER=" & Me.Server}) Then
                GLOB.AXLentAdmin.Errors("COULD_NOT_CREATE_VIP_DSN").RaiseMe(New Object() {strDSN})
            End If
        End If
    End Sub

    ''' <summary>
    ''' The database the accounting service manager serves for a company: a company folder or
    ''' company file (name.SAI, data in name.SAJ) is served under its company name.
    ''' </summary>
    Private Function GetSimplyDBFromServiceManager(ByVal Location As String) As String
        ' Example: 'C:\Data\Co1\' loses the trailing slash and gives Co1; 'C:\Data\Co1.SAI' gives
        ' Co1. Only the last path part is kept, and the extension check ignores case.
        Dim strName As String = Trim(Location)
        If Right(strName, 1) = "\" Or Right(strName, 1) = "/" Then strName = Left(strName, Len(strName) - 1)
        strName = System.IO.Path.GetFileName(strName)
        If UCase(Right(strName, 4)) = ".SAJ" Or UCase(Right(strName, 4)) = ".SAI" Then strName = Left(strName, Len(strName) - 4)
        Return strName
    End Function

    ''' <summary>
    ''' Opens the company through the service manager: its database becomes the session's
    ''' auto-connect catalog.
    ''' </summary>
    Private Sub ConnectTo2Simply(ByVal Location As String, ByVal Company As String, ByVal Password As String)
        ' An empty Location falls back to Company.
        GSesh("@AUTO_CONN_CATALOG@") = GetSimplyDBFromServiceManager(IIf(Location > "", Location, Company))
    End Sub

End Class
