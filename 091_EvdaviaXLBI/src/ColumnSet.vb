Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports Microsoft.Xml.Serialization.GeneratedAssembly

''' <summary>
''' Stores column/report definition information
''' </summary>
''' <remarks></remarks>
<XmlRoot("columnset")>
Public Class ColumnSet
    'Excel related concepts
    Private mobjWB As Object                'The Excel workbook
    Private mstrDataSheetName As String     'The sheet on which the source date lies
    Private mDataSourceType As DataSourceTypes  'The defined source of the data
    ''' <summary>
    ''' XmlSerializer writes enum members by name, so renaming a member stops stored files and
    ''' parts from loading.
    ''' </summary>
    Enum DataSourceTypes
        worksheet = 0
        inmemdw = 1
    End Enum


    'The XML Document for the XML file 
    Private mxDocColSet As XDocument            'Stores the columnset.xml
    Private mstrColSetXMLFile As String         'Path and FileName
    Private mstrWBPath As String

    Private mblnLoadedFromWB As Boolean         'So we know where we loaded the data from
    'Lists for all the columns of the column set
    Private mlstDataColumns As New List(Of StaticColumn)            'Holds all the standard (direct from data) static columns
    Private mlstIdentifierColumns As New List(Of StaticColumn)      'Holds all the Identifier columns
    Private mlstCalcColumns As New List(Of CalcColumn)              'Holds all the calc columns

    'The following variable holds the variables that have been defined as global in RDS - these variables are INDEPENDENT of the columns being output
    ' and therefore values are pulled in from the data right at the start and they DON'T change per column (even if it is a row-based column)
    Private mlstGlobalVariables As New List(Of ReportVariable)

    'The following variable holds the variables that have been defined that contribute to column definitions (COL<COLNO>_notation)
    ' For example, an identifier column might be DAY<DAY> which pulls the information directly from the variable <DAY>. So the column DAY<DAY> uses the
    ' common report variable <DAY>
    Private mlstVariables As New List(Of ReportVariable)
    Private mlstVirtualRows As New List(Of VirtualRow)
    Private mlstModifyCells As New List(Of ModifyCell)
    Private mblnReportDesignMode As Boolean                         'Whether in Report Design mode which allows for parsing of strings with "XLBI" variables (like price or round$**)

    ''' <summary>
    ''' Used both as the document id and as the key for finding the stored custom XML part.
    ''' </summary>
    Protected Friend Const COLUMNSET_IDENTIFIER As String = "d9b7ee71-5a9e-4366-910e-bfe17d136f0c"

    ''' <summary>
    ''' Used for deserialising. With no workbook, Save, worksheet RawColumns and display-name
    ''' evaluation cannot work on this instance.
    ''' </summary>
    Public Sub New()
        SourceSheet = "Sheet1"
        mDataSourceType = DataSourceTypes.worksheet
    End Sub

    Public Sub New(ByVal theBook As Object, dataSheetName As String)
        Dim blnColExists As Boolean = False

        ' The folder is what is left of FullName after removing Name, e.g. "dir\Book.xlsx"
        ' less "Book.xlsx" gives "dir\".
        mstrWBPath = Replace(theBook.FullName, theBook.Name, "")
        ' Only the text before the first dot is kept, so "Sales.v2.xlsx" and "Sales.xlsx" in
        ' the same folder share "Sales_columnset.xml".
        mstrColSetXMLFile = mstrWBPath & Split(theBook.Name, ".")(0) & "_columnset.xml"
        'Just need a local copy of the workbook, doesn't need to be a global variable
        mobjWB = theBook

        Me.mstrDataSheetName = dataSheetName
        Me.mDataSourceType = DataSourceTypes.worksheet

        'Read the stored columnset from the workbook
        LoadFromWorkbook(theBook)

        ' The workbook part takes precedence. The side file is read only when no part was
        ' found in the workbook.
        If mblnLoadedFromWB = False And File.Exists(mstrColSetXMLFile) = True Then
            LoadFromFile(mstrColSetXMLFile)
        End If

        'The sheet name given here is the one this column set reads its data from; none given keeps the first worksheet
        If dataSheetName <> "" Then Me.mstrDataSheetName = dataSheetName

        If Me.DataSourceType = DataSourceTypes.worksheet Then
            'Get all the columns in the apprpriate source (worksheet?) and add those into COLX fields if we don't have those fields defined
            For Each col As RawColumn In Me.RawColumns
                blnColExists = False
                For Each storedcolumn As StaticColumn In Me.DataColumns
                    ' Matching is by Name and is case-sensitive, so a header differing only in
                    ' case gets a second default column.
                    If storedcolumn.Name = col.Name Then blnColExists = True : Exit For
                Next
                If blnColExists = False Then
                    'Add Column to DataColumns collection with default values
                    Dim defaultcolumn As StaticColumn = Me.GetNewDataColumn()
                    defaultcolumn.Name = col.Name

                    Me.AddDataColumn(defaultcolumn)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The ID is usually populated with a constant to indicate the type of document
    ''' </summary>
    ''' <remarks></remarks>
    <XmlAttribute("id")>
    Public Property ID() As String
        Get
            ' The getter always returns the constant and the setter discards its value, so the
            ' id read from stored XML never changes this instance.
            Return COLUMNSET_IDENTIFIER
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Attribute and element names here define the stored format. Renaming one means values
    ''' already saved under the old name are no longer read.
    ''' </summary>
    <XmlAttribute("sourcesheet")>
    Public Property SourceSheet() As String
        Get
            Return mstrDataSheetName
        End Get
        Set(value As String)
            mstrDataSheetName = value
        End Set
    End Property

    <XmlAttribute("accountnumbercolumn")>
    Public Property AccountNumberColumnName() As String
        Get
            Return mstrAccountColumnName
        End Get
        Set(value As String)
            mstrAccountColumnName = value
        End Set
    End Property
    Private mstrAccountColumnName As String

    <XmlAttribute("accountdesccolumn")>
    Public Property AccountDescColumnName() As String
        Get
            Return mstrAccountDescColumnName
        End Get
        Set(value As String)
            mstrAccountDescColumnName = value
        End Set
    End Property
    Private mstrAccountDescColumnName As String

    <XmlAttribute("accountattributecolumn")>
    Public Property AccountAttributeColumnName() As String
        Get
            Return mstrAccountAttributeColumnName
        End Get
        Set(value As String)
            mstrAccountAttributeColumnName = value
        End Set
    End Property
    Private mstrAccountAttributeColumnName As String

    <XmlAttribute("datasourcetype")>
    Public Property DataSourceType() As DataSourceTypes
        Get
            Return mDataSourceType
        End Get
        Set(value As DataSourceTypes)
            mDataSourceType = value
        End Set
    End Property


    <XmlArray("datacolumns"), XmlArrayItem("column")>
    Public Property DataColumns() As StaticColumn()
        Get
            ' A Static local in an instance property is kept per instance, so display names
            ' are evaluated only on the first get that meets the conditions. Columns added
            ' after that keep whatever DesignDisplayName they already had.
            Static Property_Set_DataColumns As Boolean
            If Not mobjWB Is Nothing And ReportDesignMode = True And Property_Set_DataColumns = False Then
                ' Finally resolved the compiler to compile this but not break it to extreme!! By using a solution from 
                ' https://social.msdn.microsoft.com/Forums/vstudio/en-US/173fdf27-aa15-41d1-b757-8184d17dff57/a-better-way-to-define-a-property-with-forms-when-the-getter-has-to-return-an-array?forum=vbgeneral)
                For Each col As StaticColumn In mlstDataColumns
                    col.DesignDisplayName = StringTemplateEvaluator.EvaluateStringTemplate(mobjWB, Me.SourceSheet, col.DesignDisplayNameCalc, CommonReportVariables.ToList)
                Next
                Property_Set_DataColumns = True
            End If
            ' The array is a new copy each call. Adding or removing items in it does not
            ' change the set, but the column objects are shared.
            Return mlstDataColumns.ToArray
        End Get
        Set(value As StaticColumn())
            ' The list is cleared before iterating, so a Nothing array throws with the list
            ' already empty.
            mlstDataColumns.Clear()
            For Each col As StaticColumn In value
                Me.mlstDataColumns.Add(col)
            Next
        End Set
    End Property

    <XmlArray("identifiercolumns"), XmlArrayItem("column")>
    Public Property IdentifierColumns() As StaticColumn()
        Get
            Return mlstIdentifierColumns.ToArray
        End Get
        Set(value As StaticColumn())
            mlstIdentifierColumns.Clear()
            For Each col As StaticColumn In value
                Me.mlstIdentifierColumns.Add(col)
            Next
        End Set
    End Property

    <XmlArray("calccolumns"), XmlArrayItem("calccolumn")>
    Public Property CalcColumns() As CalcColumn()
        Get
            ' Same once-per-instance rule as DataColumns: calc columns added after the first
            ' qualifying get are not re-evaluated.
            Static Property_Set_CalcColumns As Boolean
            If Not mobjWB Is Nothing And ReportDesignMode = True And Property_Set_CalcColumns = False Then
                ' Finally resolved the compiler to compile this but not break it to extreme!! By using a solution from 
                ' https://social.msdn.microsoft.com/Forums/vstudio/en-US/173fdf27-aa15-41d1-b757-8184d17dff57/a-better-way-to-define-a-property-with-forms-when-the-getter-has-to-return-an-array?forum=vbgeneral)
                For Each cc As CalcColumn In mlstCalcColumns
                    cc.DesignDisplayName = StringTemplateEvaluator.EvaluateStringTemplate(mobjWB, Me.SourceSheet, cc.DesignDisplayNameCalc, CommonReportVariables.ToList)
                Next
                Property_Set_CalcColumns = True
            End If
            Return mlstCalcColumns.ToArray
        End Get
        Set(value As CalcColumn())
            mlstCalcColumns.Clear()
            For Each cc As CalcColumn In value
                Me.mlstCalcColumns.Add(cc)
            Next
        End Set
    End Property

    <XmlArray("globalvariables"), XmlArrayItem("variable")>
    Public Property GlobalReportVariables() As ReportVariable()
        Get
            Return mlstGlobalVariables.ToArray
        End Get
        Set(value As ReportVariable())
            mlstGlobalVariables.Clear()
            For Each var As ReportVariable In value
                Me.mlstGlobalVariables.Add(var)
            Next
        End Set
    End Property

    <XmlArray("variables"), XmlArrayItem("variable")>
    Public Property CommonReportVariables() As ReportVariable()
        Get
            Return mlstVariables.ToArray
        End Get
        Set(value As ReportVariable())
            mlstVariables.Clear()
            For Each var As ReportVariable In value
                Me.mlstVariables.Add(var)
            Next
        End Set
    End Property

    <XmlArray("virtualrows"), XmlArrayItem("virtualrow")>
    Public Property VirtualRows() As VirtualRow()
        Get
            Return mlstVirtualRows.ToArray
        End Get
        Set(value As VirtualRow())
            mlstVirtualRows.Clear()
            For Each vr As VirtualRow In value
                Me.mlstVirtualRows.Add(vr)
            Next
        End Set
    End Property

    <XmlArray("modifycells"), XmlArrayItem("modifycell")>
    Public Property ModifyCells() As ModifyCell()
        Get
            Return mlstModifyCells.ToArray
        End Get
        Set(value As ModifyCell())
            mlstModifyCells.Clear()
            For Each vr As ModifyCell In value
                Me.mlstModifyCells.Add(vr)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Not persisted, so every loaded column set starts outside design mode until this is set.
    ''' </summary>
    <XmlIgnore()>
    Public Property ReportDesignMode() As Boolean
        Get
            Return mblnReportDesignMode
        End Get
        Set(value As Boolean)
            mblnReportDesignMode = value
        End Set
    End Property

    ''' <summary>
    ''' The new column is not in the set until it is passed to AddDataColumn.
    ''' </summary>
    Public Function GetNewDataColumn() As StaticColumn
        Return New StaticColumn()
    End Function

    Public Function GetNewCalcColumn() As CalcColumn
        Return New CalcColumn()
    End Function

    ''' <summary>
    ''' No duplicate check is made on Name; UpdateDataColumn would then replace every copy.
    ''' </summary>
    Public Sub AddDataColumn(dataColumn As StaticColumn)
        mlstDataColumns.Add(dataColumn)
    End Sub

    Public Sub AddIdentifierColumn(dataColumn As StaticColumn)
        mlstIdentifierColumns.Add(dataColumn)
    End Sub


    Public Sub AddCalculatedColumn(calculatedColumn As CalcColumn)
        ' Order of the next two lines important
        mlstCalcColumns.Add(calculatedColumn)
        ' Columns added through this method and columns loaded by LoadFromString get the handler.
        ' Columns assigned directly through the CalcColumns setter do not.
        AddHandler calculatedColumn.BeforeSettingCalc_Parse, AddressOf Me.BeforeCalcSetListener
    End Sub

    Public Sub AddCommonReportVariable(variable As ReportVariable)
        mlstVariables.Add(variable)
    End Sub

    Public Sub LoadFromWorkbook(ByVal workbook As Object)
        Dim colsetCustomXMLPart As Object
        colsetCustomXMLPart = GetCustomXMLPartForSerialisedXLBIObject(workbook, ID)

        If Not colsetCustomXMLPart Is Nothing Then
            LoadFromString(colsetCustomXMLPart.XML)
            Me.mblnLoadedFromWB = True
        End If

        ' This runs whether or not a stored part was found, and after LoadFromString, so both
        ' the stored sourcesheet and the sheet name given to the constructor are replaced by
        ' the first worksheet's name. The workbook constructor sets the given name again afterwards.
        Me.mstrDataSheetName = workbook.Worksheets(1).Name
    End Sub

    Shared Function ExistsInWorkbook(ByVal workbook As Object) As Boolean
        ' A throwaway instance is made only to read ID, which is always this constant.
        Dim cs As New ColumnSet()
        Return Not GetCustomXMLPartForSerialisedXLBIObject(workbook, cs.ID) Is Nothing
    End Function

    Private Sub LoadFromString(ByVal xmlString As String)
        ' Deserialise the contents of the XMLString to load up the column set
        Dim objSerializer As New XmlSerializer(GetType(ColumnSet))
        Dim objStringReader As New IO.StringReader(xmlString)
        Dim ColSet As ColumnSet = CType(objSerializer.Deserialize(objStringReader), ColumnSet)
        objStringReader.Close()

        Me.ID = ColSet.ID
        Me.DataSourceType = ColSet.DataSourceType
        Me.AccountNumberColumnName = ColSet.AccountNumberColumnName
        Me.AccountDescColumnName = ColSet.AccountDescColumnName
        Me.AccountAttributeColumnName = ColSet.AccountAttributeColumnName
        Me.SourceSheet = ColSet.SourceSheet
        ' ColSet was built with the parameterless constructor and has no workbook, so reading
        ' its DataColumns and CalcColumns here never triggers display-name evaluation.
        Me.DataColumns = ColSet.DataColumns
        Me.CalcColumns = ColSet.CalcColumns
        For Each calc As CalcColumn In mlstCalcColumns
            AddHandler calc.BeforeSettingCalc_Parse, AddressOf Me.BeforeCalcSetListener
        Next
        Me.IdentifierColumns = ColSet.IdentifierColumns

        Me.CommonReportVariables = ColSet.CommonReportVariables
        Me.VirtualRows = ColSet.VirtualRows
        Me.ModifyCells = ColSet.ModifyCells
        Me.GlobalReportVariables = ColSet.GlobalReportVariables
    End Sub
    Public Sub LoadFromFile(fileName As String)
        ' Every "designdisplayname=" in the raw text becomes "designdisplaynamecalc=", so such
        ' values load into the calc property. An existing "designdisplaynamecalc=" is left
        ' alone because it does not contain the shorter pattern.
        LoadFromString(Replace(File.ReadAllText(fileName), "designdisplayname=", "designdisplaynamecalc="))
    End Sub

    '*********************************************************************************************************************************
    '**************************************** internal routinew - not for us consumers ***********************************************
    '*********************************************************************************************************************************

    'Given a column, this function goes through all the columns that are defined as CalcColumns and checks whether this column is used in any calcs
    Private Function IsColumnUsedInAnyCalc(column As ColumnBase, columnPropertyUsedInCalc As ColumnCalculationParser.ColumnPropertyUsedInCalc) As Boolean

        Dim blnIsUsed As Boolean = False
        Dim lstColumnBase As New List(Of ColumnBase)
        For Each col As StaticColumn In mlstDataColumns
            lstColumnBase.Add(col)
        Next

        For Each calccol As CalcColumn In mlstCalcColumns
            lstColumnBase.Add(calccol)
        Next

        Dim Parser As New ColumnCalculationParser(lstColumnBase, columnPropertyUsedInCalc)

        For Each calccol As CalcColumn In mlstCalcColumns
            ' Every calculation is parsed against the data and calc columns only. Identifier
            ' columns are not in the list, so a reference to one never counts as use.
            Dim lstUsedColumns As List(Of ColumnBase) = Parser(calccol.Calculation)
            For Each usedcolumn As ColumnBase In lstUsedColumns
                ' Only the property chosen by the caller is compared. The first match stops
                ' the search.
                If columnPropertyUsedInCalc = ColumnCalculationParser.ColumnPropertyUsedInCalc.ID And usedcolumn.ID = column.ID Then blnIsUsed = True : GoTo exitpoint
                If columnPropertyUsedInCalc = ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnAlias And usedcolumn.AliasName = column.AliasName Then blnIsUsed = True : GoTo exitpoint
                If columnPropertyUsedInCalc = ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName And usedcolumn.Name = column.Name Then blnIsUsed = True : GoTo exitpoint
            Next
            If blnIsUsed Then GoTo exitpoint
        Next
        ' Found something
exitpoint:
        Return blnIsUsed
    End Function

    '*********************************************************************************************************************************
    '**************************************** public functions for building columnset ************************************************
    '*********************************************************************************************************************************

    ''' <summary>
    ''' We can parse a calculation in the context of all the other columns in the Column Set using either column name or column alias.
    ''' This is the Column *EXCEL* Name (not the RD Column alias name). This way, we can use the sheet EnsureWorksheet(objSheetName, strFormula) to 
    ''' create a calc and enter it into a cell - and have the correct cell address picked up for columns that need to calculate in other worksheets
    ''' This would happen if we have CalcCols reliant on DataColumns tht are obtained from multiple data sheets. Note that the "SOurceSheet" is a 
    ''' columnset level property so will be the same for every DataColumn in a column set (and hence for each CalcColumn)
    '''
    ''' This function takes an attribute ((or parameter?) that sets things as either Column Alias references (or ID??) or as Excel Column header-name references.
    ''' The function then goes through the ColumnSet list of columns and replaces all occurrences of the Excel Column name that isn't used/referenced by an "alias"
    ''' with this alias, and if the caller has requested the calculation to be "ID"-based, it replaces all occurences of the ColumnName or the ColumnAlias by the
    ''' Column ID. Before calling the parser (for calculations set in the XML file, for example), these replacements take place.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ParseCalculation(ByVal calculation As String, ByVal columnPropertyUsedInCalc As ColumnCalculationParser.ColumnPropertyUsedInCalc) As ExpressionParser.ParseResult
        ' Go through all the columns and see if we have any ColumnName or ColumnAlias. Then set these up in our new array
        Dim lstColumnBase As New List(Of ColumnBase)
        For Each col As StaticColumn In mlstDataColumns
            lstColumnBase.Add(col)
        Next

        For Each calccol As CalcColumn In mlstCalcColumns
            lstColumnBase.Add(calccol)
        Next

        Dim Parser As New ColumnCalculationParser(lstColumnBase, columnPropertyUsedInCalc)
        Return Parser.Parse(calculation)
    End Function

    Public Sub UpdateDataColumn(columnToUpdate As StaticColumn)

        ' Any non-Nothing argument passes this check; a Nothing argument makes the whole call
        ' do nothing, with no exception.
        If TypeOf (columnToUpdate) Is StaticColumn Then
            Dim updatedColumn As StaticColumn = columnToUpdate
            Dim updatedListofDataColumns As New List(Of StaticColumn)
            Dim blnFoundIt As Boolean = False

            For Each col As StaticColumn In mlstDataColumns
                ' Every stored column with this Name is replaced by the same object, and list
                ' positions are kept. The list is swapped only after the not-found check, so a
                ' failed call leaves it unchanged.
                If col.Name <> updatedColumn.Name Then
                    updatedListofDataColumns.Add(col)
                Else
                    blnFoundIt = True
                    updatedListofDataColumns.Add(updatedColumn)
                End If
            Next

            If Not blnFoundIt Then
                Throw New Exception(LangResource.GetResValue("DALBENO_COLUMNSET_UPDATEDATACOLUMN_COLUMN_UPDATE_NOT_FOUND", "Column to update not found"))
            End If
            mlstDataColumns = updatedListofDataColumns
        End If
    End Sub

    Public Sub UpdateCalcColumn(columnToUpdate As CalcColumn)

        If TypeOf (columnToUpdate) Is CalcColumn Then
            Dim updatedColumn As CalcColumn = columnToUpdate
            Dim updatedListofCalcColumns As New List(Of CalcColumn)
            Dim blnFoundIt As Boolean = False

            For Each col As CalcColumn In mlstCalcColumns
                ' Calc columns are matched by AliasName, not by Name as data columns are.
                If col.AliasName <> updatedColumn.AliasName Then
                    updatedListofCalcColumns.Add(col)
                Else
                    blnFoundIt = True
                    updatedListofCalcColumns.Add(updatedColumn)
                End If
            Next

            If Not blnFoundIt Then
                Throw New Exception(LangResource.GetResValue("DALBENO_COLUMNSET_UPDATECALCCOLUMN_COLUMN_UPDATE_NOT_FOUND", "Column to update not found"))
            End If
            mlstCalcColumns = updatedListofCalcColumns
        End If
    End Sub

    Public Sub DeleteDataColumn(columnToRemove As StaticColumn)

        ' Usage is checked by column name only. A calc column referenced by another
        ' calculation blocks its own deletion the same way.
        If IsColumnUsedInAnyCalc(columnToRemove, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName) Then
            Throw New Exception(LangResource.GetResValue("DALBENO_COLUMNSET_DELETECALCCOLUMN_CANT_REMOVE_COLUMN", "Can't remove this column as it is used in a calculation"))
        Else
            ' Remove matches by Equals and drops only the first match. A column not in the
            ' list is ignored without error.
            mlstDataColumns.Remove(columnToRemove)
        End If
    End Sub

    Public Sub DeleteCalcColumn(columnToRemove As CalcColumn)

        If IsColumnUsedInAnyCalc(columnToRemove, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName) Then
            Throw New Exception(LangResource.GetResValue("DALBENO_COLUMNSET_DELETECALCCOLUMN_CANT_REMOVE_COLUMN", "Can't remove this column as it is used in a calculation"))
        Else
            mlstCalcColumns.Remove(columnToRemove)
        End If
    End Sub

    Public Sub DeleteCommonReportVariable(variable As ReportVariable)
        mlstVariables.Remove(variable)
    End Sub

    Public Sub DeleteIdentifierColumn(dataColumn As StaticColumn)
        mlstIdentifierColumns.Remove(dataColumn)
    End Sub

    Public Sub SaveToFile()
        Dim objSerializer As New XmlSerializer(GetType(ColumnSet))
        ' The side file path is set only by the workbook constructor. An existing file is
        ' overwritten, not appended to.
        Dim objStreamWriter As New StreamWriter(mstrColSetXMLFile)
        Try
            objSerializer.Serialize(objStreamWriter, Me)
        Finally
            objStreamWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Needs the workbook from the two-argument constructor; mobjWB is Nothing after the
    ''' parameterless one.
    ''' </summary>
    Public Sub Save()

        ' Work out which data sheet this relates to and dump it in a customformpart there

        Dim objSerializer As New XmlSerializer(GetType(ColumnSet))
        Dim objStringWriter As New StringWriter
        Dim colsetCustomXMLPart As Object

        ' Note we are serialising *THIS* instance of the column set object as we are updating the columnset!
        colsetCustomXMLPart = GetCustomXMLPartForSerialisedXLBIObject(mobjWB, ID)

        ' Serialising reads the property getters, so in design mode this can evaluate display
        ' names first.
        objSerializer.Serialize(objStringWriter, Me)

        ' For MDTOC workbooks (which already contain the colsetXLBICustomXMLpart, and therefore block us trying to create a new one) we need to delete it and recreate it :(.
        If Not colsetCustomXMLPart Is Nothing Then colsetCustomXMLPart.Delete()

        mobjWB.CustomXMLParts.Add(objStringWriter.ToString)
        objStringWriter.Close()

    End Sub

    <XmlIgnore()>
    Public ReadOnly Property RawColumns() As List(Of RawColumn)
        Get
            ' An in-memory source yields no raw columns, so the constructor adds no default
            ' data columns for it.
            If Me.DataSourceType = DataSourceTypes.inmemdw Then
                Return New List(Of RawColumn)
            Else
                ' For worksheets we need to get the headings from this sheet (and work out their column letters and cell addresses)
                ' THIS IS SOMEWHAT CODE SPECIFIC - BUT RELATES TO A REQUIREMENT FOR THIS RAW DATA FORMAT FOR SOME BASE LEVEL BY INPUT.
                ' THIS MAY NEED TO BE CHANGED EVENTUALLY
                Dim objRDSheet As Object, objDataColumns As Object
                Dim strColumnName As String
                Dim lstRawColumns As New List(Of RawColumn)

                ' The sheet and a "RawDataCols" range on it must exist. Failures here are
                ' outside the Try and propagate to the caller.
                objRDSheet = mobjWB.Worksheets(Me.mstrDataSheetName)

                'get the data columns names where the header is defined as a range name
                objDataColumns = objRDSheet.Range("RawDataCols")

                For ULC As Object = 1 To objDataColumns.Columns.Count
                    Try
                        ' Need to remove the tablename of the range (appears before the "!")
                        strColumnName = Replace(objDataColumns.Columns(ULC).Name.Name, mstrDataSheetName & "!", "")
                        lstRawColumns.Add(New RawColumn(mstrDataSheetName, strColumnName))
                    Catch ex As Exception
                        ' Name was garbage and an exception was detected. So we will ignore that column headed name in the RawDataCols range
                    End Try
                Next

                Return lstRawColumns
            End If
        End Get
    End Property

    Friend Sub BeforeCalcSetListener(calc As String, ByRef parseResult As ExpressionParser.ParseResult)
        ' Calculations are parsed by column name, not alias or ID.
        parseResult = ParseCalculation(calc, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName)
    End Sub

    Public Function GetCalculationElements(ByVal calculation As String) As List(Of Object)
        Dim calcElements As New List(Of Object)
        Dim iCount As Long = 0
        Dim formula As String = calculation
        ' Operators are single characters. "12 * X/25" becomes "12", "*", "X", "/", "25", and
        ' "-5" becomes "-", "5". An empty calculation returns an empty list.
        Dim sigs() As String = {"+", "-", "/", "*", "(", ")"}
        Dim token As String = ""

        ' Remove any blanks and extract the constituent terms from the formula 
        formula = Replace(formula, " ", "")

        ' This formula breaks down into lumps of text and sigs. Ie for 12*X/25 we have text (number '12') then * sig then variable 'X' then / sig, the number '25'
        ' In the section below we will extract these and put them into the list of calculationg elements. Further down the list, we will extract the column objects 
        ' from these elements and lookup the column by name/header from the data columns or the calc columns
        For iCount = 0 To formula.Length - 1
            Dim ch As String = formula(iCount)
            If Array.IndexOf(sigs, ch) >= 0 Then
                If token <> "" Then
                    'adds any terms before the sig onto the ArrayList
                    calcElements.Add(token)
                End If
                'adds the sig onto the ArrayList
                calcElements.Add(ch)
                ' starts building the next term
                token = ""
            Else
                'builds up the term
                token &= ch
                'if this is the final char it must add the term to the ArrayList
                If iCount = formula.Length - 1 Then
                    ' The last term is added here only when the formula does not end with an
                    ' operator or bracket; otherwise it was already added at the operator.
                    calcElements.Add(token)
                End If
            End If
        Next

        ' Go through this lost of calculation elements. If it's a text, look for it as a data column first
        For iCount = 0 To calcElements.Count - 1
            Dim textvalue As String = calcElements(iCount)
            ' Operators and numeric terms stay as strings. Only other text is looked up,
            ' ignoring case.
            If Array.IndexOf(sigs, textvalue) < 0 AndAlso Not (IsNumeric(textvalue)) Then

                For Each dc As StaticColumn In Me.DataColumns
                    If dc.Name.ToUpper = textvalue.ToUpper Then
                        calcElements(iCount) = dc
                        Exit For
                    End If
                Next

                ' This loop still compares against the original text, so a calc column with
                ' the same name (ignoring case) overwrites a data column match. Text that
                ' matches neither stays a plain string.
                For Each cc As CalcColumn In Me.CalcColumns
                    If cc.Name.ToUpper = textvalue.ToUpper Then
                        calcElements(iCount) = cc
                        Exit For
                    End If
                Next
            End If
        Next

        Return calcElements
    End Function
End Class

Public Class ColumnSetManager
    Private mobjWB As Object        'obviously this is excel code specific or oledb or? Also, later (if any physical worksheet) this could be a worksheet object
    Private mstrDataSheet As String

    Public Sub New(ByVal workbook As Object, sourceDataSheetName As String)
        mobjWB = workbook
        mstrDataSheet = sourceDataSheetName
    End Sub

    Public Function DoesColumnSetExist() As Boolean
        ' Looks the part up with the same constant that ColumnSet.ID returns.
        Return Not (GetCustomXMLPartForSerialisedXLBIObject(mobjWB, ColumnSet.COLUMNSET_IDENTIFIER) Is Nothing)
    End Function

    Public Function IsWannabeIdentifierColumnUnique(columnName As String) As Boolean

        Dim numrows As Long = GetUsedRangeRowEnd(mobjWB, mstrDataSheet, 1, False)
        numrows -= 1

        ' One row is taken off the row count first: with a result of 101, the column counts as
        ' unique only with exactly 100 distinct values.
        Return GetDistinctRangeColumn1Values(mobjWB, mstrDataSheet, columnName, 1).Count = numrows

    End Function


End Class
