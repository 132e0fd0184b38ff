''' <summary>
''' Represents a row whose value comes from a calculation over other rows, holding its label,
''' calculation text and formatting flags. Setting Calculation raises BeforeSettingCalc_Parse so a
''' handler inside the assembly can supply a parse result. A failed result is turned into one
''' localised message and thrown as GroupCalculationInvalidException, and the previous calculation
''' is kept. If no handler responds, or the parse succeeds, the value is stored.
''' </summary>
Public Class RowSetCalcRow : Inherits RowSetRowBase

#Region "Members"

	Friend Event BeforeSettingCalc_Parse(ByVal calc As String, ByRef parseResult As ExpressionParser.ParseResult)
	Private mstrCalc As String

#End Region

	Public Sub New(ByVal text As String, ByVal calculation As String)
		Me.Text = text
		Me.Calculation = calculation
		' A new row's RowCode starts out equal to the ID supplied by RowSetRowBase, so the row can
		' be referenced as "@" plus that ID plus "@" until a code is assigned.
		Me.RowCode = Me.ID
	End Sub

	Public Property Text() As String
	Public Property Calculation() As String
		Get
			Return mstrCalc
		End Get
		Set(ByVal value As String)
			Dim objParseResult As ExpressionParser.ParseResult = Nothing
			RaiseEvent BeforeSettingCalc_Parse(value, objParseResult)
			If objParseResult IsNot Nothing AndAlso objParseResult.Success = False Then
				Dim strErrString As String = ""
				Dim strGroupErr As String = ""
				Dim strMissingOperand As String = ""
				Dim strMissingOpeningBr As String = ""
				Dim strMissingClosingBr As String = ""
				For Each objError As ExpressionParser.ParseError In objParseResult.Errors
					If objError.Type = ExpressionParser.ParseError.ErrorType.InvalidCharacter Then
						' A comma is wrapped in brackets so it is not confused with the ", " that
						' separates the listed characters.
						If objError.ErrorData = "," Then
							BuildParseErrorString(strErrString, LangResource.GetResValue("DALBENO_CALCGROUP_INVALID_CHARACTERS", "Invalid character(s) "), "[" & objError.ErrorData & "]")
						Else
							BuildParseErrorString(strErrString, LangResource.GetResValue("DALBENO_CALCGROUP_INVALID_CHARACTERS", "Invalid character(s) "), objError.ErrorData)
						End If
					End If
					If objError.Type = ExpressionParser.ParseError.ErrorType.InvalidOperand Then BuildParseErrorString(strGroupErr, LangResource.GetResValue("DALBENO_CALCGROUP_INVALID_GROUPS", "Invalid group(s) "), objError.ErrorData)
					' These sections keep only the last matching error, while invalid characters
					' and invalid groups build up into lists.
					If objError.Type = ExpressionParser.ParseError.ErrorType.MissingOperand Or objError.Type = ExpressionParser.ParseError.ErrorType.InvalidExpression Then strMissingOperand = LangResource.GetResValue("DALBENO_CALCGROUP_INVALID_CALCULATION", "Invalid calculation")
					If objError.Type = ExpressionParser.ParseError.ErrorType.MissingClosingBrackets Then strMissingClosingBr = String.Format(LangResource.GetResValue("DALBENO_CALCGROUP_MISSING_CLOSING_BRACKETS", "Missing {0} closing bracket(s)"), objError.ErrorData)
					If objError.Type = ExpressionParser.ParseError.ErrorType.MissingOpeningBrackets Then strMissingOpeningBr = String.Format(LangResource.GetResValue("DALBENO_CALCGROUP_MISSING_OPENING_BRACKETS", "Missing {0} opening bracket(s)"), objError.ErrorData)
				Next
				' The five sections are joined by blank lines even when some of them are empty.
				Throw New GroupCalculationInvalidException(strMissingOperand & vbCrLf & vbCrLf & strErrString & vbCrLf & vbCrLf & strGroupErr & vbCrLf & vbCrLf & strMissingOpeningBr & vbCrLf & vbCrLf & strMissingClosingBr)
			Else
				mstrCalc = value
			End If
		End Set
	End Property

	Public Property HandleDivByZero() As Boolean
	Public Property SwitchSign() As Boolean
	Public Property CustomDefaultNumberFormat() As String

#Region "Procedures"

	''' <summary>
	''' For example, a first call on "" with chunk "#" gives "Invalid character(s) #", and a second
	''' call with "$" gives "Invalid character(s) #, $".
	''' </summary>
	Private Sub BuildParseErrorString(ByRef errorString As String, ByVal fixedBeginChunk As String, ByVal errorChunkToAdd As String)
		If errorString = "" Then
			errorString = fixedBeginChunk
		Else
			errorString = errorString & ", "
		End If
		errorString = errorString & errorChunkToAdd
	End Sub

#End Region


End Class
