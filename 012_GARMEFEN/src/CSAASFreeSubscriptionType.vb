' Maps rows of saas_subscriptionfreetypes onto a CDataEntity, each row carrying only a Name. A
' nested enum holds two fixed values, and the relation hooks are left empty.
Imports FENVELIN
<ALAuditableDataEntity()> _
Public Class CSAASFreeSubscriptionType
    Inherits CDataEntity

    Enum FreeSubscriptionTypeEnum As Integer
        eFreeTrial = 1
        eMakeUnhappyCustomerHappy = 2
    End Enum

    Private mstrName As String

#Region "constructor"
    Public Sub New()
        ' Binds to saas_subscriptionfreetypes, with key column id as property ID and the default
        ' CSAASDB connection string.
        MyBase.New("saas_subscriptionfreetypes", "id", "ID", New CSAASDB().ConnectionString, True)
    End Sub

#End Region


#Region "props"
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property


#End Region

#Region "overrides"
    Public Overrides Function GetNewInstance() As Object
        Return New CSAASFreeSubscriptionType
    End Function


    Protected Overrides Sub SetFieldPropertyMappings()
        ' Name is the only mapped property. The key column id is named in the constructor instead.
        MyBase.AddFieldPropertyMap("name", "Name", FenveLin.CData.SQLFormatEnum.eString)
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        'no foreign key
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        'nothing
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
        'nothing
    End Sub
#End Region
End Class
