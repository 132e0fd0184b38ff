' Lists reports that are not hidden and have ReportType 4. A one-term inner list is AND-joined to
' the Hidden = 0 filter term and passed to the inherited GetListOf(filter).
Imports FENVELIN

Public Class ALReportCube
	Inherits GARMEFEN.CSAASReport

	Public Overloads Overrides Function GetListOf() As System.Collections.ArrayList

		Dim objELExpr As CDEExprList
		Dim objEFFilter As CDataEntityFilter

		objELExpr = New CDEExprList
		objEFFilter = GetNewFilter()

		objEFFilter.AddExpression(, New CDataEntityProperty("Hidden"), New CDEExprOperator, 0)

		objELExpr.AddExpression(, New CDataEntityProperty("ReportType"), New CDEExprOperator, 4L)

		objEFFilter.AddInnerExpressionList(New CDEExprJoiner(FENVELIN.CDEExprJoiner.Types.AND_EXPR), objELExpr)

		Return GetListOf(objEFFilter)

	End Function

	Public Sub New(Optional ByVal ConnectionString As String = "")
		MyBase.New(ConnectionString)
	End Sub
End Class
