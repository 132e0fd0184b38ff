' Holds a named set of report rows (text, data and calculation rows), stores it as a custom XML
' part inside a workbook object, and checks how its rows are referenced. LoadFromWorkbook finds
' the part by the key BASE_ID|name, deserialises it into a temporary RowSet and rebuilds typed
' rows from the flat XMLRows array. SaveToWorkbook does the reverse: it flattens the typed rows
' into XMLRows, serialises the whole object and replaces the old part. Report-usage checks reach
' layouts only through the workbook kept by LoadFromWorkbook, while calculation checks build a
' RowSetCalcParser over the set's data and calc rows.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text.RegularExpressions

<XmlRoot("rowset")> Public Class RowSet

#Region "Members"

	Private mstrID As String
	Private mlstRows As New List(Of RowSetRowBase)
	Private mobjWB As Object = Nothing
	Public Const BASE_ID As String = "af2b0670-a247-492b-81fd-5dd8a4fd736f"
	Private _Name As String
	Private _XMLRows() As RowSetXMLRow

#End Region

	<XmlAttribute("id")> Public Property ID() As String
		Get
			' With no ID set or loaded, a set named "Costs" gets BASE_ID & "|Costs", which is the
			' key LoadFromWorkbook builds from a name. The value is then kept in the field, so a
			' later Name change does not alter it.
			If String.IsNullOrEmpty(mstrID) Then mstrID = BASE_ID & "|" & Me.Name
			Return mstrID
		End Get
		Set(ByVal value As String)
			mstrID = value
		End Set
	End Property
	<XmlAttribute("name")> Public Property Name() As String
		Get
			Return _Name
		End Get
		Set(ByVal value As String)
			_Name = value
		End Set
	End Property
	Public ReadOnly Property Rows() As RowSetRowBase()
		Get
			' A new array is returned on each call, so changing it leaves the set untouched; rows
			' change only through AddRow, DeleteRow and loading.
			Return mlstRows.ToArray()
		End Get
	End Property
	''' <summary>
	''' This is the flat serialised copy of the rows. SaveToWorkbook refreshes it and LoadFromString
	''' reads it, so between those calls it can differ from Rows.
	''' </summary>
	<XmlArray("rows")> <XmlArrayItem("row")> Public Property XMLRows As RowSetXMLRow()
		Get
			Return _XMLRows
		End Get
		Set
			_XMLRows = value
		End Set
	End Property

	Public Sub AddRow(ByVal row As RowSetRowBase)
		mlstRows.Add(row)
	End Sub

#Region "+ Check row usage in reports"

	Public Function IsRowUsedInAnyReport(ByVal row As RowSetRowBase) As Boolean
		Return GetReportLayoutsUsingRow(row).Count > 0
	End Function

	''' <summary>
	''' Returns the layouts that RowSetManager lists for this set's Name and that also contain a
	''' normal custom group order item whose ID equals row.ID. When no workbook is held, the list is
	''' empty.
	''' </summary>
	Public Function GetReportLayoutsUsingRow(ByVal row As RowSetRowBase) As List(Of String)
		Dim lstLayouts As New List(Of String)
		If mobjWB IsNot Nothing Then
			Dim objReports As New ReportManager(mobjWB)
			Dim objRowSets As New RowSetManager(mobjWB)
			Dim lstLayoutsUsingRowSet As List(Of String) = objRowSets.GetReportLayoutsUsingRowSet(Me.Name)
			For Each strReportName In lstLayoutsUsingRowSet

				Dim objReportLayout As ReportDefinition = objReports.GetExistingReport(strReportName)
				Dim blnUsedInReport As Boolean = False
				If objReportLayout.CustomGroupOrderItems IsNot Nothing AndAlso objReportLayout.CustomGroupOrderItems.Length > 0 Then
					For Each aGroupOrderItem In objReportLayout.CustomGroupOrderItems
						If (aGroupOrderItem.Type <> ReportGroupOrderItem.ReportGroupType.spacer AndAlso _
						aGroupOrderItem.Type = ReportGroupOrderItem.ReportGroupType.normal) AndAlso _
						(row.ID = aGroupOrderItem.ID) Then
							blnUsedInReport = True
							Exit For
						End If
					Next
				End If

				If blnUsedInReport Then lstLayouts.Add(strReportName)
			Next
		End If

		Return lstLayouts
	End Function

#End Region
	''' <summary>
	''' Returns True when any calc row's calculation references a row with the same RowCode as row.
	''' Text rows are never given to the parser as allowed rows, so their codes are never found as
	''' references.
	''' </summary>
	Private Function IsRowUsedInAnyCalc(ByVal row As RowSetRowBase) As Boolean
		Dim blnIsUsed As Boolean = False

		Dim lstRows As New List(Of RowSetRowBase)
		For Each aRow As RowSetRowBase In mlstRows
			If TypeOf aRow Is RowSetDataRow Then lstRows.Add(aRow)
			If TypeOf aRow Is RowSetCalcRow Then lstRows.Add(aRow)
		Next

		Dim objCalcParser As New RowSetCalcParser(lstRows)
		For Each aRow As RowSetRowBase In mlstRows
			If TypeOf aRow Is RowSetCalcRow Then
				Dim objCalcRow As RowSetCalcRow = CType(aRow, RowSetCalcRow)
				Dim dctRowsInCalc As List(Of RowSetRowBase) = objCalcParser.DistinctRowsInCalc(objCalcRow.Calculation)
				For Each aCalcRow In dctRowsInCalc
					If aCalcRow.RowCode = row.RowCode Then
						blnIsUsed = True
						Exit For
					End If
				Next
				If blnIsUsed Then Exit For
			End If
		Next

		Return blnIsUsed
	End Function

	''' <summary>
	''' Checks calculation against the row codes of the set's current data and calc rows only, so a
	''' reference to a text row is not an allowed operand.
	''' </summary>
	Public Function ParseCalculation(ByVal calculation As String) As ExpressionParser.ParseResult
		Dim lstRows As New List(Of RowSetRowBase)
		For Each aRow As RowSetRowBase In mlstRows
			If TypeOf aRow Is RowSetDataRow Then lstRows.Add(aRow)
			If TypeOf aRow Is RowSetCalcRow Then lstRows.Add(aRow)
		Next

		Dim objCalcParser As New RowSetCalcParser(lstRows)
		Return objCalcParser.Parse(calculation)
	End Function

	''' <summary>
	''' The row is found by ID, and an exception is thrown if it is not in the set. A data or calc
	''' row used in a calculation is not removed; text rows are not checked.
	''' </summary>
	Public Sub DeleteRow(ByVal rowToDelete As RowSetRowBase)
		Dim objExistingRowInSet As RowSetRowBase = Nothing
		For Each aRow As RowSetRowBase In mlstRows
			If aRow.ID = rowToDelete.ID Then
				objExistingRowInSet = aRow
				Exit For
			End If
		Next
		If objExistingRowInSet Is Nothing Then
			Throw New Exception(LangResource.GetResValue("DALBENO_ROWSET_DELETEROW_ROW_NOT_FOUND", "Row to delete not found"))
		Else
			'See if the row is used in a calc in the row set
			If (TypeOf rowToDelete Is RowSetCalcRow OrElse TypeOf rowToDelete Is RowSetDataRow) AndAlso Me.IsRowUsedInAnyCalc(rowToDelete) Then
				Throw New Exception(LangResource.GetResValue("DALBENO_ROWSET_DELETECALCROW_CANT_REMOVE_CALCROW_USEDIN_OTHER_CALC", "Can't remove this row as it is used in a calculation"))
			Else
				' The instance held in the list is removed, not the argument, so a separate object
				' carrying the same ID still deletes the stored row.
				mlstRows.Remove(objExistingRowInSet)
			End If
		End If
	End Sub

#Region "+ Shared members"

	Public Sub LoadFromWorkbook(ByVal workbook As Object, ByVal rowSetName As String)
		Dim objCustomXMLPart As Object = GetCustomXMLPartForSerialisedXLBIObject(workbook, BASE_ID & "|" & rowSetName)
		' If no part matches, the current contents stay as they are, but the workbook is still
		' stored for later report-usage checks.
		If objCustomXMLPart IsNot Nothing Then Me.LoadFromString(objCustomXMLPart.XML)
		mobjWB = workbook
	End Sub

	Private Sub LoadFromString(ByVal xmlString As String)
		Dim objSerialiser As New XmlSerializer(GetType(RowSet))
		Dim strmReader As New StringReader(xmlString)
		Dim objRowSet As RowSet = CType(objSerialiser.Deserialize(strmReader), RowSet)
		strmReader.Close()
		Me.ID = objRowSet.ID
		Me.Name = objRowSet.Name
		Me.XMLRows = objRowSet.XMLRows

		'---Process the rows
		If XMLRows IsNot Nothing Then
			' Rows are appended in XML order after any rows already in the list, and each keeps
			' its stored ID, RowCode and Hidden values. An unknown RowType throws part-way
			' through, and the rows added before it stay in the list.
			For Each aRow As RowSetXMLRow In XMLRows
				If aRow.RowType = RowSetXMLRow.RowSetRowTypes.text Then
					Me.AddRow(New RowSetTextRow(aRow.Text) With {.ID = aRow.ID, .RowCode = aRow.RowCode, .Hidden = aRow.Hidden})
				ElseIf aRow.RowType = RowSetXMLRow.RowSetRowTypes.data Then
					Me.AddRow(New RowSetDataRow(aRow.Text, aRow.DataLink, aRow.DataLinkType, aRow.DataLinkTypeName) With {.ID = aRow.ID, .RowCode = aRow.RowCode, .Hidden = aRow.Hidden, .SwitchSign = aRow.SwitchSign})
				ElseIf aRow.RowType = RowSetXMLRow.RowSetRowTypes.calc Then
					' The constructor assigns Calculation before any handler can subscribe to
					' BeforeSettingCalc_Parse, so stored calculations are restored without being
					' parsed.
					Me.AddRow(New RowSetCalcRow(aRow.Text, aRow.Calculation) With {.ID = aRow.ID, .RowCode = aRow.RowCode, .Hidden = aRow.Hidden, .CustomDefaultNumberFormat = aRow.CustomDefaultNumberFormat})
				Else
					Throw New Exception("Unhandled row type")
				End If
			Next
		End If

	End Sub

	Private Sub PreSaveAssertions()
	End Sub

	Public Sub SaveToWorkbook(ByVal workbook As Object)
		'Check for dodgy data
		Me.PreSaveAssertions()

		'Sets up the Xml rows based on the serialised rows collection
		Dim lstRows As New List(Of RowSetXMLRow)
		' Every row is converted before the workbook is touched, so an unhandled row type throws
		' while the existing part is still in place.
		For Each aRow As RowSetRowBase In mlstRows
			Dim objRowSetXMLRow As New RowSetXMLRow
			objRowSetXMLRow.ID = aRow.ID
			objRowSetXMLRow.RowCode = aRow.RowCode
			objRowSetXMLRow.Hidden = aRow.Hidden

			If TypeOf aRow Is RowSetTextRow Then
				objRowSetXMLRow.RowType = RowSetXMLRow.RowSetRowTypes.text
				objRowSetXMLRow.Text = CType(aRow, RowSetTextRow).Text
			ElseIf TypeOf aRow Is RowSetDataRow Then
				objRowSetXMLRow.RowType = RowSetXMLRow.RowSetRowTypes.data
				objRowSetXMLRow.Text = CType(aRow, RowSetDataRow).Text
				objRowSetXMLRow.DataLinkType = CType(aRow, RowSetDataRow).DataLinkType
				objRowSetXMLRow.DataLinkTypeName = CType(aRow, RowSetDataRow).DataLinkTypeName
				objRowSetXMLRow.DataLink = CType(aRow, RowSetDataRow).DataLink
				objRowSetXMLRow.SwitchSign = CType(aRow, RowSetDataRow).SwitchSign
			ElseIf TypeOf aRow Is RowSetCalcRow Then
				objRowSetXMLRow.RowType = RowSetXMLRow.RowSetRowTypes.calc
				objRowSetXMLRow.Text = CType(aRow, RowSetCalcRow).Text
				objRowSetXMLRow.Calculation = CType(aRow, RowSetCalcRow).Calculation
				objRowSetXMLRow.CustomDefaultNumberFormat = CType(aRow, RowSetCalcRow).CustomDefaultNumberFormat
			Else
				Throw New Exception("Unhandled row type")
			End If

			lstRows.Add(objRowSetXMLRow)
		Next
		XMLRows = lstRows.ToArray

		'------------------------
		Dim objSerialiser As New XmlSerializer(GetType(RowSet))
		Dim objStrmWriter As New StringWriter
		Dim objCustomXMLPart As Object = GetCustomXMLPartForSerialisedXLBIObject(workbook, ID)

		' Serialising happens before the old part is deleted, so a serialisation failure leaves
		' the previously saved copy in the workbook.
		objSerialiser.Serialize(objStrmWriter, Me)

		If objCustomXMLPart IsNot Nothing Then objCustomXMLPart.Delete()
		workbook.CustomXMLParts.Add(objStrmWriter.ToString)
		objStrmWriter.Close()
	End Sub

	Public Function GetCalculationElements(ByVal calculation As String) As List(Of Object)
		Dim lstResults As New List(Of Object)

		'The calcuation elements will be a list of either strings or RowSetRowBase objects
		'Strings will consist of all the non-group-link elements - for example +, -, *, / etc
		'otherwise a group link will be a reference to a row object. 
		Dim strCalc As String = calculation
		Dim i As Long = 0
		Dim lstValidOperators As String() = {"+", "-", "/", "*", "(", ")"}
		Dim strCurrOperand As String = ""
		strCalc = Replace(strCalc, " ", "") 'Remove all spaces to make it easier to parse

		'Parse string for plain non-group-link elements. 
		For i = 0 To strCalc.Length - 1
			Dim strCurrChar As String = strCalc.Chars(i)

			If Array.IndexOf(lstValidOperators, strCurrChar) >= 0 Then
				If strCurrOperand <> "" Then lstResults.Add(strCurrOperand)
				lstResults.Add(strCurrChar)
				strCurrOperand = ""
			Else
				strCurrOperand = strCurrOperand & strCurrChar
				' No operator follows the final operand, so without this step the trailing "@B@"
				' in "@A@+@B@" would be lost.
				If i = strCalc.Length - 1 Then lstResults.Add(strCurrOperand)
			End If
		Next

		'Run through the results looking for links
		For i = 0 To lstResults.Count - 1
			Dim strCurrElement As String = lstResults(i)
			' Operators and numbers are skipped here, and a minus sign is always its own token, so
			' "-5" stays as "-" and "5".
			If Array.IndexOf(lstValidOperators, strCurrElement) < 0 AndAlso IsNumeric(strCurrElement) = False Then
				For Each aRowSetRow In Me.Rows
					If Not String.IsNullOrEmpty(aRowSetRow.RowCode) AndAlso "@" & aRowSetRow.RowCode.ToUpper & "@" = strCurrElement.ToUpper Then
						lstResults(i) = aRowSetRow
						Exit For
					End If
				Next
			End If
		Next

		Return lstResults
	End Function

#End Region

End Class
