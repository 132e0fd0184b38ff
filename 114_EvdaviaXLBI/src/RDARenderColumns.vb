
''' <summary>
''' Builds the ordered list of render columns for a report layout from a report definition and a
''' column set: left dimension columns first, then measure columns repeated once per horizontal
''' group value, each numbered from 1 in sheet order. The constructor runs InitialiseRenderColumns,
''' which first puts hidden zero-width columns that formulas need in front of the definition's
''' LeftColumns and MeasureColumns. Formulas are built only after every column has a number, because
''' GetRDAColumnCalc turns DIMENSION tokens into left column references and GetCalc expands and
''' suffixes calc expressions. The properties and lookups then read this fixed list.
''' </summary>
Public Class RDARenderColumns
    ''' <summary>
    ''' Token name that GetRDAColumnCalc copies through unchanged, with its @@ markers, when it is
    ''' followed by a bracketed argument list containing a comma.
    ''' </summary>
    Public Const PLACEHOLDER_IFPARAMBLANKANDDETAILROWUSEACCATTRIBELSEUSEPARAM As String = "IF_PARAMBLANK_AND_DETAILROW_USEACCOUNTATTRIB_ELSE_USE_PARAM"

    ''' <summary>
    ''' Every render column in sheet order, left columns then measure columns;
    ''' InitialiseRenderColumns replaces it with a new list before filling it.
    ''' </summary>
    Dim mlstRenderColumns As New List(Of RDARenderColumn) 'Holds all render columns

    ''' <summary>
    ''' Filled only in the first pass of InitialiseRenderColumns; GetRDAColumnCalc searches it to
    ''' map DIMENSION tokens to column numbers, so it is still empty when
    ''' GetDimensionColumnsNeededForFXsForReportMeasureColumnsButNotSelectedAsLeftColumns runs.
    ''' </summary>
    Private mlstLeftRenderColumns As New List(Of RDARenderColumn) 'Includes the dimensions shown in the report columns plus the dimensions needed for rubbing forward.
    ''' <summary>
    ''' Late-bound workbook object, read only by GetExcelVersion through its Application.
    ''' </summary>
    Dim mobjWB As Object
    ''' <summary>
    ''' InitialiseRenderColumns overwrites this definition's LeftColumns and MeasureColumns arrays
    ''' with the padded lists, so later readers of the definition see the added hidden columns.
    ''' </summary>
    Dim mobjReportDef As ReportDefinition
    Dim mobjColumnSet As ColumnSet
    ''' <summary>
    ''' Set in the first pass when a left column's column set column has the column set's account
    ''' number, description or attribute name; stays Nothing when no left column matches.
    ''' </summary>
    Private mobjAccountNumberColumn As RDARenderColumn
    Private mobjAccountDescriptionColumn As RDARenderColumn
    Private mobjAccountAttributeColumn As RDARenderColumn
    ''' <summary>
    ''' First measure render column whatever its visibility, first one whose definition width is not
    ''' "0", and last measure render column; all stay Nothing when no measure columns are rendered.
    ''' </summary>
    Private mobjFirstMeasureCol As RDARenderColumn
    Private mobjFirstVisibleMeasureCol As RDARenderColumn
    Private mobjLastMeasureCol As RDARenderColumn

    ''' <summary>
    ''' All work happens here, so every property below returns results fixed at construction.
    ''' </summary>
    Sub New(wb As Object, reportDefinition As ReportDefinition, columnSet As ColumnSet)

        mobjWB = wb
        mobjReportDef = reportDefinition
        mobjColumnSet = columnSet
        Call InitialiseRenderColumns()

    End Sub

    ReadOnly Property ColumnList As List(Of RDARenderColumn)
        Get
            Return mlstRenderColumns
        End Get
    End Property

    ReadOnly Property AccountNumberColumn As RDARenderColumn
        Get
            Return mobjAccountNumberColumn
        End Get
    End Property
    ReadOnly Property AccountDescriptionColumn As RDARenderColumn
        Get
            Return mobjAccountDescriptionColumn
        End Get
    End Property
    ReadOnly Property AccountAttributeColumn As RDARenderColumn
        Get
            Return mobjAccountAttributeColumn
        End Get
    End Property

    ''' <summary>
    ''' Scans in sheet order for the first column that is not hidden and has non-zero width; when
    ''' none qualifies it falls back to the first column, and an empty list makes the ColumnList(0)
    ''' lookup throw.
    ''' </summary>
    ReadOnly Property FirstVisibleColumn As RDARenderColumn
        Get
            Dim objRenderCol As RDARenderColumn = ColumnList(0)

            For Each objVisibleCol As RDARenderColumn In ColumnList
                If objVisibleCol.Hidden = False And objVisibleCol.Width <> 0 Then
                    Return objVisibleCol
                End If
            Next

            Return objRenderCol

        End Get
    End Property

    ReadOnly Property FirstMeasureColumn As RDARenderColumn
        Get
            Return mobjFirstMeasureCol
        End Get
    End Property

    ReadOnly Property FirstVisibleMeasureColumn As RDARenderColumn
        Get
            Return mobjFirstVisibleMeasureCol
        End Get
    End Property

    ReadOnly Property LastMeasureColumn As RDARenderColumn
        Get
            Return mobjLastMeasureCol
        End Get
    End Property

    ReadOnly Property LeftRenderColumns As List(Of RDARenderColumn)
        Get
            Return mlstLeftRenderColumns
        End Get
    End Property

    ''' <summary>
    ''' The parser resolves each calc measure expression against all data and calc column names and
    ''' yields the data columns it uses; the result is deduplicated by name and then filtered
    ''' against the measure column names, so InitialiseRenderColumns can add what remains as hidden
    ''' measure columns.
    ''' </summary>
    Private Function GetDataColsWhichAreNotInReportRequiredForCalcs() As List(Of StaticColumn)
        ' Get data cols which arent selected in the report but needed for calcs (eg: missing the year from 4 thru 6 in avg 4 thru 6, but year is selected). 
        Dim lstAllStaticColsNeeded As New List(Of StaticColumn)
        Dim lstColsToCheck As New List(Of ColumnBase) 'Only need it for the calculation columns, as its just needed to get all dims required for the calc. Doesnt bother with a hash because only few columns so are going to search on calc column names using iterations.
        Dim lstFinalStaticCols As New List(Of StaticColumn)
        Dim objColumnCalculationParser As ColumnCalculationParser
        For Each objCol As StaticColumn In mobjColumnSet.DataColumns
            lstColsToCheck.Add(objCol)
        Next
        For Each objCol As CalcColumn In mobjColumnSet.CalcColumns
            lstColsToCheck.Add(objCol)
        Next
        objColumnCalculationParser = New ColumnCalculationParser(lstColsToCheck, ColumnCalculationParser.ColumnPropertyUsedInCalc.ColumnName)
        For Each objMeasureCol As ReportColumn In mobjReportDef.MeasureColumns
            Dim objColumn As ColumnBase = GetNativeColumnSetColumn(objMeasureCol.Name)
            ' Only calc columns contribute; data measure columns are already in the report, and a
            ' measure name missing from the column set gives Nothing and is skipped.
            If TypeOf (objColumn) Is CalcColumn Then
                lstAllStaticColsNeeded.AddRange(objColumnCalculationParser.GetAllDataColumnsForCalc(CType(objColumn, CalcColumn).Calculation))
            End If
        Next

        ' Remove duplicates from the data cols needed for calcs
        For Each objReqCol As StaticColumn In lstAllStaticColsNeeded
            ' Keeps the first occurrence of each name, so a data column used by two calcs is added
            ' once.
            Dim bolIsInReport As Boolean = False
            For Each objReportCol As StaticColumn In lstFinalStaticCols
                If objReportCol.Name = objReqCol.Name Then
                    bolIsInReport = True
                    Exit For
                End If
            Next
            If bolIsInReport = False Then
                lstFinalStaticCols.Add(objReqCol)
            End If
        Next

        'Delete the columns shown in the report
        For Each objMeasureCol As ReportColumn In mobjReportDef.MeasureColumns
            ' After deduplication each name appears at most once, and Exit For leaves the loop
            ' right after Remove, before the enumerator would step over the changed list.
            For Each objReportCol As StaticColumn In lstFinalStaticCols
                If objMeasureCol.Name = objReportCol.Name Then
                    lstFinalStaticCols.Remove(objReportCol)
                    Exit For
                End If
            Next
        Next

        Return lstFinalStaticCols

    End Function

    ''' <summary>
    ''' Swaps the dot in the host application's version text for the locale decimal separator so
    ''' CLng can parse it, e.g. "16.0" becomes 16.
    ''' </summary>
    Private Function GetExcelVersion() As Long

        Dim strVersion As String = CStr(mobjWB.Application.Version.ToString.Replace(".", LanguageSpecifics.GetDecimalPoint))
        Return CLng(strVersion)

    End Function

    ''' <summary>
    ''' Runs two passes, left columns then measure columns, creating one render column per
    ''' definition column (per group value for measures) and numbering them consecutively. Each pass
    ''' first pads its definition list with hidden zero-width columns and writes the padded array
    ''' back to the report definition. Example: 2 left and 3 measure columns grouped over 2 values
    ''' give left columns 1-2, measures 3-5 with suffix "_1" and 6-8 with suffix "_2".
    ''' </summary>
    Private Sub InitialiseRenderColumns()

        Dim objRenderCol As RDARenderColumn = Nothing
        Dim lngColNumber As Long = 1
        Dim objColumnDefinitionCol As ReportColumn = Nothing
        Dim objHalfCols As ReportColumn()
        Dim strSuffix As String = ""
        Dim bolFirstVisibleMeasureCol As Boolean = False

        ' Copies of the grouping values and their display texts, filled only when a grouping
        ' column is set; the display list must be at least as long as the value list, since both
        ' are indexed by the same group number.
        Dim strHGroupByColValues As New List(Of String)
        Dim strHGroupByColDisplayValues As New List(Of String)
        If mobjReportDef.HorizontalGroupByColumn IsNot Nothing Then
            If mobjReportDef.HorizontalGroupByValues IsNot Nothing Then
                For Each strHalfValue As String In mobjReportDef.HorizontalGroupByValues
                    strHGroupByColValues.Add(strHalfValue)
                Next
            End If
            If mobjReportDef.HorizontalGroupByDisplayValues IsNot Nothing Then
                For Each strHalfDisplayValue As String In mobjReportDef.HorizontalGroupByDisplayValues
                    strHGroupByColDisplayValues.Add(strHalfDisplayValue)
                Next
            End If
        End If


        mlstRenderColumns = New List(Of RDARenderColumn)

        ' For loop 'Left cols' and then 'non-left cols' (i.e measure cols) 
        For shtFirstIteration As Short = 1 To 2 'We loop twice, getting left cols in the first iteration and the rest in the second iteration

            Dim bolIsHGrouped As Boolean = False
            Dim lngHGrouping As Long
            ' Left columns are emitted once; measure columns are repeated lngHGroupingCount times,
            ' which is the number of group values when grouping is on, so a grouping column with
            ' no values renders no measure columns.
            Dim lngHGroupingCount As Long = 1

            'Get the final list of columns
            Dim lstColumns As ReportColumn()

            If shtFirstIteration = 1 Then

                Dim lstNewColToAdd As List(Of StaticColumn)
                Dim lstLeftCols As New List(Of ReportColumn)
                ' Dimensions named by DIMENSION tokens in measure formulas but missing from the
                ' left columns go in front of the user's left columns as hidden columns, so they
                ' have column numbers when the tokens are resolved.
                lstNewColToAdd = GetDimensionColumnsNeededForFXsForReportMeasureColumnsButNotSelectedAsLeftColumns()

                For Each objDimCol As StaticColumn In lstNewColToAdd
                    Dim objNewReportColumn As New ReportColumn
                    objNewReportColumn.Name = objDimCol.Name
                    objNewReportColumn.Width = "0"
                    objNewReportColumn.Type = ReportColumn.ReportColumnType.normal
                    lstLeftCols.Add(objNewReportColumn)
                Next

                For Each objCol As ReportColumn In mobjReportDef.LeftColumns
                    lstLeftCols.Add(objCol)
                Next

                ' Writing the padded array back keeps the report definition and the render list in
                ' step.
                mobjReportDef.LeftColumns = lstLeftCols.ToArray
                lstColumns = lstLeftCols.ToArray

            Else
                Dim lstMeasColsAndNeededStaticCols As New List(Of ReportColumn)
                ' Get data cols which arent selected in the report but needed for calcs (eg: missing the year from 4 thru 6 in avg 4 thru 6, but year is selected). 
                Dim lstStaticColsNotSelectedInReportButNeededForCalc As List(Of StaticColumn) = GetDataColsWhichAreNotInReportRequiredForCalcs()
                ' Each data column needed only by calcs becomes a hidden normal column ahead of
                ' the user's measure columns, so calc formulas can refer to its suffixed name.
                For Each objDimCol As StaticColumn In lstStaticColsNotSelectedInReportButNeededForCalc
                    Dim objNewReportColumn As New ReportColumn
                    objNewReportColumn.Name = objDimCol.Name
                    objNewReportColumn.Width = "0"
                    objNewReportColumn.Type = ReportColumn.ReportColumnType.normal
                    lstMeasColsAndNeededStaticCols.Add(objNewReportColumn)
                Next

                For Each objCol As ReportColumn In mobjReportDef.MeasureColumns
                    lstMeasColsAndNeededStaticCols.Add(objCol)
                Next

                ' The subtotal marking below and GetCalc's check for shown calc columns both read
                ' this padded list.
                mobjReportDef.MeasureColumns = lstMeasColsAndNeededStaticCols.ToArray
                lstColumns = mobjReportDef.MeasureColumns


                If mobjReportDef.HorizontalGroupByColumn IsNot Nothing Then
                    bolIsHGrouped = True
                    lngHGroupingCount = strHGroupByColValues.Count()
                End If
            End If


            'Handle horizontal grouping
            For lngHGrouping = 1 To lngHGroupingCount
                For Each objColumnDefinitionCol In lstColumns

                    objRenderCol = New RDARenderColumn

                    If shtFirstIteration > 1 Then

                        ' The flag only records that mobjFirstMeasureCol was set; that column can
                        ' be one of the hidden padding columns.
                        If bolFirstVisibleMeasureCol = False Then
                            mobjFirstMeasureCol = objRenderCol 'The first measure column might be hidden in the report definition table
                            bolFirstVisibleMeasureCol = True
                        End If
                        ' Width is compared as text, so only a definition width of exactly "0"
                        ' counts as hidden.
                        If mobjFirstVisibleMeasureCol Is Nothing And objColumnDefinitionCol.Width <> "0" Then
                            mobjFirstVisibleMeasureCol = objRenderCol
                        End If
                        mobjLastMeasureCol = objRenderCol

                    End If


                    'ADD csets
                    If bolIsHGrouped = True Then
                        ' Group numbers start at 1, so the first group's names end in "_1" and use
                        ' element 0 of both value lists.
                        strSuffix = "_" & lngHGrouping
                        objRenderCol.GroupData = strHGroupByColValues(lngHGrouping - 1)
                        objRenderCol.GroupDisplayData = strHGroupByColDisplayValues(lngHGrouping - 1)
                    Else
                        strSuffix = ""
                    End If

                    objRenderCol.Width = -1
                    If objColumnDefinitionCol.Width = "0" Then
                        objRenderCol.Width = 0
                        objRenderCol.Hidden = True
                    End If
                    objRenderCol.CustomNumberFormat = objColumnDefinitionCol.CustomNumberFormat

                    objRenderCol.GroupSuffix = strSuffix
                    ' ColumnName carries the group suffix, e.g. Sales_2 for the second group,
                    ' while the column set column is looked up with the bare name and may be
                    ' Nothing.
                    objRenderCol.ColumnName = objColumnDefinitionCol.Name & objRenderCol.GroupSuffix
                    objRenderCol.NativeColumnSetColumn = GetNativeColumnSetColumn(objColumnDefinitionCol.Name)

                    If objColumnDefinitionCol.Type = ReportColumn.ReportColumnType.normal Then

                        ' Calc columns take their column set default number format only when the
                        ' report gives none; any other normal column is a Dimension in the left
                        ' pass and a Measure in the measure pass.
                        If TypeOf (objRenderCol.NativeColumnSetColumn) Is CalcColumn Then

                            If String.IsNullOrEmpty(objRenderCol.CustomNumberFormat) Then
                                objRenderCol.CustomNumberFormat = CType(objRenderCol.NativeColumnSetColumn, CalcColumn).CustomDefaultNumberFormat
                            End If
                            objRenderCol.ColType = RDARenderColumn.Type.Calc

                        Else
                            If shtFirstIteration = 1 Then
                                objRenderCol.ColType = RDARenderColumn.Type.Dimension
                            Else
                                objRenderCol.ColType = RDARenderColumn.Type.Measure
                                ' A measure needs its column set column because its formula is
                                ' built from it; left dimensions may be missing and just keep
                                ' Nothing.
                                If objRenderCol.NativeColumnSetColumn Is Nothing Then
                                    Throw New Exception(objRenderCol.ColumnName & " is specified " &
                                                        "in the report but does not exist. Maybe the column set has changed??")
                                End If
                            End If
                        End If
                    ElseIf objColumnDefinitionCol.Type = ReportColumn.ReportColumnType.Spacer Then
                        objRenderCol.ColType = RDARenderColumn.Type.Spacer
                    Else
                        ' Only normal and spacer definition types are supported; any other type
                        ' stops the build.
                        Throw New Exception(objColumnDefinitionCol.Type.ToString & " not implemented for rendering")
                    End If

                    'Mark if the cell needs a SUBTOTAL
                    For Each objCol As ReportColumn In mobjReportDef.MeasureColumns
                        ' Any render column, including left ones and every group copy, is
                        ' subtotalled when a non-spacer measure definition has the same name;
                        ' padding columns are normal type, so they count too.
                        If objCol.Name = objColumnDefinitionCol.Name And objCol.Type <> ReportColumn.ReportColumnType.Spacer Then
                            objRenderCol.Subtotalled = True
                            Exit For
                        End If
                    Next

                    ' lngColNumber runs across both passes and every group, so each number is
                    ' unique and equals the column's position in mlstRenderColumns plus one.
                    objRenderCol.ColumnNumber = lngColNumber

                    ' Account columns and the left list come only from the first pass; if several
                    ' left columns share a name, the last one wins.
                    If shtFirstIteration = 1 Then
                        If objRenderCol.NativeColumnSetColumn IsNot Nothing Then
                            If objRenderCol.NativeColumnSetColumn.Name = mobjColumnSet.AccountNumberColumnName Then
                                mobjAccountNumberColumn = objRenderCol
                            End If
                            If objRenderCol.NativeColumnSetColumn.Name = mobjColumnSet.AccountDescColumnName Then
                                mobjAccountDescriptionColumn = objRenderCol
                            End If
                            If objRenderCol.NativeColumnSetColumn.Name = mobjColumnSet.AccountAttributeColumnName Then
                                mobjAccountAttributeColumn = objRenderCol
                            End If
                        End If
                        mlstLeftRenderColumns.Add(objRenderCol)
                    End If

                    mlstRenderColumns.Add(objRenderCol)
                    lngColNumber += 1

                Next

            Next

        Next

        ' Formulas are built only now because GetRDAColumnCalc needs the complete
        ' mlstLeftRenderColumns. Any <SUFFIX> text in a calc expression becomes the column's own
        ' group suffix; dimension and spacer columns get no formula.
        For Each objRenderCol In mlstRenderColumns
            If objRenderCol.ColType = RDARenderColumn.Type.Calc Then
                objRenderCol.ValueCalc = Replace(GetCalc(objRenderCol), "<SUFFIX>", objRenderCol.GroupSuffix)
            ElseIf objRenderCol.ColType = RDARenderColumn.Type.Measure Then
                objRenderCol.ValueCalc = GetRawNumberCalc(objRenderCol)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Step 1 calls GetRDAColumnCalc only to collect dimension names from the report's static
    ''' measure columns; the formula it returns is discarded, and mlstLeftRenderColumns is still
    ''' empty at this point. Returns an empty list when there is no definition or no measure list.
    ''' </summary>
    Private Function GetDimensionColumnsNeededForFXsForReportMeasureColumnsButNotSelectedAsLeftColumns() As List(Of StaticColumn)
        Dim lstNewColToAdd As New List(Of StaticColumn)

        ' Reporting tree columns (DIMENSION::*) inside the lookup columns of FX measure columns in the report
        ' need to be made visible so that the ELSE Mechanism of the FX works.This is the hack needed due to ARA design
        If mobjReportDef Is Nothing Then
            GetDimensionColumnsNeededForFXsForReportMeasureColumnsButNotSelectedAsLeftColumns = lstNewColToAdd
            Exit Function
        End If
        If mobjReportDef.MeasureColumns Is Nothing Then
            GetDimensionColumnsNeededForFXsForReportMeasureColumnsButNotSelectedAsLeftColumns = lstNewColToAdd
            Exit Function
        End If
        'Step 1: find all dimensions which individual report columns may reference in the columns
        Dim lstDimensions As New List(Of String)

        For Each objCol As ReportColumn In mobjReportDef.MeasureColumns

            Dim objNativeColumnSetColumn As ColumnBase = GetNativeColumnSetColumn(objCol.Name)
            If Not (objNativeColumnSetColumn Is Nothing) AndAlso TypeOf objNativeColumnSetColumn Is StaticColumn Then
                GetRDAColumnCalc(objNativeColumnSetColumn, lstDimensions)
            End If

        Next


        ' select distinct
        lstDimensions = lstDimensions.Distinct().ToList()

        'Step 2: find all those dimension NOT IN left columns
        For Each strDimensionName As String In lstDimensions

            Dim bolIsDimensionColInLeftCols As Boolean = False

            ' Names are matched exactly against the left columns as the user defined them, before
            ' padding; a dimension that is not a static column in the column set is skipped.
            For Each objLeftCol As ReportColumn In mobjReportDef.LeftColumns
                If objLeftCol.Name = strDimensionName Then
                    bolIsDimensionColInLeftCols = True
                    Exit For
                End If
            Next

            If bolIsDimensionColInLeftCols = False Then
                ' we identify columns which are required to be added as LeftColumns
                Dim objColumn As ColumnBase = GetNativeColumnSetColumn(strDimensionName)
                If Not (objColumn Is Nothing) AndAlso TypeOf objColumn Is StaticColumn Then
                    lstNewColToAdd.Add(objColumn)
                End If
            End If

        Next

        GetDimensionColumnsNeededForFXsForReportMeasureColumnsButNotSelectedAsLeftColumns = lstNewColToAdd

    End Function

    ''' <summary>
    ''' Builds a measure column's formula from its data warehouse function through GetRDAColumnCalc;
    ''' returns an empty string when the column set column is not a static column.
    ''' </summary>
    Private Function GetRawNumberCalc(renderColumn As RDARenderColumn) As String
        Dim strCalc As String = ""
        If TypeOf (renderColumn.NativeColumnSetColumn) Is StaticColumn Then
            Dim objNewNumberCol As StaticColumn = renderColumn.NativeColumnSetColumn
            Dim objStaticCol As StaticColumn = CType(renderColumn.NativeColumnSetColumn, StaticColumn)
            ' Only CR LF pairs (vbNewLine) are removed; a lone line feed stays.
            strCalc = GetRDAColumnCalc(objStaticCol).Replace(vbNewLine, "")
        End If

        Return strCalc
    End Function


    Private Function GetRDAColumnCalc(measureCol As StaticColumn, Optional ByRef returnDimensionsIntoThis As List(Of String) = Nothing) As String
        Dim strCalc As String = ""
        strCalc = measureCol.DatawarehouseFunction
        Dim strReturn As String = ""
        Dim bolTokenStarted As Boolean = False
        Dim strToken As String = ""
        ' A single @ is ordinary text; only two in a row open or close a token, and the index then
        ' skips the second one.
        For i As Integer = 0 To strCalc.Length - 1
            'DIMENSION::HVAR_LOC_ID

            If strCalc(i) = "@" AndAlso i + 1 < strCalc.Length AndAlso strCalc(i + 1) = "@" Then
                If bolTokenStarted = True Then
                    'end of the token

                    If strToken Like "PARAM::*" Then
                        ' Stripping and re-adding the prefix leaves the token unchanged in the
                        ' output.
                        strToken = Replace(strToken, "PARAM::", "")
                        strReturn += "@@" & "PARAM::" & strToken & "@@"
                    End If

                    'IF_PARAMBLANK_AND_DETAILROW_USEACCOUNTATTRIB_ELSE_USE_PARAM(*,*)
                    If strToken Like PLACEHOLDER_IFPARAMBLANKANDDETAILROWUSEACCATTRIBELSEUSEPARAM & "(*,*)" Then
                        strReturn += "@@" & strToken & "@@"
                    End If


                    If strToken Like "DIMENSION::*" Then
                        Dim bolIsDimInLeftCol As Boolean = False

                        strToken = Replace(strToken, "DIMENSION::", "")
                        Dim strReportingTreeColumnName As String
                        Dim bolIsRepTreeOnAttrib As Boolean = False
                        strReportingTreeColumnName = strToken

                        ' The Like pattern [[]*[]] matches a literal bracket pair, so the account
                        ' attribute name followed by [something] is treated as a reporting tree on
                        ' the attribute.
                        If strToken Like mobjColumnSet.AccountAttributeColumnName & "[[]*[]]" Then
                            bolIsRepTreeOnAttrib = True
                        End If

                        If bolIsRepTreeOnAttrib Then
                            ' account attrib is special beacuse it isnt part of report
                            strReportingTreeColumnName = mobjColumnSet.AccountAttributeColumnName
                        End If

                        ' Collecting callers get the attribute's bare column name for bracketed
                        ' tokens, so the attribute column itself is what gets added as a left
                        ' column.
                        If returnDimensionsIntoThis IsNot Nothing Then
                            returnDimensionsIntoThis.Add(strReportingTreeColumnName)
                        End If

                        ' the following is generic for dimensions and unchanged.


                        If bolIsRepTreeOnAttrib Then
                            ' Attribute tokens stay in @@DIMENSION:: form in the output instead of
                            ' being mapped to a column number.
                            strReturn += "@@" & "DIMENSION::" & strToken & "@@"
                        Else
                            If Not mlstLeftRenderColumns Is Nothing Then
                                For Each objCol As RDARenderColumn In mlstLeftRenderColumns
                                    If objCol.NativeColumnSetColumn IsNot Nothing Then
                                        If objCol.NativeColumnSetColumn.Name = strToken Then
                                            bolIsDimInLeftCol = True
                                            ' RC plus the column number is an R1C1 reference to
                                            ' that column in the same row.
                                            strToken = "RC" & objCol.ColumnNumber
                                            Exit For
                                        End If
                                    End If
                                Next

                            End If

                            ' A dimension with no matching left render column leaves nothing in
                            ' the output, which is always the outcome while mlstLeftRenderColumns
                            ' is still empty.
                            If bolIsDimInLeftCol = False Then
                                strToken = ""
                            End If
                            strReturn += strToken
                        End If

                    End If

                    If strToken Like "COLUMNVALUE::*" Then
                        strToken = Replace(strToken, "COLUMNVALUE::", "")

                        Dim strReturnColumnValue As String
                        Dim strColumnValues As String
                        strColumnValues = measureCol.ColumnValuesString
                        strReturnColumnValue = ""
                        ' Reads the characters after "name:" up to the next comma or closing brace
                        ' in the column values string; the token itself is copied back unchanged.
                        For p As Integer = strColumnValues.IndexOf(strToken & ":") + strToken.Length + 1 To strColumnValues.Length - 1
                            If strColumnValues(p) = "," OrElse strColumnValues(p) = "}" Then
                                Exit For
                            End If
                            strReturnColumnValue = strReturnColumnValue & strColumnValues(p)
                        Next

                        strReturn += "@@" & "COLUMNVALUE::" & strToken & "@@"
                    End If


                    strToken = ""
                    'end of the token
                End If
                ' Each @@ pair flips between inside and outside a token.
                bolTokenStarted = Not bolTokenStarted
                i += 1   'Theres two characters
            Else
                If bolTokenStarted Then
                    strToken += strCalc(i)
                Else 'token hasnt started
                    strReturn += strCalc(i)
                End If
            End If
        Next
        strCalc = strReturn

        Return strCalc

    End Function

    ''' <summary>
    ''' Operators and brackets are wrapped in pipes so column names can be found as whole words;
    ''' data columns and calc columns shown in the report get the group suffix, while calc columns
    ''' not shown are inlined in brackets and expanded again by recursion. Example with suffix _1,
    ''' data columns A and B, and calc C = A/B not in the report: "C*2" gives "(A_1/B_1)*2".
    ''' </summary>
    Private Function GetCalc(renderColumn As RDARenderColumn, Optional recursiveCalc As String = Nothing) As String

        Dim strCalc As String
        Dim strUnsuffixedCalc As String

        ' An empty recursiveCalc means the top-level call, which reads the expression from the
        ' render column's calc column, so NativeColumnSetColumn must then be a CalcColumn.
        If String.IsNullOrEmpty(recursiveCalc) Then
            strCalc = CType(renderColumn.NativeColumnSetColumn, CalcColumn).Calculation
            strUnsuffixedCalc = strCalc
        Else
            strCalc = recursiveCalc
            strUnsuffixedCalc = recursiveCalc
        End If

        Dim bolIsMeasureColumn As Boolean

        ' Double-quoted text is tokenized first, so the splitting below works on the tokenized
        ' form; the same tokenizer turns the result back at the end.
        Dim objTokenizer = New StringTokenizer(strCalc, """", """""")

        strCalc = objTokenizer.ExpressionTokenized
        strCalc = Replace(strCalc, "(", "|(|")
        strCalc = Replace(strCalc, ")", "|)|")
        strCalc = Replace(strCalc, "*", "|*|")
        strCalc = Replace(strCalc, "/", "|/|")
        strCalc = Replace(strCalc, "+", "|+|")
        strCalc = Replace(strCalc, "-", "|-|")
        ' Leading and trailing pipes let the first and last names match the |name| pattern, e.g.
        ' A+B becomes |A|+|B|.
        strCalc = "|" & strCalc    'Stops first occurence not been treated correctly
        strCalc = strCalc & "|"     'Stops "last" occurence not been treated correctly

        For Each objCol As StaticColumn In mobjColumnSet.DataColumns
            If InStr(strCalc, "|" & objCol.Name & "|") > 0 Then  'eg related to ReportID in CC, CC^NOMINAL and cust01 columns
                ' This routine has to ensure that word sequences are not replaced with
                ' new wordsequences in the same replace.  Eg, ReportID to cust01 effect the first replace, then replace
                ' cust01 with ReportID^Nominal would effect the word cust01 previously introduced from ReportID
                ' So I replace old words with temporary flat tokens then the new words with new flat tokens, then
                ' convert them all back together.
                ' this word sequence is done to the column names first, then I defer to the objStr.ExpressionTokenized
                ' to replace word sequences correctly in the rest of the expression..!
                strCalc = Replace(strCalc, objCol.Name & renderColumn.GroupSuffix, "<GETCALCTOKEN>")
                ' When the suffix is not empty, replacing |name| also consumes its pipes, so the
                ' suffixed name no longer matches a later whole-word search.
                strCalc = Replace(strCalc, "|" & objCol.Name & "|", objCol.Name & renderColumn.GroupSuffix)
                strCalc = Replace(strCalc, "<GETCALCTOKEN>", objCol.Name & renderColumn.GroupSuffix)
            End If
        Next

        For Each objCol As CalcColumn In mobjColumnSet.CalcColumns
            'IF objCol is already a measure in the table then replace with counterpart..
            If InStr(strCalc, "|" & objCol.Name & "|") > 0 Then  'eg related to ReportID in CC, CC^NOMINAL and cust01 columns
                ' Whether the calc column is among the measure columns decides between referring
                ' to it by suffixed name and inlining its expression.
                bolIsMeasureColumn = False
                For Each objMeasureCol As ReportColumn In mobjReportDef.MeasureColumns
                    If objMeasureCol.Name = objCol.Name Then
                        bolIsMeasureColumn = True
                    End If
                Next
                If bolIsMeasureColumn = False Then
                    ' Inlined text is bracketed to keep operator precedence, e.g. C*2 with C = A+B
                    ' becomes (A+B)*2; pipes are removed and the string untokenized before
                    ' recursing because the recursive call tokenizes again from plain text.
                    strCalc = Replace(strCalc, "|" & objCol.Name & "|", "(" & (objCol).Calculation & ")")
                    strCalc = Replace(strCalc, "|", "")
                    strCalc = objTokenizer.GetUntokenizedExpressionFromExpressionUsingCurrentTokens(strCalc)
                    strCalc = GetCalc(renderColumn, strCalc)
                    ' A fresh tokenizer built from the recursed text supplies the tokens for the
                    ' final untokenize.
                    objTokenizer = New StringTokenizer(strCalc, """", """""")
                    strCalc = objTokenizer.ExpressionTokenized
                Else  'revert back if the column will be visible in the report
                    strCalc = Replace(strCalc, objCol.Name & renderColumn.GroupSuffix, "<GETCALCTOKEN>")
                    strCalc = Replace(strCalc, "|" & objCol.Name & "|", objCol.Name & renderColumn.GroupSuffix)
                    strCalc = Replace(strCalc, "<GETCALCTOKEN>", objCol.Name & renderColumn.GroupSuffix)
                End If
            End If
        Next

        ' Pipes are stripped and quoted text restored with the current tokenizer to give the
        ' returned formula.
        strUnsuffixedCalc = strCalc
        strUnsuffixedCalc = Replace(strUnsuffixedCalc, "|", "")
        strUnsuffixedCalc = objTokenizer.GetUntokenizedExpressionFromExpressionUsingCurrentTokens(strUnsuffixedCalc)

        Return strUnsuffixedCalc

    End Function

    ''' <summary>
    ''' Compares names case-insensitively against the definition's left columns, which include the
    ''' padding columns once the constructor has run.
    ''' </summary>
    Private Function IsLeftColumn(reportColumn As ReportColumn) As Boolean

        Dim bolIsLeftCol As Boolean = False
        For Each objCol As ReportColumn In mobjReportDef.LeftColumns
            If objCol.Name.ToUpper = reportColumn.Name.ToUpper Then
                bolIsLeftCol = True
            End If
        Next

        Return bolIsLeftCol

    End Function

    ''' <summary>
    ''' Searches data columns before calc columns by exact name, so a data column wins a name clash;
    ''' returns Nothing when neither list has the name. The flag only records that a match was
    ''' found.
    ''' </summary>
    Private Function GetNativeColumnSetColumn(columnID As String) As ColumnBase

        Dim objColumn As ColumnBase = Nothing
        Dim bolIsCalcCol As Boolean = False

        For Each objCol As StaticColumn In mobjColumnSet.DataColumns
            If objCol.Name = columnID Then
                objColumn = objCol
                bolIsCalcCol = True
                Exit For
            End If
        Next

        If bolIsCalcCol = False Then
            For Each objCol As CalcColumn In mobjColumnSet.CalcColumns
                If objCol.Name = columnID Then
                    objColumn = objCol
                    bolIsCalcCol = True
                    Exit For
                End If
            Next
        End If

        Return objColumn

    End Function

    ''' <summary>
    ''' Returns the number of the last render column whose column set column has this name, which
    ''' for grouped measures is the last group's copy; 0 when none matches. The Long is returned
    ''' boxed as Object.
    ''' </summary>
    Public Function GetColumnNumber(columnName As String) As Object

        Dim lngColumn As Long = 0

        For Each objCol As RDARenderColumn In ColumnList
            If objCol.NativeColumnSetColumn IsNot Nothing AndAlso objCol.NativeColumnSetColumn.Name = columnName Then
                lngColumn = objCol.ColumnNumber
            End If
        Next

        Return lngColumn

    End Function


    ''' <summary>
    ''' Linear search by column number; returns Nothing when no column has it, such as for the 0
    ''' that GetColumnNumber gives on no match.
    ''' </summary>
    Public Function GetRenderColumnFromColumnNumber(columnNumber As Long) As RDARenderColumn
        For Each objCol As RDARenderColumn In ColumnList
            If objCol.ColumnNumber = columnNumber Then
                Return objCol
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds a new list on each read from every render column whose column set column name equals
    ''' a measure definition name, including each group copy and the hidden padding columns;
    ''' duplicate measure names add the same render column more than once.
    ''' </summary>
    ReadOnly Property SubtotalledColumns() As List(Of RDARenderColumn)
        'Only return the columns which can have the subtotal fucntion such they appear in report definition table
        Get

            Dim lstSubtotalCols As New List(Of RDARenderColumn)

            For Each objCol As RDARenderColumn In ColumnList
                For Each objColDef As ReportColumn In mobjReportDef.MeasureColumns
                    If objCol.NativeColumnSetColumn IsNot Nothing AndAlso objColDef.Name = objCol.NativeColumnSetColumn.Name Then
                        lstSubtotalCols.Add(objCol)
                    End If
                Next

            Next
            Return lstSubtotalCols
        End Get

    End Property

End Class
