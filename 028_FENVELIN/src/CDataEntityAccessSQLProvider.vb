''' <summary>
''' Adapts the shared SQL text building to the Access dialect. Null tests become IsNull(field) and
''' Not IsNull(field) calls. Date literals reuse the base formatting with each single quote turned
''' into #, so a date renders as #2024-03-01 13:05:00#. Operators map as in the base, except that
''' otIsNull falls to the empty default.
''' </summary>
Friend Class CDataEntityAccessSQLProvider
	Inherits CDataEntitySQLBuildProviderBase

	Public Sub New(ByVal dataEntityObj As CDataEntity)
		MyBase.New(dataEntityObj)
	End Sub

	Public Overrides Function ParseIsNull(ByVal fieldName As String) As String
		Return "IsNull(" & fieldName & ") "
	End Function

	Public Overrides Function ParseIsNotNull(ByVal fieldName As String) As String
		Return "Not IsNull(" & fieldName & ") "
	End Function

	Public Overrides Function ParseExprOperator(ByVal op As CDEExprOperator) As String
		'Not relevant for Access
		Select Case op.Type
			Case CDEExprOperator.Types.otEqualTo
				Return "="
			Case CDEExprOperator.Types.otGTEqualTo
				Return ">="
			Case CDEExprOperator.Types.otLTEqualTo
				Return "<="
			Case CDEExprOperator.Types.otIN
				Return "IN"
			Case CDEExprOperator.Types.otLIKE
				Return "LIKE"
			Case CDEExprOperator.Types.otLessThan
				Return "<"
			Case CDEExprOperator.Types.otGreaterThan
				Return ">"
			Case Else
				Return ""
		End Select
	End Function

	Protected Overrides Function SQLFormatValForDate(ByVal dt As Object) As String
		'Insert # signs for Access.
		Return Replace(MyBase.SQLFormatValForDate(dt), "'", "#")
	End Function

End Class
