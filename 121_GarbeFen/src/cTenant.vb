' Represents rows of the tenant table as entities with a code and a name, built on the CDataEntity
' base. The base constructor gets the table name and the connection string.
' SetFieldPropertyMappings ties the code and name columns to the two properties. cTenantConnCache
' creates one of these to look up a tenant's name by id.
Imports FENVELIN
Public Class cTenant
    Inherits CDataEntity
    Private gCode As String
    Private gName As String

    Public Property Code() As String
        Get
            Return gCode
        End Get
        Set(ByVal value As String)
            gCode = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return gName
        End Get
        Set(ByVal value As String)
            gName = value
        End Set
    End Property

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("tenant", _
                    "id", "Id", _
                    ConnectionString, True)
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        ' The new instance uses this entity's connection string, so instances made this way read
        ' the same database.
        GetNewInstance = New cTenant(ConnectionString)
    End Function

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("code", "Code", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.SQLString)
    End Sub
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        SetMasterRelationShip = Nothing
    End Function

End Class
