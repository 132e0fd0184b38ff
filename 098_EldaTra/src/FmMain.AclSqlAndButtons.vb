' Maintains the acl and ace tables behind the role editor and handles the form's role, user and
' select-all controls. The SQLLoad…ACLs methods add any missing acl rows for reports, containers
' and folders with an insert-select that left-joins acl and keeps only unmatched rows, so a second
' run adds nothing. SQLLoadRoleACE then links folder acl rows to each role through ace rows.
' SQLLoadReportListState reads a role's ace rows through SQLGetControlEntities and
' SQLGetEditControlEntities and maps them onto lstReports and the gArrReport… arrays by position
' in gArrReportIds. The handlers disable controls while they work and use CONST_AppDriven tags so
' that changes made by code do not rerun their logic.
Imports FENVELIN
Imports System.IO
Imports Microsoft.Win32

Partial Public Class FmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one acl row per report that lacks a matching entry with object type 6, function 10107
    ''' and restrictive 1. The match is on all four columns, so an existing row that differs only in
    ''' name still counts as present.
    ''' </summary>
    Private Sub SQLLoadReportUseACLs()

        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        Dim strSQL As String
        ' For a report named Sales with id 12, the inner select yields (Sales, 12, 6, 10107, 1).
        ' That row is inserted as "Report - [Sales] - Use" only when the left join finds no acl
        ' row, which leaves acl.id null.
        strSQL = "INSERT INTO acl ( name,object_id, object_type_id, function_id, restrictive)" & _
                    "SELECT " & _
                        "'Report - ' + '[' + new_entries.name +']'  + ' - Use'  AS name, " & _
                        "new_entries.id as object_id, " & _
                        "new_entries.object_type_id, " & _
                        "new_entries.function_id, " & _
                        "new_entries.restrictive " & _
                    "FROM " & _
                        "( " & _
                        "SELECT " & _
                            "rp.name, " & _
                            "rp.id, " & _
                            "6 AS object_type_id, " & _
                            "10107 AS function_id, " & _
                            "1 AS restrictive " & _
                        "FROM [report] as rp) AS new_entries " & _
                    "LEFT JOIN acl " & _
                    "ON acl.object_id = new_entries.id " & _
                    "AND acl.object_type_id = new_entries.object_type_id " & _
                    "AND acl.function_id = new_entries.function_id " & _
                    "AND acl.restrictive = new_entries.restrictive " & _
                    "WHERE(acl.id Is NULL) "
        ' When the Err object reports error number 5, the failure is rethrown with a message
        ' asking for write and modify access to the metadata file. Any other exception is rethrown
        ' to the caller.
        Try
            objCall.ExecuteScalar(strSQL)
        Catch ex As Exception When Err.Number = 5
            Throw New Exception("Error : " & Err.Description & System.Environment.NewLine & System.Environment.NewLine & "Please make sure you have full Write and Modify access to the Metadata file [evdavia.svd]")
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Same insert-select as SQLLoadReportUseACLs, but with function 10103 and the " - Edit"
    ''' suffix. SQLGetControlEntities leaves these rows out, and SQLGetEditControlEntities reads
    ''' them instead.
    ''' </summary>
    Private Sub SQLLoadReportEditACLs()

        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        Dim strSQL As String
        strSQL = "INSERT INTO acl ( name,object_id, object_type_id, function_id, restrictive)" & _
             "SELECT " & _
                 "'Report - ' + '[' + new_entries.name +']'  + ' - Edit'  AS name, " & _
                 "new_entries.id as object_id, " & _
                 "new_entries.object_type_id, " & _
                 "new_entries.function_id, " & _
                 "new_entries.restrictive " & _
             "FROM " & _
                 "( " & _
                 "SELECT " & _
                     "rp.name, " & _
                     "rp.id, " & _
                     "6 AS object_type_id, " & _
                     "10103 AS function_id, " & _
                     "1 AS restrictive " & _
                 "FROM [report] as rp) AS new_entries " & _
             "LEFT JOIN acl " & _
             "ON acl.object_id = new_entries.id " & _
             "AND acl.object_type_id = new_entries.object_type_id " & _
             "AND acl.function_id = new_entries.function_id " & _
             "AND acl.restrictive = new_entries.restrictive " & _
             "WHERE(acl.id Is NULL) "
        Try
            objCall.ExecuteScalar(strSQL)
        Catch ex As Exception When Err.Number = 5
            Throw New Exception("Error : " & Err.Description & System.Environment.NewLine & System.Environment.NewLine & "Please make sure you have full Write and Modify access to the Metadata file [evdavia.svd]")
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Same pattern with function 10110 and the " - Edit Template" suffix. The ace ids for these
    ''' rows end up in Item2 of the tuples built by SQLGetEditControlEntities.
    ''' </summary>
    Private Sub SQLLoadReportEditTemplateACLs()

        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        Dim strSQL As String
        strSQL = "INSERT INTO acl ( name,object_id, object_type_id, function_id, restrictive)" & _
             "SELECT " & _
                 "'Report - ' + '[' + new_entries.name +']'  + ' - Edit Template'  AS name, " & _
                 "new_entries.id as object_id, " & _
                 "new_entries.object_type_id, " & _
                 "new_entries.function_id, " & _
                 "new_entries.restrictive " & _
             "FROM " & _
                 "( " & _
                 "SELECT " & _
                     "rp.name, " & _
                     "rp.id, " & _
                     "6 AS object_type_id, " & _
                     "10110 AS function_id, " & _
                     "1 AS restrictive " & _
                 "FROM [report] as rp) AS new_entries " & _
             "LEFT JOIN acl " & _
             "ON acl.object_id = new_entries.id " & _
             "AND acl.object_type_id = new_entries.object_type_id " & _
             "AND acl.function_id = new_entries.function_id " & _
             "AND acl.restrictive = new_entries.restrictive " & _
             "WHERE(acl.id Is NULL) "
        Try
            objCall.ExecuteScalar(strSQL)
        Catch ex As Exception When Err.Number = 5
            Throw New Exception("Error : " & Err.Description & System.Environment.NewLine & System.Environment.NewLine & "Please make sure you have full Write and Modify access to the Metadata file [evdavia.svd]")
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the report checklist for one role. A report is checked when the role has a non-edit
    ''' ace whose acl points at that report, and the ace ids are recorded in the per-report arrays
    ''' at the same index as the report's position in gArrReportIds. Any error is reported in a
    ''' message box and not rethrown.
    ''' </summary>
    Private Sub SQLLoadReportListState(ByVal RoleId As Integer)

        Try
            Dim arrControlIds As ArrayList = Nothing
            Dim arrACLIds As ArrayList = Nothing
            Dim arrObjectIds As ArrayList = Nothing
            Dim arrObjectTypeIds As ArrayList = Nothing
            ' The four lists are filled in parallel, so index i in each describes the same ace
            ' row.
            SQLGetControlEntities(RoleId, arrControlIds, arrACLIds, arrObjectIds, arrObjectTypeIds)

            Dim arrEditReportIds As ArrayList = Nothing
            Dim arrEditACLs As List(Of Tuple(Of String, String)) = Nothing
            ' Gives one entry per report object id, paired with its edit and edit-template ace
            ' ids.
            SQLGetEditControlEntities(RoleId, arrEditReportIds, arrEditACLs)
            Dim curObjectId As String
            Dim curObjectType As String
            Dim counter As Integer = 0
            For i As Integer = 0 To arrACLIds.Count - 1
                Dim strACLId As String = arrACLIds(i)
                curObjectId = arrObjectIds(i)
                curObjectType = arrObjectTypeIds(i)
                ' Only acl rows of object type 6, the type the report inserts use, are mapped onto
                ' the report list. Container and folder rows are skipped.
                If curObjectType = 6 Then
                    counter = counter + 1
                    ' gArrReportIds holds Long values, so the string id is converted before the
                    ' lookup. A result of -1 means the report is no longer listed and the row is
                    ' ignored.
                    Dim ReportId As Integer = gArrReportIds.IndexOf(CLng(curObjectId))
                    If ReportId >= 0 Then
                        ' The list index is taken from gArrReportIds, so the item order in
                        ' lstReports must match that array.
                        lstReports.SetItemChecked(ReportId, True)
                        gArrReportUseControlEntityIds(ReportId) = arrControlIds(i)

                        If chkAllowEdit.Checked Then
                            ' arrEditReportIds holds strings, and the lookup uses the same string
                            ' object id. Edit ids are only recorded while chkAllowEdit is checked.
                            Dim EditArrayIndex As Integer = arrEditReportIds.IndexOf(curObjectId)
                            If EditArrayIndex >= 0 Then
                                gArrReportEditControlEntityIds(ReportId) = arrEditACLs(EditArrayIndex).Item1
                                gArrReportEditTemplateControlEntityIds(ReportId) = arrEditACLs(EditArrayIndex).Item2

                            End If
                        End If

                        ' The container entity id slot receives the container definition id for
                        ' the same report index.
                        Dim containerdefinitionId As Integer = gArrReportContainerControlDefinitionIds(ReportId)
                        gArrReportContainerControlEntityIds(ReportId) = containerdefinitionId


                    End If
                End If


            Next
            ' While lstReports.Tag is CONST_AppDriven, chkAllReports_CheckedChanged skips its
            ' work. Setting chkAllReports here therefore does not recheck or clear the list. The
            ' tag is reset right after.
            lstReports.Tag = CONST_AppDriven
            ' With 5 reports and all 5 checked, the box is checked and shows the first caption.
            ' With 4 of 5 checked, it is unchecked and shows the second caption.
            chkAllReports.Checked = IIf(lstReports.CheckedItems.Count = lstReports.Items.Count, True, False)
            chkAllReports.Text = IIf(lstReports.CheckedItems.Count = lstReports.Items.Count, My.Resources.SELECT_ALL_CHECKBOX_CAPTION1, My.Resources.SELECT_ALL_CHECKBOX_CAPTION2)
            lstReports.Tag = ""
        Catch ex As Exception
            MsgBox("Load report list state: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns a three-slot array with ace ids in slot 0, acl ids in slot 1 and Nothing in slot 2.
    ''' Values are stored as strings.
    ''' </summary>
    Private Function SQLGetControlEntitiesOld(ByVal RoleId As Integer) As ArrayList()

        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        Dim strSQL As String
        strSQL = "SELECT id, acl_id FROM ace WHERE role_id = " & RoleId
        Dim Datareader As System.Data.IDataReader = objCall.GetDataReader(strSQL)
        Dim arrControlIds As New ArrayList
        Dim arrACLIds As New ArrayList
        While Datareader.Read
            arrControlIds.Add(CStr(Datareader.GetValue(0)))
            arrACLIds.Add(CStr(Datareader.GetValue(1)))
        End While
        Dim arrReturn(2) As ArrayList
        arrReturn(0) = arrControlIds
        arrReturn(1) = arrACLIds
        arrReturn(2) = Nothing
        Return arrReturn
    End Function
    ''' <summary>
    ''' Fills the four ByRef lists with fresh ArrayLists, so any lists passed in are replaced rather
    ''' than appended to.
    ''' </summary>
    Private Sub SQLGetControlEntities(ByVal RoleId As Integer, ByRef arrIDs As ArrayList, ByRef arrACLIds As ArrayList, ByRef arrObjectIds As ArrayList, ByRef arrObjectTypeIds As ArrayList)
        '1.  get the control entities for the role
        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        Dim strSQL As String
        ' Rows for functions 10103 and 10110 are excluded here, because SQLGetEditControlEntities
        ' reads them separately.
        strSQL = "SELECT ace.id, ace.acl_id, acl.object_id, acl.object_type_id FROM ace INNER JOIN acl ON ace.acl_id = acl.id " & _
                 "WHERE (((ace.role_id)=" & RoleId & ") AND (Not (acl.function_id)=10103) AND (Not (acl.function_id)=10110))"

        Dim Datareader As System.Data.IDataReader = objCall.GetDataReader(strSQL)
        arrIDs = New ArrayList
        arrACLIds = New ArrayList
        arrObjectIds = New ArrayList
        arrObjectTypeIds = New ArrayList
        ' The reader is closed in Finally, even if a CStr conversion fails partway. The reader is
        ' opened before the Try block, so a failure inside GetDataReader leaves nothing to close.
        Try
            While Datareader.Read
                arrIDs.Add(CStr(Datareader.GetValue(0)))
                arrACLIds.Add(CStr(Datareader.GetValue(1)))
                arrObjectIds.Add(CStr(Datareader.GetValue(2)))
                arrObjectTypeIds.Add(CStr(Datareader.GetValue(3)))
            End While
        Finally
            Datareader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the role's edit and edit-template ace ids, one row per acl object id. Each report id
    ''' and its tuple are added at the same index.
    ''' </summary>
    Private Sub SQLGetEditControlEntities(ByVal RoleId As Integer, ByRef arrReportIDs As ArrayList, ByRef arrACLIds As List(Of Tuple(Of String, String)))
        '1.  get the control entities for the role
        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        Dim strSQL As String
        ' Each iif yields ace.id only for its own function and null otherwise, and Min picks the
        ' lowest matching id per object. If object 12 has ace 40 for function 10103 and none for
        ' 10110, the row is (12, 40, null).
        strSQL = "SELECT acl.object_id, Min(iif(acl.function_id = 10103,ace.id,null)) AS ['10103'], Min(iif(acl.function_id = 10110,ace.id,null)) AS ['10110'] " &
                 "FROM ace INNER JOIN acl ON ace.acl_id = acl.id " &
                 "WHERE(((ace.role_id) = " & RoleId & ") And (((acl.function_id) = 10103) Or ((acl.function_id) = 10110))) GROUP BY acl.object_id"
        Dim Datareader As System.Data.IDataReader = objCall.GetDataReader(strSQL)
        arrReportIDs = New ArrayList
        arrACLIds = New List(Of Tuple(Of String, String))
        Try
            While Datareader.Read
                ' A null column becomes an empty string, so the row above becomes the tuple ("40",
                ' "").
                arrReportIDs.Add(CStr(Datareader.GetValue(0)))
                'Account for report edit entries that no longer exist in acl table
                Dim EditEntryId As String = If(IsDBNull(Datareader.GetValue(1)), "", CStr(Datareader.GetValue(1)))
                Dim EditTemplateEntryID As String = If(IsDBNull(Datareader.GetValue(2)), "", CStr(Datareader.GetValue(2)))
                arrACLIds.Add(New Tuple(Of String, String)(EditEntryId, EditTemplateEntryID))
            End While
        Finally
            Datareader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Adds missing container acl rows with object type 3, function 10301 and restrictive 1. The
    ''' name holds the container id, not co.name. There is no Try block, so failures go straight to
    ''' the caller.
    ''' </summary>
    Private Sub SQLLoadContainerACLs()

        'load the ACLs for the containers
        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        Dim strSQL As String
        ' Adds one "Use in Report" entry (type 3, function 10301) per container that has none. The
        ' name expression is chosen in VB by IsAllaRixBI(), so the database only ever sees one of
        ' the two concatenation forms.
        strSQL = "INSERT INTO acl ( name,object_id, object_type_id, function_id, restrictive)" & _
                  "SELECT " & _
                      IIf(IsAllaRixBI(), "'Container ID ' + '[' & new_entries.id & ']'  + ' - Use in Report'  AS name, ", "'Container ID ' + '[' + Str(new_entries.id) + ']'  + ' - Use in Report'  AS name, ") & _
                      "new_entries.id as object_id, " & _
                      "new_entries.object_type_id, " & _
                      "new_entries.function_id, " & _
                      "new_entries.restrictive " & _
                  "FROM " & _
                      "( " & _
                      "SELECT " & _
                          "co.name, " & _
                          "co.id  , " & _
                          "3 AS object_type_id,  " & _
                          "10301 AS function_id, " & _
                          "1 AS restrictive " & _
                      "FROM [container] as co) AS new_entries " & _
                  "LEFT JOIN acl " & _
                  "ON acl.object_id = new_entries.id " & _
                  "AND acl.object_type_id = new_entries.object_type_id " & _
                  "AND acl.function_id = new_entries.function_id " & _
                  "AND acl.restrictive = new_entries.restrictive " & _
                  "WHERE(acl.id Is NULL) "
        objCall.ExecuteScalar(strSQL)

    End Sub
    ''' <summary>
    ''' Adds missing folder acl rows from the groups table with object type 5, function 10201 and
    ''' restrictive 1. The name combines the group id and group name with an "Allow All" suffix.
    ''' </summary>
    Private Sub SQLLoadFolderACLs()

        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        Dim strSQL As String
        ' As in the container insert, IsAllaRixBI() picks which name expression is sent to the
        ' database.
        strSQL = "INSERT INTO acl (name,object_id, object_type_id, function_id, restrictive)" & _
                    "SELECT " & _
                        IIf(IsAllaRixBI(), "'Folder Id ' + '[' & new_entries.id & '] - ['  + new_entries.name + ']  : Allow All'  AS name, ", "'Folder Id ' + '[' + Str(new_entries.id) + '] - ['  + new_entries.name + ']  : Allow All'  AS name, ") & _
                         "new_entries.id as object_id, " & _
                        "new_entries.object_type_id, " & _
                        "new_entries.function_id, " & _
                        "new_entries.restrictive " & _
                    "FROM " & _
                        "( " & _
                        "SELECT " & _
                            "gr.name, " & _
                            "gr.id ," & _
                            "5 AS object_type_id, " & _
                            "10201 AS function_id, " & _
                            "1 AS restrictive " & _
                        "FROM [groups] as gr) AS new_entries " & _
                    "LEFT JOIN acl " & _
                    "ON acl.object_id = new_entries.id " & _
                    "AND acl.object_type_id = new_entries.object_type_id " & _
                    "AND acl.function_id = new_entries.function_id " & _
                    "AND acl.restrictive = new_entries.restrictive " & _
                    "WHERE(acl.id Is NULL) "
        objCall.ExecuteScalar(strSQL)

    End Sub
    ''' <summary>
    ''' Runs SQLLoadRoleACE once for each role returned by clsRole.GetListOf.
    ''' </summary>
    Private Sub SQLLoadRoleEntities()

        Dim roles As ArrayList = New clsRole(Main.GetConfigSVDConnectionString()).GetListOf
        For Each role As clsRole In roles
            SQLLoadRoleACE(role.ID)
        Next
        roles = Nothing
    End Sub
    ''' <summary>
    ''' Gives the role an ace for every acl row with object type 5 and restrictive 1 that it does
    ''' not yet reference. Folder acl rows added by SQLLoadFolderACLs are included only if that
    ''' method has already run.
    ''' </summary>
    Private Sub SQLLoadRoleACE(ByVal RoleId As Integer)

        Dim strSQL As String
        ' The subquery limits the join to this role's ace rows. A null role_id therefore means
        ' only that this role lacks the acl; other roles' entries do not block the insert.
        strSQL = "INSERT INTO ace ( name, acl_id, role_id ) " & _
            "SELECT acl.name, acl.id, " & RoleId & _
            " FROM acl left join (SELECT * FROM ace WHERE ace.role_id = " & RoleId & ") AS conrol_entries " & _
            "ON acl.id = conrol_entries.acl_id  where object_type_id = 5 and restrictive = 1 AND conrol_entries.role_id is null"
        Dim objCall As New FENVELIN.CData(Main.GetConfigSVDConnectionString())
        objCall.ExecuteScalar(strSQL)

    End Sub
    ''' <summary>
    ''' The string returned by AddRole is passed to ToOutput as the added role.
    ''' </summary>
    Private Sub btnAddRole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRole.Click

        Try
            ToOutput(My.Resources.ROLE, AddRole(), My.Resources.ADDED, "")
            ' Once at least one node exists, the user and report controls are enabled.
            ' btnDeleteRole_Click disables them when the tree becomes empty.
            If treeRoles.Nodes.Count > 0 Then
                lstUsers.Enabled = True
                lstReports.Enabled = True
                btnManageUsers.Enabled = True
                chkAllUsers.Enabled = True
                chkAllReports.Enabled = True
            End If
        Catch ex As System.Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Disables the role tree and tab container for the duration of the delete, then re-enables
    ''' them and works out whether the delete button should stay usable for the selection.
    ''' </summary>
    Private Sub btnDeleteRole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRole.Click
        Dim DoDelete As Boolean = True
        Try
            btnDeleteRole.Enabled = False
            treeRoles.Enabled = False
            boxRoles.Enabled = False
            ToggleTabContainerEnabled(False)

            If lstUsers.CheckedItems.Count > 0 Then
                ' When users are assigned, IsAllaRixBI() blocks the delete. Otherwise the user is
                ' only warned that the assignments will be lost, and the delete goes on.
                MessageBox.Show(My.Resources.USERS_ASSIGNED_TO_ROLE & vbNewLine & IIf(IsAllaRixBI(), My.Resources.REMOVE_USERS_BEFORE_DELETING, My.Resources.ROLE_ASSIGNMENTS_WILL_BE_LOST), My.Resources.DELETE_ROLE_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If IsAllaRixBI() Then
                    DoDelete = False
                End If
            End If
            ' DeleteRole is called only after the Yes answer and only when a node is selected. The
            ' dialog defaults to No.
            If DoDelete Then
                If MessageBox.Show(My.Resources.DELETE_ROLE, My.Resources.DELETE_ROLE_HEADER, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = _
                        System.Windows.Forms.DialogResult.Yes Then

                    If Not IsNothing(treeRoles.SelectedNode) Then
                        ToOutput(My.Resources.ROLE, DeleteRole(), My.Resources.DELETED, "")
                    End If
                End If
            End If


            ' A delete button tagged "ADMIN" stays disabled.
            If btnDeleteRole.Tag <> "ADMIN" Then
                btnDeleteRole.Enabled = True
            End If

            Dim roleID As String = ""
            If Not treeRoles.SelectedNode Is Nothing Then roleID = treeRoles.SelectedNode.Text

            ' The selected node's text is passed to IsRaltazaRole as the role id. With no
            ' selection, an empty string is passed.
            If IsAllaRixBI() And IsRaltazaRole(roleID) Then
                btnDeleteRole.Enabled = False
            End If

            ToggleTabContainerEnabled(True)
            treeRoles.Enabled = True
            boxRoles.Enabled = True

            ' When the last role is gone, a placeholder node with CONST_AddRoleContinueMessage is
            ' added and the role-dependent controls are disabled. btnAddRole_Click enables them
            ' again.
            If treeRoles.Nodes.Count = 0 Then
                treeRoles.Nodes.Add(CONST_AddRoleContinueMessage)
                btnManageUsers.Enabled = False
                chkAllUsers.Enabled = False
                chkAllReports.Enabled = False
                btnDeleteRole.Enabled = False
                lstReports.Enabled = False
                lstUsers.Enabled = False
            End If
        Catch ex As System.Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' An empty result from AddUser produces no output line.
    ''' </summary>
    Private Sub btnAddUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUser.Click

        Dim result As String = AddUser()
        If result.Length > 0 Then
            ToOutput(My.Resources.USER, result, My.Resources.ADDED, "")
        End If

    End Sub
    ''' <summary>
    ''' Controls are disabled while the confirmation and delete run, and re-enabled after.
    ''' </summary>
    Private Sub btnDeleteUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteUser.Click

        Try
            btnDeleteUser.Enabled = False
            treeRoles.Enabled = False
            boxRoles.Enabled = False
            ToggleTabContainerEnabled(False)

            ' Without a selected user, nothing is deleted but the controls are still re-enabled.
            If Not IsNothing(lstUsers.SelectedItem) Then
                If MessageBox.Show(My.Resources.DELETE_USER, My.Resources.DELETE_USER_HEADER, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = _
                        System.Windows.Forms.DialogResult.Yes Then
                    ToOutput(My.Resources.USER, DeleteUser(), My.Resources.DELETED, "")
                End If
            End If

            btnDeleteUser.Enabled = True
            treeRoles.Enabled = True
            boxRoles.Enabled = True
            ToggleTabContainerEnabled(True)
        Catch ex As System.Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' RenameUser runs only when a user is selected, and its result is passed to ToOutput.
    ''' </summary>
    Private Sub btnRenameUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenameUser.Click

        If Not IsNothing(lstUsers.SelectedItem) Then
            ToOutput(My.Resources.USER, RenameUser(), My.Resources.RENAMED, "")
        End If

    End Sub
    ''' <summary>
    ''' Checking the box loads the user list state and unchecking it clears every check. Both are
    ''' skipped when lstUsers.Tag holds CONST_AppDriven.
    ''' </summary>
    Private Sub chkAllUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllUsers.CheckedChanged

        Try
            Me.Cursor = Cursors.WaitCursor
            chkAllUsers.Enabled = False
            lstUsers.Enabled = False
            If Not lstUsers.Tag = CONST_AppDriven Then
                If chkAllUsers.Checked = True Then
                    ' chkAllUsers.Tag is set to CONST_AppDriven only while LoadUserListState runs,
                    ' then cleared.
                    chkAllUsers.Tag = CONST_AppDriven
                    LoadUserListState(True, False)
                    chkAllUsers.Tag = ""
                Else
                    ClearCheckedItems(lstUsers)
                End If

                ' After a real change, the first user is selected when the list is not empty.
                If lstUsers.Items.Count > 0 Then
                    lstUsers.SelectedIndex = 0
                End If
            End If
        Catch ex As System.Exception
            AppErrorHandler(ex.Message)
        Finally
            ' The Finally block re-enables the controls and restores the cursor, even after an
            ' error.
            chkAllUsers.Enabled = True
            lstUsers.Enabled = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors chkAllUsers_CheckedChanged for reports, and also locks both sort group boxes.
    ''' SQLLoadReportListState sets lstReports.Tag so that this handler does nothing when code
    ''' updates the box.
    ''' </summary>
    Private Sub chkAllReports_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllReports.CheckedChanged

        Try
            Me.Cursor = Cursors.WaitCursor
            chkAllReports.Enabled = False
            lstReports.Enabled = False
            gbSortBy.Enabled = False
            gbSortByOrder.Enabled = False
            If Not lstReports.Tag = CONST_AppDriven Then
                If chkAllReports.Checked = True Then
                    ' chkAllReports.Tag marks the LoadReportListState call as app-driven and is
                    ' cleared right after it.
                    chkAllReports.Tag = CONST_AppDriven
                    LoadReportListState(True, False)
                    chkAllReports.Tag = ""
                Else
                    ClearCheckedItems(lstReports)
                End If
                If lstReports.Items.Count > 0 Then
                    lstReports.SelectedIndex = 0
                End If

            End If
        Catch ex As System.Exception
            AppErrorHandler(ex.Message)
        Finally
            chkAllReports.Enabled = True
            lstReports.Enabled = True
            gbSortBy.Enabled = True
            gbSortByOrder.Enabled = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' Changes made by code with chkAllowEdit.Tag set to CONST_AppDriven are ignored. A user change
    ''' first updates the role's edit function and then the report ace records, both with the new
    ''' checked value.
    ''' </summary>
    Private Sub chkAllowEdit_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllowEdit.CheckedChanged
        Try
            'ensure application trigger
            If chkAllowEdit.Tag <> CONST_AppDriven Then
                'Execute Role edit function based on report selections
                SetRoleEditFunction(chkAllowEdit.Checked)
                'Update ACEs for reports
                UpdateReportACERecords(chkAllowEdit.Checked)
                ' The output message uses the selected role node's text to say whether report
                ' editing was enabled or disabled.
                If chkAllowEdit.Checked Then
                    ToOutput(String.Format(My.Resources.ROLE_REPORT_EDITING_ENABLED, treeRoles.SelectedNode.Text))
                Else
                    ToOutput(String.Format(My.Resources.ROLE_REPORT_EDITING_DISABLED, treeRoles.SelectedNode.Text))
                End If
            End If
        Catch ex As System.Exception
            AppErrorHandler(ex.Message)
        End Try


    End Sub
End Class
