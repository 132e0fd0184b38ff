' Stores one customer address in saas_customer_address, with its type and country, through the
' CDataEntity base. The type and country id setters load the referenced row, cache it for the
' Addresstype and Country properties, and throw on an unknown id. The customer id is stored as
' given. CSAASCustomer.AddChild calls SetMasterRelationShip to bind an address to its customer.
' CSAASCustomer.BillingAddress queries these rows by FkCustomerId and FkAddressTypeId.
Imports FENVELIN
<ALAuditableDataEntityAttribute()> Public Class CSAASCustomerAddress : Inherits CDataEntity
    Private mlngId As Long
    Private mlngFkCustomerId As Long
    Private mobjCustomer As CSAASCustomer
    Private mlngFkAddressTypeId As Long
    Private mobjAddresstype As CSAASAddresstype
    Private mstrAddressLine1 As String
    Private mstrAddressLine2 As String
    Private mstrCity As String
    Private mstrProvince As String
    Private mlngFkCountryId As Long
    Private mobjCountry As CCountry
    Private mstrPostalcode As String

    Sub New()
        MyBase.New("saas_customer_address", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub

    ''' <summary>
    ''' Unlike the type and country ids, this setter does no lookup, so any value is accepted. It is
    ''' also the ForeignKeyProperty named in SetMasterRelationShip.
    ''' </summary>
    Property FkCustomerId As Long
        Get
            Return mlngFkCustomerId
        End Get
        Set(ByVal value As Long)
            mlngFkCustomerId = value
        End Set
    End Property

    Property FkAddressTypeId As Long
        Get
            Return mlngFkAddressTypeId
        End Get
        Set(ByVal value As Long)
            ' The id must exist in saas_addresstype. BillingAddress compares it with
            ' AddressTypeEnum values, so, for example, Billing means id 3. A missing row throws
            ' and keeps the previous id and object.
            Dim objAddressType As New CSAASAddresstype
            If objAddressType.GetByID(value) Then
                mlngFkAddressTypeId = value
                mobjAddresstype = objAddressType
            Else
                Throw New Exception("Invalid CSAASAddresstype ID: " & value)
            End If
        End Set
    End Property

    ReadOnly Property Addresstype As CSAASAddresstype
        Get
            Return mobjAddresstype
        End Get
    End Property

    Property AddressLine1 As String
        Get
            Return mstrAddressLine1
        End Get
        Set(ByVal value As String)
            mstrAddressLine1 = value
        End Set
    End Property

    Property AddressLine2 As String
        Get
            Return mstrAddressLine2
        End Get
        Set(ByVal value As String)
            mstrAddressLine2 = value
        End Set
    End Property

    Property City As String
        Get
            Return mstrCity
        End Get
        Set(ByVal value As String)
            mstrCity = value
        End Set
    End Property

    Property Province As String
        Get
            Return mstrProvince
        End Get
        Set(ByVal value As String)
            mstrProvince = value
        End Set
    End Property

    Property FkCountryId As Long
        Get
            Return mlngFkCountryId
        End Get
        Set(ByVal value As Long)
            ' Uses the same check-then-cache pattern: Country is replaced only when GetByID finds
            ' the row.
            Dim objCountry As New CCountry
            If objCountry.GetByID(value) Then
                mlngFkCountryId = value
                mobjCountry = objCountry
            Else
                Throw New Exception("Invalid CCountry ID: " & value)
            End If
        End Set
    End Property

    ReadOnly Property Country As CCountry
        Get
            Return mobjCountry
        End Get
    End Property

    Property Postalcode As String
        Get
            Return mstrPostalcode
        End Get
        Set(ByVal value As String)
            mstrPostalcode = value
        End Set
    End Property

    Overrides Function GetNewInstance() As Object
        Return New CSAASCustomerAddress
    End Function

    ''' <summary>
    ''' Ids are mapped as Num; the text columns use the base default format.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("fk_customer_id", "FkCustomerId", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("fk_address_type_id", "FkAddressTypeId", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("address_line1", "AddressLine1")
        MyBase.AddFieldPropertyMap("address_line2", "AddressLine2")
        MyBase.AddFieldPropertyMap("city", "City")
        MyBase.AddFieldPropertyMap("province", "Province")
        MyBase.AddFieldPropertyMap("fk_country_id", "FkCountryId", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("postalcode", "Postalcode")
    End Sub

    ''' <summary>
    ''' Always uses fk_customer_id and FkCustomerId, whatever the master's type, so the customer is
    ''' the only master this mapping describes.
    ''' </summary>
    Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
        MyBase.ForeignKey = "fk_customer_id"
        MyBase.ForeignKeyProperty = "FkCustomerId"
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        ' Pairs each validated id with the object property its setter caches, using fresh
        ' prototypes of the referenced types.
        MyBase.AddForeignObjectExposer("FkAddressTypeId", "Addresstype", GUIEditMethodEnum.ReadOnly_AutoRefreshOFF, New CSAASAddresstype)
        MyBase.AddForeignObjectExposer("FkCountryId", "Country", GUIEditMethodEnum.ReadOnly_AutoRefreshOFF, New CCountry)
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        ' Do nothing
    End Sub

    ''' <summary>
    ''' Silently ignores the argument. Addresses have no children, and unlike CSAASCustomerAccessor,
    ''' nothing is thrown.
    ''' </summary>
    Overrides Sub AddChild(obj As Object)
        ' Do nothing
    End Sub
End Class
