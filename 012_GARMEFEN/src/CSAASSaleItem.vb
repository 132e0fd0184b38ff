' Represents one line of a sale in saas_salesitems: the product bought, an optional subscription
' package, the unit and number of units sold, the prices and a free flag. CSAASSale.AddChild links
' each item to its sale through SetMasterRelationShip and sums LinePrice into the sale total. On
' payment, CSAASSale.Pay turns each item into a subscription built from its product, unit and
' SaleUnits. Related objects are loaded by ID and kept in fields once found.
Imports FENVELIN

<ALAuditableDataEntity()> _
Public Class CSAASSaleItem
    Inherits CDataEntity

    Private mlngId As Int64
    Private mlngFkSaleId As Int64
    Private mobjSale As CSAASSale
    Private mlngFkSubscriptionPackageId As System.Nullable(Of Int64)
    Private mobjSubscriptionPackage As CSAASSubscriptionPackage
    Private mlngProductId As Int64
    Private mobjProduct As CSAASProduct
    Private mdblLinePrice As Double
    Private mdblUnitPrice As Double
    Private mdtStamp As Date
    Private mlngFKSubscriptionUnitID As CSAASSubscriptionUnit.SubscriptionUnitEnum
    Private mlngFreeSubscriptionTypeID As Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum)
    Private mlngSaleUnits As Int64
    Private mblnIsFree As Boolean

#Region "Properties"

    ''' <summary>
    ''' The sale ID the item belongs to
    ''' </summary>
    ''' <value>The sale ID</value>
    ''' <returns>The sale ID</returns>
    ''' <remarks>long</remarks>
    Public Property FkSaleId As Int64
        Get
            Return mlngFkSaleId
        End Get
        Set(value As Int64)
            mlngFkSaleId = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the parent sale by FkSaleId on the first read and returns that same object on later
    ''' reads.
    ''' </summary>
    Public ReadOnly Property Sale As CSAASSale
        Get
            If mobjSale Is Nothing Then
                Dim objsale As New CSAASSale
                objsale.GetByID(mlngFkSaleId)
                mobjSale = objsale
            End If

            Return mobjSale
        End Get
    End Property

    ''' <summary>
    ''' The product ID - refer to the CSAASProduct class
    ''' </summary>
    ''' <value>The product ID</value>
    ''' <returns>The product ID</returns>
    ''' <remarks>long</remarks>
    Public Property FkProductId As Int64
        Get
            Return mlngProductId
        End Get
        Set(value As Int64)
            ' The product must exist: the setter loads it and stores both the ID and the object,
            ' or it throws and keeps the old values; Product stays Nothing until this setter
            ' succeeds.
            Dim objProd As New CSAASProduct
            If objProd.GetByID(value) Then
                mlngProductId = value
                mobjProduct = objProd
            Else
                Throw New Exception("Invalid Product ID: " & value)
            End If
        End Set
    End Property

    Public ReadOnly Property Product As CSAASProduct
        Get
            Return mobjProduct
        End Get
    End Property

    Public Property FkSubscriptionPackageId As System.Nullable(Of Int64)
        Get
            Return mlngFkSubscriptionPackageId
        End Get
        Set(value As System.Nullable(Of Int64))
            mlngFkSubscriptionPackageId = value
        End Set
    End Property

    ''' <summary>
    ''' Get access to the subscription package associated with this sale
    ''' </summary>
    Public ReadOnly Property SubscriptionPackage() As CSAASSubscriptionPackage
        Get
            ' Requires FkSubscriptionPackageId to have a value, since .Value is read; an ID with
            ' no package throws, and a found package is cached.
            If mobjSubscriptionPackage Is Nothing Then
                Dim objsubsvr As New CSAASSubscriptionPackage
                If Not objsubsvr.GetByID(mlngFkSubscriptionPackageId.Value) Then Throw New Exception("Invalid subscription package id : " & mlngFkSubscriptionPackageId)
                mobjSubscriptionPackage = objsubsvr
            End If

            Return mobjSubscriptionPackage
        End Get
    End Property

    ''' <summary>
    ''' The total price paid for this item
    ''' </summary>
    ''' <remarks>raw double</remarks>
    Public Property LinePrice As Double
        Get
            Return mdblLinePrice
        End Get
        Set(value As Double)
            mdblLinePrice = value
        End Set
    End Property

    ''' <summary>
    ''' The price per unit - if applicable . Can be get from the subscription package itself.
    ''' </summary>
    Public Property UnitPrice As Double
        Get
            Return mdblUnitPrice
        End Get
        Set(value As Double)
            mdblUnitPrice = value
        End Set
    End Property

    Public Property SubscriptionUnit As CSAASSubscriptionUnit.SubscriptionUnitEnum
        Get
            Return mlngFKSubscriptionUnitID
        End Get
        Set(value As CSAASSubscriptionUnit.SubscriptionUnitEnum)
            mlngFKSubscriptionUnitID = value
        End Set
    End Property

    ''' <summary>
    ''' Counted in SubscriptionUnit (uses, days, months or years); Pay turns it into a use count or
    ''' a ValidTo date, e.g. 2 with a year unit gives two years from payment.
    ''' </summary>
    Public Property SaleUnits As Int64
        Get
            Return mlngSaleUnits
        End Get
        Set(value As Int64)
            mlngSaleUnits = value
        End Set
    End Property


    Public Property FreeSubscriptionType As Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum)
        Get
            Return mlngFreeSubscriptionTypeID
        End Get
        Set(value As Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum))
            mlngFreeSubscriptionTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Copied onto the subscription created by Pay, separately from the sale's own free status.
    ''' </summary>
    Public Property IsFree As Boolean
        Get
            Return mblnIsFree
        End Get
        Set(value As Boolean)
            mblnIsFree = value
        End Set
    End Property

    ReadOnly Property DateStamp() As Date
        Get
            Return mdtStamp
        End Get
    End Property

    ''' <summary>
    ''' Sets DateStamp's field directly, because the property has no setter.
    ''' </summary>
    Protected Sub _setreadonlyprop_DateStamp(ByVal stampValue As Date)
        mdtStamp = stampValue
    End Sub

#End Region

#Region "CDataEntity methods"
    Public Overrides Function GetNewInstance() As Object
        Return New CSAASSaleItem
    End Function

    Public Sub New()
        MyBase.New("saas_salesitems", "id", "ID", New CSAASDB().ConnectionString)

    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("fk_sales_id", "FkSaleId", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_product_id", "FkProductId", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_subscriptionpackage_id", "FkSubscriptionPackageId", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_subscription_unit_id", "SubscriptionUnit", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("sale_units", "SaleUnits", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("line_price", "LinePrice", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("price_per_unit", "UnitPrice", CData.SQLFormatEnum.SQLFTNumber)

        AddFieldPropertyMap("fk_subscriptionfreetype_id", "FreeSubscriptionType", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("is_free", "IsFree", CData.SQLFormatEnum.SQLFTString)
        AddFieldPropertyMap("dt_stamp", "DateStamp", CData.SQLFormatEnum.SQLFTDate)
    End Sub

    ''' <summary>
    ''' Called by CSAASSale.AddChild; records fk_sales_id and its property FkSaleId as the foreign
    ''' key to the parent sale.
    ''' </summary>
    Public Overrides Function SetMasterRelationShip(masterRelation As Object)
        Me.MasterRelation = masterRelation
        ForeignKey = "fk_sales_id"
        ForeignKeyProperty = "FkSaleId"
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        ' Exposes FkProductId as a drop-down choice of CSAASProduct, shown through the Product
        ' property.
        MyBase.AddForeignObjectExposer("FkProductId", "Product", GUIEditMethodEnum.eEditInDropDownGUI, New CSAASProduct)
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        ' no childeren
    End Sub

    Public Overrides Sub AddChild(obj As Object)
        ' not applicable
    End Sub
#End Region

End Class
