Imports FENVELIN

''' <summary>
''' One use of a subscription, saas_subscription_usage: which subscription and when.
''' </summary>
<ALAuditableDataEntity()> _
Public Class CSAASSubscriptionUsage
    Inherits CDataEntity

    Private mlngFKSubscriptionID As Long
    Private mdtDateUsed As Date

    Public Property FKSubscriptionID As Long
        Get
            Return mlngFKSubscriptionID
        End Get
        Set(value As Long)
            mlngFKSubscriptionID = value
        End Set
    End Property

    Public Property DateUsed As Date
        Get
            Return mdtDateUsed
        End Get
        Set(value As Date)
            mdtDateUsed = value
        End Set
    End Property

#Region "CDataEntity methods"

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASSubscriptionUsage
    End Function

    Public Sub New()
        MyBase.New("saas_subscription_usage", "id", "ID", New CSAASDB().ConnectionString)
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("fk_subscription_id", "FKSubscriptionID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("date_used", "DateUsed", CData.SQLFormatEnum.eDateTime)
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
