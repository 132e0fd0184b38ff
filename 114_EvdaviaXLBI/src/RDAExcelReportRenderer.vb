' Holds the state for writing a report into an Excel sheet: the workbook and target sheet as
' late-bound objects, the report definition, column and row sets, and the sheet row positions that
' later steps read. Steps that insert rows (RenderReportParameters, RenderColumnRDAMetaData) shift
' the row-group coordinates, HeadingRow and DataStartRow by the number of rows inserted, so
' positions kept anywhere else would go stale. Every parameter value cell gets a named range, and
' its name is recorded so RemoveParameterNamedRanges can delete it. HideColumnRDAMetaData hides
' the block that RenderColumnRDAMetaData recorded, and HideHiddenRows needs DataStartRow to be
' final.
Imports ValmeVex.Data.MemoryDB
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge
Imports ALToolsSDK
Imports ValmeVex.OLEDBManaged.MD.Constants
Imports Sage.RDA.Cql.Data
Imports System.Collections.Generic
Imports Evdavia.NET.Publishing
Imports Evdavia.NET.ReportingTrees
Partial Public Class RDAExcelReportRenderer
#Region "Member Variables"
    'no scope = private
    Dim mobjWB As Object 'As Microsoft.Office.Interop.Excel.Workbook
    Dim mstrReportName As String
    Dim mobjReportDef As New ReportDefinition
    Dim mobjCS As ColumnSet
    Dim mobjRST As RowSet
    Dim mobjParamSet As ParameterSet
    Dim mobjRSMaster As RowSet
    ''' <summary>
    ''' Typed as Object, so every call on the sheet is resolved at run time, and a misspelled member
    ''' fails only when that line runs.
    ''' </summary>
    Dim mobjSheetTarget As Object 'As Microsoft.Office.Interop.Excel.Sheet
    Dim mobjRenderCols As RDARenderColumns 'set of pivot table columns
    ''' <summary>
    ''' Written by the UsedRows setter only; the UsedRows getter reads the sheet itself and never
    ''' returns this field.
    ''' </summary>
    Dim mlngUsedRows As Long
    Dim mlngColHeadingRow As Long
    ''' <summary>
    ''' Row of the first data row; each insert above the data adds the inserted count to it.
    ''' </summary>
    Dim mlngDataStartRow As Long
    ''' <summary>
    ''' First row of the static-column value block; it stays 0 until RenderColumnRDAMetaData inserts
    ''' that block, and HideColumnRDAMetaData does nothing while it is 0.
    ''' </summary>
    Dim mlngColumnValuesStartRow As Long
    Dim mlngMaxNumberOfColumnValues As Long
    Dim mlngHorizontalGroupByColumnValuesRow As Long
    Dim mlngPageFieldRow As Long
    Dim mlstRenderColumns As System.Collections.Generic.List(Of RDARenderColumn)
    Dim mblnSubTotalsAtBottom As Boolean = False 'running this flag down the stack, towards the core recursive method for rendering, is one of the few ways to do this.
    Dim mobjRowGroupCoords As RowGroupCoordinates
    Dim mstrSteps As String = ""
    Dim mlngTotalTicks As Long
    Dim mblnFreezePanes As Boolean = True
    ''' <summary>
    ''' Keeps the caller's list object, not a copy, so later changes the caller makes to it are seen
    ''' by this renderer.
    ''' </summary>
    Public Sub SetPageFieldValues(ByVal pageFieldValues As List(Of String))
        mlstPageFieldValues = pageFieldValues
    End Sub
    Public Property FreezePanes As Boolean
        Get
            Return mblnFreezePanes
        End Get
        Set(ByVal value As Boolean)
            mblnFreezePanes = value
        End Set
    End Property
    Friend Property SubtotalsAtBottom() As Boolean
        Get
            Return mblnSubTotalsAtBottom
        End Get
        Set(ByVal Value As Boolean)
            mblnSubTotalsAtBottom = Value
        End Set
    End Property
    Friend Property ShowDetail As Boolean
    Public Property SuppressShowDetail As Boolean = False
    Private Property HeadingRow() As Long
        Get
            Return mlngColHeadingRow
        End Get
        Set(ByVal value As Long)
            mlngColHeadingRow = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the absolute number of the last used row, because UsedRange need not start at row 1.
    ''' For a used range of B3:D7, Rows.Count is 5 and Rows(5).Row is 7.
    ''' </summary>
    Private Property UsedRows() As Long
        Get
            If mobjSheetTarget.UsedRange.Rows.Count > 0 Then
                Return mobjSheetTarget.UsedRange.Rows(mobjSheetTarget.UsedRange.Rows.Count).Row
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Long)
            mlngUsedRows = value
        End Set
    End Property
    Private Property DataStartRow() As Long
        Get
            Return mlngDataStartRow
        End Get
        Set(ByVal value As Long)
            mlngDataStartRow = value
        End Set
    End Property
    Private Property HorizontalGroupByColumnValuesRow()
        Get
            Return mlngHorizontalGroupByColumnValuesRow
        End Get
        Set(ByVal value)
            mlngHorizontalGroupByColumnValuesRow = value
        End Set
    End Property
    Private Property ColumnValuesStartRow() As Long
        Get
            Return mlngColumnValuesStartRow
        End Get
        Set(ByVal value As Long)
            mlngColumnValuesStartRow = value
        End Set
    End Property
    Private Property MaxNumberOfColumnValues() As Long
        Get
            Return mlngMaxNumberOfColumnValues
        End Get
        Set(ByVal value As Long)
            mlngMaxNumberOfColumnValues = value
        End Set
    End Property
    Private Property PageFieldRow() As Long
        Get
            Return mlngPageFieldRow
        End Get
        Set(ByVal value As Long)
            mlngPageFieldRow = value
        End Set
    End Property
    ''' <summary>
    ''' Reads through mobjRenderCols, so the render columns must be built before this is used.
    ''' </summary>
    Private ReadOnly Property FirstMeasureColumnNumber() As Long
        Get
            Return mobjRenderCols.FirstMeasureColumn.ColumnNumber
        End Get
    End Property
    Private ReadOnly Property LastMeasureColumnNumber() As Long
        Get
            Return mobjRenderCols.LastMeasureColumn.ColumnNumber
        End Get
    End Property
    Public ReadOnly Property RunInfo() As String
        Get
            Return mstrSteps
        End Get
    End Property
    Dim mblnDontNameSheetsForReportingTrees As Boolean
    Dim marrReportHeadings() As String
    Dim mstrCustomRuntimeHeaderAddOn As String = ""
    Dim mstrCustomFilterColumnNamedRange As String = "" 'e.g. GxApplicability
    Dim mlstCustomFilterColumnValuesToFilter As List(Of String) 'e.g. AP/BG/EV
    Dim mlstParameterNamedRanges As New List(Of KeyValuePair(Of String, String)) 'All param named ranges we added to the workbook, so that they can be removed again - KeyValuePair.Key = namedrange name, KeyValuePair.Value = parameter name
    Dim mlstPageFieldValues As New List(Of String) 'The values the user picked for page fields.
    Dim mobjRowTree As New Tree(Of KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String))) 'We build this up in RDAPROSUBS_Recursive.vb\SortRowsetInDimensionalOrderIntoRowTree
    Dim mdictParamNamedRanges As New Dictionary(Of String, Tuple(Of Integer, Integer, String))
#End Region
#Region "ConstantsAndEnums"
    Const REPORTINGTREE_FILE_EXTENSION = ".tre"
    Const DISTRIBUTIONDIRECTIVE_FILE_EXTENSION = ".rul"
    Const REPUNIT_DISTRIBUTION_DIRECTIVE_DELIM = ";"
#End Region
#Region "ProgressEvents"
    ''' <summary>
    ''' If this constant value changes, it must also be changed in any other VBA implementations of it in file RDA_PivotTable.bas
    ''' </summary>
    ''' <remarks></remarks>
    Const PIVOTTABLE_ALLWORD_MULTILANGUAGE_NAMED_RANGE As String = "XLGENIE_GLOBAL_PIVOT_ALLWORD"
    Public Event Progress As ProgressEventHandler
    Public Event ProgressDescription As ProgressDescriptionEventHandler
#End Region
    Property OutofProcessInvoker() As Boolean
#Region "Public Methods"
    ''' <summary>
    ''' Appends ".rul" unless the name already ends with it, and returns null or empty names
    ''' unchanged. "North" gives "North.rul" and "North.rul" stays as it is; the EndsWith check is
    ''' case-sensitive, so "North.RUL" becomes "North.RUL.rul".
    ''' </summary>
    Private Function GetDirectiveFileNameFromName(ByVal directiveName As String)
        If String.IsNullOrEmpty(directiveName) Then
            Return directiveName
        End If
        If Not directiveName.EndsWith(DISTRIBUTIONDIRECTIVE_FILE_EXTENSION) Then
            Return directiveName & DISTRIBUTIONDIRECTIVE_FILE_EXTENSION
        Else
            Return directiveName
        End If
    End Function
#End Region
#Region "Selecting Parameter Values"
    ''' <summary>
    ''' Returns the first report parameter whose name matches, ignoring case through ToUpper. It
    ''' returns Nothing for an empty name or when nothing matches, and skips parameters with empty
    ''' names. mobjReportDef.Parameters must not be Nothing here.
    ''' </summary>
    Private Function GetReportParameterByName(ByVal parameterName As String) As ReportParameter
        If String.IsNullOrEmpty(parameterName) Then
            Return Nothing
        End If
        For Each param As ReportParameter In mobjReportDef.Parameters
            If Not String.IsNullOrEmpty(param.Name) AndAlso param.Name.ToUpper = parameterName.ToUpper Then
                Return param
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Tests only the measure columns, using the VB Like operator, so the pattern may hold
    ''' wildcards; "Bud*" matches a column named "Budget".
    ''' </summary>
    Private Function DoesLayoutHaveAColumnNameLikeThis(ByVal columnNamePattern) As Boolean
        Dim mc As ReportColumn
        For Each mc In mobjReportDef.MeasureColumns
            If mc.Name Like columnNamePattern Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Parses instructions such as
    ''' AutoPopulateIfEmptyAndLayoutUsesAnyOfTheseColumns('Act*','Bud*',DEFAULTVALUEIFNODATAINLOOKUP:='All').
    ''' Each quoted item is a Like pattern checked against the measure columns, and the result is
    ''' True if any of them matches. The default item sets the ByRef argument to All whether or not
    ''' a column matched. Items are split on commas, so names and defaults cannot contain commas,
    ''' and an item with a leading space does not start with a quote and is ignored.
    ''' </summary>
    Private Function DoesLayoutOptionParameterHaveInstructionToAutoPopulateFromLookupIfEmptyAndDoesItApply(ByVal layoutParameter As Parameter, ByRef defaultValueIfNoDataInLookup As String) As Boolean
        Dim blnApplies As Boolean = False
        If Not String.IsNullOrEmpty(layoutParameter.LayoutGeneratorInstructions) Then
            Dim strInstructions As String = layoutParameter.LayoutGeneratorInstructions
            If strInstructions.StartsWith("AutoPopulateIfEmptyAndLayoutUsesAnyOfTheseColumns(", StringComparison.OrdinalIgnoreCase) AndAlso strInstructions.EndsWith(")") Then
                Dim strColumnList As String = strInstructions
                strColumnList = strColumnList.Substring("AutoPopulateIfEmptyAndLayoutUsesAnyOfTheseColumns(".Length)
                ' Drops the closing parenthesis, which EndsWith has already confirmed is there.
                strColumnList = strColumnList.Substring(0, strColumnList.Length - 1)
                If strColumnList.Length > 0 Then
                    For Each strItem As String In Split(strColumnList, ",")
                        If Not String.IsNullOrEmpty(strItem) Then
                            ' A length above 2 makes sure at least one character sits between the
                            ' quotes.
                            If strItem.Length > 2 AndAlso strItem.StartsWith("'") AndAlso strItem.EndsWith("'") Then
                                Dim strColumnName As String = strItem
                                strColumnName = strColumnName.Substring(1)
                                strColumnName = strColumnName.Substring(0, strColumnName.Length - 1)
                                If DoesLayoutHaveAColumnNameLikeThis(strColumnName) Then
                                    blnApplies = True
                                End If
                            ElseIf strItem.StartsWith("DEFAULTVALUEIFNODATAINLOOKUP:=", StringComparison.OrdinalIgnoreCase) AndAlso strItem.Length > "DEFAULTVALUEIFNODATAINLOOKUP:=".Length Then
                                Dim strDefaultValue As String = strItem
                                strDefaultValue = strDefaultValue.Substring("DEFAULTVALUEIFNODATAINLOOKUP:=".Length)
                                If strDefaultValue.StartsWith("'") AndAlso strDefaultValue.EndsWith("'") Then
                                    strDefaultValue = strDefaultValue.Substring(1)
                                    strDefaultValue = strDefaultValue.Substring(0, strDefaultValue.Length - 1)
                                    defaultValueIfNoDataInLookup = strDefaultValue
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return blnApplies
    End Function
    ''' <summary>
    ''' Inserts one row per layout parameter at the top of the sheet and moves every tracked row
    ''' position down by the same count. It then writes each parameter's display name and value side
    ''' by side, styles both cells and names the value cell. Values come from the report parameters,
    ''' or from the first lookup row when none were given and the parameter qualifies.
    ''' </summary>
    Private Sub RenderReportParameters()
        If mobjParamSet.Parameters IsNot Nothing Then
            modExcel.InsertMultipleRowsWithFormatCopiedFromAbove(mobjSheetTarget.Rows(1), mobjParamSet.Parameters.Length)
            ' Must use the same count as the insert so the row-group coordinates keep pointing at
            ' the same data rows.
            mobjRowGroupCoords.ShiftCoords(mobjParamSet.Parameters.Length)
            HeadingRow += mobjParamSet.Parameters.Length
            DataStartRow += mobjParamSet.Parameters.Length
            HorizontalGroupByColumnValuesRow += mobjParamSet.Parameters.Length
            Dim intRow As Integer = 0
            Dim objStyle As New StyleInfo
            Dim blnNoParameterValues As Boolean = False
            Dim bAddValues As Boolean = False
            Dim objReportParam As ReportParameter = Nothing
            objStyle.Color = "#4D4F53"
            objStyle.Font = "name:Segoe UI;size:10"
            objStyle.HAlign = "left"
            Dim strHorizontalGroupByColumnName As String = ""
            If mobjReportDef.HorizontalGroupByColumn IsNot Nothing Then
                strHorizontalGroupByColumnName = mobjReportDef.HorizontalGroupByColumn.Name
            End If
            ' True when no report parameter carries any value. In that case lookup population
            ' applies to mandatory parameters and to parameters whose layout instructions apply;
            ' otherwise it applies only to parameters left empty whose instructions apply.
            If mobjReportDef.Parameters Is Nothing OrElse mobjReportDef.Parameters.Length = 0 Then
                blnNoParameterValues = True
            Else
                blnNoParameterValues = True
                For Each rp As ReportParameter In mobjReportDef.Parameters
                    If rp.Values IsNot Nothing AndAlso rp.Values.Length > 0 Then
                        blnNoParameterValues = False
                        Exit For
                    End If
                Next
            End If
            ' Parameter rows start below the report headings: with 2 headings intRow starts at 2
            ' and the first parameter goes to sheet row 3.
            If marrReportHeadings IsNot Nothing Then
                intRow = marrReportHeadings.Length
            End If
            For Each param As Parameter In mobjParamSet.Parameters
                bAddValues = False
                ' The parameter that names the horizontal group-by column is not written; the
                ' comparison is case-sensitive.
                If strHorizontalGroupByColumnName <> param.Name Then
                    Dim strValue As String = ""
                    Dim strDefaultValue As String = Nothing
                    If blnNoParameterValues Then
                        If param.Lookup IsNot Nothing AndAlso param.Lookup.Type <> ParameterLookup.LookupTypes.NOTSPECIFIED Then
                            If param.IsMandatory Then
                                bAddValues = True
                            ElseIf DoesLayoutOptionParameterHaveInstructionToAutoPopulateFromLookupIfEmptyAndDoesItApply(param, strDefaultValue) Then
                                bAddValues = True
                            End If
                        End If
                    Else
                        objReportParam = GetReportParameterByName(param.Name)
                        If objReportParam IsNot Nothing Then
                            If objReportParam.Values IsNot Nothing AndAlso objReportParam.Values.Length > 0 Then
                                strValue = String.Join(",", objReportParam.Values)
                            ElseIf param.Lookup IsNot Nothing AndAlso param.Lookup.Type <> ParameterLookup.LookupTypes.NOTSPECIFIED AndAlso DoesLayoutOptionParameterHaveInstructionToAutoPopulateFromLookupIfEmptyAndDoesItApply(param, strDefaultValue) Then
                                bAddValues = True
                            End If
                        End If
                    End If
                    Dim mnr As String 'miu named range
                    Dim objResultSet As ValmeVex.Data.MemoryDB.IResultSet
                    If bAddValues Then
                        objResultSet = param.Lookup.GetLookupData().ResultSet
                        If objResultSet IsNot Nothing AndAlso objResultSet.Rows.Count > 0 Then
                            ' Passes a one-element index array holding 0, that is, the first row
                            ' of the lookup result.
                            param.SelectValuesFromResultSet(New Integer(0) {}, objResultSet)
                            ' The display string is the fallback; if selection filled
                            ' param.Values, their comma-joined form replaces it.
                            strValue = CStr(param.DisplayValuesString)
                            If param.Values IsNot Nothing AndAlso param.Values.Count > 0 Then
                                strValue = String.Join(",", param.Values)
                            End If
                        ElseIf strDefaultValue IsNot Nothing AndAlso Not String.IsNullOrEmpty(strDefaultValue) Then
                            strValue = strDefaultValue
                        End If
                    End If
                    ' The leading apostrophe makes Excel store the text as text rather than
                    ' reading it as a number, date or formula. IIf evaluates both of its arguments
                    ' before choosing one.
                    mobjSheetTarget.Cells(intRow + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber).Value = "'" & IIf(String.IsNullOrEmpty(param.DisplayName), param.Name, param.DisplayName)
                    mobjSheetTarget.Cells(intRow + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber + 1).Value = "'" & If(strValue, "")
                    modRender.RenderDisplayStyle(mobjWB, mobjSheetTarget.Cells(intRow + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber), objStyle)
                    modRender.RenderDisplayStyle(mobjWB, mobjSheetTarget.Cells(intRow + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber + 1), objStyle)
                    mnr = GetParameterRangeName(param.Name)
                    mobjSheetTarget.Names.Add(Name:=mnr, RefersToR1C1:=mobjSheetTarget.Cells(intRow + 1, mobjRenderCols.FirstVisibleColumn.ColumnNumber + 1))
                    mlstParameterNamedRanges.Add(New KeyValuePair(Of String, String)(mnr, param.Name))
                    intRow += 1
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Two parameters whose names differ only in case map to names Excel treats as the same, since
    ''' Excel names ignore case.
    ''' </summary>
    Private Function GetParameterRangeName(ByVal parameterName As String) As String
        Return "PARAM_" & parameterName
    End Function
    ''' <summary>
    ''' Deletes each recorded name through the sheet's Names collection and then clears the list, so
    ''' a second call finds nothing to delete.
    ''' </summary>
    Private Sub RemoveParameterNamedRanges()
        Dim param As KeyValuePair(Of String, String)
        For Each param In mlstParameterNamedRanges
            mobjSheetTarget.Names(param.Key).Delete()
        Next
        mlstParameterNamedRanges.Clear()
    End Sub
#End Region
    ''' <summary>
    ''' Works in two passes. The first finds the largest number of values held by any static column;
    ''' the second inserts that many rows at the heading row and writes each column's values
    ''' downward. With static columns holding 2 and 3 values and a heading at row 5, three rows are
    ''' inserted, values fill rows 5 to 7, and the heading moves to row 8.
    ''' </summary>
    Private Sub RenderColumnRDAMetaData()
        Dim intMaxNumberOfAttributes As Integer = 0
        For Each column As RDARenderColumn In mobjRenderCols.ColumnList
            If column.NativeColumnSetColumn IsNot Nothing AndAlso
                TypeOf column.NativeColumnSetColumn Is StaticColumn Then
                Dim objStaticColumn As StaticColumn = column.NativeColumnSetColumn
                If objStaticColumn.ColumnValues IsNot Nothing AndAlso objStaticColumn.ColumnValues.Count > 0 Then
                    If objStaticColumn.ColumnValues.Count > intMaxNumberOfAttributes Then
                        intMaxNumberOfAttributes = objStaticColumn.ColumnValues.Count
                    End If
                End If
            End If
        Next
        If intMaxNumberOfAttributes <> 0 Then
            Dim intWhichRowAreWeInsertingTheMetaDataAt As Integer = HeadingRow
            ' The insert pushes the old heading row down, so the value block takes the heading's
            ' former position.
            modExcel.InsertMultipleRowsWithFormatCopiedFromAbove(mobjSheetTarget.Rows(HeadingRow), intMaxNumberOfAttributes)
            mobjRowGroupCoords.ShiftCoords(intMaxNumberOfAttributes)
            HeadingRow += intMaxNumberOfAttributes
            DataStartRow += intMaxNumberOfAttributes
            ColumnValuesStartRow = intWhichRowAreWeInsertingTheMetaDataAt
            MaxNumberOfColumnValues = intMaxNumberOfAttributes
            ' The inserted rows copy the format from the row above, which is cleared here so the
            ' value block starts unformatted.
            mobjSheetTarget.Range(intWhichRowAreWeInsertingTheMetaDataAt & ":" & (intWhichRowAreWeInsertingTheMetaDataAt + intMaxNumberOfAttributes - 1)).ClearFormats()
            For Each column As RDARenderColumn In mobjRenderCols.ColumnList
                If column.NativeColumnSetColumn IsNot Nothing AndAlso
                    TypeOf column.NativeColumnSetColumn Is StaticColumn Then
                    Dim objStaticColumn As StaticColumn = column.NativeColumnSetColumn
                    If objStaticColumn.ColumnValues IsNot Nothing AndAlso objStaticColumn.ColumnValues.Count > 0 Then
                        Dim intRow As Integer = intWhichRowAreWeInsertingTheMetaDataAt
                        ' Rows follow the dictionary's key order, and a column with fewer values
                        ' than the largest count leaves its lower rows empty.
                        For Each strKey As String In objStaticColumn.ColumnValues.Keys
                            mobjSheetTarget.Cells(intRow, column.ColumnNumber).Value = "'" & objStaticColumn.ColumnValues(strKey)
                            intRow += 1
                        Next
                    End If
                End If
            Next
        End If
    End Sub
    Private Sub HideColumnRDAMetaData()
        If ColumnValuesStartRow > 0 AndAlso mlngMaxNumberOfColumnValues > 0 Then
            ' Hides the block by setting the row height to 0 over ColumnValuesStartRow to
            ' ColumnValuesStartRow + MaxNumberOfColumnValues - 1.
            mobjSheetTarget.Range(ColumnValuesStartRow & ":" & (ColumnValuesStartRow + MaxNumberOfColumnValues - 1)).RowHeight = 0
        End If
    End Sub
    Private Sub HideHiddenRows()
        ' Maps rowset index i to sheet row DataStartRow + i, so it relies on one contiguous sheet
        ' row per rowset row; with DataStartRow 10, a hidden row at index 3 hides sheet row 13.
        For irow As Int32 = 0 To mobjRST.Rows.Length - 1 'Position on first row after headings.
            If mobjRST.Rows(irow).Hidden = True Then
                mobjSheetTarget.Rows(DataStartRow + irow).RowHeight = 0
            End If
        Next
    End Sub
    Private Function GetExcelMaxColumns() As Long
        ' 16384 is the column limit of the Excel worksheet, column XFD.
        Return 16384
    End Function

    ''' <summary>
    ''' The grouping description as a level shows it: two spaces per level below the first.
    ''' </summary>
    Friend Shared Function GetGroupingDescIndented(ByVal groupingDesc As String, ByVal level As Long) As String
        ' Level 3 gives four leading spaces; levels 1, 0 and below give none because of the
        ' Math.Max floor.
        Return Space(CInt(Math.Max(level - 1, 0)) * 2) & groupingDesc
    End Function
End Class
