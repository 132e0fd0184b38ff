' Wraps an ADO recordset row as a report-type item that an explorer tree can browse, describe,
' copy and act on. ID, Name and Locked are read from the recordset's current row. The
' classification predicates (consolidation, cube, ETL, Excel link and so on) drive several things:
' the type key, the display name, the small icon, whether children exist and which custom menu
' entries appear. MethodCallList and MethodDescList build parallel arrays of command identifiers
' and captions. Class_Terminate closes the recordset and releases the UI and support objects.
Option Strict Off
Option Explicit On

Imports PLLIB
Imports PLDONGLE
Imports PLSERIAL
Imports ADODB
Imports ADOX
Imports ADOR
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Telerik.WinControls.Data
Imports ADODB.Field

Partial Friend Class CXLentReport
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
    Implements PLLIB.IPermissionCheck
    Implements _IExposeMandatoryFields
    '
    Const DONT_UPDATE_REFERENCES As Short = 0
    '
    Private rstData As ADODB.Recordset
    '
    Private moParent As PLLIB.IBrowsable
    ''' <summary>
    ''' The child group is created on first access to Children and then reused; it is never built
    ''' for consolidation, Excel-link or ETL-script items.
    ''' </summary>
    Private moChildren As PLLIB.IBrowsable
    Private moParentGroup As PLLIB.IBrowsable
    '
    Private mlngExplorerLevel As Integer
    ''' <summary>
    ''' Held only as Object and released to Nothing in Class_Terminate.
    ''' </summary>
    Private moUI As Object
    '
    Private mstrFilter As String
    ''' <summary>
    ''' Released to Nothing in Class_Terminate together with the recordset and UI object.
    ''' </summary>
    Private mobjConTypeSupport As CConTypSupportII
    '
    Private mblnDisallowLookups As Boolean
    Private mblnStandardReportsOnly As Boolean
    Private mblnOverRideHiddenFlag As Boolean
    Private mblnOverRidePastelOnlyFlag As Boolean
    Private mblnCubeDefsOnly As Boolean
    Private mblnETLObjectsOnly As Boolean
    Private mblnETLSubUnitsOnly As Boolean
    Private mblnExcludeETLSubUnitsInBrowse As Boolean
    Private mblnShowProgressScreenWhenWorking As Boolean
    Private mblnByPassDeleteTemplateOnDeletPrompt As Boolean
    Private mblnUsingConsolidationConnection As Boolean

    ''' <summary>
    ''' It has no type and Option Strict is Off, so this field is Object and can hold whatever
    ''' parameter selection structure a caller assigns.
    ''' </summary>
    Public LastParamSelections

    ''' <summary>
    ''' This is a VB6-style initializer that runs only because New calls it explicitly.
    ''' </summary>
    Private Sub Class_Initialize()

        mblnDisallowLookups = False
        mblnStandardReportsOnly = False
        mblnOverRideHiddenFlag = False
        mblnOverRidePastelOnlyFlag = False
        mblnCubeDefsOnly = False
        mblnETLObjectsOnly = False
        mblnETLSubUnitsOnly = False
        mblnExcludeETLSubUnitsInBrowse = False 'When set to TRUE, ETL sub units are excluded when browsing data structure
        mblnShowProgressScreenWhenWorking = False
        ' The session value is implicitly converted to Boolean under Option Strict Off, so a value
        ' that cannot convert raises an error during construction.
        mblnTranslateETLToSQL = gsesh("ETL_APPLY_SQL_TRANSLATE")

    End Sub

    Public Event UserStatus As UserStatusEventHandler

    Sub New()
        ' Delegating here keeps all default state in one place, Class_Initialize.
        Class_Initialize()
    End Sub


    Private Sub Class_Terminate()
        ' Errors are ignored so that a failure to close the recordset does not stop the remaining
        ' references from being released.
        On Error Resume Next

        ' Close is called only on an open recordset, because closing one that is already closed
        ' raises an ADO error.
        If (Not rstData Is Nothing) Then
            If (rstData.State = ADODB.ObjectStateEnum.adStateOpen) Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
        moUI = Nothing
        mobjConTypeSupport = Nothing
    End Sub

    ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            ' BOF, EOF, ID and Name all read rstData directly, so the recordset must be assigned
            ' before any of them is used.
            BOF = rstData.BOF
        End Get
    End Property

    ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            ' For these three kinds, the getter clears the cached group and never assigns
            ' Children, so the property returns Nothing and the item shows no children.
            If IsConsolidationReport() Or IsExcelLinkReport() Or IsETLScript() Then
                moChildren = Nothing
            Else
                If moChildren Is Nothing Then
                    moChildren = New CXLentRptEntityGrp
                End If
                ' Parent is set again on every access, so a reused group always points back to
                ' this item.
                moChildren.Parent = Me
                Children = moChildren
            End If
        End Get
    End Property

    ReadOnly Property DerivedField(Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get
            ' Matching is case-insensitive because both sides are upper-cased; for example "clsid"
            ' returns "CXLentReport". Any name not listed returns Nothing.
            Select Case UCase(Name)
                Case "CLSID"
                    DerivedField = Information.TypeName(Me)
                Case UCase("DynamicTemplePath")
                    DerivedField = Me.DynamicTemplePath
                Case UCase("HelpDocument")
                    DerivedField = Me.HelpDocument
            End Select
        End Get
    End Property

    ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property

    ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ' The value comes from the current row, so moving the recordset through RawData
            ' changes what ID and Name return.
            ID = rstData.Fields("ID").Value
        End Get
    End Property

    Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property

    ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            ' This is True only when BOF and EOF are both set, which means the recordset has no
            ' rows. Being past the last row of a non-empty set does not count.
            NoData = rstData.EOF And rstData.BOF
        End Get
    End Property

    Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property

    ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            ' The caller receives the same recordset object, not a copy, so navigation done
            ' through it moves this item's current row.
            RawData = rstData
        End Get
    End Property

    ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get

            ' The first matching predicate wins, so order matters: a consolidation report that
            ' also uses a blueprint template gets "BLUEPRINTREPORT" and never a locked or unlocked
            ' consolidation key.
            If IsUsingBluePrintTemplate() Then
                TypeKEY = "BLUEPRINTREPORT"
            ElseIf IsConsolidationReport() Then
                ' Five specific types and the default branch add a "Locked" suffix based on the
                ' row's Locked field; the Excel, ETL and Fusion kinds below ignore Locked.
                If CBool(RawData.Fields("Locked").Value) Then
                    TypeKEY = "ConsoldationReportLocked"
                Else
                    TypeKEY = "ConsoldationReport"
                End If
            ElseIf IsSubQueryReport() Then
                If CBool(RawData.Fields("Locked").Value) Then
                    TypeKEY = "SubQueryReportLocked"
                Else
                    TypeKEY = "SubQueryReport"
                End If
            ElseIf IsUnionReport() Then
                If CBool(RawData.Fields("Locked").Value) Then
                    TypeKEY = "UnionReportLocked"
                Else
                    TypeKEY = "UnionReport"
                End If
            ElseIf IsCubeReport() Then
                If CBool(RawData.Fields("Locked").Value) Then
                    TypeKEY = "CubeReportLocked"
                Else
                    TypeKEY = "CubeReport"
                End If
            ElseIf IsCubeDefinition() Then
                If CBool(RawData.Fields("Locked").Value) Then
                    TypeKEY = "CubeDefinitionLocked"
                Else
                    TypeKEY = "CubeDefinition"
                End If
            ElseIf IsExcelLinkReport() Then
                TypeKEY = "ExcelFile"
            ElseIf IsDataPump() Then
                TypeKEY = "ETLPump"
            ElseIf IsETLScript() Then
                TypeKEY = "ETLScript"
            ElseIf IsDBCloner() Then
                TypeKEY = "ETLDBCloner"
            ElseIf IsETLPackage() Then
                TypeKEY = "ETLPackage"
            ElseIf IsFusionXMLReport() Then
                TypeKEY = "FusionXMLReport"
            ElseIf IsFusionHTMLReport() Then
                TypeKEY = "FusionHTMLReport"
            Else
                If CBool(RawData.Fields("Locked").Value) Then
                    TypeKEY = "LockedReport"
                Else
                    TypeKEY = "Report"
                End If
            End If


        End Get
    End Property

    ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get

            ' This has no blueprint or Fusion branch, so those items get the label of the first
            ' other predicate they match, or OBJ_REPORT if none matches.
            If IsConsolidationReport() Then
                TypeName = GLL("OBJ_DATALESS_REPORT")
            ElseIf IsSubQueryReport() Then
                TypeName = GLL("OBJ_SUBQUERY_REPORT")
            ElseIf IsUnionReport() Then
                TypeName = GLL("OBJ_UNION_REPORT")
            ElseIf IsCubeReport() Then
                TypeName = GLL("OBJ_CUBE_REPORT")
            ElseIf IsCubeDefinition() Then
                TypeName = GLL("OBJ_CUBE_DEF")
            ElseIf IsExcelLinkReport() Then
                TypeName = GLL("OBJ_XL_FILE_LINK")
            ElseIf IsDataPump() Then
                TypeName = GLL("OBJ_ETL_UNIT")
            ElseIf IsETLScript() Then
                TypeName = GLL("OBJ_ETL_ACTION_SCRIPT")
            ElseIf IsDBCloner() Then
                TypeName = GLL("OBJ_ETL_DB_SNAPSHOT")
            ElseIf IsETLPackage() Then
                TypeName = GLL("OBJ_ETL_PACKAGE")
            Else
                TypeName = GLL("OBJ_REPORT")
            End If

        End Get
    End Property

    ' ********************* UI Related Functions

    ReadOnly Property CopyInstructs() As CCopyInstructions Implements PLLIB.ICopy.CopyInstructs
        Get
            ' The permission check runs before the copy instructions are built; it passes both
            ' copy and double-click browse actions with -1.
            AssertPermissionCheck({eSecuredActions.CopyObject, eSecuredActions.DoubleClickBrowse}, -1)
            ' The copy targets group options with all children, linked through the group_id
            ' column.
            CopyInstructs = XCast.XGetCopyInstructObject(Me, eCopyToOption.GroupOptions, _
                                                      eCopyChildOptions.CopyAllChildren, _
                                                       "group_id")
        End Get
    End Property

    ReadOnly Property MethodCallList As Object Implements PLLIB.ICustomMethods.MethodCallList
        Get
            ' This branching must mirror MethodDescList step for step, because entry i of one
            ' array is paired with caption i of the other; adding a command in one place only
            ' would shift every later caption.
            Dim vMethodList As Object = Nothing

            ' A leading "-" entry is added first in both lists, ahead of any commands.
            vMethodList = AddToArray(vMethodList, "-")

            If IsExcelLinkReport() Then
                'Do nothing
            ElseIf IsCubeDefinition() Then
                vMethodList = AddToArray(vMethodList, "Export")
                vMethodList = AddToArray(vMethodList, "GenScheduleCmd")
                vMethodList = AddToArray(vMethodList, "ClearHistory")
            Else
                ' The same helper fills captions in MethodDescList when passed True, which keeps
                ' both arrays in the same order.
                AddContextSensitiveItems(vMethodList, False)
            End If

            ' Scheduling is offered only in client, ETL or OLAP launch mode and only when both
            ' session flags are set. All three conditions are evaluated because And does not
            ' short-circuit.
            If IsIn(New Object() {eRunMode.eClient, eRunMode.eETL, eRunMode.eOLAP}, eLaunchMode) And gsesh("SchedulerFeatureAvailable") = True And gsesh("IsWebOn") Then
                vMethodList = AddToArray(vMethodList, "ScheduleReport")
            End If

            If gsesh("IsSAASOn") Then

                ' Running via SAAS is limited to data pumps and ETL packages, and only when the
                ' SAAS session flag is on.
                If IsDataPump() Or IsETLPackage() Then
                    vMethodList = AddToArray(vMethodList, "RunViaSaas")
                End If

            End If


            If FeatureSupported(51) Then
                vMethodList = AddToArray(vMethodList, "ExportSIRCReportDefinition")
            End If

            MethodCallList = vMethodList
            ' The debug dump happens only when running in the IDE; the returned list is the same
            ' either way.
            If RunningInIDE() Then
                PrintDebugArray(vMethodList)
            End If
        End Get
    End Property

    ReadOnly Property MethodDescList As Object Implements PLLIB.ICustomMethods.MethodDescList
        Get
            Dim vMethodDesc As Object = Nothing


            vMethodDesc = AddToArray(vMethodDesc, "-")

            If IsExcelLinkReport() Then
                'Do nothing
            ElseIf IsCubeDefinition() Then
                vMethodDesc = AddToArray(vMethodDesc, "Export Cube Definition")
                ' The trial suffix changes only the caption; the matching identifier
                ' "GenScheduleCmd" stays fixed.
                vMethodDesc = AddToArray(vMethodDesc, "Generate Scheduler Command" & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eSchedulerCommand))
                vMethodDesc = AddToArray(vMethodDesc, "Purge Instance History")
            Else
                AddContextSensitiveItems(vMethodDesc, True)
            End If


            If IsIn(New Object() {eRunMode.eClient, eRunMode.eETL, eRunMode.eOLAP}, eLaunchMode) And gsesh("SchedulerFeatureAvailable") = True And gsesh("IsWebOn") Then
                vMethodDesc = AddToArray(vMethodDesc, "Schedule via Request Server")
            End If

            If gsesh("IsSAASOn") Then

                If IsDataPump() Or IsETLPackage() Then
                    vMethodDesc = AddToArray(vMethodDesc, "Launch Via SAAS DCS Architecture")
                End If

            End If


            If FeatureSupported(51) Then
                vMethodDesc = AddToArray(vMethodDesc, "Export SIRC Report Definition")
            End If


            MethodDescList = vMethodDesc
            If RunningInIDE() Then
                PrintDebugArray(vMethodDesc)
            End If
        End Get
    End Property

    ReadOnly Property ToolbarPic(Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        Get
            ' If the icon conversion fails, the error is swallowed and the property returns
            ' Nothing instead of raising.
            On Error Resume Next
            ToolbarPic = UpgradeHelpers.System_Drawing_Icon.IconToPicture(Key)
        End Get
    End Property

    ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        Get
            UsesToolbar = True
        End Get
    End Property

    Public Event Progress As ProgressEventHandler
    Public Event RequestParentGUIDisable As RequestParentGUIDisableEventHandler
    Public Event RequestParentGUIEnable As RequestParentGUIEnableEventHandler
    Public Event RequestGUIRefresh As RequestGUIRefreshEventHandler


    ReadOnly Property Description() As Object Implements PLLIB.IDescribable.Description
        Get
            ' Consolidation reports get their own description label, and every other kind uses the
            ' general report label.
            If IsConsolidationReport() Then
                Return GLOB.AXLentAdmin.Labels("D_CON_REPORT").Value
            Else
                Return GLOB.AXLentAdmin.Labels("D_REPORT").Value
            End If

        End Get
    End Property

    ''' <summary>
    ''' Explain, Help, LargeIcon and Preview have empty getters, so each returns Nothing.
    ''' </summary>
    ReadOnly Property Explain() As Object Implements PLLIB.IDescribable.Explain
        Get

        End Get
    End Property

    ReadOnly Property Help() As Object Implements PLLIB.IDescribable.Help
        Get

        End Get
    End Property

    ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get

        End Get
    End Property

    ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get


        End Get
    End Property

    ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            ' The icon is looked up by TypeKEY, so locked and unlocked variants can show different
            ' icons. It is cloned so the caller can dispose its copy without affecting the source.
            Return TryGetIcon(TypeKEY).Clone
        End Get
    End Property


#Region "Private Class Objects"


    ''' <summary>
    ''' This is set from the ETL_APPLY_SQL_TRANSLATE session value each time Class_Initialize runs.
    ''' </summary>
    Private mblnTranslateETLToSQL As Boolean

#End Region


End Class
