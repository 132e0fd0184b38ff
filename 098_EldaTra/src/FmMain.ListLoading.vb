' Fills FmMain's role tree, user list and report list, and restores their checked state for the
' selected role. Alongside each list it builds global ArrayLists that line up by index, so a list
' position maps to a user or report ID and to its control definition and control entity IDs.
' LoadReportList reads each kind of object control definition once and matches them to reports in
' memory. The Ensure methods find or create definition records, and for folders one entity per
' role, by querying with filters. The list-state methods need the list loaders to have run first,
' because they find positions through gArrUserIds and gArrReportIds and read the role ID from
' treeRoles.SelectedNode.Name.
Option Explicit On

Partial Public Class FmMain
    Inherits System.Windows.Forms.Form

#Region "Global Variables and Constants"

#End Region

#Region "Role Sub-Procs"
    ''' <summary>
    ''' Finds or creates two restrictive definitions, one for the report (ObjectTypeId 6, FunctionId
    ''' 10107) and one for its container (ObjectTypeId 3, FunctionId 10301), and appends each ID to
    ''' its global list. The IDs are appended to the end of the lists, not set at a report's index,
    ''' so callers must keep the lists in step themselves.
    ''' </summary>
    Private Sub EnsureObjectControlDefinitions(ByVal ReportId As Integer, ByVal ReportName As String, ByVal ContainerId As Integer)
        'Report-Use restrictive OCD
        Dim objOCD_ReportUse As New clsObjectControlDefinition(Main.GetConfigSVDConnectionString)
        ' The three expressions are joined with Ande, so only a definition matching the report ID,
        ' the type and the function counts as existing.
        Dim filter_ReportUse As FENVELIN.CDataEntityFilter = objOCD_ReportUse.GetNewFilter
        filter_ReportUse.AddExpression(Nothing, New FENVELIN.CDataEntityProperty("ObjectId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), ReportId)
        filter_ReportUse.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("ObjectTypeId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), 6)
        filter_ReportUse.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("FunctionId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), 10107)
        Dim arrResult As ArrayList = objOCD_ReportUse.GetListOf(filter_ReportUse)
        ' Create only when nothing matches; if several match, the first one returned is reused and
        ' the rest are ignored.
        If arrResult.Count = 0 Then
            ' Left caps the stored name at 255 characters; a 260-character report name yields a
            ' 255-character name that loses its "] - Use" ending.
            objOCD_ReportUse.Name = Microsoft.VisualBasic.Left(("Report - [" & ReportName & "] - Use"), 255)
            objOCD_ReportUse.ObjectId = ReportId
            objOCD_ReportUse.ObjectTypeId = 6
            objOCD_ReportUse.FunctionId = 10107
            objOCD_ReportUse.Restrictive = 1
            ' Save must run before ID is read, so that the appended ID is the one of the new
            ' record.
            objOCD_ReportUse.Save()
            gArrReportUseControlDefinitionIds.Add(objOCD_ReportUse.ID)
        Else
            gArrReportUseControlDefinitionIds.Add(CType(arrResult(0), clsObjectControlDefinition).ID)
        End If

        'Container restrictive OCD
        Dim objOCD_Container As New clsObjectControlDefinition(Main.GetConfigSVDConnectionString)
        ' This is the same type and function pair that GetContainerOCDArray loads in bulk, so a
        ' container created here is found there on the next LoadReportList.
        Dim filter_Container As FENVELIN.CDataEntityFilter = objOCD_Container.GetNewFilter
        filter_Container.AddExpression(Nothing, New FENVELIN.CDataEntityProperty("ObjectId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), ContainerId)
        filter_Container.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("ObjectTypeId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), 3)
        filter_Container.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("FunctionId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), 10301)
        arrResult = objOCD_Container.GetListOf(filter_Container)
        If arrResult.Count = 0 Then
            ' ContainerId is concatenated as its decimal text, e.g. 17 gives "Container ID [17] -
            ' Use in Report".
            objOCD_Container.Name = Microsoft.VisualBasic.Left("Container ID [" & ContainerId & "] - Use in Report", 255)
            objOCD_Container.ObjectId = ContainerId
            objOCD_Container.ObjectTypeId = 3
            objOCD_Container.FunctionId = 10301
            objOCD_Container.Restrictive = 1
            objOCD_Container.Save()
            gArrReportContainerControlDefinitionIds.Add(objOCD_Container.ID)
        Else
            gArrReportContainerControlDefinitionIds.Add(CType(arrResult(0), clsObjectControlDefinition).ID)
        End If

        ' Releases the local references; the IDs have already been copied into the global lists.
        arrResult = Nothing
        filter_Container = Nothing
        objOCD_Container = Nothing

        filter_ReportUse = Nothing
        objOCD_ReportUse = Nothing
    End Sub

    ''' <summary>
    ''' For every row of the "groups" table returned by GetSolutionTypes, ensures one restrictive
    ''' definition (ObjectTypeId 5, FunctionId 10201), then ensures an entity exists that links that
    ''' definition to each role. Roles are read once before the loop and reused for every folder.
    ''' </summary>
    Private Sub EnsureFolderObjectControlDefinitionsAndEntities()
        Dim solutionTypeDV As DataView = (New GARMEFEN.CSAASManager).GetSolutionTypes.Tables("groups").DefaultView
        Dim roleArray As ArrayList = New clsRole(Main.GetConfigSVDConnectionString).GetListOf
        Dim objectControlEntity As clsObjectControlEntity
        Dim folderIndex As Integer
        For folderIndex = 0 To solutionTypeDV.Count - 1

            ' Each row must have an ID that converts to Integer and a Name that converts to
            ' String; a DBNull in either makes the conversion throw.
            Dim objectIdAsLong As Integer = CInt(solutionTypeDV.Item(folderIndex).Item("ID"))
            Dim solutionTypeName As String = CStr(solutionTypeDV.Item(folderIndex).Item("Name"))
            Dim objectTypeId As Integer = 5
            Dim functionId As Integer = 10201
            Dim isRestrictive As Integer = 1
            ' Shared by the definition and its entities; an ID of 4 with name "Sales" gives
            ' "Folder Id [4] - [Sales] : Allow All".
            Dim acluserName As String = "Folder Id [" & objectIdAsLong & "] - [" & solutionTypeName & "] : Allow All"
            Dim objectControlDef As New clsObjectControlDefinition(Main.GetConfigSVDConnectionString)
            Dim ocdFilter As FENVELIN.CDataEntityFilter = objectControlDef.GetNewFilter
            ocdFilter.AddExpression(Nothing, New FENVELIN.CDataEntityProperty("ObjectId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), objectIdAsLong)
            ocdFilter.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("ObjectTypeId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), objectTypeId)
            ocdFilter.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("FunctionId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), functionId)
            ' Unlike EnsureObjectControlDefinitions, this search also filters on Restrictive = 1,
            ' so a non-restrictive definition for the same folder is not reused.
            ocdFilter.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("Restrictive"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), isRestrictive)
            Dim arrResult As ArrayList = objectControlDef.GetListOf(ocdFilter)
            Dim ocdId As Integer

            ' One match or several both reuse the first result; only zero matches creates a new
            ' record.
            If arrResult.Count = 1 Then
                ocdId = CInt(CType(arrResult(0), clsObjectControlDefinition).ID)
            Else
                If arrResult.Count < 1 Then
                    objectControlDef.Name = acluserName
                    objectControlDef.ObjectId = objectIdAsLong
                    objectControlDef.ObjectTypeId = objectTypeId
                    objectControlDef.FunctionId = functionId
                    objectControlDef.Restrictive = isRestrictive
                    ' Save fills in ID, which becomes the AclId that every role entity below
                    ' points to.
                    objectControlDef.Save()
                    ocdId = CInt(objectControlDef.ID)
                Else
                    ocdId = CInt(CType(arrResult(0), clsObjectControlDefinition).ID)
                End If
            End If

            ocdFilter = Nothing
            arrResult = Nothing
            objectControlDef = Nothing

            ' Each role gets its own new entity object, so a Save for one role never reuses the
            ' state left by the role before it.
            For Each roleItem As clsRole In roleArray
                objectControlEntity = New clsObjectControlEntity(Main.GetConfigSVDConnectionString)
                Dim ocEntityFilter As FENVELIN.CDataEntityFilter = objectControlEntity.GetNewFilter
                ocEntityFilter.AddExpression(Nothing, New FENVELIN.CDataEntityProperty("AclId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), ocdId)
                ocEntityFilter.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("RoleId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), roleItem.ID)

                Dim arrResult2 As ArrayList = objectControlEntity.GetListOf(ocEntityFilter)

                ' An entity is added only when no entity for this definition and role exists yet,
                ' so running this again adds nothing new.
                If arrResult2.Count < 1 Then
                    objectControlEntity.AclId = ocdId
                    objectControlEntity.RoleId = CInt(roleItem.ID)
                    objectControlEntity.Name = acluserName
                    objectControlEntity.Save()
                End If
                ocEntityFilter = Nothing
            Next
            objectControlEntity = Nothing
        Next
        roleArray = Nothing
        solutionTypeDV = Nothing
    End Sub

#End Region

#Region "Tree Roles Methods"

    ''' <summary>
    ''' Without a tenant code, lists every role through clsRole and also applies the IsDCSStartMode
    ''' filter. With a tenant code, reads only that tenant's roles by SQL, sorted by name, and does
    ''' not apply the DCS filter. Both paths hide roles through IsHiddenRole and pick the node kind
    ''' the same way.
    ''' </summary>
    Private Sub LoadRoleTree()
        If gStrTenantCode = vbNullString Then
            Dim roleArray As ArrayList = New clsRole(Main.GetConfigSVDConnectionString).GetListOf
            For Each roleItem As clsRole In roleArray
                Dim roleCanBeAdded As Boolean = False
                If (Not IsHiddenRole((roleItem.Name))) Then
                    ' In DCS start mode only roles whose DCSRole flag is set are shown; otherwise
                    ' every role that is not hidden is shown.
                    If IsDCSStartMode() Then
                        roleCanBeAdded = roleItem.DCSRole
                    Else
                        roleCanBeAdded = True
                    End If
                    If roleCanBeAdded Then

                        Dim isAdmin As Boolean = False

                        ' A role counts as admin only when all four access modes equal 2; any
                        ' other value in any one of them makes it an ordinary node.
                        If roleItem.AccessMode = 2 And roleItem.ObjectAccessMode = 2 And roleItem.AdminAccessMode = 2 And roleItem.AdminObjectAccessMode = 2 Then
                            isAdmin = True
                        End If

                        If isAdmin Then
                            SetProperty(treeRoles, PropertyTypes.AddTreeNodeAdmin, roleItem.ID, roleItem.Name)
                        Else
                            ' Under IsAllaRixBI, the "users" role is inserted as a priority node
                            ' instead of being appended. The name check ignores case.
                            If IsAllaRixBI() And roleItem.Name.ToLower = "users" Then
                                SetProperty(treeRoles, PropertyTypes.InsertPriorityTreeNode, roleItem.ID, roleItem.Name)
                            Else
                                SetProperty(treeRoles, PropertyTypes.AddTreeNode, roleItem.ID, roleItem.Name)
                            End If
                        End If
                    End If
                End If
            Next
            roleArray = Nothing
        Else
            Dim data As New FENVELIN.CData(GetConfigSVDConnectionString)
            ' Single quotes in the tenant code are doubled, so O'Hare becomes O''Hare and the
            ' value stays inside the SQL string literal. Column order matters: the reader below
            ' reads fields 0 to 5 by position.
            Dim sql As String = "SELECT role.id, role.name, role.access_mode, role.object_access_mode, role.admint_access_mode, role.admint_object_access_mode FROM role INNER JOIN (tenant INNER JOIN tenant_roles ON tenant.id = tenant_roles.tenant_id) ON role.id = tenant_roles.role_id WHERE (((tenant.code)='" & gStrTenantCode.Replace("'", "''") & "')) ORDER BY role.name"

            ' Using disposes the reader first and then the connection, even if adding a node
            ' throws.
            Using objConnection As IDbConnection = data.Connection, objReader As IDataReader = data.GetDataReader(sql)
            Dim roleCanBeAdded As Boolean
            While objReader.Read
                ' The role ID stays text here and is passed to SetProperty as a string, while the
                ' other path passes roleItem.ID.
                Dim strId As String = CStr(objReader.GetValue(0))
                Dim strName As String = CStr(objReader.GetValue(1))
                roleCanBeAdded = False
                If (Not IsHiddenRole(strName)) Then
                    ' These four values are read only for roles that are not hidden and must not
                    ' be DBNull, or CInt throws.
                    Dim accessMode As Integer = CInt(objReader.GetValue(2))
                    Dim objectAccessMode As Integer = CInt(objReader.GetValue(3))
                    Dim admintAccessMode As Integer = CInt(objReader.GetValue(4))
                    Dim admintObjectAccessMode As Integer = CInt(objReader.GetValue(5))

                    Dim isAdmin As Boolean = False

                    If accessMode = 2 And objectAccessMode = 2 And admintAccessMode = 2 And admintObjectAccessMode = 2 Then
                        isAdmin = True
                    End If

                    If isAdmin Then
                        SetProperty(treeRoles, PropertyTypes.AddTreeNodeAdmin, strId, strName)
                    Else
                        If IsAllaRixBI() And strName.ToLower = "users" Then
                            SetProperty(treeRoles, PropertyTypes.InsertPriorityTreeNode, strId, strName)
                        Else
                            SetProperty(treeRoles, PropertyTypes.AddTreeNode, strId, strName)
                        End If
                    End If
                End If
            End While
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Hides built-in roles by name, ignoring case. "administrators" shows only under IsAllaRixBI,
    ''' IsBICore or IsMAS90200; the two report roles show only under IsBICore or IsMAS90200.
    ''' </summary>
    Private Function IsHiddenRole(ByVal Name As String) As Boolean
        ' Names outside these three cases are never hidden, whatever mode is active.
        Select Case Name.ToLower
            Case "administrators"
                Return Not (IsAllaRixBI() Or IsBICore() Or IsMAS90200())
            Case "report users"
                Return Not (IsBICore() Or IsMAS90200())
            Case "report writers"
                Return Not (IsBICore() Or IsMAS90200())
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Returns True only for "administrators" or "users", in any letter case.
    ''' </summary>
    Private Function IsRaltazaRole(ByVal Name As String) As Boolean
        Select Case Name.ToLower
            Case "administrators"
                Return True
            Case "users"
                Return True
            Case Else
                Return False
        End Select
    End Function
#End Region

#Region "Lst Users Methods"

    ''' <summary>
    ''' Clears the list and both of its parallel arrays first, so item i, gArrUserIds(i) and
    ''' gArrUserAssignIds(i) always describe the same user. With a tenant code the users come from
    ''' SQLGetUserList; otherwise every clsUser record is used.
    ''' </summary>
    Private Sub LoadUserList()
        SetProperty(lstUsers, PropertyTypes.ClearList, Nothing, Nothing)
        gArrUserIds.Clear()
        gArrUserAssignIds.Clear()
        If gStrTenantCode <> vbNullString Then
            ' SQLGetUserList returns four ArrayLists read at the same index: IDs, names, user
            ' types and type IDs; they must be the same length.
            Dim arrData As ArrayList() = SQLGetUserList()
            Dim arrIds As ArrayList = arrData(0)
            Dim arrNames As ArrayList = arrData(1)
            Dim arrUserType As ArrayList = arrData(2)
            Dim arrTypeId As ArrayList = arrData(3)

            For i As Integer = 0 To arrIds.Count - 1
                AddUserEntry(CLng(arrIds(i)), CStr(arrNames(i)), CLng(arrUserType(i)), CInt(arrTypeId(i)))
            Next
        Else
            Dim arrUsers As ArrayList = New clsUser(Main.GetConfigSVDConnectionString).GetListOf
            For Each objUser As clsUser In arrUsers
                AddUserEntry(objUser.ID, objUser.Name, objUser.UserType, objUser.TypeId)
            Next
            arrUsers = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Adds a user to the list and both parallel arrays together, or to none of them. In DCS start
    ''' mode only UserType 1 passes. A user named "administrator" (any case) with TypeId 0 is always
    ''' left out.
    ''' </summary>
    Private Sub AddUserEntry(ByVal Id As Long, ByVal Name As String, ByVal UserType As Long, ByVal TypeId As Integer)

        Dim userCanBeAdded As Boolean = False

        If IsDCSStartMode() Then
            userCanBeAdded = (UserType = 1)
        Else
            userCanBeAdded = True
        End If

        If Name.ToLower & "" = "administrator" And TypeId = 0 Then
            userCanBeAdded = False
        End If

        If userCanBeAdded Then
            SetProperty(lstUsers, PropertyTypes.AddListItem, Name, Nothing)
            gArrUserIds.Add(Id)
            ' An empty string means the user has no role assignment yet; LoadUserListState
            ' replaces it with the assignment's ID.
            gArrUserAssignIds.Add("")
        End If

    End Sub
#End Region

#Region "Lst Reports Methods"

    ''' <summary>
    ''' Rebuilds the report list with nine parallel arrays. The SQLLoad calls run first, then each
    ''' definition type is loaded once, and every report is matched to its definitions in memory
    ''' instead of by one query per report. SQLLoadRoleEntities runs last, after every array has one
    ''' entry per report.
    ''' </summary>
    Private Sub LoadReportList()
        SetProperty(lstReports, PropertyTypes.ClearList, Nothing, Nothing)
        gArrReportIds.Clear()
        gArrReportUseControlDefinitionIds.Clear()
        gArrReportUseControlEntityIds.Clear()
        gArrReportEditControlDefinitionIds.Clear()
        gArrReportEditControlEntityIds.Clear()
        gArrReportEditTemplateControlDefinitionIds.Clear()
        gArrReportEditTemplateControlEntityIds.Clear()
        gArrReportContainerControlDefinitionIds.Clear()
        gArrReportContainerControlEntityIds.Clear()
        'Load report control definitions & entities
        gFmLoadingPanel.ShowMessage(My.Resources.LOADING_DEFINITIONS)
        SQLLoadReportUseACLs()
        SQLLoadReportEditACLs()
        SQLLoadReportEditTemplateACLs()
        SQLLoadContainerACLs()
        SQLLoadFolderACLs()
        ' These arrays are consumed by GetReportOCDId, which removes each match it finds, so they
        ' are local and rebuilt on every load.
        Dim arrReportUseOCDs As ArrayList = GetReportOCDArray(modEnum.eSecuredActions.ReportUse)
        Dim arrReportEditOCDs As ArrayList = GetReportOCDArray(modEnum.eSecuredActions.ReportEdit)
        Dim arrEditTemplateOCDs As ArrayList = GetReportOCDArray(modEnum.eSecuredActions.ReportEditTemplate)
        Dim arrContainerOCDs As ArrayList = GetContainerOCDArray()
        'Load reports
        gFmLoadingPanel.ShowMessage(My.Resources.LOADING_REPORTS)
        ' SQLGetReportList returns IDs, group IDs and names as three ArrayLists read at the same
        ' index.
        Dim arrReportInfo As ArrayList() = SQLGetReportList()
        Dim arrIds As ArrayList = arrReportInfo(0)
        Dim arrGroupIds As ArrayList = arrReportInfo(1)

        Dim arrNames As ArrayList = arrReportInfo(2)
        Dim reportId, groupId As Long
        Dim reportName As String
        For i As Integer = 0 To arrIds.Count - 1
            reportId = CLng(arrIds(i))
            groupId = CLng(arrGroupIds(i))
            reportName = CStr(arrNames(i))
            ' With the sort field "ID" the ID is shown first, e.g. report 12 "Sales" becomes "[12]
            ' Sales"; otherwise only the name is shown.
            If gStrReportSortField = "ID" Then
                SetProperty(lstReports, PropertyTypes.AddListItem, "[" & CStr(reportId) & "] " & reportName, Nothing)
            Else
                SetProperty(lstReports, PropertyTypes.AddListItem, reportName, Nothing)
            End If
            gArrReportIds.Add(reportId)
            ' Entity IDs start as empty strings at the report's index and are filled later for the
            ' selected role.
            gArrReportUseControlEntityIds.Add("")
            gArrReportEditControlEntityIds.Add("")
            gArrReportEditTemplateControlEntityIds.Add("")
            gArrReportContainerControlEntityIds.Add("")
            ' A report with no matching definition gets 0, because GetReportOCDId returns Nothing
            ' as a Long.
            gArrReportUseControlDefinitionIds.Add(GetReportOCDId(CInt(reportId), arrReportUseOCDs))
            gArrReportEditControlDefinitionIds.Add(GetReportOCDId(CInt(reportId), arrReportEditOCDs))
            gArrReportEditTemplateControlDefinitionIds.Add(GetReportOCDId(CInt(reportId), arrEditTemplateOCDs))
            ' The container definition is looked up by the report's group ID, not by its report
            ' ID.
            gArrReportContainerControlDefinitionIds.Add(GetContainerOCDId(CInt(groupId), arrContainerOCDs))
        Next
        gFmLoadingPanel.ShowMessage(My.Resources.CONFIGURING_METADATA)
        SQLLoadRoleEntities()
    End Sub

    ''' <summary>
    ''' Loads every definition with ObjectTypeId 6 and the given function, for all reports at once.
    ''' The caller matches them to reports by ObjectId.
    ''' </summary>
    Private Function GetReportOCDArray(ByVal FunctionID As modEnum.eSecuredActions) As ArrayList
        Dim objOCD As New clsObjectControlDefinition(Main.GetConfigSVDConnectionString)
        Dim filter_ReportUse As FENVELIN.CDataEntityFilter = objOCD.GetNewFilter
        filter_ReportUse.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("ObjectTypeId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), 6)
        filter_ReportUse.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("FunctionId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), CInt(FunctionID))
        Return objOCD.GetListOf(filter_ReportUse)
    End Function

    ''' <summary>
    ''' Returns the ID of the first definition whose ObjectId equals ReportId and removes it from
    ''' Array, so later searches scan fewer items. Returning straight after Remove ends the For Each
    ''' before the changed list is enumerated again. With no match it returns 0.
    ''' </summary>
    Private Function GetReportOCDId(ByVal ReportId As Integer, ByRef Array As ArrayList) As Long
        For Each objOCD As clsObjectControlDefinition In Array
            If objOCD.ObjectId = ReportId Then
                Array.Remove(objOCD)
                Return objOCD.ID
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every container definition with the same type and function pair (3 and 10301) that
    ''' EnsureObjectControlDefinitions creates.
    ''' </summary>
    Private Function GetContainerOCDArray() As ArrayList
        Dim objOCD As New clsObjectControlDefinition(Main.GetConfigSVDConnectionString)
        Dim filter_ReportUse As FENVELIN.CDataEntityFilter = objOCD.GetNewFilter
        filter_ReportUse.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("ObjectTypeId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), 3)
        filter_ReportUse.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("FunctionId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), 10301)
        Return objOCD.GetListOf(filter_ReportUse)
    End Function

    ''' <summary>
    ''' Unlike GetReportOCDId it leaves the match in Array, so several reports with the same group
    ''' ID all get the same container definition ID. Returns 0 when nothing matches.
    ''' </summary>
    Private Function GetContainerOCDId(ByVal ContainerId As Integer, ByRef Array As ArrayList) As Long
        For Each objOCD As clsObjectControlDefinition In Array
            If objOCD.ObjectId = ContainerId Then
                Return objOCD.ID
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region "Load List States"

    ''' <summary>
    ''' Sets the user checkboxes either all on, or to the assignments of the role selected in
    ''' treeRoles. In the assignment case it also stores each assignment ID at the user's index in
    ''' gArrUserAssignIds. It then syncs the select-all checkbox and selects the first item. Tag is
    ''' CONST_AppDriven while ClearCheckedItems runs; otherwise it holds the caller's App_Driven
    ''' choice.
    ''' </summary>
    Private Sub LoadUserListState(Optional ByVal All As Boolean = False, Optional ByVal App_Driven As Boolean = True)

        If App_Driven Then
            lstUsers.Tag = CONST_AppDriven
        Else
            lstUsers.Tag = ""
        End If

        If All Then
            For index As Integer = 0 To lstUsers.Items.Count - 1
                If lstUsers.GetItemChecked(index) = False Then
                    lstUsers.SetItemChecked(index, True)
                End If
            Next
        Else
            lstUsers.Tag = CONST_AppDriven
            ClearCheckedItems(lstUsers)
            If App_Driven Then
                lstUsers.Tag = CONST_AppDriven
            Else
                lstUsers.Tag = ""
            End If

            Dim objRoleAssign As New clsRoleAssign(Main.GetConfigSVDConnectionString)
            Dim AssignFilter As FENVELIN.CDataEntityFilter = objRoleAssign.GetNewFilter
            ' Requires a selected node whose Name is a numeric role ID; the role ID is the node's
            ' Name.
            AssignFilter.AddExpression(Nothing, New FENVELIN.CDataEntityProperty("RoleId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), CInt(treeRoles.SelectedNode.Name))
            Dim arrResult_Assign As ArrayList = objRoleAssign.GetListOf(AssignFilter)
            Dim objIndex As Integer
            For Each objRoleAssignItem As clsRoleAssign In arrResult_Assign

                If objRoleAssignItem.RoleId = CDbl(treeRoles.SelectedNode.Name) Then
                    ' Assignments for users that are not in the list, such as those left out by
                    ' AddUserEntry, give -1 and are skipped.
                    objIndex = gArrUserIds.IndexOf(CLng(objRoleAssignItem.AccesorId))
                    If objIndex >= 0 Then
                        lstUsers.SetItemChecked(objIndex, True)
                        gArrUserAssignIds.Item(objIndex) = objRoleAssignItem.ID
                    End If
                End If
            Next
            AssignFilter = Nothing
            arrResult_Assign = Nothing

        End If
        'Set All_Check box
        lstUsers.Tag = CONST_AppDriven
        ' Checked only when every item is checked, e.g. 3 of 3 gives True and caption 1, while 2
        ' of 3 gives False and caption 2; an empty list counts as all checked.
        chkAllUsers.Checked = CBool(IIf(lstUsers.CheckedItems.Count = lstUsers.Items.Count, True, False))
        chkAllUsers.Text = CStr(IIf((lstUsers.CheckedItems.Count = lstUsers.Items.Count), My.Resources.SELECT_ALL_CHECKBOX_CAPTION1, My.Resources.SELECT_ALL_CHECKBOX_CAPTION2))
        ' Tag is reset to "" here and after setting SelectedIndex, whatever App_Driven was.
        lstUsers.Tag = ""

        If lstUsers.Items.Count > 0 Then lstUsers.SelectedIndex = 0

        lstUsers.Tag = ""
    End Sub

    ''' <summary>
    ''' Works like LoadUserListState, but SQLLoadReportListState does the per-role checking. If no
    ''' role node is selected, it exits after clearing the checks and resetting Tag, leaving
    ''' chkAllReports and the selection unchanged.
    ''' </summary>
    Private Sub LoadReportListState(Optional ByVal All As Boolean = False, Optional ByVal App_Driven As Boolean = True)
        If App_Driven Then
            lstReports.Tag = CONST_AppDriven
        Else
            lstReports.Tag = ""
        End If
        If All Then
            For index As Integer = 0 To lstReports.Items.Count - 1
                If lstReports.GetItemChecked(index) = False Then
                    lstReports.SetItemChecked(index, True)
                End If
            Next
        Else
            lstReports.Tag = CONST_AppDriven
            ClearCheckedItems(lstReports)
            If App_Driven Then
                lstReports.Tag = CONST_AppDriven
            Else
                lstReports.Tag = ""
            End If

            If IsNothing(treeRoles.SelectedNode) Then
                lstReports.Tag = ""
                Exit Sub
            End If
            ' The selected node's Name must be a numeric role ID for CInt to succeed.
            SQLLoadReportListState(CInt(treeRoles.SelectedNode.Name))

        End If
        'Set All_Check box
        lstReports.Tag = CONST_AppDriven
        chkAllReports.Checked = CBool(IIf(lstReports.CheckedItems.Count = lstReports.Items.Count, True, False))
        chkAllReports.Text = CStr(IIf((lstReports.CheckedItems.Count = lstReports.Items.Count), My.Resources.SELECT_ALL_CHECKBOX_CAPTION1, My.Resources.SELECT_ALL_CHECKBOX_CAPTION2))
        lstReports.Tag = ""

        If lstReports.Items.Count > 0 Then lstReports.SelectedIndex = 0

        lstReports.Tag = ""

    End Sub

    ''' <summary>
    ''' Checks reports for the selected role one entity at a time. For each entity whose definition
    ''' has ObjectTypeId 6, it records the entity ID at the report's index. It then queries for a
    ''' container entity of the same role on that report's container definition.
    ''' </summary>
    Private Sub OldLoadReportListState()
        Dim objOCE As New clsObjectControlEntity(Main.GetConfigSVDConnectionString)
        Dim ReportEntityFilter As FENVELIN.CDataEntityFilter = objOCE.GetNewFilter
        ReportEntityFilter.AddExpression(Nothing, New FENVELIN.CDataEntityProperty("RoleId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), CInt(treeRoles.SelectedNode.Name))
        Dim arrResult As ArrayList = objOCE.GetListOf(ReportEntityFilter)

        'Load Report Use Permissions
        Dim objOCD As clsObjectControlDefinition
        Dim reportIndex As Integer
        Dim objSubOCE As clsObjectControlEntity
        Dim containerOCDId As Integer
        For Each objOCEItem As clsObjectControlEntity In arrResult

            objOCD = New clsObjectControlDefinition(Main.GetConfigSVDConnectionString)
            ' Each entity fetches its own definition by AclId, so this costs one query per entity
            ' plus one more per matched report.
            objOCD.GetByID(CLng(objOCEItem.AclId))
            If objOCD.ObjectTypeId = 6 Then
                reportIndex = gArrReportIds.IndexOf(CLng(objOCD.ObjectId))
                If reportIndex >= 0 Then
                    lstReports.SetItemChecked(reportIndex, True)
                    gArrReportUseControlEntityIds.Item(reportIndex) = objOCEItem.ID

                    'Load Container Component Link Permissions
                    containerOCDId = CInt(gArrReportContainerControlDefinitionIds.Item(reportIndex))
                    objSubOCE = New clsObjectControlEntity(Main.GetConfigSVDConnectionString)
                    Dim subFilter As FENVELIN.CDataEntityFilter = objSubOCE.GetNewFilter
                    subFilter.AddExpression(Nothing, New FENVELIN.CDataEntityProperty("RoleId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), CInt(treeRoles.SelectedNode.Name))
                    subFilter.AddExpression(New FENVELIN.CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.Ande), New FENVELIN.CDataEntityProperty("AclId"), New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.Equal), containerOCDId)
                    Dim subArr As ArrayList = objSubOCE.GetListOf(subFilter)
                    If subArr.Count > 0 Then
                        gArrReportContainerControlEntityIds.Item(reportIndex) = CType(subArr(0), clsObjectControlEntity).ID
                    End If
                    subFilter = Nothing
                End If
            End If
        Next

        'Set All_Check box
        lstReports.Tag = CONST_AppDriven
        ' Compares the count of all entities for the role, not only the report ones, against the
        ' number of list items.
        chkAllReports.Checked = CBool(IIf(arrResult.Count = lstReports.Items.Count, True, False))
        lstReports.Tag = ""

        ReportEntityFilter = Nothing
        arrResult = Nothing
    End Sub

#End Region

#Region "Load Function State"

    ''' <summary>
    ''' Shows the selected role's UsersCanEdit flag in chkAllowEdit; does nothing when no role node
    ''' is selected.
    ''' </summary>
    Private Sub LoadFunctionState(Optional ByVal App_Driven As Boolean = True)
        If IsNothing(treeRoles.SelectedNode) Then Exit Sub

        If App_Driven Then
            chkAllowEdit.Tag = CONST_AppDriven
        Else
            chkAllowEdit.Tag = ""
        End If
        Dim strRoleID As String = treeRoles.SelectedNode.Name
        Dim objRole As clsRole
        Try
            objRole = New clsRole(Main.GetConfigSVDConnectionString)
            ' The checkbox changes only when GetByID finds the role; otherwise it keeps its
            ' previous state.
            If objRole.GetByID(CLng(strRoleID)) Then
                chkAllowEdit.Checked = objRole.UsersCanEdit
            End If
        Catch ex As Exception
            ' Any failure, including a node Name that is not numeric, is passed to AppErrorHandler
            ' as its message, and the method goes on to reset Tag.
            AppErrorHandler(ex.Message)
        Finally
            objRole = Nothing
        End Try

        chkAllowEdit.Tag = ""

    End Sub

#End Region

End Class
