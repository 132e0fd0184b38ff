' Keeps tenant data for object-level tenanting. It builds and caches the current tenant from
' session values, and adds tenant and tenant_access rows. It also stores per-tenant connection
' details in tenant_conn_cache, encrypting the password with Blowfish on write and decrypting it
' on read. GetTenantID goes through GetTenant, which fills the module field mobjTenant. Most
' database routines first check FeatureSupported(39), and the PICKLISTA builder checks
' FeatureSupported(42); when the check fails they skip all work and leave the result at its
' default. SQL text is built by concatenation, with string values passed through CleanSQLParam and
' numbers inserted directly.
Imports ADODB
Imports BICore.modMetaData

Module modObjectTenant

    ''' <summary>
    ''' The same key serves both EncryptConnectionPassword and DecryptConnectionPassword, so
    ''' changing it leaves passwords already cached in tenant_conn_cache undecryptable.
    ''' </summary>
    Private Const CACHE_PASSWORD_ENCRPYT_KEY As String = "YOUR_CACHE_PASSWORD_KEY"

    'Storing so once creates single entity.
    Dim mobjTenant As CObjectTenant

    ''' <summary>
    ''' Gets the CObjectTenant for the current tenant 
    ''' </summary>
    ''' <returns>CObjectTenant</returns>
    ''' <remarks></remarks>
    Public Function GetTenant() As CObjectTenant

        Dim blnObjectLevelTenantingSupported As Boolean

        ' In BICore the integrator's tenanting feature flag decides; in other builds the
        ' AllowObjectTenanting session value does.
        blnObjectLevelTenantingSupported = If(IsBICore, GIntegrator.FeatureSupport.Tenanting, GSesh("AllowObjectTenanting"))


        ' Once set, the cached tenant is returned without rechecking the session, and nothing in
        ' this module clears it.
        If mobjTenant Is Nothing Then
            If blnObjectLevelTenantingSupported Then
                If FeatureSupported(39) Then
                    ' Needs a tenant ID or code in the session; if any check here fails, the
                    ' function ends without a Return and yields Nothing, which GetTenantID turns
                    ' into -1.
                    If GSesh("@TENANT_ID@") > "" Or GSesh("@TENANT_CODE@") > "" Then
                        If mobjTenant Is Nothing Then
                            mobjTenant = New CObjectTenant
                            ' The tenant row is ensured from the code before Constructor runs,
                            ' through the object's own method rather than
                            ' CreateObjectTenantIfNotExist.
                            If GSesh("@TENANT_CODE@") > "" Then mobjTenant.CreateTenantRecordIfNotExists(GSesh("@TENANT_CODE@"))
                            ' A missing or non-numeric ID becomes -1, e.g. ID "" with code "X1"
                            ' calls Constructor(-1, "X1").
                            mobjTenant.Constructor(IIf(IsNumeric(GSesh("@TENANT_ID@")), GSesh("@TENANT_ID@"), -1), GSesh("@TENANT_CODE@"))
                        End If

                        Return mobjTenant
                    End If
                End If
            End If

        Else
            Return mobjTenant
        End If

    End Function

    Public Sub CreateObjectTenantIfNotExist(ByVal code As String)
        ' DoesObjectTenantExist returns False when FeatureSupported(39) fails, so the insert is
        ' attempted even then.
        If Not (DoesObjectTenantExist(code)) Then
            GData.ExecTransaction("INSERT INTO tenant (code) VALUES ('" & CleanSQLParam(code) & "')")
        End If
    End Sub

    Public Function DoesObjectTenantExist(ByVal code As String) As Boolean
        If FeatureSupported(39) Then
            ' COUNT(*) converts to Boolean: 0 gives False, and any positive count, duplicates
            ' included, gives True.
            DoesObjectTenantExist = GData.GetDataValue("SELECT COUNT(*) FROM tenant WHERE code = '" & CleanSQLParam(code) & "'")
        End If
    End Function

    ''' <summary>
    ''' Adds one tenant_access row per tenant, object and type triple, with no feature check; the
    ''' function returns no value.
    ''' </summary>
    Public Function PrivatiseObjectForTenant(ByVal ObjectID As Integer, ByVal TenantID As Integer, ByVal ObjectTypeID As Integer)
        If Not CBool(DoesPrivatisationRecordExist(ObjectID, TenantID, ObjectTypeID)) Then
            GData.ExecTransaction("INSERT INTO tenant_access (tenant_id, object_id, object_type_id) VALUES (" & TenantID & "," & ObjectID & "," & ObjectTypeID & ")")
        End If
    End Function

    Private Function DoesPrivatisationRecordExist(ByVal ObjectID As Integer, ByVal TenantID As Integer, ByVal ObjectTypeID As Integer)
        Return GData.GetDataValue("SELECT COUNT(*) FROM tenant_access WHERE tenant_id = " & TenantID & " AND object_id = " & ObjectID & " AND object_type_id = " & ObjectTypeID & "")
    End Function

    ''' <summary>
    ''' Upsert keyed on tenant and connection type. An existing row has its server, catalog, user
    ''' and password overwritten, while an empty result gets a new row with both keys set first.
    ''' </summary>
    Public Sub CreateIfNotExistORUpdateTenantConnectionCacheRecord(ByVal TenantID As Integer, ByVal ConnectionTypeID As Integer, ByVal DBServer As String, ByVal DBCatalog As String, ByVal DBUserID As String, ByVal DBPassword As String)
        Dim rstData As Recordset
        If FeatureSupported(39) Then
            rstData = GetTenantConnectionCacheRecord(TenantID, ConnectionTypeID)

            ' EOF and BOF both true means the recordset holds no row.
            If rstData.EOF And rstData.BOF Then
                rstData.AddNew()
                rstData.Fields("tenant_id").Value = TenantID
                rstData.Fields("conn_type_id").Value = ConnectionTypeID
            End If
            rstData.Fields("db_server").Value = DBServer
            rstData.Fields("db_catalog").Value = DBCatalog
            rstData.Fields("db_uid").Value = DBUserID
            ' An empty password is stored as-is rather than encrypted.
            rstData.Fields("db_pswd").Value = EncryptConnectionPassword(DBPassword)
            rstData.Update()
            rstData.Close()
            rstData = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the ByRef arguments only when a cache row exists; with no row, or with the feature
    ''' off, they keep whatever the caller passed in. Null columns come back as empty strings.
    ''' </summary>
    Public Sub GetTenantConnectionCacheInfo(ByVal TenantID As Integer, ByVal ConnectionTypeID As Integer, ByRef DBServer As String, ByRef DBCatalog As String, ByRef DBUserID As String, ByRef DBPassword As String)
        Dim rstData As Recordset
        If FeatureSupported(39) Then
            rstData = GetTenantConnectionCacheRecord(TenantID, ConnectionTypeID)
            If (Not rstData.EOF And Not rstData.BOF) Then
                DBServer = MapNull(rstData.Fields("db_server").Value, "")
                DBCatalog = MapNull(rstData.Fields("db_catalog").Value, "")
                DBUserID = MapNull(rstData.Fields("db_uid").Value, "")
                DBPassword = DecryptConnectionPassword(MapNull(rstData.Fields("db_pswd").Value, ""))
            End If
            rstData.Close()
            rstData = Nothing
        End If
    End Sub

    Private Function EncryptConnectionPassword(ByRef Password As String) As String
        Dim objBlowfish As New clsBlowfish
        ' Empty input is returned unchanged, so an empty password never reaches the cipher.
        If Password > "" Then
            EncryptConnectionPassword = objBlowfish.EncryptString(Password, CACHE_PASSWORD_ENCRPYT_KEY, False, 10)
        Else
            Return Password
        End If
    End Function

    Private Function DecryptConnectionPassword(ByRef Password As String) As String
        Dim objBlowfish As New clsBlowfish
        If Password > "" Then
            DecryptConnectionPassword = objBlowfish.DecryptString(Password, CACHE_PASSWORD_ENCRPYT_KEY, False)
        Else
            Return Password
        End If
    End Function

    ''' <summary>
    ''' Returns an updateable recordset that each caller in this module closes after use.
    ''' </summary>
    Private Function GetTenantConnectionCacheRecord(ByVal TenantID As Integer, ByVal ConnectionTypeID As Integer) As Recordset
        Return GData.GetUpdateableRecordset("SELECT * FROM tenant_conn_cache WHERE tenant_id = " & TenantID & " AND conn_type_id = " & ConnectionTypeID, "")
    End Function

    Public Function DoesTenantConnectionCacheRecordExist(ByVal TenantID As Integer, ByVal ConnectionTypeID As Integer)
        If FeatureSupported(39) Then
            ' Returns the raw COUNT value rather than a Boolean; when the feature check fails the
            ' result is left unset.
            DoesTenantConnectionCacheRecordExist = GData.GetDataValue("SELECT COUNT(*) FROM tenant_conn_cache WHERE tenant_id = " & TenantID & " AND conn_type_id = " & ConnectionTypeID)
        End If
    End Function

    ''' <summary>
    ''' Gives the display label for a tenant. The Allarix BI build uses its own wording.
    ''' </summary>
    Public Function GetTenantAlias() As String
        If IsAllarixBI() Then
            GetTenantAlias = "Active Raltaza Company"
        Else
            GetTenantAlias = "Tenant"
        End If

    End Function


    Public Function GetTenantID() As Integer
        ' GetTenant is called twice; the second call returns the cached object built by the first,
        ' and -1 stands for no tenant.
        If GetTenant Is Nothing Then
            GetTenantID = -1
        Else
            GetTenantID = GetTenant.ID
        End If
    End Function

    Public Sub DeleteAllTenantAccessRecordsForObject(ByVal ObjectID As Integer, ByVal ObjectTypeID As eMetaDataObjectType, Optional ByVal TenantID As Integer = -1)
        Dim strSQL As String
        If FeatureSupported(39) Then
            strSQL = "DELETE FROM tenant_access WHERE object_id = " & ObjectID & " AND object_type_id = " & ObjectTypeID

            ' The default of -1 removes the object's access rows for every tenant; any other value
            ' limits the delete to that tenant.
            If TenantID <> -1 Then
                strSQL = strSQL & " AND tenant_id = " & TenantID
            End If

            GData.ExecTransaction(strSQL)
        End If
    End Sub

    ''' <summary>Retruns a string that represents a PICKLISTA syntax with the DB being the CATALOG for each tenant</summary>
    ''' <remarks>Takes the first connection cached for the tenant assuming they all point to the same DB</remarks>
    Public Function GetPICKLISTASyntaxForTenantCache(Optional ByVal DBList As String = "") As String

        Dim i As Integer
        Dim arrstrCatalogs As Object
        Dim arrstrDBList As Object
        Dim strDBList As String
        Dim strSubSyntax As String

        Dim varTENID As Object

        ' With feature 42 off or an empty DBList, the function leaves its result unset and raises
        ' nothing.
        If FeatureSupported(42) Then
            strDBList = DBList
            If strDBList > "" Then
                ' A "*" means all tenants: the list is cleared so the lookups below return
                ' everything and the name check below is skipped.
                If strDBList = "*" Then strDBList = ""
                arrstrDBList = GetArratListOFTenantsFromString(strDBList)

                arrstrCatalogs = GetTenantCatalogs(strDBList)

                ' BICore pairs tenant names with catalogs; other builds use the catalog list on
                ' both sides of each pair.
                If IsBICore() Then
                    varTENID = GetTenantNames(strDBList)
                Else
                    varTENID = GetTenantCatalogs(strDBList)
                End If


                If strDBList > "" Then
                    For i = LBound(arrstrDBList) To UBound(arrstrDBList)
                        ' BICore checks the requested names against tenant names, while Allarix BI
                        ' checks them against catalogs. An unknown entry raises an error and stops
                        ' the build.
                        If Not IsInIgnoreStringCase(varTENID, arrstrDBList(i)) And IsBICore() Then
                            GLOB.AXLentAdmin.Errors.Item("CATALOG_DOES_NOT_EXIST_IN_TENANT").RaiseMe(New Object() {arrstrDBList(i)})
                        ElseIf Not IsInIgnoreStringCase(arrstrCatalogs, arrstrDBList(i)) And IsAllarixBI() Then
                            GLOB.AXLentAdmin.Errors.Item("CATALOG_DOES_NOT_EXIST_IN_TENANT").RaiseMe(New Object() {arrstrDBList(i)})
                        Else
                            ' BICore adds nothing here, since a passing entry is already in
                            ' varTENID.
                            If IsBICore() Then
                            ElseIf IsAllarixBI() Then
                                'For allarix we add to both arrays if not already present
                                If Not IsIn(varTENID, arrstrDBList(i)) Then varTENID = AddToArray(varTENID, arrstrDBList(i))
                                If Not IsIn(arrstrCatalogs, arrstrDBList(i)) Then arrstrCatalogs = AddToArray(arrstrCatalogs, arrstrDBList(i))
                            Else 'Other solutions like the copier that have tenanting enabled, but not using BICore or other BI solution to drive the tetating feature
                                ' Other builds append each entry without checking, so an entry
                                ' already present appears twice.
                                varTENID = AddToArray(varTENID, arrstrDBList(i))
                                arrstrCatalogs = AddToArray(arrstrCatalogs, arrstrDBList(i))
                            End If
                        End If
                    Next
                End If

                ' Work out the syntax that is htto be added to the 'mdb' parameter in the PICKLISTA command
                strSubSyntax = "PICKLISTA=Data;"

                ' Each name is paired with the catalog at the same index, so both arrays must line
                ' up; names {A,B} with catalogs {CA,CB} give "PICKLISTA=Data;A::CA;B::CB" once the
                ' trailing ";" is dropped.
                If IsArray(varTENID) Then
                    For i = LBound(varTENID) To UBound(varTENID)
                        strSubSyntax = strSubSyntax & varTENID(i)
                        strSubSyntax = strSubSyntax & "::" & arrstrCatalogs(i) & ";"
                    Next
                    'Remove the last ";"
                    If Right(strSubSyntax, 1) = ";" Then strSubSyntax = Left(strSubSyntax, Len(strSubSyntax) - 1)
                Else
                    ' When varTENID is not an array, the error is raised with the caller's
                    ' original DBList, which may be "*".
                    GLOB.AXLentAdmin.Errors.Item("NONE_OF_CATALOG_EXIST_IN_TENANT").RaiseMe(New Object() {DBList})
                End If
                GetPICKLISTASyntaxForTenantCache = strSubSyntax
            End If
        End If

    End Function

End Module
