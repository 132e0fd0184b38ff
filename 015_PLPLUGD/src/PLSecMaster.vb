' Presents the security settings held in the master table to a plugin host as a node that can be
' browsed, edited and given an icon. The host sets ConnectionString first, which creates the
' shared GData connection. Refresh then loads the rows through GData, and the browse members read
' the current row of that recordset. EditFields describes three editable columns, and Update
' passes the edited values to a shared update routine. Check runs the metabase and licence
' assertions.
Option Strict Off
Option Explicit On

Imports ADOR
Imports PLLIB

Public Class PLSecMaster
    Implements IBrowsable
    Implements PLLIB.IEditable
    Implements PLLIB.IDisplay
    Implements PLLIB.ICustomMethods
    Implements PLLIB.ISnapDetails
    Implements PLLIB.ISignalUI
    Implements PLLIB.ISnapOkToGo
    Implements PLLIB.ISnapChooseIcon     'DM0879

    'Standard members of the subordinate class (IBrowsable)
    Private rstData As Recordset
    ''' <summary>
    ''' Parent node set by the host; Refresh reads its Level to work out this node's depth.
    ''' </summary>
    Private moParent As IBrowsable
    ''' <summary>
    ''' Child node, built on the first read of Children and cached from then on.
    ''' </summary>
    Private moChildren As IBrowsable
    ''' <summary>
    ''' Depth in the explorer tree: 0 with no parent, otherwise the parent's level plus 1.
    ''' </summary>
    Private mlngExplorerLevel As Integer
    Private mlngSeekPointer As Integer
    Private mstrCultureCode As String

    Public WriteOnly Property Culturecode() As String
        Set(ByVal Value As String)
            mstrCultureCode = Value
            ' The code is stored before TrySetResourceCollection is called with it, so the field
            ' and the loaded resources match.
            TrySetResourceCollection(mstrCultureCode)
        End Set
    End Property

    ''' <summary>
    ''' Closes the recordset only if it is open. On Error Resume Next stops a failing close from
    ''' raising, and the reference is released either way.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        'Close the recordset
        On Error Resume Next
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If
        rstData = Nothing
    End Sub

    Public ReadOnly Property DLLVersion() As String
        Get
            DLLVersion = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Get
    End Property

    Public ReadOnly Property InstallPath() As String
        Get
            InstallPath = WrapPath(My.Application.Info.DirectoryPath)
        End Get
    End Property

    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
        Get
            ' Like the other row members, this reads rstData, so Refresh must have loaded the
            ' recordset first.
            IBrowsable_BOF = rstData.BOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
        Get
            If moChildren Is Nothing Then
                ' A Static local in an instance member is kept per instance, so each PLSecMaster
                ' creates its PLSecurity at most once.
                Static securerInstance As New PLSecurity
                ' Only the row with ID 1 gets the PLSecurity child; the child's Parent is then
                ' pointed at this node.
                If rstData.Fields("ID").Value = 1 Then
                    moChildren = securerInstance
                End If
                moChildren.Parent = Me
            End If

            IBrowsable_Children = moChildren
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
        Get

        End Get
    End Property

    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            IBrowsable_EOF = rstData.EOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_ID() As Integer Implements IBrowsable.ID
        Get
            IBrowsable_ID = rstData.Fields("ID").Value
        End Get
    End Property

    Private Property IBrowsable_Level() As Integer Implements IBrowsable.Level
        Get
            IBrowsable_Level = mlngExplorerLevel
        End Get
        Set(ByVal Level As Integer)
            mlngExplorerLevel = Level
        End Set
    End Property

    Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
        Get
            ' The name column comes from the Refresh query, which adds the constant 'Security
            ' System' to each row.
            IBrowsable_Name = rstData.Fields("Name").Value
        End Get
    End Property

    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            ' True only when both flags are set together, which means the recordset has no rows.
            IBrowsable_NoData = rstData.EOF And rstData.BOF
        End Get
    End Property

    Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            IBrowsable_Parent = moParent
        End Get
        Set(ByVal Parent As IBrowsable)
            moParent = Parent
        End Set
    End Property

    Private ReadOnly Property IBrowsable_RawData() As Recordset Implements IBrowsable.RawData
        Get
            IBrowsable_RawData = rstData
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            ' Also used as the icon key by SmallIcon.
            IBrowsable_TypeKEY = "PLSecMaster"
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
        Get
            IBrowsable_TypeName = "Security Manager"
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

    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh

        If Not moParent Is Nothing Then
            ' A child always sits one level below its parent; for example, a parent at level 1
            ' puts this node at level 2.
            Me.IBrowsable_Level = moParent.Level + 1
        Else
            Me.IBrowsable_Level = 0
        End If

        'Close the recordset
        If Not rstData Is Nothing Then
            ' Closes the previous recordset before it is replaced, so repeated refreshes don't
            ' leave earlier ones open.
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If

        Dim strSQL As String
        strSQL = "SELECT *, 'Security System' AS name FROM master"

        ' GData is created only in the ConnectionString setter, so that property must be set
        ' before Refresh.
        rstData = GData.GetUpdateableRecordset(strSQL, "")

    End Sub

    Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek

        With rstData

            ' Clears any filter and rewinds, so Find searches every row from the start.
            .Filter = FilterGroupEnum.adFilterNone
            .MoveFirst()

            ' Adore - unlike SQL OLEDB and DAO - requires numbers to work nice in seek expressions.
            .Find(" ID = " & ID, , ADODB.SearchDirectionEnum.adSearchForward)

            ' Find leaves the cursor at EOF when nothing matches; SSeek(5) with no row of ID 5
            ' returns False and leaves the cursor at EOF.
            If .EOF Then
                IBrowsable_SSeek = False
            Else
                IBrowsable_SSeek = True
            End If
        End With

    End Function


    Private Sub ICustomMethods_ExecMethod(ByVal Name As Object) Implements ICustomMethods.ExecMethod

        ' Only the "WHAT" case is listed, and it does nothing; any other name raises an error
        ' based on vbObjectError.
        Select Case Name

            'TEMPLATE
            Case "WHAT"

            Case Else
                Err.Raise(vbObjectError, "PLSuper.ExecMethod", "Unsupported Custom Method " & Name & ".")

        End Select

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


    Private ReadOnly Property ICustomMethods_Pictures(ByVal Key As String) As stdole.StdPicture Implements ICustomMethods.Item
        Get
            ' The null-conditional skips ToBitmap when TryGetIcon returns Nothing, so Nothing is
            ' passed to the converter.
            ICustomMethods_Pictures = AxHostConverter.ImageToPictureDisp(TryGetIcon(Key)?.ToBitmap)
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
            Return TryGetIcon(Me.IBrowsable_TypeKEY)
        End Get
    End Property

    Private ReadOnly Property IEditable_EditFields() As Collection Implements IEditable.EditFields
        Get

            Dim colEdtFields As Collection = New Collection

            With colEdtFields
                ' Each field is added under its column name as the collection key.
                .Add(FieldFactory("security_on", "Security Enabled", 3, 1, 4, False, Nothing, Nothing, ""), "security_on")

                .Add(FieldFactory("pswd", "Master Password", 200, 30, 10, False, Nothing, Nothing, ""), "pswd")

                'Default login mode
                .Add(FieldFactory("def_login_mode", "Default Client Login Mode", 3, 1, 9, False, IxmerixWSLoginModeIDs(False), IxmerixWSLoginModeDescs(False), ""), "def_login_mode")


            End With

            Return colEdtFields
        End Get
    End Property

    Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update
        ' Passes this object together with the edited fields to the shared update routine.
        msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)
    End Sub

    Private Property ISignalUI_UI() As Object Implements ISignalUI.UI
        Get
            ' The UI is the global gobjUIConsole, so setting it through any instance replaces it
            ' for all code that uses the global.
            ISignalUI_UI = gobjUIConsole
        End Get
        Set(ByVal Value As Object)
            gobjUIConsole = Value
        End Set
    End Property

    Private ReadOnly Property ISnapChooseIcon_IconIdentifier() As String Implements ISnapChooseIcon.IconIdentifier
        Get
            Return ("AAA3_SECMNGRTOOL")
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



        End Get
    End Property

    Private WriteOnly Property ISnapDetails_ConnectionString() As String Implements ISnapDetails.ConnectionString
        Set(ByVal Value As String)
            ' Only the first connection string takes effect; while GData exists, later values are
            ' ignored.
            If GData Is Nothing Then
                GData = New CData
                GData.ConnectionString = Value

                'Set server flag
                If InStr(UCase(Value), "PROVIDER=SQLOLEDB") > 0 Or InStr(UCase(Value), "DRIVER={SQL SERVER}") > 0 Then
                    gblnUsingSQLServerSVD = True
                Else
                    gblnUsingSQLServerSVD = False
                End If

            End If

        End Set
    End Property

    Private ReadOnly Property ISnapDetails_Icon() As System.Drawing.Image Implements ISnapDetails.Icon
        Get
            ' If TryGetIcon returns Nothing, the ToBitmap error is suppressed and Icon returns
            ' Nothing.
            On Error Resume Next

            ISnapDetails_Icon = TryGetIcon("PLSecMaster").ToBitmap

        End Get
    End Property

    Private WriteOnly Property ISnapDetails_INIFile() As String Implements ISnapDetails.INIFile
        Set(ByVal Value As String)

        End Set
    End Property


    Private ReadOnly Property ISnapDetails_Title() As String Implements ISnapDetails.Title
        Get
            ISnapDetails_Title = "Security Manger"
        End Get
    End Property

    Private Sub ISnapDetails_AutoRun() Implements ISnapDetails.AutoRun

    End Sub

    Private Sub ISnapOkToGo_Check() Implements ISnapOkToGo.Check
        ' The metabase check runs before the licence check. Check returns no result, so these two
        ' calls are all it does.
        AssertMetabaseIsSecurityReady()
        AssertHasSecurityManagerLicense()
    End Sub

End Class
