' Defines an XML-serializable report model: ReportDefinition holds the columns, grouping, filter,
' parameters, styles, regions, variables and custom rows of a report, and the smaller classes
' below hold the nested pieces. Each collection lives in a private list exposed as an array
' property, so XmlSerializer reads and writes it through the getter and setter, while callers
' change it with the Add, Insert and Delete methods. A definition is saved to a file or as a
' custom XML part of a late-bound workbook object. It is reloaded by deserializing into a fresh
' instance and copying that instance's values into the current one. The workbook lookup key is
' BASE_ID joined by "|" to the report name, which is also the default ID.
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports System.IO

''' <summary>
''' Root of the serialized document, written as the "report" element; every public read/write
''' property is serialized unless marked XmlIgnore.
''' </summary>
<XmlRoot("report")> Public Class ReportDefinition
    Private mstrID As String
    Private mstrName As String
    Private mobjFilter As New ReportFilter
    Private mlstLeftColumns As New List(Of ReportColumn)
    Private mlstMeasureColumns As New List(Of ReportColumn)
    Private mlstCustomGroupOrderItems As New List(Of ReportGroupOrderItem)
    ''' <summary>
    ''' Single identifier column, serialized separately from the list of identifier columns below;
    ''' the two are not linked by any code here.
    ''' </summary>
    Private mobjIdentifierCol As ReportColumn
    Private mlstIdentifierColumns As New List(Of ReportColumn)
    Private mlstParameters As New List(Of ReportParameter)
    Private mstrReportFont As String
    Private mobjPageField As ReportColumn
    Private mobjHorizontalGroupBy As ReportColumn
    ''' <summary>
    ''' Horizontal group-by raw values and display values sit in separate lists; nothing here ties
    ''' their lengths or order together.
    ''' </summary>
    Private mlstHorizontalGroupByValues As New List(Of String)
    Private mlstHorizontalGroupByDisplayValues As New List(Of String)
    Private mlstVerticalGroupByCols As New List(Of ReportColumn)
    Private mobjHeaderRegion As ReportRegion
    Private mobjFooterRegion As ReportRegion
    Private mobjMeasureColsStyle As New StyleInfo
    Private mobjGroupSubtotalStyle As New StyleInfo
    Private mobjGroupDataBlockStyle As New StyleInfo
    Private mobjColSwitchBoard As ColumnSwitchBoard
    Private mlstVariables As New List(Of ReportVariable)
    Private mobjModifyRow As New ReportModifyRow
    Private mlstCustomRows As New List(Of ReportCustomRow)
    Private mstrDefaultMeasureColsNumberFormat As String
    Private mstrReportHeading As String
    Private mobjReportHeadingStyle As New StyleInfo
    Private mstrReportingTreeName As String
    Private mblnShowDetailRows As Boolean
    Private mblnSubTotalsAtBottom As Boolean
    Private mblnExcludeZeroDetailRows As Boolean

    ''' <summary>
    ''' Prefix for both the default ID and the key used by LoadFromWorkbook, joined to the report
    ''' name with "|".
    ''' </summary>
    Public Const BASE_ID As String = "b1bebbbb-a07c-4791-a7eb-1df0307fd73c"

    ''' <summary>
    ''' Sets the default font and style strings. XmlSerializer also runs this constructor when it
    ''' deserializes, so these defaults remain only where the XML has no value to replace them.
    ''' </summary>
    Public Sub New()
        ' Styles and fonts are stored as "key:value" pairs separated by semicolons; the code that
        ' reads them lies outside this class.
        Font = "name:Arial;size:8"
        MeasureColsStyle.Border = "bottomweight:thin;topweight:thin;leftweight:thin;rightweight:thin"
        MeasureColsStyle.BackColor = "0.299981688894314"
        MeasureColsStyle.HAlign = "centre"
        GroupSubtotalStyle.Border = "bottomweight:thin"
        GroupSubtotalStyle.Font = "fontstyle:bold"
        GroupDataBlockStyle.Border = "bottomweight:thin;topweight:thin;leftweight:thin;rightweight:thin"
    End Sub

    ''' <summary>
    ''' When no ID has been set, the getter builds one from BASE_ID and the current Name and caches
    ''' it. A later change of Name therefore does not change the ID. For example, Name "Sales" gives
    ''' BASE_ID &amp; "|Sales". If ID is read while Name is still Nothing, the cached value is
    ''' BASE_ID &amp; "|", and it stays that way until ID is set explicitly.
    ''' </summary>
    <XmlAttribute("id")> Public Property ID() As String
        Get
            If String.IsNullOrEmpty(mstrID) Then
                mstrID = BASE_ID & "|" & Name
            End If
            Return mstrID
        End Get
        Set(ByVal value As String)
            mstrID = value
        End Set
    End Property

    <XmlAttribute("name")> Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property
    <XmlAttribute("font")> Public Property Font() As String
        Get
            Return mstrReportFont
        End Get
        Set(ByVal value As String)
            mstrReportFont = value
        End Set
    End Property

    <XmlAttribute("showdetailrows")> Public Property ShowDetailRows() As Boolean
        Get
            Return mblnShowDetailRows
        End Get
        Set(ByVal Value As Boolean)
            mblnShowDetailRows = Value
        End Set
    End Property

    <XmlAttribute("excludezerodetailrows")> Public Property ExcludeZeroDetailRows() As Boolean
        Get
            Return mblnExcludeZeroDetailRows
        End Get
        Set(ByVal Value As Boolean)
            mblnExcludeZeroDetailRows = Value
        End Set
    End Property

    <XmlAttribute("subtotalsatbottom")> Public Property SubtotalsAtBottom() As Boolean
        Get
            Return mblnSubTotalsAtBottom
        End Get
        Set(ByVal Value As Boolean)
            mblnSubTotalsAtBottom = Value
        End Set
    End Property

    <XmlElement("pagefield")> Public Property PageField() As ReportColumn
        Get
            Return mobjPageField
        End Get
        Set(ByVal value As ReportColumn)
            mobjPageField = value
        End Set
    End Property

    <XmlElement("horizontalgroupby")> Public Property HorizontalGroupByColumn() As ReportColumn
        Get
            Return mobjHorizontalGroupBy
        End Get
        Set(ByVal value As ReportColumn)
            mobjHorizontalGroupBy = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns a new array on each call, so editing the returned array does not change
    ''' the definition. The setter clears the list and copies the items in, and a Nothing array
    ''' would fail in the For Each loop.
    ''' </summary>
    <XmlArray("horizontalgroupbyvalues"), XmlArrayItem("horizontalgroupbyvalue")> Public Property HorizontalGroupByValues() As String()
        Get
            Return mlstHorizontalGroupByValues.ToArray()
        End Get
        Set(ByVal value As String())
            mlstHorizontalGroupByValues.Clear()

            For Each val As String In value
                mlstHorizontalGroupByValues.Add(val)
            Next
        End Set
    End Property

    <XmlArray("horizontalgroupbydisplayvalues"), XmlArrayItem("horizontalgroupbydisplayvalue")> Public Property HorizontalGroupByDisplayValues() As String()
        Get
            Return mlstHorizontalGroupByDisplayValues.ToArray()
        End Get
        Set(ByVal value As String())
            mlstHorizontalGroupByDisplayValues.Clear()

            For Each val As String In value
                mlstHorizontalGroupByDisplayValues.Add(val)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Same copy-in and copy-out pattern as the other array properties; the array is new but holds
    ''' the same ReportColumn references, so changing an element's properties does change this
    ''' definition.
    ''' </summary>
    <XmlArray("verticalgroupbycolumns"), XmlArrayItem("column")> Public Property VerticalGroupByColumns() As ReportColumn()
        Get
            Return mlstVerticalGroupByCols.ToArray
        End Get
        Set(ByVal value As ReportColumn())
            mlstVerticalGroupByCols.Clear()

            For Each val As ReportColumn In value
                mlstVerticalGroupByCols.Add(val)
            Next
        End Set
    End Property

    ''' <summary>
    ''' The XML element name "datacolsheadingformat" differs from the property name; keep the
    ''' attribute string unchanged so that files already saved still load.
    ''' </summary>
    <XmlElement("datacolsheadingformat")> Public Property MeasureColsStyle() As StyleInfo
        Get
            Return mobjMeasureColsStyle
        End Get
        Set(ByVal value As StyleInfo)
            mobjMeasureColsStyle = value
        End Set
    End Property

    <XmlElement("groupingsubtotalformat")> Public Property GroupSubtotalStyle() As StyleInfo
        Get
            Return mobjGroupSubtotalStyle
        End Get
        Set(ByVal value As StyleInfo)
            mobjGroupSubtotalStyle = value
        End Set
    End Property

    <XmlElement("groupingdatablockformat")> Public Property GroupDataBlockStyle() As StyleInfo
        Get
            Return mobjGroupDataBlockStyle
        End Get
        Set(ByVal value As StyleInfo)
            mobjGroupDataBlockStyle = value
        End Set
    End Property

    <XmlElement("defaultdatacolsnumberformat")> Public Property DefaultMeasureColsNumberFormat() As String
        Get
            Return mstrDefaultMeasureColsNumberFormat
        End Get
        Set(ByVal Value As String)
            mstrDefaultMeasureColsNumberFormat = Value
        End Set
    End Property

    <XmlElement("reportheading")> Public Property ReportHeading() As String
        Get
            Return mstrReportHeading
        End Get
        Set(ByVal value As String)
            mstrReportHeading = value
        End Set
    End Property
    <XmlElement("reportheadingformat")> Public Property ReportHeadingStyle() As StyleInfo
        Get
            Return mobjReportHeadingStyle
        End Get
        Set(ByVal value As StyleInfo)
            mobjReportHeadingStyle = value
        End Set
    End Property

    ' -----------------------------------------------
    ' End of style properties.  
    ' -----------------------------------------------

    <XmlElement("filter")> Public Property Filter() As ReportFilter
        Get
            Return mobjFilter
        End Get
        Set(ByVal value As ReportFilter)
            mobjFilter = value
        End Set
    End Property

    <XmlArray("identifiercolumns"), XmlArrayItem("column")> Public Property IdentifierColumns() As ReportColumn()
        Get
            Return mlstIdentifierColumns.ToArray
        End Get
        Set(ByVal value As ReportColumn())
            mlstIdentifierColumns.Clear()

            For Each val As ReportColumn In value
                mlstIdentifierColumns.Add(val)
            Next
        End Set
    End Property

    ''' <summary>
    ''' IdentifierColumn, PageField, HorizontalGroupByColumn, the header and footer regions and
    ''' ColumnSwitchBoard all start as Nothing and are omitted from the XML until set.
    ''' </summary>
    <XmlElement("identifiercol")> Public Property IdentifierColumn() As ReportColumn
        Get
            Return mobjIdentifierCol
        End Get
        Set(ByVal value As ReportColumn)
            mobjIdentifierCol = value
        End Set
    End Property

    ''' <summary>
    ''' Usually filled in by CreateParametersFromParameterSet, which replaces the whole list through
    ''' this setter.
    ''' </summary>
    <XmlArray("parameters"), XmlArrayItem("parameter")> Public Property Parameters() As ReportParameter()
        Get
            Return mlstParameters.ToArray
        End Get
        Set(ByVal value As ReportParameter())
            mlstParameters.Clear()

            For Each val As ReportParameter In value
                mlstParameters.Add(val)
            Next
        End Set
    End Property

    <XmlArray("leftcolumns"), XmlArrayItem("column")> Public Property LeftColumns() As ReportColumn()
        Get
            Return mlstLeftColumns.ToArray
        End Get
        Set(ByVal value As ReportColumn())
            mlstLeftColumns.Clear()

            For Each val As ReportColumn In value
                mlstLeftColumns.Add(val)
            Next
        End Set
    End Property

    ''' <summary>
    ''' The property is named MeasureColumns but is stored under the "datacolumns" element.
    ''' </summary>
    <XmlArray("datacolumns"), XmlArrayItem("column")> Public Property MeasureColumns() As ReportColumn()
        Get
            Return mlstMeasureColumns.ToArray
        End Get
        Set(ByVal value As ReportColumn())
            mlstMeasureColumns.Clear()

            For Each val As ReportColumn In value
                mlstMeasureColumns.Add(val)
            Next
        End Set
    End Property

    <XmlElement("header")> Public Property HeaderRegion() As ReportRegion
        Get
            Return mobjHeaderRegion
        End Get
        Set(ByVal value As ReportRegion)
            mobjHeaderRegion = value
        End Set
    End Property

    <XmlElement("footer")> Public Property FooterRegion() As ReportRegion
        Get
            Return mobjFooterRegion
        End Get
        Set(ByVal value As ReportRegion)
            mobjFooterRegion = value
        End Set
    End Property

    <XmlArray("customgroupings"), XmlArrayItem("group")> Public Property CustomGroupOrderItems() As ReportGroupOrderItem()
        Get
            Return mlstCustomGroupOrderItems.ToArray
        End Get
        Set(ByVal value As ReportGroupOrderItem())
            mlstCustomGroupOrderItems.Clear()

            For Each val As ReportGroupOrderItem In value
                mlstCustomGroupOrderItems.Add(val)
            Next
        End Set
    End Property

    <XmlElement("columnswitchboard")> Public Property ColumnSwitchBoard() As ColumnSwitchBoard
        Get
            Return mobjColSwitchBoard
        End Get
        Set(ByVal value As ColumnSwitchBoard)
            mobjColSwitchBoard = value
        End Set
    End Property

    <XmlArray("variables"), XmlArrayItem("variable")> Public Property Variables() As ReportVariable()
        Get
            Return mlstVariables.ToArray
        End Get
        Set(ByVal value As ReportVariable())
            mlstVariables.Clear()

            For Each var As ReportVariable In value
                mlstVariables.Add(var)
            Next
        End Set
    End Property

    ''' <summary>
    ''' ModifyRow starts as an empty ReportModifyRow, unlike the regions, so it is always present
    ''' when the definition is serialized.
    ''' </summary>
    <XmlElement("modifyrow")> Public Property ModifyRow() As ReportModifyRow
        Get
            Return mobjModifyRow
        End Get
        Set(ByVal value As ReportModifyRow)
            mobjModifyRow = value
        End Set
    End Property

    <XmlElement("reportingtreename")> Public Property ReportingTreeName() As String
        Get
            Return mstrReportingTreeName
        End Get
        Set(ByVal value As String)
            mstrReportingTreeName = value
        End Set
    End Property

    ''' <summary>
    ''' No XmlArrayItem name is given, so XmlSerializer names each item after its type instead of
    ''' using a lowercase element name as the other arrays do.
    ''' </summary>
    <XmlArray("customrows")> Public Property CustomRows() As ReportCustomRow()
        Get
            Return mlstCustomRows.ToArray()
        End Get
        Set(ByVal value As ReportCustomRow())
            mlstCustomRows.Clear()

            For Each customRow In value
                mlstCustomRows.Add(customRow)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Adds the column at the end without checking for duplicates; a name used both here and among
    ''' the measure columns is rejected only later, by PreSaveAssertions when saving to a workbook.
    ''' </summary>
    Public Sub AddLeftColumn(ByVal leftColumn As ReportColumn)
        mlstLeftColumns.Add(leftColumn)
    End Sub

    ''' <summary>
    ''' Matches by Name, not by reference, so a different ReportColumn instance with the same name
    ''' removes the stored one. Only the first match is removed. If no column matches, it throws
    ''' with a localized message, and the English text is the fallback passed to LangResource.
    ''' </summary>
    Public Sub DeleteLeftColumn(ByVal leftColumnToRemove As ReportColumn)
        Dim leftColumn As ReportColumn = Nothing
        For Each item As ReportColumn In mlstLeftColumns
            If item.Name = leftColumnToRemove.Name Then
                leftColumn = item
                Exit For
            End If
        Next
        If leftColumn Is Nothing Then
            Throw New Exception(LangResource.GetResValue("DALBENO_REPORTDEFINITION_DELETELEFTCOLUMN_DATA_COLUMN_NOT_FOUND", "Data column to delete not found"))
        Else
            mlstLeftColumns.Remove(leftColumn)
        End If
    End Sub

    Public Sub AddMeasureColumn(ByVal measureColumn As ReportColumn)
        mlstMeasureColumns.Add(measureColumn)
    End Sub

    ''' <summary>
    ''' Inserts at the anchor's current index, which pushes the anchor one place to the right. If
    ''' the anchor is not in the list, IndexOf returns -1 and List.Insert throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub InsertMeasureColumnBefore(ByVal measureColumnToInsert As ReportColumn, ByVal measureColumnToInsertBefore As ReportColumn)
        mlstMeasureColumns.Insert(mlstMeasureColumns.IndexOf(measureColumnToInsertBefore), measureColumnToInsert)
    End Sub

    ''' <summary>
    ''' Same name-based lookup and not-found exception as DeleteLeftColumn, applied to the measure
    ''' columns.
    ''' </summary>
    Public Sub DeleteMeasureColumn(ByVal measureColumnToRemove As ReportColumn)
        Dim foundCol As ReportColumn = Nothing
        For Each item As ReportColumn In mlstMeasureColumns
            If item.Name = measureColumnToRemove.Name Then
                foundCol = item
                Exit For
            End If
        Next
        If foundCol Is Nothing Then
            Throw New Exception(LangResource.GetResValue("DALBENO_REPORTDEFINITION_DELETEMEASURECOLUMN_DATA_COLUMN_NOT_FOUND", "Data column to delete not found"))
        Else
            mlstMeasureColumns.Remove(foundCol)
        End If
    End Sub

    Public Sub AddIdentifierColumn(ByVal idColumn As ReportColumn)
        mlstIdentifierColumns.Add(idColumn)
    End Sub

    ''' <summary>
    ''' Unlike the column deletes above, this and the other Delete methods use List.Remove, which
    ''' matches through Equals and does nothing when the item is absent.
    ''' </summary>
    Public Sub DeleteIdentifierColumn(ByVal idColumn As ReportColumn)
        mlstIdentifierColumns.Remove(idColumn)
    End Sub

    Public Sub AddGroupByColumn(ByVal groupByColumn As ReportColumn)
        mlstVerticalGroupByCols.Add(groupByColumn)
    End Sub

    Public Sub DeleteGroupByColumn(ByVal groupByColumn As ReportColumn)
        mlstVerticalGroupByCols.Remove(groupByColumn)
    End Sub

    Public Sub AddCustomGroupOrderItem(ByVal groupOrderItem As ReportGroupOrderItem)
        mlstCustomGroupOrderItems.Add(groupOrderItem)
    End Sub

    ''' <summary>
    ''' If the anchor item is not in the list, IndexOf returns -1 and Insert throws; otherwise the
    ''' new item takes the anchor's position.
    ''' </summary>
    Public Sub InsertCustomGroupOrderItemBefore(ByVal groupOrderItemToInsert As ReportGroupOrderItem, ByVal groupOrderItemToInsertBefore As ReportGroupOrderItem)
        mlstCustomGroupOrderItems.Insert(mlstCustomGroupOrderItems.IndexOf(groupOrderItemToInsertBefore), groupOrderItemToInsert)
    End Sub

    Public Sub DeleteGroupOrderItem(ByVal groupOrderItemToRemove As ReportGroupOrderItem)
        mlstCustomGroupOrderItems.Remove(groupOrderItemToRemove)
    End Sub

    Public Sub AddVariable(ByVal reportVariable As ReportVariable)
        mlstVariables.Add(reportVariable)
    End Sub

    Public Sub DeleteVariable(ByVal reportVariableToRemove As ReportVariable)
        mlstVariables.Remove(reportVariableToRemove)
    End Sub

    Public Sub AddCustomRow(ByVal customRow As ReportCustomRow)
        mlstCustomRows.Add(customRow)
    End Sub

    Public Sub DeleteCustomRow(ByVal customRow As ReportCustomRow)
        mlstCustomRows.Remove(customRow)
    End Sub

    ''' <summary>
    ''' Builds a blank custom row shaped to the current columns but does not add it; callers pass it
    ''' to AddCustomRow. For example, left columns A and B and measure columns X, a spacer and Y
    ''' give two left values of type data and two measure values of type calc, all with empty text.
    ''' </summary>
    Public Function GetNewCustomRow() As ReportCustomRow
        Dim newRow As New ReportCustomRow

        For Each col In LeftColumns
            Dim colValue As New ReportCustomRowColumnValue
            colValue.ColumnName = col.Name
            colValue.Type = ReportCustomRowColumnValue.ValueType.data
            colValue.Value = ""

            newRow.AddLeftColumnValue(colValue)
        Next
        For Each col In MeasureColumns
            ' Spacer measure columns get no value slot, so a new row's measure values can be fewer
            ' than MeasureColumns.
            If col.Type <> ReportColumn.ReportColumnType.spacer Then
                Dim colValue As New ReportCustomRowColumnValue
                colValue.Type = ReportCustomRowColumnValue.ValueType.calc
                colValue.ColumnName = col.Name
                colValue.Value = ""

                newRow.AddMeasureColumnValue(colValue)
            End If
        Next
        Return newRow
    End Function


    ''' <summary>
    ''' Replaces the whole parameter list with one ReportParameter for each parameter in the set,
    ''' copying its values and display values into new arrays. A Nothing set leaves the existing
    ''' parameters unchanged.
    ''' </summary>
    Public Sub CreateParametersFromParameterSet(ByVal paramSet As ParameterSet)
        If paramSet IsNot Nothing Then
            Dim newParams As New List(Of ReportParameter)
            For Each param As Parameter In paramSet.Parameters
                newParams.Add(New ReportParameter With {.Name = param.Name, .Values = param.Values.ToArray(), .DisplayValues = param.DisplayValues.ToArray()})
            Next
            Parameters = newParams.ToArray()
        End If
    End Sub


    ''' <summary>
    ''' Writes the whole definition as XML. The StreamWriter constructor overwrites an existing
    ''' file, and the Finally block closes the writer even when serialization throws. This path does
    ''' not run PreSaveAssertions.
    ''' </summary>
    Public Sub SaveToFile(ByVal definitionFile As String)
        Dim mSerialize As New XmlSerializer(GetType(ReportDefinition))
        Dim objStream As New StreamWriter(definitionFile)
        Try
            mSerialize.Serialize(objStream, Me)
        Finally
            objStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Throws when any column name appears in both the left and measure columns. The nested loops
    ''' compare every pair, so the cost grows with the product of the two counts.
    ''' </summary>
    Private Sub PreSaveAssertions()

        For Each leftCol In LeftColumns
            For Each measureColumn In MeasureColumns
                If leftCol.Name = measureColumn.Name Then
                    Throw New ColumnInReportLeftAndMeasureColumnsException(leftCol.Name)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Checks the column names first, so nothing in the workbook changes if they clash. The XML is
    ''' serialized before the existing part is deleted, so a serialization error leaves the old part
    ''' in place. The workbook is typed Object, so CustomXMLParts, Add and Delete are resolved by
    ''' late binding at run time.
    ''' </summary>
    Public Sub SaveToWorkbook(ByVal workbook As Object)
        PreSaveAssertions()
        Dim mSerialize As New XmlSerializer(GetType(ReportDefinition))
        Dim objStream As New StringWriter()
        ' The existing part is looked up by the current ID, which defaults to BASE_ID & "|" &
        ' Name, the same key LoadFromWorkbook builds from a report name.
        Dim objReportCustomXMLPart As Object = GetCustomXMLPartForSerialisedXLBIObject(workbook, ID)
        mSerialize.Serialize(objStream, Me)

        If objReportCustomXMLPart IsNot Nothing Then
            objReportCustomXMLPart.Delete()
        End If
        ' The new part is added as a string; the StringWriter is closed only afterwards because
        ' its text is read here.
        workbook.CustomXMLParts.Add(objStream.ToString)
        objStream.Close()
    End Sub

    ''' <summary>
    ''' Deserializes into a separate instance, then copies each property into Me, so existing
    ''' references to this object see the loaded values. The array setters refill the existing lists
    ''' instead of replacing them. A property missing from the XML takes newDef's value, which for
    ''' styles and fonts is the constructor default.
    ''' </summary>
    Private Sub LoadFromString(ByVal xmlString As String)
        Dim mSerialize As New XmlSerializer(GetType(ReportDefinition))
        Dim objStream As New StringReader(xmlString)
        Dim newDef As ReportDefinition = CType(mSerialize.Deserialize(objStream), ReportDefinition)
        objStream.Close()

        ' If the XML had no id attribute, newDef's getter builds the ID from newDef's Name, so the
        ' copied ID still follows the BASE_ID & "|" & Name rule.
        ID = newDef.ID
        Name = newDef.Name
        CustomGroupOrderItems = newDef.CustomGroupOrderItems
        Filter = newDef.Filter
        PageField = newDef.PageField
        HorizontalGroupByColumn = newDef.HorizontalGroupByColumn
        HorizontalGroupByValues = newDef.HorizontalGroupByValues
        HorizontalGroupByDisplayValues = newDef.HorizontalGroupByDisplayValues
        Font = newDef.Font
        GroupDataBlockStyle = newDef.GroupDataBlockStyle
        GroupSubtotalStyle = newDef.GroupSubtotalStyle
        IdentifierColumn = newDef.IdentifierColumn
        LeftColumns = newDef.LeftColumns
        MeasureColsStyle = newDef.MeasureColsStyle
        MeasureColumns = newDef.MeasureColumns
        ColumnSwitchBoard = newDef.ColumnSwitchBoard
        Variables = newDef.Variables
        ModifyRow = newDef.ModifyRow
        ' Each array setter loops over the array it is given; these copies rely on the
        ' deserialized arrays not being Nothing.
        CustomRows = newDef.CustomRows
        IdentifierColumns = newDef.IdentifierColumns
        VerticalGroupByColumns = newDef.VerticalGroupByColumns
        HeaderRegion = newDef.HeaderRegion
        FooterRegion = newDef.FooterRegion
        DefaultMeasureColsNumberFormat = newDef.DefaultMeasureColsNumberFormat
        ReportHeading = newDef.ReportHeading
        ReportHeadingStyle = newDef.ReportHeadingStyle
        ReportingTreeName = newDef.ReportingTreeName
        Parameters = newDef.Parameters
        SubtotalsAtBottom = newDef.SubtotalsAtBottom
        ShowDetailRows = newDef.ShowDetailRows
        ExcludeZeroDetailRows = newDef.ExcludeZeroDetailRows
    End Sub

    ''' <summary>
    ''' Looks up the part by BASE_ID, "|" and the given report name. When no part is found, nothing
    ''' is loaded and the instance keeps its current values without raising an error.
    ''' </summary>
    Public Sub LoadFromWorkbook(ByVal workbook As Object, ByVal reportName As String)
        Dim reportCustomXMLPart As Object = GetCustomXMLPartForSerialisedXLBIObject(workbook, BASE_ID & "|" & reportName)
        If reportCustomXMLPart IsNot Nothing Then
            LoadFromString(CStr(reportCustomXMLPart.XML))
        End If
    End Sub

    Public Sub LoadFromFile(ByVal definitionFile As String)
        ' Reads the whole file into memory before deserializing; a missing or unreadable file
        ' raises the usual File.ReadAllText exception.
        LoadFromString(IO.File.ReadAllText(definitionFile))
    End Sub
End Class

''' <summary>
''' Holds the name of one column to filter and the list of values kept for it; the filtering itself
''' is done outside this class.
''' </summary>
Public Class ReportFilter
    Private mstrColToFilter As String
    Private mlstFilterValues As New List(Of ReportFilterValue)

    <XmlAttribute("column")> Public Property FilterColumn() As String
        Get
            Return mstrColToFilter
        End Get
        Set(ByVal value As String)
            mstrColToFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a copy of the list; use AddFilterValue and DeleteFilterValue to change the stored
    ''' values.
    ''' </summary>
    <XmlArray("filtervalues"), XmlArrayItem("filtervalue")> Public Property FilterValues() As ReportFilterValue()
        Get
            Return mlstFilterValues.ToArray
        End Get
        Set(ByVal value As ReportFilterValue())
            mlstFilterValues.Clear()

            For Each val As ReportFilterValue In value
                mlstFilterValues.Add(val)
            Next
        End Set
    End Property

    Public Sub AddFilterValue(ByVal filterValue As ReportFilterValue)
        mlstFilterValues.Add(filterValue)
    End Sub

    ''' <summary>
    ''' Removes through Equals; an absent value is ignored.
    ''' </summary>
    Public Sub DeleteFilterValue(ByVal filterValue As ReportFilterValue)
        mlstFilterValues.Remove(filterValue)
    End Sub

End Class

Public Class ReportFilterValue
    Private mstrValue As String

    <XmlAttribute("value")> Public Property Value() As String
        Get
            Return mstrValue
        End Get
        Set(ByVal value As String)
            mstrValue = value
        End Set
    End Property
End Class

''' <summary>
''' One entry in a custom grouping order. ID, Type and CustomNumberFormat are saved as attributes,
''' but Name is not saved.
''' </summary>
Public Class ReportGroupOrderItem
    Private mstrID As String
    Private mstrName As String
    Private mGroupType As ReportGroupType
    Private mstrCustomNumberFormat As String

    ''' <summary>
    ''' Numbering starts at 1, so the field's default of 0 is not a member; the constructor sets
    ''' normal so that new and deserialized items start valid.
    ''' </summary>
    Public Enum ReportGroupType
        normal = 1
        spacer = 2
    End Enum

    Public Sub New()
        Type = ReportGroupType.normal
    End Sub
    <XmlAttribute("id")> Public Property ID() As String
        Get
            Return mstrID
        End Get
        Set(ByVal value As String)
            mstrID = value
        End Set
    End Property

    <XmlAttribute("type")> Public Property Type() As ReportGroupType
        Get
            Return mGroupType
        End Get
        Set(ByVal value As ReportGroupType)
            mGroupType = value
        End Set
    End Property

    <XmlAttribute("customnumberformat")> Public Property CustomNumberFormat() As String
        Get
            Return mstrCustomNumberFormat
        End Get
        Set(ByVal value As String)
            mstrCustomNumberFormat = value
        End Set
    End Property
    ''' <summary>
    ''' Marked XmlIgnore, so Name is Nothing after any load and must be filled in again by the
    ''' caller if it is needed.
    ''' </summary>
    <XmlIgnore()> Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

End Class

''' <summary>
''' A header or footer region made of an ordered list of rows, each holding its own cells.
''' </summary>
Public Class ReportRegion
    Private mlstRows As New List(Of ReportRegionRow)

    <XmlArray("rows"), XmlArrayItem("row")> Public Property Rows() As ReportRegionRow()
        Get
            Return mlstRows.ToArray
        End Get
        Set(ByVal value As ReportRegionRow())
            mlstRows.Clear()

            For Each val As ReportRegionRow In value
                mlstRows.Add(val)
            Next
        End Set
    End Property

    Public Sub AddRow(ByVal row As ReportRegionRow)
        mlstRows.Add(row)
    End Sub

    Public Sub DeleteRow(ByVal row As ReportRegionRow)
        mlstRows.Remove(row)
    End Sub

    ''' <summary>
    ''' Inserts at the anchor's index; an anchor that is not in the list gives index -1, and Insert
    ''' throws.
    ''' </summary>
    Public Sub InsertRowBefore(ByVal rowToInsert As ReportRegionRow, ByVal rowToInsertBefore As ReportRegionRow)
        mlstRows.Insert(mlstRows.IndexOf(rowToInsertBefore), rowToInsert)
    End Sub

End Class

''' <summary>
''' Holds a column name and value as attributes, plus a list of column and value pairs; how they are
''' applied is decided outside this class.
''' </summary>
Public Class ReportModifyRow
    Private mstrWhereColumn As String
    Private mstrWhereColumnValue As String
    Private mlstModifyColumns As New List(Of ReportModifyColumn)

    <XmlAttribute("wherecolumn")> Public Property WhereColumnName() As String
        Get
            Return mstrWhereColumn
        End Get
        Set(ByVal value As String)
            mstrWhereColumn = value
        End Set
    End Property

    <XmlAttribute("wherecolumnvalue")> Public Property WhereColumnValue() As String
        Get
            Return mstrWhereColumnValue
        End Get
        Set(ByVal value As String)
            mstrWhereColumnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a copy; use AddModifyColumn and DeleteModifyColumn to change the stored list.
    ''' </summary>
    <XmlArray("modifycolumns"), XmlArrayItem("modifycolumn")> Public Property ModifyColumns() As ReportModifyColumn()
        Get
            Return mlstModifyColumns.ToArray
        End Get
        Set(ByVal value As ReportModifyColumn())
            mlstModifyColumns.Clear()

            For Each val As ReportModifyColumn In value
                mlstModifyColumns.Add(val)
            Next
        End Set
    End Property

    Public Sub AddModifyColumn(ByVal modifyColumn As ReportModifyColumn)
        mlstModifyColumns.Add(modifyColumn)
    End Sub

    Public Sub DeleteModifyColumn(ByVal modifyColumn As ReportModifyColumn)
        mlstModifyColumns.Remove(modifyColumn)
    End Sub
End Class

''' <summary>
''' One column name and the value paired with it, saved as the "name" and "value" attributes.
''' </summary>
Public Class ReportModifyColumn
    Private mstrColNameToModify As String
    Private mstrColValue As String

    <XmlAttribute("name")> Public Property ColumnNameToModify() As String
        Get
            Return mstrColNameToModify
        End Get
        Set(ByVal value As String)
            mstrColNameToModify = value
        End Set
    End Property

    <XmlAttribute("value")> Public Property Value() As String
        Get
            Return mstrColValue
        End Get
        Set(ByVal value As String)
            mstrColValue = value
        End Set
    End Property
End Class

''' <summary>
''' A region row with a height and an ordered list of cells. With no Xml attributes, XmlSerializer
''' writes Cells and Height as elements named after the properties.
''' </summary>
Public Class ReportRegionRow
    Private mdblHeight As Double
    Private mlstCells As New List(Of ReportRegionCell)

    Public Property Cells() As ReportRegionCell()
        Get
            Return mlstCells.ToArray
        End Get
        Set(ByVal value As ReportRegionCell())
            mlstCells.Clear()

            For Each val As ReportRegionCell In value
                mlstCells.Add(val)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Height is a Double that defaults to 0 when not set; no unit is fixed by this class.
    ''' </summary>
    Public Property Height() As Double
        Get
            Return mdblHeight
        End Get
        Set(ByVal value As Double)
            mdblHeight = value
        End Set
    End Property

    Public Sub AddCell(ByVal cell As ReportRegionCell)
        mlstCells.Add(cell)
    End Sub

    Public Sub RemoveCell(ByVal cell As ReportRegionCell)
        mlstCells.Remove(cell)
    End Sub

    ''' <summary>
    ''' Inserts at the anchor's index; if the anchor is not among the cells, IndexOf returns -1 and
    ''' Insert throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub InsertCellBefore(ByVal cellToInsert As ReportRegionCell, ByVal cellToInsertBefore As ReportRegionCell)
        mlstCells.Insert(mlstCells.IndexOf(cellToInsertBefore), cellToInsert)
    End Sub

End Class
