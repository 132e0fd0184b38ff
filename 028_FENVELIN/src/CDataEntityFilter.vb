' Builds a SQL WHERE clause from a tree of conditions. Callers add expressions of the form
' property, operator and value, or nested CDEExprList groups, to a CDataEntityFilter, and each
' item after the first carries an AND or OR joiner. GetOutput walks the tree recursively and wraps
' nested lists in parentheses. It hands property references, operators and values to a build
' provider chosen from the entity's DBType, which maps property names to columns and formats
' literals for its dialect.
Imports System.Collections
Public Class CDEExprJoiner
	Private mlngJoiner As Types

	Public Sub New(ByVal joiner As Types)
		mlngJoiner = joiner
	End Sub

	''' <summary>
	''' The aliases share the numbers of ejAND and ejOR, so the output code treats them the same.
	''' </summary>
	Public Enum Types
		ejAND = 1
		ejOR = 2
		' The same joiners under the names the calling parts use.
		eAND = ejAND
		[And] = ejAND
		AND_EXPR = ejAND
		Ande = ejAND
		eOR = ejOR
		OR_EXPR = ejOR
	End Enum

	Public ReadOnly Property Type() As Types
		Get
			Return mlngJoiner
		End Get
	End Property
End Class

Public Class CDEExprOperator
	Private mlngOperator As Types

	''' <summary>
	''' With no argument the operator is otEqualTo.
	''' </summary>
	Public Sub New(Optional ByVal op As Types = Types.otEqualTo)
		mlngOperator = op
	End Sub

	Public ReadOnly Property Type() As Types
		Get
			Return mlngOperator
		End Get
	End Property

	''' <summary>
	''' The filter never sends otIsNull or otIsNotNull to ParseExprOperator; it routes them to
	''' ParseIsNull and ParseIsNotNull and ignores the right-hand side.
	''' </summary>
	Public Enum Types
		otEqualTo = 1
		otLTEqualTo = 2
		otGTEqualTo = 3
		otLIKE = 4
		otIN = 5
		otLessThan = 6
		otGreaterThan = 7
		otIsNull = 8
		otIsNotNull = 9
		' The same operators under the names the calling parts use.
		Equal = otEqualTo
		EqualTo = otEqualTo
		eEqual = otEqualTo
		eEquals = otEqualTo
		eEqualsTo = otEqualTo
		edeoEqual = otEqualTo
		LessThanOrEqualTo = otLTEqualTo
		eGreaterThanOrEquals = otGTEqualTo
		eLessThan = otLessThan
		[In] = otIN
		eIn = otIN
		IsInsideOfList = otIN
	End Enum
End Class

Public Class CDataEntityProperty
	Private mstrPropName As String

	Public Sub New(ByVal propName As String)
		mstrPropName = propName
	End Sub

	Public ReadOnly Property Value() As String
		Get
			Return mstrPropName
		End Get
	End Property
End Class

Public Class CDEExpr
	Private mobjLHS As CDataEntityProperty
	Private mobjRHS As Object
	Private mobjOp As CDEExprOperator

	Public Sub New(ByVal LHS As CDataEntityProperty, ByVal opType As CDEExprOperator, ByVal RHS As Object)
		mobjLHS = LHS
		mobjRHS = RHS
		mobjOp = opType

		' opType must not be Nothing, since its Type is read here. IN needs an ArrayList so that
		' the provider can render a parenthesized list.
		If opType.Type = CDEExprOperator.Types.otIN And Not TypeOf RHS Is ArrayList Then
			Throw New System.Exception("IN operator for expression expects arraylist on RHS")
		End If
	End Sub

	Public ReadOnly Property LHS() As CDataEntityProperty
		Get
			Return mobjLHS
		End Get
	End Property

	Public ReadOnly Property Op() As CDEExprOperator
		Get
			Return mobjOp
		End Get
	End Property

	Public ReadOnly Property RHS() As Object
		Get
			Return mobjRHS
		End Get
	End Property
End Class

Public Class CDEExprListItem
	Private mobjJoiner As CDEExprJoiner
	Private mobjExpression As CDEExpr
	Private mobjExpressionJoinList As CDEExprList

	Public ReadOnly Property Joiner() As CDEExprJoiner
		Get
			Return mobjJoiner
		End Get
	End Property

	''' <summary>
	''' Holds whichever of the two was set by the constructor used; callers tell them apart with
	''' TypeOf.
	''' </summary>
	Public ReadOnly Property ExpressionItem() As Object
		Get
			If Not mobjExpression Is Nothing Then
				Return mobjExpression
			ElseIf Not mobjExpressionJoinList Is Nothing Then
				Return mobjExpressionJoinList
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public Sub New(ByVal joinerOp As CDEExprJoiner, ByVal expr As CDEExpr)
		mobjJoiner = joinerOp
		mobjExpression = expr
	End Sub

	Public Sub New(ByVal joinerOp As CDEExprJoiner, ByVal exprList As CDEExprList)
		mobjJoiner = joinerOp
		mobjExpressionJoinList = exprList
	End Sub
End Class

Public Class CDEExprList
	''' <summary>
	''' Stays Nothing until the first add, so Length or Item on an empty list raise
	''' NullReferenceException.
	''' </summary>
	Private marrExpressions As Generic.List(Of CDEExprListItem)

	Public Sub New()
	End Sub

	''' <summary>
	''' Joiners are not checked here; the outer filter enforces them, and output ignores the first
	''' item's joiner.
	''' </summary>
	Public Sub AddExpression(Optional ByVal joiner As CDEExprJoiner = Nothing, Optional ByVal LHS As CDataEntityProperty = Nothing, Optional ByVal op As CDEExprOperator = Nothing, Optional ByVal RHS As Object = Nothing)
		Dim objExpr As CDEExpr

		If marrExpressions Is Nothing Then
			marrExpressions = New Generic.List(Of CDEExprListItem)
		End If

		objExpr = New CDEExpr(LHS, op, RHS)
		marrExpressions.Add(New CDEExprListItem(joiner, objExpr))
	End Sub

	Public Sub AddInnerExpressionList(ByVal joiner As CDEExprJoiner, exprList As CDEExprList)
		If marrExpressions Is Nothing Then
			marrExpressions = New Generic.List(Of CDEExprListItem)
		End If

		marrExpressions.Add(New CDEExprListItem(joiner, exprList))
	End Sub

	Default Public ReadOnly Property Item(ByVal index As Integer) As CDEExprListItem
		Get
			Return marrExpressions(index)
		End Get
	End Property

	Public ReadOnly Property Length() As Integer
		Get
			Return marrExpressions.Count
		End Get
	End Property

End Class

Public Class CDataEntityFilter
	Private mobjBuildProvider As CDataEntitySQLBuildProviderBase
	Private mobjExprList As CDEExprList

	Friend Sub New(ByVal dataEntityObj As CDataEntity)
		' Any DBType other than "SQLSERVER" gets the Access dialect.
		If dataEntityObj.DBType = "SQLSERVER" Then
			mobjBuildProvider = New CDataEntitySQLBuildProviderBase(dataEntityObj)
		Else
			mobjBuildProvider = New CDataEntityAccessSQLProvider(dataEntityObj)
		End If
	End Sub

	Public Sub AddExpression(Optional ByVal joiner As CDEExprJoiner = Nothing, Optional ByVal LHS As CDataEntityProperty = Nothing, Optional ByVal op As CDEExprOperator = Nothing, Optional ByVal RHS As Object = Nothing)
		' Only the first item may omit the joiner; later ones without one throw.
		If mobjExprList Is Nothing Then
			mobjExprList = New CDEExprList
		ElseIf joiner Is Nothing Then
			Throw New System.Exception("No expression join passed in")
		End If

		mobjExprList.AddExpression(joiner, LHS, op, RHS)
	End Sub

	Public Sub AddInnerExpressionList(ByVal joiner As CDEExprJoiner, exprList As CDEExprList)
		If mobjExprList Is Nothing Then
			mobjExprList = New CDEExprList
		ElseIf joiner Is Nothing Then
			Throw New System.Exception("No expression join passed in")
		End If

		mobjExprList.AddInnerExpressionList(joiner, exprList)
	End Sub

	''' <summary>
	''' At least one item must be added first, or the list is Nothing and reading its Length fails.
	''' </summary>
	Public Function GetOutput() As String
		Return "WHERE " & _GetExpressionListAsString(mobjExprList)
	End Function

	Private Function _GetExpressionListAsString(ByVal exprList As CDEExprList) As String
		Dim i As Short
		Dim strOut As String
		Dim objE As CDEExprListItem

		strOut = ""
		For i = 0 To exprList.Length - 1
			objE = exprList(i)

			' Each item after the first starts a new line with AND or OR; the first item's joiner
			' is never written.
			If i > 0 Then
				strOut = strOut & vbNewLine

				If objE.Joiner.Type = CDEExprJoiner.Types.ejAND Then
					strOut = strOut & "AND "
				End If
				If objE.Joiner.Type = CDEExprJoiner.Types.ejOR Then
					strOut = strOut & "OR "
				End If
			End If

			If TypeOf objE.ExpressionItem Is CDEExprList Then
				' Nested lists recurse, so a group renders as "( a = 1\nOR  b = 2) ".
				strOut = strOut & "(" & _GetExpressionListAsString(CType(objE.ExpressionItem, CDEExprList)) & ") "
			Else
				Dim objExpr As CDEExpr = CType(objE.ExpressionItem, CDEExpr)
				If objExpr.Op.Type = CDEExprOperator.Types.otIsNull Then
					strOut = strOut & " " & mobjBuildProvider.ParseIsNull(mobjBuildProvider.ParseExprValue(objExpr.LHS))
				ElseIf objExpr.Op.Type = CDEExprOperator.Types.otIsNotNull Then
					strOut = strOut & " " & mobjBuildProvider.ParseIsNotNull(mobjBuildProvider.ParseExprValue(objExpr.LHS))
				Else
					' For a property mapped to column CUST_NAME, otEqualTo and "O'Brien", this
					' appends " CUST_NAME = 'O''Brien'".
					strOut = strOut & " " & mobjBuildProvider.ParseExprValue(objExpr.LHS) & " " & mobjBuildProvider.ParseExprOperator(objExpr.Op) & " " & mobjBuildProvider.ParseExprValue(objExpr.RHS)
				End If
			End If
		Next

		Return strOut
	End Function

End Class
