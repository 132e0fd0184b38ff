' Turns filter pieces into SQL text for one data entity. Property references are looked up in the
' entity's FieldPropertyMappings to get column names, ArrayLists become parenthesized value lists
' for IN, and single values go through CData.SQLFormatVal by runtime type. Date, null and operator
' syntax are overridable so that a dialect subclass can change them.
Imports System.Collections
Friend Class CDataEntitySQLBuildProviderBase
	Private mobjDataEntity As CDataEntity

	Public Sub New(ByVal dataEntityObj As CDataEntity)
		mobjDataEntity = dataEntityObj
	End Sub

	Public Overridable Function ParseIsNull(ByVal fieldName As String) As String
		Return fieldName & " is null "
	End Function

	Public Overridable Function ParseIsNotNull(ByVal fieldName As String) As String
		Return fieldName & " is not null "
	End Function

	Public Overridable Function ParseExprOperator(ByVal op As CDEExprOperator) As String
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
			Case CDEExprOperator.Types.otIsNull
				Return "is null"
			Case Else
				Return ""
		End Select
	End Function

	Public Overridable Function ParseExprValue(ByVal exprVal As Object) As String
		Dim strOut As String
		If TypeOf exprVal Is CDataEntityProperty Then

			Dim bFound As Boolean = False
			' The comparison ignores case, and the first matching mapping wins.
			For Each fieldProp As CFieldPropertyMap In mobjDataEntity.FieldPropertyMappings
				If fieldProp.PropertyName.ToUpper = CType(exprVal, CDataEntityProperty).Value.ToUpper Then
					strOut = fieldProp.FieldName
					bFound = True
					Exit For
				End If
			Next
			' "ID" falls back to IDField only when no mapping named ID exists.
			If Not bFound And CType(exprVal, CDataEntityProperty).Value.ToUpper = "ID" Then
				strOut = mobjDataEntity.IDField
			ElseIf Not bFound Then
				Throw New System.Exception("Invalid property name " & CType(exprVal, CDataEntityProperty).Value & " on " & mobjDataEntity.ToString)
			End If

		ElseIf TypeOf exprVal Is ArrayList Then

			' The list {1, "a"} gives "(1, 'a')". An empty list gives "".
			strOut = ""
			For Each item As Object In CType(exprVal, ArrayList)
				If strOut = "" Then
					strOut = "("
				Else
					strOut = strOut & ", "
				End If

				strOut = strOut & ParseSingleValue(item)
			Next
			If strOut <> "" Then
				strOut = strOut & ")"
			End If

		Else
			strOut = ParseSingleValue(exprVal)
		End If

		Return strOut
	End Function

	Protected Overridable Function SQLFormatValForDate(ByVal dt As Object) As String
		' Gives a quoted 'yyyy-MM-dd HH:mm:ss' literal, which the Access provider rewrites with #.
		Return CData.SQLFormatVal(dt, CData.SQLFormatEnum.eDateTime, False)
	End Function

	Private Function ParseSingleValue(ByVal val As Object) As String
		Dim strOut As String
		' Enums are tested first and sent as their Long number. A Nothing value fails inside
		' IsEnumValue on GetType.
		If IsEnumValue(val) Then
			strOut = CData.SQLFormatVal(CLng(val), CData.SQLFormatEnum.eNumber, False)
		ElseIf TypeOf val Is Date Then
			strOut = SQLFormatValForDate(val)
		ElseIf TypeOf val Is String Then
			strOut = CData.SQLFormatVal(val, CData.SQLFormatEnum.eString, False)
		ElseIf TypeOf val Is CDataEntityProperty Then
			' This branch is reached only for properties inside an ArrayList. Unlike
			' ParseExprValue, it has no "ID" fallback.
			Dim bFound As Boolean = False
			For Each fieldProp As CFieldPropertyMap In mobjDataEntity.FieldPropertyMappings
				If fieldProp.PropertyName.ToUpper = CType(val, CDataEntityProperty).Value.ToUpper Then
					bFound = True
					strOut = fieldProp.FieldName
					Exit For
				End If
			Next
			If Not bFound Then
				Throw New System.Exception("Invalid property name " & CType(val, CDataEntityProperty).Value & " on " & mobjDataEntity.ToString)
			End If
		Else
			' Other values such as integers go out unquoted, with CStr's text kept as is because
			' the flag is False.
			strOut = CData.SQLFormatVal(val, CData.SQLFormatEnum.eNumber, False)
		End If
		Return strOut
	End Function
End Class
