Option Explicit On

Imports System.Runtime.InteropServices
Imports ADODB

''' <summary>
''' Holds the metadata folder and integration key for a workbook, taken either from a shared data
''' location or from a COM bridge object. GetDrillDownDataFromDrillDownReport then uses that folder
''' to open the metabase and find a report's SQL and its connection. It builds a database connection
''' string and returns the query result as a recordset.
''' </summary>
Friend Class SDKInfo

    ''' <summary>
    ''' ProgID given to CreateObject. Each call to COMInteropBridgeWrapper makes a new instance, so
    ''' the constructor and GetIntegratedConnectionString each initialise their own bridge.
    ''' </summary>
    Private Const CLSID_COM_BRIDGE_WRAPPER As String = "SIComBridgeWrapperNET4.SDKInfo"
    Private Const CLSID_COM_BRIDGE As String = "SI.NET4.COM.Bridge"
    ''' <summary>
    ''' Kept so that GetIntegratedConnectionString can initialise a second bridge with the same SDK
    ''' path.
    ''' </summary>
    Private mstrIntegrationPath As String
    ''' <summary>
    ''' This folder is joined directly to the metabase file name, with no separator added, so its
    ''' trailing separator decides the final file path.
    ''' </summary>
    Private mstrMetadataPath As String

    Private mstrIntegrationKey As String
    ''' <summary>
    ''' Set only by the bridge branch of the constructor; in the shared-data branch it stays False,
    ''' so drill-down uses the tenant cache.
    ''' </summary>
    Private mblnUsesIntegratedDatabaseConnection As Boolean
    ''' <summary>
    ''' Last connection string fetched from the bridge; it is overwritten on each call to
    ''' GetIntegratedConnectionString.
    ''' </summary>
    Private mstrIntegratedDatabaseConnectionString As String
    ''' <summary>
    ''' Key passed to clsBlowfish when decrypting passwords read from the tenant connection cache.
    ''' </summary>
    Private Const CACHE_PASSWORD_ENCRPYT_KEY As String = "<CACHE_PASSWORD_KEY>"
    ''' <summary>
    ''' Created anew on each drill-down call and kept here so that Dispose can release it.
    ''' </summary>
    Private mobjADODBFactory As Object
    ''' <summary>
    ''' Workbook whose named ranges supply the integrated connection details.
    ''' </summary>
    Private mobjWB As Object

    Friend Sub New(ByVal integrationSDKPath As String, ByVal dbtypeFromWorkbookNamedRange As Integer, ByVal workbook As Object)
        mobjWB = workbook
        mstrIntegrationPath = integrationSDKPath

        ' This branch creates no bridge and leaves the integration key empty, so both
        ' integration-key tests later return False.
        If Global.ValmeVex.ExcelFunctions.modPreBICoreRaltaza.IsPreBICoreRaltaza(workbook) Then
            mstrMetadataPath = IOUtilities.WrapPath(Global.ValmeVex.ExcelFunctions.modPreBICoreRaltaza.GetRaltazaSharedDataLocation(True)) + "BXDATA"
            mstrIntegrationKey = ""
        Else
            Dim objCOMBridge As Object
            objCOMBridge = COMInteropBridgeWrapper()

            ' READ IN SESSION VARIABLES FROM THE INTEGRATION WORKBOOK AND PASS THEM INTO THE COM WRAPPER
            Dim bridgeSessionVariableReader As ExcelWorkbookBridgeSessionVariableReader

            ' Session variables must be added to the bridge before initialise is called, because
            ' the bridge's properties are read only after initialisation.
            bridgeSessionVariableReader = New ExcelWorkbookBridgeSessionVariableReader(workbook)

            For Each sessionVar As BridgeSessionVariable In bridgeSessionVariableReader.SessionVariables
                objCOMBridge.AddSessionVariable(sessionVar.Name, sessionVar.Value, sessionVar.IsPublic)
            Next

            objCOMBridge.initialise(integrationSDKPath, "EN")

            ' These three values are read once here. The connection string is fetched later, and
            ' only on demand.
            mstrMetadataPath = objCOMBridge.MetadataPath
            mstrIntegrationKey = objCOMBridge.IntegrationKey
            mblnUsesIntegratedDatabaseConnection = objCOMBridge.UsesIntegratedDatabaseConnection

        End If

        ' Applies only to the shared-data branch. Database type 5 appends SQL and type 19 appends
        ' PVS, and the result is passed through WrapPath again. Any other type leaves the path
        ' untouched.
        If Global.ValmeVex.ExcelFunctions.modPreBICoreRaltaza.IsPreBICoreRaltaza(workbook) AndAlso Not String.IsNullOrEmpty(mstrMetadataPath) Then
            If dbtypeFromWorkbookNamedRange = 5 OrElse dbtypeFromWorkbookNamedRange = 19 Then
                If dbtypeFromWorkbookNamedRange = 5 Then
                    mstrMetadataPath = IOUtilities.WrapPath(mstrMetadataPath) + "SQL"
                End If
                If dbtypeFromWorkbookNamedRange = 19 Then
                    mstrMetadataPath = IOUtilities.WrapPath(mstrMetadataPath) + "PVS"
                End If
                mstrMetadataPath = IOUtilities.WrapPath(mstrMetadataPath)
            End If
        End If


        ' 134609 BEGIN
        'Added for S300 - interop to v-db\file
        If IsSage300() AndAlso Not String.IsNullOrEmpty(mstrMetadataPath) Then
            ' The path is normalised only when the integration key matches the trimmed key test
            ' and the type is 5 or 19. For example, "D:\M\PVS\" with type 5 loses its slash to
            ' give "D:\M\PVS", then loses PVS to give "D:\M\", then becomes "D:\M\SQL" and finally
            ' "D:\M\SQL\". A path with no SQL or PVS ending, such as "D:\M", only gains a trailing
            ' slash.
            If dbtypeFromWorkbookNamedRange = 5 OrElse dbtypeFromWorkbookNamedRange = 19 Then

                'trim any trailing slashes
                If mstrMetadataPath.EndsWith("\\") Then mstrMetadataPath = mstrMetadataPath.Substring(0, mstrMetadataPath.Length - 2)
                ' Runs after the double-slash check, so a path ending in three slashes loses all
                ' three.
                If mstrMetadataPath.EndsWith("\") Then mstrMetadataPath = mstrMetadataPath.Substring(0, mstrMetadataPath.Length - 1)

                'get rid of EXC or PVS bit of the path if included
                If mstrMetadataPath.ToUpper.EndsWith("\SQL") OrElse mstrMetadataPath.ToUpper.EndsWith("\PVS") Then
                    ' Removes only the three letters, which leaves the backslash in place for the
                    ' type suffix.
                    mstrMetadataPath = mstrMetadataPath.Substring(0, mstrMetadataPath.Length - 3)

                    'append the correct type
                    If dbtypeFromWorkbookNamedRange = 5 Then
                        mstrMetadataPath += "SQL"
                    Else
                        If dbtypeFromWorkbookNamedRange = 19 Then
                            mstrMetadataPath += "PVS"
                        End If
                    End If
                End If

                'add a trailing slash
                mstrMetadataPath += "\"
            End If
        End If
    End Sub

    Private Function COMInteropBridge() As Object
        Return CreateObject(CLSID_COM_BRIDGE)
    End Function

    Private Function COMInteropBridgeWrapper() As Object
        Return CreateObject(CLSID_COM_BRIDGE_WRAPPER)
    End Function

    Public ReadOnly Property MetadataPath As String
        Get
            Return mstrMetadataPath
        End Get
    End Property

    Public ReadOnly Property IntegrationKey As String
        Get
            Return mstrIntegrationKey
        End Get
    End Property

    ''' <summary>
    ''' Used only to match tenant codes in the cache scan. When the exact integration-key test
    ''' holds, "ABC" becomes "MAS_ABC"; otherwise the code is returned unchanged.
    ''' </summary>
    Private Function GetRightTenantCode(fromTenantCode As String) As String
        If IsSageMAS200SQL() Then
            GetRightTenantCode = "MAS_" + fromTenantCode
        Else
            GetRightTenantCode = fromTenantCode
        End If

    End Function

    Private Function IsSageMAS200SQL() As Boolean
        ' An exact, untrimmed comparison, unlike the trimmed test in IsSage300.
        IsSageMAS200SQL = (mstrIntegrationKey = "70a5d5ba-0406-4d33-acb5-4cc5766f7b4c")
    End Function

    Private Function IsSage300() As Boolean
        ' An empty or missing key returns False, so the shared-data branch never reaches the path
        ' normalisation.
        If Not String.IsNullOrEmpty(mstrIntegrationKey) Then
            IsSage300 = (mstrIntegrationKey.Trim = "623b6a17-7367-43da-8c59-88b78ff2e01f")
        Else
            IsSage300 = False
        End If
    End Function

    ''' <summary>
    ''' Fills the %SERVER%, %CAT%, %UID% and %PWD% tokens of a format string from four workbook
    ''' names. It returns "" if any of those names is missing.
    ''' </summary>
    Private Function GetIntegratedConnectionStringFromWorkbook(ByVal connectionStringFormat As String) As String
        If DoesDBNamedRangesExistInWorkbook() = False Then
            GetIntegratedConnectionStringFromWorkbook = ""
            Exit Function
        End If

        Dim server As String
        Dim catalog As String
        Dim uid As String
        Dim pwd As String
        Dim salt As String

        ' Salt passed to SecString.Unscramble for both the user and the password values.
        salt = "<UNSCRAMBLE_SALT>"
        server = ""
        catalog = ""
        uid = ""
        pwd = ""

        server = ExcelUtilities.NamedRangeToString(mobjWB.Names("SV_AUTO_CONN_SERVER").Value)
        catalog = ExcelUtilities.NamedRangeToString(mobjWB.Names("SV_AUTO_CONN_CATALOG").Value)

        uid = SecString.Unscramble(ExcelUtilities.NamedRangeToString(mobjWB.Names("SV_ENCPT_AUTO_CONN_USER").Value), salt)
        pwd = SecString.Unscramble(ExcelUtilities.NamedRangeToString(mobjWB.Names("SV_ENCPT_AUTO_CONN_PASSWORD").Value), salt)

        ' The first five characters of the unscrambled value are dropped. A value of five
        ' characters or fewer becomes empty; for example, "abcdeuser" becomes "user".
        If String.IsNullOrEmpty(uid) OrElse uid.Length <= 5 Then
            uid = ""
        Else
            uid = uid.Substring(5)
        End If

        If String.IsNullOrEmpty(pwd) OrElse pwd.Length <= 5 Then
            pwd = ""
        Else
            pwd = pwd.Substring(5)
        End If


        ' Each Replace changes every occurrence of its token, and a token that is absent from the
        ' format is simply skipped.
        GetIntegratedConnectionStringFromWorkbook = connectionStringFormat.Replace("%SERVER%", server).Replace("%CAT%", catalog).Replace("%UID%", uid).Replace("%PWD%", pwd)

    End Function

    Private Function DoesDBNamedRangesExistInWorkbook() As Boolean
        If mobjWB Is Nothing Then
            DoesDBNamedRangesExistInWorkbook = False
        Else
            ' All four names must exist; a missing workbook gives False.
            DoesDBNamedRangesExistInWorkbook = _
                ExcelUtilities.DoesNameExistInWorkbook("SV_AUTO_CONN_SERVER", mobjWB) AndAlso _
                ExcelUtilities.DoesNameExistInWorkbook("SV_AUTO_CONN_CATALOG", mobjWB) AndAlso _
                ExcelUtilities.DoesNameExistInWorkbook("SV_ENCPT_AUTO_CONN_USER", mobjWB) AndAlso _
                ExcelUtilities.DoesNameExistInWorkbook("SV_ENCPT_AUTO_CONN_PASSWORD", mobjWB)
        End If
    End Function


    ''' <summary>
    ''' Returns "" unless the bridge reported an integrated connection. Otherwise it initialises a
    ''' fresh bridge with only the SDK path and caches the string it returns.
    ''' </summary>
    Private Function GetIntegratedConnectionString() As String
        Dim strDBConnectionString As String

        strDBConnectionString = ""
        If Not mblnUsesIntegratedDatabaseConnection Then

            GetIntegratedConnectionString = ""
            Exit Function

        End If
        Dim objCOMBridge As Object
        objCOMBridge = COMInteropBridgeWrapper()

        objCOMBridge.Initialise(mstrIntegrationPath)
        mstrIntegratedDatabaseConnectionString = objCOMBridge.GetIntegratedDatabaseConnectionString

        GetIntegratedConnectionString = mstrIntegratedDatabaseConnectionString
    End Function

    ''' <summary>
    ''' Looks up the report by name in the metabase, falling back to a second name if needed. It
    ''' follows report_entity and then container to the report's SQL source and connection, builds
    ''' the connection string and runs the SQL with the parameters substituted. The metabase
    ''' connection is always closed. The data connection is closed only on failure, so a returned
    ''' recordset still holds its open connection.
    ''' </summary>
    Public Function GetDrillDownDataFromDrillDownReport(ByVal tenantCode As String, ByVal drillDownReportName As String, ByVal fallBackDrillDownReportName As String, ByVal parameters As List(Of TransactionDrillDownParameter), Optional showDebugMessages As Boolean = False) As Recordset
        Dim strSource As String
        Dim strQuery As String
        Dim strMetabasePath As String
        Dim objMetaConnection As Object
        Dim objResultSet As Object
        Dim lngReportID As Long
        Dim lngReportContainerID As Long
        Dim strReportName As String

        ' MetadataPath is joined directly to the file name, which is why the constructor manages
        ' the trailing separator.
        strMetabasePath = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & MetadataPath & "evdavia.svd;Jet OLEDB:Database Password=<METABASE_PASSWORD>"

        mobjADODBFactory = CreateObject("PLADOWrapper.CADOFactory")

        ' This connection is opened before the outer Try, so if the open fails, the Finally that
        ' closes it is never reached.
        objMetaConnection = mobjADODBFactory.NewADODBConnection
        objMetaConnection.ConnectionString = strMetabasePath

        Try
            objMetaConnection.Open()
        Catch ex As Exception
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_DRILL_COULDNT_CONNECT_TO_METABASE", ex.Message), ex)
        End Try

        Try
        'GET THE REPORT ID
        strReportName = drillDownReportName
        ' Single quotes in the name are doubled so that the name stays one SQL string literal.
        strQuery = "select id, name from report where name = '" & strReportName.Replace("'", "''") & "'"
        objResultSet = objMetaConnection.Execute(strQuery)

        ' A recordset where EOF and BOF are both true has no rows. The fallback name is tried only
        ' in that case and only when a fallback name was given.
        If objResultSet.EOF And objResultSet.BOF And Not String.IsNullOrEmpty(fallBackDrillDownReportName) Then

            'THERE WAS NO DRILLDOWN REPORT WITH THE NAME SUPPLIED BY THE CONTAINER - MAYBE A UK REPORT FROM DB-33957 - USE THE FALLBACK NAME.
            strReportName = fallBackDrillDownReportName
            strQuery = "select id, name from report where name = '" & strReportName.Replace("'", "''") & "'"
            objResultSet = objMetaConnection.Execute(strQuery)

        End If


        If objResultSet.EOF And objResultSet.BOF Then
            ' The error names the last name tried, which is the fallback name if it was used.
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_DRILL_COULDNT_LOCATE_DRILLDOWN_REPORT", strReportName))

        End If

        ' If several reports share the name, the first row returned is used.
        lngReportID = CLng(objResultSet.Fields("id").Value)

        'Get the report container id.
        strQuery = "select id, entity_id from report_entity where report_entity_type_id = 1 and report_id = " & lngReportID

        ' Only the row with entity type 1 is used. Its entity_id becomes the container id queried
        ' next.
        objResultSet = objMetaConnection.Execute(strQuery)

        If objResultSet.EOF And objResultSet.BOF Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_DRILL_COULDNT_LOCATE_DRILLDOWN_REPORT_CONTAINER_LINK", strReportName))
        End If

        lngReportContainerID = CLng(objResultSet.Fields("id").Value)

        Dim lngContainerID As Long

        lngContainerID = CLng(objResultSet.Fields("entity_id").Value)

        'Get the report source. And the associated datasource
        strQuery = "select [connection_info_id],[source] from [container] where id = " & lngContainerID

        objResultSet = objMetaConnection.Execute(strQuery)

        If objResultSet.EOF And objResultSet.BOF Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_DRILL_DRILLDOWN_REPORT_CONTAINER_DOESNT_EXIST", CStr(lngContainerID), strReportName))

        End If

        ' The container's source is the SQL text whose parameter names are replaced before
        ' execution.
        strSource = CStr(objResultSet.Fields("source").Value)

        Dim strConnectionInfoID As String
        Dim strDBConnectionString As String

        strConnectionInfoID = CStr(objResultSet.Fields("connection_info_id").Value)
        strDBConnectionString = ""

        ' The connection type id becomes the filter for the tenant cache. The format is the token
        ' template filled in later.
        strQuery = "select [connection_type].[id], [connection_type].[format] from [connection_info] INNER JOIN [connection_type] ON [connection_info].[connection_type_id] = [connection_type].[id] where [connection_info].[id] = " & strConnectionInfoID

        objResultSet = objMetaConnection.Execute(strQuery)

        If objResultSet.EOF And objResultSet.BOF Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_DRILL_DRILLDOWN_REPORT_CONNECTION_DOESNT_EXIST", strConnectionInfoID, strReportName))

        End If

        Dim strDBType As String
        Dim strConnType As String

        strDBType = CStr(objResultSet.Fields("id").Value)
        strConnType = CStr(objResultSet.Fields("format").Value)

        Dim tenantFound As Boolean

        If mblnUsesIntegratedDatabaseConnection Then
            ' When the workbook carries the four connection names, they are used in preference to
            ' asking the bridge.
            If DoesDBNamedRangesExistInWorkbook() Then
                If showDebugMessages Then MsgBox("connectionstringformatmask: " & strConnType)
                strDBConnectionString = GetIntegratedConnectionStringFromWorkbook(strConnType)
            Else
                ' With debug messages on, the bridge is created and initialised twice, once for
                ' the message and once for the value.
                If showDebugMessages Then MsgBox("GetIntegratedConnectionString: " & GetIntegratedConnectionString())
                strDBConnectionString = GetIntegratedConnectionString()
            End If
        Else


            'tenant_conn_cache probably contains the database connection string for the given tenant.
            strQuery = "select [tenant].[code], [tenant].[name], [tenant_conn_cache].[db_server], [tenant_conn_cache].[db_catalog], [tenant_conn_cache].[db_uid], [tenant_conn_cache].[db_pswd] from [tenant] INNER JOIN [tenant_conn_cache] ON [tenant].[id] = [tenant_conn_cache].[tenant_id] WHERE [tenant_conn_cache].[conn_type_id] = " & strDBType

            ' Only cache rows for this report's connection type are returned. The tenant is
            ' matched in the loop below, not in the SQL.
            objResultSet = objMetaConnection.Execute(strQuery)

            Dim strDBServer As String
            Dim strDBCatalog As String
            Dim strDBUid As String
            Dim strDBPwd As String
            Dim strDecryptedPassword As String

            strDBServer = ""
            strDBCatalog = ""
            strDBUid = ""
            strDBPwd = ""

            ' Every row is scanned and tenant codes are compared in upper case. If several rows
            ' match, the last one's non-null fields win, and a null field keeps any earlier value
            ' or "".
            While Not objResultSet.EOF
                If StringUtilities.SafeValToStringUpper(objResultSet.Fields("code").Value) = StringUtilities.SafeValToStringUpper(GetRightTenantCode(tenantCode)) Then

                    If Not objResultSet.Fields("db_server").Value Is System.DBNull.Value Then
                        strDBServer = CStr(objResultSet.Fields("db_server").Value)
                    End If

                    If Not objResultSet.Fields("db_catalog").Value Is System.DBNull.Value Then
                        strDBCatalog = CStr(objResultSet.Fields("db_catalog").Value)
                    End If

                    If Not objResultSet.Fields("db_uid").Value Is System.DBNull.Value Then
                        strDBUid = CStr(objResultSet.Fields("db_uid").Value)
                    End If

                    If Not objResultSet.Fields("db_pswd").Value Is System.DBNull.Value Then
                        strDBPwd = CStr(objResultSet.Fields("db_pswd").Value)
                    End If

                    tenantFound = True
                End If

                objResultSet.MoveNext()

            End While

            ' An unknown tenant is reported with the code as supplied, not with the prefixed code.
            If tenantFound = False Then
                If showDebugMessages Then MsgBox("Tenant code: " & tenantCode)
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_DRILL_DRILLDOWN_TENANTCODE_DOESNT_EXIST_IN_TENANT_CACHE", tenantCode))
            End If

            strDecryptedPassword = ""

            ' Only a non-empty stored password is decrypted; otherwise %PWD% is filled with "".
            If Not String.IsNullOrEmpty(strDBPwd) Then

                strDecryptedPassword = (New clsBlowfish).DecryptString(strDBPwd, CACHE_PASSWORD_ENCRPYT_KEY, False)

            Else

                strDecryptedPassword = ""

            End If

            ' These are the same tokens the workbook path fills, so one format string serves both
            ' paths.
            strDBConnectionString = strConnType.Replace("%SERVER%", strDBServer)
            strDBConnectionString = strDBConnectionString.Replace("%CAT%", strDBCatalog)
            strDBConnectionString = strDBConnectionString.Replace("%UID%", strDBUid)
            strDBConnectionString = strDBConnectionString.Replace("%PWD%", strDecryptedPassword)

        End If
        'open the ado connection in preparation for use by the callback (which will then execute the command and hopefully get the data to the syntax)
        Dim objDBConnection As Object
        Dim objTransactionsRecordSet As Object
        Dim objADODBCommand As Object
        Dim strDrillDownSql As String

        objDBConnection = mobjADODBFactory.NewADODBConnection
        objTransactionsRecordSet = mobjADODBFactory.NewADODBRecordset

        objDBConnection.ConnectionString = strDBConnectionString
        ' 300 seconds, set both here and on the command.
        objDBConnection.CommandTimeout = 300
        If showDebugMessages Then MsgBox("Connection String: " + objDBConnection.ConnectionString)
        ' Opened outside the inner Try, so if this open fails, the Catch that closes the data
        ' connection is not reached, though the Finally still closes the metabase.
        objDBConnection.Open()

        Try
        If showDebugMessages Then MsgBox("Ado connection opened.")

        strDrillDownSql = strSource
        ' Each parameter name is replaced everywhere in the SQL text, in list order. If one name
        ' is a prefix of another, such as @A before @AB, the earlier replacement also rewrites the
        ' longer name.
        For Each parameter As TransactionDrillDownParameter In parameters
            strDrillDownSql = strDrillDownSql.Replace(parameter.Name, parameter.Value)
        Next

        If showDebugMessages Then MsgBox("drilldownsql: " & strDrillDownSql)

        objADODBCommand = mobjADODBFactory.NewADODBCommand
        With objADODBCommand
            .ActiveConnection = objDBConnection
            .CommandTimeout = 300
            .CommandText = strDrillDownSql
            .CommandType = CommandTypeEnum.adCmdText
        End With

        objTransactionsRecordSet.ActiveConnection = objDBConnection
        ' A client-side, static, read-only cursor, opened through the command on the same
        ' connection.
        objTransactionsRecordSet.CursorLocation = CursorLocationEnum.adUseClient
        objTransactionsRecordSet.CursorType = CursorTypeEnum.adOpenStatic
        objTransactionsRecordSet.LockType = LockTypeEnum.adLockReadOnly
        If showDebugMessages Then MsgBox("Just before command execute")

        objTransactionsRecordSet.Open(objADODBCommand, , , LockTypeEnum.adLockReadOnly)
        If showDebugMessages Then MsgBox("Command executed")

        ' The recordset keeps its active connection open, and the caller is left to close it.
        Return CType(objTransactionsRecordSet, ADODB.Recordset)

        Catch
            ' On any failure the data connection is closed and the original exception is rethrown.
            objDBConnection.Close()
            Throw
        End Try
        Finally
            ' Runs on success and on failure, including the exceptions thrown for missing metabase
            ' rows.
            objMetaConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Must be called explicitly. It releases only the factory kept from the last drill-down call.
    ''' </summary>
    Friend Sub Dispose()

        If mobjADODBFactory IsNot Nothing Then
            Marshal.ReleaseComObject(mobjADODBFactory)
        End If

    End Sub

End Class
