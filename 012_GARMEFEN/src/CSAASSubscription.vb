' Persists one customer subscription row in table saas_customer_report_subs, with
' column-to-property links declared in SetFieldPropertyMappings. The customer and product setters
' look the record up at once and throw if it is missing, while sale, payment and report are
' fetched lazily on first read. Active works out expiry on each read, from the calendar date for
' day, month and year units or from the usage count for use-based units. Use logs a usage row and,
' for use-based subscriptions, advances the count and saves. Save resets the active flag and the
' count for rows not yet stored.
Imports System.Data.SqlClient
Imports FENVELIN


<ALAuditableDataEntity()>
Public Class CSAASSubscription
    Inherits CDataEntity

    ''' <summary>
    ''' Assigned only through the FKCustomerID setter, which also fills mobjCustomer, so the id and
    ''' the cached customer always change together.
    ''' </summary>
    Dim mlngFKCustomerID As Int64
    Private mobjCustomer As CSAASCustomer


    Private mlngFkSaleId As Int64
    Dim mobjSale As CSAASSale


    Private mlngPaymentID As System.Nullable(Of Int64)
    Dim mobjPayment As CSAASPayment

    Private mlngProductID As Int64
    Dim mobjProduct As CSAASProduct


    Dim mlngReportID As Int64
    Private mobjReport As CSAASReport


    Private mdtStamp As Date
    Private mdtValidFrom As Date
    Private mdtValidTo As Date
    Private mlngValidForUses As Int64
    Private mlngUsageCount As Int64
    Private mlngSubscriptionUnitId As CSAASSubscriptionUnit.SubscriptionUnitEnum
    Private mlngSubscriptionUnits As Int64
    Private mblnActive As Boolean

    Private mlngFreeSubscriptionTypeID As System.Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum)

    Private mblnIsFree As Boolean


    Sub New()
        ' Binds the entity to key column id, exposed as the ID property, using the connection
        ' string built by CSAASDB.
        MyBase.New("saas_customer_report_subs", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub


    Public Property FkSaleID() As Int64
        Get
            Return mlngFkSaleId
        End Get
        Set(ByVal value As Int64)
            mlngFkSaleId = value

        End Set
    End Property

    Public ReadOnly Property Sale() As CSAASSale
        Get
            ' The sale is cached after the first read, so changing FkSaleID later does not reload
            ' it. The result of GetByID is not checked here, unlike in Payment and Report.
            If mobjSale Is Nothing Then

                Dim objSale As New CSAASSale
                objSale.GetByID(mlngFkSaleId)

                mobjSale = objSale
            End If
            Return mobjSale
        End Get
    End Property


    Public Property FKPaymentID() As System.Nullable(Of Int64)
        Get
            Return mlngPaymentID
        End Get
        Set(ByVal value As System.Nullable(Of Int64))
            mlngPaymentID = value
        End Set
    End Property

    Dim mblnDidGetPaymentObj As Boolean

    Public ReadOnly Property Payment() As CSAASPayment
        Get
            ' Loads the payment for FKPaymentID and throws when no row matches, so callers reading
            ' Payment must expect an exception for a missing id.
            If mblnDidGetPaymentObj = False Then
                Dim objPayment As New CSAASPayment
                If objPayment.GetByID(FKPaymentID) = True Then
                    mobjPayment = objPayment
                Else
                    Throw New Exception("Invalid payment id : " & FKPaymentID)
                End If


            End If

            Return mobjPayment

        End Get

    End Property


    Public Property FKCustomerID() As Int64
        Get
            Return mlngFKCustomerID
        End Get
        Set(ByVal value As Int64)
            ' The customer is looked up before anything is stored. On failure it throws and keeps
            ' the previous id and object.
            Dim objCust As New CSAASCustomer("")

            If objCust.GetByID(value) = True Then
                mlngFKCustomerID = value
                mobjCustomer = objCust
            Else
                Throw New Exception("Couldn't find customer id : " & value)
            End If
        End Set
    End Property

    Public ReadOnly Property Customer() As CSAASCustomer
        Get
            Return mobjCustomer
        End Get
    End Property


    Public Property FkProductId() As Int64
        Get
            Return mlngProductID
        End Get

        Set(ByVal value As Int64)

            ' Same validate-then-assign rule as FKCustomerID: an unknown product id throws and
            ' leaves the old values in place.
            Dim objProduct As New CSAASProduct
            Dim blnGot As Boolean = objProduct.GetByID(value)
            If (blnGot = True) Then
                mlngProductID = value
                mobjProduct = objProduct
            Else
                Throw New Exception("Invalid Product ID: " & value)

            End If

        End Set
    End Property

    Public ReadOnly Property Product() As CSAASProduct
        Get

            Return mobjProduct

        End Get
    End Property


    Public Property FKReportID() As Int64
        Get
            Return mlngReportID
        End Get
        Set(ByVal value As Int64)
            mlngReportID = value
        End Set
    End Property

    Dim mblnDidGetReportObj As Boolean

    Public ReadOnly Property Report() As CSAASReport
        Get
            ' The flag is set before the lookup. A failed lookup therefore throws only once, and
            ' later reads return Nothing without retrying. Changing FKReportID after the first
            ' read does not reload the report.
            If mblnDidGetReportObj = False Then
                mblnDidGetReportObj = True

                Dim objReport As New CSAASReport("")
                Dim blnGot As Boolean = objReport.GetByID(mlngReportID)


                If blnGot = True Then
                    mobjReport = objReport
                Else
                    Throw New Exception("Invalid report id : " & FKReportID)
                End If

            End If


            Return mobjReport
        End Get
    End Property


    Public Property SubscriptionUnit() As CSAASSubscriptionUnit.SubscriptionUnitEnum
        Get
            Return mlngSubscriptionUnitId
        End Get
        Set(ByVal value As CSAASSubscriptionUnit.SubscriptionUnitEnum)
            mlngSubscriptionUnitId = value
        End Set
    End Property

    Public Property SubscriptionUnits() As Int64
        Get
            Return mlngSubscriptionUnits
        End Get
        Set(ByVal value As Int64)
            mlngSubscriptionUnits = value
        End Set
    End Property

    Public Property ValidFrom() As Date
        Get
            Return mdtValidFrom
        End Get
        Set(ByVal value As Date)
            mdtValidFrom = value

        End Set
    End Property

    Public Property ValidTo() As Date
        Get
            Return mdtValidTo
        End Get
        Set(ByVal value As Date)
            mdtValidTo = value

        End Set
    End Property

    Public Property ValidForUses() As Int64
        Get
            Return mlngValidForUses
        End Get
        Set(ByVal value As Int64)
            mlngValidForUses = value

        End Set
    End Property

    Public Property UsageCount() As Int64
        Get
            Return mlngUsageCount
        End Get
        Set(ByVal value As Int64)
            mlngUsageCount = value

        End Set
    End Property

    ''' <summary>
    ''' Lets subclasses set the usage count directly, alongside the public setter.
    ''' </summary>
    Protected Sub _setreadonlyprop_UsageCount(ByVal useCnt As Int64)
        mlngUsageCount = useCnt
    End Sub

    Public Property Active() As Boolean
        Get
            ' For time-based units, both dates are reduced to yyyyMMdd numbers, so the time of day
            ' is ignored. A ValidTo on today's date still counts as active because both numbers
            ' are equal. From the next day on, today's number is larger and the flag drops.
            If Me.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eDay Or Me.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eMonth Or Me.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eYear Then
                If CLng(Format(Now(), "yyyyMMdd")) > CLng(Format(ValidTo, "yyyyMMdd")) Then
                    ' The getter writes False into the stored flag. Once expired, the subscription
                    ' stays inactive on later reads until the setter assigns True again.
                    mblnActive = False

                End If
            End If

            If Me.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses Then
                ' With ValidForUses 5, a UsageCount of 5 makes the subscription inactive. A
                ' ValidForUses of 0 is inactive from the start.
                If Me.UsageCount >= Me.ValidForUses Then
                    mblnActive = False
                End If
            End If

            Return mblnActive
        End Get
        Set(ByVal value As Boolean)
            mblnActive = value

        End Set
    End Property


    Public Property FreeSubscriptionType() As System.Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum)
        Get
            Return mlngFreeSubscriptionTypeID
        End Get
        Set(ByVal value As System.Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum))
            mlngFreeSubscriptionTypeID = value
        End Set
    End Property

    Public Property IsFree() As Boolean
        Get
            Return mblnIsFree
        End Get
        Set(ByVal value As Boolean)
            mblnIsFree = value
        End Set
    End Property

    Public ReadOnly Property DateStamp() As Date
        Get
            Return mdtStamp
        End Get
    End Property

    Protected Sub _setreadonlyprop_DateStamp(ByVal dateStamp As Date)
        mdtStamp = dateStamp


    End Sub

    ''' <summary>
    ''' Records one usage dated now against this subscription's ID, whatever its unit or active
    ''' state. Call it on a saved subscription so the ID points at a stored row.
    ''' </summary>
    Public Sub Use()
        Dim objUsage As New CSAASSubscriptionUsage
        objUsage.FKSubscriptionID = Me.ID
        objUsage.DateUsed = Now()
        objUsage.Save()

        ' Only use-based subscriptions count usages here. For day, month or year units only the
        ' usage row is written, and expiry comes from ValidTo instead.
        If Me.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses Then
            mlngUsageCount += 1

            ' For example, with ValidForUses 3 and a count of 2, one Use raises the count to 3 and
            ' deactivates the subscription in the same save.
            If mlngUsageCount >= mlngValidForUses Then
                mblnActive = False
            End If
            ' ID is already positive here, so the reset in Save does not clear the incremented
            ' count.
            Me.Save()

        End If

    End Sub

    ''' <summary>
    ''' Hands the base class a blank instance of this concrete type.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New CSAASSubscription
    End Function

    Protected Overrides Sub SetFieldPropertyMappings()
        ' Property names are passed as strings, so renaming any property below means updating its
        ' entry here too.
        AddFieldPropertyMap("fk_sale_id", "FKSaleID", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("fk_payment_id", "FKPaymentID", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("fk_customer_id", "FKCustomerID", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("fk_product_id", "FKProductId", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("fk_report_id", "FKReportID", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("fk_subscription_unit_id", "SubscriptionUnit", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("valid_from", "ValidFrom", CData.SQLFormatEnum.eDate)
        AddFieldPropertyMap("valid_to", "ValidTo", CData.SQLFormatEnum.eDate)
        AddFieldPropertyMap("valid_foruses", "ValidForUses", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("usage_count", "UsageCount", CData.SQLFormatEnum.eNumeric)
        ' DateStamp has no setter. Within this class, only the protected
        ' _setreadonlyprop_DateStamp assigns mdtStamp.
        AddFieldPropertyMap("dt_stamp", "DateStamp", CData.SQLFormatEnum.eDateTime)
        AddFieldPropertyMap("subscription_units", "SubscriptionUnits", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("b_active", "Active", CData.SQLFormatEnum.eBoolean)
        AddFieldPropertyMap("fk_subscriptionfreetype_id", "FreeSubscriptionType", CData.SQLFormatEnum.eNumeric)
        AddFieldPropertyMap("is_free", "IsFree", CData.SQLFormatEnum.eBoolean)


    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        Me.MasterRelation = masterRelation

    End Function

    ''' <summary>
    ''' No foreign or child exposers are registered. Related records are reached through the lazy
    ''' and validated properties above.
    ''' </summary>
    Protected Overrides Sub SetForeignObjectExposers()

    End Sub

    Protected Overrides Sub SetChildObjectExposers()
    End Sub


    Public Overrides Sub AddChild(obj As Object)

    End Sub


    Public Overrides Sub Save()

        ' A row with no stored ID is always inserted active with zero usages, overriding any
        ' Active or UsageCount values set before the first save.
        If Me.ID <= 0 Then
            mblnActive = True
            mlngUsageCount = 0
        End If


        MyBase.Save()
    End Sub


End Class
