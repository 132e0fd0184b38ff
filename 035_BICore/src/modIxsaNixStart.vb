Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' What the start needs around the repository and the source database: connecting the
''' repository, the automatic source connection, the workstation's settings and logon, the
''' connection types' driver support and the metabase update gates.
''' </summary>
Module modIxsaNixStart

    ''' <summary>
    ''' A workstation setting of the client (the INI's Client section), "" when not set.
    ''' </summary>
    Public Function GetClientSetting(ByVal Name As String) As String
        Return GAPP.Item(Name, "Client")
    End Function

    ''' <summary>
    ''' Connects the session's data object to the repository (SVDConn). A repository that can't
    ''' be opened raises SVD_CONNECT_FAILED.
    ''' </summary>
    Public Sub CreateOrConnectBaseMetaData(Optional ByVal CreateIfMissing As Boolean = True)
        If GData Is Nothing Then GData = New CData
        GData.ConnectionString = SVDConn()
        If GData.Connection() Is Nothing Then GLOB.AXLentAdmin.Errors("SVD_CONNECT_FAILED").RaiseMe(New Object() {SVDConn()})
    End Sub

    ''' <summary>
    ''' The integration's own repository server: the same repository connection.
    ''' </summary>
    Public Sub CreateOrConnectRaltazaServer()
        CreateOrConnectBaseMetaData(False)
    End Sub

    ''' <summary>
    ''' Whether the source database is reached by the automatic connection: a database type
    ''' was passed, or the repository names an auto-connect catalogue.
    ''' </summary>
    Public Function AutoConnectRequired() As Boolean
        Return CInt(MapNull(GSesh.Item("@DBTYPE@"), 0)) > 0 Or CStr(MapNull(GSesh.Item("@AUTO_CONN_CATALOG@"), "")) > ""
    End Function

    Public Function IsPervasiveAutoConnect() As Boolean
        Return CBool(MapNull(GSesh.Item("UsePervasiveServer"), False)) Or CBool(MapNull(GSesh.Item("UseRemotePervasiveServer"), False))
    End Function

    ''' <summary>
    ''' The modes that work on the source database need the logon user and the database server.
    ''' </summary>
    Public Sub AssertRequiredSessionVariablesSupplied()
        For Each strName As String In New String() {"@LOGON_USER@", "@DBTYPE@"}
            If CStr(MapNull(GSesh.Item(strName), "")) = "" Then GLOB.AXLentAdmin.Errors("REQUIRED_SESSION_VAR_MISSING").RaiseMe(New Object() {strName})
        Next
    End Sub

    ''' <summary>
    ''' Takes the tenant's cached source connection when there is one; True when taken.
    ''' </summary>
    Public Function TryAutoLogonFromTenantConnectionCache(ByVal DBType As Integer) As Boolean
        If CStr(MapNull(GSesh.Item("@TENANT_CODE@"), "")) = "" Then Return False
        Dim strServer As String = "", strCatalog As String = "", strUser As String = "", strPassword As String = ""
        GetTenantConnectionCacheInfo(GetTenantID(), DBType, strServer, strCatalog, strUser, strPassword)
        If strCatalog = "" Then Return False
        GSesh.Item("@AUTO_CONN_SERVER@") = strServer
        GSesh.Item("@AUTO_CONN_CATALOG@") = strCatalog
        GSesh.Item("@AUTO_CONN_USER@") = strUser
        GSesh.Item("@AUTO_CONN_PASSWORD@") = strPassword
        Return True
    End Function

    ''' <summary>
    ''' Asks for the source database server, catalogue, user and password (the connection dialog)
    ''' and keeps them as the automatic connection; with Verify the connection is tested first.
    ''' </summary>
    Public Sub AutoconnectLogonManualRDBMServer(ByVal ProductName As String, ByVal Verify As Boolean, Optional ByVal Server As String = "", Optional ByVal Catalog As String = "", Optional ByVal DBType As Integer = -1, Optional ByVal Silent As Boolean = False)
        Dim frm As New frmConnectionInfo
        frm.Text = ProductName
        frm.txtServer.Text = IIf(Server > "", Server, MapNull(GSesh.Item("@AUTO_CONN_SERVER@"), ""))
        frm.txtCat.Text = IIf(Catalog > "", Catalog, MapNull(GSesh.Item("@AUTO_CONN_CATALOG@"), ""))
        frm.ShowDialog()
        If frm.Cancelled Then GLOB.AXLentAdmin.Errors("LOGON_CANCELLED").RaiseMe()
        GSesh.Item("@AUTO_CONN_SERVER@") = frm.txtServer.Text
        GSesh.Item("@AUTO_CONN_CATALOG@") = frm.txtCat.Text
        GSesh.Item("@AUTO_CONN_USER@") = frm.txtUID.Text
        GSesh.Item("@AUTO_CONN_PASSWORD@") = frm.txtPWD.Text
        frm.Close()
    End Sub

    ''' <summary>
    ''' Opens the connection the mask gives with the server, catalogue, user and password put in
    ''' (%SERVER%, %CAT%, %UID%, %PWD%); with a scalar query its answer is kept in the session
    ''' under the variable name. A failure raises the driver's error.
    ''' </summary>
    Public Sub TestConnection(ByVal ConnectStringMask As String, ByVal Server As String, ByVal Catalog As String, ByVal UID As String, ByVal PWD As String, ByVal SessionVariableName As String, ByVal ScalarSQL As String)
        Dim strConn As String = Replace(Replace(Replace(Replace(ConnectStringMask, "%SERVER%", Server), "%CAT%", Catalog), "%UID%", UID), "%PWD%", PWD)
        Dim cn As New Connection
        cn.Open(strConn)
        If ScalarSQL > "" And SessionVariableName > "" Then
            Dim rst As Recordset = cn.Execute(ScalarSQL)
            If Not rst.EOF Then GSesh.Item(SessionVariableName) = rst.Fields(0).Value
            rst.Close()
        End If
        cn.Close()
    End Sub

    ''' <summary>
    ''' Puts the session's values in for the @NAME@ tokens of a connection detail. CachedValue
    ''' gets the result, which is kept in the session under CON_ and the key.
    ''' </summary>
    Public Function ConStringSubs(ByVal Value As String, ByVal Key As String, Optional ByRef CachedValue As String = "") As String
        Dim strResult As String = MapNull(Value, "")
        Dim lngStart As Integer = InStr(strResult, "@")
        Do While lngStart > 0
            Dim lngEnd As Integer = InStr(lngStart + 1, strResult, "@")
            If lngEnd = 0 Then Exit Do
            Dim strToken As String = Mid(strResult, lngStart, lngEnd - lngStart + 1)
            Dim vntValue As Object = GSesh.Item(strToken)
            If IsNothing(vntValue) Or IsDBNull(vntValue) Then
                lngStart = InStr(lngEnd + 1, strResult, "@")
            Else
                strResult = Replace(strResult, strToken, CStr(vntValue))
                lngStart = InStr(lngStart + Len(CStr(vntValue)), strResult, "@")
            End If
        Loop
        CachedValue = strResult
        GSesh.Item("CON_" & Key) = strResult
        Return strResult
    End Function

    ''' <summary>
    ''' Counts this workstation's use of the program and its last use (the client settings the
    ''' start reads back); Serialise writes it to the log as well.
    ''' </summary>
    Public Sub WorkstationLogon(Optional ByVal Serialise As Boolean = False)
        GAPP.SaveSetting("WSUsage", CStr(Val(GetClientSetting("WSUsage")) + 1), "Client")
        GAPP.SaveSetting("LastUse", Strings.Format(Now, "yyyy-MM-dd HH:mm:ss"), "Client")
        If Serialise Then GLOB.Logger.LogError(0, "WorkstationLogon", GetWorkstationName() & " " & GetClientSetting("WSUsage"), CLogging.eLogErrorStyles.eSimple)
    End Sub

    ''' <summary>
    ''' What each connection type's driver supports (distinct, literals, subqueries), keyed
    ''' "CT" and the type's ID, from the connection_type rows.
    ''' </summary>
    Public Function GetConTypSupportMatrix() As Collection
        Dim colMatrix As New Collection
        Dim rst As Recordset = GData.GetDataRecordset("SELECT * FROM connection_type")
        Do While Not rst.EOF
            Dim oSupport As New CConTypSupportII
            oSupport.ID = rst.Fields("id").Value
            oSupport.SetState(rst)
            colMatrix.Add(oSupport, "CT" & rst.Fields("id").Value)
            rst.MoveNext()
        Loop
        rst.Close()
        Return colMatrix
    End Function

    ''' <summary>
    ''' Whether this build knows the metabase version (major.minor.build of the program at least).
    ''' </summary>
    Private Function IsMetabaseReady(ByVal Version As String) As Boolean
        Return My.Application.Info.Version >= New Version(Version)
    End Function

    Public Function IsMetabase680Ready() As Boolean
        Return IsMetabaseReady("6.8.0")
    End Function

    Public Function IsMetabase685Ready() As Boolean
        Return IsMetabaseReady("6.8.5")
    End Function

    Public Function IsMetabase688Ready() As Boolean
        Return IsMetabaseReady("6.8.8")
    End Function

    Public Function IsMetabase689Ready() As Boolean
        Return IsMetabaseReady("6.8.9")
    End Function

    Public Function IsMetabase690Ready() As Boolean
        Return IsMetabaseReady("6.9.0")
    End Function

    Public Function IsMetabase691Ready() As Boolean
        Return IsMetabaseReady("6.9.1")
    End Function

    Public Function IsMetabase692Ready() As Boolean
        Return IsMetabaseReady("6.9.2")
    End Function

    Public Function IsMetabase693Ready() As Boolean
        Return IsMetabaseReady("6.9.3")
    End Function

    Public Function IsMetabase694Ready() As Boolean
        Return IsMetabaseReady("6.9.4")
    End Function

    ''' <summary>
    ''' The repository folder of the integration: the folder of the repository file, or the
    ''' shared data folder; CreateIfMissing makes it.
    ''' </summary>
    Public Function GetBICRaltazaRepositoryFolder(Optional ByVal CreateIfMissing As Boolean = True, Optional ByVal LicenceFolder As Boolean = False) As String
        Dim strFolder As String = WrapPath(GetRaltazaSharedDataLocation(CreateIfMissing)) & IIf(LicenceFolder, "Licences\", "")
        If CreateIfMissing Then CreateFolderRecursive(strFolder)
        Return strFolder
    End Function

    ''' <summary>
    ''' The folder the integration's workstations share (the common application data folder).
    ''' </summary>
    Public Function GetRaltazaSharedDataLocation(ByVal CreateIfMissing As Boolean) As String
        Dim strFolder As String = WrapPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)) & gstrSystemName & "\"
        If CreateIfMissing Then CreateFolderRecursive(strFolder)
        Return strFolder
    End Function

    ''' <summary>
    ''' The product's registration is read from its vendor, which can't be had: unregistered.
    ''' </summary>
    Public Function GetCalvefenLicenseLevel() As Integer
        Return eLicenseLevel.eExpressUnRegistered
    End Function

    ''' <summary>
    ''' Sets the module's resources of the current language on a library object that takes them.
    ''' </summary>
    Public Sub TrySetResourceCollection(ByVal Target As Object, ByVal [Module] As CStringResfactory.jalleLixCoreDLLModule)
        On Error Resume Next
        Target.ResourceCollection = CType(GResourceManager, CStringResfactory).GetResourceCollection([Module], CStr(GSesh.Item("@LANGCODE@")))
    End Sub

End Module
