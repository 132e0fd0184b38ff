' Persists the security administration form's changes to the configuration database: role edit
' flags, user names, role-to-user assignments, per-report access control entries, the master
' security settings, tenant bootstrap records, and the report and user lists. Most methods take
' the role from treeRoles.SelectedNode and index into the form's parallel ArrayLists of IDs, so
' those lists must stay aligned with lstUsers and lstReports before any save runs. Entity classes
' built on the configured connection string do record-level reads and saves, while CData runs
' direct SQL for lookups and inserts. Outcomes go to rtfOutput through the ToOutput overloads, and
' errors to message boxes.
Imports System.Windows.Forms.Application
Imports System.Runtime.InteropServices


Imports FENVELIN
Imports IXTABEX.ALGUIFunctions

Partial Public Class FmMain

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the selected role's UsersCanEdit flag. It does nothing when no role node is selected,
    ''' saves nothing when the role ID is not found, and shows errors in a dialog instead of
    ''' rethrowing them.
    ''' </summary>
    Private Sub SetRoleEditFunction(ByVal switch As Boolean)

        Dim strRoleId As String
        Dim objRole As clsRole

        If IsNothing(treeRoles.SelectedNode) = True Then
            Exit Sub

        End If

        ' The node's Name holds the role ID and its Text holds the display name; every role-scoped
        ' method here relies on that split.
        strRoleId = treeRoles.SelectedNode.Name

        Try
            objRole = New clsRole(Main.GetConfigSVDConnectionString)
            If objRole.GetByID(strRoleId) = True Then
                objRole.UsersCanEdit = switch
                objRole.Save()

            End If

        Catch objE As Exception
            AppErrorHandler(objE.Message)

        Finally
            objRole = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Prompts for a new name for the user selected in lstUsers, saves it and returns the entered
    ''' text. The function's own return variable holds the input, so an empty result means nothing
    ''' was entered and nothing is written.
    ''' </summary>
    Private Function RenameUser() As String
        Dim objUser As clsUser
        Dim strMessage As String
        Dim strDefaultValue As String
        Dim blnCancel As Boolean
        Dim blnTrimEntry As Boolean
        Dim blnAllowEmpty As Boolean
        Dim blnCancelled As Boolean

        strMessage = My.Resources.ENTER_NEW_USERNAME
        strDefaultValue = ""
        blnCancel = True
        blnTrimEntry = False
        blnAllowEmpty = False

        RenameUser = ALInputBox(strMessage, strDefaultValue, blnCancel, blnTrimEntry, blnAllowEmpty, blnCancelled)

        ' An empty entry skips all database work, and the empty string is still returned to the
        ' caller.
        If RenameUser <> "" Then
            Try
                objUser = New clsUser(Main.GetConfigSVDConnectionString)
                ' gArrUserIds is parallel to lstUsers, so the selected list index maps straight to
                ' the user's ID; with no selection, index -1 makes Item throw, and the Catch below
                ' handles it.
                If objUser.GetByID(gArrUserIds.Item(lstUsers.SelectedIndex)) = True Then
                    objUser.Name = RenameUser
                    objUser.Save()


                End If

                ' The list is reloaded even when the user ID was not found.
                LoadUserList()
                LoadUserListState(False, True)

            Catch objE As Exception
                AppErrorHandler(objE.Message)

            Finally
                objUser = Nothing

            End Try

        End If

    End Function
    ''' <summary>
    ''' Adds or removes the assignment that links the selected role to the user at itemIndex. Adding
    ''' saves a new record and stores its ID in gArrUserAssignIds at the same index, and removing
    ''' looks the record up by that stored ID. Exceptions are not caught here and reach the caller.
    ''' </summary>
    Private Sub SaveUserListChange(ByVal itemIndex As Integer, ByVal value As Boolean)

        Dim objRoleAssign As New clsRoleAssign(Main.GetConfigSVDConnectionString)

        If value = True Then
            ' The name is "role - user", cut to 255 characters; for example, role "Sales" and user
            ' "Clerk" give "Sales - Clerk".
            objRoleAssign.Name = Microsoft.VisualBasic.Left(treeRoles.SelectedNode.Text & " - " & lstUsers.Items.Item(itemIndex).ToString, 255)
            objRoleAssign.RoleId = treeRoles.SelectedNode.Name
            objRoleAssign.AccesorId = gArrUserIds.Item(itemIndex)

            objRoleAssign.Save()
            gArrUserAssignIds.Item(itemIndex) = objRoleAssign.ID

        Else
            ' If the stored ID matches no record, nothing is deleted and the stored ID is left
            ' unchanged.
            If objRoleAssign.GetByID(Me.gArrUserAssignIds.Item(itemIndex)) = True Then
                objRoleAssign.DeleteCurrent()

            End If


        End If

        objRoleAssign = Nothing

    End Sub

    ''' <summary>
    ''' Returns the ID of the "Allow Edit" ACE that links the selected role to the edit ACL of the
    ''' report at ReportIndex, creating it only if it is missing. The lookup by AclId and RoleId
    ''' lets repeated calls reuse one record instead of adding duplicates.
    ''' </summary>
    Private Function AddAllowReportEditACE(ReportIndex As Integer) As Long

        Dim objACE As New clsObjectControlEntity(Main.GetConfigSVDConnectionString)
        Dim objFilter As CDataEntityFilter
        Dim arrResults As ArrayList

        objFilter = objACE.GetNewFilter
        ' The first expression has no joiner and the second is joined with And, giving AclId =
        ' edit definition ID AND RoleId = selected role; CInt makes a non-numeric ID throw here.
        objFilter.AddExpression(Nothing, New CDataEntityProperty("AclId"), New CDEExprOperator(CDEExprOperator.Types.eEqual), CInt(gArrReportEditControlDefinitionIds.Item(ReportIndex)))
        objFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAnd), New CDataEntityProperty("RoleId"), New CDEExprOperator(CDEExprOperator.Types.eEqual), CInt(treeRoles.SelectedNode.Name))
        arrResults = objACE.GetListOf(objFilter)

        If arrResults.Count > 0 Then
            If arrResults.Count = 1 Then
                ' A found ACE is returned as is, without being saved again.
                objACE = arrResults.Item(0)

            Else
                ' More than one matching ACE is treated as an error and reaches the caller.
                Throw New Exception("Too many Edit ACE results returned.")

            End If

        Else
            'Add the Edit function
            objACE.AclId = gArrReportEditControlDefinitionIds.Item(ReportIndex)
            objACE.RoleId = treeRoles.SelectedNode.Name
            ' For example, role "Sales" with ACL 42 gives "Sales - Report - ACL42 - Allow Edit".
            objACE.Name = treeRoles.SelectedNode.Text & " - Report - ACL" & objACE.AclId & " - Allow Edit"

            objACE.Save()

        End If

        AddAllowReportEditACE = objACE.ID
        objACE = Nothing

    End Function

    ''' <summary>
    ''' Uses the same find-or-create steps as AddAllowReportEditACE, but on the edit-template ACL
    ''' list and with an "Allow Edit Template" name; SaveReportListChange calls the two together, so
    ''' a report granted edit rights gets both ACEs.
    ''' </summary>
    Private Function AddAllowReportEditTemplateACE(ReportIndex As Integer) As Long

        Dim objACE As New clsObjectControlEntity(Main.GetConfigSVDConnectionString)
        Dim objFilter As CDataEntityFilter
        Dim arrResults As ArrayList

        objFilter = objACE.GetNewFilter
        objFilter.AddExpression(Nothing, New CDataEntityProperty("AclId"), New CDEExprOperator(CDEExprOperator.Types.eEqual), CInt(gArrReportEditTemplateControlDefinitionIds.Item(ReportIndex)))
        objFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAnd), New CDataEntityProperty("RoleId"), New CDEExprOperator(CDEExprOperator.Types.eEqual), CInt(treeRoles.SelectedNode.Name))
        arrResults = objACE.GetListOf(objFilter)

        If arrResults.Count > 0 Then
            If arrResults.Count = 1 Then
                objACE = arrResults.Item(0)

            Else
                Throw New Exception("Too many Edit Template ACE results returned.")

            End If

        Else
            'Add the Edit Template function
            objACE.AclId = gArrReportEditTemplateControlDefinitionIds.Item(ReportIndex)
            objACE.RoleId = treeRoles.SelectedNode.Name
            objACE.Name = treeRoles.SelectedNode.Text & " - Report - ACL" & objACE.AclId & " - Allow Edit Template"

            objACE.Save()

        End If

        AddAllowReportEditTemplateACE = objACE.ID
        objACE = Nothing

    End Function

    ''' <summary>
    ''' Grants or revokes the selected role's access to the report at itemIndex and keeps the
    ''' parallel entity-ID lists in step with the database. Granting creates a Use ACE, the Edit and
    ''' Edit Template ACEs when chkAllowEdit is checked, and a Container ACE; revoking deletes the
    ''' same set. Both paths end by passing the same state to the report's child reports.
    ''' </summary>
    Private Sub SaveReportListChange(ByVal itemIndex As Integer, ByVal value As Boolean)

        Dim objACE As New clsObjectControlEntity(Main.GetConfigSVDConnectionString)

        If value = True Then
            'Add the Use function
            objACE.AclId = gArrReportUseControlDefinitionIds.Item(itemIndex)
            objACE.RoleId = treeRoles.SelectedNode.Name
            objACE.Name = treeRoles.SelectedNode.Text & " - Report - ACL" & objACE.AclId & " - Allow Use"
            objACE.Save()

            ' The Use ACE's ID is kept at itemIndex so the revoke branch can find it with GetByID.
            gArrReportUseControlEntityIds.Item(itemIndex) = objACE.ID

            'Add the Edit function
            If chkAllowEdit.Checked = True Then
                gArrReportEditControlEntityIds.Item(itemIndex) = AddAllowReportEditACE(itemIndex)
                gArrReportEditTemplateControlEntityIds.Item(itemIndex) = AddAllowReportEditTemplateACE(itemIndex)

            End If

            ' A new entity is created so the Container ACE is saved as its own record and not as
            ' changes to the Use record that objACE now holds.
            objACE = New clsObjectControlEntity(Main.GetConfigSVDConnectionString)

            'Add the Container function
            objACE.AclId = gArrReportContainerControlDefinitionIds.Item(itemIndex)
            objACE.RoleId = treeRoles.SelectedNode.Name
            objACE.Name = treeRoles.SelectedNode.Text & " - Container - ACL" & objACE.AclId & " - Allow Use in Report"
            objACE.Save()

            ' For containers the list keeps the container ACL definition ID rather than an ACE ID,
            ' and the revoke branch uses that value as Acl_Id in its lookup query.
            gArrReportContainerControlEntityIds.Item(itemIndex) = gArrReportContainerControlDefinitionIds.Item(itemIndex)

        Else
            Dim objSQL As CData
            Dim strSQL As String
            Dim drD As IDataReader
            Dim strID As String

            objSQL = New CData(Main.GetConfigSVDConnectionString)

            ' The Container ACE is found by role and ACL through SQL because its own ID is not
            ' kept; role 7 and container ACL 15 give "... WHERE Role_Id = 7 AND Acl_Id = 15".
            strSQL = "SELECT id from ace WHERE Role_Id = " & treeRoles.SelectedNode.Name & " AND Acl_Id = " & Me.gArrReportContainerControlEntityIds(itemIndex)

            drD = objSQL.GetDataReader(strSQL)

            strID = ""

            ' When no row matches, reading the value throws, a message box shows the error and
            ' strID stays empty.
            Try
                drD.Read()
                strID = drD.GetValue(0)
            Catch e As Exception
                MsgBox("SQL Load Internal: " & e.Message)
            End Try

            drD.Close()
            drD = Nothing

            If objACE.GetByID(Me.gArrReportUseControlEntityIds(itemIndex)) = True Then
                objACE.DeleteCurrent()
                ' An empty string marks the slot as holding no ACE.
                gArrReportUseControlEntityIds.Item(itemIndex) = ""

            End If

            'Remove the Edit ACE
            If chkAllowEdit.Checked = True Then
                ' The Edit ACEs are removed only when chkAllowEdit is checked at revoke time,
                ' whatever its state was when access was granted.
                If objACE.GetByID(Me.gArrReportEditControlEntityIds(itemIndex)) = True Then
                    objACE.DeleteCurrent()
                    gArrReportEditControlEntityIds.Item(itemIndex) = ""

                End If

                'Remove the Edit Template ACE
                If objACE.GetByID(Me.gArrReportEditTemplateControlEntityIds(itemIndex)) = True Then
                    objACE.DeleteCurrent()
                    gArrReportEditTemplateControlEntityIds.Item(itemIndex) = ""

                End If

            End If

            'Remove the Container ACE
            If objACE.GetByID(strID) = True Then
                objACE.DeleteCurrent()
                gArrReportContainerControlEntityIds.Item(itemIndex) = ""

            End If

        End If

        ' This runs for both grant and revoke, using the report ID at the same index.
        ToggleChildReportsState(gArrReportIds.Item(itemIndex), value)

        objACE = Nothing


    End Sub

    ''' <summary>
    ''' Loads the settings from the first clsMaster record into the form's globals and shows them in
    ''' the checkboxes and password controls. With no master record, the globals keep their earlier
    ''' values.
    ''' </summary>
    Private Sub LoadSecurityMasterDetails()

        Dim arrMaster As ArrayList

        arrMaster = New clsMaster(Main.GetConfigSVDConnectionString).GetListOf

        If arrMaster.Count > 0 Then
            gBlnSecurityOn = CType(arrMaster(0), clsMaster).SecurityOn
            gIntSecurityParadigm = CType(arrMaster(0), clsMaster).SecurityParadigm
            gStrPassword = CType(arrMaster(0), clsMaster).Password

        End If

        arrMaster = Nothing

        ' A Nothing password becomes an empty string, so the later comparisons and Text
        ' assignments get a real string.
        If gStrPassword = vbNullString Then
            gStrPassword = String.Empty

        End If

        ' The tags hold CONST_AppDriven only while code changes Checked and are cleared right
        ' after, which marks these changes as program-driven; keep this set, change, clear order.
        SetProperty(chkSecurityOn, PropertyTypes.CheckboxTag, CONST_AppDriven, Nothing)
        SetProperty(chkSecurityParadigm, PropertyTypes.CheckboxTag, CONST_AppDriven, Nothing)

        SetProperty(chkSecurityOn, PropertyTypes.CheckboxChecked, gBlnSecurityOn, Nothing)
        ' The box is checked only when the paradigm equals eWebReportingSecurity; any other value
        ' shows it unchecked.
        SetProperty(chkSecurityParadigm, PropertyTypes.CheckboxChecked, CBool(gIntSecurityParadigm = eSecurityModel.eWebReportingSecurity), Nothing)

        SetProperty(chkSecurityOn, PropertyTypes.CheckboxTag, "", Nothing)
        SetProperty(chkSecurityParadigm, PropertyTypes.CheckboxTag, "", Nothing)

        ' With security off the password controls are disabled; nothing here enables them again
        ' when security is on.
        If gBlnSecurityOn = False Then
            SetProperty(lblPassword, PropertyTypes.Enabled, False, Nothing)
            SetProperty(txtPassword, PropertyTypes.Enabled, False, Nothing)
            SetProperty(btnSetPassword, PropertyTypes.Enabled, False, Nothing)

        End If

        If (IsBICore() Or Main.IsMAS90200()) And gStrPassword = "pswd" And gBlnSecurityOn = False Then
            'Assume that the Master Password hasn't yet been set.
            SetProperty(txtPassword, PropertyTypes.Text, "", Nothing)
            SetProperty(txtPassword, PropertyTypes.TextboxTag, "", Nothing)
        Else
            ' Text and tag both receive the stored password, so the tag keeps the value as it was
            ' loaded.
            SetProperty(txtPassword, PropertyTypes.Text, gStrPassword, Nothing)
            SetProperty(txtPassword, PropertyTypes.TextboxTag, gStrPassword, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Updates the global flag and writes it to master record 1 as 1 or 0. When IsBIC is true the
    ''' flag also sets the paradigm (on gives web reporting security, off gives advanced security),
    ''' and that paradigm is saved too. If record 1 is missing only the globals change, and
    ''' exceptions are rethrown.
    ''' </summary>
    Private Sub SetSecurityOn(ByVal value As Boolean)

        gBlnSecurityOn = value

        If IsBIC() Then

            gIntSecurityParadigm = IIf(value, FmMain.eSecurityModel.eWebReportingSecurity, FmMain.eSecurityModel.eAdvancedSecurity)

        End If

        Dim objMaster As clsMaster

        Try
            objMaster = New clsMaster(Main.GetConfigSVDConnectionString)
            If objMaster.GetByID(1) = True Then
                objMaster.SecurityOn = CType(IIf(gBlnSecurityOn, 1, 0), Integer)
                objMaster.SecurityParadigm = gIntSecurityParadigm

                objMaster.Save()

            End If

        Catch objE As Exception
            Throw objE

        Finally
            objMaster = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Updates the paradigm global and writes only that field to master record 1; a missing record
    ''' leaves only the global changed, and exceptions are rethrown.
    ''' </summary>
    Private Sub SetSecurityParadigm(ByVal value As eSecurityModel)

        gIntSecurityParadigm = value

        Dim objMaster As clsMaster

        Try
            objMaster = New clsMaster(Main.GetConfigSVDConnectionString)
            If objMaster.GetByID(1) = True Then
                objMaster.SecurityParadigm = gIntSecurityParadigm
                objMaster.Save()
            End If

        Catch objE As Exception
            Throw objE

        Finally
            objMaster = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Enables or disables the user list, the report list and the main tab control together.
    ''' </summary>
    Private Sub ToggleTabContainerEnabled(ByVal value As Boolean)
        Me.lstUsers.Enabled = value
        Me.lstReports.Enabled = value
        Me.TabControlMain.Enabled = value

    End Sub

    ''' <summary>
    ''' Appends one unformatted line to the output log.
    ''' </summary>
    Private Sub ToOutput(ByVal Message As String)
        Me.rtfOutput.AppendText(Message & ControlChars.CrLf)
    End Sub

    ''' <summary>
    ''' Writes one sentence to rtfOutput with PrimaryObjectDesc and Role in bold, and writes nothing
    ''' when PrimaryObjectDesc is empty. For example, ("User","Clerk","added to","Sales") gives
    ''' "User Clerk added to Role Sales.", the same call without a role gives "User Clerk added
    ''' to.", and with an empty PrimaryObject it gives "Clerk added to.".
    ''' </summary>
    Private Sub ToOutput(ByVal PrimaryObject As String, ByVal PrimaryObjectDesc As String, ByVal Action As String, Optional ByVal Role As String = "")
        Dim strOutput As String
        Dim intIndex As Integer

        If PrimaryObjectDesc = vbNullString Then ' ignore Security on 0

        ElseIf Role = vbNullString Then
            If PrimaryObject = vbNullString Then
                strOutput = PrimaryObjectDesc & " " & Action & "."
            Else
                strOutput = PrimaryObject & " " & PrimaryObjectDesc & " " & Action & "."
            End If

        Else
            strOutput = PrimaryObject & " " & PrimaryObjectDesc & " " & Action & " Role " & Role & "."

        End If

        If PrimaryObjectDesc <> vbNullString Then

            Me.rtfOutput.AppendText(strOutput)
            ' LastIndexOf searches the whole log; the new sentence is at its end, but if the same
            ' text appears twice in that sentence, the later occurrence is the one made bold.
            intIndex = Me.rtfOutput.Text.LastIndexOf(PrimaryObjectDesc)
            If intIndex <> -1 Then
                Me.rtfOutput.Select(intIndex, PrimaryObjectDesc.Length)
                Me.rtfOutput.SelectionFont = New Font(Me.rtfOutput.Font.FontFamily, Me.rtfOutput.Font.Size, System.Drawing.FontStyle.Bold)
            End If

            If Role <> "" Then
                intIndex = Me.rtfOutput.Text.LastIndexOf(Role)
                If intIndex <> -1 Then
                    Me.rtfOutput.Select(intIndex, Role.Length)
                    Me.rtfOutput.SelectionFont = New Font(Me.rtfOutput.Font.FontFamily, Me.rtfOutput.Font.Size, System.Drawing.FontStyle.Bold)
                End If
            End If
            Me.rtfOutput.AppendText(ControlChars.CrLf)
            rtfOutput.ScrollToCaret()
        End If

    End Sub

    ''' <summary>
    ''' Writes "BoldPart SecondPart." with BoldPart in bold, for example ("Sales","saved") gives
    ''' "Sales saved."; nothing is written when BoldPart is empty.
    ''' </summary>
    Private Sub ToOutput(ByVal BoldPart As String, ByVal SecondPart As String)
        Dim strOutput As String
        Dim intIndex As Integer

        If BoldPart <> vbNullString Then

            strOutput = BoldPart & " " & SecondPart & "."

            Me.rtfOutput.AppendText(strOutput)
            intIndex = Me.rtfOutput.Text.LastIndexOf(BoldPart)
            If intIndex <> -1 Then
                Me.rtfOutput.Select(intIndex, BoldPart.Length)
                Me.rtfOutput.SelectionFont = New Font(Me.rtfOutput.Font.FontFamily, Me.rtfOutput.Font.Size, System.Drawing.FontStyle.Bold)
            End If
            Me.rtfOutput.AppendText(ControlChars.CrLf)
            rtfOutput.ScrollToCaret()
        End If

    End Sub
    ''' <summary>
    ''' Shows Message in an error dialog with the resource header and an OK button; the save
    ''' routines call this instead of rethrowing.
    ''' </summary>
    Private Sub AppErrorHandler(ByVal Message As String)
        MessageBox.Show(Message, My.Resources.GENERAL_ERROR_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub
    ''' <summary>
    ''' ReleaseComObject lowers the wrapper's reference count and FinalReleaseComObject then takes
    ''' it to zero; the caller's variable is cleared through ByRef before a garbage collection is
    ''' forced. A Nothing argument returns at once.
    ''' </summary>
    Public Sub ReleaseCOMObject(ByRef objCOM As Object)
        If objCOM Is Nothing Then Exit Sub

        Marshal.ReleaseComObject(objCOM)
        Marshal.FinalReleaseComObject(objCOM)
        objCOM = Nothing
        GC.Collect()

    End Sub
    ''' <summary>
    ''' Makes sure a tenant row exists for Main.gStrTenantCode, creating it and its default roles if
    ''' not. The code relies on Read finding no row so that GetValue throws
    ''' InvalidOperationException, which is the branch that inserts; any other exception only shows
    ''' a message.
    ''' </summary>
    Private Sub CreateTenantRecordIfNotExists()
        Dim objSQL As FENVELIN.CData
        Dim strSQL As String
        Dim drD As IDataReader
        Dim TenantID As Long

        objSQL = New FENVELIN.CData(Main.GetConfigSVDConnectionString)
        TenantID = -1

        ' Single quotes are doubled so a code such as A'B stays inside the SQL string literal.
        strSQL = "SELECT id FROM tenant WHERE code = '" & Main.gStrTenantCode.Replace("'", "''") & "'"
        drD = objSQL.GetDataReader(strSQL)
        Try
            drD.Read()
            TenantID = drD.GetValue(0)
        Catch ex1 As InvalidOperationException
            drD.Close()
            ' The code is stored as both CODE and NAME, and SQLGetUserList later matches
            ' tenant.name against the same code.
            strSQL = "INSERT INTO tenant (CODE, NAME) VALUES ('" & Main.gStrTenantCode.Replace("'", "''") & "', '" & Main.gStrTenantCode.Replace("'", "''") & "')"
            objSQL.ExecuteScalar(strSQL)
            ' MAX(id) takes the newest matching row; a NULL maps to -1, and
            ' CreateDefaultRoleRecords then inserts the roles without linking them.
            drD = objSQL.GetDataReader("SELECT MAX(id) FROM tenant WHERE code = '" & Main.gStrTenantCode.Replace("'", "''") & "'")
            Do While drD.Read
                TenantID = MapNull(drD.GetValue(0), -1)
            Loop
            drD.Close()
            Call CreateDefaultRoleRecords(objSQL, TenantID)

        Catch ex2 As Exception
            MsgBox(ex2.Message)
        Finally
            ' drD refers to whichever reader was opened last, and it is closed here if still open.
            If Not drD.IsClosed Then drD.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Inserts the Administrators and Users roles and, when TenantID is not -1, links each one to
    ''' the tenant in tenant_roles. Each role's ID is read back as MAX(id) for its name, so the
    ''' newest role with that name is the one linked.
    ''' </summary>
    Private Sub CreateDefaultRoleRecords(ByRef objSQL As CData, ByVal TenantID As Long)
        Dim strSQL As String
        Dim RoleID As Long

        'create the standard roles
        strSQL = "INSERT INTO role (name,access_mode,object_access_mode,admint_access_mode,admint_object_access_mode,extra_1, extra_2, extra_3 ) " &
            "VALUES ('Administrators',2,2,2,2,0,1,1)  "
        objSQL.ExecTransaction(strSQL)
        If TenantID <> -1 Then   'add the role to the tenant
            Dim drT As IDataReader
            drT = objSQL.GetDataReader("SELECT MAX(id) FROM role WHERE name = 'Administrators'")
            Do While drT.Read
                RoleID = MapNull(drT.GetValue(0), -1)
            Loop
            drT.Close()
            ' A NULL MAX(id) maps to -1, and then no link row is written.
            If RoleID <> -1 Then
                strSQL = "INSERT INTO tenant_roles (tenant_id,role_id) VALUES (" & CStr(TenantID) & "," & CStr(RoleID) & ")"
                objSQL.ExecTransaction(strSQL)
            End If
        End If

        strSQL = "INSERT INTO role (name,access_mode,object_access_mode,admint_access_mode,admint_object_access_mode,extra_1, extra_2, extra_3 ) " &
            "VALUES ('Users',2,1,2,2,0,1,1)  "
        objSQL.ExecTransaction(strSQL)
        If TenantID <> -1 Then   'add the role to the tenant
            Dim drT As IDataReader
            drT = objSQL.GetDataReader("SELECT MAX(id) FROM role WHERE name = 'Users'")
            Do While drT.Read
                RoleID = MapNull(drT.GetValue(0), -1)
            Loop
            drT.Close()
            If RoleID <> -1 Then
                strSQL = "INSERT INTO tenant_roles (tenant_id,role_id) VALUES (" & CStr(TenantID) & "," & CStr(RoleID) & ")"
                objSQL.ExecTransaction(strSQL)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns MapTo when Value is DBNull and Value unchanged otherwise; MapNull(DBNull.Value, -1)
    ''' gives -1.
    ''' </summary>
    Private Function MapNull(ByVal Value As Object, ByVal MapTo As Object) As Object

        If IsDBNull(Value) = True Then
            MapNull = MapTo

        Else
            MapNull = Value

        End If

    End Function

    ''' <summary>
    ''' Returns three parallel lists in the order report IDs, entity IDs, names, even though names
    ''' are read from column 1. Without a tenant code all reports with type 1 or 9 entities are
    ''' listed; with one, only reports whose vw_tenant_report_acc row matches the tenant or that
    ''' have no row there.
    ''' </summary>
    Private Function SQLGetReportList() As ArrayList()
        Dim objSQL As FENVELIN.CData
        Dim strSQL As String
        Dim drD As IDataReader

        objSQL = New FENVELIN.CData(Main.GetConfigSVDConnectionString)

        ' Type 9 rows carry 0 as their entity ID, and UNION merges duplicate rows.
        If Main.gStrTenantCode = "" Then   ' combine report with reportentity and show those with report_entity_type_id = 1 (ReportDesign)
            strSQL = "SELECT report.id, report.name, report_entity.entity_id " &
                "FROM report INNER JOIN report_entity ON report.id = report_entity.report_id WHERE (((report_entity.report_entity_type_id)=1)) " &
                "UNION SELECT distinct report.id, report.name, 0 " &
                "FROM report INNER JOIN report_entity ON report.id = report_entity.report_id WHERE (((report_entity.report_entity_type_id)=9))"

        Else
            ' we need to filter the list the tenant can use in order for this to work properly
            ' use the vw_tenant_report_acc view and am explicitly carrying the tenant_id through to this level 
            Dim objSQLt As New CData(Main.GetConfigSVDConnectionString)
            Dim strSQLt As String
            Dim TenantID As Long = -1

            strSQLt = "SELECT id FROM tenant WHERE code = '" & Main.gStrTenantCode.Replace("'", "''") & "'"
            Dim drDt As IDataReader = objSQLt.GetDataReader(strSQLt)
            ' If the tenant is not found the error is shown and TenantID stays -1, so only reports
            ' with no tenant entry pass the filter.
            Try
                drDt.Read()
                TenantID = drDt.GetValue(0)
            Catch ex1 As Exception
                MsgBox(ex1.Message)
            End Try
            drDt.Close()
            ' Only this query is sorted, by the report column in gStrReportSortField and in the
            ' direction set by gBlnReportSortDesc; the untenanted query leaves order to the
            ' database.
            strSQL = "SELECT DISTINCT report.id, report.name, report_entity.entity_id " &
                "FROM ((report INNER JOIN report_entity ON report.id = report_entity.report_id) LEFT JOIN vw_tenant_report_acc ON report.id = vw_tenant_report_acc.object_id) WHERE  (((report_entity.report_entity_type_id)=1)) " &
                "AND ((vw_tenant_report_acc.tenant_id = " & TenantID & ") OR (vw_tenant_report_acc.tenant_id IS NULL)) " &
                "UNION SELECT DISTINCT report.id, report.name, 0 " &
                "FROM ((report INNER JOIN report_entity ON report.id = report_entity.report_id) LEFT JOIN vw_tenant_report_acc ON report.id = vw_tenant_report_acc.object_id) WHERE  (((report_entity.report_entity_type_id)=9)) " &
                "AND ((vw_tenant_report_acc.tenant_id = " & TenantID & ") OR (vw_tenant_report_acc.tenant_id IS NULL))" &
            "ORDER BY report." & gStrReportSortField & " " & IIf(gBlnReportSortDesc = True, "DESC", "ASC")

        End If

        drD = objSQL.GetDataReader(strSQL)

        Dim rList As New ArrayList
        Dim reList As New ArrayList
        Dim rnList As New ArrayList

        Do While drD.Read()

            ' Every value, IDs included, is stored as a string.
            rList.Add(CStr(drD.GetValue(0)))
            rnList.Add(CStr(drD.GetValue(1)))
            reList.Add(CStr(drD.GetValue(2)))
        Loop
        drD.Close()

        Return {rList, reList, rnList}

    End Function
    ''' <summary>
    ''' Returns four parallel lists (IDs as Long, names, extra_1 as Long with NULL as 0, type IDs)
    ''' of accessors linked to the tenant whose name equals gStrTenantCode, ordered by name. When
    ''' IsAllaRixBI is true, a user named exactly "ADMIN" is inserted at index 0 of each list; all
    ''' four inserts must stay paired to keep indexes aligned.
    ''' </summary>
    Private Function SQLGetUserList() As ArrayList()

        Dim objSQL = New FENVELIN.CData(Main.GetConfigSVDConnectionString)

        Dim sql = "SELECT accesor.id, accesor.name, accesor.extra_1, accesor.type_id " &
            "FROM (accesor INNER JOIN tenant_accesors ON accesor.id = tenant_accesors.accesor_id) " &
            "INNER JOIN tenant ON tenant_accesors.tenant_id = tenant.id " &
            "WHERE (((tenant.name)='" & Main.gStrTenantCode.Replace("'", "''") & "')) " &
            "ORDER BY accesor.name"

        Dim drD As IDataReader = objSQL.GetDataReader(sql)

        Dim arrUsersIDs As New ArrayList
        Dim arrUsersNames As New ArrayList
        Dim arrUsersDomain As New ArrayList
        Dim arrUsersTypeIDs As New ArrayList

        Do While drD.Read()
            Dim userid = drD.GetValue(0)
            Dim userName = drD.GetValue(1)
            Dim domain = drD.GetValue(2)
            Dim accessortype As Integer = CType(drD.GetValue(3), Integer)

            ' The explicit initializer resets this to 0 on each row, so a NULL extra_1 never keeps
            ' the previous row's value.
            Dim convDomain As Long = 0

            'for a BI86 system only, do we sort the admin to the top
            If IsAllaRixBI() And CStr(userName) = "ADMIN" Then
                arrUsersIDs.Insert(0, CLng(userid))
                arrUsersNames.Insert(0, CStr(userName))
                If IsDBNull(domain) = False Then
                    convDomain = domain
                End If
                arrUsersDomain.Insert(0, convDomain)
                arrUsersTypeIDs.Insert(0, accessortype)

            Else
                arrUsersIDs.Add(CLng(userid))
                arrUsersNames.Add(CStr(userName))
                If IsDBNull(domain) = False Then
                    convDomain = domain
                End If
                arrUsersDomain.Add(convDomain)
                arrUsersTypeIDs.Add(accessortype)
            End If
        Loop
        drD.Close()

        Return {arrUsersIDs, arrUsersNames, arrUsersDomain, arrUsersTypeIDs}

    End Function

End Class
