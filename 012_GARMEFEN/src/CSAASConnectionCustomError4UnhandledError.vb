' Holds a custom description tied to a connection info id, stored in
' saas_connection_info_customerror4unhandlederrors through the CDataEntity base. Unlike the other
' entities here, it carries no ALAuditableDataEntityAttribute. It has no children or foreign
' objects: AddChild, the exposer hooks and SetMasterRelationShip do nothing.
Imports FENVELIN
Public Class CSAASConnectionCustomError4UnhandledError : Inherits CDataEntity
    Private mlngFKConnectionInfoID As Long
    Private mstrCustomDescription As String


    Property FKConnectionInfoID As Long
        Get
            Return mlngFKConnectionInfoID
        End Get
        Set(value As Long)
            mlngFKConnectionInfoID = value
        End Set
    End Property

    Property CustomDescription As String
        Get
            Return mstrCustomDescription
        End Get
        Set(value As String)
            mstrCustomDescription = value
        End Set
    End Property

    Public Sub New()
        MyBase.New("saas_connection_info_customerror4unhandlederrors", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub

    Overrides Sub AddChild(obj As Object)
        ' Do nothing
    End Sub

    Overrides Function GetNewInstance() As Object
        Return New CSAASConnectionCustomError4UnhandledError
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        ' Do nothing
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        ' The connection info id has no lookup in its setter, so any Long, including 0, is
        ' accepted and mapped as a number. The description is mapped as a string.
        MyBase.AddFieldPropertyMap("fk_connection_info_id", "FKConnectionInfoID", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("custom_description", "CustomDescription", CData.SQLFormatEnum.Str)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        ' Do nothing
    End Sub

    Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        ' Do nothing
    End Function
End Class
