' Models a customer row in saas_customer, together with its type, language, country and addresses,
' persisted through the CDataEntity base. Each of the three foreign id setters loads the
' referenced row and caches it for the matching read-only object property, and throws when no row
' is found. Addresses come in through AddChild, which binds each CSAASCustomerAddress to this
' customer and keeps it in both a local list and the base child collection. BillingAddress ignores
' that list and queries the database on each read. The connection string given to the constructor
' is passed on to each instance made by GetNewInstance.
Imports FENVELIN

<ALAuditableDataEntityAttribute()> Public Class CSAASCustomer : Inherits CDataEntity
    'Declare member vars
    Private mlngID As Long
    Private mstrFirstName As String
    Private mstrLastName As String
    Private mlngCustomerTypeID As Long
    Private mobjCustomerType As CSAASCustomerType
    Private mlngCustomerLanguageID As Long
    Private mobjCustomerLanguage As CLanguage
    Private mlngCustomerCountryID As Long
    Private mobjCustomerCountry As CCountry
    ''' <summary>
    ''' Filled only by AddChild and exposed as Addresses. It is created empty in the constructor and
    ''' never reassigned, so Addresses is never Nothing.
    ''' </summary>
    Private mclnCustomerAddresses As ArrayList
    Private mdtStamp As Date
    Private mstrTelNr As String
    Private mstrFaxNr As String
    Private mstrCellNr As String
    Private mstrEmailAddress As String
    Private mstrVatNr As String
    Private mblnActive As Boolean
    Private mblnCanSendMarketingInfo As Boolean
    Private mstrCountryCode_TelNr As String
    Private mstrAreaCode_TelNr As String
    Private mstrCountryCode_FaxNr As String
    Private mstrAreaCode_FaxNr As String
    Private mblnIsTrialCustomer As Boolean
    ''' <summary>
    ''' Nullable, so a customer who has not activated a trial can hold no date. It is mapped to
    ''' dt_trialactivated with the DateTime format.
    ''' </summary>
    Private mdtDateTrialActivated As Nullable(Of Date)
    Private mstrTrialActivationCode As String
    Private mstrWhereHeardOfUs As String
    Private mstrWhereHeardOfUsFreeText As String
    Private mstrSecurityQuestion As String
    Private mstrSecurityQuestionAnswer As String

    Property CountryCode_TelNr As String
        Get
            Return mstrCountryCode_TelNr
        End Get
        Set(value As String)
            mstrCountryCode_TelNr = value
        End Set
    End Property

    Property AreaCode_TelNr As String
        Get
            Return mstrAreaCode_TelNr
        End Get
        Set(value As String)
            mstrAreaCode_TelNr = value
        End Set
    End Property

    Property TelNr As String
        Get
            Return mstrTelNr
        End Get
        Set(value As String)
            mstrTelNr = value
        End Set
    End Property

    Property CountryCode_FaxNr As String
        Get
            Return mstrCountryCode_FaxNr
        End Get
        Set(value As String)
            mstrCountryCode_FaxNr = value
        End Set
    End Property

    Property AreaCode_FaxNr As String
        Get
            Return mstrAreaCode_FaxNr
        End Get
        Set(value As String)
            mstrAreaCode_FaxNr = value
        End Set
    End Property

    Property FaxNr As String
        Get
            Return mstrFaxNr
        End Get
        Set(value As String)
            mstrFaxNr = value
        End Set
    End Property

    Property CellNr As String
        Get
            Return mstrCellNr
        End Get
        Set(value As String)
            mstrCellNr = value
        End Set
    End Property

    Property EmailAddress As String
        Get
            Return mstrEmailAddress
        End Get
        Set(value As String)
            mstrEmailAddress = value
        End Set
    End Property

    Property VatNr As String
        Get
            Return mstrVatNr
        End Get
        Set(value As String)
            mstrVatNr = value
        End Set
    End Property

    Property Active As Boolean
        Get
            Return mblnActive
        End Get
        Set(value As Boolean)
            mblnActive = value
        End Set
    End Property

    Property FirstName As String
        Get
            Return mstrFirstName
        End Get
        Set(ByVal value As String)
            mstrFirstName = value
        End Set
    End Property

    Property LastName As String
        Get
            Return mstrLastName
        End Get
        Set(ByVal value As String)
            mstrLastName = value
        End Set
    End Property

    Property CustomerTypeId As Long
        Get
            Return mlngCustomerTypeID
        End Get
        Set(ByVal value As Long)
            ' The lookup uses CSAASCustomerType's own constructor, which resolves its connection
            ' through CSAASDB(""). The id is therefore checked against the configured default
            ' database, even when this customer was built with another connection string. On
            ' failure the exception is thrown before either field changes, so the previous id and
            ' cached object stay in place.
            Dim objCustomerType As New CSAASCustomerType
            If objCustomerType.GetByID(value) Then
                mlngCustomerTypeID = value
                mobjCustomerType = objCustomerType
            Else
                Throw New Exception("Invalid Customer Type ID : " & value)
            End If
        End Set
    End Property

    ReadOnly Property CustomerType As CSAASCustomerType
        Get
            Return mobjCustomerType
        End Get
    End Property

    Property CustomerLanguageId As Long
        Get
            Return mlngCustomerLanguageID
        End Get
        Set(ByVal value As Long)
            ' Follows the same check-then-cache pattern as CustomerTypeId: CustomerLanguage is
            ' updated only when GetByID finds the row.
            Dim objCustomerLanguage As New CLanguage
            If objCustomerLanguage.GetByID(value) Then
                mlngCustomerLanguageID = value
                mobjCustomerLanguage = objCustomerLanguage
            Else
                Throw New Exception("Invalid Customer Language ID : " & value)
            End If
        End Set
    End Property

    ReadOnly Property CustomerLanguage As CLanguage
        Get
            Return mobjCustomerLanguage
        End Get
    End Property

    Property CustomerCountryId As Long
        Get
            Return mlngCustomerCountryID
        End Get
        Set(ByVal value As Long)
            ' Follows the same pattern for the country. An unknown id throws with the id in the
            ' message and leaves CustomerCountry unchanged.
            Dim objCustomerCountry As New CCountry
            If objCustomerCountry.GetByID(value) Then
                mlngCustomerCountryID = value
                mobjCustomerCountry = objCustomerCountry
            Else
                Throw New Exception("Invalid Customer Country ID : " & value)
            End If
        End Set
    End Property

    ReadOnly Property CustomerCountry As CCountry
        Get
            Return mobjCustomerCountry
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so callers that add to it directly bypass AddChild and the base child
    ''' collection.
    ''' </summary>
    ReadOnly Property Addresses As ArrayList
        Get
            Return mclnCustomerAddresses
        End Get
    End Property

    ''' <summary>
    ''' Runs a fresh query on every read. The filter matches FkCustomerId equal to this customer's
    ''' ID and FkAddressTypeId equal to AddressTypeEnum.Billing (3). Zero matches gives Nothing, one
    ''' match returns that address, and two or more throw, so callers must handle both Nothing and
    ''' an exception. Addresses held only in the in-memory Addresses list are not considered.
    ''' </summary>
    ReadOnly Property BillingAddress As CSAASCustomerAddress
        Get
            Dim objCustomerAddresses As New CSAASCustomerAddress
            Dim objCustomerAddressFilter As CDataEntityFilter = objCustomerAddresses.GetNewFilter
            objCustomerAddressFilter.AddExpression(Nothing, New CDataEntityProperty("FkCustomerId"), New CDEExprOperator(CDEExprOperator.Types.Equal), Me.ID)
            objCustomerAddressFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.AND), New CDataEntityProperty("FkAddressTypeId"), New CDEExprOperator(CDEExprOperator.Types.Equal), CSAASAddresstype.AddressTypeEnum.Billing)
            Dim collCustomerAddresses As ArrayList = objCustomerAddresses.GetListOf(objCustomerAddressFilter)
            Dim objBillingAddress As CSAASCustomerAddress = Nothing
            If collCustomerAddresses.Count > 0 Then
                If collCustomerAddresses.Count > 1 Then
                    Throw New Exception("More than one billing address found for customer id : " & Me.ID)
                End If
                objBillingAddress = collCustomerAddresses(0)
            End If
            Return objBillingAddress
        End Get
    End Property

    Property CanSendMarketingInfo As Boolean
        Get
            Return mblnCanSendMarketingInfo
        End Get
        Set(ByVal value As Boolean)
            mblnCanSendMarketingInfo = value
        End Set
    End Property

    Property IsTrialCustomer As Boolean
        Get
            Return mblnIsTrialCustomer
        End Get
        Set(ByVal value As Boolean)
            mblnIsTrialCustomer = value
        End Set
    End Property

    Property DateTrialActivated As Nullable(Of Date)
        Get
            Return mdtDateTrialActivated
        End Get
        Set(ByVal value As Nullable(Of Date))
            mdtDateTrialActivated = value
        End Set
    End Property

    Property TrialActivationCode As String
        Get
            Return mstrTrialActivationCode
        End Get
        Set(value As String)
            mstrTrialActivationCode = value
        End Set
    End Property

    Property WhereHeardOfUs As String
        Get
            Return mstrWhereHeardOfUs
        End Get
        Set(value As String)
            mstrWhereHeardOfUs = value
        End Set
    End Property

    Property WhereHeardOfUsFreeText As String
        Get
            Return mstrWhereHeardOfUsFreeText
        End Get
        Set(value As String)
            mstrWhereHeardOfUsFreeText = value
        End Set
    End Property

    Property SecurityQuestion As String
        Get
            Return mstrSecurityQuestion
        End Get
        Set(value As String)
            mstrSecurityQuestion = value
        End Set
    End Property

    Property SecurityQuestionAnswer As String
        Get
            Return mstrSecurityQuestionAnswer
        End Get
        Set(value As String)
            mstrSecurityQuestionAnswer = value
        End Set
    End Property


    ''' <summary>
    ''' Read-only to callers; the field is written only by the protected _setreadonlyprop_DateStamp
    ''' below.
    ''' </summary>
    <ALRefreshDataEntityPropertyAfterInsertAttribute()> ReadOnly Property DateStamp As Date
        Get
            Return mdtStamp
        End Get
    End Property

    Protected Sub _setreadonlyprop_DateStamp(dateStamp As Date)
        mdtStamp = dateStamp
    End Sub

    ''' <summary>
    ''' An empty string makes CSAASDB read the connection from configuration. An INI: or SVD: prefix
    ''' is also resolved through configuration, and any other text is used as the connection string
    ''' as is.
    ''' </summary>
    Sub New(Optional ByVal ConnectionString As String = "")
        MyBase.New("saas_customer", "id", "ID", New CSAASDB(ConnectionString).ConnectionString, True)
        mclnCustomerAddresses = New ArrayList
    End Sub

    ''' <summary>
    ''' Boolean properties are mapped with the Num format and dates with DateTime; mappings given no
    ''' format use the base default. The fk_ columns map to CustomerTypeId, CustomerLanguageId and
    ''' CustomerCountryId, which are the validating properties above.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("firstname", "FirstName")
        MyBase.AddFieldPropertyMap("lastname", "LastName")
        MyBase.AddFieldPropertyMap("fk_country_id", "CustomerCountryId", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("fk_customertype_id", "CustomerTypeId", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("fk_language_id", "CustomerLanguageId", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("telnr", "TelNr")
        MyBase.AddFieldPropertyMap("faxnr", "FaxNr")
        MyBase.AddFieldPropertyMap("cellnr", "CellNr")
        MyBase.AddFieldPropertyMap("email_addr", "EmailAddress")
        MyBase.AddFieldPropertyMap("vat_nr", "VatNr")
        MyBase.AddFieldPropertyMap("b_active", "Active")
        MyBase.AddFieldPropertyMap("dt_stamp", "DateStamp", CData.SQLFormatEnum.DateTime)
        MyBase.AddFieldPropertyMap("b_sendmarketinginfo", "CanSendMarketingInfo", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("countrycode_telnr", "CountryCode_TelNr")
        MyBase.AddFieldPropertyMap("areacode_telnr", "AreaCode_TelNr")
        MyBase.AddFieldPropertyMap("countrycode_faxnr", "CountryCode_FaxNr")
        MyBase.AddFieldPropertyMap("areacode_faxnr", "AreaCode_FaxNr")
        MyBase.AddFieldPropertyMap("b_trialcust", "IsTrialCustomer", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("dt_trialactivated", "DateTrialActivated", CData.SQLFormatEnum.DateTime)
        MyBase.AddFieldPropertyMap("trial_activationcode", "TrialActivationCode")
        MyBase.AddFieldPropertyMap("where_heard_of_us", "WhereHeardOfUs")
        MyBase.AddFieldPropertyMap("where_heard_of_us_freetext", "WhereHeardOfUsFreeText")
        MyBase.AddFieldPropertyMap("security_question", "SecurityQuestion")
        MyBase.AddFieldPropertyMap("security_question_answer", "SecurityQuestionAnswer")
    End Sub

    ''' <summary>
    ''' MyBase.ConnectionString has already been resolved by CSAASDB. Passed back in, a resolved
    ''' string that starts with neither INI: nor SVD: falls to the branch that keeps it as is, so
    ''' the new instance uses the same database.
    ''' </summary>
    Overrides Function GetNewInstance() As Object
        Return New CSAASCustomer(MyBase.ConnectionString)
    End Function

    ''' <summary>
    ''' Records the master and picks the foreign key column from its type. A CCountry master uses
    ''' fk_country_id and a CLanguage master uses fk_language_id. Any other type leaves ForeignKey
    ''' as it was.
    ''' </summary>
    Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
        If TypeOf masterRelation Is CCountry Then
            MyBase.ForeignKey = "fk_country_id"
        End If
        If TypeOf masterRelation Is CLanguage Then
            MyBase.ForeignKey = "fk_language_id"
        End If
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        ' Each exposer pairs an id property with the read-only object property its setter caches,
        ' using a fresh prototype instance of the referenced type.
        MyBase.AddForeignObjectExposer("CustomerLanguageId", "CustomerLanguage", GUIEditMethodEnum.ReadOnly_AutoRefreshOFF, New CLanguage)
        MyBase.AddForeignObjectExposer("CustomerCountryId", "CustomerCountry", GUIEditMethodEnum.ReadOnly_AutoRefreshOFF, New CCountry)
        MyBase.AddForeignObjectExposer("CustomerTypeId", "CustomerType", GUIEditMethodEnum.ReadOnly_AutoRefreshOFF, New CSAASCustomerType)
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        ' A new CSAASCustomerAddress serves as the prototype for the Addresses child list.
        Dim objCustomerAddresses As New CSAASCustomerAddress
        MyBase.AddChildObjectExposer("Addresses", GUIEditMethodEnum.AutoRefresh_ONE_Click, objCustomerAddresses)
    End Sub

    ''' <summary>
    ''' Accepts only CSAASCustomerAddress. SetMasterRelationShip on the address sets its foreign key
    ''' to fk_customer_id before the address is stored in both mclnCustomerAddresses and the base
    ''' mclnChildren. Any other type throws. A Nothing argument fails the type test and then throws
    ''' a NullReferenceException from ToString.
    ''' </summary>
    Overrides Sub AddChild(obj As Object)
        If TypeOf obj Is CSAASCustomerAddress Then
            obj.SetMasterRelationShip(Me)
            mclnCustomerAddresses.Add(obj)
            MyBase.mclnChildren.Add(obj)
        Else
            Throw New Exception("Can't add this type of object " & obj.ToString)
        End If
    End Sub
End Class
