' Turns values into text literals for SQL statements. SQLFormatVal picks a quoting and formatting
' rule from the number behind SQLFormatEnum and relies on the module helpers for null handling,
' escaping and invariant date text. ToSafeCultureString makes decimal text use a period whatever
' the thread's culture.
Option Strict Off
Option Explicit On

Imports System.Threading

Public Class CData
#Region "Public Enums"

    ''' <summary>
    ''' SQLFormatVal switches on the number, so each alias below formats exactly like the member it
    ''' equals.
    ''' </summary>
    Public Enum SQLFormatEnum
		eString = 0
		eDate = 1
		eTime = 2
		eNumber = 3
		eDateTime = 4
		eDigits = 5
		eDecimal = 6
		' The same formats under the names the calling parts use.
		eDateOnly = eDate
		SQLDate = eDate
		SQLFTDate = eDate
		DateTime = eDateTime
		eNoFormat = eDateTime
		cString = eString
		cdString = eString
		SQLString = eString
		SQL_STRING = eString
		SQLFTString = eString
		eSqlString = eString
		FormatAsString = eString
		StringType = eString
		Str = eString
		Text = eString
		cNumeric = eNumber
		cdNumeric = eNumber
		eNumeric = eNumber
		sqlNumeric = eNumber
		SQL_NUMERIC = eNumber
		SQL_INTEGER = eNumber
		SQLNumber = eNumber
		SQLFTNumber = eNumber
		eSqlNumber = eNumber
		FormatAsNumber = eNumber
		Number = eNumber
		Num = eNumber
		eBoolean = eNumber
	End Enum

#End Region

#Region "Public Functions"


	' Checks if passed value is within passed enumeration
	Public Shared Function IsEnumTypeValue(ByVal value As Object, ByVal enumType As Type) As Boolean
		Dim names() As String
		names = System.Enum.GetNames(enumType)

		' Matches by member name, not by number, so the integer 3 gives the text "3", which no
		' name equals; Nothing fails on ToString.
		Return (System.Array.IndexOf(names, value.ToString) >= 0)
	End Function

#Region "Functions for formatting values to be put into SQL statements"



	Public Shared Function SQLFormatVal(ByVal value As Object, ByVal format As CData.SQLFormatEnum, Optional ByVal useDefaultLanguage As Boolean = True) As String
		Select Case CInt(format)

			' Nothing or DBNull give '', and inner quotes are doubled, so O'Brien gives
			' 'O''Brien'.
			Case 0
				Return "'" & SqlStringEscape(CStrSafe(value)) & "'"
			Case 1
				Return "'" & DateString((value)) & "'"
			Case 2
				Return "'" & TimeString((value)) & "'"
			Case 3
				' Numbers stay unquoted; here 3.5 printed as 3,5 under a comma culture is sent as
				' 3.5, while with False the CStr text is kept.
				If useDefaultLanguage Then
					'Cope with decimal settings outside the US
					Return Replace(CStrSafe(value), System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
				Else
					Return CStrSafe(value)
				End If
			Case 4
				Return "'" & DateString((value)) & " " & TimeString((value)) & "'"
			Case 5

				Return "'" & CLngSafe(value) & "'"
			Case 6

				Return "'" & SqlStringEscape(ToSafeCultureString(CDecSafe(value))) & "'"
			' Any other number leaves the Select without a Return, so the function returns
			' Nothing.
			Case Else
					' Do nothing
		End Select
	End Function

	Public Shared Function ToSafeCultureString(ByVal pdec As Decimal) As String
		' Decimal.ToString follows the current culture, so 12,50 becomes 12.50.
		Return Replace(pdec.ToString(), System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
	End Function

#End Region

#End Region

End Class
