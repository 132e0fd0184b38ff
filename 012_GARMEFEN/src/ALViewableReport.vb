' Lists reports with Hidden 0 whose ReportType is -1, 4, 0 or 3. An inner OR list of those four
' values is AND-joined to the Hidden term, and the inherited GetListOf(filter) runs it.
Imports FENVELIN

Public Class ALViewableReport
	Inherits GARMEFEN.CSAASReport

	Public Overloads Overrides Function GetListOf() As System.Collections.ArrayList

		Dim objELExpr As CDEExprList
		Dim objEFFilter As CDataEntityFilter

		objELExpr = New CDEExprList
		objEFFilter = GetNewFilter()

		objEFFilter.AddExpression(, New CDataEntityProperty("Hidden"), New CDEExprOperator, 0)

		' This set is the union of the types filtered by ALReportStandard and ALReportCube, so a
		' type added there is not picked up here unless it is also added here.
		objELExpr.AddExpression(, New CDataEntityProperty("ReportType"), New CDEExprOperator, -1L)
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("ReportType"), New CDEExprOperator, 4L)
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("ReportType"), New CDEExprOperator, 0L)
		objELExpr.AddExpression(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.OR_EXPR), New CDataEntityProperty("ReportType"), New CDEExprOperator, 3L)

		objEFFilter.AddInnerExpressionList(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.AND_EXPR), objELExpr)

		Return GetListOf(objEFFilter)

	End Function

	Public Sub New(Optional ByVal ConnectionString As String = "")
		MyBase.New(ConnectionString)
	End Sub
End Class
