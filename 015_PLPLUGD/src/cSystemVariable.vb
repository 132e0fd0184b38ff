Imports PLLIB


Partial Public Class CSystemVariable

	'Path or file name (if in DLL Directory) of INI File containing Additional System Variables
	Public SysVarINIFile As String
	' Preferred date format: 21 June 2004
	Private Const PREFERRED_DATE_FORMAT As String = "dd MMMM yyyy"

	Private arrSupportedFunctions As Object
	Private arrSysVars As Object
	Private arrINIVars As Object
	Private arrAllVars As Object
	Private mobjCachedVars As CSession


	'Not a property -> GUI can't access Begin End Scope variables
	'Allow in Coming Replacing Array for Containing Views
	Public ContainerVars As Object


	''' <summary>
	''' Rebuilt on every call, so changes to SysVarINIFile or ContainerVars apply at the next List
	''' or UserSelect. ContainerVars is merged after the INI names.
	''' </summary>
	Private Function SupportedVariables() As String()

		'Get Proper Array of supported Variables
		arrSysVars = New String() _
		{"@DATE@", "@YEAR@", "@MONTH@", "@DAY@", "@MONTHNAME@", "@WEEKDAY@", "@DAYNAME@", "@MONTHSTART@", "@MONTHEND@", "@PRIORYEAR@", "@PRIORYEAR1@", "@PRIORYEAR2@", "@PRIORYEAR3@", "@PRIORYEAR4@", "@PRIORYEAR5@", _
		"@NEXTYEAR@", "@NEXTYEAR1@", "@NEXTYEAR2@", "@NEXTYEAR3@", "@NEXTYEAR4@", "@NEXTYEAR5@", "@TIME@", "@QUARTER@", "@SYSTEMUSER@", "@WORKSTATION@", "@LOGINNAME@", _
		"@APPPATH@", "@APPEXE@", "@APPVERSION@", "@DLLPATH@", "@USER_ACCESS_LEVEL_ID@", "@SECURITY_MODEL_ID@", "@CUBEPATH@", "@TEMPLATEPATH@", "@CURRCOMPANY@", "@DATASETINDEX@", "@AUTO_CONN_CATALOG@", "@AUTO_CONN_SERVER@", "@AUTO_CONN_USER@", "@LAST_CONN_CATALOG@", _
		"@LAST_CONN_SERVER@", "@LAST_CONN_USER@", "@AUTO_CONN_DW_CATALOG@", "@AUTO_CONN_DW_SERVER@", "@AUTO_CONN_DW_USER@", "@WS_HIERARCHY@", "@WS_AUDIT_YEAR@", "@AUTO_CONN_CUBES_FOLDER@", "@RANDOM_GUID@", "@RANDOM_INTEGER@", "@WS_PER1@", "@WS_PER2@", "@WS_PER3@", "@WS_PER4@", "@WS_PER5@", "@WS_PER6@", "@WS_PER7@", _
		"@WS_PER8@", "@WS_PER9@", "@WS_PER10@", "@WS_PER11@", "@WS_PER12@", "@WS_PER13@", "@WS_PRIOR1@", "@WS_PRIOR2@", "@WS_PRIOR3@", "@WS_PRIOR4@", "@WS_PRIOR5@", "@WS_PRIOR6@", "@WS_PRIOR7@", "@WS_PRIOR8@", "@WS_PRIOR9@", "@WS_PRIOR10@", "@WS_PRIOR11@", "@WS_PRIOR12@", "@WS_PRIOR13@", _
		"@WS_PRIOR_PRIOR1@", "@WS_PRIOR_PRIOR2@", "@WS_PRIOR_PRIOR3@", "@WS_PRIOR_PRIOR4@", "@WS_PRIOR_PRIOR5@", "@WS_PRIOR_PRIOR6@", "@WS_PRIOR_PRIOR7@", "@WS_PRIOR_PRIOR8@", "@WS_PRIOR_PRIOR9@", "@WS_PRIOR_PRIOR10@", "@WS_PRIOR_PRIOR11@", "@WS_PRIOR_PRIOR12@", "@WS_PRIOR_PRIOR13@", _
		"@WS_LOAD_PRIOR_FROM_CURRENT@", "@WS_LOAD_CURRENT_FROM_PRIOR@", "@WS_USER_VAR_1@", "@WS_USER_VAR_2@", "@WS_USER_VAR_3@", "@WS_USER_VAR_4@", "@WS_USER_VAR_5@", _
		"@WS_MAIN_ACC_CHARS@", "@WS_NUMBERS_IN_THOUSANDS@", "@REPOSPATH@", "@TENANT_CODE@", "@DBTYPE@"}

		'Add any new INI file specific system variables
		If SysVarINIFile > "" Then
			' Comma-separated names under [GlobalSysVars] Active. An empty or absent entry leaves
			' the built-in list alone.
			arrINIVars = Trim(GetINIString("GlobalSysVars", "Active", SysVarINIFile))
			If arrINIVars > "" Then
				arrINIVars = Split(arrINIVars, ",")
				arrAllVars = Union1DArrays(arrSysVars, arrINIVars)
			Else
				' Cleared so a list from an earlier INI read does not carry over.
				arrINIVars = Nothing
				arrAllVars = arrSysVars
			End If
		Else
			arrAllVars = arrSysVars
		End If


		' If an array of Variables are Being sent in for conversion, use that array instead
		If IsArray(ContainerVars) Then
			'Allow to Overlap to other Array once Again (when Having arrAllVars - Private) !
			arrAllVars = Union1DArrays(arrAllVars, ContainerVars)
			'Return Result
			SupportedVariables = ConvertToStringArray(arrAllVars)
		Else
			SupportedVariables = ConvertToStringArray(arrAllVars)
		End If
	End Function


	Private Function IsSQLStringAWrappedDate(ByVal SQLString As String) As Boolean
		' Any runtime error returns False.
		On Error GoTo ErrHandler

		Dim blnResult As Boolean
		Dim blnIsDateValue As Boolean
		Dim blnIsADODate As Boolean
		Dim blnIsADOTimeStamp As Boolean

		Dim strDateString As String

		'Returns True if The SQLString Contains a Wrapped Date
		'Returns False if Not
		'This Can Be in one of the 3 common ADO formats:

		'(1) ("DATE_VALUE = '" & MakeSQLSafe(strDate) & "'")
		'     This is the Access-Access Format: eg.  01 Mar 2000

		'(2) ("DATE_VALUE = {d '" & MakeSQLSafe(strDate) & "'}")
		'     This is the SQLSERVER-SQLSERVER Format: eg.  4/4/2001

		'(3) ("DATE_VALUE = {ts '" & MakeSQLSafe(strDate) & "'}")
		'     This is the SQLSERVER-SQLSERVER Format: eg.  4/4/2001


		'In case (1), the String will be Length >2 and be Wrapped with ' (gcQuote)
		'In case (2), Length >6 and be Wrapped with {D ' !!!Experimental (could be faulty)!!!
		'In case (3), Length >7 and be Wrapped with {TS ' !!!Experimental (could be faulty)!!!

		If Len(SQLString) > 2 Then
			If Mid(SQLString, 1, 1) = "'" And Mid(SQLString, Len(SQLString), 1) = "'" Then
				blnIsADODate = True
				strDateString = Mid(SQLString, 2, Len(SQLString) - 2)
				blnIsDateValue = IsDate(strDateString)
			End If
		End If

		If Not blnIsADODate And Len(SQLString) > 6 Then
			' Inner text drops the 4-char "{d '" and the 2-char "'}": "{d '4/4/2001'}" (14 chars)
			' gives "4/4/2001" (8 chars). The flag set here also skips the {ts check.
			If Mid(SQLString, 1, 4) = "{d '" And Mid(SQLString, Len(SQLString) - 1, 2) = "'}" Then
				blnIsADOTimeStamp = True
				strDateString = Mid(SQLString, 5, Len(SQLString) - 6)
				blnIsDateValue = IsDate(strDateString)
			End If
		End If

		If Not blnIsADODate And Not blnIsADOTimeStamp And Len(SQLString) > 7 Then
			' Drops 5 + 2 = 7 wrapper chars, so "{ts '...'}" yields only the text between the
			' quotes.
			If Mid(SQLString, 1, 5) = "{ts '" And Mid(SQLString, Len(SQLString) - 1, 2) = "'}" Then
				blnIsADOTimeStamp = True
				strDateString = Mid(SQLString, 6, Len(SQLString) - 7)
				blnIsDateValue = IsDate(strDateString)
			End If
		End If

		'It is VERY important that, although blnIsADODate might have a Captive strDatestring
		'that is not a DATE, this extension will not think the SQLSTRING contains a Date-value

		'Condition: blnIsDateValue
		IsSQLStringAWrappedDate = blnIsDateValue
		Exit Function

ErrHandler:
		'Default: blnIsDateValue = FALSE
	End Function


	''' <summary>
	''' Replaces every supported variable found in Code by its value. TType comes back 1 when Code
	''' is a built-in variable, 2 when it is one added by the INI file or ContainerVars, else 0.
	''' ForSQL doubles single quotes, except in a value that is itself a wrapped date.
	''' </summary>
	Private Function GetValue(ByVal Code As String, ByRef TType As Integer, ByVal ForSQL As Boolean) As String
		Dim strVar As String
		Dim strVal As String
		Dim blnBuiltIn As Boolean

		TType = 0
		GetValue = Code
		For Each strVar In SupportedVariables()
			If InStr(1, GetValue, strVar, CompareMethod.Text) > 0 Then
				blnBuiltIn = Array.IndexOf(CType(arrSysVars, String()), UCase(strVar)) >= 0
				If StrComp(Code, strVar, CompareMethod.Text) = 0 Then TType = IIf(blnBuiltIn, 1, 2)
				strVal = VariableValue(UCase(strVar))
				If ForSQL And Not IsSQLStringAWrappedDate(strVal) Then strVal = Replace(strVal, "'", "''")
				GetValue = Replace(GetValue, strVar, strVal, , , CompareMethod.Text)
			End If
		Next
	End Function

	''' <summary>
	''' The value of one variable. Those not worked out here (the INI file's own and the
	''' connection and worksheet ones) are read from the INI file's [GlobalSysVars] section, once.
	''' </summary>
	Private Function VariableValue(ByVal VarName As String) As String
		Dim dtNow As Date = Now
		Select Case VarName
			Case "@DATE@" : Return Format(dtNow, PREFERRED_DATE_FORMAT)
			Case "@YEAR@" : Return CStr(Year(dtNow))
			Case "@MONTH@" : Return CStr(Month(dtNow))
			Case "@DAY@" : Return CStr(DateAndTime.Day(dtNow))
			Case "@MONTHNAME@" : Return MonthName(Month(dtNow))
			Case "@WEEKDAY@" : Return CStr(Weekday(dtNow))
			Case "@DAYNAME@" : Return WeekdayName(Weekday(dtNow))
			Case "@MONTHSTART@" : Return Format(DateSerial(Year(dtNow), Month(dtNow), 1), PREFERRED_DATE_FORMAT)
			Case "@MONTHEND@" : Return Format(DateSerial(Year(dtNow), Month(dtNow) + 1, 0), PREFERRED_DATE_FORMAT)
			Case "@PRIORYEAR@" : Return CStr(Year(dtNow) - 1)
			Case "@NEXTYEAR@" : Return CStr(Year(dtNow) + 1)
			Case "@TIME@" : Return Format(dtNow, "HH:mm:ss")
			Case "@QUARTER@" : Return CStr(DatePart(DateInterval.Quarter, dtNow))
			Case "@SYSTEMUSER@" : Return Environment.UserName
			Case "@WORKSTATION@" : Return GetWorkstationName()
			Case "@LOGINNAME@" : Return gstrLoggedInUser
			Case "@APPPATH@" : Return AppDomain.CurrentDomain.BaseDirectory
			Case "@APPEXE@" : Return IO.Path.GetFileName(Environment.GetCommandLineArgs()(0))
			Case "@APPVERSION@" : Return AppVersion()
			Case "@DLLPATH@" : Return IO.Path.GetDirectoryName(GetType(CSystemVariable).Assembly.Location)
			Case "@RANDOM_GUID@" : Return GetGUID()
			Case "@RANDOM_INTEGER@" : Return CStr(New Random().Next())
		End Select
		If VarName Like "@PRIORYEAR#@" Then Return CStr(Year(dtNow) - CInt(Mid(VarName, 11, 1)))
		If VarName Like "@NEXTYEAR#@" Then Return CStr(Year(dtNow) + CInt(Mid(VarName, 10, 1)))
		If mobjCachedVars(VarName) Is Nothing Then mobjCachedVars(VarName) = MapNull(GetINIString("GlobalSysVars", VarName, SysVarINIFile), "")
		Return mobjCachedVars(VarName)
	End Function

	''' <summary>
	''' Holds the value of a variable the caller works out (session, connection and worksheet
	''' ones); VariableValue gives it back in place of the INI file's.
	''' </summary>
	Public Sub CacheSysVar(ByVal VarName As String, ByVal Value As Object)
		mobjCachedVars(UCase(VarName)) = CStr(MapNull(Value, ""))
	End Sub

	Public Function value(ByVal Code As String, Optional ByRef TType As Integer = 0) As String
		Return GetValue(Code, TType, False)
	End Function

	Public Function ValueForSQL(ByVal Code As String, Optional ByRef TType As Integer = 0) As String
		Return GetValue(Code, TType, True)
	End Function


	Public ReadOnly Property List(Optional ByVal ReturnString As Boolean = False) As [Object]
		Get
			Dim strOut As String = ""
			Dim arrList() As String
			Dim lngIdx As Integer
			Dim arrValues As [Object]
			Dim lngDummy As Integer

			arrList = SupportedVariables()
			' Rows are 0 Id, 1 name, 2 value, 3 type code, 4 type label; columns run over the
			' variables. UserSelect reads row 2 by column.
			arrValues = New [Object](4, UBound(arrList)) {}

			For lngIdx = LBound(arrList) To UBound(arrList)
				arrValues(0, lngIdx) = lngIdx
				arrValues(1, lngIdx) = arrList(lngIdx)
				' TType comes back by reference as the type code stored in row 3.
				arrValues(2, lngIdx) = value(arrList(lngIdx), lngDummy)
				arrValues(3, lngIdx) = lngDummy
				' Switch gives Nothing for any type code other than 1 or 2.
				arrValues(4, lngIdx) = Switch(lngDummy = 1, "Standard", lngDummy = 2, "Custom")
				strOut = strOut & arrValues(4, lngIdx) & " : "
				' Each line reads like "Standard : @^DATE@ : @DATE@". The "@^" keeps the first
				' name from reading as a placeholder when the whole text passes through value(),
				' and Replace below turns it back into "@".
				strOut = strOut & "@^" & Mid(arrList(lngIdx), 2) & " : " & arrList(lngIdx) & vbCrLf
			Next
			strOut = value(strOut)
			strOut = Replace(strOut, "@^", "@")

			If ReturnString Then
				List = strOut
			Else
				List = arrValues
			End If
		End Get
	End Property

	Public Function UserSelect() As String
		Dim arrList As Object
		Dim iBrowse As IBrowsable
		Dim arrOut As Object

		arrList = List()
		iBrowse = ArrayToIBrowsable(arrList, New Object() {"Id", "Name", "Current Value"})
		arrOut = UserSelectMultiple(iBrowse,
		  True,
		  enumSelectMode.eSelectUpdateParent,
		  "Select System Variable", New Object() {"Current Value"})

		If IsArray(arrOut) Then
			' Only the first selection is used. Its Id equals its column, so it indexes row 2
			' directly. With no selection the function returns Nothing.
			arrOut = arrList(2, arrOut(LBound(arrOut)))
			UserSelect = arrOut
		End If

	End Function

	Private Sub Class_Initialize_Renamed()
		If mobjCachedVars Is Nothing Then
			mobjCachedVars = New CSession
			' Set to Nothing so a code that is not cached comes back as Nothing rather than a
			' default value.
			mobjCachedVars.DefaultReturnValue = Nothing
		End If
	End Sub

	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class

Module UpgradeSupport
    Friend PLLIBICast_definst As New PLLIB.ICast

End Module
