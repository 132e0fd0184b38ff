' Maps a row of connection_info (a name, server, catalog, credentials and flags) onto properties
' that the FENVELIN CDataEntity base loads and saves. The connection string given to the
' constructor goes through CSAASDB, and GetNewInstance passes it on, so every copy uses the same
' database. ConnectionType and SystemType turn the stored numeric ids into CSAASConnectionType and
' CSAASSystemType objects, fetched anew on each read.
Imports FENVELIN
Public Class CSAASConnection
    Inherits CDataEntity
    Private mstrName As String
    Private mlngConnectionTypeID As Long
    Private mlngSystemTypeId As Long
    Private mstrServer As String
    Private mstrCatalog As String
    Private mstrUser As String
    Private mstrPassword As String
    Private mlngAutoConnect As Long

    Public Sub New(Optional ByVal ConnectionString As String = "")
        ' Any string given, including the empty default, goes to CSAASDB, and the base uses the
        ' ConnectionString that CSAASDB returns.
        MyBase.New("connection_info", "id", "ID", New CSAASDB(ConnectionString).ConnectionString, True)
    End Sub

    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    Public Property Server() As String
        Get
            Server = mstrServer
        End Get
        Set(ByVal Value As String)
            mstrServer = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared with no access keyword, so it is Public like the other properties.
    ''' </summary>
    Property Catalog() As String
        Get
            Catalog = mstrCatalog
        End Get
        Set(ByVal Value As String)
            mstrCatalog = Value
        End Set
    End Property

    Public Property User() As String
        Get
            User = mstrUser
        End Get
        Set(ByVal Value As String)
            mstrUser = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = mstrPassword
        End Get
        Set(ByVal Value As String)
            mstrPassword = Value
        End Set
    End Property

    Public Property AutoConnect() As Long
        Get
            AutoConnect = mlngAutoConnect
        End Get
        Set(ByVal Value As Long)
            mlngAutoConnect = Value
        End Set
    End Property

    Public Property ConnectionTypeId() As Long
        Get
            ConnectionTypeId = mlngConnectionTypeID
        End Get
        Set(ByVal Value As Long)
            mlngConnectionTypeID = Value
        End Set
    End Property

    Public ReadOnly Property ConnectionType() As CSAASConnectionType
        Get
            ' Builds and loads a new object by ConnectionTypeId on every access, so repeated reads
            ' each query the database. Keep a local copy when reading several of its members.
            ConnectionType = New CSAASConnectionType(ConnectionString)
            ConnectionType.GetByID(ConnectionTypeId)
        End Get
    End Property

    Public Property SystemTypeId() As Long
        Get
            SystemTypeId = mlngSystemTypeId
        End Get
        Set(ByVal Value As Long)
            mlngSystemTypeId = Value
        End Set
    End Property

    Public ReadOnly Property SystemType() As CSAASSystemType
        Get
            SystemType = New CSAASSystemType(ConnectionString)
            ' Same pattern as ConnectionType, looked up by SystemTypeId.
            SystemType.GetByID(SystemTypeId)
        End Get
    End Property

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        ' Passes this object's connection string so new instances load from the same database.
        GetNewInstance = New CSAASConnection(ConnectionString)
    End Function

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.sqlString)
        AddFieldPropertyMap("connection_type_id", "ConnectionTypeId", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("systemtype_id", "SystemTypeId", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("server", "Server", FENVELIN.CData.SQLFormatEnum.sqlString)
        AddFieldPropertyMap("catalog", "Catalog", FENVELIN.CData.SQLFormatEnum.sqlString)
        ' Some column names differ from their property names: uid maps to User, pwd to Password
        ' and is_pvs_auto_connect to AutoConnect.
        AddFieldPropertyMap("uid", "User", FENVELIN.CData.SQLFormatEnum.sqlString)
        AddFieldPropertyMap("pwd", "Password", FENVELIN.CData.SQLFormatEnum.sqlString)
        AddFieldPropertyMap("is_pvs_auto_connect", "AutoConnect", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
    End Function
End Class
