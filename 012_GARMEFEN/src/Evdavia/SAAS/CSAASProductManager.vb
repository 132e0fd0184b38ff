' Provides shared helpers for product pricing: GetCurrentPrices reads the prices now in force,
' SetPrice records a new price, and GetProductByReportID finds the product tied to a report.
' Current prices are found by filtering on product, country, the country's site currency and an
' effective date no later than now. GetMaxItemsFromList then keeps the latest row for each
' subscription type and unit pair. The generic helpers work on any type by reading properties by
' name at run time.
Imports FENVELIN
Imports GARMEFEN.Evdavia

Namespace Evdavia.SAAS
Public Class CSAASProductManager
    Public Shared Function GetCurrentPrices(ByVal productID As Long, ByVal countryID As Long) As List(Of CSAASProductPrice)
        Dim finalRes As New List(Of CSAASProductPrice)
        Dim res As ArrayList
        Dim aff As New CSAASProductPrice
        Dim country As New CCountry

        ' The country is loaded only to get its SiteCurrency, so prices for this country in other
        ' currencies are left out.
        country.GetByID(countryID)

        Dim ef As CDataEntityFilter = aff.GetNewFilter
        ef.AddExpression(Nothing, New CDataEntityProperty("FKProductID"), New CDEExprOperator(CDEExprOperator.Types.EqualTo), productID)
        ef.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.And), New CDataEntityProperty("FKCountryID"),
                        New CDEExprOperator(CDEExprOperator.Types.EqualTo), countryID)
        ef.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.And), New CDataEntityProperty("FKCurrencyID"),
                 New CDEExprOperator(CDEExprOperator.Types.EqualTo), country.SiteCurrency.ID)
        ef.AddExpression(New CDEExprJoiner(CDEExprJoiner.Types.And), New CDataEntityProperty("EffectiveDate"),
                New CDEExprOperator(CDEExprOperator.Types.LessThanOrEqualTo), Now)
        res = aff.GetListOf(ef)

        'go through each remmaping key
        Dim tRes As List(Of CSAASProductPrice) = ArrayListToTypedList(Of CSAASProductPrice)(res)

        ' Example: rows for type 1 unit 1 effective last week and yesterday, plus type 1 unit 2
        ' effective last month, reduce to two rows: yesterday's for unit 1 and last month's for
        ' unit 2.
        Dim lookups() = {"FKSubscriptionTypeID", "FKSubscriptionUnitID"}

        Dim retList = GetMaxItemsFromList(tRes, lookups, "EffectiveDate")
        Return retList

    End Function

    Public Shared Sub SetPrice(ByVal productID As Long, ByVal countryID As Long, ByVal subscriptionTypeID As Long, ByVal subscriptionUnitID As Long, ByVal price As Double)
        Dim country As New CCountry
        Dim productPrice As New CSAASProductPrice

        ' Builds a fresh record stamped with Now as its effective date; older rows are left alone,
        ' and GetCurrentPrices prefers the newest one.
        country.GetByID(countryID)
        productPrice.FKCountryID = countryID
        productPrice.FKCurrencyID = country.SiteCurrency.ID
        productPrice.FKProductID = productID
        productPrice.FKSubscriptionTypeID = subscriptionTypeID
        productPrice.FKSubscriptionUnitID = subscriptionUnitID
        productPrice.Price = price
        productPrice.EffectiveDate = Now
        productPrice.Save()
    End Sub


    Public Shared Function ArrayListToTypedList(Of T)(ByVal arl As ArrayList) As List(Of T)
        Dim retList As New List(Of T)
        ' Each element is converted to T as the loop reads it, so an element of another type stops
        ' the conversion with an exception.
        For Each listItem As T In arl
            retList.Add(listItem)
        Next
        Return retList
    End Function

    ''' <summary>
    ''' Items count as duplicates when every property named in distinctPropertyAxes compares equal,
    ''' and in each duplicate group the item with the largest maxProperty survives. Each item is
    ''' checked against the whole result list, so cost grows with items times groups.
    ''' </summary>
    Public Shared Function GetMaxItemsFromList(Of T)(listToProcess As List(Of T), ByVal distinctPropertyAxes As String(), ByVal maxProperty As String) As List(Of T)
        Dim retList As New List(Of T)
        'go through each item
        For Each listItem As T In listToProcess
            'check to see if it matches any items allready in the returned list
            Dim matchlistItem As T = Nothing
            For Each retListItem As T In retList
                Dim matchFound = True
                For Each distinctProperty In distinctPropertyAxes
                    ' CallByName reads the properties late-bound, so the names must match public
                    ' properties exactly or the call fails at run time.
                    If CallByName(retListItem, distinctProperty, CallType.Get) <> CallByName(listItem, distinctProperty, CallType.Get) Then
                        'no match
                        matchFound = False
                        Exit For
                    End If
                Next
                If matchFound Then
                    matchlistItem = retListItem
                    Exit For
                End If
            Next

            If matchlistItem IsNot Nothing Then
                ' The comparison is strictly greater, so on a tie the item seen first is kept; a
                ' replacing item moves to the end of the result list.
                If CallByName(listItem, maxProperty, CallType.Get) > CallByName(matchlistItem, maxProperty, CallType.Get) Then
                    'we have a bigger one so lets remove the match and add this one
                    retList.Remove(matchlistItem)
                    retList.Add(listItem)
                End If
            Else
                'no match so just add it
                retList.Add(listItem)
            End If

        Next

        Return retList
    End Function


    Public Shared Function GetProductByReportID(ByVal reportID As Long) As CSAASProduct
        Dim product As CSAASProduct = Nothing

        product = New CSAASProduct
        Dim ef As CDataEntityFilter = product.GetNewFilter

        ef.AddExpression(Nothing, New CDataEntityProperty("ReportID"), New CDEExprOperator(CDEExprOperator.Types.EqualTo), reportID)
        Dim results As ArrayList = product.GetListOf(ef)

        ' When several products share the report, only the first one returned is used; with none,
        ' the result is Nothing.
        If results.Count = 0 Then
            product = Nothing
        Else
            product = results.Item(0)
        End If

        Return product

    End Function


End Class
End Namespace
