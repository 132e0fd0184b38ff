' Manages users, tenants and roles in a security repository through data-entity classes. Each
' operation opens those classes with a connection string built from RepositoryPath. EnsureTenant
' creates a tenant by code when none exists and gives it two default roles. CreateUser and
' DeleteUser add or remove a user together with its role assignment and tenant-accessor link, and
' GetUserNames loads user names into the shared Users array and returns them. A tenant code is
' resolved to an ID, with -1 meaning no tenant, and that tenant's accessor rows limit user queries
' to its members.
Imports System.IO
Imports FENVELIN
Imports Evdavia.NET.WebComponents.EditPages.ViewModel

Public Class SecurityManager

#Region "Properties"

#Region "Private Variables"
    ''' <summary>
    ''' Holds either an ODBC connection string beginning with Driver= or a database file path.
    ''' GetConnectionString reads it on every call, so a new value applies to the next operation.
    ''' </summary>
    Private gStrRepositoryPath As String
    ''' <summary>
    ''' Holds the names from the latest LoadUsers. It is Nothing when that load found no users, and
    ''' keeps its earlier contents when the load fails before the copy step.
    ''' </summary>
    Private gLstUsers() As String
#End Region

    Public Property RepositoryPath() As String
        Get
            Return gStrRepositoryPath
        End Get
        Set(ByVal Value As String)
            gStrRepositoryPath = Value
        End Set
    End Property

    Private Property Users() As String()
        Get
            Return gLstUsers
        End Get
        Set(ByVal Value As String())
            gLstUsers = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Stores the path only. Nothing is opened or checked until a method needs a connection, and an
    ''' empty path then raises an exception.
    ''' </summary>
    Public Sub New(ByVal RepositoryPath As String)
        Me.RepositoryPath = RepositoryPath
    End Sub

    ''' <summary>
    ''' Searches for tenants whose Code equals TenantCode. When that list is Nothing or empty, it
    ''' saves a new tenant with both Name and Code set to the code, then adds default roles using
    ''' the ID that Save assigned. An existing tenant is left unchanged. Errors, including an unset
    ''' repository path, end in a message box and do not reach the caller.
    ''' </summary>
    Public Sub EnsureTenant(ByVal TenantCode As String)

        Dim svrTenant As clGeneral.cTenant
        Try
            Dim blnCreateTenant As Boolean = False
            svrTenant = New clGeneral.cTenant(GetConnectionString)
            Dim svrFilter As CDataEntityFilter = svrTenant.GetNewFilter
            Dim svrTenants As ArrayList

            svrFilter.AddExpression(Nothing, New CDataEntityProperty("Code"), New CDEExprOperator(CDEExprOperator.Types.Equal), TenantCode)
            svrTenants = svrTenant.GetListOf(svrFilter)

            If Not svrTenants Is Nothing Then
                If svrTenants.Count < 1 Then
                    blnCreateTenant = True
                End If
            Else
                blnCreateTenant = True
            End If

            If blnCreateTenant Then
                ' A new entity performs the insert; the one that ran the search is not reused.
                svrTenant = New clGeneral.cTenant(GetConnectionString)
                svrTenant.Name = TenantCode
                svrTenant.Code = TenantCode
                svrTenant.Save()
                CreateDefaultRoleRecords(svrTenant.ID)
            End If
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        Finally
            svrTenant = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves two roles, Administrators and Users, and links each one to TenantID through a
    ''' tenant-role record. The roles differ only in ObjectAccessMode, which is ExplicitGrant for
    ''' Users and ExplicitRevoke for Administrators. Every other mode is ExplicitRevoke, and both
    ''' roles get manager access 1. Exceptions are not caught here: inside EnsureTenant they end at
    ''' its handler, while a direct caller receives them.
    ''' </summary>
    Public Sub CreateDefaultRoleRecords(ByVal TenantID As Long)
        Dim svrRole As clGeneral.clsRole
        Dim lngRoleID As Long

        svrRole = New clGeneral.clsRole(GetConnectionString)
        With svrRole
            .Name = "Administrators"
            .AccessMode = eAccessMode.ExplicitRevoke
            .ObjectAccessMode = eAccessMode.ExplicitRevoke
            .AdminAccessMode = eAccessMode.ExplicitRevoke
            .AdminObjectAccessMode = eAccessMode.ExplicitRevoke
            .Extra1 = 0
            .OlapManagerAccess = 1
            .ETLManagerAccess = 1
            .Save()
        End With
        lngRoleID = svrRole.ID
        ' A role whose ID is still -1 after Save gets no tenant link.
        If lngRoleID <> -1 Then
            Dim svrTeanantRoles As clGeneral.cTenantRole
            svrTeanantRoles = New clGeneral.cTenantRole(GetConnectionString)
            With svrTeanantRoles
                .TenantId = TenantID
                .RoleId = lngRoleID
                .Save()
            End With
        End If
        svrRole = Nothing


        svrRole = New clGeneral.clsRole(GetConnectionString)
        With svrRole
            .Name = "Users"
            .AccessMode = eAccessMode.ExplicitRevoke
            .ObjectAccessMode = eAccessMode.ExplicitGrant
            .AdminAccessMode = eAccessMode.ExplicitRevoke
            .AdminObjectAccessMode = eAccessMode.ExplicitRevoke
            .Extra1 = 0
            .OlapManagerAccess = 1
            .ETLManagerAccess = 1
            .Save()
        End With
        lngRoleID = svrRole.ID
        If lngRoleID <> -1 Then
            Dim svrTeanantRoles As clGeneral.cTenantRole
            svrTeanantRoles = New clGeneral.cTenantRole(GetConnectionString)
            With svrTeanantRoles
                .TenantId = TenantID
                .RoleId = lngRoleID
                .Save()
            End With
        End If
        svrRole = Nothing

    End Sub

    ''' <summary>
    ''' Deletes every user named UserName among the tenant's members, or among all users when no
    ''' tenant is resolved. It then removes the tenant-accessor rows and role assignments of the
    ''' deleted IDs. A code that matches no tenant leaves the ID at -1, so the name is matched
    ''' against all users. A tenant with no accessors matches nobody. GetTenantIDFromCode runs
    ''' before the Try, so its exceptions reach the caller.
    ''' </summary>
    Public Sub DeleteUser(ByVal UserName As String, Optional ByVal TenantCode As String = "")
        Dim lngTenantID As Long = -1
        If Not String.IsNullOrEmpty(TenantCode) Then
            lngTenantID = GetTenantIDFromCode(TenantCode)
        End If

        Dim lstTenantAccesors As ArrayList = Nothing
        Dim svrUser As clsUser
        Dim lstUsers As ArrayList = Nothing
        Try

            If lngTenantID <> -1 Then
                lstTenantAccesors = GetTenantAccesorArray(lngTenantID)
            End If

            svrUser = New clsUser(GetConnectionString)
            ' Nothing here means the search has no tenant scope, so the full user list is
            ' searched.
            If lstTenantAccesors Is Nothing Then
                lstUsers = svrUser.GetListOf()
            ElseIf lstTenantAccesors.Count > 0 Then
                Dim svrFilter As CDataEntityFilter = svrUser.GetNewFilter
                LoadTenantAccesorFilter(lstTenantAccesors, svrFilter)
                lstUsers = svrUser.GetListOf(svrFilter)
                svrFilter = Nothing
            End If

            If Not lstUsers Is Nothing Then
                Dim lstDeletedUsers As ArrayList = New ArrayList
                ' Each match is deleted, so every user with that name in scope is removed, not
                ' just the first.
                For Each objUser As clsUser In lstUsers
                    If objUser.Name = UserName Then
                        lstDeletedUsers.Add(objUser.ID)
                        objUser.DeleteCurrent()
                    End If
                Next

                If lstDeletedUsers.Count > 0 Then

                    'Delete Tenant Accesor Arrays
                    If lstTenantAccesors IsNot Nothing Then
                        ' Accessor rows exist only when a tenant scoped the search, so an unscoped
                        ' delete leaves accessor rows alone.
                        For Each accesor As cTenantAccesor In lstTenantAccesors
                            For Each lngDeletedID As Long In lstDeletedUsers
                                If accesor.AccesorId = lngDeletedID Then
                                    accesor.DeleteCurrent()
                                    ' Each accessor row holds a single AccesorId, so once it
                                    ' matches one deleted ID no other ID can match it.
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                    ' Loads all role assignments without a filter and compares them in memory. For
                    ' example, deleting IDs 7 and 12 removes every assignment whose AccesorId is 7
                    ' or 12.
                    Dim lstRoleAssigns As ArrayList = (New clsRoleAssign(GetConnectionString)).GetListOf()
                    For Each role As clsRoleAssign In lstRoleAssigns
                        For Each user As Long In lstDeletedUsers
                            If role.AccesorId = user Then
                                role.DeleteCurrent()
                            End If
                        Next
                    Next
                    lstRoleAssigns = Nothing
                End If
                lstDeletedUsers = Nothing
            End If

        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        Finally
            lstUsers = Nothing
            svrUser = Nothing
            lstTenantAccesors = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Creates a user named UserName unless one already exists in scope, then assigns the user to
    ''' RoleName and, when a tenant was resolved, links the user to that tenant. It returns the new
    ''' user's ID, or -1 when the user already exists or an error is caught before the save. Without
    ''' a tenant, a user with that name anywhere counts as existing. With a tenant, only a
    ''' same-named user among that tenant's accessors counts, so the same name can be created again
    ''' for another tenant.
    ''' </summary>
    Public Function CreateUser(ByVal UserName As String, ByVal RoleName As String, Optional ByVal DefaultPassword As String = "", Optional ByVal TenantCode As String = "") As Long
        Dim lngTenantID As Long = -1
        If Not String.IsNullOrEmpty(TenantCode) Then
            lngTenantID = GetTenantIDFromCode(TenantCode)
        End If

        Dim lstUsers As ArrayList
        Dim lstTenantRoles As ArrayList
        Dim svrUser As clsUser
        Dim svrRole As clsRole
        Dim svrFilter As CDataEntityFilter
        Dim lngUserID As Long = -1
        Dim lngRoleID As Long

        Try
            svrUser = New clsUser(GetConnectionString)
            svrFilter = svrUser.GetNewFilter()
            svrFilter.AddExpression(Nothing, New CDataEntityProperty("Name"), New CDEExprOperator(CDEExprOperator.Types.Equal), UserName)
            lstUsers = svrUser.GetListOf(svrFilter)
            Dim blnUserExists As Boolean = False

            If lngTenantID = -1 Then
                If lstUsers.Count > 0 Then
                    blnUserExists = True
                End If
            Else
                'We Will Need To Ensure We Have The Correct User Id By Got Through The Tenant Accesor Table
                Dim lstTenantAccesors As ArrayList
                lstTenantAccesors = GetTenantAccesorArray(lngTenantID)
                Dim blnUserFound As Boolean = False
                ' Stops at the first same-named user whose ID appears in the tenant's accessor
                ' rows. blnUserFound carries the inner Exit For out to the outer loop.
                For Each user As clsUser In lstUsers
                    For Each accesor As cTenantAccesor In lstTenantAccesors
                        If user.ID = accesor.AccesorId Then
                            blnUserExists = True
                            blnUserFound = True
                            Exit For
                        End If
                    Next
                    If blnUserFound Then Exit For
                Next
            End If

            If Not blnUserExists Then

                svrUser = New clsUser(GetConnectionString)
                With svrUser
                    .Name = UserName
                    .Password = DefaultPassword
                    ' New users are saved with TypeId 1, Barred 0 and DefaultPassword as passed
                    ' in, which is empty when omitted.
                    .TypeId = 1
                    .Barred = 0
                    .Save()
                End With
                lngUserID = svrUser.ID

                'Everything should now be in place in respect of the User. Now To Assign Them To A Role And Add Tenant Accesor Array If Applicable
                Dim lngNewRoleID As Long
                Dim lstRole As ArrayList
                ' The branch depends on TenantCode being non-empty, not on it resolving. Any
                ' non-empty code goes to GetRoleID, which looks only among roles linked to a
                ' tenant with that code.
                If TenantCode > "" Then
                    lngNewRoleID = GetRoleID(RoleName, TenantCode)
                Else
                    svrRole = New clsRole(GetConnectionString)
                    Dim svrRoleFilter As CDataEntityFilter = svrRole.GetNewFilter
                    svrRoleFilter.AddExpression(Nothing, New CDataEntityProperty("Name"), New CDEExprOperator(CDEExprOperator.Types.Equal), RoleName)
                    lstRole = svrRole.GetListOf(svrRoleFilter)
                    ' Without a tenant, the first role with that name is taken, whichever tenant
                    ' it belongs to. No match gives -1.
                    If lstRole.Count > 0 Then
                        lngNewRoleID = lstRole(0).ID
                    Else
                        lngNewRoleID = -1
                    End If
                    svrRoleFilter = Nothing
                End If

                ' When no role was found the assignment is skipped, but the user stays saved.
                If lngNewRoleID > -1 Then
                    Dim svrRoleAssign As clsRoleAssign = New clsRoleAssign(GetConnectionString)
                    With svrRoleAssign
                        .AccesorId = lngUserID
                        .RoleId = lngNewRoleID
                        ' Sets the assignment name to RoleName, a spaced hyphen and UserName, cut
                        ' to 255 characters; for example, Users and u1 give "Users - u1".
                        .Name = Left(RoleName & " - " & UserName, 255)
                        .Save()
                    End With
                End If

                'Finally add Tenant Acessor Array
                If lngTenantID <> -1 Then
                    Dim svrTenantAccess As cTenantAccesor
                    ' This link is what makes the user appear in tenant-scoped LoadUsers and
                    ' DeleteUser searches.
                    svrTenantAccess = New cTenantAccesor(GetConnectionString)
                    With svrTenantAccess
                        .AccesorId = lngUserID
                        .TenantId = lngTenantID
                        .Save()
                    End With
                End If

            End If
            svrFilter = Nothing

        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        Finally
            lstUsers = Nothing
            lstTenantRoles = Nothing
        End Try
        Return lngUserID
    End Function

    Private Sub TEMPSTUFF()

    End Sub

    ''' <summary>
    ''' Reloads before returning, and returns an empty array instead of Nothing when the load leaves
    ''' Users empty.
    ''' </summary>
    Public Function GetUserNames(Optional ByVal TenantCode As String = "") As String()
        RefreshUsers(TenantCode)
        If Users Is Nothing Then
            Return New String() {}
        Else
            Return Users
        End If
    End Function

    ''' <summary>
    ''' Resolves TenantCode to an ID and reloads Users. An empty or unknown code gives -1, which
    ''' loads every user.
    ''' </summary>
    Public Sub RefreshUsers(Optional ByVal TenantCode As String = "")
        Dim lngTenantID As Long = -1


        'If TenantCode is provided we are going to be adding users to a specific tenant and generally only loading users as 'Users'
        If Not String.IsNullOrEmpty(TenantCode) Then
            lngTenantID = GetTenantIDFromCode(TenantCode)
        End If

        LoadUsers(lngTenantID)

    End Sub

    ''' <summary>
    ''' Returns the Id of the first tenant whose Code equals TenantCode, or -1 for an empty code or
    ''' no match. There is no exception handling here, so repository errors pass to the caller.
    ''' </summary>
    Private Function GetTenantIDFromCode(ByVal TenantCode As String) As Long
        Dim lngTenantID As Long = -1
        If Not String.IsNullOrEmpty(TenantCode) Then
            Dim svrTenant As clGeneral.cTenant
            Dim svrFilter As CDataEntityFilter
            Dim svrTenants As ArrayList
            svrTenant = New clGeneral.cTenant(GetConnectionString)
            svrFilter = svrTenant.GetNewFilter()
            svrFilter.AddExpression(Nothing, New CDataEntityProperty("Code"), New CDEExprOperator(CDEExprOperator.Types.Equal), TenantCode)
            svrTenants = svrTenant.GetListOf(svrFilter)
            If svrTenants IsNot Nothing AndAlso svrTenants.Count > 0 Then
                lngTenantID = svrTenants(0).Id
            End If
        End If
        Return lngTenantID

    End Function

    ''' <summary>
    ''' Builds the connection string on each call. A path that matches the Like pattern Driver=* is
    ''' used unchanged. Any other non-empty value becomes the Data Source of a Jet OLEDB 4.0
    ''' connection that includes a database password. An empty or Nothing path throws.
    ''' </summary>
    Private Function GetConnectionString() As String
        Dim strConnectionString As String = ""
        If gStrRepositoryPath Like "Driver=*" Then
            ' A repository reached through an ODBC driver is named by its connection string.
            strConnectionString = gStrRepositoryPath
        ElseIf Not String.IsNullOrEmpty(gStrRepositoryPath) Then
            strConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gStrRepositoryPath & ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;"
        Else
            Throw New Exception("Repository Path Not Set")
        End If
        Return strConnectionString
    End Function

    ''' <summary>
    ''' A tenant with no accessors leaves lstUsers as Nothing, so Users is set to Nothing.
    ''' </summary>
    Private Sub LoadUsers(Optional ByVal TenantID As Long = -1)
        Dim lstTenantAccesors As ArrayList = Nothing
        Dim svrUser As clsUser
        Dim lstUsers As ArrayList = Nothing

        Try

            ' A TenantID of -1 leaves the accessor list Nothing, which selects the unfiltered user
            ' list below.
            If TenantID <> -1 Then
                lstTenantAccesors = GetTenantAccesorArray(TenantID)
            End If

            svrUser = New clsUser(GetConnectionString)
            If lstTenantAccesors Is Nothing Then
                lstUsers = svrUser.GetListOf()
            ElseIf lstTenantAccesors.Count > 0 Then
                Dim svrFilter As CDataEntityFilter = svrUser.GetNewFilter
                LoadTenantAccesorFilter(lstTenantAccesors, svrFilter)
                lstUsers = svrUser.GetListOf(svrFilter)
            End If

            If Not lstUsers Is Nothing AndAlso lstUsers.Count <> 0 Then
                ' Resizes Users to the row count and fills it with names in list order; for
                ' example, three rows fill indexes 0 to 2.
                ReDim Users(lstUsers.Count - 1)
                For n As Integer = 0 To lstUsers.Count - 1
                    Users(n) = lstUsers(n).Name
                Next
            Else
                Users = Nothing
            End If

        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        Finally
            lstUsers = Nothing
            svrUser = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the tenant-accessor rows whose TenantId equals TenantID, typed as Object because no
    ''' return type is declared.
    ''' </summary>
    Private Function GetTenantAccesorArray(ByVal TenantID As Long)
        Dim svrTennantAccesor As clGeneral.cTenantAccesor
        Dim svrFilter As CDataEntityFilter
        svrTennantAccesor = New clGeneral.cTenantAccesor(GetConnectionString)
        svrFilter = svrTennantAccesor.GetNewFilter
        svrFilter.AddExpression(Nothing, New CDataEntityProperty("TenantId"), New CDEExprOperator(CDEExprOperator.Types.Equal), TenantID)
        Return svrTennantAccesor.GetListOf(svrFilter)
    End Function

    ''' <summary>
    ''' Adds an id condition to NewFilter that matches the accessors' AccesorId values. Above 250
    ''' accessors it uses one IsInsideOfList expression over the collected IDs. Otherwise it chains
    ''' Equal expressions, the first without a joiner and the rest joined by Or, so accessors 5 and
    ''' 9 give "id = 5 Or id = 9". Callers use it only when the count is above zero; an empty list
    ''' would add nothing.
    ''' </summary>
    Private Sub LoadTenantAccesorFilter(ByRef TenantAccesors As ArrayList, ByRef NewFilter As CDataEntityFilter)
        If TenantAccesors.Count > 250 Then
            Dim lstAccesorIDs As ArrayList = New ArrayList
            For Each accesor As clGeneral.cTenantAccesor In TenantAccesors
                lstAccesorIDs.Add(accesor.AccesorId)
            Next
            NewFilter.AddExpression(Nothing, New CDataEntityProperty("id"), New CDEExprOperator(CDEExprOperator.Types.IsInsideOfList), lstAccesorIDs)
        Else
            For x As Integer = 0 To TenantAccesors.Count - 1
                If x = 0 Then
                    NewFilter.AddExpression(Nothing, New CDataEntityProperty("id"), New CDEExprOperator(CDEExprOperator.Types.Equal), TenantAccesors(x).AccesorId)
                Else
                    NewFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eOr), New CDataEntityProperty("id"), New CDEExprOperator(CDEExprOperator.Types.Equal), TenantAccesors(x).AccesorId)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the message in a modal exclamation box titled Evdavia.NET.Security and returns, so the
    ''' calling method carries on after its Catch.
    ''' </summary>
    Private Sub AppErrorHandler(ByVal Message As String)
        MsgBox(Message, MsgBoxStyle.Exclamation, "Evdavia.NET.Security")
    End Sub

    ''' <summary>
    ''' Finds the role ID with one scalar query that joins role, tenant_roles and tenant on the
    ''' tenant code and role name. It returns -1 when the result is Nothing. Single quotes in both
    ''' names are doubled so they stay inside the SQL string literals. Any error is rethrown with a
    ''' wrapped message, which CreateUser's handler then shows.
    ''' </summary>
    Private Function GetRoleID(ByVal RoleName As String, ByVal TenantCode As String) As Integer
        Dim svrTentantRole As New clGeneral.cTenantRole(GetConnectionString)
        Try
            Dim cmd As CData = New CData(GetConnectionString)
            Dim intRoleId As Object = cmd.ExecuteScalar("SELECT role.id FROM ((role INNER JOIN tenant_roles ON role.id = tenant_roles.role_id) INNER JOIN tenant ON tenant_roles.tenant_id = tenant.id) WHERE tenant.code = '" & Replace(TenantCode, "'", "''") & "' and role.name ='" & Replace(RoleName, "'", "''") & "'")
            If intRoleId Is Nothing Then
                Return -1
            Else
                Return Convert.ToInt32(intRoleId)
            End If
        Catch ex As Exception
            Throw New Exception("Error occurred retrieving Role ID [" & ex.Message & "]")
        Finally

        End Try
    End Function

End Class
