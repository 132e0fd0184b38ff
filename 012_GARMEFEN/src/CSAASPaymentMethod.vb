' Maps rows of saas_paymentmethod onto a CDataEntity, each row being a payment method with a Name.
' CSAASPayment uses the nested enum as the type of its payment method id.
Imports FENVELIN

<ALAuditableDataEntity()> _
Public Class CSAASPaymentMethod
    Inherits CDataEntity

    ''' <summary>
    ''' CSAASPayment passes these values straight to GetByID, so 1, 2 and 3 are looked up as row ids
    ''' of this table.
    ''' </summary>
    Enum PaymentMethodEnum As Integer
        eCreditCard = 1
        eBankDeposit = 2
        eCheque = 3
    End Enum
    Private mstrName As String

#Region " Constructor "
    Public Sub New()
        ' Binds to saas_paymentmethod, with key column id as property ID and the default CSAASDB
        ' connection string.
        MyBase.New("saas_paymentmethod", "id", "ID", New CSAASDB().ConnectionString, True)
    End Sub

#End Region

#Region " Properties "
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

#End Region

#Region " overrided sub "
    ' GetNewInstance
    Public Overrides Function GetNewInstance() As Object
        Return New CSAASPaymentMethod
    End Function

    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.eString)
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        'no foreign key
    End Sub

#End Region

    Protected Overrides Sub SetChildObjectExposers()
        'nothing
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
        'nothing
    End Sub
End Class
