' Represents a sale in saas_sales: who bought, how, in which currency, for what total and in what
' state, with its sale items held as children. Items arrive through AddChild, which links each one
' to this sale and recomputes TotalAmount from their line prices when the item is new. Pay checks
' the amount against that total, saves a CSAASPayment, marks and saves the sale as paid, then
' creates and saves one CSAASSubscription per sale item. Payments reads back the payment rows
' whose FKSaleID is this sale's ID.
Imports FENVELIN

<ALAuditableDataEntity()> _
Public Class CSAASSale
    Inherits CDataEntity

    Private mlngFKCustomerID As Int64
    Private mobjCustomer As CSAASCustomer
    Private mlngFKCurrencyID As Long
    Private mlngFKDummyCurrencyID As Long
    Private mobjCurrency As CSAASCurrencyMaster
    Private mlngFKPurchaseMethodID As Int64
    Private mobjPurchaseMethod As CSAASPurchaseMethod
    Private mlngSubscriptionTypeID As CSAASSubscriptionType.SubscriptionTypeEnum
    Private mdtSale As Date
    Private mdtCompleteOrPayment As Nullable(Of Date)
    Private mdblTotalAmt As Double
    Private mdtStamp As Date
    Private mlngSaleStatusId As CSAASSaleStatus.SaleStatusEnum
    Private mlngCapturedByAccessorID As Int64
    Private mstrRecurringSubTransactionID As String
    Private mlngRecurringSubNrMonths As Int64
    Private mlngFreeSubscriptionTypeID As Nullable(Of CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum)
    Private mstrSaleNote As String
    Private mstrSaleNumber As String

    ''' <summary>
    ''' Holds the CSAASSaleItem children added through AddChild; the same objects are also added to
    ''' the base class child list.
    ''' </summary>
    Private mclnSalesItems As New ArrayList

    ReadOnly Property SalesItems() As ArrayList
        Get
            Return mclnSalesItems
        End Get
    End Property

    ''' <summary>
    ''' Queries the payment table on each read, so the list reflects saved rows; it is empty, never
    ''' Nothing, when there are none.
    ''' </summary>
    ReadOnly Property Payments() As List(Of CSAASPayment)
        Get
            Dim objPayment As New CSAASPayment
            Dim objFilter As CDataEntityFilter
            Dim arrExisting As ArrayList
            Dim arrToReturn As New List(Of CSAASPayment)

            objFilter = objPayment.GetNewFilter
            objFilter.AddExpression(Nothing, New CDataEntityProperty("FKSaleID"), New CDEExprOperator(CDEExprOperator.Types.eEqualsTo), Me.ID)
            arrExisting = objPayment.GetListOf(objFilter)

            If arrExisting.Count > 0 Then
                For Each objToAdd As CSAASPayment In arrExisting
                    arrToReturn.Add(objToAdd)
                Next
            End If

            Return arrToReturn
        End Get
    End Property

    Public Property SubscriptionType() As CSAASSubscriptionType.SubscriptionTypeEnum
        Get
            Return mlngSubscriptionTypeID
        End Get
        Set(ByVal value As CSAASSubscriptionType.SubscriptionTypeEnum)
            mlngSubscriptionTypeID = value
        End Set
    End Property

    Public Property FKCustomerID() As Int64
        Get
            Return mlngFKCustomerID
        End Get
        Set(ByVal value As Int64)
            ' Setting the ID loads the customer first; an unknown ID throws and leaves both the ID
            ' and the cached Customer unchanged, so Customer is filled only through this setter.
            Dim objCustomer As New CSAASCustomer

            If objCustomer.GetByID(value) Then
                mlngFKCustomerID = value
                mobjCustomer = objCustomer
            Else
                Throw New Exception("Couldn't find customer id : " & value)
            End If
        End Set
    End Property

    Public Property FKCurrencyID() As Int64
        Get
            Return mlngFKCurrencyID
        End Get
        Set(ByVal value As Int64)
            mlngFKCurrencyID = value
        End Set
    End Property

    ''' <summary>
    ''' Loaded from FKCurrencyID on the first read and reused afterwards; an ID with no matching
    ''' currency throws.
    ''' </summary>
    ReadOnly Property Currency() As CSAASCurrencyMaster
        Get
            If mobjCurrency Is Nothing Then
                Dim objCurrency As New CSAASCurrencyMaster
                If Not objCurrency.GetByID(mlngFKCurrencyID) Then Throw New Exception("Invalid currency id : " & mlngFKCurrencyID)
                mobjCurrency = objCurrency
            End If
            Return mobjCurrency
        End Get
    End Property

    ReadOnly Property Customer() As CSAASCustomer
        Get
            Return mobjCustomer
        End Get
    End Property

    Public Property FKPurchaseMethodID() As Int64
        Get
            Return mlngFKPurchaseMethodID
        End Get
        Set(ByVal value As Int64)
            ' Same rule as FKCustomerID: the purchase method must exist, or the setter throws and
            ' keeps the old value.
            Dim pm As New CSAASPurchaseMethod
            If pm.GetByID(value) Then
                mlngFKPurchaseMethodID = value
                mobjPurchaseMethod = pm
            Else
                Throw New Exception("Invalid Purchase Method ID : " & value)
            End If
        End Set
    End Property

    Public Property SaleDate As Date
        Get
            Return mdtSale
        End Get
        Set(value As Date)
            mdtSale = value
        End Set
    End Property

    Public Property CompleteOrPaymentDate As Nullable(Of Date)
        Get
            Return mdtCompleteOrPayment
        End Get
        Set(value As Nullable(Of Date))
            mdtCompleteOrPayment = value
        End Set
    End Property

    Public Property TotalAmount As Double
        Get
            Return mdblTotalAmt
        End Get
        Set(value As Double)
            mdblTotalAmt = value
        End Set
    End Property

    Public Property SaleStatus As CSAASSaleStatus.SaleStatusEnum
        Get
            Return mlngSaleStatusId
        End Get
        Set(value As CSAASSaleStatus.SaleStatusEnum)
            mlngSaleStatusId = value
        End Set
    End Property

    Public Property FKCapturedByAccessorID As Int64
        Get
            Return mlngCapturedByAccessorID
        End Get
        Set(ByVal value As Int64)
            mlngCapturedByAccessorID = value
        End Set
    End Property

    Public Property RecurringSubTransactionId As String
        Get
            Return mstrRecurringSubTransactionID
        End Get
        Set(ByVal value As String)
            mstrRecurringSubTransactionID = value
        End Set
    End Property
    Public Property RecurringSubNrMonths As Int64
        Get
            Return mlngRecurringSubNrMonths
        End Get
        Set(ByVal value As Int64)
            mlngRecurringSubNrMonths = value
        End Set
    End Property

    Public Property SaleNote As String
        Get
            Return mstrSaleNote
        End Get
        Set(ByVal value As String)
            mstrSaleNote = value
        End Set
    End Property

    Public Property SaleNumber As String
        Get
            Return mstrSaleNumber
        End Get
        Set(ByVal value As String)
            mstrSaleNumber = value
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

    <ALRefreshDataEntityPropertyAfterInsert()> _
    ReadOnly Property DateStamp() As Date
        Get
            Return mdtStamp
        End Get
    End Property

    ''' <summary>
    ''' Sets DateStamp's field directly, because the property itself has no setter.
    ''' </summary>
    Protected Sub _setreadonlyprop_DateStamp(ByVal stampValue As Date)
        mdtStamp = stampValue
    End Sub

#Region " Public function"
    Public Sub Pay(pmtProcessorRef As String, userID As Int64, pmtAmount As Double, pmtMethod As CSAASPaymentMethod.PaymentMethodEnum, processorID As Int64, pmtDate As Date, pmtGwy As String)
        ' A once-off sale can be paid only once; a sale of another subscription type may be paid
        ' again, and each call adds a payment and new subscriptions.
        If Me.mlngSubscriptionTypeID = CSAASSubscriptionType.SubscriptionTypeEnum.eOnceOff And Me.SaleStatus = CSAASSaleStatus.SaleStatusEnum.ePaid Then Throw New Exception("Payment has already been made for this sale")
        ' The amount must equal TotalAmount exactly, as a Double comparison, so the items, and
        ' thus the total, must be set before paying.
        If pmtAmount <> Me.TotalAmount Then Throw New Exception("Payment amount doesn't match sale amount")

        Dim objProcessor As New CSAASPaymentProcessor
        Dim objUser As New CSAASAccessor
        Dim objPayment As New CSAASPayment

        ' Both IDs are checked before anything is saved, so a bad processor or user leaves no
        ' payment behind.
        If Not objProcessor.GetByID(processorID) Then Throw New Exception("Invalid payment processor id : " & processorID)
        If Not objUser.GetByID(userID) Then Throw New Exception("Invalid user id : " & userID)

        objPayment.FKSaleID = Me.ID
        objPayment.FKCapturedByAccessorID = userID
        objPayment.PaymentAmount = pmtAmount
        objPayment.FKPaymentmethodId = pmtMethod
        objPayment.FKPaymentProcessorID = processorID
        objPayment.PaymentDate = pmtDate
        objPayment.ProcessorReference = pmtProcessorRef
        objPayment.PaymentGateway = pmtGwy

        ' The payment is saved first so that its ID exists when the subscriptions below refer to
        ' it through FKPaymentID.
        objPayment.Save()

        Me.CompleteOrPaymentDate = pmtDate
        Me.SaleStatus = CSAASSaleStatus.SaleStatusEnum.ePaid
        ' The sale is saved as paid, with the payment date as its completion date, before any
        ' subscription is created.
        Me.Save()
        ' Each item becomes one subscription for the sale's customer; the item's Product must
        ' already be loaded, since its ReportID is read here.
        For Each objSubSaleItem As CSAASSaleItem In Me.SalesItems
            Dim objNewSub As New CSAASSubscription
            objNewSub.FKCustomerID = Me.FKCustomerID
            objNewSub.FkProductId = objSubSaleItem.FkProductId
            objNewSub.FKPaymentID = objPayment.ID
            objNewSub.FKReportID = objSubSaleItem.Product.ReportID
            objNewSub.FkSaleID = Me.ID
            objNewSub.SubscriptionUnit = objSubSaleItem.SubscriptionUnit
            objNewSub.SubscriptionUnits = objSubSaleItem.SaleUnits
            objNewSub.FreeSubscriptionType = objSubSaleItem.FreeSubscriptionType
            objNewSub.IsFree = objSubSaleItem.IsFree
            ' For use-based units the unit count becomes the number of allowed uses, and no dates
            ' are set.
            If objSubSaleItem.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses Then
                objNewSub.ValidForUses = objSubSaleItem.SaleUnits
            End If
            If objSubSaleItem.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eMonth Then
                objNewSub.ValidFrom = Now()
                ' Example: an item with SaleUnits 3 on a once-off sale is valid for three months
                ' from now, while on a recurring sale with RecurringSubNrMonths 1 it is valid for
                ' one month, whatever the item's units.
                If Me.SubscriptionType = CSAASSubscriptionType.SubscriptionTypeEnum.eRecurring Then
                    objNewSub.ValidTo = DateAdd(DateInterval.Month, Me.RecurringSubNrMonths, objNewSub.ValidFrom)
                Else
                    objNewSub.ValidTo = DateAdd(DateInterval.Month, objSubSaleItem.SaleUnits, objNewSub.ValidFrom)
                End If
            End If
            ' Day and year units count from the moment of payment and use the item's SaleUnits
            ' regardless of subscription type; a unit matching none of the four cases gets no
            ' dates.
            If objSubSaleItem.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eDay Then
                objNewSub.ValidFrom = Now()
                objNewSub.ValidTo = DateAdd(DateInterval.Day, objSubSaleItem.SaleUnits, objNewSub.ValidFrom)
            End If
            If objSubSaleItem.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eYear Then
                objNewSub.ValidFrom = Now()
                objNewSub.ValidTo = DateAdd(DateInterval.Year, objSubSaleItem.SaleUnits, objNewSub.ValidFrom)
            End If

            objNewSub.Save()
        Next
    End Sub

    ''' <summary>
    ''' Based only on SaleStatus, not on the items' own IsFree flags.
    ''' </summary>
    Function IsFree() As Boolean
        Return Me.SaleStatus = CSAASSaleStatus.SaleStatusEnum.eFree
    End Function

#End Region

#Region " CDataEntity methods"

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASSale
    End Function

    Public Sub New()
        MyBase.New("saas_sales", "id", "ID", New CSAASDB().ConnectionString)
        ' Evaluating the condition reads Dummy_CurrencyID, whose getter looks up and stores the
        ' lowest currency ID during construction.
        If Dummy_CurrencyID = 0 Then
        End If
    End Sub

    ''' <summary>
    ''' Mapped to fk_currency_id; when its field is 0 the getter fills it with
    ''' CSAASCurrency.GetMinID and keeps the result for later reads.
    ''' </summary>
    Property Dummy_CurrencyID() As Long
        Get
            If mlngFKDummyCurrencyID = 0 Then
                Dim objCur As New CSAASCurrency
                mlngFKDummyCurrencyID = objCur.GetMinID
            End If
            Return mlngFKDummyCurrencyID
        End Get
        Set(ByVal value As Long)
            mlngFKDummyCurrencyID = value
        End Set
    End Property

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("fk_customer_id", "FKCustomerID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_purchasemethod_id", "FKPurchaseMethodID", CData.SQLFormatEnum.SQLFTNumber)
        ' The chosen currency goes in fk_currencymaster_id, while fk_currency_id is filled from
        ' Dummy_CurrencyID.
        AddFieldPropertyMap("fk_currencymaster_id", "FKCurrencyID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_currency_id", "Dummy_CurrencyID", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("sale_date", "SaleDate", CData.SQLFormatEnum.SQLFTDate)
        AddFieldPropertyMap("paymentorcomplete_date", "CompleteOrPaymentDate", CData.SQLFormatEnum.SQLFTDate)
        AddFieldPropertyMap("sale_note", "SaleNote", CData.SQLFormatEnum.SQLFTString)
        AddFieldPropertyMap("sale_nr", "SaleNumber", CData.SQLFormatEnum.SQLFTString)
        AddFieldPropertyMap("total_amt", "TotalAmount", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("dt_stamp", "DateStamp", CData.SQLFormatEnum.SQLFTDate)
        AddFieldPropertyMap("fk_sale_status_id", "SaleStatus", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("fk_capturedby_accessor_id", "FKCapturedByAccessorId", CData.SQLFormatEnum.SQLFTNumber)
        AddFieldPropertyMap("recurringsub_transactionid", "RecurringSubTransactionId", CData.SQLFormatEnum.SQLFTString)
        AddFieldPropertyMap("recurringsub_nrmonths", "RecurringSubNrMonths", CData.SQLFormatEnum.SQLFTString)
        AddFieldPropertyMap("fk_subscription_type_id", "SubscriptionType", CData.SQLFormatEnum.SQLFTString)
        AddFieldPropertyMap("fk_subscriptionfreetype_id", "FreeSubscriptionType", CData.SQLFormatEnum.SQLFTString)
    End Sub
    Public Overrides Function SetMasterRelationShip(masterRelation As Object)
        Me.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        Dim se As New CSAASSaleItem
        ' Exposes SalesItems as this entity's child collection, edited in a list, with
        ' CSAASSaleItem as the child type.
        MyBase.AddChildObjectExposer("SalesItems", GUIEditMethodEnum.eEditInListGUI, se)
    End Sub

    ''' <summary>
    ''' Sums LinePrice over all held items; e.g. items at 10.5 and 4.5 give a TotalAmount of 15, and
    ''' no items give 0.
    ''' </summary>
    Private Sub RecalcTotalAmount()
        Dim dblTotal As Double

        For Each myItem As CSAASSaleItem In mclnSalesItems
            dblTotal += myItem.LinePrice
        Next

        Me.TotalAmount = dblTotal

    End Sub


    ''' <summary>
    ''' Only CSAASSaleItem children are accepted; anything else throws.
    ''' </summary>
    Public Overrides Sub AddChild(obj As Object)
        If TypeOf obj Is CSAASSaleItem Then
            ' Linking first sets the item's foreign key to fk_sales_id, so it can be saved against
            ' this sale.
            obj.SetMasterRelationShip(Me)
            mclnSalesItems.Add(obj)
            MyBase.mclnChildren.Add(obj)

            ' Only items without a stored ID, that is new ones, trigger a recount; items loaded
            ' from the database leave the total as read.
            If obj.ID <= 0 Or obj.id Is Nothing Then
                RecalcTotalAmount()
            End If
        Else
            Throw New Exception("Can't add this type of object " & obj.ToString)
        End If
    End Sub
#End Region
End Class
