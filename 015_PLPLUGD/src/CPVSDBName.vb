' Presents the database names registered on a database server as a node that the host explorer can
' browse, edit and delete, using an ADO recordset with one row per name. Refresh works out the
' node level from the parent and asks for credentials when the server is remote. It then connects
' through PVSServerConn, loads the names sorted by id and disconnects. The navigation and field
' properties all read the current row of that recordset. Delete and Update each open and close
' their own connection around one server call, and two custom methods check the current row's DDF
' or DAT path and show the results in a message box.
Imports ADODB
Imports PLLIB
Imports PLSuperEvents
Imports PSPlug

Public Class CPVSDBName
    Implements PLLIB.IBrowsable, PLLIB.IEditable, PLLIB.IDisplay, PLLIB.ICustomMethods, PLLIB.IDeletable, PLLIB.ISignalUI
    Implements PLLIB.IDeleteOwnMessage

    Private rstData As ADOR.Recordset
    ''' <summary>
    ''' The parent is read back as a CPVSServer by ParentServer, so Refresh and the path checks need
    ''' it to be a server node.
    ''' </summary>
    Private moParent As PLLIB.IBrowsable, moChildren As PLLIB.IBrowsable, mlngExplorerLevel As Integer, mlngSeekPointer As Integer

    ''' <summary>
    ''' A late-bound connection object that the caller must set before Refresh, Delete or Update,
    ''' since all three call Connect and DisConnect on it.
    ''' </summary>
    Public PVSServerConn
    ''' <summary>
    ''' Cached login for a remote server, so the prompt is not shown again on later Refresh calls
    ''' once a connection has succeeded.
    ''' </summary>
    Private mudtCreds As modLogin.udtLoginCreds, mblnCredsSet As Boolean
    Private Sub Class_Terminate()
        ' Errors during teardown are ignored so that releasing the node never raises.
        On Error Resume Next
        If (rstData Is Nothing) = False Then
            If rstData.State = ConnectModeEnum.adModeRead Then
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

    Public ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            If moChildren Is Nothing Then
                moChildren = Nothing
            End If
            Children = moChildren
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get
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

    Public ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            ' Both flags are true together only when the recordset has no rows.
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

    ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    Public ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            TypeKEY = "PVSDBNAme"
        End Get
    End Property

    Public ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            TypeName = "Pervasive Database Name"
        End Get
    End Property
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

    Public Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        ' The explorer depth is one below the parent, or 0 for a node with no parent.
        If moParent Is Nothing = False Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If
        If rstData Is Nothing = False Then
            If rstData.State = ConnectModeEnum.adModeRead Then
                rstData.Close()
            End If
        End If

        With ParentServer
            With PVSServerConn
                ' A blank server name or this machine's own name skips the login, and the
                ' connection uses whatever credentials it already holds.
                If .Server <> "" And .Server <> Me.ParentServer.LocalMachineName Then
                    If mblnCredsSet = False Then
                        mudtCreds = modLogin.Login(frmLogin.eLoginModes.eUserPswd, "Login to " & .Server, "Administrator", "")
                    End If
                    ' A cancelled prompt raises the host's USER_CANCELLED error instead of copying
                    ' credentials into the connection.
                    If mudtCreds.Cancelled Then
                        GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                    Else
                        .User = mudtCreds.User
                        .Password = mudtCreds.Pswd
                    End If
                End If
                .Connect()
                Try
                    ' The flag is set only after Connect returns, so a failed connection prompts
                    ' for credentials again on the next Refresh.
                    mblnCredsSet = True
                    rstData = .GetDBNames()
                    ' Rows are kept in id order; GetExpectedID re-sorts the same recordset by
                    ' name, and a later Refresh puts it back.
                    rstData.Sort = "id"
                Finally
                    ' Disconnects even when GetDBNames throws, so no connection is left open.
                    .DisConnect()
                End Try
            End With
        End With
    End Sub
    Public Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        ' The filter is cleared and the cursor rewound so that Find searches every row, not just
        ' those after the current position.
        rstData.Filter = FilterGroupEnum.adFilterNone
        rstData.MoveFirst()
        rstData.Find(" ID = " & ID)
        ' On a match the cursor stays on the found row. For example, SSeek(99) with no such id
        ' leaves the cursor at EOF and returns False.
        SSeek = Not rstData.EOF
    End Function

    Public ReadOnly Property MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList
        Get
            ' Names here pair by index with MethodDescList and must match the Case labels in
            ' ExecMethod.
            MethodCallList = New Object() {"CheckDDFFilePath", "CheckDATFilePath"}
        End Get
    End Property
    Public ReadOnly Property MethodDescList() As Object Implements PLLIB.ICustomMethods.MethodDescList
        Get
            MethodDescList = New Object() {"Check DDF File Path", "Check DAT File Path"}
        End Get
    End Property

    Public ReadOnly Property MethodIcon(ByVal Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        Get
            ' If no icon exists for the key, the null-conditional passes Nothing to the converter
            ' instead of calling ToBitmap.
            Return CType(AxHostConverter.ImageToPictureDisp(TryGetIcon(Key)?.ToBitmap()), stdole.StdPicture)
        End Get
    End Property

    Public ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get
        End Get
    End Property

    Public ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            Return TryGetIcon(TypeKEY)
        End Get
    End Property

    Public ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get
        End Get
    End Property

    Public Sub ExecMethod(ByVal Name As Object) Implements PLLIB.ICustomMethods.ExecMethod
        Select Case Name
            Case "CheckDDFFilePath"
                CheckDDFFilePath()
            Case "CheckDATFilePath"
                CheckDATFilePath()
            Case Else
                ' Any name not listed in MethodCallList raises a vbObjectError-based error.
                Err.Raise(vbObjectError, "PLSuper.ExecMethod", "Unsupported Custom Method " & Name & ".")
        End Select
    End Sub
    Private ReadOnly Property DDFPAth() As String
        Get
            ' A null DDF column becomes an empty string, which the path check then reports as not
            ' set.
            DDFPAth = MapNull(Me.RawData.Fields("DDF"), "")
        End Get
    End Property
    Private ReadOnly Property DATPath() As String
        Get
            DATPath = MapNull(Me.RawData.Fields("DAT"), "")
        End Get
    End Property
    Public Shadows ReadOnly Property ParentServer() As CPVSServer
        Get
            ParentServer = moParent
        End Get
    End Property

    Public Sub Delete() Implements PLLIB.IDeletable.Delete
        With PVSServerConn
            .Connect()
            Try
                ' Drops the name on the current row, so the caller must position the recordset
                ' first; rstData is not reloaded afterwards.
                .DropDBName(Name)
            Finally
                .DisConnect()
            End Try
        End With
    End Sub
    Public Shadows Function DeleteMsg() As MsgBoxResult Implements IDeleteOwnMessage.DeleteMsg
        DeleteMsg = MsgBox("Deleting this object will delete the Pervasive Database name from the Server." _
                & " Other applications may be using the Database Name. Are you sure you want to delete it?", _
                MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Delete")
    End Function
    Public Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update
        With PVSServerConn
            .Connect()
            Try
                ' The current row's Name identifies the entry, and the form supplies the new name,
                ' DDF and DAT values, so a rename is keyed by the old name.
                .ModifyDataBase(Name, Fields("name").Value, Fields("DDF").Value, Fields("DAT").Value)
                msub_IEditable_Update(Fields, Me, False, True, "", Nothing, True)
            Finally
                .DisConnect()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Keys "name", "DDF" and "DAT" are the ones Update reads. The button fields reuse the custom
    ''' method names from MethodCallList.
    ''' </summary>
    ReadOnly Property EditFields() As Collection Implements PLLIB.IEditable.EditFields
        Get
            EditFields = New Collection
            With EditFields
                .Add(FieldFactory("id", "ID", 200, 100, enumEditMethod.emText), "ID")
                .Add(FieldFactory("name", "Name", 200, 255, enumEditMethod.emText), "name")
                .Add(FieldFactory("DDF", "DDF File Path", 200, 1000, enumEditMethod.emDirPath), "DDF")
                .Add(FieldFactory("CheckDDFFilePath", "Verify DDF File Path", 200, 10, enumEditMethod.emButton), "CheckDDFFilePath")
                .Add(FieldFactory("DAT", "DAT File PAth", 200, 1000, enumEditMethod.emDirPath), "DAT")
                .Add(FieldFactory("CheckDATFilePath", "Verify DAT File Path", 200, 10, enumEditMethod.emButton), "CheckDATFilePath")
            End With
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes a global console object, so setting it on one node changes it for every
    ''' user of that global.
    ''' </summary>
    Property UI() As Object Implements ISignalUI.UI
        Get
            Return gobjUIConsole
        End Get
        Set(ByVal value As Object)
            gobjUIConsole = value
        End Set
    End Property

    Public Function GetExpectedID(ByVal Name As String) As String
        Dim objRS As ADOR.Recordset, lngIndex As Integer
        ' objRS refers to the same recordset as rstData, so the sort and cursor moves below change
        ' this node's current row.
        objRS = rstData
        If Not (objRS.BOF And objRS.EOF) Then objRS.MoveFirst()
        objRS.Sort = "name"
        ' Counts rows that sort before Name, skipping any with id -1; AndAlso stops field reads
        ' once EOF is reached. For example, with names alpha, delta and zeta, Name "beta" stops at
        ' delta and returns "1".
        Do While Not objRS.EOF AndAlso (Name > objRS.Fields("name").Value Or objRS.Fields("id").Value = -1)
            lngIndex += 1
            objRS.MoveNext()
        Loop
        objRS = Nothing
        ' The Integer count is returned as a String.
        GetExpectedID = lngIndex
    End Function

    Public Property UseConsoleMsg() As Boolean Implements IDeleteOwnMessage.UseConsoleMsg
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Sub CheckDATFilePath()
        CheckFilePathAccess(DATPath, "DAT")
    End Sub
    Public Sub CheckDDFFilePath()
        CheckFilePathAccess(DDFPAth, "DDF")
    End Sub

    Public Sub CheckFilePathAccess(ByVal FPath As String, ByVal FileTypes As String)
        Dim sMsg As String, sResult As String, sErr As String, blnProblem As Boolean
        ' A blank path fails this check, but the later checks still run, so every line is always
        ' reported.
        If FPath > "" Then
            sMsg = "Path Set [OK]"
        Else
            sMsg = "Path Set [FAILED]"
            blnProblem = True
        End If
        sResult = sResult & sMsg & vbCrLf & vbCrLf
        FPath = WrapPath(FPath)
        If DoesFileExist(FPath, False) Then
            sMsg = "Path Accessible [OK]"
        Else
            sMsg = "Path Accessible [FAILED] Path not accessible or does not exist."
            blnProblem = True
        End If
        sResult = sResult & sMsg & vbCrLf & vbCrLf
        ' Appends a wildcard, for example "*.DDF", to test whether any file of that type exists
        ' under the path.
        If DoesFileExist(FPath & "*." & FileTypes, False) Then
            sMsg = "*." & FileTypes & " File Existence [OK]"
        Else
            sMsg = "*." & FileTypes & " File Existence [FAILED]"
            blnProblem = True
        End If
        sResult = sResult & sMsg & vbCrLf & vbCrLf
        If CanReadWritePath(FPath, sErr) Then
            sMsg = "Path Read/Write [OK]"
        Else
            sMsg = "Path Read/Write [FAILED] - Error [" & sErr & "]"
            blnProblem = True
        End If
        sResult = sResult & sMsg & vbCrLf & vbCrLf
        ' For a remote server the warning is put ahead of the results, because local paths are
        ' resolved on this machine and not on the server.
        If Not ParentServer.IsLocalEngine Then
            sMsg = "The server being accessed is a remote server. These check results are possibly meaningless unless performed from the server itself." _
                    & " The paths listed must be accessible from the server. e.g. a referencce to C: drive is relative to this local machine and not the server." _
                    & " Use mapped drives or network share names for the paths."
            sResult = sMsg & vbCrLf & vbCrLf & sResult
        End If
        ' A failure in any of the four checks switches the icon from information to exclamation.
        MsgBox(sResult, IIf(blnProblem, vbExclamation, vbInformation), "Check Results")
    End Sub

    Private Function CanReadWritePath(ByVal FPath As String, ByRef ErrBuff As String) As Boolean
        Dim FName As String
        On Error GoTo ErrHandler
        ' A fixed file name inside the checked folder is written and then deleted to prove both
        ' write and delete access.
        FName = FPath & "CanReadWritePathTest.txt"
        SaveStringAsFile("Test Read/Write", FName, False)
        Kill(FName)
        CanReadWritePath = True
        Exit Function
' On failure the error text goes back through ErrBuff for the result line in CheckFilePathAccess.
ErrHandler:
        CanReadWritePath = False
        ErrBuff = Err.Description
        ' Clears the active error so that Resume Next takes effect inside the handler, then
        ' removes any test file left by a partial write.
        On Error GoTo -1
        On Error Resume Next
        If DoesFileExist(FName, False) Then
            Kill(FName)
        End If
    End Function

End Class
