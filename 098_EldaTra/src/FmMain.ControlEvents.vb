' Handles the events of the role-administration form, where a role tree drives checklists of
' users, functions and reports, and each user or report check change is saved at once and echoed
' to the output area. Handlers share a convention: a control's Tag set to CONST_AppDriven marks a
' change made by code, which the matching handler ignores instead of saving it again. The same
' form handles the security switch, the security model, the master password, help and about
' windows, and a text search over the list on the current tab. Startup waits on TimerMain until
' the loading thread sets its flag, then selects the first role, and AfterSelect loads that role's
' lists.
Imports System.Threading
Imports System.IO

Imports ALCORE
Imports IXTABEX.ALGUIFunctions
Imports FENVELIN
Imports ALSSINTEG
Imports GARMEFEN
Imports IXTABEX

Partial Public Class FmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each checked report, the position i in lstReports also indexes the two global id arrays,
    ''' so both arrays must have at least as many entries as the list has items. An empty string in
    ''' a slot means no control entity exists for that report. With AllowEdit the missing entities
    ''' are created and their new ids stored; without it, each stored id is looked up, its record
    ''' deleted and the slot emptied so a later call can create it again. Unchecked reports are left
    ''' untouched in both modes.
    ''' </summary>
    Private Sub UpdateReportACERecords(ByVal AllowEdit As Boolean)
        Dim i As Integer

        For i = 0 To lstReports.Items.Count - 1
            If lstReports.GetItemChecked(i) Then
                If AllowEdit Then
                    ' Only an empty slot gets a new entity, so calling this twice with AllowEdit
                    ' does not add duplicate records for the same report.
                    If gArrReportEditControlEntityIds(i) = "" Then gArrReportEditControlEntityIds(i) = AddAllowReportEditACE(i)
                    If gArrReportEditTemplateControlEntityIds(i) = "" Then gArrReportEditTemplateControlEntityIds(i) = AddAllowReportEditTemplateACE(i)
                Else
                    ' One object serves both lookups; each GetByID loads the record to delete, and
                    ' a slot whose id is not found keeps its value.
                    Dim objControlEntity As New clsObjectControlEntity(Main.GetConfigSVDConnectionString())
                    If objControlEntity.GetByID(gArrReportEditControlEntityIds(i)) Then
                        objControlEntity.DeleteCurrent()
                        gArrReportEditControlEntityIds(i) = ""
                    End If
                    If objControlEntity.GetByID(gArrReportEditTemplateControlEntityIds(i)) Then
                        objControlEntity.DeleteCurrent()
                        gArrReportEditTemplateControlEntityIds(i) = ""
                    End If
                    objControlEntity = Nothing
                End If
            End If
        Next
    End Sub

    Private Sub lblChangePassword_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblChangePassword.LinkClicked
        Dim strNewPassword As String
        ' ChangeUserPassword returns an empty string when no new password was set, and then
        ' nothing is written to the output; otherwise the message includes the new password.
        strNewPassword = ChangeUserPassword()
        If (strNewPassword.Length > 0) Then
            ToOutput(String.Format(My.Resources.USER_PASSWORD_CHANGE_COMPLETE, strNewPassword))
        End If
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the checked state changes, so e.NewValue is the requested state and
    ''' CheckedItems does not yet include this item. When lstUsers.Tag holds CONST_AppDriven the
    ''' change came from code and is neither saved nor reported.
    ''' </summary>
    Private Sub lstUsers_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles lstUsers.ItemCheck
        Try
            If Not (lstUsers.Tag = CONST_AppDriven) Then
                If IsAllaRixBI() AndAlso IsAdminRoleAndUser(e.Index) Then
                    ' Setting NewValue back to CurrentValue cancels the click, so when
                    ' IsAllaRixBI() is True the admin user's membership in the administrators role
                    ' cannot be changed from here.
                    e.NewValue = e.CurrentValue
                    Exit Sub
                End If

                ' CBool maps Unchecked to False and Checked to True; the change is saved before
                ' any message or Select All update, so a failure here skips both and goes to the
                ' Catch.
                SaveUserListChange(e.Index, CBool(e.NewValue))
                Select Case e.NewValue
                    Case CheckState.Checked
                        ToOutput(String.Format(My.Resources.ADD_USER_TO_ROLE_COMPLETE, lstUsers.Items(e.Index).ToString(), treeRoles.SelectedNode.Text))

                        ''''''''''''''''''''''''''''''''''''''''''''
                        ' Update the values for the Select All Users checkbox
                        If chkAllUsers.Tag <> CONST_AppDriven Then
                            ' Marking lstUsers as app-driven while the Select All box is updated
                            ' keeps any item checks raised meanwhile from being saved a second
                            ' time.
                            lstUsers.Tag = CONST_AppDriven
                            ' The + 1 counts the item being checked, which is not yet in
                            ' CheckedItems. For example, with 5 users of which 4 are already
                            ' checked, 4 + 1 = 5 turns Select All on and shows the first caption.
                            chkAllUsers.Checked = IIf(lstUsers.CheckedItems.Count + 1 = lstUsers.Items.Count, True, False)
                            chkAllUsers.Text = IIf(lstUsers.CheckedItems.Count + 1 = lstUsers.Items.Count, My.Resources.SELECT_ALL_CHECKBOX_CAPTION1, My.Resources.SELECT_ALL_CHECKBOX_CAPTION2)
                            lstUsers.Tag = ""
                        End If
                        ''''''''''''''''''''''''''''''''''''''''''''

                    Case CheckState.Unchecked
                        ToOutput(String.Format(My.Resources.REMOVE_USER_FROM_ROLE_COMPLETE, lstUsers.Items(e.Index).ToString(), treeRoles.SelectedNode.Text))

                        ''''''''''''''''''''''''''''''''''''''''''''
                        ' Update the values for the Select All Users checkbox
                        lstUsers.Tag = CONST_AppDriven
                        ' One unchecked user is enough to mean not all are selected, so Select All
                        ' is cleared without counting.
                        chkAllUsers.Checked = False
                        chkAllUsers.Text = "Select All"
                        lstUsers.Tag = ""
                        ''''''''''''''''''''''''''''''''''''''''''''
                End Select
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both comparisons are case-insensitive, so "Administrators" and "ADMIN" also match; index is
    ''' the row being checked in lstUsers.
    ''' </summary>
    Private Function IsAdminRoleAndUser(ByVal index As Object) As Boolean
        Return (LCase(treeRoles.SelectedNode.Text) = "administrators" And LCase(lstUsers.Items(index)) = "admin")
    End Function

    ''' <summary>
    ''' Works like the users handler above but for reports, and shows the wait cursor while the
    ''' change is saved; the Finally block restores the default cursor on every path, including an
    ''' exception.
    ''' </summary>
    Private Sub lstReports_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles lstReports.ItemCheck
        Try
            If Not (lstReports.Tag = CONST_AppDriven) Then
                Cursor = Cursors.WaitCursor

                SaveReportListChange(e.Index, CBool(e.NewValue))

                Select Case e.NewValue
                    Case CheckState.Checked
                        ToOutput(String.Format(My.Resources.ADD_REPORT_TO_ROLE_COMPLETE, lstReports.Items(e.Index).ToString(), treeRoles.SelectedNode.Text))

                        '''''''''''''''''''''''''''''''''''''''''''
                        ' Update the values for the Select All Reports checkbox
                        If chkAllReports.Tag <> CONST_AppDriven Then
                            lstReports.Tag = CONST_AppDriven
                            ' As with users, + 1 stands for the report being checked; with 10
                            ' reports and 9 already checked, 9 + 1 = 10 turns Select All on.
                            chkAllReports.Checked = IIf(lstReports.CheckedItems.Count + 1 = lstReports.Items.Count, True, False)
                            chkAllReports.Text = IIf(lstReports.CheckedItems.Count + 1 = lstReports.Items.Count, My.Resources.SELECT_ALL_CHECKBOX_CAPTION1, My.Resources.SELECT_ALL_CHECKBOX_CAPTION2)
                            lstReports.Tag = ""
                        End If
                        ''''''''''''''''''''''''''''''''''''''''''''

                    Case CheckState.Unchecked
                        ToOutput(String.Format(My.Resources.REMOVE_REPORT_FROM_ROLE_COMPLETE, lstReports.Items(e.Index).ToString(), treeRoles.SelectedNode.Text))

                        ''''''''''''''''''''''''''''''''''''''''''''
                        ' Update the values for the Select All Reports checkbox
                        lstReports.Tag = CONST_AppDriven
                        chkAllReports.Checked = False
                        chkAllReports.Text = My.Resources.SELECT_ALL_CHECKBOX_CAPTION2

                        lstReports.Tag = ""
                        ''''''''''''''''''''''''''''''''''''''''''''
                End Select
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ToolStripMenuItemRoles_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemRoles.Click
        ' Label editing is switched on only for this rename and switched off again when the
        ' edit ends or is refused. Clicking a node therefore never starts an edit.
        treeRoles.LabelEdit = True
        ' BeginEdit raises BeforeLabelEdit, which can refuse the edit before the user types
        ' anything.
        treeRoles.SelectedNode.BeginEdit()
    End Sub

    Private Sub treeRoles_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeRoles.BeforeLabelEdit
        ' The check uses the selected node's current text, before any change; refusing also
        ' switches LabelEdit off so later clicks do not start an edit.
        If IsAllaRixBI() And IsRaltazaRole(treeRoles.SelectedNode.Text) Then
            MessageBox.Show(My.Resources.CANNOT_EDIT_SYS_ROLE, My.Resources.EDIT_ROLE_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.CancelEdit = True ' If it is an Raltaza Role, do not allow editing
            treeRoles.LabelEdit = False
        End If
    End Sub

    Private Sub treeRoles_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles treeRoles.AfterLabelEdit
        Try
            ' The TreeView passes Nothing as the label when the edit ends without a change; in VB,
            ' Nothing compares equal to "", so that case falls to the final Else and the edit is
            ' cancelled.
            If (e.Label <> "") Then
                ' If it is an Raltaza Role, do not allow editing
                If IsAllaRixBI() And IsRaltazaRole(e.Label) Then
                    e.CancelEdit = True
                    treeRoles.LabelEdit = False
                    Exit Sub
                End If

                ' Check for valid name again if the user pressed ENTER to finalise the change
                ' Only non-system roles can be edited

                If e.Label.Length > 50 Then
                    ' Names longer than 50 characters are refused with a message and the old label
                    ' returns; a name of exactly 50 characters is accepted.
                    e.CancelEdit = True
                    treeRoles.LabelEdit = False
                    MessageBox.Show(My.Resources.INVALID_ROLE_NAME_TOO_LONG, My.Resources.EDIT_ROLE_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    If Not IsHiddenRole(e.Label) Then
                        ' The role's database id is kept in the node's Name and parsed with CLng;
                        ' the record is loaded, renamed and saved, and the tree keeps the new
                        ' label because the edit is not cancelled.
                        Dim objRole As New clsRole(Main.GetConfigSVDConnectionString())
                        objRole.GetByID(CLng(e.Node.Name))
                        objRole.Name = e.Label
                        objRole.Save()
                    Else
                        ' A name that IsHiddenRole matches is refused silently, with no message,
                        ' and the old label is restored.
                        e.CancelEdit = True
                    End If
                End If
            Else
                e.CancelEdit = True
            End If
            ' Every path except the Raltaza early exit resets LabelEdit here, and that exit resets
            ' it itself.
            treeRoles.LabelEdit = False
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a role sets the tabs and the delete button for that role and reloads its user,
    ''' function and report lists. The early exit resets the cursor itself because it skips the
    ''' reset at the end.
    ''' </summary>
    Private Sub treeRoles_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeRoles.AfterSelect
        Cursor = Cursors.WaitCursor

        Try

            ' Fixes SCE-2999
            If (treeRoles.Nodes.Count = 1) AndAlso (Not IsNothing(treeRoles.Nodes(0).Text)) AndAlso (treeRoles.Nodes(0).Text = CONST_AddRoleContinueMessage) Then
                ' When the tree holds only the CONST_AddRoleContinueMessage node there is no real
                ' role to load, so the handler stops before touching tabs or lists.
                Cursor = Cursors.Default
                Exit Sub
            End If


            ' Administrators
            If CStr(e.Node.Tag) = "ADMIN" Then
                ' The node Tag "ADMIN" marks the administrators role; the delete button's Tag
                ' records this and the button is disabled, and the reports and functions tabs are
                ' removed for this role.
                btnDeleteRole.Tag = "ADMIN"
                btnDeleteRole.Enabled = False

                ' Remove Report module from Admin role in AccBI module. Refer ticket (SCE-1705)
                TabControlMain.TabPages.Remove(tabReports)
                TabControlMain.TabPages.Remove(tabFunctions)
            Else
                btnDeleteRole.Tag = ""
                btnDeleteRole.Enabled = True

                ' After an ADMIN selection only one tab remains, so a count of 1 means both were
                ' removed; they are added back in reports-then-functions order. Any other count
                ' leaves the tabs as they are.
                If TabControlMain.TabCount = 1 Then
                    TabControlMain.TabPages.Add(tabReports)
                    TabControlMain.TabPages.Add(tabFunctions)
                End If
            End If

            ' User can not delete Raltaza system roles
            If IsAllaRixBI() And IsRaltazaRole(treeRoles.SelectedNode.Text) Then
                ' This runs after the branch above may have enabled the button, so a role that
                ' IsRaltazaRole matches ends with deletion disabled whatever its Tag.
                btnDeleteRole.Enabled = False
            End If

            ' Load Users list state ignoring edit mode
            LoadUserListState(False, True)
            ' Load Functionality list state
            LoadFunctionState(True)
            ' Load Reports list state ignoring edit mode
            LoadReportListState(False, True)

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

        ' Focus returns to the tree even when a list load throws, since the Catch only reports the
        ' error.
        treeRoles.Focus()
        Cursor = Cursors.Default
    End Sub

    Private Sub treeRoles_MouseClick(sender As Object, e As MouseEventArgs) Handles treeRoles.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Get the node that is being clicked
            Dim aNode As TreeNode = treeRoles.GetNodeAt(New System.Drawing.Point(e.X, e.Y))

            ' If node is not selected, it needs to be selected
            If Not IsNothing(aNode) Then
                ' Selecting the clicked node raises AfterSelect, which reloads the lists for that
                ' role and makes actions that use SelectedNode, such as the rename menu item,
                ' apply to it. A click on empty space leaves the selection unchanged.
                treeRoles.SelectedNode = aNode
            End If
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Close()
    End Sub

    Private Sub btnManageUsers_Click(sender As Object, e As EventArgs) Handles btnManageUsers.Click
        panelAdvancedHider.Visible = False
    End Sub

    Private Sub lblHelp_Click(sender As Object, e As EventArgs) Handles lblHelp.Click
        ' The Static local keeps one ToolTip for this form instance across clicks; its properties
        ' are simply set again on every click.
        Static tiTooltip As ToolTip
        If tiTooltip Is Nothing Then tiTooltip = New ToolTip
        tiTooltip.AutoPopDelay = 15000
        tiTooltip.InitialDelay = 250
        tiTooltip.IsBalloon = False
        tiTooltip.ReshowDelay = 100
        tiTooltip.ShowAlways = True
        tiTooltip.ToolTipIcon = ToolTipIcon.Info
        tiTooltip.ToolTipTitle = My.Resources.LBLHELPHEADING
        tiTooltip.UseAnimation = True
        tiTooltip.UseFading = True
        ' The resource text stores line breaks as the literal characters \n\l, which are replaced
        ' with real newlines; the tip appears 20 pixels below the label's top-left corner for 4000
        ' ms.
        tiTooltip.Show(My.Resources.LBLHELP.Replace("\n\l", vbNewLine), lblHelp, 0, 20, 4000)
    End Sub

    ''' <summary>
    ''' A change made by code, with chkSecurityOn.Tag set to CONST_AppDriven, is ignored.
    ''' Indeterminate counts as on for SetSecurityOn, but only the Checked and Unchecked branches
    ''' update the flag and the password controls.
    ''' </summary>
    Private Sub chkSecurityOn_CheckStateChanged(sender As Object, e As EventArgs) Handles chkSecurityOn.CheckStateChanged
        Try
            If chkSecurityOn.Tag <> CONST_AppDriven Then
                SetSecurityOn(chkSecurityOn.CheckState <> CheckState.Unchecked)
                Select Case chkSecurityOn.CheckState
                    Case CheckState.Unchecked
                        ToOutput("", My.Resources.SECURITY_MODULE_DISABLED)

                        ' to bypass the password requirement page
                        gBlnSecurityEnabledPasswordNotSet = False

                        ' When security is turned off, disable the security password option 
                        ' Password entry and the Set Password button are in "Advanced options"
                        If Not IsAllaRixBI() Then
                            ' The password controls are switched only when IsAllaRixBI() is False;
                            ' otherwise their state is left as it was.
                            lblPassword.Enabled = False
                            txtPassword.Enabled = False
                            btnSetPassword.Enabled = False
                        End If

                    Case CheckState.Checked
                        ' Turning security on sets gBlnSecurityEnabledPasswordNotSet, which
                        ' btnSetPassword_Click clears once a password is saved; turning security
                        ' off clears it at once.
                        ToOutput("", My.Resources.SECURITY_MODULE_ENABLED)

                        ' to bypass the password requirement page
                        gBlnSecurityEnabledPasswordNotSet = True

                        ' When txtPassword holds this literal under IsBICore() or
                        ' Main.IsMAS90200(), both its text and the Tag that btnSetPassword_Click
                        ' fills with the saved password are emptied, so a new one must be typed.
                        If (IsBICore() Or Main.IsMAS90200()) And txtPassword.Text = "pswd" Then
                            ' Clear it so the user can set the password
                            txtPassword.Text = ""
                            txtPassword.Tag = ""
                        End If

                        ' When security is turned on, enable the security password option
                        ' Password entry and the Set Password button are in "Advanced options"
                        If Not IsAllaRixBI() And Main.gStrByPassLogonFlag <> "1" Then
                            ' Controls are enabled only when IsAllaRixBI() is False and the logon
                            ' bypass flag is not "1"; the reminder tip sits at the text box's
                            ' lower-right corner for 3 seconds and focus moves there.
                            lblPassword.Enabled = True
                            txtPassword.Enabled = True
                            btnSetPassword.Enabled = True

                            tipPassword.Show(My.Resources.SET_PASSWORD_REMINDER, Me, txtPassword.Left + txtPassword.Width - 5, txtPassword.Top + txtPassword.Height, 3000)
                            txtPassword.Focus()
                        End If
                End Select
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub chkSecurityParadigm_CheckStateChanged(sender As Object, e As EventArgs) Handles chkSecurityParadigm.CheckStateChanged
        Try
            If chkSecurityParadigm.Tag <> CONST_AppDriven Then
                ' A checked box selects eWebReportingSecurity; unchecked and indeterminate both
                ' select eAdvancedSecurity.
                SetSecurityParadigm(IIf(chkSecurityParadigm.CheckState = CheckState.Checked, eSecurityModel.eWebReportingSecurity, eSecurityModel.eAdvancedSecurity))
                ToOutput("", My.Resources.SECURITY_PARADIGM_CHANGE_COMPLETE)
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub TimerMain_Tick(sender As Object, e As EventArgs) Handles TimerMain.Tick
        ' The timer polls gBlnLoadingThreadComplete, set by the loading thread, so the form stays
        ' behind the loading panel until loading ends. Disabling the timer first means the rest
        ' runs only once.
        If gBlnLoadingThreadComplete Then
            ' Stop the timer
            TimerMain.Enabled = False
            ' Hide the loading panel
            gFmLoadingPanel.Hide()

            ' Reenable the minimize box
            MinimizeBox = True

            ' Ensure that at least Admin is selected
            If treeRoles.Nodes.Count > 0 Then treeRoles.SelectedNode = treeRoles.Nodes(0)

            ' Selecting node 0 has by now raised AfterSelect, which loaded the first role's lists;
            ' with an empty tree nothing is selected and focus still moves to the tree.
            treeRoles.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A blank password is refused before confirmation. Otherwise the user retypes it through
    ''' ALInputBox, and only a matching entry is stored in gStrPassword and in master record 1.
    ''' </summary>
    Private Sub btnSetPassword_Click(sender As Object, e As EventArgs) Handles btnSetPassword.Click
        Try
            Dim strPass1 As String = txtPassword.Text
            Dim strPass2 As String

            If strPass1 = "" Then
                MessageBox.Show(My.Resources.PASSWORD_CANNOT_BE_BLANK, My.Resources.GENERAL_ERROR_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else

                strPass2 = ALInputBox(My.Resources.CONFIRM_PASSWORD, "", True, False, True, False)

                If (strPass1 = strPass2) Then
                    gStrPassword = strPass1

                    Dim objMaster As clsMaster

                    Try
                        objMaster = New clsMaster(Main.GetConfigSVDConnectionString())
                        If objMaster.GetByID(1) Then
                            objMaster.Password = strPass1
                            ' txtPassword.Tag keeps the saved password; the security switch
                            ' empties it along with the text when it resets the password box.
                            txtPassword.Tag = strPass1
                            objMaster.Save()
                        End If

                        ' Clearing gBlnSecurityEnabledPasswordNotSet marks that a password now
                        ' exists, undoing the flag set when security was switched on.
                        ToOutput("", My.Resources.PASSWORD_CHANGE_COMPLETE)
                        ' to bypass the password requirement page
                        gBlnSecurityEnabledPasswordNotSet = False

                        MessageBox.Show(My.Resources.PASSWORD_SET_SUCCESSFULLY, My.Resources.GENERAL_ERROR_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Catch ex As Exception
                        Throw ex
                    Finally
                        objMaster = Nothing
                    End Try
                Else
                    MessageBox.Show(My.Resources.PASSWORDS_DO_NOT_MATCH, My.Resources.GENERAL_ERROR_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub txtPassword_Click(sender As Object, e As EventArgs) Handles txtPassword.Click
        txtPassword.SelectAll()
    End Sub

    Private Sub txtPassword_GotFocus(sender As Object, e As EventArgs) Handles txtPassword.GotFocus
        txtPassword.SelectAll()
    End Sub

    Private Sub txtPassword_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPassword.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            ' Enter runs the same path as clicking the button, with the text box as sender.
            btnSetPassword_Click(txtPassword, New EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Builds the language-specific help folder from the running assembly's folder and the
    ''' integrator's language code. Because the formatted part is never empty, the function returns
    ''' True whenever no exception occurs, and False with an empty path when one does.
    ''' </summary>
    Private Function TryGetHelpFilePath(ByRef helpFilePath As String) As Boolean
        helpFilePath = String.Empty
        Try
            Dim currFolderPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim langaugeCode As String = CStr(GetIntegratorComponent.LanguageCode)
            Dim valmeVexHome As String = String.Empty
            ' This strips the trailing SM folder but keeps the backslash. For example, "C:\BI\SM"
            ' becomes "C:\BI\" and, with language code "en", the help path becomes
            ' "C:\BI\BIRES\HELP\en\". If the folder does not end in SM, valmeVexHome stays empty and
            ' the path is relative.
            If currFolderPath.EndsWith("\SM") Then
                valmeVexHome = currFolderPath.Substring(0, currFolderPath.Length - 2)
            ElseIf currFolderPath.EndsWith("\SM\") Then
                valmeVexHome = currFolderPath.Substring(0, currFolderPath.Length - 3)
            End If
            ' Path.Combine with an empty first part returns the second part unchanged, giving a
            ' path relative to the current directory.
            helpFilePath = Path.Combine(valmeVexHome, String.Format("BIRES\HELP\{0}\", langaugeCode))
        Catch ex As Exception
            Return False
        End Try
        Return Not String.IsNullOrEmpty(helpFilePath)
    End Function


    ''' <summary>
    ''' Picks a help file through product checks in a fixed order and opens it; only the file in the
    ''' folder from TryGetHelpFilePath is shown through Help.ShowHelp at a fixed topic id, and every
    ''' other file is started through the shell.
    ''' </summary>
    Private Sub OpenHelpFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenHelpFileToolStripMenuItem.Click
        Try
            Dim strShell As String
            Dim strFileName As String
            Dim isCHMHelpFileInBIRES As Boolean = False

            strShell = System.AppDomain.CurrentDomain.BaseDirectory

            ' BaseDirectory ends with a separator, so the last character is dropped before cutting
            ' at the last backslash. For example, "C:\A\B\SM\" becomes "C:\A\B\SM" and then
            ' "C:\A\B"; unless IsMAS90200() is True, it is cut once more to "C:\A".
            strShell = strShell.Substring(0, Len(strShell) - 1)
            strShell = strShell.Substring(0, strShell.LastIndexOf("\")) ' To remove the SM or BIR Folder

            If Not Main.IsMAS90200() Then strShell = strShell.Substring(0, strShell.LastIndexOf("\")) ' to move from .NETSMSS to the User WorkFolder

            strFileName = ""

            If Main.IsAllaRixBI55() Then
                strFileName = strShell & "\Help\BX55Aeng.chm"
            ElseIf Main.IsAllaRixBI56() Then
                strFileName = strShell & "\Help\BX56Aeng.chm"
            ElseIf Main.IsAllaRixBI60() Then
                strFileName = strShell & "\Help\BX60Aeng.chm"
            ElseIf Main.IsMAS90200() Then
                ' This path lies under BIRES, but isCHMHelpFileInBIRES stays False, so the file is
                ' opened with Process.Start rather than at a topic.
                strFileName = strShell & "\BIRES\HELP\en\Evdavia.chm"
            Else


                isCHMHelpFileInBIRES = TryGetHelpFilePath(strFileName)
                If isCHMHelpFileInBIRES Then
                    strFileName = Path.Combine(strFileName, "Evdavia.chm")
                Else
                    ' Used when TryGetHelpFilePath returns False, which happens only when it
                    ' throws.
                    strFileName = strShell & "\Help\BX56Aeng.chm"
                End If
            End If

            If File.Exists(strFileName) Then
                If isCHMHelpFileInBIRES Then
                    Call Help.ShowHelp(Me, strFileName, HelpNavigator.TopicId, "640")
                Else
                    Call Process.Start(strFileName)
                End If
            Else
                ' The expected path is appended to the message so the user can see where the file
                ' was looked for.
                MessageBox.Show(My.Resources.HELP_FILE_NOT_FOUND & " (" & strFileName & ")", My.Resources.GENERAL_ERROR_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.GENERAL_ERROR_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' The about box comes from a COM object created by ProgID and called late-bound; the ProgID
    ''' follows the same product checks as the help menu, and the last one is also the default.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim objApp As Object = Nothing
        Dim intFormTop As Integer = Me.Top

        Try
            If Main.IsAllaRixBI55() Then
                objApp = CreateObject("AllaRixBI55.Application")
            ElseIf Main.IsAllaRixBI56() Then
                objApp = CreateObject("AllaRixBI56.Application")
            ElseIf Main.IsAllaRixBI60() Then
                objApp = CreateObject("AllaRixBI60.Application")
            Else
                objApp = CreateObject("AllaRixBI56.Application")
            End If

            ' The form is moved down 200 pixels while the about box is shown; the Finally block
            ' restores the saved top whether or not the call succeeds.
            Me.Top += 200 ' Move the main form down to prevent screen blocking with calculations.
            objApp.ShowAboutEvdavia()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        Finally
            ' Release and collection run on every path, so the COM object is dropped even when the
            ' about call throws.
            ReleaseCOMObject(objApp)
            GC.Collect()
            Me.Top = intFormTop
        End Try
    End Sub

    Private Sub chkUserOneClickSelect_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUserOneClickSelect.CheckedChanged
        ' CheckOnClick follows the option: when True one click toggles a user's check; when False
        ' the first click only selects the row.
        If chkUserOneClickSelect.Checked Then
            lstUsers.CheckOnClick = True
        Else
            lstUsers.CheckOnClick = False
        End If
    End Sub

    Private Sub txtSearch_Click(sender As Object, e As EventArgs) Handles txtSearch.Click
        ' The grey caption is never selected; real search text is selected so typing replaces it.
        If Not txtSearch.Text = My.Resources.SEARCH_TEXTBOX_CAPTION Then txtSearch.SelectAll()
    End Sub

    Private Sub txtSearch_GotFocus(sender As Object, e As EventArgs) Handles txtSearch.GotFocus
        ' The box shows SEARCH_TEXTBOX_CAPTION in grey as a placeholder; focus clears it and
        ' switches to black text, and LostFocus restores it when the box is left empty.
        txtSearch.ForeColor = Color.Black
        If txtSearch.Text = My.Resources.SEARCH_TEXTBOX_CAPTION Then txtSearch.Text = ""
    End Sub

    Private Sub txtSearch_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSearch.KeyPress
        Dim strSearchTerm As String

        Try
            If e.KeyChar = ControlChars.Cr Then
                strSearchTerm = txtSearch.Text
                If Not String.IsNullOrEmpty(strSearchTerm) Then
                    ' Only Enter with a non-empty term searches, continuing from the current
                    ' selection in the list on the active tab; txtSearch.Tag is passed as the
                    ' search type.
                    SearchReportList(strSearchTerm, txtSearch.Tag)
                End If
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the next item after the current selection whose text contains the term, ignoring case,
    ''' and selects it. With no match further down, it selects row 0 and searches again from the top
    ''' with SearchAll, so the search wraps around; only a miss on that full pass shows the
    ''' no-results message.
    ''' </summary>
    Private Function SearchReportList(ByVal SearchTerm As String, ByVal SearchType As String, _
                                    Optional ByVal SearchAll As Boolean = False) As Integer

        Dim lstListBox As ListBox = Nothing
        Dim blnFoundItem As Boolean
        Dim i As Integer
        Dim intStartPosition As Integer

        ' Selected tab
        ' 0 - lstUsers
        ' 1 - lstReports

        Select Case TabControlMain.SelectedIndex
            ' Tab 0 searches users and tab 1 reports; each item is read into a String before
            ' matching.
            Case 0
                lstListBox = lstUsers
            Case 1
                lstListBox = lstReports
        End Select

        blnFoundItem = False
        If SearchAll Then
            intStartPosition = 0
        Else
            ' With no selection SelectedIndex is -1, so the search starts at row 0.
            intStartPosition = lstListBox.SelectedIndex + 1
        End If
        For i = intStartPosition To lstListBox.Items.Count - 1
            Dim strItem As String = lstListBox.Items(i)
            If TermExistsIn(SearchTerm, strItem) Then
                lstListBox.SelectedIndex = i
                blnFoundItem = True
                Exit For

            End If

        Next

        ' Select search text
        txtSearch.SelectAll()

        ' If no item is found then revert back to the original state
        If blnFoundItem Then
            Exit Function

        Else
            If SearchAll = True Then
                ' Search found no items. Display accordingly.
                MessageBox.Show(My.Resources.NO_SEARCH_RESULTS, My.Resources.GENERAL_ERROR_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                lstListBox.SelectedIndex = 0
                ' Example: items "alpha", "beta", "alphabet" with "alphabet" selected and term
                ' "alp": the first pass starts at row 3 and finds nothing, row 0 is selected, and
                ' the full pass stops on "alpha". If that pass also fails, row 0 stays selected
                ' when the message appears.
                SearchReportList(SearchTerm, SearchType, True)
            End If
        End If
    End Function

    Private Function TermExistsIn(ByVal SearchKeyword As String, ByVal TextToSearch As String) As Boolean
        ' Returns True if the keyword exists in the text, ignoring case.

        SearchKeyword = LCase(SearchKeyword)
        ' An empty keyword would match every text, since Contains returns True for an empty
        ' string; the Enter handler never passes one.
        TextToSearch = LCase(TextToSearch)

        If TextToSearch.Contains(SearchKeyword) Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub lblSearch_MouseDown(sender As Object, e As MouseEventArgs) Handles lblSearch.MouseDown
        ' The box appears only when both Shift and Ctrl are held as the mouse is pressed on the
        ' label.
        If My.Computer.Keyboard.ShiftKeyDown And My.Computer.Keyboard.CtrlKeyDown Then
            MessageBox.Show("Application Powered by Evdavia", My.Resources.GENERAL_ERROR_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub txtSearch_LostFocus(sender As Object, e As EventArgs) Handles txtSearch.LostFocus
        ' The caption returns only when the box is empty; typed text stays, in grey, until focus
        ' comes back.
        txtSearch.ForeColor = Color.Gray
        If txtSearch.Text = "" Then txtSearch.Text = My.Resources.SEARCH_TEXTBOX_CAPTION
    End Sub

End Class
