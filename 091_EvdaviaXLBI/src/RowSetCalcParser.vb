' Checks and inspects calculations written over a fixed list of rows, where each row is referenced
' by its RowCode between "@" signs. The constructor gives an ExpressionParser the four arithmetic
' operators, one "@code@" operand per allowed row, and "@" as the group start marker. Parse passes
' a calculation straight to that parser, and DistinctRowsInCalc maps the operands it extracts back
' to row objects.
Imports System.Collections.Generic

Public Class RowSetCalcParser

	Private mobjExpressionParser As ExpressionParser
	Private mlstRowsAllowed As List(Of RowSetRowBase)

	''' <summary>
	''' Returns the unique list of groups used in the calculation
	''' </summary>
	Default Public ReadOnly Property DistinctRowsInCalc(ByVal calc As String) As List(Of RowSetRowBase)
		Get
			Dim lstDistinctRowsFound As New List(Of RowSetRowBase)
			Dim lstOperandsInCalc As List(Of String) = mobjExpressionParser(calc)
			For Each aRowAllowed As RowSetRowBase In mlstRowsAllowed
				Dim blnFound As Boolean = False
				For Each strOperand As String In lstOperandsInCalc
					' The match is exact and case-sensitive. The result follows the order of the
					' allowed rows, not the order in which they appear in the calculation.
					If "@" & aRowAllowed.RowCode & "@" = strOperand Then
						blnFound = True
						Exit For
					End If
				Next
				If blnFound Then lstDistinctRowsFound.Add(aRowAllowed)
			Next
			Return lstDistinctRowsFound.Distinct.ToList()
		End Get
	End Property

	Public Sub New(ByVal rowsAllowed As List(Of RowSetRowBase))
		Dim lstOps As New List(Of String)
		Dim lstOperands As New List(Of String)
		Dim lstGroupStartMarkers As New List(Of Char)

		'Set up valid RowSet operators
		mlstRowsAllowed = rowsAllowed

		lstOps.Add("+")
		lstOps.Add("-")
		lstOps.Add("*")
		lstOps.Add("/")

		For Each aRow As RowSetRowBase In rowsAllowed
			lstOperands.Add("@" & aRow.RowCode & "@")
		Next

		lstGroupStartMarkers.Add("@"c)
		mobjExpressionParser = New ExpressionParser(lstOps, lstOperands, lstGroupStartMarkers)
	End Sub

	Public Function Parse(ByVal rowCalculation As String) As ExpressionParser.ParseResult
		Return mobjExpressionParser.Parse(rowCalculation)
	End Function

End Class
