' Maps saas_addresstype rows to objects holding one name, through the CDataEntity base. The
' constructor supplies the table, the id/ID key pair and the CSAASDB connection string, and the
' name column maps to Name.
Imports FENVELIN
<ALAuditableDataEntityAttribute()> Public Class CSAASAddresstype : Inherits CDataEntity
    Private mstrName As String

    ''' <summary>
    ''' These values are compared directly with address type ids; CSAASCustomer.BillingAddress
    ''' filters on Billing = 3. Each value must therefore equal the id of the matching table row.
    ''' </summary>
    Public Enum AddressTypeEnum
        Postal = 1
        Physical = 2
        Billing = 3
    End Enum

    Property Name As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    Sub New()
        MyBase.New("saas_addresstype", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub

    Overrides Function GetNewInstance() As Object
        Return New CSAASAddresstype
    End Function

    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("name", "Name")
    End Sub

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
