' Maps saas_customer_type rows to a single name through the CDataEntity base.
' CSAASCustomer.CustomerTypeId loads one of these by id to validate and cache a customer's type.
Imports FENVELIN
<ALAuditableDataEntityAttribute()> Public Class CSAASCustomerType : Inherits CDataEntity

    Private mstrName As String

    ''' <summary>
    ''' Typed Object but backed by a String field, so an assigned value is converted to String on
    ''' set, and the getter returns that String.
    ''' </summary>
    Property [Name] As Object
        Get
            Return mstrName
        End Get
        Set(value As Object)
            mstrName = value
        End Set
    End Property

    Sub New()
        MyBase.New("saas_customer_type", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("name", "Name")
    End Sub

    Overrides Function GetNewInstance() As Object
        Return New CSAASCustomerType
    End Function

    Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        ' Do nothing
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        ' Do nothing
    End Sub

    Overrides Sub AddChild(obj As Object)
        ' Do nothing
    End Sub
End Class
