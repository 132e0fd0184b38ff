' Lists reports whose Hidden property is 0 and whose FunctionalGUID equals any of six fixed GUID
' strings. It builds a CSAASReport filter and hands it to the base GetListOf overload. The GUID
' terms are OR-joined inside one inner expression list, and that list is AND-joined to the Hidden
' test, so the query reads Hidden = 0 AND (g1 OR ... OR g6).
Imports FENVELIN

Public Class ALReportAccountatsPack
	Inherits GARMEFEN.CSAASReport

	Public Overloads Overrides Function GetListOf() As System.Collections.ArrayList

		Dim objELExpr As CDEExprList
		Dim objEFFilter As CDataEntityFilter

		objELExpr = New CDEExprList
		objEFFilter = GetNewFilter()

		objEFFilter.AddExpression(, New CDataEntityProperty("Hidden"), New CDEExprOperator, 0)

		' The first term takes no joiner and each following term passes an OR joiner, so adding a
		' GUID means adding another OR-joined line after these.
		objELExpr.AddExpression(, New CDataEntityProperty("FunctionalGUID"), New CDEExprOperator, "63798066-342c-4dd3-afed-57bcc911c17c")
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("FunctionalGUID"), New CDEExprOperator, "8bc6cd3f-ab1c-4c71-b4b8-65c005aaf632")
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("FunctionalGUID"), New CDEExprOperator, "4354a719-abd1-49df-8616-ed2c1f05c473")
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("FunctionalGUID"), New CDEExprOperator, "6ad7f120-2530-473d-b7ff-58e587200172")
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("FunctionalGUID"), New CDEExprOperator, "3a754fa4-d259-48ee-8ad6-96c4c9eee992")
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("FunctionalGUID"), New CDEExprOperator, "cd155753-846e-4323-a4e3-1d76aec51f89")

		objEFFilter.AddInnerExpressionList(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.AND_EXPR), objELExpr)

		Return GetListOf(objEFFilter)

	End Function

	Public Sub New(Optional ByVal ConnectionString As String = "")
		MyBase.New(ConnectionString)
	End Sub
End Class
