' Builds the SQL text of a stored-procedure report from its container's source expression, with
' the container's system variables filled in. GetSQLStoredProc reads the report's expression rows
' and the container's system-variable names and types. It then takes the container source, wraps
' date-typed variables in the date delimiter through PrepareForDateTypePassThroughVars, and
' substitutes the variables. Delimiting has to happen before substitution so that the substituted
' values land inside the delimiters.
Imports BICore.BIConstants.eActionTypes
Imports BICore.BIConstants.eOperator
Imports BICore.BIConstants.eSumPerspective
Imports BICore.BIConstants.eSysVarTypes
Imports BICore.BIConstants.eTISummaryLine
Imports BICore.WindowFunctionHelper
Imports PLLIB
#If TARGET_DB = "ACCESS" Then
Imports BICore.WindowFunctionHelper.enumAnalyticFunctions
Imports BICore.WindowFunctionHelper.enumColProperty
#End If

Partial Friend Class CXLentReport
	Implements IBrowsable, IEditable, IDeletable, IDescribable, IDisplay, ICopy, IParseable,
				ICustomMethods, ISignalUI, IMoveable, IPermissionCheck, _IExposeMandatoryFields

	''' <summary>
	''' Strips any existing delimiter, single quote or hash from around each date-typed variable,
	''' then wraps every occurrence in DateDelimiter, so a variable is never delimited twice. With
	''' DateDelimiter "#", 'X' becomes X and then #X#.
	''' </summary>
	Private Function PrepareForDateTypePassThroughVars(ByVal strSQL As String, ByVal vntContainerSysVars As Object, ByVal vntContainerSysVarTypes As Object, ByVal DateDelimiter As String) As String
		
		If IsArray(vntContainerSysVarTypes) Then
			Dim idx As Integer
			For idx = LBound(vntContainerSysVarTypes, 1) To UBound(vntContainerSysVarTypes, 1)
				' A null type maps to -1 before it is checked against the date types.
				If IsIn(TreatAsDates(), MapNull(vntContainerSysVarTypes(idx), -1)) Then
					strSQL = Replace(strSQL, Trim(DateDelimiter & vntContainerSysVars(idx) & DateDelimiter), vntContainerSysVars(idx))
					strSQL = Replace(strSQL, Trim("'" & vntContainerSysVars(idx) & "'"), vntContainerSysVars(idx))
					strSQL = Replace(strSQL, Trim("#" & vntContainerSysVars(idx) & "#"), vntContainerSysVars(idx))
					' This runs after the three strips, so every bare occurrence, including ones
					' that were already bare, gets exactly one pair of delimiters.
					strSQL = Replace(strSQL, vntContainerSysVars(idx), Trim(DateDelimiter & vntContainerSysVars(idx) & DateDelimiter))
				End If
			Next
		End If
		
		Return strSQL
		
	End Function
	
	Public Function GetSQLStoredProc(Optional LimitRows As Integer = - 1,
									Optional DateFormat As String = "",
									 Optional DateDelimiter As String = "",
									 Optional ThisClauseOnly As String = "SQL",
									 Optional SubstituteParams As Boolean = False,
									 Optional ParamVals As Object = Nothing,
									 Optional MatchParamIdentifiers As Boolean = True,
									 Optional SubSysVars As Boolean = True) As String
		
		
		Dim SQLstr As String
		
		Dim aContainer As IBrowsable
		Dim rsRpt As ADODB.Recordset
		Dim vntSysVars, vntSysVarTypes As Object
		
		aContainer = Me.MyContainer
		' The expression rows are scanned only when ParamVals is an array.
		rsRpt = CType(modMetaData.GetReportExpressionData(Me.ID, Nothing, True), ADODB.Recordset)
		
		If SubSysVars Then
			vntSysVars = modMetaData.GetContainerSysVarList(Me.MyContainer.ID, False)
			vntSysVarTypes = modMetaData.GetContainerSysVarList(Me.MyContainer.ID, True)
		End If
		
		Dim i As Integer
		If IsArray(ParamVals) Then
			' i is incremented before use, so the first parameter row reads column LBound of
			' ParamVals' second dimension.
			i = LBound(ParamVals, 2)
			Do While Not rsRpt.EOF
				If rsRpt.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eParameter Or rsRpt.Fields("report_entity_type_id").Value = modMetaData.enumRptEntityGroups.eAggParameter Then
					i = i + 1
					
					If MapNull(rsRpt.Fields("is_raw_field").Value, 0) = eExpressionTypes.ePassThroughParam Then
						SubstituteSysVars(CStr(GetSQLExpression(rsRpt)), False, False, False, vntSysVars, ParamVals(2, i - 1), False)
					End If
					
				End If
				rsRpt.MoveNext()
			Loop 
		End If
		
		' The returned SQL comes entirely from the container's source expression.
		SQLstr = SQLstr & XCast.CastXContainer(aContainer).SourceExpr(- 1)
		
		
		If SubSysVars Then
			If IsArray(vntSysVarTypes) Then
				SQLstr = PrepareForDateTypePassThroughVars(SQLstr, vntSysVars, vntSysVarTypes, DateDelimiter)
			End If
			
			' Substitution runs after the date wrapping so the values inherit the delimiters.
			SQLstr = CStr(SubstituteSysVars(SQLstr, False, False, False, vntSysVars, Nothing, False))
		End If

		getsqlstoredproc = SQLstr
		
	End Function
End Class
