' Presents one Pervasive.SQL server as a browsable, snap-in-capable node whose children are
' database names. ISnapOkToGo.Check asks for ServerName. Refresh then points the late-bound
' PVSServerConn at that server and rebuilds rstData as a single in-memory row, and the navigation
' members read that row. Refresh must run before any navigation, because rstData is Nothing until
' then. Children returns a CPVSDBName that is created once and shares this object's connection.
' UserAdd creates a new database name through that connection and appends a row to the child's
' recordset.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports PLLIB
Public Class CPVSServer
    Implements PLLIB.IBrowsable,
               PLLIB.IEditable,
               PLLIB.IAddChildren,
               PLLIB.IDisplay,
               PLLIB.ICustomMethods,
                PLLIB.IDescribeMyChildren,
                PLLIB.ISnapChooseIcon,
                PLLIB.ISignalUI,
                PLLIB.ISnapDetails,
                PLLIB.ISnapOkToGo

    ''' <summary>
    ''' Set by Check. An empty value, or one equal to LocalMachineName, makes Refresh clear the
    ''' connection's Server so the local engine is used.
    ''' </summary>
    Public ServerName As String
    Public LocalMachineName As String
    ''' <summary>
    ''' Class_Init sets this to True. It decides whether UserAdd returns the child rows as an array
    ''' or only the new ID.
    ''' </summary>
    Public InSnapInMode As Boolean            'If set from a snap-in, behaves differently on the AddChildren method

    ''' <summary>
    ''' ID and Name read from this recordset. It holds exactly one row, with id 1 and the server
    ''' name.
    ''' </summary>
    Private rstData As ADOR.Recordset   'Internal dataset - whatever representation of the data is used in the recordset.
    Private moParent As IBrowsable
    ''' <summary>
    ''' Created lazily by Children. It is cleared when the UI is set to Nothing, so the next access
    ''' builds a fresh child.
    ''' </summary>
    Private moChildren As IBrowsable
    Private mlngExplorerLevel As Integer
    Private mlngSeekPointer As Integer

    ''' <summary>
    ''' Late-bound COM object created in Class_Init. Refresh sets its Server, and Children hands the
    ''' same object to the child.
    ''' </summary>
    Public PVSServerConn As Object

    ''' <summary>
    ''' Returns the flag that Refresh recomputes only when ServerName equals LocalMachineName.
    ''' Before the first such Refresh it reads False.
    ''' </summary>
    Public ReadOnly Property IsLocalEngine()
        Get
            Return mblnLocalEngine
        End Get
    End Property

    Private mblnLocalEngine As Boolean
    ''' <summary>
    ''' The workstation name becomes the default server offered by Check and the value that Refresh
    ''' treats as local.
    ''' </summary>
    Private Sub Class_Init()
        InSnapInMode = True
        PVSServerConn = CreateObject("PLPVSSRV.CPVSServer")
        LocalMachineName = GetWorkstationName()
    End Sub

    Public Sub New()
        Class_Init()
    End Sub

    ''' <summary>
    ''' Errors are suppressed so that cleanup continues past a failed Close. Clearing the global
    ''' flag marks the manager as no longer loaded.
    ''' </summary>
    Private Sub Class_Terminate()
        On Error Resume Next
        If Not (rstData Is Nothing) Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If
        rstData = Nothing

        PVSServerConn = Nothing
        gblnPVSDBMngrAlreadyLoaded = False
    End Sub

    ''' <summary>
    ''' Prompts for a name, a DDF path and a DAT path in that order. Cancelling any prompt returns
    ''' False. On success it creates the name on the server, then appends a row with id, name, DDF
    ''' and DAT to the child recordset. It returns either the flattened child rows (snap-in mode) or
    ''' the new child's ID.
    ''' </summary>
    Private Function IAddChildren_UserAdd() As Object Implements IAddChildren.UserAdd
        Dim Ret, t As Object, lngNewID As Integer

        'Ask the user to enter the new data for the child object ( from snapin SSync )
        '==================================================================
        Dim strResponse, DDFPath0, DataPath As Object
        Dim objDBName As CPVSDBName

        strResponse = modPLGUI.UserSelectMultiple( _
            Nothing _
            , False _
            , modPLGUI.enumSelectMode.SELECT_TEXT _
            , "Enter a name for the " & Me.IDescribeMyChildren_Description _
        )
        '==================================================================

        If IsArray(strResponse) Then
            ' Only the first element of the response array is used, trimmed of spaces.
            strResponse = Trim$(strResponse(LBound(strResponse)))
            DDFPath0 = GetUserSelectPath("Select DDF File Path", 0, , False)
            ' A string compared with "" using > is True for any non-empty path, so an empty result
            ' counts as a cancel.
            If DDFPath0 > "" Then
                DDFPath0 = PathToUNC(DDFPath0)
                DataPath = GetUserSelectPath("Select DAT File Path", 0, , False)
                If DataPath > "" Then
                    DataPath = PathToUNC(DataPath)
                    ' Disconnect sits in Finally, so the connection is closed even when
                    ' CreateDBName throws. The exception still propagates, and no row is added.
                    With PVSServerConn
                        .Connect()
                        Try
                            .CreateDBName(strResponse, DDFPath0, DataPath)
                        Finally
                            .DisConnect()
                        End Try
                    End With
                    ' Each use of IBrowsable_Children runs its getter again. Because moChildren is
                    ' reused, every reference here is the same CPVSDBName.
                    With Me.IBrowsable_Children.RawData
                        objDBName = CType(Me.IBrowsable_Children, CPVSDBName)
                        ' The new id is the row count plus one. With 3 rows the new id is 4.
                        lngNewID = Me.IBrowsable_Children.RawData.RecordCount + 1
                        .AddNew(New Object() {"id", "name", "DDF", "DAT"}, New Object() {lngNewID, strResponse, DDFPath0, DataPath})
                        .UpdateBatch()
                        ' Sorting by id DESC puts the new, highest id first in the GetRows output.
                        ' The sort is restored to id afterwards, so later navigation sees
                        ' ascending order.
                        If InSnapInMode Then
                            Me.IBrowsable_Children.RawData.MoveFirst()
                            Me.IBrowsable_Children.RawData.Sort = "id DESC"
                            Ret = Me.IBrowsable_Children.RawData.GetRows()
                            t = Array2DTo1D(Ret)
                            Me.IBrowsable_Children.RawData.MoveFirst()
                            Me.IBrowsable_Children.RawData.Sort = "id"
                        Else
                            lngNewID = objDBName.GetExpectedID(strResponse) + 1
                            Me.IBrowsable_Children.Refresh()
                            ' Single quotes are doubled for the Find criterion, so O'Neil is
                            ' searched as 'O''Neil'. The ID returned is that of the row found
                            ' after the child refreshes.
                            Me.IBrowsable_Children.RawData.Find(" name = '" & Replace(strResponse, "'", "''") & "'")
                            lngNewID = Me.IBrowsable_Children.ID
                            t = lngNewID

                        End If
                    End With
                    IAddChildren_UserAdd = t
                Else
                    IAddChildren_UserAdd = False
                End If
                objDBName = Nothing
            Else
                IAddChildren_UserAdd = False
            End If
        Else
            IAddChildren_UserAdd = False
        End If
        DDFPath0 = Nothing
    End Function

    Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub

    Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub

    Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub

    ''' <summary>
    ''' Left empty, so the cursor does not move.
    ''' </summary>
    Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
    End Sub

    ''' <summary>
    ''' Sets the tree level to the parent's level plus one, or 0 without a parent. It points the
    ''' connection at ServerName and rebuilds rstData. Any previously open recordset is closed
    ''' first, so repeated calls do not leak open recordsets.
    ''' </summary>
    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
        If Not moParent Is Nothing Then
            mlngExplorerLevel = moParent.Level + 1
        Else
            mlngExplorerLevel = 0
        End If
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If
        ' An empty or local ServerName clears Server. For example, with ServerName "" the
        ' connection gets "".
        If ServerName <> "" And ServerName <> LocalMachineName Then
            PVSServerConn.Server = ServerName
        Else
            PVSServerConn.Server() = ""
        End If
        If ServerName = LocalMachineName Then
            ' An empty array has UBound -1, so the local engine counts as present only when
            ' GetINISection returns at least one entry.
            mblnLocalEngine = UBound(PVSServerConn.GetINISection()) > -1
        End If
        rstData = New ADOR.Recordset 'ADO's recordset
        With rstData
            ' ADO type 3 is adInteger and type 200 is adVarChar, here with a width of 100
            ' characters.
            .Fields.Append("id", 3)    'Long
            .Fields.Append("name", 200, 100) '100 = Col Width

            .Open(CursorType:=CType(-1, ADOR.CursorTypeEnum), LockType:=CType(-1, ADOR.LockTypeEnum))
            ' The one row always has id 1, so SSeek succeeds only for ID 1.
            .AddNew(New Object() {"id", "name"}, New Object() {1, ServerName})
            .UpdateBatch()
            .MoveFirst()

        End With

    End Sub

    ''' <summary>
    ''' Clears any filter and starts from the first row, so the search covers the whole recordset.
    ''' It returns True when Find stops on a row, that is, when EOF is False.
    ''' </summary>
    Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
        Dim strCrit As String

        'Seek a record by exact ID

        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()

        strCrit = " ID = " & ID.ToString
        rstData.Find(strCrit, 0, ADODB.SearchDirectionEnum.adSearchForward)
        IBrowsable_SSeek = rstData.EOF = False

    End Function

    ''' <summary>
    ''' Only CheckLocalEngineVersion is handled, and it shows LocalEngineVersionDetected in a
    ''' message box. Any other name raises vbObjectError.
    ''' </summary>
    Private Sub ICustomMethods_ExecMethod(ByVal Name As Object) Implements ICustomMethods.ExecMethod
        Select Case Name
            Case "CheckLocalEngineVersion"
                MsgBox("Deteced Version of Pervasive Client components : " & LocalEngineVersionDetected, MsgBoxStyle.Information, "Version Information")
            Case Else
                Err.Raise(vbObjectError, "PLSuper.ExecMethod", "Unsupported Custom Method " & Name & ".")
        End Select
    End Sub

    Private Property IBrowsable_Level() As Integer Implements IBrowsable.Level
        Get
            IBrowsable_Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    Private ReadOnly Property IBrowsable_TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            IBrowsable_TypeKEY = "PVSServer"
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
        Get
            IBrowsable_TypeName = "Pervasive.SQL Engine"
        End Get
    End Property

    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
        Get
            IBrowsable_BOF = rstData.BOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            IBrowsable_EOF = rstData.EOF
        End Get
    End Property

    ''' <summary>
    ''' ADO field lookup ignores case, so "ID" reads the "id" column appended in Refresh.
    ''' </summary>
    Private ReadOnly Property IBrowsable_ID() As Integer Implements IBrowsable.ID
        Get
            IBrowsable_ID = rstData.Fields("ID").Value
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
        Get
            IBrowsable_Name = rstData.Fields("Name").Value
        End Get
    End Property

    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            ' True only when the cursor is at both BOF and EOF, which ADO reports for an empty
            ' recordset.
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

    Private ReadOnly Property IBrowsable_RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            IBrowsable_RawData = rstData
        End Get
    End Property

    ''' <summary>
    ''' The child is created once. On every access it is re-parented to this object and given this
    ''' object's PVSServerConn, so it uses the same server that Refresh selected.
    ''' </summary>
    Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
        Get
            If moChildren Is Nothing Then
                moChildren = New CPVSDBName
            End If
            moChildren.Parent = Me
            Dim r As CPVSDBName = CType(moChildren, CPVSDBName)
            r.PVSServerConn = Me.PVSServerConn
            IBrowsable_Children = moChildren
        End Get
    End Property

    ''' <summary>
    ''' Empty, so edits to the Name field are not stored.
    ''' </summary>
    Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update
    End Sub

    ''' <summary>
    ''' The single editable field is labelled Server. Its 200 and 100 match the name column's type
    ''' and width in Refresh.
    ''' </summary>
    Private ReadOnly Property IEditable_EditFields() As Collection Implements IEditable.EditFields
        Get
            Dim clnFields As New Collection
            With clnFields
                .Add(modIBrowsableExtensions.FieldFactory("Name", "Server", 200, 100, 6, False, Nothing, Nothing, ""), "Name")
            End With
            IEditable_EditFields = clnFields
        End Get
    End Property

    ''' <summary>
    ''' Only LocalEngineVersionDetected is recognised. Any other name returns Nothing.
    ''' </summary>
    Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
        Get
            Select Case Name
                Case "LocalEngineVersionDetected"
                    'This allows access to the Local PVS's Engine Version
                    IBrowsable_Item = LocalEngineVersionDetected
            End Select
        End Get
    End Property

    Private Property IDescribeMyChildren_Description() As String Implements IDescribeMyChildren.Description
        Get
            IDescribeMyChildren_Description = "Database Name"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Matches MethodDescList by position: element 0 here pairs with element 0 there.
    ''' </summary>
    Private ReadOnly Property ICustomMethods_MethodCallList() As Object Implements ICustomMethods.MethodCallList
        Get
            ICustomMethods_MethodCallList = New Object() {"CheckLocalEngineVersion"}
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_MethodDescList() As Object Implements ICustomMethods.MethodDescList
        Get
            ICustomMethods_MethodDescList = New Object() {"Check Local Engine Version"}
        End Get
    End Property

    ''' <summary>
    ''' The ?. operator passes Nothing on instead of throwing when no icon exists for Key.
    ''' </summary>
    Private ReadOnly Property ICustomMethods_Item(ByVal Key As String) As stdole.StdPicture Implements ICustomMethods.Item
        Get
            ICustomMethods_Item = AxHostConverter.ImageToPictureDisp(modIBrowsableExtensions.TryGetIcon(Key)?.ToBitmap())
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_UsesToolbar() As Boolean Implements ICustomMethods.UsesToolbar
        Get
            ICustomMethods_UsesToolbar = False
        End Get
    End Property

    ''' <summary>
    ''' The UI is stored in a global, so it is shared by all instances. Setting it to Nothing drops
    ''' the cached child.
    ''' </summary>
    Private Property ISignalUI_UI() As Object Implements ISignalUI.UI
        Set(ByVal Value As Object)
            gobjUIConsole = Value
            If Not Value Is Nothing Then
            Else
                moChildren = Nothing
            End If
        End Set
        Get
            ISignalUI_UI = gobjUIConsole
        End Get
    End Property

    Private ReadOnly Property ISnapChooseIcon_IconIdentifier() As String Implements ISnapChooseIcon.IconIdentifier
        Get
            ISnapChooseIcon_IconIdentifier = "AAA4_PVSDBTOOL"
        End Get
    End Property

    Private Property ISnapDetails_AutoRunRequested() As Boolean Implements ISnapDetails.AutoRunRequested
        Get

        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private ReadOnly Property ISnapDetails_CanClose() As Boolean Implements ISnapDetails.CanClose
        Get
            ISnapDetails_CanClose = True
        End Get
    End Property

    ''' <summary>
    ''' Only the first value takes effect, because GData is global and is created only when it is
    ''' Nothing. UCase makes the provider test case-insensitive: "Provider=SQLOLEDB;…" sets the SQL
    ''' Server flag to True.
    ''' </summary>
    Private WriteOnly Property ISnapDetails_ConnectionString() As String Implements ISnapDetails.ConnectionString
        Set(ByVal Value As String)
            If GData Is Nothing Then
                GData = New CData
                GData.ConnectionString = Value
                If InStr(UCase$(Value), "PROVIDER=SQLOLEDB") > 0 Or InStr(UCase$(Value), "DRIVER={SQL SERVER}") > 0 Then
                    gblnUsingSQLServerSVD = True
                Else
                    gblnUsingSQLServerSVD = False
                End If

            End If
        End Set
    End Property

    Private ReadOnly Property ISnapDetails_Icon() As System.Drawing.Image Implements ISnapDetails.Icon
        Get
            ' If the icon is missing, the error is suppressed and the property returns Nothing.
            On Error Resume Next
            ISnapDetails_Icon = modIBrowsableExtensions.TryGetIcon("PVSCONNMNGR").ToBitmap
        End Get
    End Property

    Private WriteOnly Property ISnapDetails_INIFile() As String Implements ISnapDetails.INIFile
        Set(ByVal Value As String)
        End Set
    End Property

    Private ReadOnly Property ISnapDetails_Title() As String Implements ISnapDetails.Title
        Get
            ISnapDetails_Title = "Database Name Manager for Pervasive.SQL"
        End Get
    End Property

    ''' <summary>
    ''' Reads EngineVersionMajor from the connection. A value of -1 gives "Could not detect.", and
    ''' any error raised while reading or comparing it gives the error text instead.
    ''' </summary>
    Public ReadOnly Property LocalEngineVersionDetected() As String
        Get
            On Error GoTo ErrHandler
            Dim Result As String
            Result = PVSServerConn.EngineVersionMajor
            If Result = -1 Then
                LocalEngineVersionDetected = "Could not detect."
            Else
                LocalEngineVersionDetected = Result
            End If

            Exit Property
ErrHandler:
            LocalEngineVersionDetected = "Error Calling Detection Method"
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
            ' Uses the same identifier that ISnapChooseIcon reports, so the small icon and the
            ' chooser icon agree.
            Return modIBrowsableExtensions.TryGetIcon(ISnapChooseIcon_IconIdentifier)
        End Get
    End Property

    ''' <summary>
    ''' Asks for the server name before the node is used. The prompt is pre-filled with the current
    ''' ServerName, or the local machine name if ServerName is empty. The first returned element
    ''' becomes ServerName. Cancelling raises USER_CANCELLED, which skips setting the loaded flag.
    ''' </summary>
    Private Sub ISnapOkToGo_Check() Implements ISnapOkToGo.Check

        Dim ResultSeq As Object
        Dim sdefValue As String

        If gblnPVSDBMngrAlreadyLoaded Then
        End If

        If ServerName > "" Then
            sdefValue = ServerName
        Else
            sdefValue = LocalMachineName
        End If
        ResultSeq = modPLGUI.UserSelectMultiple( _
           Nothing _
           , False _
           , modPLGUI.enumSelectMode.SELECT_TEXT _
           , "Enter Server Name" _
           , Nothing _
           , Nothing _
           , Nothing _
           , 0 _
           , sdefValue _
           , Nothing _
           , "[Null]" _
           , "" _
           , modPLGUI.LookupButtonMode.eLookupCombo _
           , -1 _
           , -1 _
           , "Name" _
           , False _
           , False _
           , Nothing _
           , Nothing _
           , False _
           , -1 _
           , Nothing _
        )

        '=================================================================================================
        If IsArray(ResultSeq) Then
            ResultSeq = ResultSeq(LBound(ResultSeq))
            ServerName = ResultSeq
        Else
            GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
        End If
        gblnPVSDBMngrAlreadyLoaded = True
        '=================================================================================================

    End Sub

    Private Sub ISnapDetails_AutoRun() Implements ISnapDetails.AutoRun

    End Sub
End Class
