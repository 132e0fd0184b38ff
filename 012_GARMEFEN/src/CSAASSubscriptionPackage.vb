Imports FENVELIN

''' <summary>
''' A subscription package on offer, saas_subscriptionpackage: one product (and its report) for a
''' country, free or paid. Free packages carry their kind, e.g. a free trial.
''' </summary>
<ALAuditableDataEntity()> _
Public Class CSAASSubscriptionPackage
    Inherits CDataEntity

    Private mstrName As String
    Private mlngProductID As Long
    Private mlngReportID As Long
    Private mlngCountryID As Long
    Private mlngDummyCurrencyID As Long
    Private mblnActive As Boolean
    Private mblnIsFree As Boolean
    Private mlngFreeSubscriptionTypeID As System.Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum)
    Private mobjProduct As CSAASProduct

    Public Property Name As String
        Get
            Return mstrName
        End Get
        Set(value As String)
            mstrName = value
        End Set
    End Property

    Public Property FKProductID As Long
        Get
            Return mlngProductID
        End Get
        Set(value As Long)
            mlngProductID = value
            mobjProduct = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Loaded on first read for FKProductID.
    ''' </summary>
    Public ReadOnly Property Product As CSAASProduct
        Get
            If mobjProduct Is Nothing Then
                mobjProduct = New CSAASProduct
                mobjProduct.GetByID(mlngProductID)
            End If
            Return mobjProduct
        End Get
    End Property

    Public Property FKReportID As Long
        Get
            Return mlngReportID
        End Get
        Set(value As Long)
            mlngReportID = value
        End Set
    End Property

    Public Property FKCountryID As Long
        Get
            Return mlngCountryID
        End Get
        Set(value As Long)
            mlngCountryID = value
        End Set
    End Property

    Public Property FKDummyCurrencyID As Long
        Get
            Return mlngDummyCurrencyID
        End Get
        Set(value As Long)
            mlngDummyCurrencyID = value
        End Set
    End Property

    Public Property Active As Boolean
        Get
            Return mblnActive
        End Get
        Set(value As Boolean)
            mblnActive = value
        End Set
    End Property

    Public Property IsFree As Boolean
        Get
            Return mblnIsFree
        End Get
        Set(value As Boolean)
            mblnIsFree = value
        End Set
    End Property

    Public Property FreeSubscriptionType As System.Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum)
        Get
            Return mlngFreeSubscriptionTypeID
        End Get
        Set(value As System.Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum))
            mlngFreeSubscriptionTypeID = value
        End Set
    End Property

#Region "CDataEntity methods"

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASSubscriptionPackage
    End Function

    Public Sub New()
        MyBase.New("saas_subscriptionpackage", "id", "ID", New CSAASDB().ConnectionString)
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.SQLFTString)
        AddFieldPropertyMap("fk_product_id", "FKProductID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_report_id", "FKReportID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_country_id", "FKCountryID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_currency_id", "FKDummyCurrencyID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("b_active", "Active", CData.SQLFormatEnum.eBoolean)
        AddFieldPropertyMap("is_free", "IsFree", CData.SQLFormatEnum.eBoolean)
        AddFieldPropertyMap("fk_subscriptionfreetype_id", "FreeSubscriptionType", CData.SQLFormatEnum.SQLFTNumber)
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
