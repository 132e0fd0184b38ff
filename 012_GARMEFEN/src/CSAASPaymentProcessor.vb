' Maps rows of saas_paymentprocessor onto a CDataEntity, each row being a payment processor with a
' Name. BackOfficeID exposes one fixed id that does not come from the table.
Imports FENVELIN

<ALAuditableDataEntity()> _
Public Class CSAASPaymentProcessor
    Inherits CDataEntity

    ''' <summary>
    ''' Fixed at 1. BackOfficeID returns it widened to Long, whichever record is loaded.
    ''' </summary>
    Const BACKOFFICE_ID As Integer = 1

    Private mstrName As String

#Region " Constructor "

    Public Sub New()
        ' Binds to saas_paymentprocessor, with key column id as property ID and the default
        ' CSAASDB connection string.
        MyBase.New("saas_paymentprocessor", "id", "ID", New CSAASDB().ConnectionString, True)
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

    Public ReadOnly Property BackOfficeID() As Long
        Get
            Return BACKOFFICE_ID
        End Get
    End Property

#Region " overrided sub "
    Public Overrides Function GetNewInstance() As Object
        Return New CSAASPaymentProcessor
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
