' Represents rows of the tenant_conn_cache table: the tenant and connection type a row belongs to,
' and the database server, catalog, user and password for it. Only the two ids and the four
' database fields are mapped to columns. TenantName and ConnTypeName are filled by lookups that
' run whenever TenantId or ConnTypeId is set, each through a new cTenant or cConnectionType on the
' entity's own ConnectionString. The password is held encrypted in DBPswd. DBPswdNoAccess gives a
' masked view of it and takes plain text to encrypt.
Imports FENVELIN

Public Class cTenantConnCache
    Inherits CDataEntity
    Private gTentantId As Integer
    Private gTenantName As String
    Private gConnTypeId As Integer
    Private gConnTypeName As String
    Private gDBServer As String
    Private gDBCatalog As String
    Private gDBUId As String
    Private gDBPswd As String

    Public Property TenantId() As Integer
        Get
            Return gTentantId
        End Get
        Set(ByVal value As Integer)
            gTentantId = value
            ' The lookup runs on every assignment, so each set costs one read by id. If no tenant
            ' has that id, TenantName keeps whatever value it had before.
            LoadTenant(value)
        End Set
    End Property

    Public Property TenantName() As String
        Get
            Return gTenantName
        End Get
        Set(ByVal value As String)
            gTenantName = value
        End Set
    End Property

    Public Property ConnTypeId() As Integer
        Get
            Return gConnTypeId
        End Get
        Set(ByVal value As Integer)
            gConnTypeId = value
            ' Same rule as for TenantId: an unknown id leaves ConnTypeName unchanged.
            LoadConnType(value)
        End Set
    End Property

    Public Property ConnTypeName() As String
        Get
            Return gConnTypeName
        End Get
        Set(ByVal value As String)
            gConnTypeName = value
        End Set
    End Property

    Public Property DBServer() As String
        Get
            Return gDBServer
        End Get
        Set(ByVal value As String)
            gDBServer = value
        End Set
    End Property

    Public Property DBCatalog() As String
        Get
            Return gDBCatalog
        End Get
        Set(ByVal value As String)
            gDBCatalog = value
        End Set
    End Property

    Public Property DBUId() As String
        Get
            Return gDBUId
        End Get
        Set(ByVal value As String)
            gDBUId = value
        End Set
    End Property

    Public Property DBPswd() As String
        Get
            Return gDBPswd
        End Get
        Set(ByVal value As String)
            gDBPswd = value
        End Set
    End Property

    ''' <summary>
    ''' Not mapped to any column; reads and writes both go through DBPswd, which is mapped.
    ''' </summary>
    Public Property DBPswdNoAccess() As String
        Get

            Dim lLen As Integer
            Dim lStr As String

            ' Decrypts only to learn the length and returns that many asterisks, so a stored
            ' password that decrypts to "abc" is shown as "***".
            lStr = modDBPasswords.Decrypt(DBPswd)
            lLen = lStr.Length
            lStr = ""
            For i As Integer = 1 To lLen
                lStr = lStr & "*"
            Next
            Return lStr
        End Get
        Set(ByVal value As String)
            ' Null or empty input stores an empty DBPswd instead of encrypting it; any other value
            ' is stored as modDBPasswords.Encrypt output.
            If String.IsNullOrEmpty(value) Then
                DBPswd = ""
            Else
                DBPswd = modDBPasswords.Encrypt(value)
            End If
        End Set
    End Property

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("tenant_conn_cache", _
                    "id", "Id", _
                    ConnectionString, True)

    End Sub

    Private Sub LoadTenant(ByVal TId As Integer)

        Dim lobjTenant As New cTenant(ConnectionString)

        If lobjTenant.GetByID(TId) Then
            TenantName = lobjTenant.Name
        End If

        lobjTenant = Nothing
    End Sub

    Private Sub LoadConnType(ByVal CId As Integer)

        Dim lobjConnType As New cConnectionType(ConnectionString)

        If lobjConnType.GetByID(CId) Then
            ConnTypeName = lobjConnType.Name
        End If

        lobjConnType = Nothing
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New cTenantConnCache(ConnectionString)
    End Function

    Protected Overrides Sub SetChildObjectExposers()

    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("tenant_id", "TenantId", CData.SQLFormatEnum.SQLNumber)
        AddFieldPropertyMap("conn_type_id", "ConnTypeId", CData.SQLFormatEnum.SQLNumber)
        AddFieldPropertyMap("db_server", "DBServer", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("db_catalog", "DBCatalog", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("db_uid", "DBUId", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("db_pswd", "DBPswd", CData.SQLFormatEnum.SQLString)
    End Sub
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        SetMasterRelationShip = Nothing
    End Function
End Class
