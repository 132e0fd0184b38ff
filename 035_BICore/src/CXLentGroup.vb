' Presents the report folders stored in the groups table as one browsable tree node, and handles
' menu commands, editing, deletion, pasting and permission checks for the folder at the
' recordset's current row. Refresh must run before the cursor, ID and Name members are used,
' because they all read the recordset it opens; its query depends on the launch mode (client, OLAP
' or ETL) and on any tenant filter. Child reports come from one lazily created CXLentReport whose
' Parent is this object. AddReport drives that child to create a report and then walks the user
' through container, display or union attachments, deleting the report again if the user gives up.
' Custom menu commands arrive as names in ExecMethod, and most create or run actions call back
' into the late-bound UI object stored through the UI property.
Imports PLLIB

''' <summary>
''' Each interface listed in the Implements clause is satisfied member by member through Implements
''' clauses below. Several members are exposed under different names from the interface members they
''' implement: DerivedField implements IBrowsable.Item, and ToolbarPic implements
''' ICustomMethods.Item.
''' </summary>
Friend Class CXLentGroup '------------------------------------------------------------------------------------------
'---Implements
'------------------------------------------------------------------------------------------
Implements PLLIB.IBrowsable, PLLIB.IAddChildren, PLLIB.IEditable, PLLIB.IDescribable, PLLIB.IDeletable, _
PLLIB.IDisplay, PLLIB.IPasteInto, PLLIB.ICustomMethods, PLLIB.ISignalUI, PLLIB.IPermissionCheck
    '------------------------------------------------------------------------------------------
    '---Constants
    '------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------
    '---Declarations
    '------------------------------------------------------------------------------------------
    Private rstData As ADODB.Recordset
    ''' <summary>
    ''' Set by the Parent property. Refresh reads it to derive Level, so a parent must be assigned
    ''' before Refresh for the level to be parent + 1 rather than 0.
    ''' </summary>
    Private moParent As PLLIB.IBrowsable
    ''' <summary>
    ''' Created on the first read of Children and reused afterwards. Its Parent is reset to this
    ''' object on every read.
    ''' </summary>
    Private moChildren As PLLIB.IBrowsable
    ''' <summary>
    ''' Backing store for Level. Refresh overwrites it each time, so a value set directly only lasts
    ''' until the next Refresh.
    ''' </summary>
    Private mlngExplorerLevel As Integer
    ''' <summary>
    ''' Late-bound UI object supplied through the UI property. ExecMethod and the Create helpers
    ''' call msubRun and SyncGUIAfterAdd on it, so it must be set before those run.
    ''' </summary>
    Private moUI As Object
    '------------------------------------------------------------------------------------------
    '---Events
    '------------------------------------------------------------------------------------------
    Private Sub Class_Terminate()
        ' Errors are suppressed so that teardown never raises, even if the recordset is in an
        ' unexpected state.
        On Error Resume Next
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
        If Not rstData Is Nothing Then
            ' Only an open recordset is closed; calling Close on a closed ADO recordset would
            ' raise.
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        ' The recordset and UI references are released whether or not a close happened.
        rstData = Nothing
        moUI = Nothing
    End Sub

    '------------------------------------------------------------------------------------------
    '---XLE IAddChildren implementation
    '------------------------------------------------------------------------------------------
    Public Function UserAdd() As Object Implements PLLIB.IAddChildren.UserAdd
        'UserAdd :
        '   [type]          Public Function
        '   [rep]           Object
        '   [import]        none
        '   [export]        none
        '   [purpose]       lets the user pick the type of object to add to this folder and
        '                   then adds it.
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim lngOpt As Integer
        ' Two parallel lists hold the report type codes and their labels. The selector returns the
        ' code at whichever position the user picks.
        Dim lstTypeIDs As New List(Of Integer)
        Dim lstTypeDescs As New List(Of String)
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        ' Permission has already been asserted, so a user without rights never reaches any of
        ' these branches. In OLAP mode a cube definition is added, and UserAdd's return value is
        ' left unset (Nothing) because CreateCubeDef syncs the GUI itself.
        If eLaunchMode = eRunMode.eOLAP Then
            CreateCubeDef()
        ElseIf eLaunchMode = eRunMode.eETL Then
            ' In ETL mode the result is whatever CreateDataPump returned, which may be an ID,
            ' False or Nothing.
            UserAdd = CreateDataPump()
        Else
            With GLOB.AXLentAdmin
                ' Standard and union reports are always offered. The codes pushed here are the
                ' enumReportTypes values that AddReport later receives as its type argument.
                lstTypeIDs.Add(enumReportTypes.eNormalReport)
                lstTypeIDs.Add(enumReportTypes.eUnionReport)
                lstTypeDescs.Add(.GetLabel("OBJ_STD_REPORT"))
                lstTypeDescs.Add(.GetLabel("OBJ_UNION_REPORT"))
                ' The cube report option is appended only when the session flag IsOLAPOn is true.
                ' In that case the lists are three entries long; otherwise they hold two.
                If GSesh.Item("IsOLAPOn") Then
                    lstTypeIDs.Add(enumReportTypes.eCubeReport)
                    lstTypeDescs.Add(.GetLabel("OBJ_CUBE_REPORT"))
                End If
                ' The selected code comes back as an integer taken from lstTypeIDs.
                lngOpt = modOptionSelector.UserSelectOption(lstTypeIDs.ToArray(), lstTypeDescs.ToArray(), .GetLabel("SELECT_REPORT_TYPE"))
            End With
            ' A negative selection adds nothing, and UserAdd returns Nothing. For example, a
            ' return of -1 skips AddReport even though -1 is also the eConsolidationReport code,
            ' which is never offered here.
            If Not lngOpt < 0 Then
                UserAdd = AddReport(lngOpt)
            End If
        End If
    End Function

    '------------------------------------------------------------------------------------------
    '---Properties
    '------------------------------------------------------------------------------------------

    Public ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        'BOF :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Boolean
        '   [import]        none
        '   [export]        none
        '   [purpose]       this is the default implementation of the BOF (begining of file) property in an
        '                   IBrowsable object.  This is used to indicate that the last MoveLast or
        '                   MovePrevious call cursored past the first item in the set.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            BOF = rstData.BOF
        End Get
    End Property

    ''' <summary>
    ''' Returns the shared child report collection. Callers such as AddReport must call Refresh on
    ''' it themselves; this getter does not reload it.
    ''' </summary>
    Public ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        'Children :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           IBrowsable
        '   [import]        none
        '   [export]        none
        '   [purpose]       this is the default implementation of the Children property in an
        '                   IBrowsable object.  IBrowsable.Children is assumed to return the
        '                   set of subordinate objects in the tree view and other browsing
        '                   code uses this property to get the collection of subordinate
        '                   objects.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            If moChildren Is Nothing Then
                ' The child object is created only once per folder instance.
                moChildren = New CXLentReport
            End If
            ' The Parent link is reassigned on every read, so a child that was detached elsewhere
            ' is pointed back at this folder.
            moChildren.Parent = Me
            Children = moChildren
        End Get
    End Property

    Public ReadOnly Property DerivedField(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        'DerivedField :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Object
        '   [import]        Name        - a unique reference that determines which derived field to return
        '   [export]        none
        '   [purpose]       [brief description]
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
        End Get
    End Property

    ''' <summary>
    ''' True when the cursor is past the last row; MoveNext loops in callers stop on it.
    ''' </summary>
    Public ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        'EOF :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Boolean
        '   [import]        none
        '   [export]        none
        '   [purpose]       this is the default implementation of the EOF (end of file) property in an
        '                   IBrowsable object.  This is used to indicate that the active record
        '                   pointer is past the last element
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            EOF = rstData.EOF
        End Get
    End Property

    ''' <summary>
    ''' Reads the ID column of the current row. It fails if the recordset is at BOF or EOF, so
    ''' callers should check NoData, or the SSeek result, first.
    ''' </summary>
    Public ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        'ID :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Long
        '   [import]        none
        '   [export]        none
        '   [purpose]       Any class wishing to implement the IBrowsable interface customarily
        '                   keeps an ID for the record at the current cursor position.  This ID
        '                   is used ( among other things ) to fetch the children for any node
        '                   being expanded in a tree view.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            ID = rstData.Fields.Item("ID").Value
        End Get
    End Property

    ''' <summary>
    ''' Refresh sets this value itself: parent level + 1 when a parent exists, otherwise 0. For
    ''' example, a parent at level 2 gives this folder level 3.
    ''' </summary>
    Public Property Level() As Integer Implements PLLIB.IBrowsable.Level
        'Level :
        '   [type]          Property (Public/ReadWrite)
        '   [rep]           Long
        '   [import]        none
        '   [export]        none
        '   [purpose]       this property is used to enable us to produce explorers.  It manifests
        '                   itself in the IBrowsable.Level property.  By defult if the Parent is set
        '                   then Level is taken to be the Level of its Parent + 1.  The only time you
        '                   really need to set it explicitely is when there is not real parent.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            ' A direct assignment is kept only until the next Refresh recomputes it.
            mlngExplorerLevel = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the Name column of the current row. AssertPermissionCheck and ImportReport both use
    ''' it, so it needs a valid current row.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
        'Name :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           String
        '   [import]        none
        '   [export]        none
        '   [purpose]       Any class wishing to implement the IBrowsable interface customarily
        '                   keeps an Name for the record at the current cursor position.  Name,
        '                   is typically the text, shown in the treeview and used as the default
        '                   search criteria when using the locate functionality on the tree.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            Name = rstData.Fields.Item("Name").Value
        End Get
    End Property

    ''' <summary>
    ''' True only when BOF and EOF are both true at once, which for an ADO recordset means it holds
    ''' no rows.
    ''' </summary>
    Public ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        'NoData :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Boolean
        '   [import]        none
        '   [export]        none
        '   [purpose]       Returns true if the IBrowsable has no records, returns false otherwise
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            NoData = (rstData.EOF And rstData.BOF)
        End Get
    End Property

    ''' <summary>
    ''' Holds the object that spawned this folder. Refresh uses it only to compute Level.
    ''' </summary>
    Public Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        'Parent :
        '   [type]          Property (Public/ReadWrite)
        '   [rep]           IBrowsable
        '   [import]        none
        '   [export]        none
        '   [purpose]       This property typically holds the value OF the object from which
        '                   the current IBrowsable has been spawned.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Hands out the live recordset itself, so cursor moves made by the caller also move this
    ''' object's current row.
    ''' </summary>
    Public ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        'RawData :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           ADOR.Recordset
        '   [import]        none
        '   [export]        none
        '   [purpose]       [brief description]
        '------------------------------------------------------------------------------------------
        'The ADODB recordset is still created by PLLIB.  Not problem here.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            RawData = rstData
        End Get
    End Property

    ''' <summary>
    ''' "GroupOLAP" in OLAP launch mode and "Group" in every other mode. SmallIcon passes this key
    ''' to TryGetIcon, so the two modes can show different icons.
    ''' </summary>
    Public ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        'TypeKEY :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           String
        '   [import]        none
        '   [export]        none
        '   [purpose]       This function is used to provide a unique reference to the type of
        '                   object represented by the implementing class.  TypeKey is used to
        '                   group objects based on this unique reference.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            If eLaunchMode = eRunMode.eOLAP Then
                ' OLAP folders get their own type key, which keeps them apart from report folders.
                TypeKEY = "GroupOLAP"
            Else
                TypeKEY = "Group"
            End If
        End Get
    End Property

    ''' <summary>
    ''' The display name comes from the label table, using OBJ_OLAP_FOLDER in OLAP mode and
    ''' OBJ_FOLDER otherwise.
    ''' </summary>
    Public ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        'TypeName :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           String
        '   [import]        none
        '   [export]        none
        '   [purpose]       This function is used to provides the string name of the type of object
        '                   represented by the implementing object.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            If eLaunchMode = eRunMode.eOLAP Then
                TypeName = GLOB.AXLentAdmin.GetLabel("OBJ_OLAP_FOLDER")
            Else
                TypeName = GLOB.AXLentAdmin.GetLabel("OBJ_FOLDER")
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds the array of command names that ExecMethod dispatches on. Each AddToArray call
    ''' receives the array built so far, starting from the property's own unset return value. The
    ''' contents depend on launch mode, product checks, feature support and licence state.
    ''' </summary>
    Public ReadOnly Property MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList
        'MethodCallList :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Object (any pritimitive type)
        '   [import]        none
        '   [export]        none
        '   [purpose]       Any class wishing to present a list of custom methods, must provide this
        '                   implementation.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            If eLaunchMode = eRunMode.eClient Then
                ' RunBatchNoAbort is listed first, and only when the IsAllarixBI check passes.
                If IsAllarixBI() Then
                    MethodCallList = AddToArray(MethodCallList, "RunBatchNoAbort")
                End If
                ' Entries such as Divider0 and Divider1 have no ExecMethod case; they mark
                ' separator positions in the list.
                MethodCallList = AddToArray(MethodCallList, "Divider0")
                MethodCallList = AddToArray(MethodCallList, "AddSubQueryRep")
                MethodCallList = AddToArray(MethodCallList, "AddConsolidatorRep")
                If FeatureSupported(eFeatureCodes.eExcelLinks) Then
                    MethodCallList = AddToArray(MethodCallList, "AddExcelFileLink")
                End If
                ' Import is considered only when session security is off or one of the listed
                ' product checks is true.
                If Not GSesh.Item("IsSecurityOn") Or IsCalvefenVisionBIProduct() Or IsVIPBIProduct() Or IsBICore() Then
                    ' And binds tighter than Or, so this reads as (not trial mode, not limited
                    ' free licence, not viewer-only licensing) OR the product allows trialing of
                    ' import. A trialable import therefore shows even in free trial mode.
                    If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() And Not IsAllaRixBIAndOnlyReportViewerWithNoConnecorOrRMNGLicensed() Or DoesProductSupportTrialingOfFeature(eTrialableFeautures.eImportReport) Then
                        ' On this product, import also needs the integrator's ImportingReports
                        ' feature support; on every other product no further check is made.
                        If IsBICore() Then
                            'Explicitly licensed for import report.
                            If GIntegrator.FeatureSupport.ImportingReports Then
                                MethodCallList = AddToArray(MethodCallList, "Divider1")
                                MethodCallList = AddToArray(MethodCallList, "ImportReport")
                            End If
                        Else
                            'Implicitly licensed for import report through 'Report viewer' (free) or 'AnyLicense' (premium).
                            MethodCallList = AddToArray(MethodCallList, "Divider1")
                            MethodCallList = AddToArray(MethodCallList, "ImportReport")
                        End If
                    End If
                End If

            ElseIf eLaunchMode = eRunMode.eOLAP Then
                ' OLAP folders offer a batch run; import is added only outside free trial and
                ' limited free licence modes.
                MethodCallList = AddToArray(MethodCallList, "RunBatch")
                ' The same licence test that gates ETL import below.
                If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() Then
                    MethodCallList = AddToArray(MethodCallList, "ImportReport")
                End If

            ElseIf eLaunchMode = eRunMode.eETL Then
                MethodCallList = AddToArray(MethodCallList, "RunBatch")
                If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() Then
                    MethodCallList = AddToArray(MethodCallList, "ImportReport")
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds the menu captions for the custom methods, following the same mode, product and
    ''' licence tests as MethodCallList. Most captions are literal text; one comes from GLL and the
    ''' import caption gets a suffix from GetTrialableFeautureMenuSuffix.
    ''' </summary>
    Public ReadOnly Property MethodDescList() As Object Implements PLLIB.ICustomMethods.MethodDescList
        'MethodDescList :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           String
        '   [import]        none
        '   [export]        none
        '   [purpose]       Any class wishing to present a list of custom methods, can provide this
        '                   implementation to return the text of the menu items that will be used
        '                   to invoke the CustomMethods
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            If eLaunchMode = eRunMode.eClient Then
                ' Inside the client branch, eLaunchMode is eClient, so the inner test at the next
                ' level is true and its Else part is not reached.
                If IsAllarixBI() Then
                    MethodDescList = AddToArray(MethodDescList, "Run All Reports In Folder")
                Else
                    If eLaunchMode = eRunMode.eAdmin Or eLaunchMode = eRunMode.eClient Then
                    Else
                        MethodDescList = AddToArray(MethodDescList, "Run Report Batch")
                        MethodDescList = AddToArray(MethodDescList, GLL("RUN_REPORT_BATCH_MODE2"))
                    End If

                End If
                ' The "-" caption marks a separator position in the menu.
                MethodDescList = AddToArray(MethodDescList, "-")
                MethodDescList = AddToArray(MethodDescList, "Add Sub Query Report")
                MethodDescList = AddToArray(MethodDescList, "Add Dataless Report")
                If FeatureSupported(eFeatureCodes.eExcelLinks) Then
                    MethodDescList = AddToArray(MethodDescList, "Add Excel File Link")
                End If

                ' Same gating as MethodCallList: security off or one of the listed product checks.
                If Not GSesh.Item("IsSecurityOn") Or IsCalvefenVisionBIProduct() Or IsVIPBIProduct() Or IsBICore() Then
                    ' Evaluates as (all three licence restrictions absent) OR import is trialable,
                    ' as in MethodCallList.
                    If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() And Not IsAllaRixBIAndOnlyReportViewerWithNoConnecorOrRMNGLicensed() Or DoesProductSupportTrialingOfFeature(eTrialableFeautures.eImportReport) Then
                        If IsBICore() Then
                            'Explicitly licensed for import report.
                            If GIntegrator.FeatureSupport.ImportingReports Then
                                If eLaunchMode = eRunMode.eAdmin Or eLaunchMode = eRunMode.eClient Then
                                    MethodDescList = AddToArray(MethodDescList, "-")
                                    MethodDescList = AddToArray(MethodDescList, "Import Report" & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eImportReport))
                                Else
                                    MethodDescList = AddToArray(MethodDescList, "-")
                                    MethodDescList = AddToArray(MethodDescList, "Import Report" & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eImportReport))
                                End If
                            End If
                        Else
                            'Implicitly licensed for import report through 'Report viewer' (free) or 'AnyLicense' (premium).
                            MethodDescList = AddToArray(MethodDescList, "-")
                            MethodDescList = AddToArray(MethodDescList, "Import Report" & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eImportReport))
                        End If
                    End If
                End If

            ElseIf eLaunchMode = eRunMode.eOLAP Then
                ' OLAP captions describe cube definition batches and imports.
                MethodDescList = AddToArray(MethodDescList, "Execute Cube Definition Batch")
                If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() Then
                    MethodDescList = AddToArray(MethodDescList, "Import Cube Definition")
                End If
            ElseIf eLaunchMode = eRunMode.eETL Then
                MethodDescList = AddToArray(MethodDescList, "Execute ETL Unit Batch")
                If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() Then
                    MethodDescList = AddToArray(MethodDescList, "Import ETL Unit")
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Converts the key into a picture via IconToPicture. The Key parameter is the lookup key
    ''' passed by the caller.
    ''' </summary>
    Public ReadOnly Property ToolbarPic(ByVal Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        'ToolbarPic :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           StdPicture
        '   [import]        none
        '   [export]        none
        '   [purpose]       This property is used to get the ToolbarPic that this object uses.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            On Error Resume Next

            ' With On Error Resume Next above, a failed conversion leaves the result as Nothing
            ' instead of raising.
            ToolbarPic = UpgradeHelpers.System_Drawing_Icon.IconToPicture(Key)

        End Get
    End Property

    ''' <summary>
    ''' Always True: containing GUIs route menu and button events for this object through
    ''' themselves.
    ''' </summary>
    Public ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        'msubUsesToolbar :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           none
        '   [import]        none
        '   [export]        none
        '   [purpose]       This property is used to tell a containing GUI that the object
        '                   returned by this class wants to handle menu and button events
        '                   with the containing GUI and NOT with the main app.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            UsesToolbar = True
        End Get
    End Property


    ''' <summary>
    ''' Passed to modIxsaNixReport to choose which group of report types to list; CreateDataPump uses
    ''' eETLDef.
    ''' </summary>
    Public Enum enumGroupEntities
        ''' <summary>
        ''' The integer values 1 to 3 are what the receiving module gets when this enum is passed to
        ''' it.
        ''' </summary>
        eReport = 1
        eOLAPDef = 2
        eETLDef = 3
    End Enum

    ''' <summary>
    ''' Report type codes. They are passed as the type argument to AddReport and CreateReport and
    ''' matched by the option selectors in UserAdd and CreateDataPump.
    ''' </summary>
    Public Enum enumReportTypes
        eNormalReport = 0
        ''' <summary>
        ''' The only negative code, so any code that treats negative selections as "none" can never
        ''' return it as a choice.
        ''' </summary>
        eConsolidationReport = -1
        ''' <summary>
        ''' No member uses 1; the codes jump from 0 to 2.
        ''' </summary>
        eSubQueryReport = 2
        eUnionReport = 3
        eCubeReport = 4
        eCubeDef = 5
        eExcelLinkReport = 6
        eETLDataPump = 7
        eETLScript = 8
        eETLDBCloner = 9
        eETLPackage = 10
        eFusionXML = 11
        eFusionHTML = 12
        ' the consolidation over several company databases
        eEnterpriseReport = eConsolidationReport

    End Enum

    '------------------------------------------------------------------------------------------
    '---XLE Desc Proprties
    '------------------------------------------------------------------------------------------
    Public ReadOnly Property Description() As Object Implements PLLIB.IDescribable.Description
        'Description :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Variant
        '   [import]        none
        '   [export]        none
        '   [purpose]       returns the description label of a folder.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------

            Description = GLOB.AXLentAdmin.Labels.Item("D_GROUP").Value
        End Get
    End Property

    Public ReadOnly Property Explain() As Object Implements PLLIB.IDescribable.Explain
        'Explain :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Variant
        '   [import]        none
        '   [export]        none
        '   [purpose]       [brief description]
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------

        End Get
    End Property

    Public ReadOnly Property Help() As Object Implements PLLIB.IDescribable.Help
        'Help :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Variant
        '   [import]        none
        '   [export]        none
        '   [purpose]       [brief description]
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------

        End Get
    End Property

    Public ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        'LargeIcon :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           StdPicture
        '   [import]        none
        '   [export]        none
        '   [purpose]       [brief description]
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------

        End Get
    End Property

    Public ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        'Preview :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           StdPicture
        '   [import]        none
        '   [export]        none
        '   [purpose]       [brief description]
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------

        End Get
    End Property

    ''' <summary>
    ''' Looks up the icon by TypeKEY, so OLAP and non-OLAP folders ask for different keys.
    ''' </summary>
    Public ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        'SmallIcon :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Icon
        '   [import]        none
        '   [export]        none
        '   [purpose]       Please be advised that the code in here will, if a specific icon provided with this technology
        '                   will display the specific icon, otherwise will display the generic GROUP icon provided in the
        '                   resource file.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------

            SmallIcon = TryGetIcon(TypeKEY)
        End Get
    End Property

    '------------------------------------------------------------------------------------------
    '---XLE IEditable Proprties
    '------------------------------------------------------------------------------------------
    Public ReadOnly Property EditFields() As Collection Implements PLLIB.IEditable.EditFields
        'EditFields :
        '   [type]          Property (Public/ReadOnly)
        '   [rep]           Collection
        '   [import]        none
        '   [export]        none
        '   [purpose]       In order to incorporate a collection of fields, enabling us to modify the underlying
        '                   form.
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            Dim blnAllowDescFld As Boolean
            ' A new empty collection is returned on every read. A caller that fails the permission
            ' check gets it back empty rather than receiving an error.
            EditFields = New Collection
            ' PermissionCheck swallows the security error and returns False, so an unauthorised
            ' user simply sees no editable fields.
            If PermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptMaintainFolder}) Then
                ' The ID field uses eEditNAOnly, while the name and description fields use
                ' eEditText. Each field is added under a lowercase key (id, name, description)
                ' matching the column names.
                EditFields.Add(FieldFactory("ID", _
                                            "Folder ID", _
                                            3, _
                                            100, _
                                            enumEditMethod.eEditNAOnly, _
                                            False, _
                                            Nothing, _
                                            Nothing, _
                                            "GROUP" _
                                            ), _
                               "id")

                ' The name field cannot be saved blank: Update calls AssertDisallowBlankFields on
                ' the "name" key.
                EditFields.Add(FieldFactory("name", _
                                            "Folder Name", _
                                            200, _
                                            50, _
                                            enumEditMethod.eEditText, _
                                            False, _
                                            Nothing, _
                                            Nothing, _
                                            "GROUP" _
                                            ), _
                               "name")

                ' The description field is offered only when the metabase supports object
                ' descriptions.
                blnAllowDescFld = FeatureSupported(eFeatureCodes.eObjectDescription)
                If blnAllowDescFld = True Then

                    ' Unlike the other two fields, this one passes an empty string as its last
                    ' FieldFactory argument instead of "GROUP".
                    EditFields.Add(FieldFactory("description", _
                                                "Description", _
                                                200, _
                                                255, _
                                                enumEditMethod.eEditText, _
                                                False, _
                                                Nothing, _
                                                Nothing, _
                                                "" _
                                                ), _
                                   "description")

                End If

            End If

        End Get
    End Property

    '------------------------------------------------------------------------------------------
    '---XLE ISignalUI implementation
    '------------------------------------------------------------------------------------------
    Public Property UI() As Object Implements PLLIB.ISignalUI.UI
        'UI :
        '   [type]          Property (Public/ReadWrite)
        '   [rep]           Object
        '   [import]        none
        '   [export]        none
        '   [purpose]       [brief description]
        '------------------------------------------------------------------------------------------
        Get
            '------------------------------------------------------------------------------------------
            'Declarations
            '------------------------------------------------------------------------------------------
            '------------------------------------------------------------------------------------------
            'Main Code
            '------------------------------------------------------------------------------------------
            UI = moUI
        End Get
        Set(ByVal Value As Object)
            ' Stores the late-bound UI reference. Methods that call msubRun or SyncGUIAfterAdd
            ' depend on this being set beforehand.
            moUI = Value
        End Set
    End Property

    '------------------------------------------------------------------------------------------
    '---Public Methods
    '------------------------------------------------------------------------------------------

    Public Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        'msubMoveFirst :
        '   [type]          Public Method
        '   [rep]           none
        '   [import]        none
        '   [export]        none
        '   [purpose]       this is the default implementation of the MoveFirst call in an
        '                   IBrowsable object.  This cursor is set to point to the first
        '                   record in the object.
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        rstData.MoveFirst()

    End Sub


    ''' <summary>
    ''' Delegates to the ADO recordset. On an empty recordset the ADO call decides the outcome, so
    ''' callers check NoData first, as RunBatchAsync does.
    ''' </summary>
    Public Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
        'Method:    MoveLast()
        '   [type]          Public method
        '   [rep]           none
        '   [import]        none
        '   [export]        none
        '   [purpose]       this is the default implementation of the MoveLast call in an
        '                   IBrowsable object.  This cursor is set to point to the last
        '                   record in the object.
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        rstData.MoveLast()

    End Sub


    ''' <summary>
    ''' Advances the ADO cursor; callers loop until EOF becomes true.
    ''' </summary>
    Public Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
        'msubMoveNext :
        '   [type]          Public method
        '   [rep]           none
        '   [import]        none
        '   [export]        none
        '   [purpose]       this is the default implementation of the MoveNext call in an
        '                   IBrowsable object.  This cursor is set to point to the next
        '                   record in the object.
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        rstData.MoveNext()

    End Sub


    Public Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
        'Method:    MovePrevious()
        '   [type]          None
        '   [rep]           none
        '   [import]        none
        '   [export]        none
        '   [purpose]       this is the default implementation of the MovePrevious call in an
        '                   IBrowsable object.
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Reloads the folder list. It first recomputes Level from the parent, then closes any previous
    ''' recordset, builds the SQL for the launch mode, applies the tenant filter, and opens an
    ''' updateable recordset. Every property that reads rows depends on this having run.
    ''' </summary>
    Public Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        'msubRefresh :
        '   [type]          Public Method
        '   [rep]           none
        '   [import]        none
        '   [export]        none
        '   [purpose]       this is used to fetch the record(s) for the class at both runtime
        '                   and design time.  This method is called anytime a sort or filter
        '                   changes on the object at designtime and anytime the object is to
        '                   be fetched at runtime.
        '------------------------------------------------------------------------------------------
        'The ADODB recordset is still created by PLLIB.  Not problem here.
        '------------------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim strSQL As String
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
        If Not moParent Is Nothing Then
            ' Level comes from the parent's current Level.
            Level = moParent.Level + 1
        Else
            Level = 0
        End If

        ' The old recordset is closed only if it is open, then released, before a new one replaces
        ' it.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
            rstData = Nothing
        End If

        ' Every column of groups is selected under the alias grp, which the WHERE, ORDER BY and
        ' tenant join below refer to.
        strSQL = "SELECT grp.* " & vbNewLine & _
                 "FROM groups grp" & vbNewLine
        ' OLAP mode sees only folders typed OLAP, and ETL mode only folders typed ETL. Other modes
        ' that are not client get no filter and see every folder.
        If eLaunchMode = eRunMode.eOLAP Then
            strSQL = strSQL & " WHERE grp.type = 'OLAP'" & vbNewLine
        ElseIf eLaunchMode = eRunMode.eETL Then
            strSQL = strSQL & " WHERE grp.type = 'ETL'" & vbNewLine
        ElseIf eLaunchMode = eRunMode.eClient Then
            ' Client mode takes every folder that is neither OLAP nor ETL. The explicit IS NULL is
            ' needed because a NULL type fails both <> comparisons in SQL and would otherwise be
            ' dropped.
            strSQL = strSQL & " WHERE ((grp.type <> 'OLAP') AND (grp.type <> 'ETL')) OR grp.type is null" & vbNewLine
        Else
            'do nothing
        End If

        ' Ordering by name and then id gives folders with the same name a stable order.
        strSQL = strSQL & "ORDER BY grp.name, grp.id" & vbNewLine

        ' With a tenant present, the SQL is rewritten by FilterSQLForTenant using the folder
        ' object type, the tenant_id column and a left join to vw_tenant_folder_acc on the folder
        ' id.
        If Not GetTenant() Is Nothing Then
            strSQL = GetTenant().FilterSQLForTenant(strSQL, eMetaDataObjectType.Folder, "tenant_id", True, "LEFT JOIN vw_tenant_folder_acc ta ON grp.id = ta.object_id")
        End If

        ' When the session flag SQLCESVD is true, the updateable recordset is requested with the
        ' table name "groups"; otherwise with an empty table name.
        If Not GSesh.Item("SQLCESVD") Then
            rstData = GData.GetUpdateableRecordset(strSQL, "")
        Else
            rstData = GData.GetUpdateableRecordset(strSQL, "groups")
        End If

    End Sub


    ''' <summary>
    ''' Positions the cursor on the folder with the given ID and returns whether it was found.
    ''' </summary>
    Public Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        'method : SSeek(Long)
        '   [type]          Public Method
        '           [rep]   As Boolean
        '           [import]ID  - the LongID  of te object to be moved to
        '                           if an invalid object id passed in , the
        '                           object wil be positioned at end of file
        '
        '   [export]        None
        '   [purpose]       This method is used to return the records set of an object
        '                   pointing to the object identified by ID.
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        ' Clearing any filter first and moving to the first row makes the search cover every row,
        ' not just the current filtered view or the rows after the cursor.
        rstData.MoveFirst()
        ' The search is by the ID column; a miss leaves the cursor at EOF.
        SeekRecordsetByFieldValue(rstData, "ID", ID)
        ' Returns True when a matching row is current. For an unknown ID, EOF is true and the
        ' result is False.
        SSeek = Not rstData.EOF

    End Function

    '------------------------------------------------------------------------------------------
    '---ICustomMethods implementation
    '------------------------------------------------------------------------------------------
    Public Sub ExecMethod(ByVal Name As Object) Implements PLLIB.ICustomMethods.ExecMethod
        'Method: msubExecMethod(ByVal strVarName As String)
        '   [type]          Public Method
        '           [rep]   (VOID)
        '           [import]strVarName - string method name
        '
        '   [export]        none
        '   [purpose]       customized method executor, which will interpret any
        '                   requests sent to it based on the string name of the method
        '                   to be called.
        '------------------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim oReps As IBrowsable
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
        Select Case Name

            ' RunBatch and RunBatchNoAbort call the same UI routine with this folder; they differ
            ' only in the last Boolean argument, True here and False for the no-abort variant.
            Case "RunBatch"
                moUI.msubRun(False, , Me, True)

            Case "RunBatchNoAbort"
                moUI.msubRun(False, , Me, False)

            ' Both the consolidator and sub-query commands are gated on the eConsolidatorReport
            ' feature. When it is missing, the user sees the NEED_METABASE_UPDATE label instead.
            Case "AddConsolidatorRep"
                If FeatureSupported(eFeatureCodes.eConsolidatorReport) Then
                    CreateConsolidationRep()
                Else
                    MsgBox(GLOB.AXLentAdmin.GetLabel("NEED_METABASE_UPDATE"), MsgBoxStyle.Information, "Unsupported Feature")
                End If

            Case "AddSubQueryRep"
                If FeatureSupported(eFeatureCodes.eConsolidatorReport) Then
                    CreateSubQueryRep()
                Else
                    MsgBox(GLOB.AXLentAdmin.GetLabel("NEED_METABASE_UPDATE"), MsgBoxStyle.Information, "Unsupported Feature")
                End If

            Case "AddUnionRep"
                If FeatureSupported(eFeatureCodes.eConsolidatorReport) Then
                    CreateUnionRep()
                Else
                    MsgBox(GLOB.AXLentAdmin.GetLabel("NEED_METABASE_UPDATE"), MsgBoxStyle.Information, "Unsupported Feature")
                End If

            Case "AddCubeRep"
                If FeatureSupported(eFeatureCodes.eCubeReport) Then
                    CreateCubeRep()
                Else
                    MsgBox(GLOB.AXLentAdmin.GetLabel("NEED_METABASE_UPDATE"), MsgBoxStyle.Information, "Unsupported Feature")
                End If

            ' Excel links, data pumps, ETL scripts and database cloners are created without a
            ' feature check here. Their helpers still assert permissions, except that
            ' CreateDataPump ends in AddReport's own checks.
            Case "AddExcelFileLink"
                CreateExcelFileLink()

            Case "AddDataPump"
                CreateDataPump()

            Case "AddETLScript"
                CreateETLScript()

            Case "AddETLDBCloner"
                CreateETLDBCloner()

            ' Runs every report in the folder one at a time through the UI, using a fresh report
            ' collection rather than the shared Children object, so the tree's child cursor is not
            ' moved.
            Case "RunBatchAsync"
                ' Setting Parent before Refresh lets the new collection load the reports belonging
                ' to this folder.
                oReps = New CXLentReport
                oReps.Parent = Me
                oReps.Refresh()
                ' An empty folder shows the NO_REPS_IN_BATCH label, formatted with the method
                ' name, instead of running anything.
                If Not oReps.NoData Then
                    oReps.MoveFirst()
                    Do While Not oReps.EOF
                        System.Diagnostics.Debug.WriteLine(oReps.ID)
                        moUI.msubRun(False, oReps)
                        oReps.MoveNext()
                    Loop
                Else
                    ' Name here is the ExecMethod argument, not the folder's Name property.
                    MsgBox(GLOB.AXLentAdmin.GetLabel("NO_REPS_IN_BATCH", Name), MsgBoxStyle.Information)
                End If
                ' Clearing the parent link before releasing the collection breaks the reference
                ' from the child back to this folder.
                oReps.Parent = Nothing
                oReps = Nothing

            Case "ImportReport"
                ImportReport()

            Case Else
                ' Any name not matched above, including the divider entries, raises a
                ' vbObjectError that names the unsupported method.
                Err.Raise(vbObjectError, "", "Unsupported method " & Name & " was called.")
        End Select
    End Sub

    '------------------------------------------------------------------------------------------
    '---XLE IDeletable Defn
    '------------------------------------------------------------------------------------------
    Public Sub Delete() Implements PLLIB.IDeletable.Delete
        '----IDeletable Defn
        '------------------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim lngGrpID As Integer 'cached group id that was param 1 ( or only ) ID pattern in metadata system

        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        lngGrpID = CType(Me, IBrowsable).ID

        ' The ID is captured before deletion, because DeleteIBrowsableIfNoChildren may remove the
        ' row the ID property reads. The permission check still uses the current row, since
        ' AssertPermissionCheck reads Me.ID and Me.Name.
        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptDeleteGroup})

        ' Deletion goes through a shared helper that receives this object as an IBrowsable.
        DeleteIBrowsableIfNoChildren(CType(Me, IBrowsable))

        ' Tenant access rows for the folder are removed using the cached ID, the folder object
        ' type and -1.
        DeleteAllTenantAccessRecordsForObject(lngGrpID, eMetaDataObjectType.Folder, -1)

    End Sub


    '------------------------------------------------------------------------------------------
    '---IEditable Defn
    '------------------------------------------------------------------------------------------
    Public Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update

        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim clsData As CData

        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptMaintainFolder})

        ' Rejects the update when the "name" field is blank, before anything is written.
        AssertDisallowBlankFields(Fields, "name")

        ' Writing the fields back is delegated to the shared IEditable update routine, with this
        ' folder passed as the IBrowsable.
        msub_IEditable_Update(Fields, CType(Me, IBrowsable), False, False, "", clsData, True)
    End Sub

    '------------------------------------------------------------------------------------------
    '---IPasteInto
    '------------------------------------------------------------------------------------------
    Public Function CanPasteThis(ByRef CopyInstructs As CCopyInstructions) As Boolean Implements PLLIB.IPasteInto.CanPasteThis
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        CanPasteThis = TypeOf CopyInstructs.ObjectClone Is CXLentReport

    End Function

    ''' <summary>
    ''' Copies the clipboard object into this folder inside one database transaction. The copy is
    ''' named from the OBJ_COPY_OF label, and cube definitions are cut to 24 characters. On any
    ''' error the transaction is rolled back and the error is raised again.
    ''' </summary>
    Public Function Paste(ByRef CopyInstructs As CCopyInstructions) As Object Implements PLLIB.IPasteInto.Paste
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim strName As String
        Dim clsReport As CXLentReport

        ' The handler is installed before the transaction starts, so a failure anywhere below
        ' reaches errorout.
        On Error GoTo errorout

        ' The transaction covers the whole clone, so a partial copy is not committed.
        GData.Connection.BeginTrans()

        ' Stays True until the commit succeeds; errorout rolls back only while it is True.
        Dim blnRollBack As Boolean = True

        ' The new name is the OBJ_COPY_OF label formatted with the source object's name.
        strName = GLOB.AXLentAdmin.GetLabel("OBJ_COPY_OF", CopyInstructs.ObjectClone.Name)
        ' The 24-character cut applies only when the name is too long and the clone is a cube
        ' definition. For example, a 30-character name for a cube definition keeps its first 24
        ' characters, while a 30-character name for an ordinary report is left whole.
        If Len(strName) > 24 Then
            If TypeOf CopyInstructs.ObjectClone Is CXLentReport Then
                clsReport = CType(CopyInstructs.ObjectClone, CXLentReport)
                If XCast.CastXReport(clsReport).IsCubeDefinition() Then
                    strName = Left(strName, 24)
                End If
            End If
        End If

        ' The clone is created under this folder with the computed name; its result is returned as
        ' Paste's value.
        Paste = XCast.XCloneObject(CopyInstructs, CType(Me, IBrowsable), strName, False)


        ' Commit comes before the flag is cleared, so a failing commit still triggers a rollback
        ' in errorout.
        GData.Connection.CommitTrans()

        blnRollBack = False
        Exit Function

' The error is saved first because RollbackTrans could itself change Err.
errorout:

        Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)

        If blnRollBack Then
            GData.Connection.RollbackTrans()
        End If

        ' Re-raises the saved error to the caller and clears it.
        Call PopError(CError.RaiseActions.eRaiseAndClear)


    End Function


    '------------------------------------------------------------------------------------------
    '---IPermissioncheck
    '------------------------------------------------------------------------------------------
    Public Sub AssertPermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = -1) Implements PLLIB.IPermissionCheck.AssertPermissionCheck
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
        If Not IsArray(Action) Then
            'create an ubound-able array
            Action = New Object() {Action}
        End If


        ' The folder-level check runs with the same arguments on both branches.
        If OverrideID = -1 Then
            SecurityAssertionFCE(GSECURER_FLD, Action)
        Else
            SecurityAssertionFCE(GSECURER_FLD, Action)
        End If

        ' Without an override, the object-level check uses this folder's current ID and Name. With
        ' one, it uses the override ID and an empty name.
        If OverrideID = -1 Then
            SecurityAssertionACE(GSECURER_FLD, Me.ID, Action, Me.Name)
        Else
            SecurityAssertionACE(GSECURER_FLD, OverrideID, Action, "")
        End If

        ' The user-level check runs last, with the session's access level ID.
        SecurityAssertUserLevel(GSesh.Item("@USER_ACCESS_LEVEL_ID@"), Action)
    End Sub

    ''' <summary>
    ''' Returns True when AssertPermissionCheck raised nothing, and False otherwise. EditFields
    ''' relies on this to hide fields instead of failing.
    ''' </summary>
    Public Function PermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = -1) As Boolean Implements PLLIB.IPermissionCheck.PermissionCheck
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        On Error Resume Next

        ' With On Error Resume Next, the first security error is left in Err rather than stopping
        ' the method.
        AssertPermissionCheck(Action, OverrideID)

        ' Err.Number is 0 only if every assertion passed.
        PermissionCheck = (Err.Number = 0)

    End Function

    ''' <summary>
    ''' Enforces maintenance levels only when the user-level access feature is supported and the
    ''' session's security model is user-level. In any other configuration this method does nothing.
    ''' </summary>
    Private Sub SecurityAssertUserLevel(ByVal UserLevel As Integer, ByVal Action As Object)
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        'depending on free or premium version , we permit or restrict access to any action
        If FeatureSupported(eFeatureCodes.eUserLevelAccess) Then


            ' The model is compared against eUserLevelSecurity from CXLentReport.
            If GSesh.Item("@SECURITY_MODEL_ID@") = CXLentReport.eSecurityModel.eUserLevelSecurity Then

                'apply user level
                If Not (IsIn(Action, eSecuredActions.eViewReportContent) Or IsIn(Action, eSecuredActions.ePrintReport)) Then
                    ' Every action other than viewing content or printing needs the maintenance
                    ' level "F". Any other session level raises USER_MAINT_LEVEL_TO_LOW_FOR_ACTION
                    ' with descriptions of the current level and of "F".
                    If Not IsIn(New Object() {"F"}, GSesh.Item("@REPORT_MAINT_LEVEL@")) Then
                        GLOB.AXLentAdmin.Errors.Item("USER_MAINT_LEVEL_TO_LOW_FOR_ACTION").RaiseMe(New Object() {GetMaintLevelDesc(GSesh.Item("@REPORT_MAINT_LEVEL@")), GetMaintLevelDesc("F")})
                    End If
                End If

            End If

        End If

    End Sub

    '------------------------------------------------------------------------------------------
    '---XLE AddChildren - Implementation
    '------------------------------------------------------------------------------------------

    Private Sub CreateConsolidationRep()
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        ' Permission is asserted before AddReport opens any dialog.
        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        ' AddReport returns the new ID on success, False when the user abandons an attachment
        ' step, or Nothing when no name was entered.
        vntNewChild = AddReport(enumReportTypes.eConsolidationReport)
        ' Only a numeric result triggers the GUI sync; a Nothing result from a cancelled name
        ' prompt is not numeric.
        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

    End Sub

    ''' <summary>
    ''' Creates a sub-query report the same way: permission, AddReport with the sub-query code, then
    ''' sync on a numeric result.
    ''' </summary>
    Private Sub CreateSubQueryRep()
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})


        vntNewChild = AddReport(enumReportTypes.eSubQueryReport)

        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

    End Sub


    ''' <summary>
    ''' Same pattern for union reports, but the AddReport result is also returned to the caller.
    ''' </summary>
    Private Function CreateUnionRep() As Object
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        vntNewChild = AddReport(enumReportTypes.eUnionReport)

        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

        ' Passes AddReport's result through unchanged.
        CreateUnionRep = vntNewChild

    End Function

    ''' <summary>
    ''' Same pattern for ETL packages, returning AddReport's result.
    ''' </summary>
    Private Function CreateETLPackage() As Object
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        vntNewChild = AddReport(enumReportTypes.eETLPackage)

        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

        CreateETLPackage = vntNewChild

    End Function

    ''' <summary>
    ''' Creates a report of the given type code. It prompts for a name (or a workbook file for Excel
    ''' links), handles the cube file path and the 24-character name limit for cube definitions, and
    ''' calls CreateReport. Then, depending on the type, it walks the user through container,
    ''' display, cube or union attachments. Abandoning any step deletes the new report via
    ''' RollBackReportCreation and returns False.
    ''' </summary>
    Private Function AddReport(Optional ByVal IsConsolidationReport As Integer = enumReportTypes.eNormalReport) As Object
        '   [type]              Private Function
        '   [rep]               Long (ID of added report)
        '   [import]            Long (default : 0 ) - nonzero if is consolidation report
        '                       if it is ie > 0, then nonzero specifies type number of report
        '                       (cube, union, subquery report)
        '   [export]            none
        '   [purpose]           allow the user to specify a name for a new report in the
        '                       dialog.  creates the report and then asks for the container
        '                       and adds the report to the container, and then calls the display
        '                       attachment code.
        '------------------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim vntAddNamedObject As Object
        Dim lngNewRepID As Integer
        Dim clsAddChildren As IAddChildren
        Dim vntResult As Object
        Dim strPrompt As String
        Dim vntFolder As Object
        Dim strDefaultPath As String
        Dim strName As String
        ' Starts as Nothing so the IsArray test below treats an unset selection as no name.
        Dim vntSel As Object = Nothing
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
        On Error GoTo oops

        ' Raises if report creation is disabled for this feature.
        AssertEvdaviaExpressFeature(eExpressDisabled.eAddReport, True)

        With GLOB.AXLentAdmin
            ' Switch picks the prompt label matching the type code. A code with no match, such as
            ' 1, leaves the prompt without a label.
            strPrompt = Switch(IsConsolidationReport = enumReportTypes.eNormalReport, .GetLabel("OBJ_REPORT"), _
                               IsConsolidationReport = enumReportTypes.eConsolidationReport, .GetLabel("OBJ_DATALESS_REPORT"), _
                               IsConsolidationReport = enumReportTypes.eSubQueryReport, .GetLabel("OBJ_SUBQUERY_REPORT"), _
                               IsConsolidationReport = enumReportTypes.eUnionReport, .GetLabel("OBJ_UNION_REPORT"), _
                               IsConsolidationReport = enumReportTypes.eCubeReport, .GetLabel("OBJ_CUBE_REPORT"), _
                               IsConsolidationReport = enumReportTypes.eCubeDef, .GetLabel("OBJ_CUBE"), _
                               IsConsolidationReport = enumReportTypes.eExcelLinkReport, .GetLabel("OBJ_XL_FILE_LINK"), _
                               IsConsolidationReport = enumReportTypes.eETLDataPump, .GetLabel("OBJ_ETL_UNIT"), _
                               IsConsolidationReport = enumReportTypes.eETLScript, .GetLabel("OBJ_ETL_ACTION_SCRIPT"), _
                               IsConsolidationReport = enumReportTypes.eETLDBCloner, .GetLabel("OBJ_ETL_DB_SNAPSHOT"), _
                               IsConsolidationReport = enumReportTypes.eETLPackage, .GetLabel("OBJ_ETL_PACKAGE"), _
                               IsConsolidationReport = enumReportTypes.eFusionXML, .GetLabel("OBJ_FUSION_XML_REPORT"), _
                               IsConsolidationReport = enumReportTypes.eFusionHTML, .GetLabel("OBJ_FUSION_HTML_REPORT"))


            ' Excel links ask for a workbook file in xls, xlsx, xlsm or xlsb format instead of a
            ' typed name.
            If IsConsolidationReport = enumReportTypes.eExcelLinkReport Then

                vntSel = GetFileName _
                ("OPEN", .GetLabel("EXCEL_WRKBOOK") & " (*.xls)|*.xls|Excel Workbook(*.xlsx)|*.xlsx|Excel Macro-Enabled Workbook(*.xlsm)|*.xlsm|Excel Binary Workbook(*.xlsb)|*.xlsb", _
                 "", GLL("PROMPT_SELECT_FILE"), "xls,xlsx,xlsm,xlsb", "", False)

                ' The file result is wrapped in a one-element array so that both branches give the
                ' same shape to the name extraction below.
                vntSel = New Object() {vntSel}
            Else

                ' Other types ask for a name with a single-select prompt that includes the label
                ' chosen above.
                vntSel = modPLGUI.UserSelectMultiple _
                (Nothing, False, modPLGUI.enumSelectMode.eSingleSelect, .GetLabel("PROMPT_NAME_FOR_OBJECT", strPrompt), Nothing, Nothing, Nothing, 0, _
                 "", Nothing, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, 50, Nothing)


            End If
        End With

        ' Lets pending window messages, such as repainting behind the closed dialog, run before
        ' more work starts.
        System.Windows.Forms.Application.DoEvents()

        ' The name is the trimmed first element of the selection. A selection that is not an array
        ' gives an empty name.
        If IsArray(vntSel) Then
            strName = Trim(vntSel(LBound(vntSel)))
        Else
            strName = ""
        End If
        ' An empty name skips creation entirely, so the function returns Nothing, which callers do
        ' not treat as numeric.
        If Len(strName) > 0 Then

            'changed to check for error on path nad filename
            If IsConsolidationReport = enumReportTypes.eCubeDef Then


                ' Cube definition names longer than this raise MAX_ALLOWED_CUBE_DEF_NAME_EXCEEDED
                ' with 24 as the parameter. For example, a 25-character name is rejected before
                ' any folder prompt or database write.
                Const FILE_LIMIT_LENGTH_WN = 24

                If Len(strName) > FILE_LIMIT_LENGTH_WN Then
                    'Parameterize the length.
                    Call GLOB.AXLentAdmin.Errors. _
                    Item("MAX_ALLOWED_CUBE_DEF_NAME_EXCEEDED"). _
                    RaiseMe(New Object() {FILE_LIMIT_LENGTH_WN})
                End If

                ' A saved cube path from the session skips the folder dialog altogether.
                strDefaultPath = GSesh.Item("DefaultCubeFilePath")

                ' Without a saved path, the user is asked for a folder, starting from a Cubes
                ' folder derived from the application directory.
                If strDefaultPath = "" Then

                    Dim strDefFldr As String

                    ' The suggested folder is built from the application directory passed through
                    ' StripPathFromFile and WrapPath, with "Cubes" appended.
                    strDefFldr = WrapPath(StripPathFromFile(My.Application.Info.DirectoryPath)) & "Cubes"

                    ' Repeats until a usable folder is chosen, or the user declines to choose one.
                    Do
                        vntFolder = _
                        modPLGUI.UserSelectMultiple _
                            (Nothing, False, modPLGUI.enumSelectMode.eFolderSelect, GLOB.AXLentAdmin.GetLabel("SELECT_CUBE_REPOS_DIR"), Nothing, Nothing, Nothing, 0, _
                            strDefFldr, Nothing, "[Null]", GLOB.AXLentAdmin.GetLabel("SELECT_CONFIRM_FOLDER"), _
                            modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
                        System.Windows.Forms.Application.DoEvents()

                        ' The folder is the first element of the result; a result that is not an
                        ' array counts as no folder.
                        If IsArray(vntFolder) Then
                            strDefaultPath = vntFolder(0)
                        Else
                            strDefaultPath = ""

                        End If

                        ' After trimming, one trailing backslash is removed. For example,
                        ' "D:\Data\Cubes\" becomes "D:\Data\Cubes", so the file name can later be
                        ' added with exactly one separator.
                        strDefaultPath = Trim(strDefaultPath)

                        strDefaultPath = If(Right(strDefaultPath, 1) = "\", Left(strDefaultPath, Len(strDefaultPath) - 1), strDefaultPath)


                        If Len(strDefaultPath) > 0 Then
                            ' Dir returns an empty string when the folder does not exist, and only
                            ' then is creation attempted.
                            If Not Dir(strDefaultPath, vbDirectory) > "" Then
                                Dim lresCustomMsg = ""
                                lresCustomMsg = StripPathFromFile(strDefaultPath)
                                ' When the location checked with ReadWriteFolderAccess lacks
                                ' read/write access, a message is shown and the loop asks again.
                                If Not ReadWriteFolderAccess(lresCustomMsg) Then
                                    lresCustomMsg = GLOB.AXLentAdmin.Messages("CUBE_FILE_CREATE_FOLDER_PERMISSION_ERROR").Value
                                    MsgBox(lresCustomMsg, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, gstrSystemName)
                                    GLOB.AXLentAdmin.Messages("CUBE_FILE_CREATE_FOLDER_PERMISSION_ERROR").Value = lresCustomMsg
                                    ' The next dialog then opens at the path just rejected.
                                    strDefFldr = strDefaultPath
                                    Continue Do
                                End If
                                ' Creates the missing folder once access is confirmed.
                                CreateFolder(strDefaultPath)
                            End If
                            ' The chosen folder is stored both in the session and in the "Cube"
                            ' settings, so later cube definitions skip the dialog.
                            GSesh.Item("DefaultCubeFilePath") = strDefaultPath
                            GAPP.SaveSetting("DefaultCubeFilePath", strDefaultPath, "Cube")

                            ' Builds the full .cub file path from the chosen folder and the name;
                            ' for example, "D:\Data\Cubes" and "Sales" give
                            ' "D:\Data\Cubes\Sales.cub".
                            strDefaultPath &= IIf(Right$(strDefaultPath, 1) = "\", strName & ".cub", "\" & strName & ".cub")
                        Else
                            ' No folder chosen: Yes reopens the dialog, and No raises
                            ' USER_CANCELLED. That goes to oops while lngNewRepID is still 0, so
                            ' no rollback runs.
                            If GLOB.AXLentAdmin.AskYesNoQuestion("CUBE_FILE_PATH_NOT_SELECTED") = MsgBoxResult.Yes Then
                                Continue Do
                            Else
                                GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
                            End If
                        End If
                        Exit Do
                    Loop

                Else
                    ' With a saved session path, a separator is added only when the path does not
                    ' already end in a backslash.
                    strDefaultPath &= IIf(Right$(strDefaultPath, 1) = "\", strName & ".cub", "\" & strName & ".cub")
                End If
                ' Cube definitions pass the name with ".cub" as the last argument. Every other
                ' type passes an empty string there.
                lngNewRepID = CreateReport(Me, strName, IsConsolidationReport, strName & ".cub")
            Else
                If IsConsolidationReport = enumReportTypes.eExcelLinkReport Then
                    lngNewRepID = CreateReport(Me, strName, IsConsolidationReport, "")
                Else
                    lngNewRepID = CreateReport(Me, strName, IsConsolidationReport, "")
                End If
            End If

            ' A positive ID means CreateReport succeeded. Anything else returns False with nothing
            ' to roll back.
            If lngNewRepID > 0 Then

                AddReport = lngNewRepID

                'All the folowing can continue adding stuff with or without history
                vntAddNamedObject = New Object() {enumReportTypes.eNormalReport, enumReportTypes.eSubQueryReport, _
                                        enumReportTypes.eCubeReport, enumReportTypes.eCubeDef, _
                                        enumReportTypes.eETLDataPump, enumReportTypes.eFusionXML}
                ' These types (normal, sub-query, cube, cube definition, ETL data pump and XML
                ' output) go through the container step. Union, ETL package and HTML output go
                ' through the union attachment step instead. The remaining types get no attachment
                ' step.
                If IsIn(vntAddNamedObject, IsConsolidationReport) Then

                    'this is just for display attachments
                    Children.Refresh()
                    ' The shared child collection is reloaded and positioned on the new report, so
                    ' that its own children are the new report's attachments.
                    Children.SSeek(lngNewRepID)
                    Children.Children.Refresh()
                    Children.Children.SSeek(1)
                    ' The attachment collection is used through its IAddChildren interface to let
                    ' the user add the container.
                    clsAddChildren = Children.Children
                    Do


                        ' The result may be an array, True, False or another value such as -2.
                        vntResult = clsAddChildren.UserAdd

                        ' An array result is normalised to True so that the Select Case below
                        ' compares a single value.
                        If IsArray(vntResult) Then
                            vntResult = True
                        End If

                        ' A False result offers a retry. Declining deletes the new report and
                        ' returns False, and other values carry on to the next step.
                        Select Case vntResult
                            Case False
                                If GLOB.AXLentAdmin.AskYesNoQuestion("RETRY_SPECIFY_CONTAINER", strPrompt) = MsgBoxResult.Yes Then
                                    Continue Do
                                Else
                                    RollBackReportCreation(lngNewRepID)
                                    AddReport = False
                                    Exit Function
                                End If
                            Case Else
                        End Select
                        Exit Do
                    Loop

                    ' Normal, sub-query, data pump and XML-output reports then add a display
                    ' attachment. Cube definitions add a cube view and then a dimension or measure
                    ' attachment. Cube reports skip this loop's work.
                    Do
                        ' Both tests must pass, so only types other than cube definitions and cube
                        ' reports take the display path.
                        If Not IsConsolidationReport = enumReportTypes.eCubeDef And Not IsConsolidationReport = enumReportTypes.eCubeReport Then
                            Children.Children.SSeek(eChildrenModes.eDisplayAttachment)
                            clsAddChildren = Children.Children

                            vntResult = clsAddChildren.UserAdd

                            If IsArray(vntResult) Then
                                vntResult = True
                            End If

                            Select Case vntResult
                                Case False
                                    If GLOB.AXLentAdmin.AskYesNoQuestion("RETRY_SPECIFY_DISPLAY") = MsgBoxResult.Yes Then
                                        Continue Do
                                    Else
                                        RollBackReportCreation(lngNewRepID)
                                        AddReport = False
                                        Exit Function
                                    End If
                                ' -2 deletes the report and then raises
                                ' CONTAINER_HAS_NO_EXPRESSIONS. That error goes through oops,
                                ' which runs RollBackReportCreation again for the same ID before
                                ' re-raising.
                                Case -2
                                    RollBackReportCreation(lngNewRepID)
                                    AddReport = False
                                    Call GLOB.AXLentAdmin.Errors.Item("CONTAINER_HAS_NO_EXPRESSIONS").RaiseMe
                                Case Else

                            End Select

                            'folowing code with no history ad not in NON MLE
                        Else

                            ' Cube definitions get no retry prompt: False at either cube step
                            ' deletes the report and returns False at once.
                            If IsConsolidationReport = enumReportTypes.eCubeDef Then
                                '------------------------------------[ echildrenmodes to cube view more items in enum ]------------------------------------
                                Children.Children.SSeek(eChildrenModes.eCubeViewAttachment)
                                clsAddChildren = Children.Children

                                vntResult = clsAddChildren.UserAdd

                                If IsArray(vntResult) Then
                                    vntResult = True
                                End If

                                Select Case vntResult
                                    Case False 'not -2 since can only enter properties is not expressions
                                        RollBackReportCreation(lngNewRepID)
                                        AddReport = False
                                        Exit Function
                                End Select
                                ' The second cube step is positioned on the dimension or measure
                                ' attachment mode.
                                Children.Children.SSeek(eChildrenModes.eCubeDimorMeasAttachment)
                                clsAddChildren = Children.Children

                                vntResult = clsAddChildren.UserAdd

                                If IsArray(vntResult) Then
                                    vntResult = True
                                End If

                                Select Case vntResult
                                    Case False 'Case False or -2 since can cancel out of dim/meas. vs cube rep since properties always appear
                                        RollBackReportCreation(lngNewRepID)
                                        AddReport = False
                                        Exit Function
                                    Case Else
                                End Select
                            End If
                        End If
                        Exit Do
                    Loop
                Else
                    ' Union reports, ETL packages and HTML-output reports reload the children,
                    ' seek the new report and add its union attachments. Refusing a retry rolls
                    ' back as above.
                    Select Case IsConsolidationReport
                        Case enumReportTypes.eUnionReport, enumReportTypes.eETLPackage, enumReportTypes.eFusionHTML
                            'create all union children
                            Do
                                ' The collections are reloaded on each pass, so a retry starts
                                ' from fresh data.
                                Children.Refresh()
                                Children.SSeek(lngNewRepID)
                                Children.Children.Refresh()
                                Children.Children.SSeek(eChildrenModes.eUnionReportAttachment)
                                clsAddChildren = Children.Children

                                vntResult = clsAddChildren.UserAdd

                                If IsArray(vntResult) Then
                                    vntResult = True
                                End If

                                Select Case vntResult
                                    Case False 'A union report nor not -2 since can only enter properties is not expressions
                                        If GLOB.AXLentAdmin.AskYesNoQuestion("RETRY_SPECIFY_UNION_REPS") = MsgBoxResult.Yes Then
                                            Continue Do
                                        Else
                                            RollBackReportCreation(lngNewRepID)
                                            AddReport = False
                                            Exit Function
                                        End If
                                    Case Else

                                End Select
                                Exit Do
                            Loop
                    End Select
                End If
            Else
                AddReport = False
            End If
        End If
        ' Normal exit. AddReport holds the new ID, False, or Nothing if no name was given.
        Exit Function

' Saves the error, deletes the half-made report if one was created, and re-raises. lngNewRepID
' stays 0 until CreateReport returns, so errors during the prompts leave the database untouched.
oops:

        Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)

        ' A nonzero ID means a report row may exist that has to be removed.
        If Not lngNewRepID = 0 Then

            RollBackReportCreation(lngNewRepID)

        End If

        ' Raises the saved error to the caller and clears it.
        Call PopError(CError.RaiseActions.eRaiseAndClear)

    End Function

    ''' <summary>
    ''' Removes a newly created report inside its own transaction, re-raising any error after a
    ''' rollback.
    ''' </summary>
    Private Sub RollBackReportCreation(ByVal ReportID As Integer)
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim strSQL As String
        Dim blnRollBack As Boolean
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        On Error GoTo oops

        ' Starts a separate transaction, so a failure here cannot leave the entity rows deleted
        ' while the report row remains.
        GData.Connection.BeginTrans()
        blnRollBack = True

        '------------------------------------------------------------------------------------------
        'clean up the design for things like column alias and column entities
        '------------------------------------------------------------------------------------------

        'clear out any entity that may belong to this new report !
        strSQL = "DELETE FROM report_entity WHERE report_id = " & ReportID
        ' Entity rows referring to the report are deleted before the report row itself.
        GData.GetDataRecordset(strSQL)

        ' The integer ID is concatenated into the SQL, so only digits and a possible minus sign
        ' can reach the statement.
        strSQL = "DELETE FROM report WHERE id = " & ReportID
        GData.GetDataRecordset(strSQL)

        ' The flag is cleared only after the commit, so a failed commit still rolls back in oops.
        GData.Connection.CommitTrans()

        blnRollBack = False

        Exit Sub
' Saves the error, rolls back if the transaction is still open, then re-raises.
oops:

        Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)

        ' Rolls back only while the transaction has not been committed.
        If blnRollBack Then
            GData.Connection.RollbackTrans()
        End If

        blnRollBack = False

        Call PopError(CError.RaiseActions.eRaiseAndClear)

    End Sub

    ''' <summary>
    ''' Creates a cube report: permission check, AddReport with the cube code, then GUI sync on a
    ''' numeric result.
    ''' </summary>
    Private Sub CreateCubeRep()
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        vntNewChild = AddReport(enumReportTypes.eCubeReport)

        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

    End Sub

    ''' <summary>
    ''' Creates an Excel file link; AddReport asks for a workbook file rather than a name for this
    ''' type.
    ''' </summary>
    Private Sub CreateExcelFileLink()
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        vntNewChild = AddReport(enumReportTypes.eExcelLinkReport)

        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

    End Sub

    ''' <summary>
    ''' Offers the supported ETL object types and adds the chosen one through AddReport, returning
    ''' its result.
    ''' </summary>
    Private Function CreateDataPump() As Object
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------
        Dim aryOptions() As Integer
        Dim sDescs() As String
        Dim lngOpt As enumReportTypes
        Dim vntAddedReport As Object

        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        ' The option codes and their descriptions are fetched as two parallel arrays for the ETL
        ' group entity.
        aryOptions = modIxsaNixReport.SupportedReportTypeIDs(CXLentGroup.enumGroupEntities.eETLDef)
        sDescs = modIxsaNixReport.SupportedReportTypeDescs(CXLentGroup.enumGroupEntities.eETLDef)

        ' The chosen value is matched against enumReportTypes codes below.
        lngOpt = modOptionSelector.UserSelectOption(aryOptions, sDescs, "Select the ETL Object Type to Add")

        System.Windows.Forms.Application.DoEvents()

        ' A returned -1 matches the eConsolidationReport case, which adds nothing. Any code
        ' without a case does the same, and the function returns Nothing.
        Select Case lngOpt
            Case enumReportTypes.eConsolidationReport

            Case enumReportTypes.eETLDataPump
                vntAddedReport = AddReport(enumReportTypes.eETLDataPump)

            Case enumReportTypes.eETLScript
                vntAddedReport = AddReport(enumReportTypes.eETLScript)

            Case enumReportTypes.eETLDBCloner
                vntAddedReport = AddReport(enumReportTypes.eETLDBCloner)

            Case enumReportTypes.eETLPackage
                vntAddedReport = AddReport(enumReportTypes.eETLPackage)


        End Select

        ' Nothing when no supported type was chosen, otherwise AddReport's result.
        Return vntAddedReport

    End Function


    ''' <summary>
    ''' Creates an ETL script: permission, AddReport with the script code, then sync on a numeric
    ''' result.
    ''' </summary>
    Private Sub CreateETLScript()
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        vntNewChild = AddReport(enumReportTypes.eETLScript)

        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

    End Sub



    ''' <summary>
    ''' Creates an ETL database cloner in the same way.
    ''' </summary>
    Private Sub CreateETLDBCloner()
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        AssertPermissionCheck(New Object() {eSecuredActions.eXRptMaintainReportGroup, eSecuredActions.eXRptCreateReport})

        vntNewChild = AddReport(enumReportTypes.eETLDBCloner)

        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

    End Sub

    ''' <summary>
    ''' Creates a cube definition. Unlike the other helpers it asserts no permission itself, though
    ''' UserAdd has asserted permission before calling it.
    ''' </summary>
    Private Sub CreateCubeDef()
        '------------------------------------------------------------------------------------------
        'Declarations
        '------------------------------------------------------------------------------------------

        Dim vntNewChild As Object

        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------

        'Below ELEIMNIATES HISTORY CHECK ON ADMIN SINCE ENTITY ALREADY EXISTS ON .cub
        vntNewChild = AddReport(enumReportTypes.eCubeDef)

        If IsNumeric(vntNewChild) Then
            moUI.SyncGUIAfterAdd(vntNewChild, Me)
        End If

    End Sub

    ''' <summary>
    ''' Imports a report into this folder. ElgnodChk runs only when a company exists, and the
    ''' trial-expiry check for import runs before the import itself, which receives -1 and this
    ''' folder's current Name.
    ''' </summary>
    Public Sub ImportReport()
        '------------------------------------------------------------------------------------------
        'Main Code
        '------------------------------------------------------------------------------------------
        If IsCompanyCreated() Then
            Call ElgnodChk()
        End If
        ' Raises if the import feature's trial has expired, stopping the import before it starts.
        Call AssertFeatureExpired(eTrialableFeautures.eImportReport)
        ' Name is the folder's Name property, so a current row is needed when this runs.
        Call ImportEvdaviaReport(-1, "", "", "", Name, False, "", False)
    End Sub

End Class
