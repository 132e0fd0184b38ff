Imports VB = Microsoft.VisualBasic
Imports PLLIB
Imports ADODB
Imports ObvoLor
Imports System.Math
Imports PLSERIAL
Imports System.Reflection
Imports GALVALIO
Imports System.Windows.Forms
Imports System.Text

''' <summary>
''' Represents the containers stored in the container table as a browsable, editable explorer node.
''' Refresh loads an updatable ADO recordset of containers filtered to the parent connection, and
''' ID, Name, RawData, the Is* type tests and the protection flags all read the current row of that
''' one shared recordset. The is_join column sets the container type. That type decides how
''' SourceExpr builds the SQL source, which edit fields are offered and which custom methods are
''' listed. Sampling, counting, parsing and field selection first cache the parent connection's
''' variables and run on-connect scripts, then substitute system and pass-through variables into the
''' source before executing it, optionally through a SQL planner worker. A two-character prot_stamp
''' guards container and expression editing, and it is changed through lock and unlock actions and
''' company-based pin codes.
''' </summary>
Friend Class CXLentContainer
    Implements IBrowsable, IEditable, IDeletable, IAddChildren, IDescribable, IDisplay, ICopy, IParseable, ICustomMethods, IPasteInto, IMoveable, IPermissionCheck, ISignalUI

    ''' <summary>
    ''' Holds the choices read from the find/replace dialog in ReplaceInAllExpressions. ReplaceWhat
    ''' and ReplaceWith are the text pair, matched without regard to case. Each Boolean switches on
    ''' one expression type (data fields, SQL, Excel formulae, pass-through variables) or one column
    ''' (name, Source, lookup, the container's own source) for the search.
    ''' </summary>
    Private Structure mudtReplaceOptions
        Dim ReplaceWith As String
        Dim ReplaceWhat As String
        Dim ReplaceNames As Boolean
        Dim ReplaceExcelFormulae As Boolean
        Dim ReplaceContainer As Boolean
        Dim ReplaceDataFields As Boolean
        Dim ReplaceSQLExpressions As Boolean
        Dim ReplaceLookups As Boolean
        Dim ReplacePassThroughVars As Boolean
        Dim ReplaceExpressionSource As Boolean
    End Structure

    ''' <summary>
    ''' Key passed to clsBlowfish.DecryptString in Decrypt, used for connection passwords stored
    ''' with the "ENCRYPT:" prefix.
    ''' </summary>
    Private Const PSWD_ENCRYPT_KEY As String = "<PASSWORD_ENCRYPTION_KEY>"
    Private Const SP_READY As Boolean = True
    ''' <summary>
    ''' Integer codes stored in the container.is_join column. eOLAPContainer is an alias of eCube,
    ''' so both read back as 6 and IsCube covers either name.
    ''' </summary>
    Public Enum eContainerTypes
        eTable = 0    '0 For standard data tables
        eJoin = 1    '1 For static Join CONTAINER types
        eView = 2    '2 For Views
        eERModel = 3    '3 For Joined CONTAINER types
        eStoredProc = 4    '4 Stored Procedure as container
        eSQLQuery = 5    '5 SQL Query which is parsed to create the source for the container
        eCube = 6
        eOLAPContainer = eCube
    End Enum

    Private Const ENCRYPT_KEY As String = "<ENCRYPTION_KEY>"
    ''' <summary>
    ''' Isolation-level value that GetSample and CountRows pass to GetDataSample when the parent
    ''' connection does not require an isolation level to be set.
    ''' </summary>
    Private Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = -2

    ''' <summary>
    ''' Updatable recordset of containers loaded by Refresh. Its current row is the container that
    ''' every row-based member reads, so callers must Refresh and then position it (SSeek,
    ''' MoveFirst, Find) before reading ID, Name, the type flags or the protection stamp.
    ''' </summary>
    Dim rstData As Recordset
    ''' <summary>
    ''' Parent connection node. Refresh uses its ID to filter rstData and its Level to set this
    ''' node's Level. GetSample, Parse, CountRows, Indexes and GetUserSelectFields cast it to a
    ''' connection, so those methods need it set.
    ''' </summary>
    Dim moParent As IBrowsable
    ''' <summary>
    ''' Expression list, created lazily by Children. Delete sets its IgnoreLockedStatus only when it
    ''' already exists.
    ''' </summary>
    Dim moChildren As IBrowsable
    ''' <summary>
    ''' Controlling form. ChangeContainerProtection calls its mnuRefresh_Click after saving a new
    ''' stamp, so UI must be assigned before any lock or unlock action runs.
    ''' </summary>
    Dim moUI As Object
    ''' <summary>
    ''' When True, GetUserSelectFields refreshes the schema but skips the selection dialog, resets
    ''' the flag to False and returns Nothing.
    ''' </summary>
    Dim mblnParseOnly As Boolean
    ''' <summary>
    ''' Depth in the explorer tree. Refresh sets it to the parent's Level plus one, or to 0 when
    ''' there is no parent.
    ''' </summary>
    Dim mlngExplorerLevel As Integer
    'Reason:           Include description in details retrieved - used for upgrades
    Public IncludeConnDescInDetails As Boolean
    ''' <summary>
    ''' Counts pending non-creator expression unlocks in UnLockContainerExpressions. A wrong pin
    ''' raises inside AssertCheckPinCode before the decrement, so each failed attempt leaves the
    ''' count one higher. Once the count passes 10, every later call raises UNLOCK_INTRUDER_DETECT
    ''' for the life of this object.
    ''' </summary>
    Dim mlngIntruderDetect As Integer
    ''' <summary>
    ''' Selects which pin GetPinCode builds: the container value unlocks the first stamp flag and
    ''' the expression value unlocks the second.
    ''' </summary>
    Public Enum ePinCodedObjectTypes
        ePinContainer = 1
        ePinExpression = 2
    End Enum

    ''' <summary>
    ''' Closes the recordset if it is still open. On Error Resume Next keeps teardown from raising
    ''' even when the recordset is in a bad state.
    ''' </summary>
    Private Sub Class_Terminate()
        On Error Resume Next
        If Not rstData Is Nothing Then
            If rstData.State = ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
    End Sub

    ''' <summary>
    ''' Entry point for adding an expression. It checks view and add-expression permissions, then
    ''' refuses when the expression flag is locked or the source is blank. Next it asks the user for
    ''' an expression type from those the container type supports and hands off to the matching
    ''' UserAdd* property. A return of -1 from the selector, or a type with no branch, leaves the
    ''' result as Nothing. Otherwise the result is whatever the chosen builder returns, which is
    ''' False when the user backs out of its prompts.
    ''' </summary>
    Public Function UserAdd() As Object Implements IAddChildren.UserAdd

        'CALLOUT:           This function provides the data building block's User Add functionality. It commences
        '                   the expression creation process when the user selects Add from the object
        '                   list.

        Dim vntExpressionTypes As Object
        Dim vntDescLong As Object
        Dim lngExpressionType As modIxsaNixExpr.eExpressionTypes
        'Action:
        '   This function now provides a vector for adding different expression types

        AssertPermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View, eSecuredActions.eDataBuildingBocks_ModTab_CanAddExpr}, -1)

        'Action:            Assert this is a protected container
        'Returns:           Error if container is locked
        AssertProtectedExpressions()
        ' Runs before the type prompt, so a container with a blank source, or one still holding
        ' the join placeholder, raises before the user is asked anything.
        AssertContainerReadyForAdd()

        ' Both the ID list and the long descriptions come from ContainerSourceType, so the offered
        ' types change with is_join. They are passed together to the selector as parallel
        ' arguments.
        vntExpressionTypes = modIxsaNixExpr.SupportedExprTypeIDs(ContainerSourceType)
        vntDescLong = modIxsaNixExpr.SupportedExprTypeDescsLong(ContainerSourceType)

        ' The selector's return value is the chosen type ID. The Select Case below treats -1 as a
        ' cancel and exits without adding anything.
        lngExpressionType = modOptionSelector.UserSelectOption(vntExpressionTypes, vntDescLong, GLL("PROMPT_SELECT_EXPR_TYPE"), "", "", "OK", "Cancel")
        ' Processes pending window messages so the selector has closed before the builder's own
        ' prompts open.
        System.Windows.Forms.Application.DoEvents()
        Select Case lngExpressionType

            Case -1
                Exit Function
            Case modIxsaNixExpr.eExpressionTypes.ePassThroughParam
                'Add PassThroughParameter expression
                UserAdd = UserAddPassThroughParam
            Case modIxsaNixExpr.eExpressionTypes.eExcelExpr
                UserAdd = UserAddExcelExpr
            Case modIxsaNixExpr.eExpressionTypes.eSQLExpr
                UserAdd = UserAddSQLExpr
            ' Raw field expressions come from the fields the user ticks in the source's schema,
            ' through GetUserSelectFields and CreateExpressions.
            Case modIxsaNixExpr.eExpressionTypes.eRawField, modIxsaNixExpr.eExpressionTypes.eSQLExpr
                UserAdd = UserAddRawField
            Case Else
        End Select

    End Function

    Public ReadOnly Property BOF() As Boolean Implements IBrowsable.BOF
        Get
            BOF = rstData.BOF
        End Get
    End Property

    ''' <summary>
    ''' Creates the expression list on first use. Every read sets its Parent back to this container
    ''' before returning it.
    ''' </summary>
    Public ReadOnly Property Children() As IBrowsable Implements IBrowsable.Children
        Get
            If moChildren Is Nothing Then
                moChildren = New CXLentExpr
            End If
            moChildren.Parent = Me
            Children = moChildren
        End Get
    End Property

    Public ReadOnly Property DerivedField(ByVal Name As String) As Object Implements IBrowsable.Item
        Get
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean Implements IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property

    ''' <summary>
    ''' Reads the ID column of the current row. Under ADO this raises when the recordset is at BOF
    ''' or EOF, so a successful seek must come first.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property

    Public Overloads Property Level() As Integer Implements IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    Public ReadOnly Property Name() As String Implements IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property

    ''' <summary>
    ''' True only when the recordset has no rows, because BOF and EOF are both set. A cursor that
    ''' has just moved past the last row is EOF but not BOF, so NoData stays False there.
    ''' </summary>
    Public ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
        Get
            NoData = rstData.EOF And rstData.BOF
        End Get
    End Property

    Public Overloads Property Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the shared container recordset itself rather than a copy. Writes made through it,
    ''' such as the source replacement in ReplaceInAllExpressions, change the same row the other
    ''' members read.
    ''' </summary>
    Public ReadOnly Property RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    ''' <summary>
    ''' Becomes "ContainerLocked" when the container flag of prot_stamp is 0. SmallIcon looks up its
    ''' icon by this key, so a locked container shows a different icon.
    ''' </summary>
    Public ReadOnly Property TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            If CanView Then
                TypeKEY = "Container"
            Else
                TypeKEY = "ContainerLocked"
            End If
        End Get
    End Property

    Public ReadOnly Property TypeName() As String Implements IBrowsable.TypeName
        Get
            TypeName = GLL("OBJ_DATA_CONTAINER")
        End Get
    End Property

    ''' <summary>
    ''' Requires view and modify-expression permissions before building copy instructions. The copy
    ''' goes one level down, with eCreateCopyFromIDInFieldX and connection_info_id passed as the
    ''' field name.
    ''' </summary>
    Public Overloads ReadOnly Property CopyInstructs() As CCopyInstructions Implements ICopy.CopyInstructs
        Get
            AssertPermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View, eSecuredActions.eDataBuildingBocks_ModTab_CanModExpr}, -1)
            CopyInstructs = XCast.XGetCopyInstructObject(Me, eCopyToOption.eOneLevelDown, eCopyChildOptions.eCreateCopyFromIDInFieldX, "connection_info_id")

        End Get
    End Property

    ''' <summary>
    ''' Builds the custom-method keys in a fixed order. MethodDescList repeats each condition in the
    ''' same order, so the two arrays pair up by index. A new action has to be added to both at the
    ''' same position and handled in ExecMethod.
    ''' </summary>
    Public ReadOnly Property MethodCallList() As Object Implements ICustomMethods.MethodCallList
        Get
            If Not IsCube Then
                MethodCallList = AddToArray(MethodCallList, "Sample")
            End If

            If IsGraphicalJoin And CanView Then
                MethodCallList = AddToArray(MethodCallList, "JoinTool")
            End If


            If IsTable Then
                MethodCallList = AddToArray(MethodCallList, "CountRows")
            End If
            ' These three keys are added with no condition, so the list is never empty. For
            ' example, an unlocked table container viewed by a user who is not its creator, with
            ' index creation off and outside the IDE, gets Sample, CountRows, ShowDepends,
            ' ParseAllExpressions, ReplaceInAllExpressions and ShowIndexes.
            MethodCallList = AddToArray(MethodCallList, "ShowDepends")
            MethodCallList = AddToArray(MethodCallList, "ParseAllExpressions")
            MethodCallList = AddToArray(MethodCallList, "ReplaceInAllExpressions")

            If IsTable Then
                'JIRA PSDEV-819
                MethodCallList = AddToArray(MethodCallList, "ShowIndexes")
            End If

            ' Index creation is offered only for tables, and only when the session flag allows it
            ' or the code is running in the IDE.
            If GSesh("IndexCreationAvailable") = True Or RunningInIDE() Then
                If IsTable Then
                    MethodCallList = AddToArray(MethodCallList, "AddIndexes")
                End If
            End If


            ' Unlock actions appear for anyone whenever the matching flag is locked. Lock actions
            ' need the flag unlocked, the session company to be the creator, and a developer or
            ' master licence or report-protection support.
            If ShowUnlockContainer Then
                MethodCallList = AddToArray(MethodCallList, "UnLockContainer")
            End If
            If ShowLockContainer Then
                MethodCallList = AddToArray(MethodCallList, "LockContainer")
            End If

            If ShowLockContainerExpr Then
                MethodCallList = AddToArray(MethodCallList, "LockContainerExpr")
            End If
            If ShowUnlockContainerExpr Then
                MethodCallList = AddToArray(MethodCallList, "UnLockContainerExpr")
            End If

            ' Pin generation requires a master or developer licence and the creator company, since
            ' the pins are handed to other companies.
            If ShowPinCodeContainer And IsContainerCreator Then
                MethodCallList = AddToArray(MethodCallList, "GenPinCodeContainer")
            End If


        End Get
    End Property

    ''' <summary>
    ''' Display captions that pair by position with MethodCallList. Any change to a condition here
    ''' has to be matched there, or captions will run buttons that do not match them.
    ''' </summary>
    Public ReadOnly Property MethodDescList() As Object Implements ICustomMethods.MethodDescList
        Get
            If Not IsCube Then
                MethodDescList = AddToArray(MethodDescList, "Sample Data")
            End If

            If IsGraphicalJoin And CanView Then
                MethodDescList = AddToArray(MethodDescList, "Model Graphical Joins")
            End If

            If IsTable Then
                MethodDescList = AddToArray(MethodDescList, "Count Rows")
            End If

            MethodDescList = AddToArray(MethodDescList, "Show Dependencies")
            MethodDescList = AddToArray(MethodDescList, "Check/Test All Expressions")
            MethodDescList = AddToArray(MethodDescList, "Find and Replace")


            If IsTable Then
                MethodDescList = AddToArray(MethodDescList, "Show Indexes")

            End If

            If GSesh("IndexCreationAvailable") = True Or RunningInIDE() Then
                If IsTable Then
                    MethodDescList = AddToArray(MethodDescList, "Add Indexes")

                End If
            End If


            If ShowUnlockContainer Then
                MethodDescList = AddToArray(MethodDescList, "Unlock Container")
            End If
            If ShowLockContainer Then
                MethodDescList = AddToArray(MethodDescList, "Lock Container")
            End If

            If ShowLockContainerExpr Then
                MethodDescList = AddToArray(MethodDescList, "Lock Container Expressions")
            End If
            If ShowUnlockContainerExpr Then
                MethodDescList = AddToArray(MethodDescList, "UnLock Container Expressions")
            End If
            If ShowPinCodeContainer And IsContainerCreator Then
                MethodDescList = AddToArray(MethodDescList, "Generate Unlock Pin Codes")
            End If


        End Get
    End Property

    ''' <summary>
    ''' Passes the method key to IconToPicture. Any error is swallowed, so a key that cannot be
    ''' converted yields Nothing instead of raising.
    ''' </summary>
    Public ReadOnly Property ToolbarPic(ByVal [Key] As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        Get
            On Error Resume Next
            ToolbarPic = UpgradeHelpers.System_Drawing_Icon.IconToPicture([Key])
        End Get
    End Property

    Public ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        Get
            UsesToolbar = True
        End Get
    End Property

    Public ReadOnly Property Description() As Object Implements IDescribable.Description
        Get
            Description = GLOB.AXLentAdmin.Labels("D_CONTAINER").Value
        End Get
    End Property

    Public ReadOnly Property Explain() As Object Implements IDescribable.Explain
        Get
        End Get
    End Property

    Public ReadOnly Property Help() As Object Implements IDescribable.Help
        Get
        End Get
    End Property

    Public ReadOnly Property LargeIcon() As stdole.StdPicture Implements IDisplay.LargeIcon
        Get

        End Get
    End Property

    Public ReadOnly Property Preview() As stdole.StdPicture Implements IDisplay.Preview
        Get

        End Get
    End Property

    Public ReadOnly Property SmallIcon() As System.Drawing.Icon Implements IDisplay.SmallIcon
        Get
            SmallIcon = modIBrowsableExtensions.TryGetIcon(Me.TypeKEY)
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty collection when the user lacks view or modify-table permission, so the
    ''' editor shows no fields instead of raising. Otherwise the list depends on the stamp and the
    ''' type. With the container flag locked, the type selector and the source fields are left out,
    ''' and name and description are shown read-only.
    ''' </summary>
    Public ReadOnly Property EditFields() As Collection Implements IEditable.EditFields
        Get
            Dim colEditFields As New Collection
            If PermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View, eSecuredActions.eDataBuildingBocks_ModTab_CanModTab}, -1) Then
                Dim blnCanView As Boolean

                ' CanView raises METABASE_UPD_REQUIRED when object protection is unsupported, so
                ' on such a metabase building this field list raises at this point.
                blnCanView = CanView

                colEditFields.Add(FieldFactory("id", "Container ID", 200, 100, enumEditMethod.emNoEdit, False, Nothing, Nothing, "CONTAINER"), "id", , )
                colEditFields.Add(FieldFactory("name", "Published Container Name", 200, 50, IIf(blnCanView, enumEditMethod.emEdit, enumEditMethod.emNoEdit), False, Nothing, Nothing, "CONTAINER"), "name", , )
                colEditFields.Add(FieldFactory("description", "Description", 200, 255, IIf(blnCanView, enumEditMethod.emEdit, enumEditMethod.emNoEdit), False, Nothing, Nothing, "CONTAINER"), "description", , )
                colEditFields.Add(FieldFactory("connection_info_id", "Connection ID", 3, 100, enumEditMethod.emNoEdit, False, Nothing, Nothing, "CONTAINER"), "connection_info_id", , )

                If CanView Then
                    ' Stored procedure and cube containers get a non-editable combo that still
                    ' shows their own type. Every other container gets an editable list without
                    ' those two types, so this editor cannot switch a container into or out of
                    ' stored procedure or cube.
                    If IsStoredProc Then
                        colEditFields.Add(FieldFactory("is_join", "Source Container Type", 3, 0, enumEditMethod.emComboNoEdit, False, _
                             New Object() {eContainerTypes.eTable, eContainerTypes.eJoin, eContainerTypes.eView, eContainerTypes.eERModel, eContainerTypes.eStoredProc, eContainerTypes.eSQLQuery}, _
                             New Object() {"Table", "Join", "View", "Graphical Join", "Stored Procedure", "SQL Query"}, "CONTAINER"), "is_join", , )
                    ElseIf IsCube Then
                        colEditFields.Add(FieldFactory("is_join", "Source Container Type", 3, 0, enumEditMethod.emComboNoEdit, False, _
                            New Object() {eContainerTypes.eCube}, _
                            New Object() {"Cube"}, "CONTAINER"), "is_join", , )
                    Else
                        colEditFields.Add(FieldFactory("is_join", "Source Container Type", 3, 0, enumEditMethod.emComboList, False, _
                            New Object() {eContainerTypes.eTable, eContainerTypes.eJoin, eContainerTypes.eView, eContainerTypes.eERModel, eContainerTypes.eSQLQuery}, _
                            New Object() {"Table", "Join", "View", "Graphical Join", "SQL Query"}, "CONTAINER"), "is_join", , )
                    End If
                    ' The source editor follows the type. A graphical join gets a Join Tool button
                    ' and its translated SQL read-only under the key "ME.SourceExpr". Joins and
                    ' stored procedures use the join editor, SQL queries the SQL editor, and
                    ' tables, views, cubes and unknown types the table editor.
                    If IsGraphicalJoin Then
                        colEditFields.Add(FieldFactory("JoinTool", "Graphical Join Tool", 200, 10, enumEditMethod.button, False, Nothing, Nothing, "CONTAINER"), "JoinTool", , )
                        colEditFields.Add(FieldFactory("ME.SourceExpr", "Join SQL", 200, 65000, enumEditMethod.emReadOnly, False, Nothing, Nothing, "CONTAINER"), "ME.SourceExpr", , )
                    ElseIf IsJoin Then
                        colEditFields.Add(FieldFactory("source", "Source Container (Join)", 200, 65000, enumEditMethod.emJoinEdit, False, Nothing, Nothing, "CONTAINER"), "source", , )
                    ElseIf IsView Then
                        colEditFields.Add(FieldFactory("source", "Source Container (View)", 200, 65000, enumEditMethod.emTableEdit, False, Nothing, Nothing, "CONTAINER"), "source", , )
                    ElseIf IsTable Then
                        colEditFields.Add(FieldFactory("source", "Source Container (Table)", 200, 65000, enumEditMethod.emTableEdit, False, Nothing, Nothing, "CONTAINER"), "source", , )
                    ElseIf IsStoredProc Then
                        colEditFields.Add(FieldFactory("source", "Source Container (Stored Procedure)", 200, 65000, enumEditMethod.emJoinEdit, False, Nothing, Nothing, "CONTAINER"), "source", , )
                    ElseIf IsCube Then
                        colEditFields.Add(FieldFactory("source", "Source Container (Cube)", 200, 65000, enumEditMethod.emTableEdit, False, Nothing, Nothing, "CONTAINER"), "source", , )
                    ElseIf IsSQLQuery Then
                        colEditFields.Add(FieldFactory("source", "Source Container (SQL Query)", 200, 65000, enumEditMethod.emSQL, False, Nothing, Nothing, "CONTAINER"), "source", , )
                    Else
                        colEditFields.Add(FieldFactory("source", "Source Container (Table)", 200, 65000, enumEditMethod.emTableEdit, False, Nothing, Nothing, "CONTAINER"), "source", , )
                    End If
                End If

                ' Timeout in seconds, read back by QueryGovernorLimit. When it is blank, the
                ' session default applies.
                colEditFields.Add(FieldFactory("query_governor_limit", "Timeout Enquiries After (Seconds)", 3, 100, enumEditMethod.emNumeric, True, Nothing, Nothing, "CONTAINER"), "query_governor_limit", , )

                If CanView Then
                    ' The raw "source" entry for a graphical join is added here, after the timeout
                    ' field. JoinTool finds its text box by this entry's position in the
                    ' collection, so reordering the fields changes which box the Join Tool
                    ' attaches to.
                    If IsGraphicalJoin Then
                        colEditFields.Add(FieldFactory("source", "Source Container (Graphical Join)", 200, 65000, enumEditMethod.emJoinTextEdit, True, Nothing, Nothing, "CONTAINER"), "source", , )
                    End If
                End If

                Dim blnShowFieldProt As Boolean
                blnShowFieldProt = FeatureSupported(eFeatureName.fcPasswordProtectObjects)

                ' Switch maps the protection feature flag to an edit mode: read-only when object
                ' protection is supported, hidden otherwise.
                colEditFields.Add(FieldFactory("prot_usage", "Container Licensed To", 200, 50, Switch(blnShowFieldProt = True, enumEditMethod.emNoEdit, blnShowFieldProt = False, enumEditMethod.emHidden), True, Nothing, Nothing, "CONTAINER"), "prot_usage", , )
                colEditFields.Add(FieldFactory("prot_creator", "Container Owned By", 200, 50, Switch(blnShowFieldProt = True, enumEditMethod.emNoEdit, blnShowFieldProt = False, enumEditMethod.emHidden), True, Nothing, Nothing, "CONTAINER"), "prot_creator", , )


                If GSesh("ShowContainerCode") Then
                    colEditFields.Add(FieldFactory("system_code", "Container Code", 200, 20, enumEditMethod.emEdit, True, Nothing, Nothing, "CONTAINER"), "system_code", , )
                End If

                If GSesh("ShowContainerModuleCode") Then
                    colEditFields.Add(FieldFactory("sys_module", "System Module Classification", 200, 20, enumEditMethod.emEdit, True, Nothing, Nothing, "CONTAINER"), "sys_module", , )
                End If


                ' blnShowFieldProt is reused from here on as a general feature flag. Its value
                ' from the SQL planner check also gates the hints block further down.
                blnShowFieldProt = FeatureSupported(eFeatureName.fcAddPreUseScript)

                If blnShowFieldProt = True Then

                    If GSesh("EnableScriptMods") Then
                        colEditFields.Add(FieldFactory("exec_pre_use_script", "Execute Script on Use", 200, 65000, enumEditMethod.emSQLScript, True, Nothing, Nothing, "CONTAINER"), "exec_pre_use_script", , )
                    Else
                        colEditFields.Add(FieldFactory("exec_pre_use_script", "Execute Script on Use", 200, 65000, enumEditMethod.emReadOnly, True, Nothing, Nothing, "CONTAINER"), "exec_pre_use_script", , )
                    End If

                End If

                blnShowFieldProt = FeatureSupported(eFeatureName.fcBusinessInteligence_SQLPlanner)

                If blnShowFieldProt = True Then

                    If modSolutionAutoConnect.IsBICore Then
                        ' Only the caption changes with the integration key. Every branch edits
                        ' the same extra_int_1 tick box, which UseSQLPlannerForExec reads.
                        If GIntegrator.Licensing.IntegrationKey = "<INTEGRATION_KEY>" Then
                            colEditFields.Add(FieldFactory("extra_int_1", "Execute with SQL Planner Component", 3, 0, enumEditMethod.emTickBox, True, Nothing, Nothing, "CONTAINER"), "extra_int_1", , )
                        Else

                            colEditFields.Add(FieldFactory("extra_int_1", "Execute with Universal Query Engine", 3, 0, enumEditMethod.emTickBox, True, Nothing, Nothing, "CONTAINER"), "extra_int_1", , )

                        End If
                    Else

                        colEditFields.Add(FieldFactory("extra_int_1", "Execute with Universal Query Engine", 3, 0, enumEditMethod.emTickBox, True, Nothing, Nothing, "CONTAINER"), "extra_int_1", , )

                    End If

                End If
                ' The hints field needs planner support, hint support and a set extra_int_1 flag.
                ' The flag is read from the saved row, not from a pending edit, so ticking the box
                ' only reveals the hints field once the list is built again from stored data.
                If blnShowFieldProt = True Then

                    blnShowFieldProt = FeatureSupported(eFeatureName.fcIncludeHintsForQueryOptimizer)
                    If blnShowFieldProt = True Then

                        Dim blnUseSQLAccelerator As Boolean
                        blnUseSQLAccelerator = CBool(MapNull(RawData.Fields("extra_int_1").Value, False))

                        If blnUseSQLAccelerator = True Then

                            If modSolutionAutoConnect.IsBICore Then
                                If GIntegrator.Licensing.IntegrationKey = "<INTEGRATION_KEY>" Then
                                    colEditFields.Add(FieldFactory("extra_1", "Hints for SQL Planner Component", 200, 65000, enumEditMethod.emTableEdit, True, Nothing, Nothing, "CONTAINER"), "extra_1", , )

                                Else


                                    colEditFields.Add(FieldFactory("extra_1", "Hints for Universal Query Engine", 200, 65000, enumEditMethod.emTableEdit, True, Nothing, Nothing, "CONTAINER"), "extra_1", , )

                                End If
                            Else
                                colEditFields.Add(FieldFactory("extra_1", "Hints for Universal Query Engine", 200, 65000, enumEditMethod.emTableEdit, True, Nothing, Nothing, "CONTAINER"), "extra_1", , )

                            End If

                        End If


                    End If


                End If

            End If

            EditFields = colEditFields
        End Get
    End Property

    ''' <summary>
    ''' Reported to the generic move action: the entity is "container" and its parent key column is
    ''' connection_info_id.
    ''' </summary>
    Public ReadOnly Property MoveableDisabled() As Boolean Implements IMoveable.MoveableDisabled
        Get
            MoveableDisabled = False
        End Get
    End Property

    Public ReadOnly Property ParentKeyField() As String Implements IMoveable.ParentKeyField
        Get
            ParentKeyField = "connection_info_id"
        End Get
    End Property

    Public ReadOnly Property SVDEntityName() As String Implements IMoveable.SVDEntityName
        Get
            SVDEntityName = "container"
        End Get
    End Property

    Public ReadOnly Property UseGenericMoveAction() As Boolean Implements IMoveable.UseGenericMoveAction
        Get
            UseGenericMoveAction = True
        End Get
    End Property

    ''' <summary>
    ''' Returns the SQL the container reads from. A graphical join's stored model is translated to
    ''' SQL by CJoinTool. A stored procedure name is wrapped in an ODBC call escape, so usp_Sales
    ''' becomes {call usp_Sales}. Every other type returns the source column unchanged. iSqlStd only
    ''' matters for a graphical join with no parent, and when the SQL planner is on, the ProvideX
    ''' standard replaces whichever standard was chosen.
    ''' </summary>
    Public ReadOnly Property SourceExpr(Optional ByVal iSqlStd As Short = -1) As String
        Get
            Dim oJoinTool As CJoinTool
            Dim iSQLStdPassed As Short

            If IsGraphicalJoin Then

                oJoinTool = New CJoinTool
                oJoinTool.UseInvertedCommas = gblnUSeInvertedCommas

                If Not Parent Is Nothing Then
                    ' With a parent, the SQL standard comes from the grandparent's
                    ' sql_standard_id. Parent.Parent is read without a check, so that node must be
                    ' loaded.
                    iSQLStdPassed = CShort(Parent.Parent.RawData.Fields("sql_standard_id").Value)
                    If UseSQLPlannerForExec = True Then

                        iSQLStdPassed = eSQLSTANDARDS.eSQLStandards_Providex
                    End If
                    SourceExpr = oJoinTool.TranslateToSQL(CStr(GetSQLCESafeValue(RawData, "Source")), iSQLStdPassed)
                Else
                    iSQLStdPassed = iSqlStd
                    If UseSQLPlannerForExec = True Then

                        iSQLStdPassed = eSQLSTANDARDS.eSQLStandards_Providex
                    End If
                    SourceExpr = oJoinTool.TranslateToSQL(CStr(GetSQLCESafeValue(RawData, "Source")), iSQLStdPassed)

                End If

                oJoinTool = Nothing
            ElseIf IsStoredProc Then

                SourceExpr = "{call " & GetSQLCESafeValue(RawData, "Source") & "}"

            Else
                SourceExpr = CStr(GetSQLCESafeValue(RawData, "Source"))

            End If
        End Get
    End Property

    Public ReadOnly Property ContainerSourceType() As eContainerTypes
        Get
            'Action:            This property tells us the container type for the source Container (RawData) so that the right type of
            '                   Explorer can be presented.  The value is stored as integer in the container.is_join field
            ContainerSourceType = RawData.Fields("is_join").Value
        End Get
    End Property

    Public ReadOnly Property IsTable() As Boolean
        Get
            'Action:            return a boolean for IsTable.  This is because we do not want to rely on the hard coded
            '                   values set for the type in the dialog.  These values are stored as integer in the container.is_join field
            '                   Returns True if this represents a Table
            IsTable = RawData.Fields("is_join").Value = eContainerTypes.eTable
        End Get
    End Property

    Public ReadOnly Property IsGraphicalJoin() As Boolean
        Get
            'Action:            return a boolean for IsERModel (Entity Relationship)
            '                   Returns True when the Container_Type is eERModel (EntityRelationship Model - Graphical Join)
            IsGraphicalJoin = RawData.Fields("is_join").Value = eContainerTypes.eERModel
        End Get
    End Property

    ''' <summary>
    ''' A Null is_join counts as eTable here and in IsSQLQuery, so a row stored without a type is
    ''' not treated as a stored procedure or SQL query.
    ''' </summary>
    Public ReadOnly Property IsStoredProc() As Boolean
        Get
            'JIRA PSDEV-1443: When processing upgrades, the is_join value may be null in the database.
            IsStoredProc = MapNull(RawData.Fields("is_join").Value, eContainerTypes.eTable) = eContainerTypes.eStoredProc
        End Get
    End Property

    Public ReadOnly Property IsJoin() As Boolean
        Get
            'Action:            return a boolean for IsJoin.  This is because we do not want to rely on the hard coded
            '                   values set for the type in the dialog.  These values are stored as integer in the container.is_join field
            '                   Returns True if this represents a Join
            IsJoin = RawData.Fields("is_join").Value = eContainerTypes.eJoin
        End Get
    End Property

    Public ReadOnly Property IsView() As Boolean
        Get
            IsView = RawData.Fields("is_join").Value = eContainerTypes.eView
        End Get
    End Property

    Public ReadOnly Property IsCube() As Boolean
        Get
            IsCube = RawData.Fields("is_join").Value = eContainerTypes.eCube
        End Get
    End Property

    Public ReadOnly Property IsSQLQuery() As Boolean
        Get
            IsSQLQuery = MapNull(RawData.Fields("is_join").Value, eContainerTypes.eTable) = eContainerTypes.eSQLQuery
        End Get
    End Property

    ''' <summary>
    ''' Decodes the first character of prot_stamp. A Null or empty stamp, or a missing first
    ''' character, maps to 1, which gives True. "0" gives False and "1" gives True, so the stamp
    ''' "01" means the container is locked while its expressions are open. The feature check runs
    ''' first and raises on metabases without protection support.
    ''' </summary>
    Public ReadOnly Property CanView() As Boolean
        Get
            'The first character of the protection stamp is the container flag (1 = unprotected)
            Dim blnSupported As Boolean
            blnSupported = FeatureSupported(eFeatureName.fcPasswordProtectObjects)
            If Not blnSupported Then
                GLOB.AXLentAdmin.Errors("METABASE_UPD_REQUIRED").RaiseMe(New Object() {"3.6"})
            End If
            CanView = False
            CanView = CanView Or CInt(MapBlank(MapNull(Mid(MapNull(RawData.Fields("prot_stamp").Value, ""), 1, 1), 1), 1))
        End Get
    End Property

    ''' <summary>
    ''' Decodes the second character of prot_stamp the same way. A one-character stamp such as "0"
    ''' has no second character, so expressions count as unlocked.
    ''' </summary>
    Public ReadOnly Property CanViewChildren() As Boolean
        Get
            'The second character of the protection stamp is the expression flag (1 = unprotected)
            CanViewChildren = False
            CanViewChildren = CanViewChildren Or CInt(MapBlank(MapNull(Mid(MapNull(RawData.Fields("prot_stamp").Value, ""), 2, 1), 1), 1))
        End Get
    End Property

    ''' <summary>
    ''' Compares the session company name with prot_creator. A Null creator is compared as an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property IsContainerCreator() As Boolean
        Get
            IsContainerCreator = GSesh("CompanyName") = MapNull(RawData.Fields("prot_creator").Value, "")
        End Get
    End Property

    Public ReadOnly Property ShowUnlockContainer() As Boolean
        Get
            ShowUnlockContainer = Not CanView
        End Get
    End Property

    Public ReadOnly Property ShowLockContainer() As Boolean
        Get
            ShowLockContainer = CanView And IsContainerCreator And (GSesh("LicenseLevel") = modMetaData.eLicenseLevel.eDeveloper Or GSesh("LicenseLevel") = modMetaData.eLicenseLevel.eMaster Or SupportsReportProtection())
        End Get
    End Property

    Public ReadOnly Property ShowUnlockContainerExpr() As Boolean
        Get
            ShowUnlockContainerExpr = Not CanViewChildren
        End Get
    End Property

    Public ReadOnly Property ShowLockContainerExpr() As Boolean
        Get
            ShowLockContainerExpr = CanViewChildren And IsContainerCreator And (GSesh("LicenseLevel") = modMetaData.eLicenseLevel.eDeveloper Or GSesh("LicenseLevel") = modMetaData.eLicenseLevel.eMaster Or SupportsReportProtection())
        End Get
    End Property


    Public Property UI() As Object Implements ISignalUI.UI
        'Will call controlling form to ask it to refresh
        'itself after data change.
        Get
            UI = moUI
        End Get
        Set(ByVal Value As Object)
            moUI = Value
        End Set
    End Property

    ''' <summary>
    ''' True only for master or developer licence levels.
    ''' </summary>
    Public ReadOnly Property ShowPinCodeContainer() As Boolean
        Get
            ShowPinCodeContainer = IsIn(New Object() {modMetaData.eLicenseLevel.eMaster, modMetaData.eLicenseLevel.eDeveloper}, GSesh("LicenseLevel"))
        End Get
    End Property


    ''' <summary>
    ''' Asks two questions: first the expression name, then the pass-through code. A code that does
    ''' not start with "@" shows a Retry/Cancel message. Retry asks for the code again, and Cancel
    ''' leaves the result False. A valid code creates one pass-through expression under this
    ''' container's ID and returns the creator's result. Backing out of either prompt also leaves
    ''' False.
    ''' </summary>
    Public ReadOnly Property UserAddPassThroughParam() As Object
        Get
            Dim vntName As Object
            Dim vntThird As Object

            Dim oTmpParent As IBrowsable

            Dim vntList As Object

            UserAddPassThroughParam = False

            oTmpParent = Nothing
            vntList = False


            ' Only an array result counts as an answer, and only its first element, at LBound, is
            ' used as the name.
            vntName = UserSelectMultiple(oTmpParent, vntList, enumSelectMode.esExisting, GLL("PROMPT_NAME_FOR_OBJECT", GLL("OBJ_PASS_TH_VAR_EXPR")), Nothing, Nothing, Nothing, 0, "", New Object() {5000, 350}, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)


            If IsArray(vntName) Then

                vntName = vntName(LBound(vntName))

                ' The loop exists only for the Retry path. Continue Do goes back to the code
                ' prompt, and every other path reaches Exit Do after one pass.
                Do
                    oTmpParent = Nothing
                    vntList = False

                    vntThird = UserSelectMultiple(oTmpParent, vntList, enumSelectMode.esExisting, GLL("PROMPT_ENTER_PASS_TH_VAR_CODE"), Nothing, Nothing, Nothing, 0, "", New Object() {5000, 900}, "[Null]", GLL("PROMPT_ENTER_PASS_TH_VAR_CODE_DETAIL"), LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)


                    If IsArray(vntThird) Then

                        vntThird = vntThird(LBound(vntThird))

                        'Make sure the code is a system variable or prompt

                        If (Left(vntThird, 1) <> "@" Or Left(vntThird, 1) <> "@") Then

                            ' Answering anything other than Retry falls through to Exit Do with
                            ' the result still False.
                            If MsgBox(GLL("ERR_PASS_TH_CODE_FORMAT"), vbInformation + vbRetryCancel, GLL("HEAD_INVALID_CODE")) = MsgBoxResult.Retry Then
                                Continue Do
                            End If
                        Else
                            UserAddPassThroughParam = modIxsaNixExpr.CreateExpressionSingle(ID, CStr(vntName), CStr(vntThird), modIxsaNixExpr.eExpressionTypes.ePassThroughParam, False, True, False, False, False, False, 0, "", "")
                        End If

                    End If

                    Exit Do
                Loop

            End If


        End Get
    End Property

    ''' <summary>
    ''' Same name-then-text prompt pair as the pass-through builder, without the "@" check. The text
    ''' is stored as an Excel expression, and a cancel at either prompt leaves False.
    ''' </summary>
    Public ReadOnly Property UserAddExcelExpr() As Object
        Get
            'Action:            User add changed to call a function that provides a vector for
            '                   adding different expression types

            Dim vntName As Object
            Dim vntThird As Object
            Dim oTMPParent As IBrowsable
            Dim vntlist As Object

            UserAddExcelExpr = False

            oTMPParent = Nothing
            vntlist = False

            vntName = UserSelectMultiple(oTMPParent, vntlist, enumSelectMode.esExisting, GLL("PROMPT_NAME_FOR_OBJECT", GLL("OBJ_XL_EXPRESSION")), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)

            If IsArray(vntName) Then
                vntName = vntName(LBound(vntName))

                oTMPParent = Nothing
                vntlist = False

                vntThird = UserSelectMultiple(oTMPParent, vntlist, enumSelectMode.esExisting, GLL("PROMPT_ENTER_XL_FORMULA"), Nothing, Nothing, Nothing, 0, "", New Object() {5000, 900}, "[Null]", GLL("PROMPT_ENTER_XL_FORMULA_DETAIL"), LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)

                'Action:            Parameter set to force LookupExpr to look for known field
                '                   names and inform the user of possible problems

                If IsArray(vntThird) Then
                    vntThird = vntThird(LBound(vntThird))

                    UserAddExcelExpr = modIxsaNixExpr.CreateExpressionSingle(ID, CStr(vntName), CStr(vntThird), modIxsaNixExpr.eExpressionTypes.eExcelExpr, True, False, False, False, True, True, 0, "", "")
                End If
            End If


        End Get
    End Property

    ''' <summary>
    ''' Asks for a name and SQL text and creates a SQL expression tagged with the generic SQL
    ''' standard. A cancel at either prompt leaves False.
    ''' </summary>
    Public ReadOnly Property UserAddSQLExpr() As Object
        Get
            'Action:            User add changed to call a function that provides a vector for
            '                   adding different expression types

            Dim vntName As Object
            Dim vntThird As Object
            Dim oTMPParent As IBrowsable
            Dim vntlist As Object

            UserAddSQLExpr = False

            oTMPParent = Nothing
            vntlist = False
            vntName = UserSelectMultiple(oTMPParent, vntlist, enumSelectMode.esExisting, GLL("PROMPT_NAME_FOR_OBJECT", GLL("OBJ_SQL_EXPR")), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)

            If IsArray(vntName) Then
                vntName = vntName(LBound(vntName))

                oTMPParent = Nothing
                vntlist = False
                vntThird = UserSelectMultiple(oTMPParent, vntlist, enumSelectMode.esExisting, GLL("PROMPT_ENTER_SQL_TEXT_FOR_EXPR"), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
                If IsArray(vntThird) Then
                    vntThird = vntThird(LBound(vntThird))
                    UserAddSQLExpr = modIxsaNixExpr.CreateExpressionSingle(ID, CStr(vntName), CStr(vntThird), modIxsaNixExpr.eExpressionTypes.eSQLExpr, True, True, True, True, True, True, eSQLSTANDARDS.eSQLStandards_GENERIC, "", "")
                End If
            End If

        End Get
    End Property

    ''' <summary>
    ''' Lets the user pick fields from the source's schema and creates expressions for them through
    ''' CreateExpressions. It also passes whether the source is a stored procedure or SQL query.
    ''' Returns False when the selection is cancelled (Nothing) or comes back with no rows.
    ''' </summary>
    Public ReadOnly Property UserAddRawField() As Object
        Get
            Dim rsFields As IBrowsable
            rsFields = GetUserSelectFields()

            If Not rsFields Is Nothing Then
                If Not (rsFields.EOF And rsFields.BOF) Then

                    rsFields.MoveFirst()
                    'Function for creating expressions for fields based on those
                    'selected in source or field selector

                    UserAddRawField = CreateExpressions(Me, rsFields, IsStoredProc Or IsSQLQuery)

                Else
                    UserAddRawField = False
                End If

            Else
                UserAddRawField = False
            End If
            rsFields = Nothing

        End Get
    End Property

    ''' <summary>
    ''' A blank column falls back to the session's SQLExecTimeoutDefault. The result is used as the
    ''' command timeout for sampling, parsing and schema reads.
    ''' </summary>
    Public ReadOnly Property QueryGovernorLimit() As Integer
        Get
            'Action:
            '   This determines the maximum number of seconds we are prepared to wait for a sample to return
            QueryGovernorLimit = MapNull(RawData.Fields("query_governor_limit").Value, GSesh("SQLExecTimeoutDefault"))
        End Get
    End Property

    ''' <summary>
    ''' Finds the connection type with two single-value queries: container ID to connection_info_id,
    ''' then connection to connection_type_id. It returns a new, refreshed CXLentConTyp set to that
    ''' type. Every read repeats both queries and builds a new object, so code that reads it several
    ''' times, such as MySQLPlannerWorker, pays for each read.
    ''' </summary>
    Public ReadOnly Property MyConnectionType() As IBrowsable
        Get
            Dim vntSQL As String, lngConID As Integer, lngConType As Integer

            vntSQL = "SELECT connection_info_id FROM [container] WHERE id = " & ID
            lngConID = GData.GetDataValue(vntSQL)

            vntSQL = "SELECT connection_type_id FROM [connection_info] WHERE id = " & lngConID
            lngConType = GData.GetDataValue(vntSQL)

            Dim oCon As New CXLentConTyp
            MyConnectionType = oCon
            oCon.ThisConnection = lngConType
            MyConnectionType.Refresh()
        End Get
    End Property

    ''' <summary>
    ''' Returns a new connection list, refreshed and positioned with SSeek on this container's
    ''' connection_info_id. It queries the database on every read and does not use the Parent node.
    ''' </summary>
    Public ReadOnly Property MyConnection() As IBrowsable
        Get
            Dim vntSQL As String
            Dim lngConID As Integer
            vntSQL = "SELECT connection_info_id FROM [container] WHERE id = " & ID
            lngConID = GData.GetDataValue(vntSQL)
            Dim oCon As New CXLentCon
            MyConnection = oCon
            MyConnection.Refresh()
            MyConnection.SSeek(lngConID)
        End Get
    End Property

    ''' <summary>
    ''' When pre-use scripts are supported, returns the container's exec_pre_use_script. If that
    ''' column is blank and the connection's special-type flag tested below is set, a fixed
    ''' collation statement is returned instead. When the feature is unsupported, nothing is
    ''' assigned, and callers' &gt; "" tests treat the result as empty.
    ''' </summary>
    Public ReadOnly Property OnConnectScript() As String

        Get

            If FeatureSupported(eFeatureName.fcAddPreUseScript) = True Then

                OnConnectScript = MapNull(GetSQLCESafeValue(RawData, "exec_pre_use_script"), "")

                If OnConnectScript = "" Then
                    If XCast.CastXCon(MyConnection).IsSimplyAccountingConnectionType Then
                        'Reports stopped validating if a space was added to the configured collation ID.
                        'We default the pre execution collation to utf8_general_ci to circumvent the collation issues.
                        'This script needs to be executed for every connection of this type
                        OnConnectScript = "SET collation_connection = utf8_general_ci;"
                    End If
                End If
            End If

        End Get

    End Property

    ''' <summary>
    ''' A non-zero extra_int_1 routes execution through the SQL planner, but only when the planner
    ''' feature is supported. Update may change this flag when the container type changes.
    ''' </summary>
    Public ReadOnly Property UseSQLPlannerForExec() As Boolean
        Get
            If FeatureSupported(eFeatureName.fcBusinessInteligence_SQLPlanner) = True Then
                UseSQLPlannerForExec = CBool(MapNull(RawData.Fields("extra_int_1").Value, False))

            Else
                UseSQLPlannerForExec = False

            End If


        End Get
    End Property

    ''' <summary>
    ''' Depends only on the connection's type flag, not on any container column.
    ''' </summary>
    Public ReadOnly Property UseRQEForExec() As Boolean
        Get
            UseRQEForExec = XCast.CastXCon(MyConnection).IsRESTAPIConnTyp2

        End Get


    End Property

    ''' <summary>
    ''' Returns extra_1 only when hint support is on, and an empty string otherwise. It does not
    ''' check whether the planner itself is enabled.
    ''' </summary>
    Public ReadOnly Property SQLPlannerHints() As String

        Get

            If FeatureSupported(eFeatureName.fcIncludeHintsForQueryOptimizer) = True Then
                SQLPlannerHints = MapNull(RawData.Fields("extra_1").Value, "")

            Else
                SQLPlannerHints = ""

            End If


        End Get

    End Property


    ''' <summary>
    ''' When the planner is enabled, builds a new CSQLPlanner set up from the connection type and
    ''' the connection; otherwise returns Nothing. For REST API connections, the connection's Server
    ''' value is a comma list of DLL name, class ID, then an optional API key and security type. For
    ''' example, "api.dll,Cls,abc" sets the DLL, the class and the API key but no security type. PWD
    ''' is decrypted when it carries the "ENCRYPT:" prefix.
    ''' </summary>
    Friend ReadOnly Property MySQLPlannerWorker() As CSQLPlanner

        Get
            Dim oSQLPlaner As CSQLPlanner
            If Me.UseSQLPlannerForExec = True Then

                oSQLPlaner = New CSQLPlanner

                Dim strDLLName As String
                Dim strClassID As String
                Dim strDllAndClassID As Object
                Dim strPsWD As String

                With XCast.CastXConTyp(Me.MyConnectionType)
                    oSQLPlaner.CachCBTypeID = .ConenctionCacheDBTypeID

                    ' LeftJoinsSupported receives the connection type's sql_standard_id as an
                    ' integer, or 0 when it is Null.
                    oSQLPlaner.LeftJoinsSupported = CInt(MapNull(Me.MyConnectionType.RawData.Fields("sql_standard_id").Value, 0))

                    oSQLPlaner.ODBCJoinStyle = .IsProvidexConnTyp
                    oSQLPlaner.KeepWorkerDBAlive = False

                    oSQLPlaner.VIPMode = .IsVIPODBCConnTyp

                    oSQLPlaner.RESTServiceMode = .IsRESTAPIConnTyp

                    ' RESTServiceMode was already copied from the same flag above, so inside this
                    ' branch it is True either way.
                    If .IsRESTAPIConnTyp = True Then
                        With oSQLPlaner
                            .RESTServiceMode = True
                            strDllAndClassID = Split(XCast.CastXCon(Me.MyConnection).Server, ",")
                            strDLLName = strDllAndClassID(LBound(strDllAndClassID))
                            ' Server needs at least two comma-separated parts, or indexing the
                            ' class ID raises. Offsets are taken from LBound, so the optional
                            ' parts are read only when Split produced them.
                            strClassID = strDllAndClassID(LBound(strDllAndClassID) + 1)
                            .RESTIntegrationDll = strDLLName
                            .RESTIntegratorClassId = strClassID
                            .RESTAPIFilePath = XCast.CastXCon(Me.MyConnection).Catalog
                            .RESTUserName = MapNull(PLLIBICast_definst.CastXBrowsable(Me.MyConnection).RawData.Fields("UID").Value, "")
                            strPsWD = MapNull(PLLIBICast_definst.CastXBrowsable(Me.MyConnection).RawData.Fields("PWD").Value, "")
                            If Left(strPsWD, 8) = "ENCRYPT:" Then
                                strPsWD = Decrypt(strPsWD)
                            End If
                            .RESTPassword = strPsWD
                            ' A third part is the API key and a fourth is the security type. For
                            ' example, four parts set both, and three parts set only the key.
                            If UBound(strDllAndClassID) >= LBound(strDllAndClassID) + 2 Then
                                'The api key is also provided
                                .RESTApiKey = strDllAndClassID(LBound(strDllAndClassID) + 2)

                            End If

                            If UBound(strDllAndClassID) >= LBound(strDllAndClassID) + 3 Then
                                'The security type is also provided
                                .RESTSecurityType = strDllAndClassID(LBound(strDllAndClassID) + 3)

                            End If


                        End With

                    End If
                End With



                MySQLPlannerWorker = oSQLPlaner
            Else
                MySQLPlannerWorker = Nothing

            End If

        End Get

    End Property

    Public Sub MoveFirst() Implements IBrowsable.MoveFirst

        rstData.MoveFirst()

    End Sub

    Public Sub MoveLast() Implements IBrowsable.MoveLast

        rstData.MoveLast()

    End Sub

    Public Sub MoveNext() Implements IBrowsable.MoveNext

        rstData.MoveNext()

    End Sub

    Public Sub MovePrevious() Implements IBrowsable.MovePrevious

    End Sub

    ''' <summary>
    ''' Reloads every container ordered by name, then narrows the rows to the parent connection with
    ''' an ADO Filter. Connection details are joined only when IncludeConnDescInDetails is set, and
    ''' olap_type_id is added only when the deprecate-connection feature exists. The recordset is
    ''' replaced, so the position and any filter set earlier by SSeek, IsInFilter or AddToFilter are
    ''' lost.
    ''' </summary>
    Public Sub Refresh() Implements IBrowsable.Refresh

        If Not moParent Is Nothing Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If

        If Not rstData Is Nothing Then
            If rstData.State = ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If


        'Action:            SQL changed. Pervasive users do not have access to the metadata views, so
        '                   the SQL uses the tables directly.
        Dim strSQL1 As String

        If IncludeConnDescInDetails Then

            ' The parentheses group the first LEFT JOIN, so the second join to connection_type
            ' chains onto its result.
            strSQL1 = "SELECT ct.*, ci.name AS [Parent Connection], ci.connection_type_id " & vbNewLine

            If FeatureSupported(eFeatureName.fcDeprecateConnetion) Then
                strSQL1 = strSQL1 & ", ctt.olap_type_id " & vbNewLine

            End If

            strSQL1 = strSQL1 & "FROM ([container] ct " & vbNewLine

            strSQL1 = strSQL1 & " LEFT JOIN [connection_info] ci " & vbNewLine

            strSQL1 = strSQL1 & " ON ct.connection_info_id = ci.id) " & vbNewLine

            strSQL1 = strSQL1 & " LEFT JOIN [connection_type] ctt " & vbNewLine

            strSQL1 = strSQL1 & " ON ci.connection_type_id = ctt.id " & vbNewLine

        Else

            strSQL1 = "SELECT ct.* " & vbNewLine

            strSQL1 = strSQL1 & "FROM [container] ct " & vbNewLine

        End If

        If modSolutionAutoConnect.ISEvolutionBICProduct Then

            ' The licensing screen is applied to the FROM text before ORDER BY is appended, so it
            ' can add conditions on the alias ct.
            strSQL1 = modPastel.AppendEvolutionModuleLicensingScreen(strSQL1, "ct")
        End If

        strSQL1 = strSQL1 & " ORDER BY ct.name" & vbNewLine

        ' Under the SQLCESVD session flag, the updatable-recordset helper is given the table name
        ' "container". Otherwise it is given an empty name.
        If Not GSesh("SQLCESVD") Then

            rstData = GData.GetUpdateableRecordset(strSQL1, "")
        Else

            rstData = GData.GetUpdateableRecordset(strSQL1, "container")
        End If


        If Not moParent Is Nothing Then
            ' The leading space is kept. AddToFilter and IsInFilter append " AND (...)" to this
            ' text, for example " connection_info_id = 3 AND (name = 'X')".
            rstData.Filter = " connection_info_id = " & moParent.ID
        End If


    End Sub

    ''' <summary>
    ''' Inserts a row with quotes doubled in every text value, so O'Brien is written as 'O''Brien'.
    ''' It then reloads and leaves the cursor on the first row with that name. Refresh filters to
    ''' the parent connection, so if ConnectionID differs from the parent's ID the new row is
    ''' filtered out and Find ends at EOF.
    ''' </summary>
    Public Sub CreateNew(ByRef Name As String, ByRef ConnectionID As Integer, ByRef SourceContainer As String, ByRef Description As String)

        Dim strSQL As String

        strSQL = GData.GetInsertSQL _
          ("container", New Object() {"Name", "connection_info_id", "Source", "Description"}, New Object() {"'" & Replace(Name, "'", "''") & "'", ConnectionID, "'" & Replace(SourceContainer, "'", "''") & "'", "'" & Replace(Description, "'", "''") & "'"})

        GData.ExecTransaction(strSQL)

        Refresh()

        ' ADO Find searches forward from the current row, so MoveFirst makes the search cover
        ' every row.
        rstData.MoveFirst()
        rstData.Find(" name = '" & Replace(Name, "'", "''") & "'", , , )

    End Sub

    ''' <summary>
    ''' The WHERE clause matches on the same Name being written. It therefore updates connection,
    ''' source and description on every row that already has that name, and it cannot change the
    ''' name itself.
    ''' </summary>
    Public Sub UpdateExisting(ByRef Name As String, ByRef ConnectionID As Integer, ByRef SourceContainer As String, ByRef Description As String)


        Dim strSQL As String

        strSQL = GData.GetUpdateSQL _
          ("container", New Object() {"Name", "connection_info_id", "Source", "Description"}, New Object() {"'" & Replace(Name, "'", "''") & "'", ConnectionID, "'" & Replace(SourceContainer, "'", "''") & "'", "'" & Replace(Description, "'", "''") & "'"})
        strSQL = strSQL & "WHERE name = '" & Replace(Name, "'", "''") & "'" & vbNewLine

        GData.ExecTransaction(strSQL)

        Refresh()
    End Sub

    ''' <summary>
    ''' Deletes every container row with that name, quotes doubled, and reloads. Unlike Delete, it
    ''' checks neither permissions nor IsContainerUsed.
    ''' </summary>
    Public Sub DeleteExisting(ByRef Name As String)

        Dim strSQL As String

        strSQL = GData.GetDeleteSQL("container")
        strSQL = strSQL & "WHERE name = '" & Replace(Name, "'", "''") & "'" & vbNewLine

        GData.ExecTransaction(strSQL)

        Refresh()

    End Sub

    ''' <summary>
    ''' Clears the filter first, so after a seek the recordset shows all containers, not only the
    ''' parent's. Under SQLCESVD it scans the rows one by one; otherwise it uses ADO Find. Returns
    ''' True when a row with that ID is current, and leaves the cursor at EOF on a miss.
    ''' </summary>
    Public Function SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
        'Modification history:
        '                       Replaced custom find functionality with ADO Find
        '                       method.
        rstData.Filter = FilterGroupEnum.adFilterNone

        ' Starting from the first row lets both the Find and the manual scan cover the whole
        ' recordset.
        rstData.MoveFirst()

        If Not GSesh("SQLCESVD") Then

            rstData.Find(" ID = " & ID)
        Else
            ' Compares each row's ID and stops at the first match, or at EOF when none matches.
            Do While Not rstData.EOF
                If rstData.Fields("ID").Value = ID Then
                    Exit Do
                Else
                    rstData.MoveNext()
                End If
            Loop

        End If

        SSeek = Not rstData.EOF

    End Function

    ''' <summary>
    ''' Dispatches the keys published by MethodCallList. Any other name raises an error built on
    ''' vbObjectError that names the unsupported method.
    ''' </summary>
    Public Sub ExecMethod(ByVal Name) Implements ICustomMethods.ExecMethod


        Select Case Name
            Case "Sample"
                SampleData()

            Case "JoinTool"
                JoinTool()

            Case "CountRows"
                CountRows()


            Case "ShowDepends"     'PSDEV-164
                ShowDepends()

            Case "UnLockContainer"     'PSDEV-164
                UnLockContainer()

            Case "LockContainer"
                LockContainer()

            Case "UnLockContainerExpr"
                UnLockContainerExpressions()

            Case "LockContainerExpr"
                LockContainerExpressions()
            Case "GenPinCodeContainer"
                GenPinCode()

            Case "ShowIndexes"
                ShowIndexes()

            Case "AddIndexes"
                AddIndexes()

            Case "ParseAllExpressions"
                ParseAllExpressions()
            Case "ReplaceInAllExpressions"
                ReplaceInAllExpressions()

            Case Else
                Err.Raise(vbObjectError, "PLContainer.ExecMethod", "Unsupported Custom Method " & Name & ".")

        End Select


    End Sub

    ''' <summary>
    ''' Checks delete permission, then refuses when any report references the container and raises
    ''' with the list of those reports. Otherwise it deletes the container and its children. When
    ''' the expression list already exists, its locked-status checks are turned off for the cascade,
    ''' so locked expressions are deleted too, and turned back on afterwards.
    ''' </summary>
    Public Sub Delete() Implements IDeletable.Delete

        AssertPermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View, eSecuredActions.eDataBuildingBocks_ModTab_Delete}, -1)

        'Purpose : If the container is used in a report do not delete it
        'If it is really necessary first delete the report(s)

        If IsContainerUsed() Then

            GLOB.AXLentAdmin.Errors("CONTAINER_IN_USE").RaiseMe(Me.GetDependantReports())
        Else

            If Not moChildren Is Nothing Then
                XCast.CastXExpr(moChildren).IgnoreLockedStatus = True

                Call DeleteIBrowsableAndChildren(Me, Nothing)

                XCast.CastXExpr(moChildren).IgnoreLockedStatus = False
            Else
                Call DeleteIBrowsableAndChildren(Me, Nothing)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles a change of is_join before saving. Several switches ask for confirmation, and a No
    ''' answer writes the old type back into the edit. A graphical join that becomes a join keeps
    ''' its translated SQL as the source. Moves between graphical join and join, table or view clear
    ''' the source. When is_join is not among the edited fields, both type variables stay at their
    ''' default of 0, so this whole block is skipped.
    ''' </summary>
    Public Sub Update(ByVal Fields As Collection) Implements IEditable.Update

        'Assumes;           We are updating an existing container, taking care of the is_join status change

        Dim lngExistingContainerType As eContainerTypes
        Dim lngNewContainerType As eContainerTypes

        AssertDisallowBlankFields(Fields, New Object() {"name"})
        If IsInEditsCollection(Fields, "is_join") Then

            ' Reads the saved type from the current row, using the edit field's column name,
            ' before anything is written.
            lngExistingContainerType = rstData.Fields(Fields("is_join").Name).Value

            lngNewContainerType = Fields("is_join").value

        End If

        If lngExistingContainerType <> lngNewContainerType Then

            ' Yes keeps the new type and stores the translated join SQL in source, so the join
            ' starts from the graphical model's SQL. No writes the old type back so is_join is
            ' saved unchanged.
            If lngExistingContainerType = eContainerTypes.eERModel And lngNewContainerType = eContainerTypes.eJoin Then
                If GLOB.AXLentAdmin.AskYesNoQuestion("CHANGE_MODEL_TO_JOIN", New Object() {Name, "Graphical Join", "Join"}, "") = MsgBoxResult.Yes Then
                    'Action:            The translated SQL of the graphical join becomes the join source
                    Fields("source").value = SourceExpr()

                Else
                    Fields("is_join").value = lngExistingContainerType
                End If
            End If
            If lngExistingContainerType = eContainerTypes.eJoin And lngNewContainerType = eContainerTypes.eERModel Then
                If GLOB.AXLentAdmin.AskYesNoQuestion("CHANGE_JOIN_TO_MODEL", New Object() {Name, "Join", "Graphical Join"}, "") = MsgBoxResult.Yes Then
                    Fields("source").value = ""


                Else
                    Fields("is_join").value = lngExistingContainerType
                End If

            End If
            ' Graphical join to table or view asks first. Table or view to graphical join, further
            ' down, clears the source without asking.
            If lngExistingContainerType = eContainerTypes.eERModel And lngNewContainerType = eContainerTypes.eTable Then
                If GLOB.AXLentAdmin.AskYesNoQuestion("CHANGE_MODEL_TO_TABLE_OR_VIEW", New Object() {Name, "Graphical Join", "Table"}, "") = MsgBoxResult.Yes Then
                    Fields("source").value = ""
                Else
                    Fields("is_join").value = lngExistingContainerType
                End If

            End If
            If lngExistingContainerType = eContainerTypes.eERModel And lngNewContainerType = eContainerTypes.eView Then
                If GLOB.AXLentAdmin.AskYesNoQuestion("CHANGE_MODEL_TO_TABLE_OR_VIEW", New Object() {Name, "Graphical Join", "View"}, "") = MsgBoxResult.Yes Then
                    Fields("source").value = ""
                Else
                    Fields("is_join").value = lngExistingContainerType
                End If

            End If

            If lngExistingContainerType = eContainerTypes.eTable And lngNewContainerType = eContainerTypes.eERModel Then
                Fields("source").value = ""

            End If


            If lngExistingContainerType = eContainerTypes.eView And lngNewContainerType = eContainerTypes.eERModel Then
                Fields("source").value = ""

            End If

            ' On connections of the type checked here, with planner support, the planner flag
            ' follows the new type. A cleared flag becomes -1 when the new type is graphical join,
            ' join or SQL query. A set flag becomes 0 for any other type. The decision uses the
            ' new type variable even when a No answer above reset is_join.
            If Not IsSimplyAccounting() Then
                'Code for BICore 8398 : field extra_int_1 is used in
                'very different ways for simply containers (and possible others).
                'Note that the true value cannot be used on a join
                If CType(MyConnection, CXLentCon).IsProvidexConnectionType Then

                    If FeatureSupported(eFeatureName.fcBusinessInteligence_SQLPlanner) Then
                        ' Fields("extra_int_1") is looked up by key, so the edit collection must
                        ' contain that field whenever this branch runs.
                        If MapNull(rstData.Fields(Fields("extra_int_1").Name).Value, 0) = 0 Then
                            If lngNewContainerType = eContainerTypes.eERModel Or lngNewContainerType = eContainerTypes.eJoin Or lngNewContainerType = eContainerTypes.eSQLQuery Then

                                Fields("extra_int_1").value = -1
                            End If
                        Else
                            If Not (lngNewContainerType = eContainerTypes.eERModel Or lngNewContainerType = eContainerTypes.eJoin Or lngNewContainerType = eContainerTypes.eSQLQuery) Then

                                Fields("extra_int_1").value = 0

                            End If

                        End If
                    End If
                End If
            End If


        End If


        ' Writes all edits, including any type reset or source rewrite made above, through the
        ' shared update helper.
        msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)

    End Sub

    ''' <summary>
    ''' Builds an OR list of FilterField = 'value' terms. It either installs that list as the filter
    ''' or ANDs it in parentheses onto the existing filter. For example, field name with values
    ''' {"a","b"} on an unfiltered recordset gives name = 'a' OR name = 'b'. A non-array argument
    ''' leaves the filter unchanged.
    ''' </summary>
    Public Sub IsInFilter(ByVal FilterField As String, ByVal AllowedValues As Object)

        Dim strNewFilter As String


        If IsArray(AllowedValues) Then

            Dim lngUpper As Integer
            Dim lngLower As Integer
            Dim Index As Integer

            lngLower = LBound(AllowedValues)
            lngUpper = UBound(AllowedValues)


            ' OR is added after every value except the one at UBound, so the list has no trailing
            ' operator.
            For Index = lngLower To lngUpper

                strNewFilter = strNewFilter & FilterField & " = '" & AllowedValues(Index) & "'"

                If UBound(AllowedValues) <> Index Then

                    strNewFilter = strNewFilter & " OR "

                End If

            Next Index

            ' An unfiltered ADO recordset reports adFilterNone (0), so its string form "0" is
            ' compared with the string form of the enum value.
            If CStr(rstData.Filter) = CStr(FilterGroupEnum.adFilterNone) Then

                rstData.Filter = strNewFilter
            Else
                rstData.Filter = rstData.Filter & " AND (" & strNewFilter & ")"

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns a sample recordset of the source, or of OverRideSourceString when that is non-empty.
    ''' It runs the parent connection's on-connect script, substitutes system and pass-through
    ''' variables, then calls GetDataSample. The call gets the connection's cursor location,
    ''' isolation level, the container timeout and, when enabled, a planner worker. Only the
    ''' connection's script runs here, which is why SampleData runs the container's own script
    ''' before calling this.
    ''' </summary>
    Public Function GetSample(Optional ByVal OverRideSourceString As String = "", Optional ByRef OverideSampleSize As Integer = -1, Optional ByVal ReturnAllRows As Boolean = False) As Object

        'Called By:         SampleData() and anything else by Library Users
        '                   A cut down version of ShowSample Data
        'Returns:           Recordset of data - sample

        Dim rsData As Recordset
        Dim strSourceString As String
        Dim oConn As CXLentCon

        If OverRideSourceString > "" Then
            strSourceString = OverRideSourceString
        Else
            strSourceString = SourceExpr()
        End If

        Dim lngSampleLimit As Integer

        ' The row limit is -1 for all rows, the session SampleLimit when OverideSampleSize is -1,
        ' or the given size. For example, ReturnAllRows False with size 50 asks for 50 rows.
        If ReturnAllRows Then

            lngSampleLimit = -1

        Else


            lngSampleLimit = IIf(OverideSampleSize = -1, GSesh("SampleLimit"), OverideSampleSize)

        End If

        'Execute the container's On Connect script before we do anything:

        oConn = XCast.CastXCon(Me.Parent)
        ' Connection variables are cached before the script runs and before substitution below.
        With oConn
            .CacheAllConnectionVariables(True)

            .ExecuteOnConnectScript()
        End With

        strSourceString = SubstituteSysVars(strSourceString, False, False, False, Nothing, Nothing, False)

        ' Here system variables are substituted before pass-through values. GetUserSelectFields
        ' does them in the opposite order, and Parse substitutes system variables on both sides.
        strSourceString = SubstituteUserSelectPassThroughVars(strSourceString, ID, GetContainerSysVarList(ID, False))

        Dim strConnectString As String
        Dim CursorLoc As ADODB.CursorLocationEnum
        Dim intIsolationLevel As Integer

        With oConn
            strConnectString = .ConnectionString
            CursorLoc = .UseCursorTypeOnDataQueries

            ' The connection's requested level is used only when it says one must be set;
            ' otherwise the driver-default value is passed.
            If .RequiresIsolationLevelToBeSet = True Then
                intIsolationLevel = .RequestedIsolationLevel
            Else
                intIsolationLevel = CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL
            End If
        End With

        'CursorCode - PSDEV-709

        Dim oSQLPlannerWorker As CSQLPlanner

        If UseSQLPlannerForExec = True Then
            oSQLPlannerWorker = MySQLPlannerWorker
        End If

        Dim lngConnectionTypeID As Integer

        ' Reading MyConnectionType runs its two lookups and builds the type object just to get its
        ' ID.
        With Me.MyConnectionType
            lngConnectionTypeID = .ID
        End With

        ' Outside the accounting build, BICore passes the final SQL text to the integrator's
        ' ParseContainerSQL event before execution.
        If modSimplyAccounting.IsSimplyAccounting = False Then
            If modSolutionAutoConnect.IsBICore Then
                If gblnTracing = True Then TraceLogMsg("GIntegrator.EventHandling.ParseContainerSQL strSQL", "CALL ROUTINE")
                GIntegrator.EventHandling.ParseContainerSQL(strSourceString)

            End If
        End If
        ' IsStoredProc and IsSQLQuery tell GetDataSample how to treat the source text.
        ' DisableSQLParse and the PVS auto-connect flag come from the session and the parent
        ' connection.
        rsData = GetDataSample(strConnectString, strSourceString, "*", lngSampleLimit, IsStoredProc, QueryGovernorLimit, XCast.CastXCon(Me.Parent).IsPVSAutoConnect, IsSQLQuery, GSesh("DisableSQLParse"), CursorLoc, oSQLPlannerWorker, lngConnectionTypeID, intIsolationLevel)

        Return rsData

    End Function

    Public Function ActionMove(ByVal OriginalPlaceID As Integer, ByVal NewPlaceID As Integer) As Object Implements IMoveable.ActionMove


    End Function


    ''' <summary>
    ''' Checks move permission and hands off to MoveIMoveable, returning its integer result. Parent
    ''' must be set, because its ID is read first.
    ''' </summary>
    Public Function Move() As Object Implements IMoveable.Move
        'Modified to enable multiple selection
        Dim lngOriginalParentID As Integer
        Dim lngResult As Integer
        AssertPermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View, eSecuredActions.eDataBuildingBocks_ModTab_Move}, -1)

        lngOriginalParentID = Parent.ID

        lngResult = MoveIMoveable(Me, 1, -1)

        Move = lngResult

    End Function

    ''' <summary>
    ''' Checks the container against its data source and returns an empty string on success or an
    ''' error text. Cubes on local-cube or OLAP-services connection types are checked by listing
    ''' cubes filtered to the source name. All other containers run their SQL against the
    ''' connection. A stored procedure or SQL query runs its own text, and any other type is wrapped
    ''' so that no rows return.
    ''' </summary>
    Public Function Parse() As String Implements IParseable.Parse

        Dim strSQL As String
        Dim oSchema As CXLentSchema
        Dim rsTables As IBrowsable
        Dim oConType As IBrowsable
        Dim oExec As CXLentExec
        Dim strConnectString As String
        Dim strFieldFilter As String
        Dim strSource As String
        Dim cursorloc As ADODB.CursorLocationEnum

        'Purpose : Generic container object parse method
        'Parameters : Should not require any arguments
        'Returns : Either nothing or an error string
        Dim oCon As CXLentContainer
        oCon = Me
        oConType = XCast.CastXContainer(oCon).MyConnectionType
        ' The OLAP check uses the connection type's OlapTypeID, not is_join, so the cube path
        ' depends on the connection rather than on the container type.
        If IsIn(New Object() {CXLentConTyp.eOLAPConType.eLocalCube, CXLentConTyp.eOLAPConType.eOLAPServices}, XCast.CastXConTyp(oConType).OlapTypeID) Then
            oSchema = New CXLentSchema
            rsTables = oSchema

            strSource = SourceExpr
            'Action:            Set the correct parameters on the schema object
            With oSchema
                With XCast.CastXCon(Parent)
                    .CacheAllConnectionVariables(True)
                    ' Me.ExecuteOnConnectScript runs the container's own script, not the
                    ' connection's, even though it sits inside the connection's With block.
                    If OnConnectScript > "" Then
                        Call Me.ExecuteOnConnectScript()
                    End If
                    oSchema.ConnectionString = .ConnectionString
                End With
                .CommandTimeout = GSesh("SQLExecTimeoutDefault")
                .SchemaType = CXLentSchema.eSchemaType.eCubes
            End With

            ' Errors from the schema refresh and filter jump to Err_Look, which returns the error
            ' text instead of raising.
            On Error GoTo Err_Look

            rsTables.Refresh()

            'Action:            Add the filter to the schema object itself so that the
            '                   cubes returned are filtered
            oSchema.AddToFilter("CUBE_NAME = '" & strSource & "'")




            ' The filter is applied after Refresh. EOF at this point means no cube in the source
            ' has that name.
            If rsTables.EOF Then
                Parse = GLL("ERR_CUBE_NOT_IN_DATA_SOURCE", strSource)
            Else
                Parse = ""
            End If


            Exit Function

Err_Look:
            Parse = Err.Description
            Exit Function

        End If

        'DON'T BOTHER WITH FILTERED FIELD LIST LOOKUP ANY REFERENCES OUT OF PERVASIVE METADATA AREAS
        strFieldFilter = "*"

        strSource = SourceExpr

        'Execute the container's On Connect script before we do anything:

        With XCast.CastXCon(Me.Parent)
            .CacheAllConnectionVariables(True)

            If OnConnectScript > "" Then
                Call Me.ExecuteOnConnectScript()

            End If
        End With

        If Me.IsStoredProc Then
            'Parse the SQL for stored proc containers
            'For Stored Procedures, if the user selected pass through params then we need to
            'substitute them
            strSQL = strSource

            ' System variables are substituted again after the pass-through values. A pass-through
            ' value that contains a system variable is therefore resolved too.
            strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)
            strSQL = SubstituteUserSelectPassThroughVars(strSQL, ID, GetContainerSysVarList(ID, False))
            strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)

        Else
            ' Predefined containers are wrapped as SELECT * FROM source WHERE 1 = 0, so only the
            ' shape is checked. A source that already has a WHERE gets AND instead, for example
            ' Sales WHERE x = 1 becomes SELECT * FROM Sales WHERE x = 1 AND 1 = 0.
            If Me.IsSQLQuery Then
                'also parse the sys vars and the user selected pass through params.
                strSQL = strSource
                strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)
                strSQL = SubstituteUserSelectPassThroughVars(strSQL, ID, GetContainerSysVarList(ID, False))

                strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)
            Else
                'SQL for pre-defined containers
                strSQL = "SELECT " & strFieldFilter & " FROM " & strSource & " " & _
                    IIf(DoesContainWhereClause(strSource), "AND", "WHERE") & _
                    " 1 = 0"


                strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)

                strSQL = SubstituteUserSelectPassThroughVars(strSQL, ID, GetContainerSysVarList(ID, False))
                strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)
            End If
        End If

        ' The connection string and cursor location come from the parent connection node, not from
        ' MyConnection.
        With XCast.CastXCon(Me.Parent)
            strConnectString = .ConnectionString
            cursorloc = .UseCursorTypeOnDataQueries
        End With

        oExec = New CXLentExec

        If modSolutionAutoConnect.IsBICore Then
            ' The connection type ID is passed to the executor only in the BICore build.
            oExec.ConnectionTypeID = oConType.ID



        End If

        With XCast.CastXCon(Me.Parent)

            oExec.UsingPastelAutoConnectionSystem = .IsPVSAutoConnect
            If .RequiresIsolationLevelToBeSet = True Then
                oExec.IsolationLevel = .RequestedIsolationLevel
            End If
        End With

        ' A planner worker is attached only when the container's planner flag is on, the same rule
        ' GetSample follows.
        If Me.UseSQLPlannerForExec = True Then
            oExec.SQLPlannerObject = MySQLPlannerWorker

        End If
        ' Runs with a static cursor and the container's timeout. Failures are read back from
        ' ErrorsOccurred and LastError instead of being caught here.
        oExec.Exec(strConnectString, strSQL, False, QueryGovernorLimit, -1, Nothing, False, False, CBool(GSesh("DisableSQLParse")), cursorloc, CursorTypeEnum.adOpenStatic)

        If oExec.ErrorsOccurred Then
            Parse = oExec.LastError
            ' Two error classes raise dedicated errors after Parse has its text, so in those cases
            ' the method raises instead of returning.
            If GLOB.IsPVSDBConnectionError(oExec.LastErrorNum) Then
                GLOB.AXLentAdmin.Errors("NO_PERVASIVE_DATABASE_NAME").RaiseMe()
            ElseIf GLOB.IsMissingDateDimError(oExec.LastErrorNum) Then
                GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_DOES_NOT_EXIST").RaiseMe(New Object() {"ixmerix_tbl_date_dimension"})
            End If

        Else
            Parse = ""
        End If
        oExec = Nothing

    End Function

    ''' <summary>
    ''' Runs the container's own on-connect script, fetches a sample limited to the session
    ''' SampleLimit, shows it in the sample viewer, and then closes the recordset.
    ''' </summary>
    Public Sub SampleData()
        AssertPermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View}, -1)

        Dim rsData As Recordset

        If OnConnectScript > "" Then
            Call Me.ExecuteOnConnectScript()
        End If

        rsData = GetSample("", -1, False)

        If Not rsData Is Nothing Then
            ShowSampleData(rsData, Name, GSesh("SampleLimit"), False, Nothing, True, 300)
        End If


        If Not rsData Is Nothing Then
            If rsData.State = ObjectStateEnum.adStateOpen Then
                rsData.Close()
            End If
        End If
        rsData = Nothing
    End Sub
    ''' <summary>
    ''' Runs COUNT(*) over the source with a client cursor and shows the first column of the result.
    ''' It passes -1 as both the row limit and the timeout. It uses SourceExpr directly, with no
    ''' system or pass-through variable substitution, and runs only the connection's script, not the
    ''' container's.
    ''' </summary>
    Public Sub CountRows()

        AssertPermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View}, -1)


        Dim rsData As Recordset
        Dim oConn As CXLentCon
        Dim lngCount As Integer

        oConn = XCast.CastXCon(Me.Parent)
        With oConn
            .CacheAllConnectionVariables(True)
            .ExecuteOnConnectScript()


            rsData = GetDataSample(.ConnectionString, Me.SourceExpr, "COUNT(*)", -1, False, -1, .IsPVSAutoConnect, False, False, CursorLocationEnum.adUseClient, Nothing, -1, CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL)

        End With
        lngCount = rsData.Fields(0).Value
        If Not rsData Is Nothing Then
            If rsData.State = ObjectStateEnum.adStateOpen Then
                rsData.Close()
            End If
        End If
        rsData = Nothing
        MsgBox(GLL("MSG_TABLE_ROW_COUNT", CStr(lngCount)), vbInformation, GLL("HEAD_ROW_COUNT"))

    End Sub
    ''' <summary>
    ''' Shows the reports that reference this container, using the same entity query as Delete, or a
    ''' message that none do.
    ''' </summary>
    Public Sub ShowDepends() 'PSDEV-164
        Dim strDepType As String
        AssertPermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View}, -1)


        If IsContainerUsed() Then
            strDepType = GLOB.AXLentAdmin.GetLabel("DEPENDANCY_LIST", New Object() {Me.GetDependantReports})
            MsgBox(strDepType, vbInformation, GLL("HEAD_DEPENDS_LIST"))

        Else
            MsgBox(GLL("MSG_CONTAINER_NO_DEPENDS"), vbInformation, GLL("HEAD_NO_DEPENDS"))

        End If

    End Sub

    ''' <summary>
    ''' Counts report_entity rows of entity type 1 that point at this container's ID and belong to
    ''' an existing report, through the inner join. Any count above zero means the container is in
    ''' use and cannot be deleted.
    ''' </summary>
    Public Function IsContainerUsed() As Boolean
        Dim lngRecordCount As Object

        lngRecordCount = GData.GetDataValue("SELECT COUNT(report_entity.id) FROM report_entity " & _
        "INNER JOIN report ON report_entity.report_id = report.id " & _
        "WHERE entity_id = " & ID & " AND report_entity_type_id = " & "1")

        IsContainerUsed = lngRecordCount > 0
    End Function

    ''' <summary>
    ''' Builds a "name [ID : n]" string for each referencing report, so a report Sales with ID 12
    ''' gives Sales [ID : 12]. When the SQLSVD session flag is 0 it concatenates with &amp; and
    ''' CSTR; otherwise it uses + and convert, because the two SQL dialects join text differently.
    ''' </summary>
    Private Function GetDependantReports() As String

        Dim rsReportName As Recordset

        If GSesh("SQLSVD") = 0 Then

            rsReportName = GData.GetDataRecordset("SELECT DISTINCT '' & report.name & ' [ID : ' & CSTR(report.id) & ']'  FROM report_entity INNER JOIN report ON report_entity.report_id = report.id WHERE entity_id = " & ID & " AND report_entity_type_id = " & "1")

        Else

            rsReportName = GData.GetDataRecordset("SELECT DISTINCT '' + report.name + ' [ID : ' + convert(varchar, report.id) + ']'  FROM report_entity INNER JOIN report ON report_entity.report_id = report.id WHERE entity_id = " & ID & " AND report_entity_type_id = " & "1")
        End If


        ' GetString with default arguments joins rows with ADO's default separators: tab between
        ' columns, carriage return between rows.
        GetDependantReports = rsReportName.GetString
        rsReportName.Close()

    End Function

    ''' <summary>
    ''' Only expressions can be pasted into a container; any other cloned object is refused.
    ''' </summary>
    Public Function CanPasteThis(ByRef CopyInstructs As CCopyInstructions) As Boolean Implements IPasteInto.CanPasteThis

        CanPasteThis = TypeOf CopyInstructs.ObjectClone Is CXLentExpr

    End Function

    ''' <summary>
    ''' Requires the container flag to be unlocked, and stored procedure containers accept only raw
    ''' field or pass-through expressions. It then clones the expression under this container with a
    ''' "copy of" name inside a transaction and returns the new ID.
    ''' </summary>
    Public Function Paste(ByRef CopyInstructs As CCopyInstructions) As Object Implements IPasteInto.Paste

        On Error GoTo Err_Proc

        AssertProtectedContainer()

        Dim lngNewID As Integer
        Dim blnTransactionStarted As Boolean
        Dim strNewName As String

        ' The type check comes before BeginTrans, so an incompatible paste raises without opening
        ' a transaction.
        AssertCompatibleExpressionType(XCast.CastXExpr(CopyInstructs.ObjectClone).ExprTypeID)

        ' blnTransactionStarted tracks whether a rollback is needed. It is cleared after the
        ' commit so a later error does not roll back committed work.
        GData.Connection.BeginTrans()
        blnTransactionStarted = True
        strNewName = GLL("OBJ_COPY_OF", CopyInstructs.ObjectClone.Name)
        lngNewID = XCast.XCloneObject(CopyInstructs, Me, strNewName, False)
        GData.Connection.CommitTrans()

        blnTransactionStarted = False


        Paste = lngNewID
        Exit Function

Err_Proc:
        ' The error is saved before the rollback, which could reset Err, and PopError raises it
        ' again afterwards.
        Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))

        If blnTransactionStarted Then
            GData.Connection.RollbackTrans()
        End If
        Call PopError(CError.RaiseActions.eRaiseAndClear)

    End Function

    ''' <summary>
    ''' Set while a Join Tool window is open for this container, so a second JoinTool call returns
    ''' at once. The JoinToolClosed handler clears it.
    ''' </summary>
    Dim mblnJoinToolOpen As Boolean
    ''' <summary>
    ''' Opens the graphical join designer and attaches it to the text box of this container's source
    ''' on the admin form. When UnHookPropertyAddIn returns True, the tool is not opened and the
    ''' open flag is cleared again.
    ''' </summary>
    Public Sub JoinTool()

        AssertPermissionCheck(New Object() {eSecuredActions.eDataBuildingBocks_View, eSecuredActions.eDataBuildingBocks_ModTab_CanModTab}, -1)
        'PSDEV529
        If mblnJoinToolOpen Then

            ' Returning here leaves the already open tool untouched.
            Exit Sub

        Else

            mblnJoinToolOpen = True


        End If

        Dim oJoinTool As CJoinTool

        Dim frm As frmIxsaNixAdmin

        'Purpose : Checks for a compatible DLL and then instantiates JoinTool

        frm = FindIxsaNixAdminForm(frmIxsaNixAdmin.enumModes.eAdministrator)
        'Action:                    Unhook the window here as we may have come in from a validation issue

        'PSDEV-858 included the admin form in the unhook call as well
        If Not UnHookPropertyAddIn(frm) Then

            oJoinTool = New CJoinTool
            ' The handler is attached before the tool is hooked to the form, so closing the tool
            ' always clears mblnJoinToolOpen, and the handler then detaches itself.
            AddHandler oJoinTool.JoinToolClosed, AddressOf Me.oJoinTool_JoinToolClosed

            'JoinTool must have been registered as an OLE Server at packaging
            'or installation time.

            AssertIsCompatableDLLVersion(oJoinTool, "GALVALIO.DLL")

            ' In the BICore build, the tool's resource collection is set for the module that owns
            ' the tool.
            If IsBICore() Then
                TrySetResourceCollection(oJoinTool, CStringResfactory.jalleLixCoreDLLModule.eGALVALIO)
            End If

            With oJoinTool
                'Populate the integrated database connection of the join tool
                If modMain.GIntegrator.FeatureSupport.UsesIntegratedDatabaseConnection = True Then
                    With XCast.CastXCon(Parent)
                        If .IsIntegratedBridgedConnection = True Then
                            TrySetIntegratedDBConnection(oJoinTool)
                        End If
                    End With
                End If

                ' The tool connects with the parent connection's string, the same one GetSample
                ' and Parse use.
                .ConnString = XCast.CastXCon(Parent).ConnectionString
                ' This line runs before On Error Resume Next, so a missing grandparent raises
                ' here, not silently.
                .SQLStandard = CInt(Parent.Parent.RawData.Fields("sql_standard_id").Value)
                .UseInvertedCommas = gblnUSeInvertedCommas
                ' Errors while resolving the driver name are ignored, and ProblematicDriver keeps
                ' its default.
                On Error Resume Next

                If Not Parent.Parent Is Nothing Then
                    Dim strDriverName As String
                    strDriverName = Parent.Parent.Name
                    .ProblematicDriver = GetProblematicDriverIDFromName(strDriverName)
                End If

                On Error GoTo 0
            End With

            ' The target text box is found by using the position of the "source" entry in
            ' EditFields as a control tag. EditFields must therefore contain that entry, which
            ' needs an unlocked container flag and the view and modify-table permissions.
            Call HookPropertyAddInV2(oJoinTool, frm, frm.txtFieldMulti(FindControlIDByTag(frm.txtFieldMulti, CStr(FindCollectionEntryIndex(Me.EditFields, "source")))), True)

            oJoinTool = Nothing

        Else
            ' The open flag is cleared so a later call can try again.
            mblnJoinToolOpen = False
        End If
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Detaches itself from the tool that raised the event and clears the open flag so JoinTool can
    ''' run again.
    ''' </summary>
    Private Sub oJoinTool_JoinToolClosed(ByVal sender As Object, ByVal e As System.EventArgs)

        RemoveHandler CType(sender, GALVALIO.CJoinTool).JoinToolClosed, AddressOf Me.oJoinTool_JoinToolClosed
        mblnJoinToolOpen = False

    End Sub

    ''' <summary>
    ''' Any error from the late-bound assignment, whatever its cause, is reported as
    ''' OLD_VERSION_OF_JOIN_TOOL_INSTALLED.
    ''' </summary>
    Private Sub TrySetIntegratedDBConnection(ByRef oJoinTool As Object)

        'Action:            This contains the call to set the plugin properties
        'Older versions of the Join Tool do not have this property.
        'PSDEV-2196
        On Error GoTo Err_Proc

        oJoinTool.IntegratedDBConnection = GIntegrator.GetIntegratedDatabaseConnection()
        Exit Sub

Err_Proc:
        GLOB.AXLentAdmin.Errors("OLD_VERSION_OF_JOIN_TOOL_INSTALLED").RaiseMe()

    End Sub


    ''' <summary>
    ''' Wraps a single action in an array, then runs the feature-level check followed by the
    ''' object-level check. The object check uses this container's ID and Name, or OverrideID with
    ''' an empty name. PermissionCheck relies on these calls raising when access is denied.
    ''' </summary>
    Public Sub AssertPermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = -1) Implements IPermissionCheck.AssertPermissionCheck
        If Not IsArray(Action) Then
            Action = New Object() {Action}

        End If

        If OverrideID = -1 Then

            SecurityAssertionFCE(GSECURER_CNT, Action)

        Else
            SecurityAssertionFCE(GSECURER_CNT, Action)

        End If

        ' With no override, ID and Name are read from the current row, so the recordset must be
        ' positioned on a row.
        If OverrideID = -1 Then
            SecurityAssertionACE(GSECURER_CNT, ID, Action, Name)
        Else
            SecurityAssertionACE(GSECURER_CNT, OverrideID, Action, "")
        End If
    End Sub

    ''' <summary>
    ''' Turns the asserting check into a Boolean by running it with errors suppressed. Any error,
    ''' not only a denial, yields False.
    ''' </summary>
    Public Function PermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = -1) As Boolean Implements IPermissionCheck.PermissionCheck
        On Error Resume Next

        Call AssertPermissionCheck(Action, OverrideID)


        PermissionCheck = Err.Number = 0

    End Function

    ''' <summary>
    ''' Rewrites prot_stamp. The first character is the container flag and the second the expression
    ''' flag, and -1 leaves a flag unchanged. For example, "10" with ContainerFlag 0 becomes "00",
    ''' and "10" with ExprFlag 1 becomes "11". The new stamp is saved through the shared update
    ''' helper, and then the controlling form is told to refresh.
    ''' </summary>
    Public Sub ChangeContainerProtection(Optional ByVal ContainerFlag As Integer = -1, Optional ByVal ExprFlag As Integer = -1)
        'Purpose : Changes the container and/or expression protection flags of the protection stamp
        'Code Change : Stamp handling lets expression and container protection be changed independantly

        'IF YOU CHANGE THIS CODE HERE THEN YOU NEED TO EXAMINE CanView AND CanViewChildren

        Dim strStamp As String
        Dim colParameters As Collection

        ElgnodChk()  '   Test a license for the Wizard

        colParameters = New Collection
        colParameters.Add(FieldFactory("prot_stamp", "Container Protection Stamp", 200, 50, enumEditMethod.emEdit, True, Nothing, Nothing, ""), "prot_stamp", , )
        strStamp = MapNull(RawData.Fields("prot_stamp").Value, "")

        ' A missing stamp starts as "11", both unlocked, so setting one flag yields a full
        ' two-character stamp.
        strStamp = MapBlank(strStamp, "11")  '   1 no mod 1 protected
        ' Any characters beyond the first are kept. The flag values are concatenated as text, so
        ' only 0 and 1 keep the stamp readable by CanView.
        If ContainerFlag <> -1 Then
            strStamp = ContainerFlag & Mid(strStamp, 2)
        End If
        If ExprFlag <> -1 Then
            strStamp = Left(strStamp, 1) & ExprFlag & Mid(strStamp, 3)
        End If

        ' The field collection holds only prot_stamp, so the update helper touches no other
        ' column.
        colParameters("prot_stamp").value = strStamp


        msub_IEditable_Update(colParameters, Me, False, False, "", Nothing, True)

        colParameters = Nothing

        ' moUI is late-bound, and its refresh redraws the explorer after the stamp changes.
        moUI.mnuRefresh_Click()


    End Sub

    ''' <summary>
    ''' The creator company unlocks directly, and anyone else must enter the container pin. The
    ''' Static counter is held per instance. A wrong pin raises inside AssertCheckPinCode before the
    ''' decrement, so failures add up, and after more than ten this method raises
    ''' UNLOCK_INTRUDER_DETECT on every call for the life of this object.
    ''' </summary>
    Public Sub UnLockContainer()

        Static ec As Integer

        ' The check comes before the creator test, so once the limit is reached even the creator
        ' company is refused on this instance.
        If ec > 10 Then

            Call GLOB.AXLentAdmin.Errors("UNLOCK_INTRUDER_DETECT").RaiseMe()
        End If
        'Purpose : If container stamp ok then allow operation

        If IsContainerCreator = False Then

            'Actions : Override ability to modify protected containers allowing user to modify anyway
            'See CanView (Container) for an explanation of the protection stamp
            ec = ec + 1

            ' A blank or cancelled pin returns False and leaves the stamp unchanged; a matching
            ' pin sets the container flag to 1.
            If AssertCheckPinCode(ePinCodedObjectTypes.ePinContainer) Then
                Call ChangeContainerProtection(1, )
            End If
            ec = ec - 1

        Else
            Call ChangeContainerProtection(1)

        End If

    End Sub

    ''' <summary>
    ''' Sets the container flag to 0 and leaves the expression flag as it was.
    ''' </summary>
    Public Sub LockContainer()

        Call ChangeContainerProtection(0)

    End Sub

    ''' <summary>
    ''' Expression counterpart of UnLockContainer, using the expression pin and the instance field
    ''' mlngIntruderDetect as its attempt counter.
    ''' </summary>
    Public Sub UnLockContainerExpressions()

        If mlngIntruderDetect > 10 Then


            Call GLOB.AXLentAdmin.Errors("UNLOCK_INTRUDER_DETECT").RaiseMe()
        End If
        'Action:            If CanViewChildren (expressions) then allow operation - else (only modify the container protection stamp flag)
        'Reason:            Enhance flexibility of data container tasks.
        '                   User modification to container protection leaving expression protection unchanged

        If IsContainerCreator = False Then

            'Actions : Override ability to modify locked containers (and their fields) and allowing user to modify explicitly
            'See CanViewChildren(Container) for an explanation of the protection stamp
            mlngIntruderDetect = mlngIntruderDetect + 1
            ' A match sets only the expression flag to 1; the container flag is untouched.
            If AssertCheckPinCode(ePinCodedObjectTypes.ePinExpression) Then
                Call ChangeContainerProtection(, 1)
            End If
            mlngIntruderDetect = mlngIntruderDetect - 1
        Else
            Call ChangeContainerProtection(, 1)

        End If


    End Sub

    ''' <summary>
    ''' Sets the expression flag to 0 and leaves the container flag as it was.
    ''' </summary>
    Public Sub LockContainerExpressions()
        'Reason:            Enhance flexibility of data container tasks.
        'Code Change:       A separate function call has been added to facilitate the independent modiifcation
        '                   of the controlling parameter

        Call ChangeContainerProtection(, 0)

    End Sub

    ''' <summary>
    ''' Raises when the container flag is 0. Paste calls it before any change.
    ''' </summary>
    Private Sub AssertProtectedContainer()


        'Purpose : Helper function to disallow modifactions if the container protection stamp is incorrect

        If Not CanView Then
            Call GLOB.AXLentAdmin.Errors("CONTAINER_PROTECTED_MODIFY").RaiseMe()
        End If

    End Sub

    ''' <summary>
    ''' Raises when the expression flag is 0. UserAdd calls it before offering expression types.
    ''' </summary>
    Private Sub AssertProtectedExpressions()
        'Purpose : Helper function to disallow modifactions if the expression protection stamp is incorrect

        If Not CanViewChildren Then
            Call GLOB.AXLentAdmin.Errors("EXPRESSIONS_PROTECTED_MODIFY").RaiseMe()
        End If

    End Sub

    ''' <summary>
    ''' Builds the pin as a weighted sum over a string made from the company, the container name and
    ''' prot_creator, with different layouts for container and expression pins. Each character adds
    ''' its code times its 1-based position, plus 67 times the position. For "AB" that is (65+67) +
    ''' (132+134) = 398. The Integer total comes back as text.
    ''' </summary>
    Private Function GetPinCode(ByRef eObjectType As ePinCodedObjectTypes, ByVal CompanyName As String) As String

        ElgnodChk()
        'Purpose : Determines the correct PINCode for the object based on the selected company and object type
        'Arguments : eObjectType is the type of pincode required - either for the container or for a field in a container
        'Returns : Either nothing or the pincode

        Dim strTmp As String
        Dim intCount As Integer
        Dim vntCo As Object
        Dim lngTotal As Integer


        ' With no company name, vntCo stays unset, no pin is computed and the result is Nothing.
        If CompanyName > "" Then
            vntCo = CompanyName
        End If

        If vntCo > "" Then

            ' The container layout puts the company first with a single separator. The expression
            ' layout puts the name first with a three-character separator, so the same inputs give
            ' different sums.
            If eObjectType = ePinCodedObjectTypes.ePinContainer Then
                strTmp = vntCo & "|" & Name & MapNull(RawData.Fields("prot_creator").Value, "")
            ElseIf eObjectType = ePinCodedObjectTypes.ePinExpression Then
                'Not expressed as normal stamps just now - simply a pincode
                strTmp = Name & "<|<" & vntCo & MapNull(RawData.Fields("prot_creator").Value, "")
            End If

            ' Positions start at 1, so the first character is weighted by 1. Swapping two
            ' characters changes the total, because each character's weight depends on where it
            ' sits.
            For intCount = 1 To Len(strTmp)
                lngTotal = lngTotal + (Asc(Mid(strTmp, intCount, 1)) * intCount) + intCount * 67
            Next intCount
            GetPinCode = lngTotal
        End If


    End Function

    ''' <summary>
    ''' Asks for a company name and shows both pins for that company and this container. Cancelling
    ''' or entering nothing shows nothing. AssertCheckPinCode recomputes the same values from the
    ''' session company to check an entry.
    ''' </summary>
    Public Sub GenPinCode()

        Dim vntCo As Object
        Dim strPinCodeChg As String
        Dim strPinCodeExp As String
        vntCo = UserSelectMultiple(Nothing, False, enumSelectMode.esExisting, GLL("PROMPT_ENTER_CO_FOR_PIN"), Nothing, Nothing, Nothing, 0, "", New Object() {5000, 900}, "[Null]", GLL("PROMPT_ENTER_CO_FOR_PIN_DETAIL"), LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

        ' Only the first element of an array answer is used; anything else is treated as no
        ' company.
        If IsArray(vntCo) Then
            vntCo = vntCo(LBound(vntCo))
        Else
            vntCo = ""
        End If

        If vntCo > "" Then
            strPinCodeChg = GetPinCode(ePinCodedObjectTypes.ePinContainer, vntCo)
            strPinCodeExp = GetPinCode(ePinCodedObjectTypes.ePinExpression, vntCo)

            MsgBox(GLOB.AXLentAdmin.GetLabel("SUPPLY_PIN_CODES", New Object() {vntCo, Name, strPinCodeChg, strPinCodeExp}), vbInformation, GLL("HEAD_CONTAINER_UNLOCK_PIN"))
        End If

    End Sub

    ''' <summary>
    ''' Asks for a pin and compares it as text with the pin computed for the session company. A
    ''' blank or cancelled entry returns False, a wrong pin raises INVALID_UNLOCK_PIN, and a match
    ''' returns True.
    ''' </summary>
    Public Function AssertCheckPinCode(ByVal eObjType As ePinCodedObjectTypes) As Boolean
        'PSDEV1035 the pin code is checked without adding the text filename to the password
        Dim vntPinCode As Object

        vntPinCode = UserSelectMultiple(Nothing, False, enumSelectMode.esExisting, GLL("PROMPT_ENTER_UNLOCK_PIN_CODE"), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

        If IsArray(vntPinCode) Then

            vntPinCode = vntPinCode(LBound(vntPinCode))
        Else
            vntPinCode = ""
        End If

        If vntPinCode > "" Then
            ' The comparison is between strings, so the entry must match the decimal form of the
            ' sum exactly, with no spaces or leading zeros.
            If vntPinCode <> GetPinCode(eObjType, CStr(GSesh("CompanyName"))) Then
                Call GLOB.AXLentAdmin.Errors("INVALID_UNLOCK_PIN").RaiseMe()
            Else
                AssertCheckPinCode = True
                Exit Function
            End If
        Else
            AssertCheckPinCode = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Loads the field schema of the source through CXLentSchema and lets the user tick fields to
    ''' publish. It returns the schema list filtered to the ticked IDs, or Nothing on cancel or in
    ''' parse-only mode. The schema type follows the container: stored procedure, SQL query or plain
    ''' fields.
    ''' </summary>
    Private Function GetUserSelectFields() As IBrowsable

        'Action:            User selects some fields from the source
        'Returns:           Set of fields selected (recordset) set to nothing if aborted

        Dim vntResult As Object
        Dim rsTables As IBrowsable
        Dim oSchema As CXLentSchema

        oSchema = New CXLentSchema
        rsTables = oSchema

        ' Parent is assigned straight to CXLentCon, so the parent must be a connection node or
        ' this line raises.
        Dim oConn As CXLentCon = Parent
        With oSchema
            .SQLStandardID = CInt(Parent.Parent.RawData.Fields("sql_standard_id").Value)
            .ProblematicDriver = GetProblematicDriverIDFromName(Parent.Parent.Name)
            'Execute the container's On Connect script before we do anything:
            oConn.CacheAllConnectionVariables(True)
            oConn.ExecuteOnConnectScript()

            ' The connection's script runs first, then the container's own script, both before the
            ' schema is read.
            If OnConnectScript > "" Then
                Call Me.ExecuteOnConnectScript()
            End If

            .ConnectionString = oConn.ConnectionString
            .CommandTimeout = Me.QueryGovernorLimit

            .UsingPastelAutoConnectionSystem = XCast.CastXCon(Parent).IsPVSAutoConnect
            If IsStoredProc Then
                .SchemaType = CXLentSchema.eSchemaType.eFieldStoredProc
            ElseIf IsSQLQuery Then
                .SchemaType = CXLentSchema.eSchemaType.eFieldSQLQuery
            Else
                .SchemaType = CXLentSchema.eSchemaType.eField
            End If

            Dim strSQL As String
            strSQL = SourceExpr()
            'Parse the SQL for pass through parameters
            strSQL = SubstituteUserSelectPassThroughVars(strSQL, ID, GetContainerSysVarList(ID, False))

            ' Here pass-through values are substituted before system variables, the reverse of
            ' GetSample.
            strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)
            .Source = strSQL
            .ContainerType = Math.Abs(RawData.Fields("is_join").Value)

            If Me.UseSQLPlannerForExec = True Then
                .SQLPlannerObject = Me.MySQLPlannerWorker
                ' The planner worker gets the same connection string the schema uses.
                .SQLPlannerObject.ConenctionString = oConn.ConnectionString

            End If

        End With

        rsTables.Refresh()

        ' In parse-only mode the refresh alone serves as a check that the source can be read, and
        ' the flag resets so the next call shows the dialog again.
        If mblnParseOnly Then
            mblnParseOnly = False
        Else
            vntResult = UserSelectMultiple(rsTables, True, enumSelectMode.esMultiSelect, GLL("CHOOSE_PUBLISH_FIELDS"), _
                New Object() {"BASETABLENAME", "BASESCHEMANAME", "BASECATALOGNAME"}, Nothing, _
                My.Forms.mdiMain, 0, "", New Object() {6000, 4000}, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
            System.Windows.Forms.Application.DoEvents()
            ' A non-array result means the dialog was cancelled, and Nothing tells UserAddRawField
            ' to add nothing.
            If IsArray(vntResult) Then


                ' Filtering keeps only the chosen rows, so CreateExpressions walks just the
                ' selection.
                oSchema.IsInFilter("id", vntResult)

            Else
                GetUserSelectFields = Nothing
                Exit Function

            End If

            GetUserSelectFields = rsTables

            oSchema = Nothing
            rsTables = Nothing
        End If

    End Function

    ''' <summary>
    ''' Stored procedure containers accept only raw field and pass-through expressions. Other
    ''' container types accept any expression type.
    ''' </summary>
    Private Sub AssertCompatibleExpressionType(ByVal ExpType As Integer)
        'Purpose : Asserts the explicit compatability of certain container types with the expression

        If IsStoredProc Then
            If Not IsIn(New Object() {modIxsaNixExpr.eExpressionTypes.eRawField, modIxsaNixExpr.eExpressionTypes.ePassThroughParam}, ExpType) Then
                GLOB.AXLentAdmin.Errors("INCOMPATIBLE_EXPRESSION_TYPE").RaiseMe()
            End If
        End If


    End Sub
    ''' <summary>
    ''' Raises BLANK_CONTAINER_SOURCE when the trimmed source is empty. It raises
    ''' BLANK_JOIN_CONTAINER_SOURCE when the source still holds the join placeholder prompt text.
    ''' </summary>
    Public Sub AssertContainerReadyForAdd()

        'Purpose : Asserts the container has a source before expressions are added
        Dim strSourceString As String
        strSourceString = MapNull(GetSQLCESafeValue(RawData, "source"), "")

        ' A Null source is mapped to an empty string first, so a missing source also raises here.
        If Trim(strSourceString) <= "" Then
            GLOB.AXLentAdmin.Errors("BLANK_CONTAINER_SOURCE").RaiseMe()
        End If

        If Trim(strSourceString) = modIxsaNixContainer.PROMPT_ENTER_SQL_JOIN Then
            GLOB.AXLentAdmin.Errors("BLANK_JOIN_CONTAINER_SOURCE").RaiseMe()
        End If

    End Sub

    ''' <summary>
    ''' ADO can report an unfiltered recordset either as the number adFilterNone or as an empty
    ''' string, so both forms are checked before replacing or AND-combining. For example, filter
    ''' connection_info_id = 3 plus name = 'X' gives connection_info_id = 3 AND (name = 'X').
    ''' </summary>
    Public Sub AddToFilter(ByVal filter As String)

        Dim blnNoFilter As Boolean
        If TypeOf rstData.Filter Is Integer Then


            If rstData.Filter = ADODB.FilterGroupEnum.adFilterNone Then
                blnNoFilter = True
            End If
        Else

            If rstData.Filter = "" Then
                blnNoFilter = True
            End If

        End If
        If blnNoFilter Then
            rstData.Filter = filter
        Else
            rstData.Filter = rstData.Filter & " AND (" & filter & ")"
        End If
    End Sub

    ''' <summary>
    ''' Shows the index list of the source table in the sample viewer, or a message when the table
    ''' has none.
    ''' </summary>
    Public Sub ShowIndexes()

        Dim indexset As Recordset
        indexset = Indexes()


        ' Indexes always returns an open recordset on success, so an empty list is detected by BOF
        ' and EOF together.
        If Not (indexset.EOF And indexset.BOF) Then
            ShowSampleData(indexset, Name, GSesh("SampleLimit"), False, Nothing, True, -1)
        Else
            MsgBox(GLL("MSG_NO_INDEXES"), vbInformation)
        End If

        If Not indexset Is Nothing Then
            If indexset.State = ObjectStateEnum.adStateOpen Then
                indexset.Close()
            End If
        End If
        indexset = Nothing


    End Sub

    Public Function AddIndexes() As Boolean

    End Function

    ''' <summary>
    ''' Opens its own ADO connection on the parent's connection string and reads the ADOX catalog
    ''' entry for the source table. It returns an in-memory recordset with one row per index.
    ''' Brackets and double quotes are stripped from the source, so [dbo].[Sales] becomes dbo.Sales.
    ''' </summary>
    Public Function Indexes() As Object

        'Purpose:           Lists the indexes of the container's source table
        'Returns:           Recordset of indexes

        Dim cnt As Recordset
        Dim CurRs As Connection
        Dim cat As ADOX.Catalog
        Dim idx As ADOX.Index
        Dim tbl As ADOX.Table
        Dim tblIndexes As ADOX.Indexes

        Dim j As Integer
        Dim arrdbfields As Object

        CurRs = New Connection
        CurRs.Open(XCast.CastXCon(Parent).ConnectionString)
        cat = New ADOX.Catalog
        cat.let_ActiveConnection(CurRs)

        Dim strTable As String = Replace(Replace(Replace(SourceExpr(), "[", ""), "]", ""), """", "")

        On Error Resume Next
        tbl = cat.Tables(strTable)
        ' PushError saves the lookup error before the connection is closed, which could reset Err,
        ' and PopError raises it again.
        If Err.Number <> 0 Then
            Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
            CurRs.Close()
            On Error GoTo 0
            Call PopError(CError.RaiseActions.eRaiseAndClear)
        End If
        On Error GoTo 0

        ' This line is reached only after a successful lookup, because the error path raises.
        tblIndexes = tbl.Indexes

        cnt = GetIndexRecordsetBase()

        j = 0

        Dim bColumnsReadable As Boolean '   Used to flag whether the columns of the indexes can be read
        Dim bColumnsTested As Boolean
        Dim Columns As String
        Dim ColCount, MaxCol As Integer
        Dim tmp As String

        ' loop through the indexes and add

        For Each idx In tblIndexes
            j = j + 1


            ' Whether index columns can be read is tested once, on the first index. If they
            ' cannot, every row carries that first error text.
            If bColumnsReadable = False And bColumnsTested = False Then

                On Error Resume Next
                ColCount = idx.Columns.Count
                bColumnsTested = True
                tmp = Err.Description
                bColumnsReadable = (Err.Number = 0)
                Err.Clear()
                On Error GoTo 0
            End If
            If bColumnsReadable Then

                Columns = ""
                MaxCol = idx.Columns.Count - 1
                ColCount = 0
                For ColCount = 0 To MaxCol

                    Columns = Columns & "" & idx.Columns(ColCount).Name & ", "

                Next

                ' Drops the trailing separator, so "a, b, " becomes "a, b".
                If Columns > "" Then
                    Columns = Left(Columns, Len(Columns) - 2)
                End If
                If Err.Number <> 0 And Columns = "" Then
                    Columns = "ERR : " & Err.Description
                End If
            Else
                Columns = "ERR : " & tmp
            End If

            ' j becomes the 1-based id column. Unnamed indexes are stored as "[Blank]" so the name
            ' column is never empty.
            cnt.AddNew(New Object() {"id", "name", "Columns", "Clustered", "IndexNulls", "PrimaryKey", "Unique"}, New Object() {j, _
                IIf(CStr(idx.Name) = "", "[Blank]", CStr(idx.Name)), _
                Columns, _
                CBool(idx.Clustered), _
                idx.IndexNulls, _
                CBool(idx.PrimaryKey), _
                CBool(idx.Unique)})

            If IsArray(arrdbfields) = False Then
                ReDim arrdbfields(2, 1)
            Else
                ReDim Preserve arrdbfields(2, UBound(arrdbfields, 2) + 1)
            End If

        Next

        ' The catalog is detached before the connection it uses is closed.
        cat.ActiveConnection = Nothing
        CurRs.Close()
        cat = Nothing
        idx = Nothing
        tblIndexes = Nothing
        tbl = Nothing
        CurRs = Nothing

        Indexes = cnt

        Exit Function

    End Function

    ''' <summary>
    ''' Creates a disconnected recordset with the columns Indexes fills. ADO requires Open with no
    ''' source after appending fields, before AddNew can add rows.
    ''' </summary>
    Private Function GetIndexRecordsetBase() As Recordset

        Dim returnSet As Recordset
        'JIRA PSDEV-1619
        returnSet = New Recordset

        With returnSet

            .Fields.Append("id", DataTypeEnum.adInteger)
            .Fields.Append("name", DataTypeEnum.adVarChar, 100)

            .Fields.Append("PrimaryKey", DataTypeEnum.adInteger)

            .Fields.Append("Clustered", DataTypeEnum.adInteger)

            .Fields.Append("IndexNulls", DataTypeEnum.adInteger)

            .Fields.Append("Unique", DataTypeEnum.adInteger)
            .Fields.Append("Columns", DataTypeEnum.adVarChar, 255)

            .Open()

        End With

        GetIndexRecordsetBase = returnSet
        returnSet = Nothing

    End Function

    ''' <summary>
    ''' Opens and returns a new ADO connection on the parent connection's string. The caller owns it
    ''' and must close it.
    ''' </summary>
    Private Function ADODBConnection() As Connection
        Dim transCon As New Connection
        Dim conConnection As CXLentCon
        conConnection = XCast.CastXCon(Parent)

        transCon.Open(conConnection.ConnectionString)
        ADODBConnection = transCon

    End Function

    'Purpose : Parses all the expressions witihin a container to return those which generate compile errors
    '          This is particularly useful for old expressions which may have been corrupted by upgrade or
    '          changes to the system in which they are not compatible.
    'Arguments : None
    'Returns : None (shows the list of offending expressions)

    Sub ParseAllExpressions()


        ' Refreshes the expression list and calls Parse on each expression in turn, with a
        ' progress bar. Failures are gathered as "name : error" lines, and either that list or a
        ' success message is shown at the end.
        Dim strReturn As String
        Dim strSubReturn As String
        Dim intCount As Integer
        Dim intCounter As Integer
        Dim blnNoGoTo As Boolean
        Dim oChild As CXLentExpr
        Dim oChildBrowsable As IBrowsable
        Dim oChildParseable As IParseable
        'ACTION:            sort into expression order from container
        oChild = CType(Children, CXLentExpr)
        oChildBrowsable = PLLIBICast_definst.CastXBrowsable(oChild)
        oChildBrowsable.Refresh()

        If Not oChildBrowsable.NoData Then

            ' RecordCount sizes the progress bar. Under ADO it can be -1 for a cursor that cannot
            ' count, and the loop itself stops on EOF regardless.
            intCount = oChildBrowsable.RawData.RecordCount

            Do While Not oChildBrowsable.EOF
                intCounter = intCounter + 1
                ShowSimpleProgress(intCounter, intCount, 1, GLL("CHECK_TEST_PROGRESS") & " " & oChildBrowsable.Name, False)


                blnNoGoTo = True

                ' Parse is called on the same list object each time; only its cursor moves between
                ' calls.
                oChildParseable = PLLIBICast_definst.CastXParseable(oChild)
                strSubReturn = oChildParseable.Parse()
                ' An empty string from Parse means success, so only non-empty results are
                ' collected.
                If strSubReturn <> "" Then

                    strReturn = strReturn & _
                    oChildBrowsable.Name & " : " & strSubReturn & vbCrLf & vbCrLf
                End If
                oChildBrowsable.MoveNext()

            Loop

            ShowSimpleProgress(-1, 0, 0, "", False)

            If strReturn <> "" Then

                MsgBox(strReturn, vbOKOnly + vbInformation, modCommonResources.MsgHeadCheckFailed())


            Else
                MsgBox(GLL("MSG_ALL_EXPR_CHECKS_SUCCESS", Name), vbOKOnly + vbInformation, GLL("HEAD_SUCCESS"))

            End If

        Else
            MsgBox(GLL("MSG_NO_EXPRESSIONS"), vbInformation, GLL("MSG_NO_EXPRESSIONS_HEAD"))

        End If

        oChildBrowsable = Nothing
        oChild = Nothing

    End Sub

    'Purpose : Finds all the xl expressions and replaces packaged values.
    'If fields or expressions used in other expressions are replaced then
    'obviously the dependent expressions will no longer work
    'Arguments : None
    'Returns : None - yet - could return to editor

    Sub ReplaceInAllExpressions()

        ' Shows the find/replace dialog, seeded with the last search pair kept in the session, and
        ' stores the new pair back. After a confirmation it walks every expression of a ticked
        ' type and replaces text, ignoring case, in the ticked columns: name, Source and lookup.
        ' CompletedCount counts changed columns, not expressions, so an expression whose name and
        ' source both match adds 2.
        Dim oCh As CXLentExpr
        Dim strNewVal As String
        Dim MaxSize, MaxTest As Integer
        Dim CompletedCount As Integer

        Dim udtReplaceOptions As mudtReplaceOptions
        Dim frmReplace As New frmReplace()

        Dim blnStringFound As Boolean

        'Reason:        Implement a find/replace facility

        Load(frmReplace)
        ' The session keeps the previous search so the dialog reopens with it.
        If GSesh("ReplaceWhat") > "" Then
            frmReplace.ReplaceWhat = GSesh("ReplaceWhat")

        End If
        If GSesh("ReplaceWith") > "" Then

            frmReplace.ReplaceWith = GSesh("ReplaceWith")

        End If

        CentreFormOnScreen(frmReplace)

        frmReplace.ShowDialog()

        ' A cancelled dialog leaves both the session values and the data unchanged.
        If frmReplace.Cancel = True Then

            Exit Sub

        End If

        udtReplaceOptions.ReplaceWhat = frmReplace.ReplaceWhat
        udtReplaceOptions.ReplaceWith = frmReplace.ReplaceWith
        '
        udtReplaceOptions.ReplaceContainer = frmReplace.ReplaceContainer
        udtReplaceOptions.ReplaceDataFields = frmReplace.ReplaceDataFields
        udtReplaceOptions.ReplaceExcelFormulae = frmReplace.ReplaceExcelFormulae
        udtReplaceOptions.ReplaceLookups = frmReplace.ReplaceLookups
        udtReplaceOptions.ReplaceNames = frmReplace.ReplaceNames
        udtReplaceOptions.ReplaceSQLExpressions = frmReplace.ReplaceSQLExpressions
        udtReplaceOptions.ReplacePassThroughVars = frmReplace.ReplacePassThroughVars

        udtReplaceOptions.ReplaceExpressionSource = frmReplace.ReplaceSourceField

        ' An empty search text also ends here. Because this check comes before the session writes
        ' below, the previous search pair survives.
        If udtReplaceOptions.ReplaceWhat <= "" Then

            Exit Sub

        End If

        GSesh("ReplaceWhat") = udtReplaceOptions.ReplaceWhat
        GSesh("ReplaceWith") = udtReplaceOptions.ReplaceWith

        ' Answering No leaves the data untouched but keeps the new search pair in the session.
        If GLOB.AXLentAdmin.AskYesNoQuestion("ASK_RUN_REPLACEMENT", Nothing, "") = MsgBoxResult.No Then Exit Sub

        'Code is very similar to ParseAllExpressions
        Dim oChildBrowsable As IBrowsable

        ' sort into expression order
        oCh = CType(Children, CXLentExpr)
        oChildBrowsable = PLLIBICast_definst.CastXBrowsable(oCh)
        oChildBrowsable.Refresh()

        If Not oChildBrowsable.NoData Then

            MaxSize = oChildBrowsable.RawData.RecordCount

            Do While Not oChildBrowsable.EOF

                MaxTest = MaxTest + 1
                ShowSimpleProgress(MaxTest, MaxSize, 1, "Checking " & oChildBrowsable.Name, False)
                blnStringFound = True
                With udtReplaceOptions

                    ' An expression qualifies when its ExprTypeID matches a type whose box was
                    ' ticked. ExprTypeID is read from oCh, the same list object whose cursor the
                    ' walk moves.
                    If (.ReplaceDataFields And oCh.ExprTypeID = modIxsaNixExpr.eExpressionTypes.eRawField) Or _
                        (.ReplaceSQLExpressions And oCh.ExprTypeID = modIxsaNixExpr.eExpressionTypes.eSQLExpr) Or _
                        (.ReplaceExcelFormulae And oCh.ExprTypeID = modIxsaNixExpr.eExpressionTypes.eExcelExpr) Or _
                        (.ReplacePassThroughVars And oCh.ExprTypeID = modIxsaNixExpr.eExpressionTypes.ePassThroughParam) Then

                        If .ReplaceNames Then

                            strNewVal = MapNull(oChildBrowsable.RawData.Fields("name").Value, "")

                            ' InStr returns the 1-based match position, so any non-zero value
                            ' means a match. CompareMethod.Text makes both the search and Replace
                            ' ignore case, for example "cust" replaced by "client" turns "Cust_ID"
                            ' into "client_ID".
                            If InStr(1, strNewVal, .ReplaceWhat, CompareMethod.Text) Then
                                strNewVal = Replace(strNewVal, .ReplaceWhat, .ReplaceWith, , , CompareMethod.Text)
                                oChildBrowsable.RawData.Fields("name").Value = strNewVal
                                CompletedCount = CompletedCount + 1
                            End If

                        End If

                        If .ReplaceExpressionSource Then

                            ' The Source column holds the expression's own text, so a rename here
                            ' can break other expressions that refer to the old text.
                            strNewVal = MapNull(oChildBrowsable.RawData.Fields("Source").Value, "")

                            If InStr(1, strNewVal, .ReplaceWhat, CompareMethod.Text) Then
                                strNewVal = Replace(strNewVal, .ReplaceWhat, .ReplaceWith, , , CompareMethod.Text)
                                oChildBrowsable.RawData.Fields("Source").Value = strNewVal

                                CompletedCount = CompletedCount + 1
                            End If

                        End If


                        If .ReplaceLookups Then

                            ' Lookup text is replaced on the same terms as name and Source.
                            strNewVal = MapNull(oChildBrowsable.RawData.Fields("lookup").Value, "")

                            If InStr(1, strNewVal, .ReplaceWhat, CompareMethod.Text) Then
                                strNewVal = Replace(strNewVal, .ReplaceWhat, .ReplaceWith, , , CompareMethod.Text)
                                oChildBrowsable.RawData.Fields("lookup").Value = strNewVal
                                CompletedCount = CompletedCount + 1
                            End If
                        End If
                    End If
                End With

                oChildBrowsable.MoveNext()

            Loop

            ' Changes made during the walk stay pending on the expression recordset. They are
            ' saved together by one UpdateBatch, and only when something changed.
            If CompletedCount > 0 Then

                oChildBrowsable.RawData.UpdateBatch()

            End If

            ' The container's own source is replaced only when the container has expressions,
            ' because this sits inside that branch. It is saved at once.
            If udtReplaceOptions.ReplaceContainer Then


                strNewVal = MapNull(RawData.Fields("source").Value, "")

                If InStr(1, strNewVal, udtReplaceOptions.ReplaceWhat, CompareMethod.Text) Then
                    strNewVal = Replace(strNewVal, udtReplaceOptions.ReplaceWhat, udtReplaceOptions.ReplaceWith, , , CompareMethod.Text)
                    RawData.Fields("source").Value = strNewVal
                    RawData.UpdateBatch()
                    CompletedCount = CompletedCount + 1
                End If
            End If

            ShowSimpleProgress(-1, 0, 0, "", False)

            'Using the same logic as ParseAllExpressions()
            If CompletedCount <= 0 Then

                MsgBox(GLL("NOT_FOUND_FOR_REPLACE", udtReplaceOptions.ReplaceWhat), vbInformation, GLL("MSG_NOT_FOUND_HEAD"))
            Else

                MsgBox(GLL("MSG_REPLACE_COUNT", New Object() {udtReplaceOptions.ReplaceWhat, CompletedCount}), vbInformation, modCommonResources.MsgHeadComplete())

            End If

        Else
            MsgBox(GLL("MSG_NO_EXPRESSIONS"), vbInformation, GLL("MSG_NO_EXPRESSIONS_HEAD"))

        End If
        oChildBrowsable = Nothing
        oCh = Nothing

    End Sub

    ''' <summary>
    ''' Runs the container's on-connect script on an execution object from its connection. Comments
    ''' are stripped first, then the script is split into batches at "&gt;&gt;", so "SET a=1;
    ''' &gt;&gt; SET b=2;" runs as two batches. ConnectionString is passed straight to
    ''' ConnectionExec and is empty by default.
    ''' </summary>
    Public Sub ExecuteOnConnectScript(Optional ByVal ConnectionString As String = "")

        If Me.OnConnectScript > "" Then


            Dim oData As CData
            Dim listedbatch As Object

            ' MyConnection queries the database to find this container's connection, so this works
            ' even when Parent is not a connection.
            oData = XCast.CastXCon(Me.MyConnection).ConnectionExec(ConnectionString)

            ' Removing comments before the split keeps a ">>" inside a comment from cutting a
            ' batch.
            listedbatch = Split(RemoveScriptComments(Me.OnConnectScript), ">>")

            With oData

                'Errors are communicated by the batch itself and the
                'progress form is unloaded when it completes.

                .ExecConditionalTransactionBatch(listedbatch, False, "Progress", False, "", False, False, 0, False)
            End With

            oData = Nothing

        End If

    End Sub

    ''' <summary>
    ''' True only when the container has a parent and its connection is a REST API type.
    ''' </summary>
    Public Function AllowSIRCDefinitionExport() As Boolean

        'PSDEV-441
        AllowSIRCDefinitionExport = False

        If Not Me.Parent Is Nothing Then


            With XCast.CastXCon(Me.MyConnection)

                If .IsRESTAPIConnTyp Then
                    'PSDEV-1244 Allow Export of API Definition file for REST API Conn Type
                    AllowSIRCDefinitionExport = True
                End If

            End With
        End If

    End Function

    ''' <summary>
    ''' Strips an optional "ENCRYPT:" prefix of 8 characters and decrypts the rest through
    ''' clsBlowfish.DecryptString with PSWD_ENCRYPT_KEY. MySQLPlannerWorker uses it for the REST
    ''' password.
    ''' </summary>
    Private Function Decrypt(ByVal EncString As String) As String
        Dim myBlocks As New clsBlowfish
        If Left(EncString, 8) = "ENCRYPT:" Then

            EncString = Mid(EncString, 9)

        End If
        EncString = myBlocks.DecryptString(EncString, PSWD_ENCRYPT_KEY, False)
        myBlocks = Nothing
        Decrypt = EncString

    End Function


End Class
