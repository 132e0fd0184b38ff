''' <summary>
''' Represents a collection of <see cref="RawColumn"/> objects 
''' </summary>
''' <remarks>Specified as <see cref="p:System.Xml.Serialization.XmlRootAttribute"/> to allow serialisation</remarks>
<Xml.Serialization.XmlRootAttribute("columnset")>
Public Class ColumnSet

	Dim mobjWB As Object
	Dim mstrDataSheetName As String
	Dim mxDocColSet As System.Xml.Linq.XDocument
	Dim mstrColSetXMLFile As String	
	Dim mstrWBPath As String
	Dim mblnLoadedFromWB As Boolean
	Dim mlstDataColumns As New List(Of StaticColumn)
	Dim mlstIdentifierColumns As New List(Of StaticColumn)
	Dim mlstCalcColumns As New List(Of CalcColumn)
	Dim mlstVariables As New List(Of ReportVariable)
	Dim mlstVirtualRows As New List(Of VirtualRow)
	Dim mlstModifyCells As New List(Of ModifyCell)
	Dim mblnReportDesignMode As Boolean

	''' <summary>
	''' The unique ID assigned to column sets
	''' </summary>
	Protected friend Const COLUMNSET_IDENTIFIER As String = "d9b7ee71-5a9e-4366-910e-bfe17d136f0c"

	''' <summary>
	''' Default constructor
	''' </summary>
	''' <remarks>Default constructor which also sets the source sheet name as "Sheet1" 
	''' - this constructor should not be used as you can simply use a string to specify a source sheet into other methods
	''' </remarks>
	Public Sub New()
		' XmlSerializer needs a public parameterless constructor. Deserialised instances are built
		' through it with no workbook, so design display names are not evaluated for them.
		SourceSheet = "Sheet1"
	End Sub

	''' <summary>
	''' Constructor employs a list of persistent ColumnSet objects (in-memory or on disk) - if a ColumnSet identifier exists then the ColumnSet
	''' will be deserialised, otherwise a new, empty ColumnSet object will be created and the object's properties (<see cref="ColumnSet.SourceSheet"/>
	''' and <see cref="ColumnSet.DataColumns"/> completed before subsequently persisted using <see cref="ColumnSet.Save()"/> or <see cref="ColumnSet.SaveToFile()"/>
	''' </summary>
	''' <param name="theBook">Excel workbook</param>
	''' <param name="dataSheetName">Specified a worksheet in the Excel workbook that includes static data columns</param>
	Public Sub New(theBook As Object, dataSheetName As String)

		Dim dataColumns As New List(Of String)
		Dim bColSetExists As Boolean = False

		' Removing Name from FullName leaves the folder with its trailing separator, so the file
		' name can be appended directly.
		mstrWBPath = Replace(theBook.FullName, theBook.Name, "")
		' Keeps the text before the first dot. "Sales.Q1.xlsm" gives "Sales_columnset.xml" in the
		' workbook's folder.
		mstrColSetXMLFile = mstrWBPath & Split(theBook.Name, ".")(0) & "_columnset.xml"

		mobjWB = theBook
		mstrDataSheetName = dataSheetName

		Me.LoadFromWorkbook(theBook)

		' The side file is read only when the workbook holds no column set part, so the workbook
		' copy takes precedence.
		If mblnLoadedFromWB = False And IO.File.Exists(mstrColSetXMLFile) Then
			Me.LoadFromFile(mstrColSetXMLFile)
		End If
		' The sheet name given here, when there is one, is the sheet the raw columns are read from.
		If Not String.IsNullOrEmpty(dataSheetName) Then mstrDataSheetName = dataSheetName


		' Runs after loading so that stored columns keep their settings. Only raw columns whose
		' Name matches no stored data column are appended.
		For Each rawCol As RawColumn In Me.RawColumns
			bColSetExists = False
			For Each dataCol As StaticColumn In Me.DataColumns
				If dataCol.Name = rawCol.Name Then
					bColSetExists = True
					Exit For
				End If
			Next

			If bColSetExists = False Then
				Dim dataCol As StaticColumn = Me.GetNewDataColumn
				dataCol.Name = rawCol.Name
				Me.AddDataColumn(dataCol)
			End If
		Next

	End Sub

	''' <summary>
	''' The unique ID identifying this ColumnSet
	''' Set by method and unable to be changed by class clients 
	''' (or any other caller).
	''' </summary>
	<Xml.Serialization.XmlAttribute("id")>
    Public Property ID As String
		Get
			' This fixed value is the key used to find the workbook's custom XML part. The setter
			' discards what deserialisation assigns, so every ColumnSet shares it.
			Return COLUMNSET_IDENTIFIER
		End Get
		Set(value As String)
			'Do nothing
		End Set
	End Property

	''' <summary>
	''' The worksheet name in the associated Excel workbook 
	''' </summary>
	<Xml.Serialization.XmlAttribute("sourcesheet")>
	Public Property SourceSheet As String
		Get
			Return mstrDataSheetName
		End Get
		Set(value As String)
			mstrDataSheetName = value
		End Set
	End Property

	''' <summary>
	''' Array of <see cref="StaticColumn"/> objects present on <see cref="SourceSheet"/>. 
	''' </summary>
	''' <remarks> Can be set by the caller as, typically, these are based on <see cref="RawColumn"/> objects.</remarks>
	<Xml.Serialization.XmlArray("datacolumns")>
	<Xml.Serialization.XmlArrayItem("column")>
	Public Property DataColumns As StaticColumn()
		Get
			' VB gives a Static local in an instance member one copy per ColumnSet, so display
			' names are evaluated once per instance. Columns added later, or ReportDesignMode
			' switched on after the first read, are not re-evaluated. The loop changes the shared
			' column objects, so the evaluated names persist on them.
			Static mblnEvaluatedDesignDisplayName As Boolean
			'Convert each design display name calc string to a concrete design display name string
			'but just do it once
			'Evaluate design display name at column level
			If mobjWB IsNot Nothing And ReportDesignMode And mblnEvaluatedDesignDisplayName = False Then
				For Each dataCol As StaticColumn In mlstDataColumns
					dataCol.DesignDisplayName = StringTemplateEvaluator.EvaluateStringTemplate(mobjWB, SourceSheet, dataCol.DesignDisplayNameCalc, CommonReportVariables.ToList)
				Next
				mblnEvaluatedDesignDisplayName = True
			End If
			' ToArray returns a new array, so adding to or removing from it does not change the
			' set. The elements are the same objects, though, so edits to them do.
			Return mlstDataColumns.ToArray
		End Get
		Set(value As StaticColumn())
			' The list is cleared before copying, so a Nothing value throws in For Each after the
			' old contents are already gone.
			mlstDataColumns.Clear()
			For Each col As StaticColumn In value
				mlstDataColumns.Add(col)
			Next
		End Set
	End Property

	''' <summary>
	''' Array of <see cref="StaticColumn"/> objects that represent IDs within the original source dataset
	''' </summary>
	<Xml.Serialization.XmlArray("identifiercolumns")>
	<Xml.Serialization.XmlArrayItem("column")>
	Public Property IdentifierColumns As StaticColumn()
		Get
			Return mlstIdentifierColumns.ToArray
		End Get
		Set(value As StaticColumn())
			mlstIdentifierColumns.Clear()
			For Each col As StaticColumn In value
				mlstIdentifierColumns.Add(col)
			Next
		End Set
	End Property

	''' <summary>
	''' Array of <see cref="CalcColumn"/> objects that are calculated from the <see cref="SourceSheet"/> or from other
	''' <see cref="StaticColumn"/> object calculations
	''' </summary>
	<Xml.Serialization.XmlArray("calccolumns")>
	<Xml.Serialization.XmlArrayItem("calccolumn")>
	Public Property CalcColumns As CalcColumn()
		Get
			Static mblnEvaluatedDesignDisplayName As Boolean
			If mobjWB IsNot Nothing And ReportDesignMode And mblnEvaluatedDesignDisplayName = False Then
				For Each calcCol As CalcColumn In mlstCalcColumns
					calcCol.DesignDisplayName = StringTemplateEvaluator.EvaluateStringTemplate(mobjWB, SourceSheet, calcCol.DesignDisplayNameCalc, CommonReportVariables.ToList)
				Next
				mblnEvaluatedDesignDisplayName = True
			End If
			Return mlstCalcColumns.ToArray
		End Get
		Set(value As CalcColumn())
			mlstCalcColumns.Clear()
			For Each calc As CalcColumn In value
				mlstCalcColumns.Add(calc)
			Next
		End Set
	End Property

	''' <summary>
	''' Collection of variables, defined in VBA, that can be referenced in string calulcations or table IDs within DefinedReport objects
	''' </summary>
	<Xml.Serialization.XmlArray("variables")>
	<Xml.Serialization.XmlArrayItem("variable")>
	Public Property CommonReportVariables As ReportVariable()
		Get
			Return mlstVariables.ToArray
		End Get
		Set(value() As ReportVariable)
			mlstVariables.Clear()
			For Each v As ReportVariable In value
				mlstVariables.Add(v)
			Next
		End Set
	End Property

	''' <summary>
	''' Collection of <see cref="VirtualRow"/> objects that allow additional column aggregates to be added to the body of a pivot table
	''' </summary>
	<Xml.Serialization.XmlArray("virtualrows")>
	<Xml.Serialization.XmlArrayItem("virtualrow")>
	Public Property VirtualRows As VirtualRow()
		Get
			Return mlstVirtualRows.ToArray
		End Get
		Set(value() As VirtualRow)
			mlstVirtualRows.Clear()
			For Each vr As VirtualRow In value
				mlstVirtualRows.Add(vr)
			Next
		End Set
	End Property

	''' <summary>
	''' Collection of <see cref="ModifyCell"/> objects that allow formulae to be applied at individual cell level or at partial row level.
	''' </summary>
	<Xml.Serialization.XmlArray("modifycells")>
	<Xml.Serialization.XmlArrayItem("modifycell")>
	Public Property ModifyCells As ModifyCell()
		Get
			Return mlstModifyCells.ToArray
		End Get
		Set(value() As ModifyCell)
			mlstModifyCells.Clear()
			For Each mc As ModifyCell In value
				mlstModifyCells.Add(mc)
			Next
		End Set
	End Property

	''' <summary>
	''' Not serialised, so it is False after every load until set.
	''' </summary>
	<Xml.Serialization.XmlIgnore>
	Public Property ReportDesignMode As Boolean
		Get
			Return mblnReportDesignMode
		End Get
		Set(value As Boolean)
			mblnReportDesignMode = value
		End Set
	End Property


	''' <summary>
	''' Used to assign a new <see cref="StaticColumn"/> object to an existing ColumnSet objecct
	''' </summary>
	''' <returns><see cref="StaticColumn"/></returns>
	Public Function GetNewDataColumn() As StaticColumn

		Return New StaticColumn

	End Function

	''' <summary>
	''' Used to assign a new <see cref="CalcColumn"/> object to an existing ColumnSet objecct
	''' </summary>
	''' <returns><see cref="CalcColumn"/></returns>
	Public Function GetNewCalcColumn() As CalcColumn

		Return New CalcColumn

	End Function

	''' <summary>
	''' Add a new <see cref="StaticColumn"/> object to existing array of static columns (<see cref="ColumnSet.DataColumns"/>
	''' </summary>
	''' <param name="dataColumn"></param>
	Public Sub AddDataColumn(dataColumn As StaticColumn)
		Me.mlstDataColumns.Add(dataColumn)
	End Sub

	''' <summary>
	''' Add a new <see cref="StaticColumn"/> object to an existing array of 'identifier' columns 
	''' (<see cref="ColumnSet.IdentifierColumns"/>)
	''' </summary>
	''' <param name="dataColumn"></param>
	Public Sub AddIdentifierColumn(dataColumn As StaticColumn)
		Me.mlstIdentifierColumns.Add(dataColumn)
	End Sub

	''' <summary>
	''' Add a new <see cref="CalcColumn"/> object to an existing array of calculated columns 
	''' (<see cref="ColumnSet.CalcColumns"/>)
	''' </summary>
	''' <param name="calculatedColumn"></param>
	''' <remarks>Add <see cref="CalcColumn.BeforeSettingCalc_Parse"/> event handler to <see cref="BeforeCalcSetListener"/> to ensure that, if the calculation
	'''	property value is parsed, this is done using the underlying objects in the <see cref="ColumnSet"/> and not what is persisted to disk
	''' </remarks>
	Public Sub AddCalculatedColumn(calculatedColumn As CalcColumn)

		Me.mlstCalcColumns.Add(calculatedColumn)
		' Columns added here and columns loaded by LoadFromString get the listener. Columns
		' assigned directly through the CalcColumns setter do not.
		AddHandler calculatedColumn.BeforeSettingCalc_Parse, AddressOf Me.BeforeCalcSetListener

	End Sub

	''' <summary>
	''' Add a <see cref="ReportVariable"/> object to the array of current variables
	''' </summary>
	''' <param name="variable">String identifiers are not that helpful in calculations as the editor is , currently, a simple text editor. Therefore, these names should be short and self-explanatory</param>
	Public Sub AddCommonReportVariable(variable As ReportVariable)

		Me.mlstVariables.Add(variable)

	End Sub

	''' <summary>
	''' Sub-routine populates  an instance of the <see cref="ColumnSet"/> correctly from an associated worksheet
	''' </summary>
	''' <param name="workbook">The Excel workbook (return by calling object </param>
	Public Sub LoadFromWorkbook(workbook As Object)

		Dim cpColSetXML As Object

		cpColSetXML = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(workbook, Me.ID)

		If cpColSetXML IsNot Nothing Then
			Me.LoadFromString(cpColSetXML.XML)
			mblnLoadedFromWB = True
		End If

		' Runs after LoadFromString. The first worksheet's name is used only when neither the stored
		' sourcesheet nor the constructor's dataSheetName gives one. Worksheets is 1-based.
		If String.IsNullOrEmpty(mstrDataSheetName) Then
			mstrDataSheetName = workbook.Worksheets(1).Name
		End If

	End Sub

	''' <summary>
	''' Function returns a Boolean that indicates whether there is an existing columnset in the given workbook
	''' </summary>
	''' <param name="workbook">The Excel workbook (return by calling object</param>
	''' <returns></returns>
	Public Shared Function ExistsInWorkbook(workbook As Object) As Boolean

		Dim cpColSetXML As Object
		Dim tempColSet As New ColumnSet

		' A temporary instance supplies the ID. It equals COLUMNSET_IDENTIFIER for every instance.
		cpColSetXML = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(workbook, tempColSet.ID)

		Return (cpColSetXML IsNot Nothing)

	End Function

	Private Sub LoadFromString(xmlString As String)

		Dim ser As New Microsoft.Xml.Serialization.GeneratedAssembly.ColumnSetSerializer
		Dim ReadFileStream As New IO.StringReader(xmlString)
		Dim ColSet As ColumnSet

		ColSet = ser.Deserialize(ReadFileStream)
		ReadFileStream.Close()

		' Has no effect because the ID setter ignores its value.
		Me.ID = ColSet.ID
		Me.SourceSheet = ColSet.SourceSheet
		' The setters copy into this instance's lists, so the deserialised instance is not kept.
		Me.DataColumns = ColSet.DataColumns
		Me.CalcColumns = ColSet.CalcColumns
		For Each calc As CalcColumn In mlstCalcColumns
			AddHandler calc.BeforeSettingCalc_Parse, AddressOf Me.BeforeCalcSetListener
		Next
		Me.IdentifierColumns = ColSet.IdentifierColumns
		Me.CommonReportVariables = ColSet.CommonReportVariables
		Me.VirtualRows = ColSet.VirtualRows
		Me.ModifyCells = ColSet.ModifyCells

	End Sub

	''' <summary>
	''' Sub-routine populates an instance of a <see cref="ColumnSet"/> object from a named XML file
	''' </summary>
	''' <param name="fileName">The file on disk (typical filename would be "workbookname_columnset.xml"</param>
	''' <remarks>This method maintains compatibility with previous versions (of the Book Loading Assembly) and allows us to 
	''' persist a ColumnSet object (XML file) and allocate it to the CustomXMLParts collection in the workbook. This method assumes that
	'''  we are not using the 'ReportDesignMode" feature (see earlier versions) which is deprecated (now</remarks>
	Public Sub LoadFromFile(fileName As String)

		' Renames the attribute case-sensitively in every occurrence, so an older
		' designdisplayname="X" loads into DesignDisplayNameCalc. Text already reading
		' designdisplaynamecalc= does not match and is left alone. Only the side file gets this
		' rewrite; the workbook part does not.
		Me.LoadFromString(Replace(IO.File.ReadAllText(fileName), "designdisplayname=", "designdisplaynamecalc=", 1, Compare:=vbBinaryCompare))

	End Sub

	''' <summary>
	''' Function returns true if the given column was used in any calculation elsewhere
	''' </summary>
	''' <param name="column">The column we are checking against any calculation throughout the report</param>
	''' <returns>Boolean</returns>
	''' <remarks>We need to check calculations based either on the column alias, ID or the column name itself, depending on what we are trying to do</remarks>
	Private Function IsColumnUsedInAnyCalc(column As ColumnBase, columnPropertyUsedInCalc As ColumnCalculationParser.ColumnPropertyUsedInCalc) As Boolean

		Dim blnColumnUsedInCalc As Boolean = False
		Dim allColumns As New List(Of ColumnBase)

		'Get list of all static data columns
		For Each c As StaticColumn In mlstDataColumns
			allColumns.Add(c)
		Next

		'Get list of all calculated columns
		For Each c As CalcColumn In mlstCalcColumns
			allColumns.Add(c)
		Next

		'Instantiate a parser instance
		Dim myParser As New ColumnCalculationParser(allColumns, columnPropertyUsedInCalc)

		'Loop through each calculated column
		For Each c As CalcColumn In mlstCalcColumns

			'Parse the column and get all of the dependant columns (i.e. the ones in the string calculation)
			Dim calcColumns As List(Of ColumnBase) = myParser(c.Calculation)

			'For each column 
			For Each calcColumn As ColumnBase In calcColumns

				'Check for ID match
				If columnPropertyUsedInCalc = ColumnCalculationParser.ColumnPropertyUsedInCalc.ID Then
					' Exit For leaves only the inner loop. The check after it stops the outer
					' loop.
					If calcColumn.ID = column.ID Then
						blnColumnUsedInCalc = True
						Exit For
					End If
				End If

				'Check for alias match
				If columnPropertyUsedInCalc = ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnAlias Then
					If calcColumn.AliasName = column.AliasName Then
						blnColumnUsedInCalc = True
						Exit For
					End If
				End If


				'Check for name match
				If columnPropertyUsedInCalc = ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName Then
					If calcColumn.Name = column.Name Then
						blnColumnUsedInCalc = True
						Exit For
					End If
				End If


			Next

			'If we declare the column to be used in a calc, exit for
			If blnColumnUsedInCalc = True Then
				Exit For
			End If

		Next

		'return the boolean
		Return blnColumnUsedInCalc

	End Function

	''' <summary>
	''' Function parses a string calculation based on the current object in memory
	''' </summary>
	''' <param name="calculation">The calcuation to parse</param>
	''' <param name="columnPropertyUsedInCalc">What property should we compare to when declaring an object in the calc a 'cell' object (i.e. choice of name, ID or alias)</param>
	''' <returns></returns>
	Public Function ParseCalculation(calculation As String, columnPropertyUsedInCalc As ColumnCalculationParser.ColumnPropertyUsedInCalc) As ExpressionParser.ParseResult

		Dim allColumns As New List(Of ColumnBase)

		'Gather static/raw columns
		For Each c As StaticColumn In mlstDataColumns
			allColumns.Add(c)
		Next

		'Gather calculated columns
		For Each c As CalcColumn In mlstCalcColumns
			allColumns.Add(c)
		Next

		'Instantiate a parser instance
		Dim myParser As New ColumnCalculationParser(allColumns, columnPropertyUsedInCalc)

		'Parse the calculation
		Return myParser.Parse(calculation)

	End Function

	''' <summary>
	''' Used to update an existing <see cref="StaticColumn"/> object in the current <see cref="ColumnSet"/>
	''' </summary>
	''' <param name="columnToUpdate"><see cref="StaticColumn"/></param>
	''' <remarks>This will happen most commonly when the <see cref="StaticColumn"/> is modified within a ClassReportEdit_MultiPage</remarks>
	Public Sub UpdateDataColumn(columnToUpdate As StaticColumn)

		Dim colToAdd As StaticColumn
		Dim colList As List(Of StaticColumn)
		Dim bColFound As Boolean

		' TypeOf Nothing is False, so a Nothing argument is ignored without error.
		If TypeOf columnToUpdate Is StaticColumn Then
			colToAdd = columnToUpdate
			colList = New List(Of StaticColumn)
			bColFound = False

			For Each col As StaticColumn In mlstDataColumns
				If col.Name <> colToAdd.Name Then
					colList.Add(col)
				Else
					bColFound = True
					colList.Add(colToAdd)
				End If
			Next

			If bColFound = False Then
				Throw New Exception("Column to update not found")
			End If

			' The list is rebuilt and swapped in only after the search succeeds, so the not-found
			' exception leaves the columns unchanged. Every entry with a matching Name is replaced
			' by the same object.
			mlstDataColumns = colList

		End If

	End Sub

	''' <summary>
	''' Used to update an existing <see cref="CalcColumn"/> object in the current <see cref="ColumnSet"/>
	''' </summary>
	''' <param name="columnToUpdate"></param>
	Public Sub UpdateCalcColumn(columnToUpdate As CalcColumn)

		Dim colToAdd As CalcColumn
		Dim colList As List(Of CalcColumn)
		Dim bColFound As Boolean

		If TypeOf columnToUpdate Is CalcColumn Then
			colToAdd = columnToUpdate
			colList = New List(Of CalcColumn)
			bColFound = False

			For Each col As CalcColumn In mlstCalcColumns
				If col.AliasName <> colToAdd.AliasName Then
					colList.Add(col)
				Else
					bColFound = True
					colList.Add(colToAdd)
				End If
			Next

			If bColFound = False Then
				Throw New Exception("Column to update not found")
			End If

			' Calc columns are matched on AliasName, data columns on Name.
			mlstCalcColumns = colList

		End If

	End Sub

	''' <summary>
	''' Deletes a given <see cref="StaticColumn"/> from the <see cref="ColumnSet"/>
	''' </summary>
	''' <param name="columnToRemove">The column to remove from the <see cref="ColumnSet"/></param>
	Public Sub DeleteDataColumn(columnToRemove As StaticColumn)

		'If the column needs to be removed, we need to check to see if it is referred to in any calculation, and reject the deletion if so
		If IsColumnUsedInAnyCalc(columnToRemove, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName) = True Then
			' The match is made by column name. Remove compares objects, so a column not in the
			' list is left as it is without error.
			Throw New Exception("Can't remove this column as it is used in a calculation")
		End If

		'Remove the column
		mlstDataColumns.Remove(columnToRemove)

	End Sub

	''' <summary>
	''' Deletes a given <see cref="CalcColumn"/> from the <see cref="ColumnSet"/>
	''' </summary>
	''' <param name="columnToRemove">The column to remove from the <see cref="ColumnSet"/></param>
	Public Sub DeleteCalcColumn(columnToRemove As CalcColumn)

		'If the column needs to be removed, we need to check to see if it is referred to in any calculation, and reject the deletion if so
		If IsColumnUsedInAnyCalc(columnToRemove, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName) = True Then
			Throw New Exception("Can't remove this column as it is used in a calculation")
		End If

		'Remove the column
		mlstCalcColumns.Remove(columnToRemove)

	End Sub

	''' <summary>
	''' Removes a common variable from the <see cref="ColumnSet.CommonReportVariables"/> property
	''' </summary>
	''' <param name="variable"></param>
	Public Sub DeleteCommonReportVariable(variable As ReportVariable)

		'As they are self-contained objects removal is simple...
		mlstVariables.Remove(variable)

	End Sub

	''' <summary>
	''' Deletes a given identifier column from the <see cref="ColumnSet"/>
	''' </summary>
	''' <param name="dataColumn">The column to remove from the <see cref="ColumnSet"/></param>
	Public Sub DeleteIdentifierColumn(dataColumn As StaticColumn)
		mlstIdentifierColumns.Remove(dataColumn)
	End Sub

	''' <summary>
	''' Writes an instance of a <see cref="ColumnSet"/> object to an XML file
	''' </summary>
	Public Sub SaveToFile()

		Dim ser As New Xml.Serialization.XmlSerializer(GetType(ColumnSet))
		' mstrColSetXMLFile is set only by the workbook constructor. The file is overwritten.
		Dim WriteFileStream As New IO.StreamWriter(mstrColSetXMLFile)

		Try
			ser.Serialize(WriteFileStream, Me)
		Finally
			WriteFileStream.Close()
		End Try

	End Sub

	''' <summary>
	''' Persists a <see cref="ColumnSet"/> object as an XML part, to the CustomXMLParts collection in an associated workbook
	''' </summary>
	''' <remarks>This method maintains compatibility with previous versions (of the Book Loading Assembly) and allows us to 
	''' persist a ColumnSet object directly within an XLBI (Excel) workbook.</remarks>
	Public Sub Save()

		Dim ser As New Xml.Serialization.XmlSerializer(GetType(ColumnSet))
		Dim ms As New IO.StringWriter
		Dim mydata As Object

		mydata = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(mobjWB, Me.ID)
		ser.Serialize(ms, Me)

		' Serialising happens before the old part is deleted, so a serialisation failure leaves
		' the existing part in place. Delete then Add keeps exactly one part for this ID.
		If mydata IsNot Nothing Then mydata.Delete()
		mobjWB.CustomXMLParts.Add(ms.ToString)
		ms.Close()

	End Sub

	<Xml.Serialization.XmlIgnore>
	Public ReadOnly Property RawColumns As List(Of RawColumn)
		Get
			' A missing "RawDataCols" range on the data sheet throws here, outside the Try. The
			' property also needs a workbook, so it fails on an instance built with the default
			' constructor.
			Dim rawcoldefs As Object = mobjWB.Worksheets(mstrDataSheetName).Range("RawDataCols")
			Dim lstRaws As New List(Of RawColumn)

			For intRaw As Integer = 1 To rawcoldefs.Columns.Count
				Dim strRawName As String

				Try

					With rawcoldefs.Columns(intRaw)
						' Strips the sheet prefix from the column's defined name, so
						' "Sheet1!Amount" becomes "Amount".
						strRawName = Replace(.Name.Name, mstrDataSheetName & "!", "")
						lstRaws.Add(New RawColumn(mstrDataSheetName, strRawName))
					End With

				Catch ex As Exception
					' Columns without a defined name throw on .Name.Name and are skipped.
					Continue For
				End Try

			Next

			Return lstRaws
		End Get
	End Property

	''' <summary>
	''' Parses against the columns currently in memory, matching by name. The result is returned
	''' through ByRef.
	''' </summary>
	Friend Sub BeforeCalcSetListener(calc As String, ByRef parseResult As ExpressionParser.ParseResult)
		parseResult = Me.ParseCalculation(calc, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName)
	End Sub

	''' <summary>
	''' Takes a string calculation and breaks down into math-specific elements 
	''' (i.e. splits up using '-', '+','/','(',')','*' characters)
	''' </summary>
	''' <param name="calculation">The math string calculation</param>
	''' <returns>List of objects</returns>
	Public Function GetCalculationElements(calculation As String) As List(Of Object)

		Dim lstElements As New List(Of Object)
		Dim calcNoSpace As String = calculation
		Dim numChars As Long = 0
		Dim i As Long = 0
		Dim mathChars() As String = {"+", "-", "/", "*", "(", ")"}
		Dim currCalcElement As String = ""
		Dim currCalcChar As String

		'Remove spaces from the calc so we can just step through each char later on
		calcNoSpace = Replace(calcNoSpace, " ", "")

		' For an empty calculation this is -1, so the loop does not run and an empty list is
		' returned.
		numChars = calcNoSpace.Length - 1

		'Step 1: Split string on each character @ the point we know math characters occur....

		For i = 0 To numChars
			currCalcChar = calcNoSpace(i)

			If Array.IndexOf(mathChars, currCalcChar) >= 0 Then

				'If there is a non-empty string, we need to add it and reset before moving on to the math element
				If currCalcElement <> "" Then
					lstElements.Add(currCalcElement)
				End If

				'Add the math char and reset the string element
				lstElements.Add(currCalcChar)
				currCalcElement = ""

			Else

				'If not a math character, keep compiling the string
				currCalcElement &= currCalcChar

				'If at end of calc string, add the string to element collection
				If i = calcNoSpace.Length - 1 Then
					lstElements.Add(currCalcElement)
				End If


			End If
		Next


		'Step 2: Now turn each element into a type (either calc col, data col or literal)
		For i = 0 To lstElements.Count - 1
			' At this point every element is still a string, so the assignment is safe.
			currCalcChar = lstElements.Item(i)

			'We don't need to do anything to math characters
			If Array.IndexOf(mathChars, currCalcChar) >= 0 Then
				Continue For
			End If

			'We don't need to do anything to numeric characters
			If IsNumeric(currCalcChar) Then
				Continue For
			End If


			' Reading DataColumns and CalcColumns can trigger the one-time display name
			' evaluation.
			For Each dataCol As StaticColumn In Me.DataColumns
				If dataCol.Name.ToUpper = currCalcChar.ToUpper Then
					lstElements.Item(i) = dataCol
					Exit For
				End If
			Next

			' Runs after the data column search and compares against the original text, so when a
			' data column and a calc column share a name, the calc column wins. Elements that
			' match nothing stay as strings.
			For Each calcCol As CalcColumn In Me.CalcColumns
				If calcCol.Name.ToUpper = currCalcChar.ToUpper Then
					lstElements.Item(i) = calcCol
					Exit For
				End If
			Next

		Next

		Return lstElements

	End Function

End Class
