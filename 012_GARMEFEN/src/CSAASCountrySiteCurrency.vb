' Maps a row of saas_country_sitecurrency: a country key, a currency-master key (FKCurrencyID,
' column fk_currencymaster_id), and a third column, fk_currency_id, that is filled from
' Dummy_CurrencyID. The constructor reads Dummy_CurrencyID at once, so each new instance already
' holds the ID that CSAASCurrency.GetMinID returns before anything else touches it.
Option Strict Off
Option Explicit On 

Imports FENVELIN

<ALAuditableDataEntityAttribute()> _
Public Class CSAASCountrySiteCurrency
    Inherits CDataEntity

    Private mlngFKCountryID As Long
    Private mlngFKCurrencyID As Long
    Public Property FKCountryID() As Long
        Get
            FKCountryID = mlngFKCountryID
        End Get
        Set(ByVal Value As Long)
            mlngFKCountryID = Value
        End Set
    End Property
    Public Property FKCurrencyID() As Long
        Get
            FKCurrencyID = mlngFKCurrencyID
        End Get
        Set(ByVal Value As Long)
            mlngFKCurrencyID = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New("saas_country_sitecurrency", "id", "ID", New CSAASDB("").ConnectionString, True)
        ' The read is made only for its side effect of loading mlngFKDummyCurrencyID; the local
        ' variable is never used.
        Dim lngDummyCurrencyID As Long = Dummy_CurrencyID
    End Sub

    Private mlngFKDummyCurrencyID As Long
    Public Property Dummy_CurrencyID() As Long
        Get
            ' For a Long, = Nothing tests for 0, so a zero value triggers the lookup. If GetMinID
            ' returns 5, the field becomes 5 and later reads skip the query. If it returns 0,
            ' every read queries again, and setting 0 through the setter also forces a new lookup.
            If mlngFKDummyCurrencyID = Nothing Then
                With New CSAASCurrency
                    mlngFKDummyCurrencyID = .GetMinID
                End With
            End If
            Return mlngFKDummyCurrencyID
        End Get
        Set(ByVal Value As Long)
            mlngFKDummyCurrencyID = Value
        End Set
    End Property

    Protected Overrides Sub SetFieldPropertyMappings()
        'Establish Property to Field Mappings
        MyBase.AddFieldPropertyMap("fk_country_id", "FKCountryID", CData.SQLFormatEnum.eSqlNumber)
        MyBase.AddFieldPropertyMap("fk_currencymaster_id", "FKCurrencyID", CData.SQLFormatEnum.eSqlNumber)
        ' fk_currency_id is fed from Dummy_CurrencyID, not from FKCurrencyID, which maps to
        ' fk_currencymaster_id.
        MyBase.AddFieldPropertyMap("fk_currency_id", "Dummy_CurrencyID", CData.SQLFormatEnum.eSqlNumber)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASCountrySiteCurrency
    End Function

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        'No foreign objects to be exposed
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        'No Children to Expose
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
        'No children
    End Sub

End Class
