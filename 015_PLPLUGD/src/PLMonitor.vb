' Supplies the root node of a Request Manager browser tree: a one-row in-memory ADO recordset
' whose only node hands out a PLMonitorGroups object as its child. It also supplies the snap-in
' hooks the host reads for title, icon and start-up checks. Refresh must run before any navigation
' or field read, since those members all go through rstData. Check asks the user for active or
' archive mode and stores the answer in the shared gblnHistoricRqViewMode flag, which Refresh
' reads to label the row. ConnectionString should be set before Check, because Check's licence
' test queries through the shared GData.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Imports PLLIB

Public Class PLMonitor
    Implements IBrowsable, IEditable, IDisplay, ICustomMethods, ISnapDetails, ISignalUI, ISnapOkToGo, ISnapChooseIcon

    ''' <summary>
    ''' Disconnected recordset built by Refresh; it is Nothing until the first Refresh.
    ''' </summary>
    Private rstData As ADOR.Recordset
    Private moParent As IBrowsable
    Private moChildren As IBrowsable
    ''' <summary>
    ''' Tree depth set by Refresh: 0 with no parent, otherwise the parent's level plus one.
    ''' </summary>
    Private mlngExplorerLevel As Integer
    Private mlngSeekPointer As Integer

    ''' <summary>
    ''' Compared case-insensitively in Check to decide whether the COM server licence test runs.
    ''' </summary>
    Private mstrEXE As String
    Public WriteOnly Property EXEName() As String
        Set(ByVal value As String)
            mstrEXE = value
        End Set
    End Property

    ''' <summary>
    ''' Members take implicit values from 0 (eWaiting) to 7 (eShelled), so eDelivered is 6, and any
    ''' member inserted ahead of another renumbers every member after it.
    ''' </summary>
    Public Enum eRequestStatus
        eWaiting
        eRunning
        eCompleteSuccess
        eCompleteFail
        eCancelled
        eTerminated
        eDelivered ' Had to insert this now because the app was already released with States up to Terminated, that's why this went after and not before terminated
        eShelled
    End Enum

    ''' <summary>
    ''' Closes the recordset if it is open and drops it; On Error Resume Next lets teardown continue
    ''' past a failed close.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        If Not rstData Is Nothing Then
            If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If
        rstData = Nothing
    End Sub

#Region " Browsable Interface Implementation "

    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
        Get
            IBrowsable_BOF = rstData.BOF
        End Get
    End Property


    ''' <summary>
    ''' The static oMG belongs to this instance. moChildren is never set in this class, so each read
    ''' creates a new PLMonitorGroups. Only a current row with ID 1 maps to that child. The child is
    ''' then given Me as parent, and its own Refresh uses that parent to compute its Level.
    ''' </summary>
    Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
        Get
            Static oMG As PLMonitorGroups
            Dim oMonitor As IBrowsable

            If moChildren Is Nothing Then oMG = New PLMonitorGroups

            Select Case Me.RawData.Fields("ID").Value

                Case 1
                    oMonitor = oMG
            End Select

            oMonitor.Parent = Me

            IBrowsable_Children = oMonitor
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
        Get : End Get
    End Property


    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            IBrowsable_EOF = rstData.EOF
        End Get
    End Property


    Private ReadOnly Property ID() As Integer Implements IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property


    Private Property Level() As Integer Implements IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property


    Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
        Get
            IBrowsable_Name = rstData.Fields("Name").Value
        End Get
    End Property


    ''' <summary>
    ''' True only for an empty recordset, where ADO reports both BOF and EOF at once.
    ''' </summary>
    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            IBrowsable_NoData = rstData.EOF And rstData.BOF
        End Get
    End Property


    Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            IBrowsable_Parent = moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property


    Private ReadOnly Property RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    Private ReadOnly Property TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            TypeKEY = "PLMonitor"
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
        Get
            IBrowsable_TypeName = "Request Manager"  ' This title appears on the left top corner
        End Get
    End Property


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

    ''' <summary>
    ''' Rebuilds the single row from scratch on every call and closes any earlier recordset first;
    ''' with a parent at level 1, for example, this node becomes level 2.
    ''' </summary>
    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
        If Not moParent Is Nothing Then
            Me.Level = moParent.Level + 1
        Else
            Me.Level = 0
        End If

        If Not rstData Is Nothing Then
            If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If

        ' Fields are declared in lower case, yet reads such as Fields("ID") still resolve, because
        ' ADO matches field names without regard to case.
        rstData = New ADOR.Recordset

        With rstData
            .Fields.Append("id", ADOR.DataTypeEnum.adInteger)
            .Fields.Append("name", ADOR.DataTypeEnum.adVarChar, 100)

            .Open()

            ' The label reads gblnHistoricRqViewMode at refresh time, so after Check stores True
            ' (option 1) the row reads "Request Manager (Archive Mode)"; a later mode change shows
            ' only after the next Refresh.
            .AddNew(New Object() {"id", "name"}, New Object() {1, _
                "Request Manager " & IIf(gblnHistoricRqViewMode, "(Archive Mode)", "(Active Mode)")})


            ' UpdateBatch commits the pending AddNew, and MoveFirst leaves the cursor on the row
            ' so that ID and Name can be read at once.
            .UpdateBatch()
            .MoveFirst()
        End With
    End Sub


    ''' <summary>
    ''' Clears any filter and scans from the first row; Find leaves the cursor at EOF when nothing
    ''' matches, so on this one-row recordset SSeek(1) returns True and SSeek(2) returns False.
    ''' MoveFirst needs a recordset that Refresh has filled.
    ''' </summary>
    Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
        rstData.Filter = ADOR.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()

        rstData.Find(" ID = " & ID)
        IBrowsable_SSeek = Not rstData.EOF
    End Function


    ''' <summary>
    ''' Raises for any name, since this node offers no custom methods; MethodCallList and
    ''' MethodDescList return Nothing to match.
    ''' </summary>
    Private Sub ExecMethod(ByVal Name) Implements ICustomMethods.ExecMethod
        Err.Raise(&H80004000, "PLMonitor.ExecMethod", "Unsupported Custom Method " & Name & ".")
    End Sub


    Private ReadOnly Property ICustomMethods_MethodCallList() As Object Implements ICustomMethods.MethodCallList
        Get
            ICustomMethods_MethodCallList = Nothing
        End Get
    End Property


    Private ReadOnly Property ICustomMethods_MethodDescList() As Object Implements ICustomMethods.MethodDescList
        Get
            ICustomMethods_MethodDescList = Nothing
        End Get
    End Property


    ''' <summary>
    ''' The null-conditional ?. passes Nothing on to the converter when TryGetIcon finds no icon for
    ''' Key, so ToBitmap is never called on Nothing.
    ''' </summary>
    Private ReadOnly Property ICustomMethods_Item(ByVal Key As String) As stdole.StdPicture Implements ICustomMethods.Item
        Get
            ICustomMethods_Item = CType(AxHostConverter.ImageToPictureDisp(TryGetIcon(Key)?.ToBitmap()), stdole.StdPicture)
        End Get
    End Property


    Private ReadOnly Property ICustomMethods_UsesToolbar() As Boolean Implements ICustomMethods.UsesToolbar
        Get
            ICustomMethods_UsesToolbar = False
        End Get
    End Property


    Private ReadOnly Property IDisplay_LargeIcon() As stdole.StdPicture Implements IDisplay.LargeIcon
        Get
        End Get
    End Property


    Private ReadOnly Property IDisplay_Preview() As stdole.StdPicture Implements IDisplay.Preview
        Get
        End Get
    End Property


    Private ReadOnly Property IDisplay_SmallIcon() As System.Drawing.Icon Implements IDisplay.SmallIcon
        Get
            IDisplay_SmallIcon = TryGetIcon(Me.TypeKEY)
        End Get
    End Property


    ''' <summary>
    ''' Hands the edit to the shared msub_IEditable_Update with this object; EditFields below offers
    ''' no fields.
    ''' </summary>
    Private Sub IEditable_Update(ByVal Fields As Microsoft.VisualBasic.Collection) Implements IEditable.Update
        msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)
    End Sub

#Region "ISnapDetails Interface Implementation"

    Private Sub IAutoRun() Implements ISnapDetails.AutoRun
    End Sub

    ''' <summary>
    ''' Fails first if the metabase lacks COM server support, then checks the licence unless EXEName
    ''' matches the exempt value; cancelling the mode dialog raises USER_CANCELLED to the caller.
    ''' </summary>
    Private Sub IOKToGo() Implements ISnapOkToGo.Check
        AssertMetabaseIsCOMServerReady()
        If UCase(mstrEXE) <> "BICEVOLUTION" Then
            AssertHasCOMServerLicense()
        End If

        Dim l_aopt() As Integer = {0, 1}
        Dim l_astrItems() As String = {"Normal Mode - Use to view Active Requests", "Historic Mode - Use to view Archived Requests"}
        Dim l_strTitle As String = "Please Select Operation Mode"

        ' UserSelectOption gives -1 on Cancel, otherwise one of the values in l_aopt.
        Dim lintOption As Integer = UserSelectOption(l_aopt, l_astrItems, l_strTitle, "", "", "OK", "Cancel")
        If lintOption = -1 Then
            GLOB.PLSecurity.Errors("USER_CANCELLED").RaiseMe()
        Else
            ' Under Option Strict Off the Integer converts to Boolean: 0 gives False (active mode)
            ' and 1 gives True (archive mode).
            gblnHistoricRqViewMode = lintOption
        End If
    End Sub

    ''' <summary>
    ''' Only the first value takes effect: once gData exists, later assignments are ignored (gData
    ''' is the module's GData, since VB names ignore case). The SQL Server flag is set when the
    ''' upper-cased string contains the SQLOLEDB provider or the SQL Server ODBC driver text; for
    ''' example, "Provider=sqloledb;..." sets it True.
    ''' </summary>
    Private WriteOnly Property IConnectionString() As String Implements ISnapDetails.ConnectionString
        Set(ByVal Value As String)
            If gData Is Nothing Then
                gData = New CData
                gData.ConnectionString = Value
                If InStr(UCase(Value), "PROVIDER=SQLOLEDB") > 0 Or InStr(UCase(Value), "DRIVER={SQL SERVER}") > 0 Then
                    gblnUsingSQLServerSVD = True
                Else
                    gblnUsingSQLServerSVD = False
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Under On Error Resume Next a missing icon makes ToBitmap fail silently, and the property
    ''' returns Nothing.
    ''' </summary>
    Private ReadOnly Property IIcon() As System.Drawing.Image Implements ISnapDetails.Icon
        Get
            On Error Resume Next
            IIcon = TryGetIcon("PLMonitor").ToBitmap
        End Get
    End Property


    Private WriteOnly Property IINIFile() As String Implements ISnapDetails.INIFile
        Set(ByVal Value As String)

        End Set
    End Property


    Private ReadOnly Property ITitle() As String Implements ISnapDetails.Title
        Get
            ITitle = "Request Manager" ' This title appears on the SnapIn Window Title Bar
        End Get
    End Property


    Private ReadOnly Property ICanClose() As Boolean Implements ISnapDetails.CanClose
        Get
            ICanClose = False
        End Get
    End Property


    Private Property IAutoRunRequested() As Boolean Implements ISnapDetails.AutoRunRequested
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

#End Region

#Region "IEditable"

    Private ReadOnly Property IEditFields() As Collection Implements IEditable.EditFields
        Get
            IEditFields = New Collection
            With IEditFields

            End With
        End Get
    End Property

#End Region

#Region "ISignalUI"


    ''' <summary>
    ''' Shares the process-wide gobjUIConsole, so setting it here also changes what PLMonitorGroups
    ''' returns.
    ''' </summary>
    Private Property ISignalUI_UI() As Object Implements ISignalUI.UI
        Get
            ISignalUI_UI = gobjUIConsole
        End Get
        Set(ByVal Value As Object)
            gobjUIConsole = Value
        End Set
    End Property


#End Region

    Private ReadOnly Property IIconIdentifier() As String Implements ISnapChooseIcon.IconIdentifier
        Get
            IIconIdentifier = "AAA92_REQUESTMNGR"
        End Get
    End Property

#End Region

End Class
