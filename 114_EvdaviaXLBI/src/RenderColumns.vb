' Builds the ordered list of RenderColumn objects that lays out a report sheet in Excel, along
' with the worksheet formula each column carries. The constructor calls InitialiseRenderColumns
' once, and that method numbers the columns from left to right: two or three hidden helper columns
' first, then the report's left columns padded with any missing identifier, grouping and
' modify-cell columns, then the measure columns repeated once per visible horizontal group value.
' Data measures get their formulas from GetRawNumberCalc and calc measures from GetCalc, which
' rewrites a calculation into Excel syntax by swapping column names for lookups on the source
' sheet or for named ranges already on the report. Initialisation also replaces the report
' definition's MeasureColumns array, and every later lookup reads that expanded array. The public
' properties and functions answer layout questions from the finished list and from the cached
' first, last, sign-control and identifier columns.
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge
Imports Evdavia.Core.Parser
Imports Evdavia.Core.DictionaryService
Public Class RenderColumns
    ''' <summary>
    ''' Named range of render column 1, the hidden column bound to the column set's first identifier
    ''' column.
    ''' </summary>
    Public Const GENIEIDHIDDENCOL_NAMEDRANGE As String = "XLGENIE_HIDDENID"
    Private Const COLUMNSWITCHBOARD_NAMED_RANGE As String = "XLGENIE_SWITCH"
    ''' <summary>
    ''' Named range of the hidden what-if column; its text holds one four-character multiplier per
    ''' measure column, each followed by '|'.
    ''' </summary>
    Public Const WHATIF_PARAMS_NAMED_RANGE As String = "XLG_WIF_PRM"
    ''' <summary>
    ''' Named range of the hidden sign-control column, whose value starts as "1"; the raw-number and
    ''' SUMIFS formulas built here multiply by it.
    ''' </summary>
    Public Const SIGNCONTROL_NAMED_RANGE As String = "XLG_SC"
    ''' <summary>
    ''' Reads the multiplier for column n, taken from the name XLG_WI_COL, out of the what-if text.
    ''' Each entry plus its separator takes five characters, so the start is (n-1)*4+n = 5n-4. For n
    ''' = 3 the start is 11, which reads characters 11-14 of "1.00|1.00|1.00|", the third "1.00".
    ''' </summary>
    Private WHATIF_MULTIPLIER_FORMULA As String = String.Format("MID({0},({1}-1)*4+{1},4)", WHATIF_PARAMS_NAMED_RANGE, "XLG_WI_COL")
    ''' <summary>
    ''' Every render column in sheet order; each ColumnNumber equals its list position plus one,
    ''' because numbers are assigned in the same order as the adds.
    ''' </summary>
    Private mlstRenderColumns As New List(Of RenderColumn)
    ''' <summary>
    ''' The render columns built from the first grid row, in the same order they have in
    ''' mlstRenderColumns; the helper columns are not included.
    ''' </summary>
    Private mlstLeftRenderColumns As New List(Of RenderColumn)
    ''' <summary>
    ''' Its MeasureColumns array is replaced during initialisation with one that also lists hidden
    ''' helper data columns, so the caller's object changes.
    ''' </summary>
    Private mobjReportDef As ReportDefinition
    Private mobjColumnSet As ColumnSet
    ''' <summary>
    ''' Late-bound Excel worksheet the report reads from; its Name prefixes every source reference
    ''' in the formulas, and its Application supplies the version.
    ''' </summary>
    Private mobjSheetSource As Object
    Private mobjIdentifierColumn As RenderColumn
    ''' <summary>
    ''' Always hidden column 2.
    ''' </summary>
    Private mobjSignControlCol As RenderColumn
    ''' <summary>
    ''' Hidden column 3, created only when what-ifs are supported; otherwise it stays Nothing.
    ''' </summary>
    Private mobjWhatIFMultiplierCol As RenderColumn
    ''' <summary>
    ''' These three are set while the second grid row is built: the first measure column, the first
    ''' one whose report width is not "0", and the most recently added one, which ends up as the
    ''' last measure column.
    ''' </summary>
    Private mobjFirstMeasureCol As RenderColumn
    Private mobjFirstVisibleMeasureCol As RenderColumn
    Private mobjLastMeasureCol As RenderColumn
    Private mblnSupportWhatIFs As Boolean
    Private mblnSupportColumnSwitchBoard As Boolean

    ''' <summary>
    ''' All layout work happens here, so the sheet, report definition and column set must be
    ''' complete before construction; the column list is not rebuilt afterwards.
    ''' </summary>
    Public Sub New(sourceSheet As Object, reportDefinition As ReportDefinition, columnSet As ColumnSet, supportWhatIFs As Boolean, supportColumnSwitchboard As Boolean)
        mobjSheetSource = sourceSheet
        mobjReportDef = reportDefinition
        mobjColumnSet = columnSet
        Me.mblnSupportWhatIFs = supportWhatIFs
        Me.mblnSupportColumnSwitchBoard = supportColumnSwitchboard
        InitialiseRenderColumns()
    End Sub

    ''' <summary>
    ''' Returns the live list rather than a copy, so a caller that changes it changes this object's
    ''' layout.
    ''' </summary>
    Public ReadOnly Property ColumnList As List(Of RenderColumn)
        Get
            Return mlstRenderColumns
        End Get
    End Property

    ''' <summary>
    ''' Returns the first column that is neither hidden nor zero-width, and a width of -1 counts as
    ''' visible. When no column qualifies it falls back to column 1, the hidden identifier column.
    ''' </summary>
    Public ReadOnly Property FirstVisibleColumn As RenderColumn
        Get
            Dim objFirst As RenderColumn = ColumnList(0)
            For Each objRC In ColumnList
                If objRC.Hidden = False And objRC.Width <> 0 Then
                    objFirst = objRC
                    Exit For
                End If
            Next
            Return objFirst
        End Get
    End Property

    ''' <summary>
    ''' Finds the render column whose column-set column has exactly the name of the first vertical
    ''' grouping column. Returns Nothing when there is no vertical grouping or no column matches.
    ''' </summary>
    Public ReadOnly Property FirstGroupByColumn As RenderColumn
        Get
            Dim objFirst As RenderColumn = Nothing
            If mobjReportDef.VerticalGroupByColumns.Length > 0 Then
                For Each objRC In ColumnList
                    If Not objRC.NativeColumnSetColumn Is Nothing AndAlso objRC.NativeColumnSetColumn.Name = mobjReportDef.VerticalGroupByColumns(0).Name Then
                        objFirst = objRC
                        Exit For
                    End If
                Next
            End If
            Return objFirst
        End Get
    End Property

    ''' <summary>
    ''' level is 1-based, so level 1 uses VerticalGroupByColumns(0). A level above the number of
    ''' grouping columns throws, and a level that matches no render column returns Nothing.
    ''' </summary>
    Public ReadOnly Property GroupByColumnForLevel(level As Long) As RenderColumn
        Get
            Dim objFirst As RenderColumn = Nothing
            If level > mobjReportDef.VerticalGroupByColumns.Length Then
                Throw New Exception("There is not that many grouping levels : " & level)
            End If
            If mobjReportDef.VerticalGroupByColumns.Length > 0 Then
                For Each objRC In ColumnList
                    If Not objRC.NativeColumnSetColumn Is Nothing AndAlso objRC.NativeColumnSetColumn.Name = mobjReportDef.VerticalGroupByColumns(level - 1).Name Then
                        objFirst = objRC
                        Exit For
                    End If
                Next
            End If
            Return objFirst
        End Get
    End Property
    Public ReadOnly Property SignControlColumn As RenderColumn
        Get
            Return mobjSignControlCol
        End Get
    End Property
    Public ReadOnly Property FirstMeasureColumn As RenderColumn
        Get
            Return mobjFirstMeasureCol
        End Get
    End Property

    Public ReadOnly Property FirstVisibleMeasureColumn As RenderColumn
        Get
            Return mobjFirstVisibleMeasureCol
        End Get
    End Property

    Public ReadOnly Property LastMeasureColumn As RenderColumn
        Get
            Return mobjLastMeasureCol
        End Get
    End Property
    ''' <summary>
    ''' The row-1 render column bound to the first identifier column; this is a different column
    ''' from hidden column 1, which is bound to the same column-set column.
    ''' </summary>
    Public ReadOnly Property IdentifierColumn As RenderColumn
        Get
            Return mobjIdentifierColumn
        End Get
    End Property
    Public ReadOnly Property LeftRenderColumns As List(Of RenderColumn)
        Get
            Return mlstLeftRenderColumns
        End Get
    End Property

    ''' <summary>
    ''' Collects the distinct values from the first column of a named range, skipping the given
    ''' number of leading rows and any hidden rows, in first-seen order. The last row comes from
    ''' GetUsedRangeRowEnd on column 1 of the sheet, not from the range's own size.
    ''' </summary>
    Private Function _GetDistinctRangeColumn1Values(ByRef theBook As Object, sheetName As String, rangeName As String, startingRowsToIgnore As Long) As List(Of String)
        Dim lstStrings As New List(Of String)
        Dim objSheet As Object
        Dim objRange As Object
        Dim lngRowCount As Long
        Dim X As Long

        objSheet = theBook.Worksheets(sheetName)
        objRange = objSheet.Range(rangeName)
        lngRowCount = GetUsedRangeRowEnd(theBook, sheetName, 1, False)

        For X = startingRowsToIgnore + 1 To lngRowCount
            'only load values from table which are not hidden
            If (objRange.Cells(X, 1).Rows.Hidden = False) Then
                ' The linear search keeps the list free of duplicates, and its cost grows with
                ' rows times distinct values.
                If (lstStrings.IndexOf(objRange.Cells(X, 1).Value) < 0) Then
                    lstStrings.Add(objRange.Cells(X, 1).Value)
                End If
            End If
        Next
        Return lstStrings
    End Function

    'returns a list of DATA columns which are required for which calcs for the current report
    Private Function GetDataColsWhichAreNotInReportRequiredForCalcs() As List(Of StaticColumn)
        ' The result holds the data columns used by percentage-formatted calc measures that are
        ' not report measures themselves, each listed once.
        Dim lstDataCols As New List(Of StaticColumn)
        Dim lstAllColumns As New List(Of ColumnBase)
        Dim lstUsedStaticColumns As New List(Of StaticColumn)
        Dim objCalculationParser As ColumnCalculationParser

        For Each objDC As StaticColumn In mobjColumnSet.DataColumns
            lstAllColumns.Add(objDC)
        Next
        For Each objCC As CalcColumn In mobjColumnSet.CalcColumns
            lstAllColumns.Add(objCC)
        Next

        ' The parser is given every data and calc column and matches references by column name.
        objCalculationParser = New ColumnCalculationParser(lstAllColumns, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName)

        'based on each measure col with a %, calc which other data cols are required
        For Each objMeasure As ReportColumn In mobjReportDef.MeasureColumns
            Dim objColumnType As ColumnBase = GetNativeColumnSetColumn(objMeasure.Name)
            ' Only calc measures count, and only when the report's format or the calc's default
            ' format contains a percent sign; Like "*%*" matches a % anywhere, as in "0.0%".
            If TypeOf (objColumnType) Is CalcColumn AndAlso (objMeasure.CustomNumberFormat Like "*%*" Or CType(objColumnType, CalcColumn).CustomDefaultNumberFormat Like "*%*") Then
                lstDataCols.AddRange(objCalculationParser.GetAllDataColumnsForCalc(CType(objColumnType, CalcColumn).Calculation))
            End If
        Next

        'now eliminate all those which already exist on the report (typically used columns which are hidden)
        Dim blnAddToColumnsWhichNAreInReport As Boolean
        ' Removes duplicate names and keeps the first occurrence, since several percentage calcs
        ' may need the same data column.
        For Each objDC As StaticColumn In lstDataCols
            blnAddToColumnsWhichNAreInReport = False
            For Each objUsedDC In lstUsedStaticColumns
                If objUsedDC.Name = objDC.Name Then
                    blnAddToColumnsWhichNAreInReport = True
                    Exit For
                End If
            Next
            If blnAddToColumnsWhichNAreInReport = False Then
                lstUsedStaticColumns.Add(objDC)
            End If
        Next

        ' Drops columns that already appear as report measures. The Exit For right after Remove
        ' ends the inner enumeration before it continues over the changed list, so no enumeration
        ' error is raised.
        For Each objReportMeasure As ReportColumn In mobjReportDef.MeasureColumns
            For Each objDC As StaticColumn In lstUsedStaticColumns
                If objReportMeasure.Name = objDC.Name Then
                    lstUsedStaticColumns.Remove(objDC)
                    Exit For
                End If
            Next
        Next
        Return lstUsedStaticColumns
    End Function

    ''' <summary>
    ''' Returns Application.Version as a number. The dot is replaced with the local decimal point so
    ''' that the implicit, culture-dependent String-to-Long conversion can read a value such as
    ''' "12.0".
    ''' </summary>
    Private Function GetExcelVersion() As Long
        Return mobjSheetSource.Application.Version().ToString.Replace(".", LanguageSpecifics.GetDecimalPoint)
    End Function

    ''' <summary>
    ''' Builds the whole column list in one pass. Numbers start at 1 and rise by one per added
    ''' column: helper columns take 1-2 (1-3 with what-ifs), then come the row-1 left columns, then
    ''' the row-2 measures. Row 2 repeats once per horizontal group value, so groups East, West and
    ''' measures M1, M2 give M1_1, M2_1, M1_2, M2_2 with GroupData East, East, West, West.
    ''' </summary>
    Private Sub InitialiseRenderColumns()
        Dim objColumn As RenderColumn = Nothing
        Dim lngColumnNumber As Long = 1
        Dim objReportCol As ReportColumn = Nothing
        Dim objColToRender() As ReportColumn
        Dim rowNumber As Short
        Dim groupList As New List(Of String)
        Dim groupSuffix As String = ""
        Dim boolFirstMeasureSet = False

        ' Collects the distinct visible values of the horizontal grouping column, starting at row
        ' 2 of its named range, in first-seen order. Their count sets how many times the measures
        ' repeat, and each value's position gives its copy's _n suffix.
        If Not mobjReportDef.HorizontalGroupByColumn Is Nothing Then
            Dim lngRowCount As Long = mobjSheetSource.UsedRange.Rows.Count
            Dim objActualSourceRange As Object = mobjSheetSource.Names(mobjReportDef.HorizontalGroupByColumn.Name).RefersToRange
            Dim X As Long
            For X = 2 To lngRowCount
                If (objActualSourceRange.Cells(X, 1).Rows.Hidden = False) Then
                    If (groupList.IndexOf(objActualSourceRange.Cells(X, 1).Value) < 0) Then
                        groupList.Add(objActualSourceRange.Cells(X, 1).Value)
                    End If
                End If
            Next
        End If

        ' Only the main list is reset here; the left-column list is not, so this method relies on
        ' running once per instance.
        mlstRenderColumns = New List(Of RenderColumn)

        'Add the identifier column which is hidden to the beginning of the render columns
        mlstRenderColumns.Add(New RenderColumn With {.NativeColumnSetColumn = mobjColumnSet.IdentifierColumns(0), .NamedRangeName = GENIEIDHIDDENCOL_NAMEDRANGE, .Hidden = True, .ColType = RenderColumn.Type.RawText, .ColumnNumber = lngColumnNumber})
        lngColumnNumber = lngColumnNumber + 1

        ' The sign-control column is a hidden static column holding 1; formulas refer to it by the
        ' name XLG_SC, so its value scales each raw-number result.
        mobjSignControlCol = New RenderColumn
        mobjSignControlCol.Hidden = True
        mobjSignControlCol.ColType = RenderColumn.Type.StaticValue
        mobjSignControlCol.Value = "1"
        mobjSignControlCol.ColumnNumber = lngColumnNumber
        mobjSignControlCol.NamedRangeName = SIGNCONTROL_NAMED_RANGE
        mlstRenderColumns.Add(mobjSignControlCol)
        lngColumnNumber = lngColumnNumber + 1

        ' The what-if text is filled in after every measure has its number, because its length
        ' depends on the measure count.
        If mblnSupportWhatIFs Then
            mobjWhatIFMultiplierCol = New RenderColumn
            mobjWhatIFMultiplierCol.Hidden = True
            mobjWhatIFMultiplierCol.ColType = RenderColumn.Type.StaticValue
            mobjWhatIFMultiplierCol.Value = ""
            mobjWhatIFMultiplierCol.ColumnNumber = lngColumnNumber
            mobjWhatIFMultiplierCol.NamedRangeName = WHATIF_PARAMS_NAMED_RANGE
            mlstRenderColumns.Add(mobjWhatIFMultiplierCol)
            lngColumnNumber = lngColumnNumber + 1
        End If

        'build the grid...
        For rowNumber = 1 To 2
            ' isFirstRow is True only for row 2 with horizontal grouping, and it makes each pass
            ' tag its columns with a group suffix. startingFromColumn is the number of passes,
            ' which stays 1 unless horizontal grouping applies.
            Dim isFirstRow As Boolean = False
            Dim startingFromColumn As Long = 1
            Dim objReportColumnToCheck As ReportColumn
            ' Reused below as the "already present" flag for identifier, grouping and modify-cell
            ' columns.
            Dim isGroupColumn As Boolean = False

            'first row added to the grid will be the identifier columns and the group column
            'render items - these are columns which will be rendered to the actual report
            If rowNumber = 1 Then
                ' Row 1 starts from the report's left columns, and missing columns are inserted at
                ' the front with width "0". Each insert goes to index 0, so later ones land
                ' further left: missing identifiers A, B and left column L give B, A, L, and a
                ' missing grouping column G then gives G, B, A, L.
                Dim lstReportColAndIDColumn As New List(Of ReportColumn)
                objColToRender = mobjReportDef.LeftColumns
                For Each objReportColumnToCheck In objColToRender
                    lstReportColAndIDColumn.Add(objReportColumnToCheck)
                Next
                'add Identifiers and Group Column if they don't already exist
                For Each objIDCol As StaticColumn In mobjColumnSet.IdentifierColumns
                    isGroupColumn = False
                    'for now assume it's not there
                    For Each objReportColumnToCheck In lstReportColAndIDColumn
                        If objReportColumnToCheck.Name = objIDCol.Name Then
                            'it's there
                            isGroupColumn = True
                            Exit For
                        End If
                    Next
                    'if not we need to add it
                    If isGroupColumn = False Then
                        lstReportColAndIDColumn.Insert(0, New ReportColumn With {.Name = objIDCol.Name, .Type = ReportColumn.ReportColumnType.normal, .Width = "0"})
                    End If
                Next

                'add Group Column if they don't already exist
                For Each objGroup As ReportColumn In mobjReportDef.VerticalGroupByColumns
                    isGroupColumn = False
                    'for now assume it's not there
                    For Each objReportColumnToCheck In lstReportColAndIDColumn
                        If objReportColumnToCheck.Name = objGroup.Name Then
                            'it's there
                            isGroupColumn = True
                            Exit For
                        End If
                    Next
                    'if not we need to add it
                    If isGroupColumn = False Then
                        lstReportColAndIDColumn.Insert(0, New ReportColumn With {.Name = objGroup.Name, .Type = ReportColumn.ReportColumnType.normal, .Width = "0"})
                    End If
                Next


                ' WHERE columns of modify cells are compared case-insensitively, whereas
                ' identifier and grouping columns need an exact name match.
                If Not mobjColumnSet.ModifyCells Is Nothing Then
                    For Each objCM As ModifyCell In mobjColumnSet.ModifyCells
                        isGroupColumn = False
                        'for now assume it's not there
                        For Each objReportColumnToCheck In lstReportColAndIDColumn
                            If objReportColumnToCheck.Name.ToUpper = objCM.WHEREColumnName.ToUpper Then
                                'it's there
                                isGroupColumn = True
                                Exit For
                            End If
                        Next
                        'if not we need to add it
                        If isGroupColumn = False Then
                            lstReportColAndIDColumn.Insert(0, New ReportColumn With {.Name = objCM.WHEREColumnName, .Type = ReportColumn.ReportColumnType.normal, .Width = "0"})
                        End If
                    Next
                End If
                objColToRender = lstReportColAndIDColumn.ToArray
                'second row to be added will be the output columns which include any data columns used for calcs but not exisitng on the report
            Else
                ' In row 2, hidden data columns needed by percentage calcs come first, then the
                ' report's measures. The combined array replaces mobjReportDef.MeasureColumns, so
                ' GetCalc and the subtotal check below treat the helper columns as measures and
                ' refer to them by their named ranges.
                Dim lstDataCalcColsAndOriginalMeasures As New List(Of ReportColumn)
                'get list of data columns required for calcs but which are not on the report
                Dim lstDataCalcColsNotOnReport As List(Of StaticColumn) = Me.GetDataColsWhichAreNotInReportRequiredForCalcs()
                For Each objnewDat As StaticColumn In lstDataCalcColsNotOnReport
                    Dim objMeasure As ReportColumn = New ReportColumn
                    objMeasure.Name = objnewDat.Name
                    objMeasure.Width = "0"
                    objMeasure.Type = ReportColumn.ReportColumnType.normal
                    lstDataCalcColsAndOriginalMeasures.Add(objMeasure)
                Next
                For Each objMeasure As ReportColumn In mobjReportDef.MeasureColumns
                    lstDataCalcColsAndOriginalMeasures.Add(objMeasure)
                Next
                mobjReportDef.MeasureColumns = lstDataCalcColsAndOriginalMeasures.ToArray
                objColToRender = mobjReportDef.MeasureColumns
                'populate some of the vars which come in handy later...
                If Not mobjReportDef.HorizontalGroupByColumn Is Nothing Then
                    isFirstRow = True
                    startingFromColumn = groupList.Count
                End If
            End If

            'start the Gridding of the columns and the placement of groups etc...
            'lets grit the columns depending which row
            For intColumnSet = 1 To startingFromColumn
                For Each objReportCol In objColToRender
                    'we want to keep a track of common meta information here for later use
                    'have we set the first measure yet ?
                    objColumn = New RenderColumn
                    ' First and last measure tracking applies only to row 2. The first visible
                    ' measure is the first whose report width is not "0", so the hidden helper
                    ' columns placed first are skipped.
                    If rowNumber = 2 Then
                        If Not boolFirstMeasureSet Then
                            mobjFirstMeasureCol = objColumn
                            boolFirstMeasureSet = True
                        End If
                        If mobjFirstVisibleMeasureCol Is Nothing And objReportCol.Width <> "0" Then
                            mobjFirstVisibleMeasureCol = objColumn
                        End If
                        mobjLastMeasureCol = objColumn
                    End If

                    'do grouping here
                    If isFirstRow Then
                        ' The _n suffix ties each copy to its group: the second group gives a
                        ' named range such as Sales_2, with GroupData set to that group's value.
                        groupSuffix = "_" & intColumnSet
                        objColumn.GroupData = groupList(intColumnSet - 1)
                    Else
                        groupSuffix = ""
                    End If

                    ' -1 is stored for any report width other than "0"; no other width text is
                    ' carried over.
                    objColumn.Width = -1
                    If objReportCol.Width = "0" Then
                        objColumn.Width = 0
                    End If

                    objColumn.CustomNumberFormat = objReportCol.CustomNumberFormat
                    objColumn.GroupSuffix = groupSuffix
                    ' The named range is the report column name plus the suffix, which is the same
                    ' form GetCalc writes when a calculation refers to a column on the report.
                    objColumn.NamedRangeName = objReportCol.Name & objColumn.GroupSuffix
                    ' This is Nothing when the name is neither a data column nor a calc column;
                    ' row 2 treats that as an error below, while row 1 allows it.
                    objColumn.NativeColumnSetColumn = GetNativeColumnSetColumn(objReportCol.Name)

                    'If the user specified a number format then use it....
                    If objReportCol.Type = ReportColumn.ReportColumnType.normal Then
                        If TypeOf (objColumn.NativeColumnSetColumn) Is CalcColumn Then
                            If String.IsNullOrEmpty(objColumn.CustomNumberFormat) Then
                                objColumn.CustomNumberFormat = CType(objColumn.NativeColumnSetColumn, CalcColumn).CustomDefaultNumberFormat
                            End If
                            objColumn.ColType = RenderColumn.Type.Calc
                            'get report defined variables which exist on this report and replace them with their values in each calcolumn
                            objColumn.ValueCalc = Replace(GetCalc(objColumn), "<SUFFIX>", objColumn.GroupSuffix)

                            'now take care of division by zeros by wrapping the calc in an IF error clause..
                            If CType(objColumn.NativeColumnSetColumn, CalcColumn).HandleDivByZero Then
                                ' Versions from 12 up get IFERROR(x, 0); older ones repeat the
                                ' expression inside IF(ISERROR(x),0,x), so it is evaluated twice.
                                If GetExcelVersion() >= 12 Then
                                    objColumn.ValueCalc = "IFERROR(" + objColumn.ValueCalc + ", 0)"
                                Else
                                    objColumn.ValueCalc = "IF(ISERROR(" + objColumn.ValueCalc + "),0," + objColumn.ValueCalc + ")"
                                End If
                            End If
                        Else
                            'it's either static or a data column.
                            If rowNumber = 1 Then
                                objColumn.ColType = RenderColumn.Type.RawTextXREF
                            Else
                                objColumn.ColType = RenderColumn.Type.RawNumber
                                If objColumn.NativeColumnSetColumn Is Nothing Then
                                    Throw New Exception(objColumn.NamedRangeName & " is specified in the report but does not exist. Maybe the column set has changed??")
                                End If
                                objColumn.ValueCalc = GetRawNumberCalc(objColumn)
                            End If
                        End If
                    ElseIf objReportCol.Type = ReportColumn.ReportColumnType.Spacer Then
                        objColumn.ColType = RenderColumn.Type.Spacer
                    Else
                        ' Only normal and Spacer report columns can be rendered, and any other
                        ' type stops initialisation. Spacers get no formula.
                        Throw New Exception(objReportCol.Type.ToString & " not implemented for rendering")
                    End If

                    'check to see whether this column should be subtotalled
                    For Each objMeasure As ReportColumn In mobjReportDef.MeasureColumns
                        If objMeasure.Name = objReportCol.Name And Not objMeasure.Type = ReportColumn.ReportColumnType.Spacer Then
                            objColumn.Subtotalled = True
                            Exit For
                        End If
                    Next

                    objColumn.ColumnNumber = lngColumnNumber

                    ' The row-1 column for the first identifier becomes IdentifierColumn and is
                    ' forced to RawText, which overrides whatever type was chosen above.
                    If rowNumber = 1 Then
                        'need to take note when we find the identifier column
                        If Not objColumn.NativeColumnSetColumn Is Nothing AndAlso objColumn.NativeColumnSetColumn.Name = mobjColumnSet.IdentifierColumns(0).Name Then
                            mobjIdentifierColumn = objColumn
                            objColumn.ColType = RenderColumn.Type.RawText
                        End If
                        mlstLeftRenderColumns.Add(objColumn)
                    End If
                    mlstRenderColumns.Add(objColumn)
                    lngColumnNumber = lngColumnNumber + 1
                Next
            Next
        Next
        'now let's calculate the mutliplier for the WhatIFs
        If mblnSupportWhatIFs Then
            ' Writes one "1.00", using the local decimal point, for each column from the first to
            ' the last measure, with '|' after each. Three measure columns give "1.00|1.00|1.00|",
            ' which WHATIF_MULTIPLIER_FORMULA reads back one column at a time.
            Dim strABCMultiplier As String = ""
            For X = Me.FirstMeasureColumn.ColumnNumber To Me.LastMeasureColumn.ColumnNumber
                If strABCMultiplier <> "" Then strABCMultiplier += "|"
                strABCMultiplier += "1" & LanguageSpecifics.GetDecimalPoint & "00"
            Next
            strABCMultiplier += "|"
            Me.mobjWhatIFMultiplierCol.Value = strABCMultiplier
        End If
    End Sub

    ''' <summary>
    ''' Returns an Excel expression with no leading "=". Column names are located as |NAME| tokens
    ''' and replaced one column-set column at a time, data columns before calc columns. Inlined calc
    ''' columns are resolved by a recursive call on the expanded text.
    ''' </summary>
    Private Function GetCalc(renderColumn As RenderColumn, Optional recursiveCalc As String = Nothing) As String
        'Will replace ALL column ID's within the calc with either...
        '       Ranges for data columns
        '       Calcstring for other calc columns
        '       Variable name if it isn't a measure column
        '       Variable string value if it is a measure column
        Dim strCalc As String
        Dim strUpToDateCalc As String 'This calc will be kept up to date with all replacement that mustn't be done again
        ' The top-level call starts from the column's Calculation. Recursive calls pass in partly
        ' expanded text instead, which also turns off the variance sign at the end.
        If String.IsNullOrEmpty(recursiveCalc) Then
            strCalc = CType(renderColumn.NativeColumnSetColumn, CalcColumn).Calculation
            strUpToDateCalc = strCalc
        Else
            strCalc = recursiveCalc 'This calc will be kept up to date with all replacement that might still be done
            strUpToDateCalc = recursiveCalc
        End If
        Dim bln As Boolean 'Var used to check if a measure column
        Dim blncalc As Boolean

        Dim objDataCol As StaticColumn
        Dim objCalcCol As CalcColumn
        Dim objTokeniser As StringTokenizer

        ' CHOOSESWITCHBOARDLAST(pattern) becomes nested IFs over every data column whose
        ' upper-cased name matches the Like pattern. The pattern is the text after the prefix,
        ' with every ')' removed and trimmed, for example ELEM_*.
        If strCalc.ToUpper Like "CHOOSESWITCHBOARDLAST(*" Then
            Dim lstDataColumns As New List(Of String)
            Dim strDataColName As String
            strDataColName = strCalc.ToUpper.Replace("CHOOSESWITCHBOARDLAST(", "")
            strDataColName = strDataColName.Replace(")", "")
            strDataColName = strDataColName.Trim
            'Go through data cols that have the correct element ID and add them to the DataColumn List
            For Each objDataCol In mobjColumnSet.DataColumns
                If objDataCol.Name.ToUpper Like strDataColName Then
                    lstDataColumns.Add(objDataCol.Name)
                End If
            Next
            ' The names are sorted ascending and then walked from last to first, so the
            ' last-sorted column is tested outermost. With E_1 and E_2, the first pass gives
            ' IF(...E_2...,{0},|E_2|), the second puts E_1's IF into {0}, and the leftover {0}
            ' becomes 0. The result is E_2 if it is listed in the controller, else E_1, else 0.
            lstDataColumns.Sort()
            'lstDataColumns variable now holds all data column IDS where the last null is where the element isn't used in the switchboard controller
            strCalc = ""
            For iCounter As Short = CType(lstDataColumns.Count - 1, Short) To 0 Step -1
                'In this case the colID holds the actual data column ID. Example ELEM_1_CURRENT_PERIOD where ELEM_1_ is the element ID
                Dim strCol As String = lstDataColumns.Item(iCounter)
                'colFormula is the formula required for this switchboard if it was active
                Dim strColFormula As String = "IF(ISERROR(FIND(""~(" & strCol & ")~"", VLOOKUP(SWITCHBOARDCONTROLLER,SWITCHBOARDCONTROLLERDATA,2,0))), {0},|" & strCol & "|)"
                If strCalc = "" Then 'This happens on the first switchboard we process. Don't need to insert into the last formula
                    strCalc = strColFormula
                Else
                    ' The whole new formula, including its own {0}, fills the previous slot, so
                    ' exactly one {0} is left for the next pass.
                    strCalc = String.Format(strCalc, strColFormula)
                End If
            Next
            'We have to represent {} as ~( and )~ to to objTokeniser class stripping the data cols.
            strCalc = strCalc.Replace("~(", "{")
            strCalc = strCalc.Replace(")~", "}")
            'This is very STUPID but thats the way it works at the moment. The last calc has {0} but should be 0
            strCalc = strCalc.Replace("{0}", "0")
            objTokeniser = New StringTokenizer(strCalc, """", """""")
            strCalc = objTokeniser.ExpressionTokenized
        Else
            objTokeniser = New StringTokenizer(strCalc, """", """""")
            strCalc = objTokeniser.ExpressionTokenized

            ' Putting '|' around operators and around the whole text makes each operand a |NAME|
            ' token: A+B*2 becomes |A|+|B|*|2|, so a search for |A| cannot hit inside a longer
            ' name such as AB. Commas are not delimited, so comma-separated argument forms are
            ' handled separately below.
            strCalc = Replace(strCalc, "(", "|(|")
            strCalc = Replace(strCalc, ")", "|)|")
            strCalc = Replace(strCalc, "*", "|*|")
            strCalc = Replace(strCalc, "/", "|/|")
            strCalc = Replace(strCalc, "+", "|+|")
            strCalc = Replace(strCalc, "-", "|-|")
            strCalc = "|" & strCalc & "|"
        End If

        'First convert all report defined data-columns
        For Each objDataCol In mobjColumnSet.DataColumns
            If InStr(strCalc, "|" & objDataCol.Name & "|") > 0 Then
                bln = False
                'Loop through the report's measure columns to check whether this data column is one of them
                For Each objReportMeasure As ReportColumn In mobjReportDef.MeasureColumns
                    If objReportMeasure.Name = objDataCol.Name Then
                        bln = True
                        Exit For
                    End If
                Next
                'If it's not a measure col defined in the report then
                If Not bln Then
                    ' Sheet-qualified references and comma-delimited argument forms are parked
                    ' under placeholders so the |NAME| replacement below leaves them as plain
                    ' names; they are put back right after.
                    strCalc = Replace(strCalc, mobjSheetSource.Name & "!" & objDataCol.Name, "<GETCALCTOKEN>")
                    strCalc = Replace(strCalc, ", |" & objDataCol.Name & "|, ", "<GETCALCTOKEN2>")
                    strCalc = Replace(strCalc, ", " & objDataCol.Name & ", ", "<GETCALCTOKEN2>")
                    strCalc = Replace(strCalc, ", |" & objDataCol.Name & "|)", "<GETCALCTOKEN3>")
                    strCalc = Replace(strCalc, ", " & objDataCol.Name & ")", "<GETCALCTOKEN3>")
                    Dim ThisMeasuresCalc As String
                    ' Below the 13000 threshold the lookup comes from GetRawNumberCalc on a
                    ' temporary render column that carries this column's group, with its leading
                    ' '=' stripped and the result bracketed. Otherwise a SUMIFS over the source
                    ' sheet is built here and scaled by XLG_SC.
                    If GetExcelVersion() < 13000 Then
                        'calc hasn't been converted to eventual calc so lets convert it to a measure if the data column is selected
                        Dim objMeasure As New RenderColumn
                        objMeasure.ColType = RenderColumn.Type.RawNumber
                        objMeasure.GroupSuffix = renderColumn.GroupSuffix
                        objMeasure.GroupData = renderColumn.GroupData
                        objMeasure.NativeColumnSetColumn = objDataCol
                        If objMeasure.NativeColumnSetColumn Is Nothing Then
                            Throw New Exception(objMeasure.NamedRangeName & " is specified in the calculation " & strCalc & "  but does not exist. Maybe the column set has changed??")
                        End If
                        ThisMeasuresCalc = GetRawNumberCalc(objMeasure)
                        'Replace all references to measures in the report with its value

                        If Left(ThisMeasuresCalc, 1) = "=" Then
                            ThisMeasuresCalc = Mid(ThisMeasuresCalc, 2)
                        End If
                        ThisMeasuresCalc = "(" + ThisMeasuresCalc + ")"
                    Else
                        ' Each identifier's source range is paired with the name of the same
                        ' column, and group and page criteria are added when they are defined.
                        ' Without identifier columns, the report's IdentifierColumn is the single
                        ' criterion.
                        If mobjColumnSet.IdentifierColumns.Length > 0 Then
                            ThisMeasuresCalc = "(XLG_SC * SUMIFS(" & mobjSheetSource.Name & "!" & objDataCol.Name
                            For Each objIDCol As StaticColumn In mobjColumnSet.IdentifierColumns
                                ThisMeasuresCalc += ", " & mobjSheetSource.Name & "!" & objIDCol.Name & ", " & objIDCol.Name
                            Next
                        Else
                            ThisMeasuresCalc = "(XLG_SC * SUMIFS(" & mobjSheetSource.Name & "!" & objDataCol.Name & ", " & mobjSheetSource.Name & "!" & mobjReportDef.IdentifierColumn.Name & ", " & mobjReportDef.IdentifierColumn.Name
                        End If

                        If Not mobjReportDef.HorizontalGroupByColumn Is Nothing Then
                            ThisMeasuresCalc += ", " & mobjSheetSource.Name & "!" & mobjReportDef.HorizontalGroupByColumn.Name & ", """ & renderColumn.GroupData & """"
                        End If
                        If Not mobjReportDef.PageField Is Nothing Then
                            ThisMeasuresCalc += ", " & mobjSheetSource.Name & "!" & mobjReportDef.PageField.Name & ", IF(XLGENIE_PageField = XLGENIE_GLOBAL_PIVOT_ALLWORD," & mobjSheetSource.Name & "!" & mobjReportDef.PageField.Name & ", XLGENIE_PageField)"
                        End If
                        ThisMeasuresCalc += "))"
                    End If
                    ' The swap happens on the untokenised text through a placeholder. The text is
                    ' then re-tokenised with a fresh tokenizer, so objTokeniser always matches
                    ' strCalc before the parked forms are restored.
                    strCalc = Replace(strCalc, "|" & objDataCol.Name & "|", "<REPLACETHISCALCCOLUMNHERE>")
                    strCalc = objTokeniser.GetUntokenizedExpressionFromExpressionUsingCurrentTokens(strCalc)
                    strCalc = Replace(strCalc, "<REPLACETHISCALCCOLUMNHERE>", ThisMeasuresCalc)
                    objTokeniser = New StringTokenizer(strCalc, """", """""")
                    strCalc = objTokeniser.ExpressionTokenized
                    strCalc = Replace(strCalc, "<GETCALCTOKEN>", mobjSheetSource.Name & "!" & objDataCol.Name)
                    strCalc = Replace(strCalc, "<GETCALCTOKEN2>", ", |" & objDataCol.Name & "|, ")
                    strCalc = Replace(strCalc, "<GETCALCTOKEN3>", ", |" & objDataCol.Name & "|)")
                Else
                    'it's in the report but there still may have been replacements made with the calc string so call it the column id again without |prefix suffix| && still needs replacing
                    strCalc = Replace(strCalc, objDataCol.Name & renderColumn.GroupSuffix, "<GETCALCTOKEN>")
                    strCalc = Replace(strCalc, "|" & objDataCol.Name & "|", objDataCol.Name & renderColumn.GroupSuffix)
                    strCalc = Replace(strCalc, "<GETCALCTOKEN>", objDataCol.Name & renderColumn.GroupSuffix)
                End If
            End If
        Next
        'Convert calcs
        For Each objCalcCol In mobjColumnSet.CalcColumns
            If InStr(strCalc, "|" & objCalcCol.Name & "|") > 0 Then
                blncalc = False
                'Loop through the report's measure columns to check whether this calc column is one of them
                For Each objMeasure As ReportColumn In mobjReportDef.MeasureColumns
                    If objMeasure.Name = objCalcCol.Name Then
                        blncalc = True
                    End If
                Next
                'If it's a measure col defined in the report then
                If Not blncalc Then 'It hasn't been defined so do a recursion to get the calc and replace its ID with it or if its name already exists then it's in the report
                    ' Non-measure calcs are inlined in brackets, the pipes are removed and the
                    ' text is untokenised. GetCalc then recurses on it so that names inside the
                    ' inlined calculation are resolved as well, and the result is re-tokenised for
                    ' the rest of the loop.
                    strCalc = Replace(strCalc, "|" & objCalcCol.Name & "|", "(" & objCalcCol.Calculation & ")")
                    strCalc = Replace(strCalc, "|", "")
                    strCalc = objTokeniser.GetUntokenizedExpressionFromExpressionUsingCurrentTokens(strCalc)
                    strCalc = GetCalc(renderColumn, strCalc)
                    objTokeniser = New StringTokenizer(strCalc, """", """""")
                    strCalc = objTokeniser.ExpressionTokenized
                Else
                    'it's in the report but there still may have been replacements made with the calc string so call it the column id again without |prefix suffix| && still needs replacing
                    strCalc = Replace(strCalc, objCalcCol.Name & renderColumn.GroupSuffix, "<GETCALCTOKEN>")
                    strCalc = Replace(strCalc, "|" & objCalcCol.Name & "|", objCalcCol.Name & renderColumn.GroupSuffix)
                    strCalc = Replace(strCalc, "<GETCALCTOKEN>", objCalcCol.Name & renderColumn.GroupSuffix)
                End If
            End If
        Next

        ' Pipes are dropped and tokens are restored to give the final expression.
        strUpToDateCalc = strCalc
        strUpToDateCalc = Replace(strUpToDateCalc, "|", "")
        strUpToDateCalc = objTokeniser.GetUntokenizedExpressionFromExpressionUsingCurrentTokens(strUpToDateCalc)
        'Prefix a minus sign if the CURRENT render column is a variance calculation
        If String.IsNullOrEmpty(recursiveCalc) AndAlso Not renderColumn.NativeColumnSetColumn Is Nothing AndAlso TypeOf renderColumn.NativeColumnSetColumn Is CalcColumn AndAlso CType(renderColumn.NativeColumnSetColumn, CalcColumn).IsVariance Then strUpToDateCalc = "-XLG_SC*(" & strUpToDateCalc & ")"

        Return strUpToDateCalc
    End Function


    ''' <summary>
    ''' Builds the formula, with a leading "=", that fetches one data column's value for the current
    ''' row from the source sheet. When the column set has no identifier columns nothing is built,
    ''' and the result is just "=".
    ''' </summary>
    Private Function GetRawNumberCalc(renderColumn As RenderColumn) As String
        Dim strCalc As String = ""
        Dim lngExcelVersion As Long = GetExcelVersion()

        If mobjColumnSet.IdentifierColumns.Length > 0 Then
            ' This branch builds a SUMIFS that sums the source column where each identifier column
            ' equals the name of the same column. For sheet Data and identifier Id this gives
            ' XLG_SC*(SUMIFS(Data!Sales, Data!Id, Id)), with group and page criteria appended when
            ' they exist.
            If lngExcelVersion >= 13000 Then
                strCalc = "(SUMIFS(" & mobjSheetSource.Name & "!" & renderColumn.NativeColumnSetColumn.Name
                For Each objIDCol As StaticColumn In mobjColumnSet.IdentifierColumns
                    strCalc += ", " & mobjSheetSource.Name & "!" & objIDCol.Name & ", " & objIDCol.Name
                Next
                If Not mobjReportDef.HorizontalGroupByColumn Is Nothing Then
                    strCalc += ", " & mobjSheetSource.Name & "!" & mobjReportDef.HorizontalGroupByColumn.Name & ", """ & renderColumn.GroupData & """"
                End If
                ' Page criterion: when XLGENIE_PageField equals XLGENIE_GLOBAL_PIVOT_ALLWORD the
                ' source column itself is passed as the criteria; otherwise the selected page
                ' value is used.
                If Not mobjReportDef.PageField Is Nothing Then
                    strCalc += ", " & mobjSheetSource.Name & "!" & mobjReportDef.PageField.Name & ", IF(XLGENIE_PageField = XLGENIE_GLOBAL_PIVOT_ALLWORD," & mobjSheetSource.Name & "!" & mobjReportDef.PageField.Name & ", XLGENIE_PageField)"
                End If

                strCalc = strCalc & "))"
                'scale the data by the sign control (XLG_Sc)
                strCalc = "XLG_SC*" & strCalc
            ElseIf lngExcelVersion >= 12 Then
                ' This branch does a single-row lookup on the first identifier only. The first
                ' Format fills in the identifier and passes "{0}" through, leaving a template such
                ' as INDEX({0},MATCH(Id,Data!Id,0),1) that is reused for the value, group and page
                ' columns.
                Dim STRMatchFormula As String = "INDEX({0},MATCH({1},{2},0),1)"
                STRMatchFormula = String.Format(STRMatchFormula, "{0}", mobjColumnSet.IdentifierColumns(0).Name, mobjSheetSource.Name & "!" & mobjColumnSet.IdentifierColumns(0).Name)
                strCalc = String.Format(STRMatchFormula, mobjSheetSource.Name & "!" & renderColumn.NativeColumnSetColumn.Name)

                ' The value counts only when the looked-up group cell equals this copy's
                ' GroupData; otherwise the result is 0.
                If Not mobjReportDef.HorizontalGroupByColumn Is Nothing Then
                    Dim strIndexMatchGroupCol As String = String.Format(STRMatchFormula, mobjSheetSource.Name & "!" & mobjReportDef.HorizontalGroupByColumn.Name)
                    strIndexMatchGroupCol += "=""" & renderColumn.GroupData & """"
                    strCalc = String.Format("IF({0},{1}, 0)", strIndexMatchGroupCol, strCalc)
                End If
                ' The looked-up page cell is compared with IF(all-word selected, the same
                ' looked-up cell, XLGENIE_PageField), so choosing the all-word makes the test true
                ' for every row.
                If Not mobjReportDef.PageField Is Nothing Then
                    Dim strIndexMatchPageCol As String = String.Format(STRMatchFormula, mobjSheetSource.Name & "!" & mobjReportDef.PageField.Name)
                    Dim strIndexPageMatchBoolean As String = "=IF({0},{1},{2})"
                    strIndexPageMatchBoolean = String.Format(strIndexPageMatchBoolean, "XLGENIE_PageField=XLGENIE_GLOBAL_PIVOT_ALLWORD", String.Format(STRMatchFormula, mobjSheetSource.Name & "!" & mobjReportDef.PageField.Name), "XLGENIE_PageField")
                    strIndexMatchPageCol += strIndexPageMatchBoolean
                    strCalc = String.Format("IF({0},{1}, 0)", strIndexMatchPageCol, strCalc)
                End If
                ' Prefixes, from left to right: the what-if multiplier when supported, then a 0/1
                ' switchboard factor that is 1 only when {COLUMN} is found in the text looked up
                ' from XLG_SWBCTRLDAT, then XLG_SC. IIf evaluates both arms, so the switchboard
                ' text is built even when switchboard support is off.
                strCalc = IIf(Me.mblnSupportWhatIFs, WHATIF_MULTIPLIER_FORMULA & "*", "") & IIf(Me.mblnSupportColumnSwitchBoard, "IF(ISERROR( FIND(""{" & renderColumn.NativeColumnSetColumn.Name & "}"", VLOOKUP(XLG_SWBCTRL,XLG_SWBCTRLDAT,2,0))), 0,1)*", "") & SIGNCONTROL_NAMED_RANGE & "*(" & strCalc & ")"
            Else
                ' Same lookup as the previous branch; only the switchboard factor differs.
                Dim STRMatchFormula As String = "INDEX({0},MATCH({1},{2},0),1)"
                STRMatchFormula = String.Format(STRMatchFormula, "{0}", mobjColumnSet.IdentifierColumns(0).Name, mobjSheetSource.Name & "!" & mobjColumnSet.IdentifierColumns(0).Name)
                strCalc = String.Format(STRMatchFormula, mobjSheetSource.Name & "!" & renderColumn.NativeColumnSetColumn.Name)

                If Not mobjReportDef.HorizontalGroupByColumn Is Nothing Then
                    Dim strIndexMatchGroupCol As String = String.Format(STRMatchFormula, mobjSheetSource.Name & "!" & mobjReportDef.HorizontalGroupByColumn.Name)
                    strIndexMatchGroupCol += "=""" & renderColumn.GroupData & """"
                    strCalc = String.Format("IF({0},{1}, 0)", strIndexMatchGroupCol, strCalc)
                End If
                If Not mobjReportDef.PageField Is Nothing Then
                    Dim strIndexMatchPageCol As String = String.Format(STRMatchFormula, mobjSheetSource.Name & "!" & mobjReportDef.PageField.Name)
                    Dim strIndexPageMatchBoolean As String = "=IF({0},{1},{2})"
                    strIndexPageMatchBoolean = String.Format(strIndexPageMatchBoolean, "XLGENIE_PageField=XLGENIE_GLOBAL_PIVOT_ALLWORD", String.Format(STRMatchFormula, mobjSheetSource.Name & "!" & mobjReportDef.PageField.Name), "XLGENIE_PageField")
                    strIndexMatchPageCol += strIndexPageMatchBoolean
                    strCalc = String.Format("IF({0},{1}, 0)", strIndexMatchPageCol, strCalc)
                End If
                ' Here the switchboard table is a literal cell range: the FirstVisibleColumn
                ' column and the one after it, rows 2 to Switches.Length + 1, so three switches
                ' give rows 2-4. FIND looks for the bare column name. Because IIf evaluates both
                ' arms, ColumnSwitchBoard must be set even when switchboard support is off.
                strCalc = IIf(Me.mblnSupportWhatIFs, WHATIF_MULTIPLIER_FORMULA & "*", "") & IIf(Me.mblnSupportColumnSwitchBoard, "IF(ISERROR( FIND(""" & renderColumn.NativeColumnSetColumn.Name & """, VLOOKUP(XLG_SWBCTRL," & GetXLCol(FirstVisibleColumn.ColumnNumber) & CType(2, String) & ":" & GetXLCol(FirstVisibleColumn.ColumnNumber + 1) & CType(mobjReportDef.ColumnSwitchBoard.Switches.Length + 1, String) & ",2,0))), 0,1)*", "") & SIGNCONTROL_NAMED_RANGE & "*(" & strCalc & ")"
            End If
        End If

        'Does this report column have a modify defined which refers to it?
        If TypeOf (renderColumn.NativeColumnSetColumn) Is StaticColumn AndAlso (mobjColumnSet.ModifyCells IsNot Nothing And False) Then
            Dim lstVariableList As New List(Of Variable)
            Dim lstVariableList_Non_recursive As New List(Of Variable)

            For Each objReportVariable As ReportVariable In mobjColumnSet.CommonReportVariables
                Dim objNewTempVariable As New Variable
                objNewTempVariable.Name = objReportVariable.Name
                objNewTempVariable.Calc = objReportVariable.Calculation
                lstVariableList.Add(objNewTempVariable)
                lstVariableList_Non_recursive.Add(objNewTempVariable)
            Next

            For Each objModifyCell As ModifyCell In mobjColumnSet.ModifyCells
                If objModifyCell.UPDATEColumnName.ToUpper = renderColumn.NativeColumnSetColumn.Name.ToUpper Then
                    Dim strValue As String = objModifyCell.SETValue
                    For Each objCol In lstVariableList
                        strValue = Replace(strValue, objCol.Name, VariableEvaluator.GetVariableExcelFormula(mobjSheetSource.Name, objCol, lstVariableList_Non_recursive))
                    Next
                    strCalc = "IF(" & objModifyCell.WHEREColumnName & " = """ & objModifyCell.WHEREColumnValue & """," & strValue & ", " & strCalc & ")"
                    Exit For
                End If
            Next
        End If
        'Return the formula
        Return "=" & strCalc
    End Function

    ''' <summary>
    ''' Case-insensitive name check against the report's left columns; the scan keeps going after a
    ''' match, which does not change the result.
    ''' </summary>
    Private Function IsLeftColumn(reportColumn As ReportColumn) As Boolean
        Dim isLeft As Boolean = False
        For Each objLeftCol As ReportColumn In mobjReportDef.LeftColumns
            If objLeftCol.Name.ToUpper = reportColumn.Name.ToUpper Then
                isLeft = True
            End If
        Next
        Return isLeft
    End Function
    ''' <summary>
    ''' Exact, case-sensitive match, with data columns searched before calc columns, so a data
    ''' column wins a name clash. Returns Nothing when neither list matches.
    ''' </summary>
    Private Function GetNativeColumnSetColumn(columnID As String) As ColumnBase
        Dim objColumnSetColumn As ColumnBase = Nothing
        Dim found As Boolean = False
        For Each col As StaticColumn In mobjColumnSet.DataColumns
            If col.Name = columnID Then
                objColumnSetColumn = col
                found = True
                Exit For
            End If
        Next
        If found = False Then
            For Each col As CalcColumn In mobjColumnSet.CalcColumns
                If col.Name = columnID Then
                    objColumnSetColumn = col
                    found = True
                    Exit For
                End If
            Next
        End If
        Return objColumnSetColumn
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns an Object holding a Long. It scans every
    ''' column and keeps the last match, so with horizontal groups it gives the last group copy's
    ''' number; 0 means not found.
    ''' </summary>
    Public Function GetColumnNumber(columnName As String)
        Dim lngColumnNumber As Long = 0
        For Each objRenderColumn As RenderColumn In Me.ColumnList
            If Not objRenderColumn.NativeColumnSetColumn Is Nothing AndAlso objRenderColumn.NativeColumnSetColumn.Name = columnName Then
                lngColumnNumber = objRenderColumn.ColumnNumber
            End If
        Next
        Return lngColumnNumber
    End Function

    ''' <summary>
    ''' Returns the first column with that number, or Nothing. Because numbers follow list order,
    ''' ColumnList(columnNumber - 1) holds the same column.
    ''' </summary>
    Public Function GetRenderColumnFromColumnNumber(columnNumber As Long) As RenderColumn
        For Each objCol As RenderColumn In Me.ColumnList
            If objCol.ColumnNumber = columnNumber Then
                Return objCol
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilt on every call: each render column whose column-set column name equals a measure
    ''' name, in sheet order, including every group copy and the hidden helper data columns. A
    ''' column is added once per matching measure entry, so repeated measure names produce repeated
    ''' entries.
    ''' </summary>
    Public ReadOnly Property SubtotalledColumns() As List(Of RenderColumn)
        Get
            Dim objResults As New List(Of RenderColumn)
            For Each objRenderColumn As RenderColumn In Me.ColumnList
                For Each objReportColumn As ReportColumn In mobjReportDef.MeasureColumns
                    If Not objRenderColumn.NativeColumnSetColumn Is Nothing AndAlso objReportColumn.Name = objRenderColumn.NativeColumnSetColumn.Name Then
                        objResults.Add(objRenderColumn)
                    End If
                Next
            Next
            Return objResults
        End Get
    End Property
End Class
