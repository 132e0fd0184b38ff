' Maps rows of saas_payments onto a CDataEntity. A payment is an amount and date tied by id to a
' sale, a payment method and a payment processor, plus a processor reference, gateway text, the id
' of the capturing accessor and a stamp. The base class fills the FK ids through the column
' mappings. The three read-only properties then load the related objects on first read, each
' guarded by its own Loaded flag. Callers can only read the stamp; it is written through the
' protected _setreadonlyprop_DateStamp.
Imports FENVELIN

<ALAuditableDataEntity()> _
Public Class CSAASPayment
    Inherits CDataEntity

    Private mlngSaleID As Long
    Private mobjSale As CSAASSale
    ''' <summary>
    ''' Typed as PaymentMethodEnum, so its values match the 1 to 3 in CSAASPaymentMethod. The column
    ''' is still written as a number.
    ''' </summary>
    Private mlngPaymentmethodID As CSAASPaymentMethod.PaymentMethodEnum
    Private mobjPaymentMethod As CSAASPaymentMethod
    Private mlngPaymentProcessorID As Long
    Private mobjPaymentProcessor As CSAASPaymentProcessor
    Private mstrProcessorRef As String
    Private mdtPayment As Date
    Private mdblPmtAmount As Double
    Private mdtStamp As Date
    Private mlngCapturedByAccessorID As Long
    Private mstrPaymentGateway As String
    ''' <summary>
    ''' Each Loaded flag is set to True when its lookup is first attempted and is not cleared
    ''' anywhere in this class.
    ''' </summary>
    Private mblnSaleLoaded As Boolean
    Private mblnPaymentMethodLoaded As Boolean
    Private mblnPaymentProcessorLoaded As Boolean

#Region " Constructor "

    Public Sub New()
        ' Binds to saas_payments, with key column id as property ID and the default CSAASDB
        ' connection string.
        MyBase.New("saas_payments", "id", "ID", New CSAASDB().ConnectionString, True)
    End Sub
#End Region
#Region " Properties"
    Public Property FKSaleID() As Long
        Get
            Return mlngSaleID
        End Get
        Set(ByVal Value As Long)
            mlngSaleID = Value
        End Set
    End Property

    Public ReadOnly Property Sale() As CSAASSale
        Get
            ' The flag is raised before the lookup. If GetByID fails and the exception is thrown,
            ' the next read returns Nothing instead of trying again. Changing FKSaleID after the
            ' first read does not reload the sale.
            If Not mblnSaleLoaded Then
                mblnSaleLoaded = True
                Dim loSale As New CSAASSale
                If loSale.GetByID(Me.FKSaleID) Then
                    mobjSale = loSale
                Else
                    Throw New Exception("Invalid Sale ID : " & Me.FKSaleID)
                End If
            End If
            Return mobjSale
        End Get
    End Property

    Public Property FKPaymentmethodId() As CSAASPaymentMethod.PaymentMethodEnum
        Get
            Return mlngPaymentmethodID
        End Get
        Set(ByVal Value As CSAASPaymentMethod.PaymentMethodEnum)
            mlngPaymentmethodID = Value
        End Set
    End Property

    Public ReadOnly Property PaymentMethod() As CSAASPaymentMethod
        Get
            If Not mblnPaymentMethodLoaded Then
                mblnPaymentMethodLoaded = True
                Dim loPayMethod As New CSAASPaymentMethod
                ' GetByID receives the enum's integer value. As with Sale, only the first read
                ' performs the lookup, and later reads return the stored object or Nothing.
                If loPayMethod.GetByID(Me.FKPaymentmethodId) Then
                    mobjPaymentMethod = loPayMethod
                Else
                    Throw New Exception("Invalid Sale ID : " & Me.FKPaymentmethodId)
                End If
            End If
            Return mobjPaymentMethod
        End Get
    End Property

    Public Property FKPaymentProcessorID() As Long
        Get
            Return mlngPaymentProcessorID
        End Get
        Set(ByVal Value As Long)
            mlngPaymentProcessorID = Value
        End Set
    End Property

    Public ReadOnly Property PaymentProcessor() As CSAASPaymentProcessor
        Get
            If Not mblnPaymentProcessorLoaded Then
                mblnPaymentProcessorLoaded = True
                Dim loPaymentProcessor As New CSAASPaymentProcessor
                ' Same one-attempt pattern as Sale. After a failed lookup the stored processor
                ' stays Nothing, and a changed FKPaymentProcessorID is not picked up.
                If loPaymentProcessor.GetByID(FKPaymentProcessorID) Then
                    mobjPaymentProcessor = loPaymentProcessor
                Else
                    Throw New Exception("Invalid payment processor id : " & FKPaymentProcessorID)
                End If
            End If
            Return mobjPaymentProcessor
        End Get
    End Property

    Public Property ProcessorReference() As String
        Get
            Return mstrProcessorRef
        End Get
        Set(ByVal Value As String)
            mstrProcessorRef = Value
        End Set
    End Property
    Public Property PaymentDate() As Date
        Get
            Return mdtPayment
        End Get
        Set(ByVal Value As Date)
            mdtPayment = Value
        End Set
    End Property
    Public Property PaymentAmount() As Double
        Get
            Return mdblPmtAmount
        End Get
        Set(ByVal Value As Double)
            mdblPmtAmount = Value
        End Set
    End Property
    Public Property FKCapturedByAccessorID() As Long
        Get
            Return mlngCapturedByAccessorID
        End Get
        Set(ByVal Value As Long)
            mlngCapturedByAccessorID = Value
        End Set
    End Property
    Public Property PaymentGateway() As String
        Get
            Return mstrPaymentGateway
        End Get
        Set(ByVal Value As String)
            mstrPaymentGateway = Value
        End Set
    End Property
    Public ReadOnly Property DateStamp() As Date
        Get
            Return mdtStamp
        End Get
    End Property

    ''' <summary>
    ''' The only writer of mdtStamp, since DateStamp has no setter even though it is mapped to
    ''' dt_stamp below.
    ''' </summary>
    Protected Sub _setreadonlyprop_DateStamp(ByVal dateStamp As Date)
        mdtStamp = dateStamp
    End Sub


#End Region
#Region " Overided function "
    Public Overrides Function GetNewInstance() As Object
        Return New CSAASPayment
    End Function

    Protected Overrides Sub SetFieldPropertyMappings()
        ' Property names are given as text and must match the declarations above. The FK ids and
        ' the amount use eNumeric.
        MyBase.AddFieldPropertyMap("fk_sale_id", "FKSaleID", CData.SQLFormatEnum.eNumeric)
        MyBase.AddFieldPropertyMap("fk_paymentmethod_id", "FKPaymentmethodId", CData.SQLFormatEnum.eNumeric)
        MyBase.AddFieldPropertyMap("fk_paymentprocessor_id", "FKPaymentProcessorID", CData.SQLFormatEnum.eNumeric)
        MyBase.AddFieldPropertyMap("sprocessor_ref", "ProcessorReference", CData.SQLFormatEnum.eString)
        ' pmt_date and dt_stamp are passed with eNoFormat rather than eDate.
        MyBase.AddFieldPropertyMap("pmt_date", "PaymentDate", CData.SQLFormatEnum.eNoFormat)
        MyBase.AddFieldPropertyMap("pmt_amount", "PaymentAmount", CData.SQLFormatEnum.eNumeric)
        MyBase.AddFieldPropertyMap("dt_stamp", "DateStamp", CData.SQLFormatEnum.eNoFormat)
        MyBase.AddFieldPropertyMap("fk_capturedby_accessor_id", "FKCapturedByAccessorID", CData.SQLFormatEnum.eNumeric)
        MyBase.AddFieldPropertyMap("pmt_gwy", "PaymentGateway", CData.SQLFormatEnum.eString)
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        'no foreign key
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        'nothing
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
        'nothing
    End Sub
#End Region

End Class
