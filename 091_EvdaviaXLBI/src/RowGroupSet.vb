' Keeps a set of row groups for a workbook data sheet: data groups, which the constructor can seed
' from the distinct values of a group-by column, and calc groups whose calculations combine other
' groups. The constructor first restores saved state from an XML part stored in the workbook,
' found by ID, and falls back to a side XML file. Both sources pass through XmlSerializer and
' LoadFromString into the property setters, and Save and SaveToFile write the same form back. For
' a report, ReportDataGroups narrows the data groups by the report filter, and ReportCalcGroups
' keeps calc groups whose dependencies survive; both go through CalcGroupParser over one combined
' list of all groups.
Imports System.IO


''' <summary>
''' The class is its own XML root, so XmlSerializer needs the parameterless constructor and the
''' public read/write properties below; only ID, GroupByColumn, DataGroups and CalcGroups are
''' written.
''' </summary>
<System.Xml.Serialization.XmlRoot("rowgroupset")>
Public Class RowGroupSet
    Private mobjWB As Object
    Private mstrID As String
    Private mstrDataSheetName As String
    Private mstrRowGroupSetXMLFile As String
    Private mstrWBPath As String
    Private mstrGroupByCol As String
    ''' <summary>
    ''' Set only when LoadFromWorkbook finds a stored XML part; the constructor uses it to decide
    ''' whether to read the side XML file.
    ''' </summary>
    Private mblnLoadedFromWB As Boolean
    Private mlstDataGroups As New List(Of DataGroup)
    Private mlstCalcGroups As New List(Of CalcGroup)
    Private mobjCS As ColumnSet
    Private mType As RowGroupSetTypes = Evdavia.XLBI.RowGroupSet.RowGroupSetTypes.worksheet

    ''' <summary>
    ''' Used by XmlSerializer in LoadFromString; objects built here have no workbook, so Save cannot
    ''' run on them.
    ''' </summary>
    Public Sub New()
        ' nothing to do
    End Sub


    Public Enum RowGroupSetTypes
        worksheet
        inmemdw
    End Enum

    Public Sub New(theBook As Object, dataSheetName As String, Optional colToGroupBy As String = "")

        Dim lstDistinctValues As New List(Of String)

        ' Removing the file name from the full name leaves the folder with its trailing separator,
        ' which is then used as a prefix.
        mstrWBPath = Replace(theBook.FullName, theBook.Name, "")  ' get the path to the workbook
        ' Takes the text before the first dot of the workbook name, e.g. workbook Sales.xlsm
        ' grouped by Region gives Sales_rowgroupset_Region.xml in the workbook folder; with no
        ' group column it gives Sales_rowgroupset.xml.
        mstrRowGroupSetXMLFile = mstrWBPath & Split(theBook.Name, ".")(0) & "_rowgroupset" & IIf(colToGroupBy <> "", "_", "") & colToGroupBy & ".xml"
        ' Must be set before LoadFromWorkbook, because that call reads ID, and the ID getter
        ' caches BaseID|GroupByColumn on its first read.
        GroupByColumn = colToGroupBy
        '' load with saved xml settings
        LoadFromWorkbook(theBook)

        mobjCS = New ColumnSet(theBook, dataSheetName)

        ' The side file is read only when no workbook part was found, so a part stored in the
        ' workbook always takes precedence.
        If mblnLoadedFromWB = False And IO.File.Exists(mstrRowGroupSetXMLFile) Then  ' no luck - check the XML file ? - remove this once only load from workbook
            LoadFromString(System.IO.File.ReadAllText(mstrRowGroupSetXMLFile))
        End If

        If GroupByColumn <> "" Then

            ' For an in-memory data source no distinct values are read, so the loop below adds
            ' nothing; only the INFO group is added, and only once.
            If mobjCS.DataSourceType = ColumnSet.DataSourceTypes.inmemdw Then

                Dim aDG As New DataGroup With {.ID = "INFO", .Name = "Please use RowSet from now on - RowGroupSet is being phased out", .Type = "data"}
                If Not mlstDataGroups.Exists(Function(grp) grp.ID = aDG.ID) Then
                    mlstDataGroups.Add(aDG)
                End If

            Else
                lstDistinctValues = modExcelUtilities.GetDistinctRangeColumn1Values(theBook, dataSheetName, GroupByColumn, 1L)
            End If


            For Each distinctVal In lstDistinctValues
                Dim safeID As String = SafeIDMaker.GetSafeID(distinctVal)

                ' Matching is by exact, case-sensitive Name, so groups restored from XML keep
                ' their IDs and only values not seen before get new groups with IDs from
                ' SafeIDMaker.
                If (From grp In mlstDataGroups
                    Where grp.Name = distinctVal).Count =
                0 Then
                    mlstDataGroups.Add(New DataGroup With {.Name = distinctVal, .ID = safeID})
                End If
            Next
        End If
        ' Save relies on mobjWB, and only this constructor assigns it.
        mobjWB = theBook
        mstrDataSheetName = dataSheetName
    End Sub

    Public Sub LoadFromWorkbook(workbook As Object)
        Dim objCustomXMLPart As Object
        '' Find the xml part object we saved into the workbook
        objCustomXMLPart = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(workbook, ID)
        If objCustomXMLPart IsNot Nothing Then
            LoadFromString(objCustomXMLPart.XML)
            mblnLoadedFromWB = True
        End If
    End Sub

    ''' <summary>
    ''' Copies state through the property setters rather than the fields, so the CalcGroups setter
    ''' also attaches the parse listener to each restored calc group.
    ''' </summary>
    Private Sub LoadFromString(xmlString As String)
        Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(RowGroupSet))
        Dim strReader As New StringReader(xmlString)

        Dim rowGroupSetObj = CType(xmlSerializer.Deserialize(strReader), Evdavia.XLBI.RowGroupSet)
        strReader.Close()

        ' now use it to seed our returnObject
        ID = rowGroupSetObj.ID
        DataGroups = rowGroupSetObj.DataGroups
        CalcGroups = rowGroupSetObj.CalcGroups
        GroupByColumn = rowGroupSetObj.GroupByColumn
    End Sub

    <System.Xml.Serialization.XmlIgnore>
    Public ReadOnly Property BaseID As String
        Get
            Return "bbeb29c0-5b20-4e08-b7f4-d07efce6c45f"
        End Get
    End Property

    ''' <summary>
    ''' When no ID was given, the getter builds one from BaseID and the group column, e.g.
    ''' BaseID|Region, and keeps it; later changes to GroupByColumn do not alter a cached ID.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute("id")>
    Public Property ID As String
        Get
            If String.IsNullOrEmpty(mstrID) Then
                mstrID = BaseID & "|" & GroupByColumn
            End If
            Return mstrID
        End Get
        Set
            mstrID = Value
        End Set

    End Property
    <System.Xml.Serialization.XmlAttribute("groupbycolumn")>
    Public Property GroupByColumn As String
        Get
            Return mstrGroupByCol
        End Get
        Set(value As String)
            mstrGroupByCol = value
        End Set

    End Property

    <System.Xml.Serialization.XmlArray("datagroups")>
    <System.Xml.Serialization.XmlArrayItem("group")>
    Public Property DataGroups As DataGroup()
        Get
            Return mlstDataGroups.ToArray()
        End Get

        Set(ByVal value As DataGroup())
            mlstDataGroups.Clear()
            For Each vItem In value
                mlstDataGroups.Add(vItem)
            Next

        End Set
    End Property

    ''' <summary>
    ''' Default property: returns the data groups that have at least one sheet row whose
    ''' filter-column value is one of the report's filter values, in order of first appearance; with
    ''' no filter or no filter values it returns every data group.
    ''' </summary>
    Default Public ReadOnly Property ReportDataGroups(theBook As Object, dataSheetName As String, report As ReportDefinition) As DataGroup()
        Get
            Try

                Dim lstReportDataGroups As New List(Of DataGroup)
                Dim objRecordsetSheet = theBook.Worksheets(dataSheetName)
                Dim iGroupByColumnNum As Long
                Dim iGroupFilterColumnNum As Long
                Dim iRowSetMaxNumRows As Long
                Dim arrGroupByValues
                Dim arrFilterColumnValues
                Dim iIndex As Long

                If report.Filter Is Nothing Then
                    Return Me.DataGroups
                End If

                If report.Filter.FilterValues Is Nothing Then
                    Return Me.DataGroups
                End If

                If report.Filter.FilterValues.Length = 0 Then
                    Return Me.DataGroups
                End If

                ' Data is read from row 2 down to the last used row, so row 1 is treated as a
                ' header.
                iRowSetMaxNumRows = GetUsedRowsIncludingUnusedFirstRows(objRecordsetSheet)

                iGroupByColumnNum = objRecordsetSheet.Range(GroupByColumn).Column
                iGroupFilterColumnNum = objRecordsetSheet.Range(report.Filter.FilterColumn).Column

                ' Excel returns a multi-cell range value as a two-dimensional array indexed (row,
                ' column), so both columns are read once and paired by the same row index.
                arrGroupByValues = objRecordsetSheet.Range(objRecordsetSheet.Cells(2, iGroupByColumnNum), objRecordsetSheet.Cells(iRowSetMaxNumRows, iGroupByColumnNum)).Value
                arrFilterColumnValues = objRecordsetSheet.Range(objRecordsetSheet.Cells(2, iGroupFilterColumnNum), objRecordsetSheet.Cells(iRowSetMaxNumRows, iGroupFilterColumnNum)).Value


                If arrGroupByValues IsNot Nothing And arrFilterColumnValues IsNot Nothing Then
                    For iIndex = LBound(arrGroupByValues) To UBound(arrGroupByValues)
                        Dim groupByValue As String = arrGroupByValues(iIndex, 1)
                        Dim filterColumnValue As String = arrFilterColumnValues(iIndex, 1)
                        Dim isFilterValueInReportFilterValues As Boolean = False
                        Dim isGroupByValueAnExistingDataGroup As Boolean = False
                        Dim matchingDataGroup As DataGroup = Nothing

                        ' Rows with an empty group-by cell are skipped.
                        If groupByValue IsNot Nothing Then
                            Dim objReportFilterValue As ReportFilterValue
                            For Each objReportFilterValue In report.Filter.FilterValues
                                If objReportFilterValue.Value = filterColumnValue Then
                                    isFilterValueInReportFilterValues = True
                                    Exit For
                                End If
                            Next

                            Dim objDataGroup As DataGroup
                            For Each objDataGroup In Me.DataGroups
                                ' Name matching here ignores case, unlike the constructor.
                                ' Example: rows (North, Open), (north, Open), (South, Closed) with
                                ' filter value Open give only the North group, once, because
                                ' IndexOf stops a second add.
                                If objDataGroup.Name.ToUpper = groupByValue.ToUpper Then
                                    isGroupByValueAnExistingDataGroup = True
                                    matchingDataGroup = objDataGroup
                                    Exit For
                                End If
                            Next

                            If isFilterValueInReportFilterValues And isGroupByValueAnExistingDataGroup Then     ' Both values exist, so add distinct groups to the list
                                If lstReportDataGroups.IndexOf(matchingDataGroup) < 0 Then
                                    lstReportDataGroups.Add(matchingDataGroup)
                                End If
                            End If
                        End If
                    Next
                End If
                Return lstReportDataGroups.ToArray()
            Catch ex As Exception   ' not sure I want to catch exception here and just return the DataGroups. - I think the exception needs to bubble up to get resolved on the sheets.
                ' Any failure while reading the sheet, such as an invalid column reference,
                ' returns the full unfiltered set rather than raising.
                Return Me.DataGroups
            End Try
        End Get
    End Property

    <System.Xml.Serialization.XmlArray("calcgroups")>
    <System.Xml.Serialization.XmlArrayItem("group")>
    Public Property CalcGroups As CalcGroup()
        Get
            Return mlstCalcGroups.ToArray()
        End Get

        Set(ByVal value As CalcGroup())
            mlstCalcGroups.Clear()
            For Each vItem In value
                AddHandler vItem.BeforeSettingCalc_Parse, AddressOf BeforeCalcSetListener
                mlstCalcGroups.Add(vItem)

            Next
        End Set
    End Property

    ''' <summary>
    ''' Runs two passes. The first keeps a calc group only when every data group the parser finds in
    ''' its calculation is in ReportDataGroups. The second keeps only those first-pass groups whose
    ''' calc-group dependencies are also in the first-pass list, and returns that result.
    ''' </summary>
    Public ReadOnly Property ReportCalcGroups(theBook As Object, dataSheetName As String, report As ReportDefinition) As CalcGroup()
        Get
            Dim lstReportCalcGroups As New List(Of CalcGroup)
            Dim lstBadCalcGroups As New List(Of CalcGroup)
            Dim lstReportDataGroups = ReportDataGroups(theBook, dataSheetName, report)
            ' Dependencies are resolved against all groups, not only the report's groups, so a
            ' calc that refers to a filtered-out data group is still found and can be dropped.
            Dim lstAllGroups As New List(Of RowGroupBase)  ' need to add data groups and calc groups to same list so can parse requested calc groups

            For Each objDataGroup In DataGroups
                lstAllGroups.Add(objDataGroup)
            Next

            For Each objCalcGroup In CalcGroups
                lstAllGroups.Add(objCalcGroup)
            Next

            ' Example: report data groups [A] with calcs C1 = A+B and C2 = A*2; C1 is dropped
            ' because B is missing, and C2 is kept.
            For Each objCalcGroup In CalcGroups
                Dim objParseCalcGroup As New CalcGroupParser(lstAllGroups)
                Dim lstResultDependantGroups As List(Of RowGroupBase)
                Dim blnBadCalc As Boolean = False
                lstResultDependantGroups = objParseCalcGroup(objCalcGroup.Calculation)
                For Each rowGroup As RowGroupBase In lstResultDependantGroups
                    If TypeOf rowGroup Is DataGroup Then
                        Dim objRowGroup = CType(rowGroup, DataGroup)
                        If Array.IndexOf(lstReportDataGroups, objRowGroup) < 0 Then ' we have found a data group in the main calc list that isn't in the data group list (for this filter value) 
                            blnBadCalc = True
                            Exit For
                        End If
                    End If
                Next

                If Not blnBadCalc Then
                    lstReportCalcGroups.Add(objCalcGroup)
                End If
            Next

            ' Example: if C4's dependency list holds C1 and A, it passes the first pass, but this
            ' pass drops it because C1 is not in lstReportCalcGroups.
            For Each objCalcGroup In lstReportCalcGroups
                Dim objParseCalcGroup As New CalcGroupParser(lstAllGroups)
                Dim lstResultDependantGroups As List(Of RowGroupBase)
                Dim blnBadCalc As Boolean = False
                lstResultDependantGroups = objParseCalcGroup(objCalcGroup.Calculation)
                For Each rowGroup As RowGroupBase In lstResultDependantGroups
                    If TypeOf rowGroup Is CalcGroup Then
                        Dim objRowGroup = CType(rowGroup, CalcGroup)
                        If lstReportCalcGroups.IndexOf(objRowGroup) < 0 Then ' we have found a calc group in the valid calc list that isn't in the main calc list (for this filter value) 
                            blnBadCalc = True
                            Exit For
                        End If
                    End If
                Next

                If Not blnBadCalc Then
                    lstBadCalcGroups.Add(objCalcGroup)
                End If
            Next
            Return lstBadCalcGroups.ToArray
        End Get
    End Property


    Public Function GetNewDataColumn() As StaticColumn
        Return New StaticColumn
    End Function

    Public Function GetNewCalcColumn() As CalcColumn
        Return New CalcColumn
    End Function

    ''' <summary>
    ''' Adds the group without checking for a duplicate name or ID.
    ''' </summary>
    Public Sub AddDataGroup(dataGroup As DataGroup)
        mlstDataGroups.Add(dataGroup)
    End Sub

    Public Sub AddCalculatedGroup(calculatedGroup As CalcGroup)

        ' The listener must be attached before the calc group is stored, so later changes to its
        ' calculation are parsed against this set's groups.
        AddHandler calculatedGroup.BeforeSettingCalc_Parse, AddressOf BeforeCalcSetListener
        mlstCalcGroups.Add(calculatedGroup)
    End Sub

    ''' <summary>
    ''' Parses every calc group's calculation and compares the groups it refers to with the given
    ''' group by ID, not by reference.
    ''' </summary>
    Private Function IsGroupUsedInAnyCalc(group As RowGroupBase) As Boolean
        Dim lstRowGroups As New List(Of RowGroupBase)

        For Each objDG In Me.mlstDataGroups
            lstRowGroups.Add(objDG)
        Next

        For Each objRG In Me.mlstCalcGroups
            lstRowGroups.Add(objRG)
        Next

        'create calc parser
        Dim objCalcGroupParser As New CalcGroupParser(lstRowGroups)

        'loop over the calcgroups, using parser to parse calcs returning used groups
        For Each objCG In Me.mlstCalcGroups
            Dim lstResultGroups As List(Of RowGroupBase) = objCalcGroupParser(objCG.Calculation)

            For Each objRBG In lstResultGroups
                If objRBG.ID = group.ID Then
                    Return True
                End If
            Next
        Next

        Return False

    End Function

    ''' <summary>
    ''' Parses one calculation against every data and calc group in the set; BeforeCalcSetListener
    ''' uses it to fill the result passed back to a calc group.
    ''' </summary>
    Public Function ParseCalculation(calculation As String) As ExpressionParser.ParseResult

        Dim lstRowGroups As New List(Of RowGroupBase)
        For Each objDG In Me.mlstDataGroups   ' need to create one list of the data and calc groups to allow parsing of calcs referencing other calcs
            lstRowGroups.Add(objDG)
        Next

        For Each objCG In Me.mlstCalcGroups
            lstRowGroups.Add(objCG)
        Next

        Dim objCalcGroupParser As New CalcGroupParser(lstRowGroups)

        Return objCalcGroupParser.Parse(calculation)

    End Function

    Public Sub DeleteDataGroup(dataGroupToRemove As DataGroup)
        Dim foundObj As DataGroup = Nothing

        ' Finds the first data group with exactly the same name, compared with case, and removes
        ' that instance; if none matches it throws a localized error.
        For Each vItem In mlstDataGroups
            If vItem.Name = dataGroupToRemove.Name Then ' need a better find
                foundObj = vItem
                Exit For
            End If
        Next

        If foundObj Is Nothing Then
            Throw New Exception(LangResource.GetResValue("DALBENO_ROWGROUPSET_DELETEDATAGROUP_DATA_GROUP_NOT_FOUND", "Data group to delete not found"))
        End If

        mlstDataGroups.Remove(foundObj)
    End Sub

    Public Sub DeleteCalcGroup(groupToRemove As CalcGroup)

        ' A calc group referred to by any calculation cannot be removed; if the group is not in
        ' the set, Remove leaves the list unchanged.
        If IsGroupUsedInAnyCalc(groupToRemove) Then
            Throw New Exception(LangResource.GetResValue("DALBENO_ROWGROUPSET_DELETECALCGROUP_CANT_REMOVE_GROUP", "Can't remove this group as it is used in a calculation"))
        End If

        mlstCalcGroups.Remove(groupToRemove)
    End Sub

    ''' <summary>
    ''' Writes the side XML file whose path the constructor built, replacing any existing file; the
    ''' Finally block closes the writer even when serialization fails.
    ''' </summary>
    Public Sub SaveToFile()
        Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(RowGroupSet))
        Dim objWriter As New StreamWriter(mstrRowGroupSetXMLFile)
        Try
            xmlSerializer.Serialize(objWriter, Me)
        Finally
            objWriter.Close()
        End Try
    End Sub

    Public Sub Save()
        Dim xmlSerializer As New Xml.Serialization.XmlSerializer(GetType(RowGroupSet))
        Dim objStringWriter As New StringWriter
        Dim objCustomXMLPart As Object

        '' Delete our xml part object we saved into the workbook as an xmlpart
        objCustomXMLPart = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(mobjWB, ID)
        ' Serializing before the old part is deleted means a serialization error leaves the
        ' previously stored part in the workbook.
        xmlSerializer.Serialize(objStringWriter, Me)
        If Not objCustomXMLPart Is Nothing Then
            objCustomXMLPart.Delete()
        End If
        ' The new part replaces the deleted one, and LoadFromWorkbook finds it by the same ID when
        ' the workbook is next opened.
        mobjWB.CustomXMLParts.Add(objStringWriter.ToString)

        objStringWriter.Close()
    End Sub

    ''' <summary>
    ''' Handler for a calc group's BeforeSettingCalc_Parse event; it fills the ByRef result with a
    ''' parse against this set's current groups.
    ''' </summary>
    Friend Sub BeforeCalcSetListener(calc As String, ByRef parseResult As ExpressionParser.ParseResult)
        parseResult = ParseCalculation(calc)
    End Sub

    ''' <summary>
    ''' Splits a calculation into tokens, then swaps each group ID token for its group object; an
    ''' empty calculation returns an empty list.
    ''' </summary>
    Public Function GetCalculationElements(calculation As String) As List(Of Object)

        Dim lstParseElements As New List(Of Object)
        Dim strCalc As String = calculation
        Dim elementIndex As Int64 = 0
        Dim elements = {"+", "-", "/", "*", "(", ")"}
        Dim elementBuild As String = "" ' build up string usually a cell reference

        ' Spaces are removed first, so they never break or separate tokens.
        strCalc = Replace(strCalc, " ", "")

        For elementIndex = 0 To strCalc.Length - 1 ' align our index to the array !!!
            Dim [char] As String = strCalc.Chars(elementIndex)
            ' Each operator or bracket ends the text collected so far and becomes its own token.
            ' Example: A + 2*(B) becomes A, +, 2, *, (, B, ).
            If Array.IndexOf(elements, [char]) >= 0 Then ' found an operator so save previous elementbuild
                If elementBuild <> "" Then
                    lstParseElements.Add(elementBuild)
                End If
                lstParseElements.Add([char])
                elementBuild = ""
            Else
                elementBuild = elementBuild & [char]
                ' Text that runs to the end of the string has no closing operator, so it is added
                ' here; e.g. in A+B the B is added at the last index.
                If elementIndex = strCalc.Length - 1 Then ' last char
                    lstParseElements.Add(elementBuild)
                End If
            End If
        Next

        'now check each element and if it's a group then get rid of it and replace with the object

        For elementIndex = 0 To lstParseElements.Count - 1
            Dim [char] As String = lstParseElements(elementIndex)
            If Array.IndexOf(elements, [char]) < 0 Then ' only if it's a group or value
                ' Numeric tokens stay strings. Tokens that match no group ID, ignoring case, also
                ' stay strings.
                If Not IsNumeric([char]) Then  ' it's a group
                    For Each vDataGroup As DataGroup In DataGroups
                        If vDataGroup.ID.ToUpper = [char].ToUpper Then
                            lstParseElements(elementIndex) = vDataGroup
                            Exit For
                        End If
                    Next

                    ' Calc groups are checked after data groups using the same token text, so if a
                    ' data group and a calc group share an ID, the calc group is the one placed in
                    ' the list.
                    For Each vCalcGroup In CalcGroups
                        If vCalcGroup.ID.ToUpper = [char].ToUpper Then
                            lstParseElements(elementIndex) = vCalcGroup
                            Exit For
                        End If
                    Next

                End If
            End If
        Next

        Return lstParseElements

    End Function

End Class
