''' <summary>
''' Represents one tenant, identified by its ID and code from the tenant table, and rewrites SQL so
''' that queries see only that tenant's rows. Constructor must run first, because the filter methods
''' and the role setup all read ID. FilterSQLForTenant adds a tenant-id test to the WHERE clause.
''' FilterSQLForTenantGovernors adds conditions taken from the record governors linked to the
''' tenant. CreateTenantRecordIfNotExists creates a tenant, reloads it and adds default roles, and
''' GetUserSelectDBsFromTenantCache builds a comma list from the user's picks.
''' </summary>
Friend Class CObjectTenant

    Private mlngID As Integer
    Private mstrCode As String
    Private mstrName As String

    Public Property ID() As Integer
        Get
            ID = mlngID
        End Get
        Set(ByVal Value As Integer)
            mlngID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    Public Property code() As String
        Get
            code = mstrCode
        End Get
        Set(ByVal Value As String)
            mstrCode = Value
        End Set
    End Property


    ''' <summary>
    ''' Fails at once when the tenancy feature is unsupported. If a code is given and the ID is not
    ''' positive, the ID is looked up by code, with 0 when no row is found. Otherwise the code is
    ''' looked up by ID, with "" when no row is found, so the defaults leave ID at -1.
    ''' </summary>
    Public Sub Constructor(Optional ByVal TenantID As Integer = -1, Optional ByVal TenantCode As String = "")
        Select Case True

            Case Not FeatureSupported(eFeatureIDs.efTenancy)
                Err.Raise(vbObjectError, "CObjectTenant", "Metabase requires update to use tenanting")

        End Select

        If TenantCode > "" And TenantID <= 0 Then
            ' The code passes through CleanSQLParam because it is quoted straight into the SQL
            ' text, whereas the numeric ID below is concatenated as it is.
            ID = MapNull(GData.GetDataValue("SELECT TOP 1 ID FROM tenant WHERE code = '" & CleanSQLParam(TenantCode) & "'"), 0)
            code = TenantCode
        Else
            code = MapNull(GData.GetDataValue("SELECT TOP 1 code FROM tenant WHERE id = " & TenantID & ""), "")
            ID = TenantID
        End If

    End Sub

    Public Function FilterSQLForTenant(ByVal SQL As String, ByVal eTenantObjectType As eMetaDataObjectType, _
   Optional ByVal TenantFieldAlias As String = "tenant_id", Optional ByVal AllowNullTenantEnttries As Boolean = False, Optional ByVal AdditionalTenantJoin As String = "") As String

        Dim cTSQL As New CSQLStatement

        With cTSQL
            .SQLStatetment = SQL

            ' An existing WHERE clause is wrapped in parentheses so that any OR inside it cannot
            ' escape the tenant AND added next.
            If .WhereClause > "" Then
                .WhereClause = "(" & .WhereClause & ")" & vbNewLine & " AND  "
            End If

            ' With ID 5 and AllowNullTenantEnttries set, a WHERE of a=1 becomes (a=1) AND
            ' ((tenant_id = 5) OR (tenant_id IS NULL) ).
            .WhereClause = .WhereClause & "((" & TenantFieldAlias & " = " & ID & ")" & IIf(AllowNullTenantEnttries, " OR (" & TenantFieldAlias & " IS NULL) ", "") & ")"
            ' The join goes inside the FROM clause, so TenantFieldAlias can name a column of the
            ' joined table.
            If AdditionalTenantJoin > "" Then .FromClause = "(" & .FromClause & vbNewLine & AdditionalTenantJoin & ")"

            FilterSQLForTenant = .SQLStatetment
        End With

    End Function

    ''' <summary>
    ''' For each governor row the current SQL is parsed again, and the governor's condition is
    ''' appended once for every FROM table that has the check_field_list field. The return value is
    ''' assigned only after at least one governor row has been read.
    ''' </summary>
    Public Function FilterSQLForTenantGovernors(ByVal SQL As String, ByRef DataConn As CData)

        Dim rsGovernors As ADODB.Recordset = GData.GetDataRecordset("SELECT check_field_list, condition FROM record_governor INNER JOIN tenant_record_governor ON record_governor.id = tenant_record_governor.record_governor_id WHERE tenant_record_governor.tenant_id = " & ID)
        Dim cTSQL As CSQLStatement
        Dim i As Integer
        Dim vTables, vAliases
        If Not (rsGovernors.EOF And rsGovernors.BOF) Then
            Do While Not rsGovernors.EOF

                cTSQL = New CSQLStatement
                With cTSQL
                    .SQLStatetment = SQL
                    vTables = .Tables
                    vAliases = .TableAliases
                    If IsArray(vTables) Then
                        For i = LBound(vTables) To UBound(vTables)
                            ' Two matching tables add the same condition twice; that is harmless
                            ' for an AND filter.
                            If DataConn.DoesFieldExist(vTables(i), CStr(rsGovernors.Fields("check_field_list").Value)) Then
                                .AppendConditionToWhereClause(rsGovernors.Fields("condition").Value)
                            End If
                        Next
                    End If
                    ' Feeding the rewritten SQL back in lets every later governor stack its
                    ' conditions on top of the earlier ones.
                    SQL = .SQLStatetment
                End With
                rsGovernors.MoveNext()
            Loop
            FilterSQLForTenantGovernors = cTSQL.SQLStatetment
        End If

    End Function

    ''' <summary>
    ''' Does nothing for an empty code or a tenant that already exists. Constructor reloads ID
    ''' before the roles are made, so they link to the new tenant.
    ''' </summary>
    Public Function CreateTenantRecordIfNotExists(ByVal TenantCode As String)

        If TenantCode > "" Then
            If Not DoesTenantExist(TenantCode) Then
                CreateTenant(TenantCode)
                Constructor(-1, TenantCode)
                CreateDefaultRoleRecords()

            End If
        End If

    End Function

    Private Function DecomposeSQL(ByVal SQL As String)

    End Function

    ''' <summary>
    ''' Adds an Administrators role and a Users role. Each is linked to the tenant through the
    ''' highest role id with that name, read just after its insert, and the link is skipped when ID
    ''' is -1 or no id is found.
    ''' </summary>
    Public Function CreateDefaultRoleRecords()
        Dim SQL As String
        Dim lRoleID As Integer

        SQL = "INSERT INTO role (name,access_mode,object_access_mode,admint_access_mode,admint_object_access_mode,extra_1, extra_2, extra_3 ) VALUES ('Administrators',2,2,2,2,0,1,1)  "
        GData.ExecTransaction(SQL)

        If ID <> -1 Then
            lRoleID = MapNull(GData.GetDataValue("SELECT MAX(id) FROM role WHERE name = 'Administrators'"), -1)
            If lRoleID <> -1 Then
                SQL = "INSERT INTO tenant_roles (tenant_id,role_id) VALUES (" & ID & "," & lRoleID & ")"
                GData.ExecTransaction(SQL)
            End If
        End If

        SQL = "INSERT INTO role (name,access_mode,object_access_mode,admint_access_mode,admint_object_access_mode,extra_1, extra_2, extra_3 ) VALUES ('Users',2,1,2,2,0,1,1)  "
        GData.ExecTransaction(SQL)

        If ID <> -1 Then
            lRoleID = MapNull(GData.GetDataValue("SELECT MAX(id) FROM role WHERE name = 'Users'"), -1)
            If lRoleID <> -1 Then
                SQL = "INSERT INTO tenant_roles (tenant_id,role_id) VALUES (" & ID & "," & lRoleID & ")"
                GData.ExecTransaction(SQL)
            End If
        End If

    End Function

    ''' <summary>
    ''' Offers tenant names or tenant catalogs, depending on IsBICore, and preselects
    ''' DefaultSelections. Picks are appended to whatever SelectedDatabaseList already holds.
    ''' </summary>
    Public Function GetUserSelectDBsFromTenantCache(ByRef SelectedDatabaseList As String, Optional ByVal DefaultSelections As String = "") As Boolean
        Dim vTenantArray
        Dim vselection
        Dim ia_DefaultSelectedDatabases
        Dim i As Integer
        If IsBICore() Then
            vTenantArray = GetTenantNames("")
        Else
            vTenantArray = GetTenantCatalogs("")
        End If

        If DefaultSelections > "" Then
            ia_DefaultSelectedDatabases = GetArratListOFTenantsFromString(DefaultSelections)
        End If

        If IsArray(vTenantArray) Then
            Dim oList As PLLIB.IBrowsable = ArrayToIBrowsable(Array1DTo2D(vTenantArray, True), (New Object() {"name"}))
            vselection = UserSelectMultiple(oList, False, enumSelectMode.eSelectMultipleEntries, "Select Databases to Consolidate", Nothing, Nothing, Nothing, 0, "", New Object() {4500, 3500}, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, ia_DefaultSelectedDatabases, False, -1, Nothing)
            If IsArray(vselection) Then
                For i = LBound(vselection) To UBound(vselection)
                    ' Picks containing commas are quoted, so {A, B,C} yields A,"B,C" once the
                    ' trailing comma is trimmed.
                    SelectedDatabaseList = SelectedDatabaseList & IIf(InStr(vselection(i), ",") > 0, """", "")
                    SelectedDatabaseList = SelectedDatabaseList & vselection(i)
                    SelectedDatabaseList = SelectedDatabaseList & IIf(InStr(vselection(i), ",") > 0, """", "")
                    SelectedDatabaseList = SelectedDatabaseList & ","
                Next
                If Right(SelectedDatabaseList, 1) = "," Then
                    SelectedDatabaseList = Left(SelectedDatabaseList, Len(SelectedDatabaseList) - 1)
                End If
                GetUserSelectDBsFromTenantCache = True
            ElseIf IsNothing(vselection) Then
                SelectedDatabaseList = ""
                GetUserSelectDBsFromTenantCache = True
            End If
        Else
            GLOB.AXLentAdmin.Errors("NO_TENAT_CACHE_RECORDS").RaiseMe()
        End If

    End Function
End Class
