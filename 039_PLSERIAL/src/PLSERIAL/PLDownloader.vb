' Lists downloadable packs from a community web query page and exposes them to a host explorer as
' one browsable node. The host first supplies the INI file, UI object, message board, trace flag
' and connection string through the interface members. Refresh then sets the proxy once, works out
' the tree level, closes any old recordset and calls GetData, which posts scrambled arguments
' through ASPStub and returns an ADO recordset. The cursor and field members read that recordset
' directly, so they only work after Refresh. Children lazily builds one PLDownloadReps node and
' passes it this node's settings, while several values live in module-level globals.
Imports ADODB
Imports System.Drawing
Imports PLLIB

Namespace PLSERIAL
Public Class PLDownloader
    Implements IBrowsable, IEditable, IDisplay
    Implements ISnapDetails, IReversableJob, IMessageBoard, ITrace, ISignalUI, ISnapChooseIcon

    ''' <summary>
    ''' Holds the recordset returned by GetData; it is Nothing until the first Refresh, and every
    ''' cursor and field member dereferences it without a check.
    ''' </summary>
    Private rstData As Recordset
    ''' <summary>
    ''' Set through the Parent property; Refresh reads its Level to place this node one level
    ''' deeper.
    ''' </summary>
    Private moParent As IBrowsable 'eBaseDataObject 
    ''' <summary>
    ''' Created on the first Children access and reused after that, so later settings changes do not
    ''' reach an existing child.
    ''' </summary>
    Private moChildren As IBrowsable 'eBaseDataObject 
    Private mlngExplorerLevel As Integer
    Private moASP As CASPQuery
    ''' <summary>
    ''' Declared as Object, so PostMessage is late bound and needs a board assigned beforehand.
    ''' </summary>
    Private moMessageBoard As Object 'CMessageBoard 
    Private mblnDebugging As Boolean 'local version of the TraceON property
    ''' <summary>
    ''' Forwarded to the child node only when it is non-empty.
    ''' </summary>
    Private mstrUpdateRepository As String
    ''' <summary>
    ''' INI path from ISnapDetails.INIFile; SetProxy reads it on the first Refresh, and it is passed
    ''' on to the child node.
    ''' </summary>
    Private mstrINI As String
    ''' <summary>
    ''' Added to the query arguments only when it is non-empty.
    ''' </summary>
    Private mstrOEMKey As String

    Public AppVersionEXE As String
    Public TemplatePath As String
    Public AbsolutePathing As Boolean

    Private moUI As Object


    ''' <summary>
    ''' Every Scramble call in GetData uses this same key.
    ''' </summary>
    Private Const G_APP_SCRAMBLE_KEY As String = "SCRAMBLE_KEY_PLACEHOLDER"


    Public ReadOnly Property DLLVersion() As String
        Get
            Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Get
    End Property
    Public ReadOnly Property InstallPath() As String
        Get
            Return My.Application.Info.DirectoryPath
        End Get
    End Property

    Public Property OEMKey() As String
        Get
            OEMKey = mstrOEMKey
        End Get
        Set(ByVal Value As String)
            mstrOEMKey = Value
        End Set
    End Property

    Public ReadOnly Property Company() As String
        Get
            ' A "<=" comparison with "" is true for both Nothing and an empty string. The name is
            ' looked up once and then cached, using glngSolutionIDFromUI, so the UI should be
            ' assigned before Company is first read.
            If mstrCompnay <= "" Then
                mstrCompnay = GetCompanyNameForUpdateServer(PLSERIAL.modSerial.glngSolutionIDFromUI, moUI)
            End If
            Return mstrCompnay
        End Get
    End Property

    Public WriteOnly Property CompanyName() As String
        Set(ByVal Value As String)
            ' Writes the shared global only; the Company getter reads its own cached field, not
            ' this value.
            gstrCompanyName = Value
        End Set
    End Property

    Public WriteOnly Property HTTPServer() As String
        Set(ByVal Value As String)
            gstrHTTPServer = Value
        End Set
    End Property

    Public WriteOnly Property UpdateServer() As String
        Set(ByVal Value As String)
            ' Stored in a module-level global rather than on this instance, so all instances share
            ' it.
            gstrUpdateServer = Value
        End Set
    End Property

    Public WriteOnly Property UpdateRepository() As String
        Set(Value As String)
            mstrUpdateRepository = Value
        End Set
    End Property

    Private mstrCompnay As String
    ''' <summary>
    ''' Set to a default page in the constructor, sent to every query and passed to the child node.
    ''' </summary>
    Private mstrWebServicePage As String
    ''' <summary>
    ''' Only reaches the child node, and only when an update repository has been set.
    ''' </summary>
    Private mblnByPassAuthenticate As Boolean

    Public WriteOnly Property WebServicePage As String
        Set(Value As String)
            mstrWebServicePage = Value
        End Set
    End Property

    Public WriteOnly Property ByPassAuthenticate As Boolean
        Set(Value As Boolean)
            mblnByPassAuthenticate = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs from New, so a WebServicePage value assigned after construction replaces this default.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        'local variable initialisation
        mblnDebugging = False
        mstrWebServicePage = "pipeline_community_qry.asp"
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        ' Runs from Finalize, so any failure while closing the recordset is suppressed instead of
        ' escaping the finalizer.
        On Error Resume Next
        'close the recordset
        If Not rstData Is Nothing Then
            If rstData.State = ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
    ''' <summary>
    ''' Cursor moves go straight to the recordset and raise errors if Refresh has not run yet.
    ''' </summary>
    Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub
    Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub
    Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub
    Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
    End Sub
    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
        'PURPOSE: Loads the record pack data from the community web server
        'INPUTS: None
        'RETURNS: None

        Static mblnProxySet As Boolean
        ' A Static local in an instance method keeps its value per instance. The proxy is
        ' therefore applied once, with the INI path held at the first Refresh, and a later INIFile
        ' change is not reapplied.
        If Not mblnProxySet Then
            SetProxy(gudtProxy, mstrINI)
            mblnProxySet = True
        End If
        'set the level property (parent level +1)
        If Not moParent Is Nothing Then
            Me.Level = moParent.Level + 1
        Else
            Me.Level = 0
        End If

        ' The old recordset is closed before it is replaced, so its connection is released.
        If Not rstData Is Nothing Then
            If rstData.State = ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        ' Any error from GetData is shown to the user. Error trapping is then switched off, so the
        ' USER_CANCELLED error raised next reaches the caller instead of being swallowed.
        On Error Resume Next
        rstData = GetData()
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Information,
                    "Internet Communication Error")
            On Error GoTo 0
            GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
        End If
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Clears any filter first so the search covers every row. It leaves the cursor on the matching
    ''' row, or at EOF when no row matches.
    ''' </summary>
    Private Function IBrowsable_SSeek(ID As Integer) As Boolean Implements IBrowsable.SSeek
        'PURPOSE: Without updating currency, find the row in the
        'recordset containing the supplied ID
        'RETURNS: True if row is found, false if not
        rstData.Filter = FilterGroupEnum.adFilterNone
        ' An empty recordset returns False at once, because MoveFirst would fail on it.
        If rstData.BOF And rstData.EOF Then Return False
        rstData.MoveFirst()
        ' Find searches forward from the first row; with ID 42 the criterion reads " ID = 42".
        rstData.Find(" ID = " & ID)
        IBrowsable_SSeek = Not rstData.EOF
    End Function
    Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update
        ' The shared helper receives this instance so it can apply the field values to it.
        msub_IEditable_Update(Fields, Me)
    End Sub

    Private ReadOnly Property IEditable_EditFields As Collection Implements IEditable.EditFields
        Get
            ' The collection is keyed by field name. Every field except linked_sales_page passes
            ' emNone, so the URL is the only field left with the default edit method.
            Dim ac As New Collection

            With ac
                .Add(FieldFactory("id", "Report Pack ID", 3, 100, enumEditMethod.emNone), "id")
                .Add(FieldFactory("name", "Name", 200, 1000, enumEditMethod.emNone), "name")
                .Add(FieldFactory("linked_sales_page", "Pack Preview URL", 200, 255), "linked_sales_page")
                .Add(FieldFactory("locked", "Locked", 3, 100, enumEditMethod.emNone), "locked")
                .Add(FieldFactory("free", "Is Pack Free", 200, 100, enumEditMethod.emNone), "free")
            End With
            Return ac
    End Get
    End Property

    ''' <summary>
    ''' These job members are empty, so running or reversing this node does nothing.
    ''' </summary>
    Private Sub IReversableJob_AutoRun() Implements ISnapDetails.AutoRun
    End Sub
    Private Sub IReversableJob_BeginTrans() Implements IReversableJob.BeginTrans
    End Sub
    Private Sub IReversableJob_RollBackTrans() Implements IReversableJob.RollBackTrans
    End Sub
    Private Sub IReversableJob_Run() Implements IReversableJob.Run
    End Sub

    ''' <summary>
    ''' Late-bound call that passes this node as the sender.
    ''' </summary>
    Private Sub PostMessage(message As String)
        moMessageBoard.PostMessage(message, Me)
    End Sub
    ''' <summary>
    ''' Builds the POST string Cmd, OperatorCode, Password and SysID, with each value scrambled by
    ''' the same key, and adds OEMKey when one is set. Reading Company here may trigger the company
    ''' lookup. The query then goes to the configured page with the trace flag.
    ''' </summary>
    Private Function GetData() As Recordset

        Dim strPostdata As String
        'Build up standard args to pass to asp
        'UPGRADE_WARNING: Couldn't resolve default property of object Scramble(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        strPostdata = "Cmd=" & Scramble("CommList", G_APP_SCRAMBLE_KEY) & "&OperatorCode=" & Scramble(Company, G_APP_SCRAMBLE_KEY) & "&Password=" & Scramble("__", G_APP_SCRAMBLE_KEY) & "&SysID=" & Scramble(GetSystemID(), G_APP_SCRAMBLE_KEY)
        If mstrOEMKey > "" Then
            strPostdata = strPostdata & "&OEMKey=" & Scramble(mstrOEMKey, G_APP_SCRAMBLE_KEY)
        End If

        'Get download packs
        GetData = ASPStub().Query(mstrWebServicePage, strPostdata, "", True, , mblnDebugging)

    End Function


    Private Property ISignalUI_UI() As Object Implements ISignalUI.UI
        Get
            Return moUI
        End Get
        Set(Value As Object)
            ' Copies four late-bound members of the UI object into globals. Under Resume Next, a
            ' member the UI object lacks leaves its global unchanged and the next line still runs.
            moUI = Value
            On Error Resume Next
            glngSolutionIDFromUI = CType(moUI.SystemID, Integer)
            gstrSystemIDFromUI = CType(moUI.SystemCode, String)
            gstrSystemLicensedCompany = CType(moUI.LicensedCompany, String)
            gblnTracingOn = CType(moUI.TracingOn, Boolean)
        End Set
    End Property


    Private Property IMessageBoard_MessageBoard() As Object Implements IMessageBoard.MessageBoard
        Get
            IMessageBoard_MessageBoard = moMessageBoard
        End Get
        Set(ByVal RHS As Object)
            moMessageBoard = RHS
        End Set
    End Property

    Private Property IMessageBoard_MessageBoardType() As PLLIB.eMessageBoardTypes Implements IMessageBoard.MessageBoardType
        Get
            ' Always reports a hierarchical board, and the setter ignores whatever value it is
            ' given.
            IMessageBoard_MessageBoardType = PLLIB.eMessageBoardTypes.MB_Hierarchical
        End Get
        Set(ByVal Value As PLLIB.eMessageBoardTypes)
        End Set
    End Property

    Private ReadOnly Property ISnapChooseIcon_IconIdentifier() As String Implements PLLIB.ISnapChooseIcon.IconIdentifier
        Get
            Return "AAA4_COMMUNITY"
        End Get
    End Property

#Region " ISnapDetails Implementation "


    Private Property ISnapDetails_AutoRunRequested() As Boolean Implements PLLIB.ISnapDetails.AutoRunRequested
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property


    Private ReadOnly Property ISnapDetails_CanClose() As Boolean Implements PLLIB.ISnapDetails.CanClose
        Get
            Return True
        End Get
    End Property


    Private WriteOnly Property ISnapDetails_ConnectionString() As String Implements PLLIB.ISnapDetails.ConnectionString
        Set(ByVal Value As String)
            ' Calls Main to create GData when it does not exist yet, so the connection string
            ' always has a target.
            If GData Is Nothing Then Main()
            GData.ConnectionString = Value
        End Set
    End Property


    Private ReadOnly Property ISnapDetails_Icon() As System.Drawing.Image Implements PLLIB.ISnapDetails.Icon
        Get
            ' Uses the key "COMMUNITY", while SmallIcon uses TypeKEY, so the two icons can differ.
            Return (modIBrowsableExtensions.TryGetIcon("COMMUNITY")).ToBitmap

        End Get
    End Property

    Private WriteOnly Property ISnapDetails_INIFile() As String Implements PLLIB.ISnapDetails.INIFile
        Set(ByVal Value As String)
            ' Stored on the instance for SetProxy and the child node, and also in a global for
            ' module code.
            mstrINI = Value
            gstrINI = Value
        End Set
    End Property

    Private ReadOnly Property ISnapDetails_Title() As String Implements PLLIB.ISnapDetails.Title
        Get
            Return "Community Download Centre"
        End Get
    End Property

#End Region

    Private Property TraceOn() As Boolean Implements PLLIB.ITrace.TraceOn
        Get
            TraceOn = mblnDebugging
        End Get
        Set(ByVal blnNewValue As Boolean)
            ' The value is copied into a new child node only when the child is created.
            mblnDebugging = blnNewValue
        End Set
    End Property


    Private ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            ' This matches TypeName and also serves as the small icon lookup key.
            TypeKEY = "DownloadCentre"
        End Get
    End Property
    Private ReadOnly Property IBrowsable_TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            Return "DownloadCentre"
        End Get
    End Property

    Private ReadOnly Property IDisplay_LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get

        End Get
    End Property


    Private ReadOnly Property IDisplay_Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get
        End Get
    End Property


    Private ReadOnly Property IDisplay_SmallIcon() As Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            Return modIBrowsableExtensions.TryGetIcon(Me.TypeKEY)

        End Get
    End Property


    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            IBrowsable_BOF = rstData.BOF
        End Get
    End Property

    ''' <summary>
    ''' The child is built as PLDownloadReps, but the interface property hands it back as
    ''' IBrowsable.
    ''' </summary>
    Private ReadOnly Property IBrowsable_Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            'PURPOSE: Provides access to the collection logically in the
            'hierarchy beneath this item (if applicable)
            If moChildren Is Nothing Then
                'NOTE: we invoke a recursive call (new instance) for additional child level navigator nodes..
                'Therefore, we instantiate the object as an IBrowsable type only
                moChildren = New PLSERIAL.PLDownloadReps

                ' Repository, bypass flag and page are forwarded together, and only when a
                ' repository is set; otherwise the child keeps its own defaults.
                If mstrUpdateRepository > "" Then
                    With CType(moChildren, PLSERIAL.PLDownloadReps)
                        .UpdateRepository = mstrUpdateRepository
                        .ByPassAuthenticate = mblnByPassAuthenticate
                        .WebServicePage = mstrWebServicePage
                    End With
                End If
                ' Trace and INI settings are applied only if the child implements the matching
                ' interface.
                If TypeOf moChildren Is ITrace Then UpgradeSupport.PLLIBICast_definst.CastXTrace(moChildren).TraceOn = Me.TraceOn
                If TypeOf moChildren Is ISnapDetails Then UpgradeSupport.PLLIBICast_definst.CastXSnapDetails(moChildren).INIFile = mstrINI
            End If
            ' Parent is reassigned on every access, even for an existing child.
            moChildren.Parent = Me

            Return moChildren
        End Get
    End Property

    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            IBrowsable_EOF = rstData.EOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ' Reads the ID column of the current row; the cursor must be on a record.
            IBrowsable_ID = CType(rstData.Fields.Item("ID").Value, Integer)
        End Get
    End Property

    Private Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal lngLevel As Integer)
            mlngExplorerLevel = lngLevel
        End Set
    End Property

    Private ReadOnly Property IBrowsable_Name() As String Implements PLLIB.IBrowsable.Name
        Get
            Return rstData.Fields("Name").Value
        End Get
    End Property
    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            ' True only for an empty recordset, where BOF and EOF hold together.
            IBrowsable_NoData = rstData.EOF And rstData.BOF
        End Get
    End Property
    Private ReadOnly Property IBrowsable_GetProperty(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get
            ' The name is matched case-insensitively, so "clsid" works and returns the assembly
            ' name, a dot and "PLDownloader". Every other name returns Nothing.
            Select Case UCase(Name)
                Case "CLSID"
                    'BUILTIN DUMMY PROPERTY LETS US KNOW WHAT TYPE OF CLASS WE HAVE (late binding use only)
                    'UPGRADE_WARNING: TypeName has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    IBrowsable_GetProperty = My.Application.Info.AssemblyName & "." & TypeName(Me)
            End Select
        End Get
    End Property
    Private Property IBrowsable_Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            'return a reference to the parent
            IBrowsable_Parent = moParent
        End Get
        Set(ByVal RHS As PLLIB.IBrowsable)
            'store a reference to the parent
            moParent = RHS
        End Set
    End Property
    ''' <summary>
    ''' Returns the same recordset object this node uses, so a caller that moves its cursor also
    ''' moves this node's current row.
    ''' </summary>
    Private ReadOnly Property IBrowsable_RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            'PURPOSE: This property sends the raw 'indexing recordset'. It does NOT send any table data.
            'It is possible that some objects may wish to offer table navigation based on the underlying
            'record being indexed.
            IBrowsable_RawData = rstData
        End Get
    End Property


End Class
End Namespace
