' Links a country to a currency master through the saas_country_currency table. Both keys are
' read-only to outside code and can be assigned only through the protected _setreadonlyprop_
' methods. Country and Currency load the referenced records on first read and keep them
' afterwards.
Option Strict Off
Option Explicit On 

Imports FENVELIN

<ALAuditableDataEntityAttribute()> _
Public Class CSAASCountryCurrency
    Inherits CDataEntity
    Private mlngFKCountryID As Long
    Private mlngFKCurrencyMasterID As Long

    Public Sub New()
        MyBase.New("saas_country_currency", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub

    Public ReadOnly Property FKCountryID() As Long
        Get
            FKCountryID = mlngFKCountryID
        End Get
    End Property

    Private mCountry As CCountry
    ''' <summary>
    ''' Loaded by GetByID on the first read, then cached in mCountry. A later change made through
    ''' _setreadonlyprop_FKCountryID does not clear the cache, so Country keeps returning the record
    ''' for the earlier key.
    ''' </summary>
    Public Overloads ReadOnly Property Country() As CCountry
        Get
            If mCountry Is Nothing Then
                mCountry = New CCountry
                mCountry.GetByID(mlngFKCountryID)
            End If
            Return mCountry
        End Get
    End Property

    Protected Sub _setreadonlyprop_FKCountryID(ByVal countryID As Long)
        mlngFKCountryID = countryID
    End Sub

    Public ReadOnly Property FKCurrencyMasterID() As Long
        Get
            FKCurrencyMasterID = mlngFKCurrencyMasterID
        End Get
    End Property

    Private mCurrency As CSAASCurrencyMaster
    ''' <summary>
    ''' Follows the same pattern as Country: built and loaded from mlngFKCurrencyMasterID on the
    ''' first read, then reused without reloading.
    ''' </summary>
    Public Overloads ReadOnly Property Currency() As CSAASCurrencyMaster
        Get
            If mCurrency Is Nothing Then
                mCurrency = New CSAASCurrencyMaster
                mCurrency.GetByID(mlngFKCurrencyMasterID)
            End If
            Return mCurrency
        End Get
    End Property

    Protected Sub _setreadonlyprop_FKCurrencyMasterID(ByVal currencyMasterID As Long)
        mlngFKCurrencyMasterID = currencyMasterID
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
        'no children
    End Sub

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASCountryCurrency
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        'No Children to Expose
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        'Establish Property to Field Mappings
        MyBase.AddFieldPropertyMap("fk_country_id", "FKCountryID", CData.SQLFormatEnum.eSqlNumber)
        MyBase.AddFieldPropertyMap("fk_currencymaster_id", "FKCurrencyMasterID", CData.SQLFormatEnum.eSqlNumber)
    End Sub

    ''' <summary>
    ''' Stores the relation on the base class and returns Nothing.
    ''' </summary>
    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        'No foreign objects to be exposed
    End Sub

End Class
