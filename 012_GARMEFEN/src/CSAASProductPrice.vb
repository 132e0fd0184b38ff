' Persists one product price row in saas_productprice: a price for a product, country, currency,
' subscription type and subscription unit, valid from an effective date. The base CDataEntity
' moves column values into the properties listed in SetFieldPropertyMappings. The read-only object
' properties turn the stored foreign keys into freshly loaded records when they are read. Currency
' is the only one of those objects that is cached, and Dummy_CurrencyID is filled from the lowest
' CSAASCurrency ID when the constructor first reads it.
Option Strict On
Option Explicit On
Imports FENVELIN

<ALAuditableDataEntity()> Public Class CSAASProductPrice
    Inherits CDataEntity

#Region "Private Members"
    ''' <summary>
    ''' Holds the product key as text; FKProductID converts it with CLng on read and CStr on write,
    ''' so callers only ever see a Long.
    ''' </summary>
    Private mlngProductID As String
    Private mlngFKCurrencyID As Long
    Private mobjCurrency As CSAASCurrencyMaster
    Private mlngFKDummyCurrencyID As Long
    Private mlngFKCountryID As Long
    Private mlngSubscriptionUnitID As Long
    Private mlngSubscriptionTypeID As Long
    Private mdblPrice As Double
    Private mdtEffective As DateTime
    Private mdtStamp As DateTime
#End Region

#Region "Public Properties"

    Public Property FKProductID As Long
        Get
            FKProductID = CLng(mlngProductID)
        End Get
        Set(value As Long)
            mlngProductID = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Builds and loads a new CSAASProduct on every read; the result of GetByID is not checked, so
    ''' an unknown ID still yields an object.
    ''' </summary>
    ReadOnly Property Product As CSAASProduct
        Get
            Dim prod As New CSAASProduct
            prod.GetByID(FKProductID)
            Product = prod
        End Get
    End Property


    Public Property FKCountryID As Long
        Get
            FKCountryID = mlngFKCountryID
        End Get
        Set(value As Long)
            mlngFKCountryID = value
        End Set
    End Property

    ''' <summary>
    ''' Like Product, each read is a fresh database lookup with no caching.
    ''' </summary>
    ReadOnly Property Country As CCountry
        Get
            Dim ctry As New CCountry
            ctry.GetByID(FKCountryID)
            Country = ctry
        End Get
    End Property

    Public Property FKCurrencyID As Long
        Get
            FKCurrencyID = mlngFKCurrencyID
        End Get
        Set(value As Long)
            mlngFKCurrencyID = value
        End Set
    End Property

    ReadOnly Property Currency As CSAASCurrencyMaster
        Get
            ' Loads once and then reuses mobjCurrency; the cached object stays in place even if
            ' FKCurrencyID is changed afterwards.
            If mobjCurrency Is Nothing Then
                mobjCurrency = New CSAASCurrencyMaster()
                ' On a failed lookup the cache is cleared before throwing, so the next read tries
                ' the lookup again instead of returning a half-loaded object.
                If Not mobjCurrency.GetByID(mlngFKCurrencyID) Then
                    mobjCurrency = Nothing
                    Throw New Exception("Invalid currency id : " & mlngFKCurrencyID)
                End If
            End If
            Return mobjCurrency
        End Get
    End Property

    Public Property FKSubscriptionUnitID As Long
        Get
            FKSubscriptionUnitID = mlngSubscriptionUnitID
        End Get
        Set(value As Long)
            mlngSubscriptionUnitID = value
        End Set
    End Property

    ''' <summary>
    ''' Same uncached pattern as Product, and SubscriptionType below works the same way.
    ''' </summary>
    ReadOnly Property SubscriptionUnit As CSAASSubscriptionUnit
        Get
            Dim su As New CSAASSubscriptionUnit()
            su.GetByID(FKSubscriptionUnitID)
            Return su
        End Get
    End Property

    Public Property FKSubscriptionTypeID As Long
        Get
            FKSubscriptionTypeID = mlngSubscriptionTypeID
        End Get
        Set(value As Long)
            mlngSubscriptionTypeID = value
        End Set
    End Property

    ReadOnly Property SubscriptionType As CSAASSubscriptionType
        Get
            Dim st As New CSAASSubscriptionType()
            st.GetByID(FKSubscriptionTypeID)
            Return st
        End Get
    End Property


    Public Property Price As Double
        Get
            Price = mdblPrice
        End Get
        Set(value As Double)
            mdblPrice = value
        End Set
    End Property

    Public Property EffectiveDate As DateTime
        Get
            Return mdtEffective
        End Get
        Set(value As DateTime)
            mdtEffective = value
        End Set
    End Property



    ReadOnly Property DateStamp As DateTime
        Get
            Return mdtStamp
        End Get
    End Property

    ''' <summary>
    ''' The only way to change mdtStamp, since DateStamp has no setter; it is open to this class and
    ''' its subclasses.
    ''' </summary>
    Protected Sub _setreadonlyprop_DateStamp(ByVal dateStamp As DateTime)
        mdtStamp = dateStamp
    End Sub

#End Region

    Public Sub New()
        ' Binds the entity to saas_productprice with the id/ID key names and a CSAASDB connection
        ' string; the read of Dummy_CurrencyID that follows fires its lazy lookup as soon as an
        ' instance is created.
        MyBase.New("saas_productprice", "id", "ID", New CSAASDB().ConnectionString, True)
        'make sure the dummy currency is loaded
        Dim currencyID As Long = Dummy_CurrencyID
    End Sub


    Public Overrides Sub AddChild(obj As Object)

    End Sub

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASProductPrice()
    End Function


    Protected Overrides Sub SetChildObjectExposers()

    End Sub

    ''' <summary>
    ''' Zero means not yet fetched, so the getter asks CSAASCurrency for its minimum ID; setting 0
    ''' makes the next read query again.
    ''' </summary>
    Public Property Dummy_CurrencyID As Long
        Get
            If mlngFKDummyCurrencyID = 0 Then
                Dim currency As New CSAASCurrency
                mlngFKDummyCurrencyID = currency.GetMinID
            End If
            Return mlngFKDummyCurrencyID
        End Get
        Set(currencyID As Long)
            mlngFKDummyCurrencyID = currencyID
        End Set
    End Property

    ''' <summary>
    ''' Each entry pairs a column with a property name that must match a public property exactly;
    ''' fk_currency_id feeds Dummy_CurrencyID while fk_currencymaster_id feeds FKCurrencyID, so each
    ''' row carries two currency columns.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("fk_product_id", "FKProductID", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("fk_currencymaster_id", "FKCurrencyID", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("fk_currency_id", "Dummy_CurrencyID", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("fk_country_id", "FKCountryID", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("fk_subscription_unit_id", "FKSubscriptionUnitID", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("fk_subscription_type_id", "FKSubscriptionTypeID", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("price", "Price", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("effective_date", "EffectiveDate", CData.SQLFormatEnum.eDateTime)
        MyBase.AddFieldPropertyMap("dt_stamp", "DateStamp", CData.SQLFormatEnum.eDateTime)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()

    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
        ' Rows under a product master are linked through the fk_product_id column.
        ForeignKey = "fk_product_id"
        ForeignKeyProperty = "fkProductID"
    End Function

End Class
