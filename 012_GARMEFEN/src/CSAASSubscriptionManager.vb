' Builds data-entity filters over customer subscriptions, products and subscription packages, and
' returns the matching lists or shapes them into DataTables for display. Active and expired
' subscriptions are each split into two groups. The time-based group is checked against today's
' date and the uses-based group against a usage counter. The two groups are joined with OR, and
' that OR can sit under a customer match. Buyable products and free-trial packages are found by
' removing whatever the customer's active subscriptions already cover, and the table builders read
' those lists. Completing a free sale stamps the sale first, then turns each sale item into a
' saved subscription whose validity window comes from the item's unit and count.
Option Strict On
Option Explicit On

Imports FENVELIN
Imports GARMEFEN.Evdavia.SAAS

''' <summary>
''' Every public member is Shared; an instance is created only inside CompleteFreeSale, to reach the
''' private helper that converts sale items.
''' </summary>
Public Class CSAASSubscriptionManager

    ''' <summary>
    ''' Passes -1, which the overload treats as no customer filter, so active subscriptions of every
    ''' customer are returned.
    ''' </summary>
    Public Shared Function GetActiveSubscriptionList() As ArrayList

        Return GetActiveSubscriptionList(-1)

    End Function

    ''' <summary>
    ''' Returns rows matching (unit in the listed time units AND ValidTo on or after today) OR (unit
    ''' is uses AND UsageCount below ValidForUses). When customerID is not -1, that whole OR is
    ''' ANDed with FKCustomerID equal to customerID.
    ''' </summary>
    Public Shared Function GetActiveSubscriptionList(customerID As Long) As ArrayList

        Dim sl As New ArrayList
        Dim customerSub As CSAASSubscription
        Dim customerSubFilter As CDataEntityFilter

        Dim subscriptionUnitList As ArrayList

        subscriptionUnitList = New ArrayList

        ' The entity instance is not loaded; it only creates the filter here and runs GetListOf at
        ' the end.
        customerSub = New CSAASSubscription
        customerSubFilter = customerSub.GetNewFilter

        '1. Time based

        '
        'add all the subscription types that we need
        '
        subscriptionUnitList.Add(1L)
        subscriptionUnitList.Add(2L)
        subscriptionUnitList.Add(3L)


        ' Each group gets its own list so that its AND pair stays together and the OR below joins
        ' whole groups rather than single expressions.
        Dim expressionList1 As CDEExprList = New CDEExprList

        Dim expressionList2 As CDEExprList = New CDEExprList

        expressionList1.AddExpression(Nothing, New CDataEntityProperty("SubscriptionUnit"), _
                                        New CDEExprOperator(CDEExprOperator.Types.eIn), subscriptionUnitList)

        ' Now.Date is midnight today, so a ValidTo at any hour of today, even one already past,
        ' still counts as active until the day ends.
        expressionList1.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("ValidTo"), _
                                        New CDEExprOperator(CDEExprOperator.Types.eGreaterThanOrEquals), Now.Date)

        '
        '2. Uses based
        '

        '
        'array list of valid filters
        '

        expressionList2.AddExpression(Nothing, New CDataEntityProperty("SubscriptionUnit"), _
                                             New CDEExprOperator(CDEExprOperator.Types.eEquals), CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses)

        ' Compares two columns of the same row. With ValidForUses 10, a subscription is active at
        ' UsageCount 9 and drops out at 10.
        expressionList2.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("UsageCount"), _
                                             New CDEExprOperator(CDEExprOperator.Types.eLessThan), New CDataEntityProperty("ValidForUses"))

        '
        'create the main filter and add the inner filters for 1 and 2
        '
        If customerID = -1 Then

            ' Without a customer the filter is just the two groups joined by OR; the first list
            ' takes no joiner.
            customerSubFilter.AddInnerExpressionList(Nothing, expressionList1)
            customerSubFilter.AddInnerExpressionList(New CDEExprJoiner(CDEExprJoiner.Types.eOR), expressionList2)

        Else

            customerSubFilter.AddExpression(Nothing, New CDataEntityProperty("FKCustomerID"), _
                                            New CDEExprOperator(CDEExprOperator.Types.eEquals), customerID)

            ' The OR of both groups is wrapped in its own list so the customer condition covers
            ' both of them. Appending the groups directly after the customer expression would let
            ' the OR escape the customer match.
            Dim customerCheckExpressionList As CDEExprList = New CDEExprList

            customerCheckExpressionList.AddInnerExpressionList(Nothing, expressionList1)
            customerCheckExpressionList.AddInnerExpressionList(New CDEExprJoiner(CDEExprJoiner.Types.eOR), expressionList2)

            customerSubFilter.AddInnerExpressionList(New CDEExprJoiner(CDEExprJoiner.Types.eAND), customerCheckExpressionList)

        End If

        ' The empty ArrayList assigned to sl at declaration is replaced by the list GetListOf
        ' returns.
        sl = customerSub.GetListOf(customerSubFilter)

        Return sl

    End Function

    ''' <summary>
    ''' Mirrors the active query with each condition inverted: time units whose ValidTo is before
    ''' today, or uses subscriptions whose UsageCount has reached ValidForUses. A customerID of -1
    ''' again skips the customer match.
    ''' </summary>
    Public Shared Function GetExpiredSubscriptionList(customerID As Long) As ArrayList

        Dim sl As New ArrayList
        Dim customerSub As CSAASSubscription
        Dim customerSubFilter As CDataEntityFilter

        Dim subscriptionUnitList As ArrayList

        subscriptionUnitList = New ArrayList

        customerSub = New CSAASSubscription
        customerSubFilter = customerSub.GetNewFilter

        '
        'add all the subscription types that we need
        '
        subscriptionUnitList.Add(1L)
        subscriptionUnitList.Add(2L)
        subscriptionUnitList.Add(3L)


        Dim expressionList1 As CDEExprList = New CDEExprList

        Dim expressionList2 As CDEExprList = New CDEExprList

        expressionList1.AddExpression(Nothing, New CDataEntityProperty("SubscriptionUnit"), _
                                        New CDEExprOperator(CDEExprOperator.Types.eIn), subscriptionUnitList)

        ' Strictly before midnight today, so a subscription ending at any time today is not yet
        ' expired; this is the exact complement of the >= test in the active query.
        expressionList1.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("ValidTo"), _
                                        New CDEExprOperator(CDEExprOperator.Types.eLessThan), Now.Date)

        '
        'array list of valid filters
        '

        expressionList2.AddExpression(Nothing, New CDataEntityProperty("SubscriptionUnit"), _
                                        New CDEExprOperator(CDEExprOperator.Types.eEquals), CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses)

        ' With ValidForUses 10, a UsageCount of 10 or more counts as expired, which is exactly
        ' where the active query stops returning the row.
        expressionList2.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("UsageCount"), _
                                        New CDEExprOperator(CDEExprOperator.Types.eGreaterThanOrEquals), New CDataEntityProperty("ValidForUses"))

        If customerID = -1 Then
            customerSubFilter.AddInnerExpressionList(Nothing, expressionList1)
            customerSubFilter.AddInnerExpressionList(New CDEExprJoiner(CDEExprJoiner.Types.eOR), expressionList2)
        Else
            ' Same grouping as the active query: customer match AND (time group OR uses group).
            customerSubFilter.AddExpression(Nothing, New CDataEntityProperty("FKCustomerID"), _
                                            New CDEExprOperator(CDEExprOperator.Types.eEquals), customerID)

            Dim customerCheckExpressionList As CDEExprList = New CDEExprList

            customerCheckExpressionList.AddInnerExpressionList(Nothing, expressionList1)
            customerCheckExpressionList.AddInnerExpressionList(New CDEExprJoiner(CDEExprJoiner.Types.eOR), expressionList2)

            customerSubFilter.AddInnerExpressionList(New CDEExprJoiner(CDEExprJoiner.Types.eAND), customerCheckExpressionList)

        End If


        sl = customerSub.GetListOf(customerSubFilter)

        Return sl

    End Function

    ''' <summary>
    ''' Creates and saves one subscription per sale item, copying customer, sale, product, report,
    ''' unit, unit count and free flags, with FKPaymentID set to Nothing. It is an instance method,
    ''' so CompleteFreeSale creates a manager to call it.
    ''' </summary>
    Private Sub FreeSaleItemsToSubscriptionItems(saleObject As CSAASSale)

        '
        'this will create subscriptions for all the items in the sale object 
        '
        For Each item As CSAASSaleItem In saleObject.SalesItems
            Dim subscrip As New CSAASSubscription
            subscrip.FKCustomerID = saleObject.FKCustomerID
            subscrip.FKPaymentID = Nothing
            subscrip.FkProductId = item.FkProductId
            subscrip.FKReportID = item.Product.ReportID
            subscrip.FkSaleID = saleObject.ID
            subscrip.SubscriptionUnit = item.SubscriptionUnit
            subscrip.SubscriptionUnits = item.SaleUnits
            subscrip.FreeSubscriptionType = item.FreeSubscriptionType
            subscrip.IsFree = item.IsFree
            ' Only uses-based items get a use limit. The time-unit blocks below leave it unset,
            ' and a uses item gets no ValidFrom or ValidTo from this loop.
            If item.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses Then
                subscrip.ValidForUses = item.SaleUnits
            End If

            If item.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eMonth Then
                subscrip.ValidFrom = Now
                ' The window starts at the current moment, time of day included. An item with
                ' SaleUnits 3 ends at the same time of day three months later; DateAdd clamps to
                ' the last day of a shorter month.
                subscrip.ValidTo = DateAdd(DateInterval.Month, item.SaleUnits, subscrip.ValidFrom)
            End If

            If item.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eDay Then
                subscrip.ValidFrom = Now
                ' Same as months but counted in days: SaleUnits 14 gives a ValidTo fourteen days
                ' after ValidFrom.
                subscrip.ValidTo = DateAdd(DateInterval.Day, item.SaleUnits, subscrip.ValidFrom)
            End If

            If item.SubscriptionUnit = CSAASSubscriptionUnit.SubscriptionUnitEnum.eYear Then
                subscrip.ValidFrom = Now
                ' Counted in years: SaleUnits 1 gives a window ending one year after ValidFrom.
                subscrip.ValidTo = DateAdd(DateInterval.Year, item.SaleUnits, subscrip.ValidFrom)
            End If

            'save the subscription item
            subscrip.Save()
        Next

    End Sub

    ''' <summary>
    ''' Order matters. The sale is loaded and validated, stamped with the completion time and saved,
    ''' and only then are its items converted. If a Save throws during conversion, the sale stays
    ''' marked complete and the subscriptions saved so far remain.
    ''' </summary>
    Public Shared Sub CompleteFreeSale(saleID As Long)

        '
        'first get the sale item
        '
        Dim sale As New CSAASSale

        ' An unknown sale ID throws before anything is written.
        If sale.GetByID(saleID) = False Then
            Throw New Exception("Invalid sale id : " & CStr(saleID))
        End If

        ' Needed only because the item-conversion helper is an instance method.
        Dim subMan As New CSAASSubscriptionManager

        'mark the sale as completed. 
        sale.CompleteOrPaymentDate = Now
        sale.Save()

        'convert a sale to a subscription. for every item in the sales. 
        subMan.FreeSaleItemsToSubscriptionItems(sale)

    End Sub

    ''' <summary>
    ''' Loads the subscription and calls Use on it; an unknown ID throws before Use runs.
    ''' </summary>
    Public Shared Sub UseSubscription(subscriptionID As Long)

        Dim subObj As New CSAASSubscription
        If subObj.GetByID(subscriptionID) = False Then
            Throw New Exception("Invalid subscription ID for UseSubscription")
        End If
        subObj.Use()

    End Sub

    ''' <summary>
    ''' Lists the products the customer can still buy, each with three prices looked up for the
    ''' customer's country: once-off per use, once-off per month and recurring per month. A missing
    ''' price is stored as DBNull, while any found price of exactly 0 drops the product from the
    ''' table. The Boolean columns are created but not filled here.
    ''' </summary>
    Public Shared Function GetBuyableProductTable(customerID As Long) As DataTable

        Dim customer As CSAASCustomer
        Dim dt As DataTable = New DataTable
        Dim pl As ArrayList
        Dim pp As CSAASProductPrice = Nothing
        Dim ppM As CSAASProductPrice = Nothing
        Dim ppMR As CSAASProductPrice = Nothing


        ' The customer is loaded first because its country drives every price lookup below.
        customer = New CSAASCustomer("MSSQL")
        customer.GetByID(customerID)

        Dim currencyName As String = customer.CustomerCountry.SiteCurrency.Description

        'baie ingewikkeld omdat die pryse per country verskil, en per currency 
        'verskil... 

        pl = GetBuyableProductList(customerID)

        dt.Columns.Add(New DataColumn("ProductID", GetType(Long)))
        dt.Columns.Add(New DataColumn("ReportID", GetType(Long)))
        dt.Columns.Add(New DataColumn("PackageID", GetType(Long)))
        dt.Columns.Add(New DataColumn("GroupName", GetType(String)))
        dt.Columns.Add(New DataColumn("ProductName", GetType(String)))
        dt.Columns.Add(New DataColumn("ReportName", GetType(String)))

        '
        'pricing
        '
        dt.Columns.Add(New DataColumn("OnceOff_Uses", GetType(Boolean)))
        dt.Columns.Add(New DataColumn("OnceOff_Uses_PricePerUse", GetType(Double)))
        dt.Columns.Add(New DataColumn("OnceOff_Monthly", GetType(Boolean)))
        dt.Columns.Add(New DataColumn("OnceOff_Monthly_PricePerMonth", GetType(Double)))
        dt.Columns.Add(New DataColumn("Recurring_Monthly", GetType(Boolean)))
        dt.Columns.Add(New DataColumn("Recurring_Monthly_PricePerMonth", GetType(Double)))


        ' Inactive products are skipped. The SQL path of GetBuyableProductList adds no Active
        ' condition of its own.
        For Each product As CSAASProduct In pl
            'lets see what price breaks are available'
            Dim dr As DataRow
            Dim skipProduct As Boolean = False
            If product.Active Then
                ' pp, ppM and ppMR are reassigned for every active product, so no price carries
                ' over from the previous product.
                pp = product.CurrentPrice(customer.CustomerCountry.ID, CSAASSubscriptionUnit.SubscriptionUnitEnum.eUses, _
                                      CSAASSubscriptionType.SubscriptionTypeEnum.eOnceOff)

                ppM = product.CurrentPrice(customer.CustomerCountryId, CSAASSubscriptionUnit.SubscriptionUnitEnum.eMonth, _
                                       CSAASSubscriptionType.SubscriptionTypeEnum.eOnceOff)

                ppMR = product.CurrentPrice(customer.CustomerCountryId, CSAASSubscriptionUnit.SubscriptionUnitEnum.eMonth, _
                                        CSAASSubscriptionType.SubscriptionTypeEnum.eRecurring)

                dr = dt.NewRow
                dr("ProductID") = product.ID
                ' These rows describe products, not packages, so PackageID stays DBNull.
                dr("PackageID") = DBNull.Value
                dr("ProductName") = product.Name
                dr("ReportID") = product.ReportID
                dr("ReportName") = product.Report.Name
                dr("GroupName") = product.Report.Group.Name

                '
                'uses
                '
                If pp IsNot Nothing Then
                    dr("OnceOff_Uses_PricePerUse") = pp.Price
                    ' For example, a per-use price of 5, no once-off monthly price and a recurring
                    ' monthly price of 0 set skipProduct, and the row is dropped even though a
                    ' per-use price exists.
                    If pp.Price = 0 Then skipProduct = True
                Else
                    dr("OnceOff_Uses_PricePerUse") = DBNull.Value
                End If

                If ppM IsNot Nothing Then
                    dr("OnceOff_Monthly_PricePerMonth") = ppM.Price
                    If ppM.Price = 0 Then skipProduct = True
                Else
                    dr("OnceOff_Monthly_PricePerMonth") = DBNull.Value
                End If

                If ppMR IsNot Nothing Then
                    dr("Recurring_Monthly_PricePerMonth") = ppMR.Price
                    If ppMR.Price = 0 Then skipProduct = True
                Else
                    dr("Recurring_Monthly_PricePerMonth") = DBNull.Value
                End If

                ' The row came from NewRow but is attached only when no price was zero; an
                ' unattached row is simply discarded.
                If skipProduct = False Then dt.Rows.Add(dr)

            End If

        Next

        Return (dt)

    End Function

    ''' <summary>
    ''' Lists the active packages of the given country with the fixed currency ID used by
    ''' GetActiveSubscriptionPackageList, one row per package whose product is active. FreeTrial and
    ''' FreeTrialDesc are set only for free packages of the free-trial type and stay DBNull
    ''' otherwise. Nothing here depends on a customer.
    ''' </summary>
    Public Shared Function GetFreeTrialProductTableForCountry(countryID As Long) As DataTable

        Dim dt As DataTable = New DataTable
        Dim pPacks As List(Of CSAASSubscriptionPackage)
        Dim co As CCountry

        pPacks = New List(Of CSAASSubscriptionPackage)

        co = New CCountry()
        co.GetByID(countryID)

        Dim pl As ArrayList = GetActiveSubscriptionPackageList(countryID)

        dt.Columns.Add(New DataColumn("ProductID", GetType(Long)))
        dt.Columns.Add(New DataColumn("ReportID", GetType(Long)))
        dt.Columns.Add(New DataColumn("PackageID", GetType(Long)))
        dt.Columns.Add(New DataColumn("GroupName", GetType(String)))
        dt.Columns.Add(New DataColumn("ProductName", GetType(String)))
        dt.Columns.Add(New DataColumn("ReportName", GetType(String)))
        dt.Columns.Add(New DataColumn("FreeTrial", GetType(Boolean)))
        dt.Columns.Add(New DataColumn("FreeTrialDesc", GetType(String)))
        dt.Columns.Add(New DataColumn("ProductDescription", GetType(String)))
        dt.Columns.Add(New DataColumn("ProductVisualHTMLTag", GetType(String)))

        For Each pPack As CSAASSubscriptionPackage In pl
            If pPack.Product.Active Then
                Dim dr As DataRow
                dr = dt.NewRow
                dr("ProductID") = pPack.FKProductID
                ' Each row identifies a package, so ProductID repeats when a product has several
                ' packages.
                dr("PackageID") = pPack.ID
                dr("ProductName") = pPack.Product.Name
                dr("ReportID") = pPack.FKReportID
                dr("ReportName") = pPack.Product.Report.Name
                dr("GroupName") = pPack.Product.Report.Group.Name
                dr("ProductDescription") = pPack.Product.Description
                dr("ProductVisualHTMLTag") = pPack.Product.VisualHTMLTag


                ' Both conditions are evaluated because And does not short-circuit; FreeTrialDesc
                ' takes the package name.
                If pPack.IsFree And pPack.FreeSubscriptionType = CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eFreeTrial Then
                    dr("FreeTrial") = True
                    dr("FreeTrialDesc") = pPack.Name
                End If

                dt.Rows.Add(dr)

            End If
        Next

        Return (dt)

    End Function

    ''' <summary>
    ''' Same row shape as the country table minus the description columns. The packages come from
    ''' GetSubscribableFreeTrialPackageList, so packages matching the customer's active
    ''' subscriptions and trials the customer already had are removed before rows are built.
    ''' </summary>
    Public Shared Function GetFreeTrialProductTable(customerID As Long) As DataTable

        Dim dt As DataTable = New DataTable
        Dim pPacks As List(Of CSAASSubscriptionPackage)
        Dim cu As CSAASCustomer

        pPacks = New List(Of CSAASSubscriptionPackage)

        cu = New CSAASCustomer("MSSQL")
        cu.GetByID(customerID)

        Dim currencyName As String = cu.CustomerCountry.SiteCurrency.Description

        ' Throws for an unknown customer ID, because GetSubscribableFreeTrialPackageList checks
        ' the customer itself.
        Dim pl As ArrayList = GetSubscribableFreeTrialPackageList(customerID)

        dt.Columns.Add(New DataColumn("ProductID", GetType(Long)))
        dt.Columns.Add(New DataColumn("ReportID", GetType(Long)))
        dt.Columns.Add(New DataColumn("PackageID", GetType(Long)))
        dt.Columns.Add(New DataColumn("GroupName", GetType(String)))
        dt.Columns.Add(New DataColumn("ProductName", GetType(String)))
        dt.Columns.Add(New DataColumn("ReportName", GetType(String)))
        dt.Columns.Add(New DataColumn("FreeTrial", GetType(Boolean)))
        dt.Columns.Add(New DataColumn("FreeTrialDesc", GetType(String)))

        For Each pPack As CSAASSubscriptionPackage In pl
            If pPack.Product.Active Then
                Dim dr As DataRow
                dr = dt.NewRow
                dr("ProductID") = pPack.FKProductID
                dr("PackageID") = pPack.ID
                dr("ProductName") = pPack.Product.Name
                dr("ReportID") = pPack.FKReportID
                dr("ReportName") = pPack.Product.Report.Name
                dr("GroupName") = pPack.Product.Report.Group.Name
                If pPack.IsFree And pPack.FreeSubscriptionType = CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eFreeTrial Then
                    dr("FreeTrial") = True
                    dr("FreeTrialDesc") = pPack.Name
                End If

                dt.Rows.Add(dr)

            End If
        Next

        Return (dt)

    End Function

    ''' <summary>
    ''' Matches free, free-trial subscriptions of this customer for the product with no date or
    ''' usage condition. Expired trials therefore count too, and a single matching row makes the
    ''' result True.
    ''' </summary>
    Public Shared Function DidCustomerHaveProductFreeTrialBefore(customerID As Long, productID As Long) As Boolean

        Dim ahSub As New CSAASSubscription
        Dim filter As CDataEntityFilter = ahSub.GetNewFilter
        Dim subList As ArrayList

        filter.AddExpression(Nothing, New CDataEntityProperty("FkProductId"), New CDEExprOperator(CDEExprOperator.Types.eEquals), productID)
        filter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("IsFree"), New CDEExprOperator(CDEExprOperator.Types.eEquals), 1)
        filter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FreeSubscriptionType"), New CDEExprOperator(CDEExprOperator.Types.eEquals), CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eFreeTrial)
        filter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKCustomerID"), New CDEExprOperator(CDEExprOperator.Types.eEquals), customerID)

        subList = ahSub.GetListOf(filter)

        Return (subList.Count > 0)

    End Function

    ''' <summary>
    ''' Returns the products whose Active column equals 1, as GetListOf yields them.
    ''' </summary>
    Public Shared Function GetActiveProductList() As ArrayList

        Dim ahProd As New CSAASProduct
        Dim filter As CDataEntityFilter = ahProd.GetNewFilter

        filter.AddExpression(Nothing, New CDataEntityProperty("Active"), New CDEExprOperator(CDEExprOperator.Types.eEquals), 1)

        Return (ahProd.GetListOf(filter))

    End Function

    ''' <summary>
    ''' Returns every package of the product under country ID 1 and FKDummyCurrencyID 1. There is no
    ''' Active or free-trial condition, so inactive and paid packages come back as well. The untyped
    ''' result is converted to a typed list.
    ''' </summary>
    Public Shared Function GetCurrentAndHistFreeTrialsForProduct(productID As Long) As List(Of CSAASSubscriptionPackage)

        Dim spl As List(Of CSAASSubscriptionPackage) = New List(Of CSAASSubscriptionPackage)
        Dim sP As New CSAASSubscriptionPackage
        Dim spFilter As CDataEntityFilter = sP.GetNewFilter
        Dim spList As ArrayList

        spFilter.AddExpression(Nothing, New CDataEntityProperty("FKCountryID"), New CDEExprOperator(CDEExprOperator.Types.eEquals), 1)
        spFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKDummyCurrencyID"), New CDEExprOperator(CDEExprOperator.Types.eEquals), 1)
        spFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKProductID"), New CDEExprOperator(CDEExprOperator.Types.eEquals), productID)

        spList = sP.GetListOf(spFilter)

        spl = CSAASProductManager.ArrayListToTypedList(Of CSAASSubscriptionPackage)(spList)

        Return (spl)

    End Function

    ''' <summary>
    ''' Returns packages that are active, belong to countryID and have FKDummyCurrencyID 1L; a
    ''' country with no such packages yields an empty list.
    ''' </summary>
    Public Shared Function GetActiveSubscriptionPackageList(countryID As Long) As ArrayList

        Dim [aS] As New CSAASSubscriptionPackage
        Dim c As New CCountry
        Dim aSFilter As CDataEntityFilter
        Dim aSList As ArrayList

        c.GetByID(countryID)

        aSFilter = [aS].GetNewFilter

        aSFilter.AddExpression(Nothing, New CDataEntityProperty("Active"), New CDEExprOperator(CDEExprOperator.Types.eEquals), 1)
        aSFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKCountryID"), New CDEExprOperator(CDEExprOperator.Types.eEquals), countryID)
        aSFilter.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.eAND), New CDataEntityProperty("FKDummyCurrencyID"), New CDEExprOperator(CDEExprOperator.Types.eEquals), 1L)

        aSList = [aS].GetListOf(aSFilter)

        Return (aSList)
    End Function

    'returns a list of products that a user can still buy (that he does not have) 
    Public Shared Function GetBuyableProductList(customerID As Long) As ArrayList

        ' The configuration picks the path. On SQL Server one query finds the buyable product IDs;
        ' otherwise active products and active subscriptions are loaded and matched in memory.
        ' Both paths leave out products the customer holds a currently valid subscription for,
        ' apart from certain free subscriptions.
        Dim saasDB As FENVELIN.CData 'only valid if we use MSSQL...
        Dim cn As String
        Dim serverType As CConfiguration = New CConfiguration
        Dim sqlCMD As String
        Dim dt As DataTable
        Dim pl As ArrayList


        If serverType.UsingSQLServer Then
            cn = (New CSAASDB("")).ConnectionString
            saasDB = New FENVELIN.CData(cn)

            Dim notHaveList As ArrayList
            Dim b As CSAASProduct = New CSAASProduct
            Dim bFilter As CDataEntityFilter

            notHaveList = New ArrayList

            ' Selects product IDs that are absent from this customer's valid subscriptions,
            ' excluding subscription rows with is_free 1 and free type 1. A non-null valid_to must
            ' be today or later; when valid_to is null, usage_count must be below valid_foruses.
            ' Each date becomes year*10000 + month*100 + day, so year Y, month 3, day 5 gives
            ' Y*10000 + 305, and the comparison ignores the time of day.
            sqlCMD = "select" & vbNewLine & _
                                "id" & vbNewLine & _
                                "from" & vbNewLine & _
                                "saas_product" & vbNewLine & _
                                "where" & vbNewLine & _
                                "id not in" & vbNewLine & _
                                "(" & vbNewLine & _
                                "select" & vbNewLine & _
                                "fk_product_id" & vbNewLine & _
                                "from" & vbNewLine & _
                                "saas_customer_report_subs" & vbNewLine & _
                                "where" & vbNewLine & _
                                "fk_customer_id = " & customerID & " and" & vbNewLine & _
                                "case" & vbNewLine & _
                                "when" & vbNewLine & _
                                "valid_to is not null then " & vbNewLine & _
                                "case when year(valid_to) * 10000 + month(valid_to) * 100 + day(valid_to) >= year(getdate()) * 10000 + month(getdate()) * 100 + day(getdate()) then 'True' else 'False' end " & vbNewLine & _
                                "else " & vbNewLine & _
                                "case when usage_count < valid_foruses then 'True' else 'False' end " & vbNewLine & _
                                "end = 'True' and" & vbNewLine & _
                                "case " & vbNewLine & _
                                "when" & vbNewLine & _
                                "is_free = 1 and fk_subscriptionfreetype_id = 1 then 'False' else 'True' " & vbNewLine & _
                                "end = 'True'" & vbNewLine & _
                                ")"

            dt = saasDB.GetDataTable(sqlCMD)

            pl = New ArrayList


            ' An empty result skips the ID filter, so the method returns an empty list instead of
            ' building an IN condition with no values.
            If dt.Rows.Count > 0 Then
                For Each r As DataRow In dt.Rows
                    notHaveList.Add(r("id"))
                Next
                bFilter = b.GetNewFilter
                bFilter.AddExpression(Nothing, New CDataEntityProperty("ID"), _
                                          New CDEExprOperator(CDEExprOperator.Types.eIn), notHaveList)

                pl = b.GetListOf(bFilter)
            End If


        Else

            '
            '1. Get all the products that the customer do not have access to
            '

            Dim al As ArrayList
            Dim toRemove As ArrayList

            toRemove = New ArrayList
            ' Starts from all active products and removes those covered by an active subscription.
            pl = GetActiveProductList()

            al = GetActiveSubscriptionList(customerID)

            ' For each active subscription, only the first product with the same ID is considered,
            ' since Exit For leaves only the inner loop. Paid subscriptions and free ones of any
            ' type other than free trial mark the product for removal; a free-trial subscription
            ' leaves it buyable.
            For Each sub1 As CSAASSubscription In al
                For Each subProd As CSAASProduct In pl

                    If subProd.ID = sub1.FkProductId Then

                        If sub1.IsFree Then
                            If Not (sub1.FreeSubscriptionType = CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eFreeTrial) Then
                                toRemove.Add(subProd)
                            End If
                            Exit For
                        End If

                        toRemove.Add(subProd)
                        Exit For

                    End If
                Next
            Next

            ' Removal waits until iteration ends, because changing an ArrayList inside a For Each
            ' over it throws. A product marked twice is harmless, since Remove does nothing once
            ' the item is gone.
            For Each aProductToRemove As CSAASProduct In toRemove
                pl.Remove(aProductToRemove)
            Next

        End If

        Return pl

    End Function

    ''' <summary>
    ''' Starts from the active packages of country 1. For each active subscription it removes the
    ''' first package with the same product. It then removes every free-trial package whose product
    ''' the customer has ever had a free trial for. An unknown customer ID throws before any list is
    ''' loaded.
    ''' </summary>
    Public Shared Function GetSubscribableFreeTrialPackageList(customerID As Long) As ArrayList

        Dim toRemoveList As ArrayList = New ArrayList
        Dim cu As New CSAASCustomer("")
        Dim pl As ArrayList
        Dim al As ArrayList

        If cu.GetByID(customerID) = False Then
            Throw New Exception("Invalid customer id : " & CStr(customerID))
        End If

        pl = GetActiveSubscriptionPackageList(1) '1 for South Africa

        'this will list all subs that he currently has...
        al = GetActiveSubscriptionList(customerID)

        For Each sub1 As CSAASSubscription In al
            For Each spack As CSAASSubscriptionPackage In pl

                ' Packages for other products are skipped, so only a package with this
                ' subscription's product can be removed.
                If spack.FKProductID <> sub1.FkProductId Then Continue For

                ' This branch and the fall-through below both add the same package and leave the
                ' loop. The first matching package is therefore removed whether or not the
                ' free-trial test holds; other packages of that product stay unless the next pass
                ' drops them.
                If spack.IsFree And spack.FreeSubscriptionType = CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eFreeTrial And _
                   sub1.IsFree And sub1.FreeSubscriptionType = CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eFreeTrial Then
                    toRemoveList.Add(spack)
                    Exit For
                End If

                'we need to add the matching package
                toRemoveList.Add(spack)
                Exit For

            Next
        Next

        ' Runs one subscription query per free-trial package. Expired trials, which
        ' GetActiveSubscriptionList does not return, also block a new trial here.
        For Each aPackage As CSAASSubscriptionPackage In pl
            If aPackage.IsFree = True And aPackage.FreeSubscriptionType = CSAASFreeSubscriptionType.FreeSubscriptionTypeEnum.eFreeTrial Then
                If DidCustomerHaveProductFreeTrialBefore(customerID, aPackage.FKProductID) Then
                    toRemoveList.Add(aPackage)
                End If
            End If
        Next

        ' As in GetBuyableProductList, removal happens after iteration; a package listed twice is
        ' removed once, and the second Remove finds nothing.
        For Each aPackage As CSAASSubscriptionPackage In toRemoveList
            pl.Remove(aPackage)
        Next

        Return (pl)

    End Function

End Class
