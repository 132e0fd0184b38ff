' Handles role and user maintenance for the main form. It fills the role tree, user list and
' report list while the loading panel is shown, and it creates and deletes roles and users and
' changes user passwords. Records are saved through entity objects, and when gStrTenantCode is
' set, extra SQL links each new role or user to that tenant and removes the link on delete. In
' this file, lstUsers and the lists gArrUserIds and gArrUserAssignIds are added to and removed
' from together at the same index, so one index addresses all three. In DCS start mode a default
' role is ensured at load, and each new or deleted user also gets SAAS customer rows created or
' removed.
Imports IXTABEX.ALGUIFunctions
Imports GARMEFEN
Imports FENVELIN
Imports GARMEFEN.ALRole

Partial Public Class FmMain

    Inherits System.Windows.Forms.Form

#Region "Private Variables"

#End Region

#Region "Support Functions"

    ''' <summary>
    ''' Loads roles, users, reports and security details in that order, showing progress messages on
    ''' the loading panel. Control changes go through SetProperty, so this can run off the UI
    ''' thread. If no roles exist afterwards, the tree gets one placeholder node keyed 0 with the
    ''' CONST_AddRoleContinueMessage text, and the role-dependent controls are disabled until a role
    ''' is added.
    ''' </summary>
    Private Sub RunTimelyTasks() 'This function will execute all tasks that need to occur while the loading screen is up

        ToggleWaitCursor(True)

        Try

            gFmLoadingPanel.ShowMessage(My.Resources.LOADING_ROLES)

            LoadRoleTree()

            gFmLoadingPanel.ShowMessage(My.Resources.LOADING_USERS)

            LoadUserList()

            LoadReportList()

            LoadSecurityMasterDetails()

            ' The default role is created only in DCS start mode and only when GetDefaultDCSRoleID
            ' finds no role named "DCS Users" and returns -1, so repeated starts do not create a
            ' second copy.
            If (IsDCSStartMode()) Then
                If GetDefaultDCSRoleID() = -1 Then '     Create a DEFAULT ROLE for DCS Start mode
                    CreateDCSDefaultRole()
                End If
            End If

        Catch ex As Exception

            ' End stops the whole process right after the error is reported, so the placeholder
            ' and completion steps below never run after a load failure.
            AppErrorHandler(ex.Message)
            End

        End Try

        ' The check runs after loading, so an empty tree means no roles are visible to this
        ' session.
        If treeRoles.Nodes.Count = 0 Then

            SetProperty(treeRoles, PropertyTypes.AddTreeNode, 0, CONST_AddRoleContinueMessage)
            SetProperty(lstUsers, PropertyTypes.Enabled, False)
            SetProperty(lstReports, PropertyTypes.Enabled, False)
            SetProperty(btnManageUsers, PropertyTypes.Enabled, False)
            SetProperty(chkAllUsers, PropertyTypes.Enabled, False)
            SetProperty(chkAllReports, PropertyTypes.Enabled, False)
            SetProperty(btnDeleteRole, PropertyTypes.Enabled, False)

        End If

        ' The flag is set only after every control update above has been made.
        gBlnLoadingThreadComplete = True
        ToggleWaitCursor(False)

    End Sub

    Private Sub ToggleWaitCursor(ByVal value As Boolean)

        If value Then
            SetProperty(Me, PropertyTypes.Cursor, Cursors.WaitCursor)
        Else
            SetProperty(Me, PropertyTypes.Cursor, Cursors.Default)
        End If

    End Sub

    ''' <summary>
    ''' When the caller is on another thread, the method re-invokes itself on the control's thread
    ''' through a SetCallback delegate with the same four arguments, and Invoke waits for it to
    ''' finish. value and value2 depend on the case: for tree nodes value is the key and value2 the
    ''' text, and the other cases use only value. Casts that do not fit the control passed in throw
    ''' inside the Try and are handed to AppErrorHandler instead of reaching the caller.
    ''' </summary>
    Private Sub SetProperty(ByRef controlObject As Control, ByVal propertyName As PropertyTypes, Optional ByVal value As Object = Nothing, Optional ByVal value2 As Object = Nothing)
        Try

            If controlObject.InvokeRequired Then

                Dim d As New SetCallback(AddressOf SetProperty)
                controlObject.Invoke(d, New Object() {controlObject, propertyName, value, value2})

            Else

                Select Case propertyName

                    Case PropertyTypes.Text

                        controlObject.Text = value

                    Case PropertyTypes.AddTreeNode

                        DirectCast(controlObject, TreeView).Nodes.Add(value, value2)

                    Case PropertyTypes.AddTreeNodeAdmin

                        ' The node goes to position 0, is drawn dark red and is tagged "ADMIN".
                        With DirectCast(controlObject, TreeView).Nodes.Insert(0, value, value2)
                            .ForeColor = Color.DarkRed
                            .Tag = "ADMIN"
                        End With

                    Case PropertyTypes.InsertPriorityTreeNode

                        ' Inserting at index 1 places the node right after whatever sits at index
                        ' 0. Nodes.Insert needs at least one node to exist already, or it throws.
                        DirectCast(controlObject, TreeView).Nodes.Insert(1, value, value2)

                    Case PropertyTypes.AddListItem

                        DirectCast(controlObject, CheckedListBox).Items.Add(value)

                    Case PropertyTypes.ClearList

                        DirectCast(controlObject, CheckedListBox).Items.Clear()

                    Case PropertyTypes.Enabled

                        controlObject.Enabled = value

                    Case PropertyTypes.CheckboxTag

                        DirectCast(controlObject, CheckBox).Tag = value

                    Case PropertyTypes.CheckboxChecked

                        DirectCast(controlObject, CheckBox).Checked = value

                    Case PropertyTypes.Visible

                        controlObject.Visible = value

                    Case PropertyTypes.HideForm

                        DirectCast(controlObject, Form).Hide()

                    Case PropertyTypes.MinimizeBox

                        DirectCast(controlObject, Form).MinimizeBox = value

                    Case PropertyTypes.TextboxTag

                        DirectCast(controlObject, TextBox).Tag = value

                    Case PropertyTypes.Cursor

                        ' The Cursor case casts to Form, so only a form may be passed with it.
                        ' ToggleWaitCursor always passes Me.
                        DirectCast(controlObject, Form).Cursor = value

                End Select

            End If

        Catch ex As Exception

            AppErrorHandler(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Asks for a role name, validates it, saves a new clsRole, inserts its node into the tree in
    ''' sorted order, selects it and reloads the report list. It returns the saved name, or "" when
    ''' the name is rejected, nothing is entered, or saving fails.
    ''' </summary>
    Private Function AddRole() As String

        Dim strNewRoleName As String = ""

        Try


            strNewRoleName = ALInputBox(My.Resources.ENTER_ROLE_NAME, "", True, False, False, False)

            ' Rejects hidden system role names, names that IsRaltazaRole flags when IsAllaRixBI is
            ' true, and the placeholder text itself. Each rejection blanks the name so the save
            ' block below is skipped.
            If IsHiddenRole(strNewRoleName) Or (IsAllaRixBI() And IsRaltazaRole(strNewRoleName)) Or strNewRoleName = CONST_AddRoleContinueMessage Then

                MessageBox.Show(My.Resources.INVALID_ROLE_SYSTEM_ROLE, My.Resources.INVALID_ROLE_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Error)
                strNewRoleName = ""

            ElseIf strNewRoleName.Length > 50 Then

                ' The limit is 50 characters: a 50-character name passes this check and a
                ' 51-character one is refused.
                MessageBox.Show(My.Resources.INVALID_ROLE_NAME_TOO_LONG, My.Resources.INVALID_ROLE_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Error)
                strNewRoleName = ""

            ElseIf RoleNameExists(strNewRoleName) Then

                ' RoleNameExists ignores case and surrounding spaces against the tree, and also
                ' checks the database when a tenant code is set.
                MessageBox.Show(My.Resources.INVALID_ROLE_ALREADY_EXISTS, My.Resources.INVALID_ROLE_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Error)
                strNewRoleName = ""

            End If

            Me.Cursor = Cursors.WaitCursor

            ' An empty name skips every write, so a rejected or blank entry leaves the database
            ' and tree unchanged.
            If strNewRoleName <> "" Then

                'CREATE filesys ROLE
                ' Create object
                Dim objRoleInstance As clsRole

                Dim lNewRoleId As Long = -1
                Try

                    objRoleInstance = New clsRole(Main.GetConfigSVDConnectionString)
                    objRoleInstance.Name = strNewRoleName
                    ' Every role created here gets these fixed access settings. The DCS branch
                    ' below then overrides ETL Manager access and sets the DCS flag.
                    objRoleInstance.AccessMode = 2
                    objRoleInstance.ObjectAccessMode = 1
                    objRoleInstance.AdminAccessMode = 2
                    objRoleInstance.AdminObjectAccessMode = 2
                    objRoleInstance.Extra1 = 1 ' 1 = DESKTOP CLIENT, 2 = WEB CLIENT

                    objRoleInstance.OlapManagerAccess = 1
                    objRoleInstance.ETLManagerAccess = 1

                    If IsDCSStartMode() Then ' GRANT FULL ACCESS TO ETL Manager for DCS START ROLES
                        objRoleInstance.ETLManagerAccess = -1
                        objRoleInstance.DCSRole = True

                    Else
                        objRoleInstance.DCSRole = False
                    End If

                    objRoleInstance.UsersCanEdit = False
                    objRoleInstance.Save()
                    ' The ID is captured right after Save because the tenant link below needs it,
                    ' and it stays -1 if anything before this point throws.
                    lNewRoleId = objRoleInstance.ID

                    ' The placeholder node is removed first so it is neither kept beside real
                    ' roles nor compared during the sorted insert.
                    If treeRoles.Nodes.Count = 1 AndAlso treeRoles.Nodes(0).Text = CONST_AddRoleContinueMessage Then

                        treeRoles.Nodes(0).Remove()

                    End If

                    Dim trnRoleNode As TreeNode
                    Dim iStartIndex As Integer = 0
                    Dim iRoleIndex As Integer = -1
                    Dim bInserted As Boolean = False

                    ' When IsAllaRixBI is true, the scan starts at index 2, so the first two nodes
                    ' keep their places and new roles are sorted only among the rest.
                    If IsAllaRixBI() Then
                        iStartIndex = 2
                    End If

                    For i As Integer = iStartIndex To treeRoles.Nodes.Count - 1
                        trnRoleNode = treeRoles.Nodes.Item(i)
                        ' The new node goes just before the first node whose text sorts after the
                        ' new name. Example: with nodes "Alpha" and "Delta" and a new name "Beta",
                        ' comparing with "Alpha" gives 1, comparing with "Delta" gives -1, so
                        ' "Beta" is inserted at index 1.
                        If String.Compare(strNewRoleName, trnRoleNode.Text) = -1 Then
                            treeRoles.Nodes.Insert(i, objRoleInstance.ID, strNewRoleName)
                            iRoleIndex = i
                            bInserted = True
                            Exit For
                        End If
                    Next

                    ' If no later-sorting node was found, the role is appended at the end. In both
                    ' paths the node key is the new role ID.
                    If Not bInserted Then
                        treeRoles.Nodes.Add(objRoleInstance.ID, strNewRoleName)
                        iRoleIndex = treeRoles.Nodes.Count - 1
                    End If

                    treeRoles.SelectedNode = treeRoles.Nodes(iRoleIndex)

                    LoadReportList()
                    LoadReportListState(False, True)

                Catch ex As Exception
                    ' The name is blanked before rethrowing, so the outer Catch reports the error
                    ' and the function returns "".
                    strNewRoleName = ""
                    Throw ex
                Finally

                    ' Destroy object
                    objRoleInstance = Nothing

                End Try

                ' Links the role to the tenant only when the save produced an ID and a tenant code
                ' is set. Single quotes in the code are doubled. The INSERT ... SELECT adds one
                ' row for each tenant with that code, and none if no tenant matches.
                If lNewRoleId <> -1 AndAlso gStrTenantCode <> "" Then
                    Dim objData As CData = New CData(Main.GetConfigSVDConnectionString())
                    Dim strQuery As String

                    strQuery = "INSERT INTO tenant_roles ( tenant_id, role_id ) " _
                    & "SELECT tenant.id, " & lNewRoleId & " FROM tenant " _
                    & "WHERE (((tenant.code)= '" & gStrTenantCode.Replace("'", "''") & "'))"
                    objData.ExecuteScalar(strQuery)
                End If

            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        Finally
            'Reset Interface
            Me.Cursor = Cursors.Default
        End Try

        Return strNewRoleName

    End Function

    ''' <summary>
    ''' First compares the input, trimmed and upper-cased, against every node text in the tree,
    ''' including placeholder or reserved nodes. For example, " sales " matches a node "Sales". With
    ''' a tenant code set, it then counts roles with exactly that name linked to the tenant. That
    ''' database check uses the untrimmed input and whatever case rules the database applies.
    ''' </summary>
    Private Function RoleNameExists(ByVal Input As String) As Boolean

        Dim blnAlreadyExists As Boolean = False

        For Each trnRole As TreeNode In treeRoles.Nodes

            If Trim(trnRole.Text.ToUpper) = Trim(Input.ToUpper) Then
                blnAlreadyExists = True
                Return blnAlreadyExists
            End If

        Next

        If gStrTenantCode <> "" Then
            Dim objData As CData = New CData(Main.GetConfigSVDConnectionString())
            Dim strQuery As String
            Dim lCount As Long

            strQuery = "SELECT COUNT(role.name) FROM role INNER JOIN " _
                & "(tenant INNER JOIN tenant_roles ON tenant.id = tenant_roles.tenant_id) " _
                & "ON role.id = tenant_roles.role_id WHERE tenant.code = '" & gStrTenantCode.Replace("'", "''") & "' AND role.name = '" & Input.Replace("'", "''") & "'"
            lCount = CLng(objData.ExecuteScalar(strQuery))

            If lCount > 0 Then
                blnAlreadyExists = True
                Return blnAlreadyExists
            End If

        End If

        Return blnAlreadyExists

    End Function

    ''' <summary>
    ''' Asks for a user name and then a password, and cancelling the password prompt blanks the
    ''' name. It then saves a clsUser, adds the DCS and tenant extras, and appends the user to the
    ''' three parallel lists. It returns the new name, or "" when nothing was added.
    ''' </summary>
    Private Function AddUser() As String

        Dim bCancelled As Boolean
        Dim strNewUserName As String = ""
        Dim strPassword As String = ""

        Try

            strNewUserName = ALInputBox(My.Resources.ENTER_USERNAME, "", True, False, False, False)

            If strNewUserName <> "" Then

                ' bCancelled is read after this call to tell a cancelled prompt apart from an
                ' empty password, which is still allowed.
                strPassword = ALInputBox(My.Resources.ENTER_USER_PASSWORD, "", True, False, True, bCancelled)

                If bCancelled Then

                    strNewUserName = ""

                End If

            End If

            If strNewUserName <> "" Then
                Dim UserInstance As clsUser

                Try
                    ' Create object
                    UserInstance = New clsUser(Main.GetConfigSVDConnectionString)
                    UserInstance.Name = strNewUserName
                    UserInstance.Password = strPassword
                    UserInstance.TypeId = 1
                    UserInstance.Barred = 0

                    If IsDCSStartMode() Then
                        UserInstance.UserType = 1 '       ASSIGN USER TO BASIC USER TYPE FOR DCS START USERS
                    End If

                    ' Save must come before the SAAS and tenant steps, because both use the ID it
                    ' assigns.
                    UserInstance.Save()

                    If IsDCSStartMode() Then
                        AddSAASUserEntriesForNewAccessor(UserInstance)
                    End If

                    If UserInstance.ID > 0 AndAlso gStrTenantCode <> "" Then
                        Dim objData As CData = New CData(Main.GetConfigSVDConnectionString())
                        Dim strQuery As String

                        strQuery = "INSERT INTO tenant_accesors ( tenant_id, accesor_id ) " _
                        & "SELECT tenant.id, " & UserInstance.ID & " FROM tenant " _
                        & "WHERE (((tenant.code)= '" & gStrTenantCode.Replace("'", "''") & "'))"
                        objData.ExecuteScalar(strQuery)
                    End If

                    ' All three lists get their new entry at the same position. The assignment
                    ' slot starts as "" because the user has no role assignment yet.
                    gArrUserIds.Add(UserInstance.ID)
                    gArrUserAssignIds.Add("")
                    lstUsers.Items.Add(strNewUserName)

                Catch ex As Exception

                    Throw ex

                Finally

                    UserInstance = Nothing

                End Try

            End If

        Catch ex As Exception

            AppErrorHandler(ex.Message)

        End Try

        Return strNewUserName

    End Function


    ''' <summary>
    ''' Builds a new role from GetNewInstance with fixed permission values and the DCS flag. The
    ''' name must stay exactly "DCS Users", because GetDefaultDCSRoleID finds the role only by that
    ''' exact name, and any mismatch would create a new copy at every start.
    ''' </summary>
    Private Sub CreateDCSDefaultRole()
        Dim objDefaultDCSRole As New ALRole(Main.GetConfigSVDConnectionString)
        objDefaultDCSRole = objDefaultDCSRole.GetNewInstance

        objDefaultDCSRole.Name = "DCS Users"
        objDefaultDCSRole.RmngrPermissionMode = 2
        objDefaultDCSRole.RmngrObjectPermissionMode = 1
        objDefaultDCSRole.AdminPermissionMode = 2
        objDefaultDCSRole.AdminObjectPermissionMode = 2
        objDefaultDCSRole.ETLManagerAccess = -1
        objDefaultDCSRole.OlapManagerAccess = 0
        objDefaultDCSRole.DCSRole = True

        objDefaultDCSRole.Save()

    End Sub

    ''' <summary>
    ''' Goes through every role and returns the ID of the first one named exactly "DCS Users", using
    ''' a case-sensitive comparison, or -1 when none exists. Errors are reported and then rethrown,
    ''' so in RunTimelyTasks they are reported a second time before the process ends.
    ''' </summary>
    Private Function GetDefaultDCSRoleID() As Long
        'GET ID OF ROLE WITH NAME = "DCS Users"
        Dim lRoleID As Long

        Dim objRolesList As ALRole = New ALRole(Main.GetConfigSVDConnectionString)

        Dim objRole As ALRole
        Dim bRoleExists As Boolean = False

        Try
            For Each objRole In objRolesList.GetListOf

                If objRole.Name = "DCS Users" Then
                    bRoleExists = True
                    lRoleID = objRole.ID
                    Exit For
                End If

            Next

            If bRoleExists Then
                Return lRoleID
            Else
                Return -1
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
            Throw
        Finally
            objRolesList = Nothing
            objRole = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Creates a customer record named after the user and then a link row joining that customer to
    ''' the user. The customer is saved first because the link needs its ID. The user must already
    ''' be saved for objUser.ID to be set.
    ''' </summary>
    Private Function AddSAASUserEntriesForNewAccessor(ByVal objUser As clsUser) As Boolean
        Dim objCustomer As CSAASCustomer = New CSAASCustomer(Main.GetConfigSVDConnectionString)
        With objCustomer
            .GetNewInstance()
            .FirstName = objUser.Name
            .LastName = ""
            .CustomerCountryId = 1
            .CustomerTypeId = 1
            .CustomerLanguageId = 1
            .Active = True
            .Save()
        End With

        Dim objCustomerAccessor As CSAASCustomerAccessor = New CSAASCustomerAccessor(Main.GetConfigSVDConnectionString)

        objCustomerAccessor.GetNewInstance()
        objCustomerAccessor.FkCustomerId = objCustomer.ID
        objCustomerAccessor.FkAccesorId = objUser.ID
        objCustomerAccessor.BActive = 1
        objCustomerAccessor.Save()
    End Function

    ''' <summary>
    ''' Counts the customers linked to the accessor and does nothing when there are none. Otherwise
    ''' it reads one linked customer ID before deleting the link rows, because once the links are
    ''' gone that lookup would find nothing. All of the accessor's links are deleted, but only the
    ''' customer found by TOP 1 is removed.
    ''' </summary>
    Private Function DeleteSAASUserEntriesForAccessor(ByVal AccessorID As Long) As Boolean
        'GET THE CUSTOMER ID FOR GIVEN ACCESSOR INSTANCE
        Dim objSM As CData = New CData(Main.GetConfigSVDConnectionString)
        Dim strSQL As String
        Dim lCust As Long = CLng(objSM.ExecuteScalar("SELECT COUNT(id) FROM saas_customer WHERE id IN (SELECT fk_customer_id FROM saas_customer_accesor WHERE fk_accesor_id = " & AccessorID & ")"))

        'DELETE THE CUSTOMER FOR THE ACCESSOR
        If lCust > 0 Then
            Dim lCustomerID As Long = CLng(objSM.ExecuteScalar("SELECT TOP 1 fk_customer_id FROM saas_customer_accesor WHERE fk_accesor_id = " & AccessorID & ""))


            strSQL = "DELETE FROM saas_customer_accesor WHERE fk_accesor_id = " & AccessorID & ""
            objSM.ExecTransaction(strSQL)

            strSQL = "DELETE FROM saas_customer WHERE id = " & lCustomerID & ""
            objSM.ExecTransaction(strSQL)
        End If


    End Function

    ''' <summary>
    ''' Unchecks every checked item and leaves unchecked items untouched.
    ''' </summary>
    Private Sub ClearCheckedItems(ByRef Listbox As CheckedListBox)

        For i As Integer = 0 To Listbox.Items.Count - 1
            If Listbox.GetItemChecked(i) Then
                Listbox.SetItemChecked(i, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Maps the selected list index to a user ID through gArrUserIds and pre-fills the prompt with
    ''' the current password. It saves only when the prompt was not cancelled. It returns the user's
    ''' name even after a cancel, and returns "" when nothing is selected or the user is not found.
    ''' </summary>
    Private Function ChangeUserPassword() As String

        Dim objUser As clsUser
        Dim strUserName As String = ""
        Dim bCancelled As Boolean

        Try

            If lstUsers.SelectedIndex >= 0 Then

                'Create object
                Try

                    objUser = New clsUser(Main.GetConfigSVDConnectionString)

                    If objUser.GetByID(gArrUserIds(lstUsers.SelectedIndex)) Then
                        Dim strNewPassword As String = ALInputBox(My.Resources.ENTER_NEW_PASSWORD, objUser.Password, True, False, True, bCancelled)
                        strUserName = objUser.Name
                        If Not bCancelled Then
                            objUser.Password = strNewPassword
                            objUser.Save()
                        End If
                    End If

                Catch ex As Exception
                    Throw ex
                Finally
                    'Destroy object
                    objUser = Nothing
                End Try

            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

        Return strUserName

    End Function

    ''' <summary>
    ''' For a union report, sets each child report in lstReports to the given checked state, finding
    ''' each child's position through gArrReportIds, which is indexed in step with lstReports.
    ''' Children not in that list are skipped, and a report that is not a union report changes
    ''' nothing.
    ''' </summary>
    Private Sub ToggleChildReportsState(ByVal ReportId As String, ByVal value As Boolean)

        Dim objReportManager As CReportManager = New CReportManager(Main.GetConfigSVDConnectionString)
        If objReportManager.IsUnionReport(ReportId) Then
            Dim arrChildren() As Long = objReportManager.GetUnionReportChildrenIDs(ReportId)
            Dim i As Integer

            For i = 0 To arrChildren.Length - 1
                Dim iChildReportId As Integer = arrChildren(i)
                Dim iArrReportsIndexer As Integer = gArrReportIds.IndexOf(CLng(iChildReportId))
                If iArrReportsIndexer >= 0 Then
                    lstReports.SetItemChecked(iArrReportsIndexer, value)
                End If
            Next

        End If
        objReportManager = Nothing
    End Sub

    ''' <summary>
    ''' Needs a selected node, which is read before the Try, and uses the node's Name as the role
    ''' ID. It deletes the role, its tenant link, every role assignment and every object-control
    ''' entry for that role, then removes the node and reloads the reports. On error it reports the
    ''' problem and still returns the role name.
    ''' </summary>
    Private Function DeleteRole() As String

        Me.Cursor = Cursors.WaitCursor
        Dim strRoleName As String = treeRoles.SelectedNode.Text
        Dim strRoleId As String = treeRoles.SelectedNode.Name

        'Create object
        Try

            Dim objRoleInstance As clsRole = New clsRole(Main.GetConfigSVDConnectionString)
            objRoleInstance.GetByID(strRoleId)
            objRoleInstance.DeleteCurrent()

            If gStrTenantCode <> "" Then
                Dim objData As CData = New CData(Main.GetConfigSVDConnectionString())
                Dim strQuery As String

                strQuery = "DELETE FROM tenant_roles WHERE role_id = " & strRoleId & " " _
                & "AND tenant_id IN (SELECT id FROM tenant WHERE code = '" & gStrTenantCode.Replace("'", "''") & "')"
                objData.ExecuteScalar(strQuery)
            End If

            Dim objRoleAssignInstance As clsRoleAssign = New clsRoleAssign(Main.GetConfigSVDConnectionString)
            Dim objFilter As CDataEntityFilter
            objFilter = objRoleAssignInstance.GetNewFilter
            ' Filters on RoleId equal to this role ID, so only this role's assignments are loaded
            ' and deleted.
            objFilter.AddExpression(DirectCast(Nothing, CDEExprJoiner), New CDataEntityProperty("RoleId"),
                                                            New CDEExprOperator(CDEExprOperator.Types.edeoEqual),
                                                            CInt(strRoleId))

            Dim arrGroupAccesorList As ArrayList = objRoleAssignInstance.GetListOf(objFilter)

            For Each GroupAccesor As clsRoleAssign In arrGroupAccesorList
                GroupAccesor.DeleteCurrent()
            Next
            objFilter = Nothing
            arrGroupAccesorList = Nothing

            Dim objFineGrainManagerInstance As clsObjectControlEntity = New clsObjectControlEntity(Main.GetConfigSVDConnectionString)

            objFilter = objFineGrainManagerInstance.GetNewFilter()
            ' The same RoleId filter is applied to the object-control entries.
            objFilter.AddExpression(DirectCast(Nothing, CDEExprJoiner), New CDataEntityProperty("RoleId"),
                                                                New CDEExprOperator(CDEExprOperator.Types.edeoEqual),
                                                                CInt(strRoleId))

            Dim arrFineGrainManagerAssignList As ArrayList = objFineGrainManagerInstance.GetListOf(objFilter)

            For Each FineGrainAssign As clsObjectControlEntity In arrFineGrainManagerAssignList
                FineGrainAssign.DeleteCurrent()
            Next

            objFilter = Nothing
            arrGroupAccesorList = Nothing

            ' The node is removed by key after the database deletes, so the tree loses the role
            ' only if none of those steps threw.
            treeRoles.Nodes.RemoveByKey(strRoleId)
            LoadReportList()
            LoadReportListState(False, True)

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        Finally

        End Try

        Me.Cursor = Cursors.Default

        Return strRoleName

    End Function

    ''' <summary>
    ''' Needs a selected user, which is read before the Try, and uses the same index into lstUsers,
    ''' gArrUserIds and gArrUserAssignIds. It deletes the SAAS entries in DCS mode, then the user,
    ''' the tenant link and the user's role assignments. It then removes the user from all three
    ''' lists and refreshes the select-all checkbox for the selected role.
    ''' </summary>
    Private Function DeleteUser() As String

        Dim i As Integer = lstUsers.SelectedIndex
        Dim strUserName As String = lstUsers.SelectedItem.ToString
        Dim strUserID As String = gArrUserIds(i)

        Dim UserInstance As clsUser

        Try

            'Create object
            UserInstance = New clsUser(Main.GetConfigSVDConnectionString)
            UserInstance.GetByID(strUserID)

            ' The SAAS rows are removed before DeleteCurrent, while the user record still exists.
            If IsDCSStartMode() Then
                DeleteSAASUserEntriesForAccessor(UserInstance.ID)
            End If
            UserInstance.DeleteCurrent()

            If gStrTenantCode <> "" Then
                Dim objData As CData = New CData(Main.GetConfigSVDConnectionString())
                Dim strQuery As String
                strQuery = "DELETE FROM tenant_accesors WHERE accesor_id = " & strUserID & " " _
                & "AND tenant_id IN (SELECT id FROM tenant WHERE code = '" & gStrTenantCode.Replace("'", "''") & "')"
                objData.ExecuteScalar(strQuery)
            End If

            Dim objRoleAssignInstance As clsRoleAssign = New clsRoleAssign(Main.GetConfigSVDConnectionString)
            ' Loads every assignment and keeps only this user's in memory, comparing AccesorId
            ' with the ID string.
            Dim arrGroupAccesorList As ArrayList = objRoleAssignInstance.GetListOf

            For Each GroupAccesor As clsRoleAssign In arrGroupAccesorList
                If GroupAccesor.AccesorId = strUserID Then
                    GroupAccesor.DeleteCurrent()
                End If
            Next
            ' Removing at the same index from all three lists keeps them aligned for later lookups
            ' by lstUsers.SelectedIndex.
            gArrUserIds.RemoveAt(i)
            gArrUserAssignIds.RemoveAt(i)
            lstUsers.Items.RemoveAt(i)

            Dim iCount As Integer = 0

            arrGroupAccesorList = objRoleAssignInstance.GetListOf

            For Each GroupAccesor As clsRoleAssign In arrGroupAccesorList
                ' Counts assignments whose RoleId matches the selected node's key. Example: with 3
                ' users left and 3 assignments for the role, the counts match, so the checkbox is
                ' checked with SELECT_ALL_CHECKBOX_CAPTION1.
                If GroupAccesor.RoleId = treeRoles.SelectedNode.Name Then
                    iCount = iCount + 1
                End If
            Next

            ' lstUsers.Tag holds CONST_AppDriven only while the checkbox is changed here in code,
            ' and is cleared right after.
            lstUsers.Tag = CONST_AppDriven

            chkAllUsers.Checked = IIf(iCount = lstUsers.Items.Count, True, False)
            chkAllUsers.Text = IIf(iCount = lstUsers.Items.Count, My.Resources.SELECT_ALL_CHECKBOX_CAPTION1, My.Resources.SELECT_ALL_CHECKBOX_CAPTION2)

            lstUsers.Tag = ""

            arrGroupAccesorList = Nothing
            objRoleAssignInstance = Nothing

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        Finally
            UserInstance = Nothing

        End Try
        Return strUserName

    End Function

#End Region

End Class
