Friend Module modFENVELIN

	''' <summary>
	''' val must not be Nothing; calling GetType on Nothing throws NullReferenceException.
	''' </summary>
	Public Function IsEnumValue(ByVal val As Object) As Boolean
		Return val.GetType().IsEnum
	End Function

	''' <summary>
	''' Doubles each single quote so the text can stand inside a SQL string literal.
	''' </summary>
	Public Function SqlStringEscape(ByVal value As String) As String
		Return Replace(value, "'", "''")
	End Function

	''' <summary>
	''' Nothing and DBNull give "".
	''' </summary>
	Public Function CStrSafe(ByVal value As Object) As String
		If value Is Nothing OrElse IsDBNull(value) Then Return ""
		Return CStr(value)
	End Function

	''' <summary>
	''' Nothing, DBNull and text that is not a number give 0.
	''' </summary>
	Public Function CLngSafe(ByVal value As Object) As Long
		If value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return 0
		Return CLng(value)
	End Function

	''' <summary>
	''' Nothing, DBNull and text that is not a number give 0.
	''' </summary>
	Public Function CDecSafe(ByVal value As Object) As Decimal
		If value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return 0
		Return CDec(value)
	End Function

	''' <summary>
	''' The date part of a value as a SQL date literal body, e.g. 2024-03-01.
	''' </summary>
	Public Function DateString(ByVal value As Object) As String
		Return CDate(value).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
	End Function

	''' <summary>
	''' The time part of a value as a SQL time literal body, e.g. 13:05:00.
	''' </summary>
	Public Function TimeString(ByVal value As Object) As String
		Return CDate(value).ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
	End Function

End Module
