Imports FENVELIN

''' <summary>
''' Maps one row of the accesor table, keyed by column id and exposed as Id. The connection string
''' is used exactly as given.
''' </summary>
Public Class clsUser
    Inherits CDataEntity

    Private gStrName As String
    Public Property Name As String
        Get
            Return gStrName
        End Get
        Set(ByVal Value As String)
            gStrName = Value
        End Set
    End Property

    Private gStrPassword As String
    Public Property Password As String
        Get
            Return gStrPassword
        End Get
        Set(ByVal Value As String)
            gStrPassword = Value
        End Set
    End Property

    Private gIntTypeId As Integer
    Public Property TypeId As Integer
        Get
            Return gIntTypeId
        End Get
        Set(ByVal Value As Integer)
            gIntTypeId = Value
        End Set
    End Property

    Private gIntBarred As Integer
    Public Property Barred As Integer
        Get
            Return gIntBarred
        End Get
        Set(ByVal Value As Integer)
            gIntBarred = Value
        End Set
    End Property

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("accesor", "id", "Id", ConnectionString, True)
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.cString)
        AddFieldPropertyMap("pswd", "Password", CData.SQLFormatEnum.cString)
        AddFieldPropertyMap("type_id", "TypeId", CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("barred", "Barred", CData.SQLFormatEnum.cNumeric)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        Return Nothing
    End Function

    Public Overrides Function GetNewInstance() As Object
        Return New clsUser(ConnectionString)
    End Function
End Class

''' <summary>
''' Maps one row of tenant_roles, which gives a tenant one role.
''' </summary>
Public Class cTenantRole
    Inherits CDataEntity

    Private mlngTenantId As Long
    Public Property TenantId() As Long
        Get
            Return mlngTenantId
        End Get
        Set(ByVal Value As Long)
            mlngTenantId = Value
        End Set
    End Property

    Private mlngRoleId As Long
    Public Property RoleId() As Long
        Get
            Return mlngRoleId
        End Get
        Set(ByVal Value As Long)
            mlngRoleId = Value
        End Set
    End Property

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("tenant_roles", "id", "Id", ConnectionString, True)
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("tenant_id", "TenantId", CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("role_id", "RoleId", CData.SQLFormatEnum.cNumeric)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        Return Nothing
    End Function

    Public Overrides Function GetNewInstance() As Object
        Return New cTenantRole(ConnectionString)
    End Function
End Class

''' <summary>
''' Maps one row of tenant_accesors, which gives a user (accesor) access to a tenant.
''' </summary>
Public Class cTenantAccesor
    Inherits CDataEntity

    Private mlngTenantId As Long
    Public Property TenantId() As Long
        Get
            Return mlngTenantId
        End Get
        Set(ByVal Value As Long)
            mlngTenantId = Value
        End Set
    End Property

    Private mlngAccesorId As Long
    Public Property AccesorId() As Long
        Get
            Return mlngAccesorId
        End Get
        Set(ByVal Value As Long)
            mlngAccesorId = Value
        End Set
    End Property

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("tenant_accesors", "id", "Id", ConnectionString, True)
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("tenant_id", "TenantId", CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("accesor_id", "AccesorId", CData.SQLFormatEnum.cNumeric)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        Return Nothing
    End Function

    Public Overrides Function GetNewInstance() As Object
        Return New cTenantAccesor(ConnectionString)
    End Function
End Class
