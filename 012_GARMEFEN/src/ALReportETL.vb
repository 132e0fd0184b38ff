' Lists reports with Hidden 0 whose ReportType is 7, 9 or 8. An inner OR list of those three
' values is AND-joined to the Hidden term before the inherited GetListOf(filter) runs it.
Imports FENVELIN

Public Class ALReportETL
	Inherits GARMEFEN.CSAASReport

	Public Overloads Overrides Function GetListOf() As System.Collections.ArrayList

		Dim objELExpr As CDEExprList
		Dim objEFFilter As CDataEntityFilter

		objELExpr = New CDEExprList
		objEFFilter = GetNewFilter()

		objEFFilter.AddExpression(, New CDataEntityProperty("Hidden"), New CDEExprOperator, 0)

		' Term order does not change the OR result, and only this first term omits a joiner.
		objELExpr.AddExpression(, New CDataEntityProperty("ReportType"), New CDEExprOperator, 7L)
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("ReportType"), New CDEExprOperator, 9L)
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("ReportType"), New CDEExprOperator, 8L)

		objEFFilter.AddInnerExpressionList(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.AND_EXPR), objELExpr)

		Return GetListOf(objEFFilter)

	End Function

	Public Sub New(Optional ByVal ConnectionString As String = "")
		MyBase.New(ConnectionString)
	End Sub
End Class
