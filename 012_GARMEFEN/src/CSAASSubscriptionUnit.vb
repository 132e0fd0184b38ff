Imports FENVELIN

''' <summary>
''' Lookup table of the units a subscription is sold and counted in, saas_subscriptionunit.
''' </summary>
<ALAuditableDataEntity()> _
Public Class CSAASSubscriptionUnit
    Inherits CDataEntity

    Private mstrName As String

    ''' <summary>
    ''' Stored as numbers in fk_subscription_unit_id, so they stay aligned with the ids in
    ''' saas_subscriptionunit.
    ''' </summary>
    Public Enum SubscriptionUnitEnum
        eDay = 1
        eMonth = 2
        eYear = 3
        eUses = 4
    End Enum

    Public Property Name As String
        Get
            Return mstrName
        End Get
        Set(value As String)
            mstrName = value
        End Set
    End Property

#Region "CDataEntity methods"

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASSubscriptionUnit
    End Function

    Public Sub New()
        MyBase.New("saas_subscriptionunit", "id", "ID", New CSAASDB().ConnectionString)
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.SQLFTString)
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object)
        Me.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Public Overrides Sub AddChild(obj As Object)
        ' not applicable
    End Sub
#End Region

End Class
