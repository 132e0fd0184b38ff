' Maps the saas_salestatus lookup table, which holds each status's name, and defines
' SaleStatusEnum, the values CSAASSale stores in fk_sale_status_id.
Imports FENVELIN

<ALAuditableDataEntity()> _
Public Class CSAASSaleStatus
    Inherits CDataEntity

    Private mstrName As String

    ''' <summary>
    ''' CSAASSale.Pay sets ePaid and refuses a second payment of a once-off sale in that state;
    ''' CSAASSale.IsFree is true only for eFree.
    ''' </summary>
    Public Enum SaleStatusEnum
        eFree = 1
        ePendingPayment = 2
        ePaid = 3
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
        Return New CSAASSaleStatus
    End Function

    Public Sub New()
        MyBase.New("saas_salestatus", "id", "ID", New CSAASDB().ConnectionString)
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
