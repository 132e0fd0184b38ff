Imports FENVELIN

''' <summary>
''' Lookup table of the ways a subscription is paid: once off or recurring, saas_subscriptiontype.
''' </summary>
<ALAuditableDataEntity()> _
Public Class CSAASSubscriptionType
    Inherits CDataEntity

    Private mstrName As String

    ''' <summary>
    ''' Stored as numbers in fk_subscription_type_id, so they stay aligned with the ids in
    ''' saas_subscriptiontype.
    ''' </summary>
    Public Enum SubscriptionTypeEnum
        eOnceOff = 1
        eRecurring = 2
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
        Return New CSAASSubscriptionType
    End Function

    Public Sub New()
        MyBase.New("saas_subscriptiontype", "id", "ID", New CSAASDB().ConnectionString)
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
