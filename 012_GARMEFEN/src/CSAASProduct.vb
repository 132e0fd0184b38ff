' Maps rows of saas_product onto a CDataEntity and ties each product to one report, through
' ReportID, and to its prices. GetListOfForSystemType finds products by going through the reports
' of a system type. The default CurrentPrice property picks, from the stored CSAASProductPrice
' rows, the one in effect now for a country, subscription unit and subscription type. Prices added
' through AddChild are kept both in Prices and in the inherited mclnChildren, with this product
' set as their master.
Imports FENVELIN
<ALAuditableDataEntity(), ALGUIEditableDataEntity("Product")> _
Public Class CSAASProduct
    Inherits CDataEntity

    Private mstrName As String
    Private mdtStamp As Date
    Private mlngReportID As Long
    Private mstrDescription As String
    Private mstrVisualHTMLTag As String
    Private mobjReport As CSAASReport
    Private mlstPrices As ArrayList 'of CSaasProductprice
    Private mblnActive As Boolean
    Private mblnReportLoaded As Boolean

#Region " constructor "

    ' Initialize the object instance
    Public Sub New()
        MyBase.New("saas_product", "id", "ID", New CSAASDB().ConnectionString, True)
        ' Created here so Prices is never Nothing and AddChild can append at once.
        mlstPrices = New ArrayList
    End Sub

#End Region

#Region " Properties "
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return mstrDescription
        End Get
        Set(ByVal Value As String)
            mstrDescription = Value
        End Set
    End Property
    Public Property VisualHTMLTag() As String
        Get
            Return mstrVisualHTMLTag
        End Get
        Set(ByVal Value As String)
            mstrVisualHTMLTag = Value
        End Set
    End Property
    Public Property ReportID() As Long
        Get
            Return mlngReportID
        End Get
        Set(ByVal Value As Long)
            mlngReportID = Value
        End Set
    End Property

    Public ReadOnly Property Report() As CSAASReport
        Get
            Dim loReport As CSAASReport

            ' The lookup runs through ReportID whenever mblnReportLoaded is False. A failed
            ' GetByID raises an exception naming the id.
            If Not mblnReportLoaded Then
                loReport = New CSAASReport
                If loReport.GetByID(ReportID) Then
                    mobjReport = loReport
                Else
                    Throw New Exception("Invalid report id : " & ReportID)
                End If

            End If
            Return mobjReport
        End Get
    End Property


    Public Function GetListOfForSystemType(ByVal systemTypeID As Long) As ArrayList
        Dim loProductList As New ArrayList
        Dim loReportList As ArrayList
        Dim loFilter As CDataEntityFilter
        Dim loReportIDList As ArrayList

        '   Get the list of all the reports for this solution
        loReportList = (New CSAASReport).GetListOfForSystemType(systemTypeID)

        '   Now find the products
        If loReportList.Count > 0 Then
            ' With no reports the product query is skipped and an empty list is returned.
            ' Otherwise the report ids are collected for a single In filter.
            loReportIDList = New ArrayList
            For Each loReport As CSAASReport In loReportList
                loReportIDList.Add(loReport.ID)
            Next

            loFilter = GetNewFilter()
            ' The first expression takes Nothing as its joiner. ReportID In the collected ids
            ' matches any product pointing at one of those reports.
            loFilter.AddExpression(Nothing, New CDataEntityProperty("ReportID"), New CDEExprOperator(CDEExprOperator.Types.eIn), loReportIDList)
            loProductList = GetListOf(loFilter)
        End If

        Return loProductList
    End Function
    Default Public ReadOnly Property CurrentPrice(ByVal countryID As Long, ByVal subscriptionUnitID As CSAASSubscriptionUnit.SubscriptionUnitEnum, ByVal subscriptionTypeID As CSAASSubscriptionType.SubscriptionTypeEnum) As CSaasProductPrice
        Get

            Dim loCountry As New CCountry
            ' The country is loaded only to read its SiteCurrency, whose ID becomes the currency
            ' condition below.
            loCountry.GetByID(countryID)

            Dim loProductPrice As CSAASProductPrice
            Dim loCurrentPrice As CSAASProductPrice = Nothing

            Dim loDate As DateTime
            Dim loListPrice As ArrayList

            '3623 - Pricing subtlety
            'added countryID and CurrencyID in the Filter 
            'scenario 1 - if the stored price has a currency id different to the user's currency id, it will always pick up the 
            'last stored price irrespective of the date, if the date is different
            loProductPrice = New CSAASProductPrice
            Dim loFilter As CDataEntityFilter = loProductPrice.GetNewFilter
            ' All five conditions are joined with AND, so a row must match the product, unit,
            ' type, country and the country's site currency.
            loFilter.AddExpression(Nothing, New CDataEntityProperty("FKProductID"), New CDEExprOperator(CDEExprOperator.Types.eEqual), Me.ID)
            ' The enum arguments are converted with CLng so they compare as numbers against the id
            ' columns.
            loFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKSubscriptionUnitID"), New CDEExprOperator(CDEExprOperator.Types.eEqual), CLng(subscriptionUnitID))
            loFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKSubscriptionTypeID"), New CDEExprOperator(CDEExprOperator.Types.eEqual), CLng(subscriptionTypeID))
            loFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKCountryID"), New CDEExprOperator(CDEExprOperator.Types.eEqual), countryID)
            loFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKCurrencyID"), New CDEExprOperator(CDEExprOperator.Types.eEqual), loCountry.SiteCurrency.ID)
            loListPrice = loProductPrice.GetListOf(loFilter)
            If loListPrice.Count = 0 Then
                Return Nothing
            End If
            ' Starts from the first row and its date. The loop then visits that row again, which
            ' changes nothing.
            loCurrentPrice = loListPrice(0)

            loDate = loListPrice(0).EffectiveDate
            For Each loProductPrice In loListPrice
                ' Keeps the latest effective date that is before Now. Example: with rows effective
                ' 30 days ago, 5 days ahead and 10 days ago, the first is kept, the second is
                ' skipped and the third replaces the first. Equal dates keep the earlier row in
                ' list order.
                If (loProductPrice.EffectiveDate() > loDate And loProductPrice.EffectiveDate() < Now) Then
                    loCurrentPrice = loProductPrice
                    loDate = loProductPrice.EffectiveDate
                Else
                    ' Handles a starting row dated in the future: the first row already in effect
                    ' replaces it, and from then on the first branch applies.
                    If loDate > Now And loProductPrice.EffectiveDate() < Now Then 'effective date greater than now, get it 
                        loCurrentPrice = loProductPrice
                        loDate = loProductPrice.EffectiveDate
                    End If

                End If
            Next

            ' If every row is dated after Now, loDate never falls below Now, and the result is
            ' Nothing.
            If loDate > Now Then
                loCurrentPrice = Nothing
            End If
            Return loCurrentPrice
        End Get
    End Property


    Public Property Active() As Boolean
        Get
            Return mblnActive
        End Get
        Set(ByVal Value As Boolean)
            mblnActive = Value
        End Set
    End Property

    Public ReadOnly Property DateStamp() As Date
        Get
            Return mdtStamp
        End Get
    End Property

    ''' <summary>
    ''' The sole writer of mdtStamp, since DateStamp has no setter.
    ''' </summary>
    Protected Sub _setreadonlyprop_DateStamp(ByVal dateStamp As Date)
        mdtStamp = dateStamp
    End Sub

    ''' <summary>
    ''' Returns the list itself, not a copy, so callers see and can change the same list that
    ''' AddChild fills.
    ''' </summary>
    Public ReadOnly Property Prices() As ArrayList
        Get
            Return mlstPrices
        End Get
    End Property


    Public Overrides Sub AddChild(ByVal obj As Object)
        ' Only CSAASProductPrice is accepted. Anything else ends in the Else branch, and a Nothing
        ' argument raises a NullReferenceException at obj.ToString instead of the message.
        If TypeOf (obj) Is CSAASProductPrice Then
            ' The late-bound call makes this product the price's master before the price is stored
            ' in both lists.
            obj.SetMasterRelationShip(Me)
            mlstPrices.Add(obj)
            mclnChildren.Add(obj)
        Else
            Throw New Exception("Can't add this type of object " & obj.ToString)
        End If
    End Sub

    Public Overrides Function GetNewInstance() As Object
        ' Returns a blank product with its own empty price list and the default CSAASDB
        ' connection.
        Return New CSAASProduct
    End Function
#End Region

#Region " Override section "
    Protected Overrides Sub SetChildObjectExposers()
        'nothing
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()

        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("description", "Description", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("visual_htmltag", "VisualHTMLTag", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("fk_report_id", "ReportID", CData.SQLFormatEnum.eNumeric)
        MyBase.AddFieldPropertyMap("dt_stamp", "DateStamp", CData.SQLFormatEnum.eNoFormat)
        MyBase.AddFieldPropertyMap("b_active", "Active", CData.SQLFormatEnum.eString)

    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        'no foreign key
    End Sub


    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        'no master
    End Function

#End Region
End Class
