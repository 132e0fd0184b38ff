' Applies number formats and block styles to the measure and calculated columns of a rendered
' report sheet, builds Excel formulas for calculated rows, and rewrites "@@...@@" placeholders in
' formula text. The styling routines collect column or block addresses into an
' ExcelSafeRangeBatcher, render one style per batch, and restore the caller's screen-updating
' state at the end. Both StyleDataBlocks and GetRowCalcWithCOLToken read mobjRowGroupCoords, so
' SetRowGroupCoordinates has to run before them. The placeholder routines scan text one character
' at a time, and each "@@" pair moves the scan into or out of a placeholder. ReplaceIFPlaceHolders
' resolves IF placeholders from parameters or from detail-row account attributes, and then strips
' any detail attribute tokens that are left.
Imports ValmeVex.Data.Connection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Text
Imports Evdavia.ReportingTrees
Imports Evdavia.XLBI.Publishing

Partial Public Class RDAExcelReportRenderer

#Region " Member Var declarations "

#End Region

    Private Sub StyleDataColumns()
        Dim EScreenUpdateState As Boolean
        ' The current setting is saved so that the final step puts back whatever the caller had,
        ' instead of forcing updating on.
        EScreenUpdateState = mobjWB.Application.ScreenUpdating
        mobjWB.Application.ScreenUpdating = False

        Dim objStyle As StyleInfo
        objStyle = New StyleInfo

        Dim objRangeBatcher = New ExcelSafeRangeBatcher 'used to handle data sets exceeding XL's 64k column limit
        ' The fallback is a three-section Excel format (positive;negative;zero): negatives show in
        ' red within parentheses and zero shows as a dash.
        If String.IsNullOrEmpty(mobjReportDef.DefaultMeasureColsNumberFormat) = True Then
            objStyle.Format = "#,##0.00_);[Red](#,##0.00); "" - ""_);_)"
        Else
            objStyle.Format = mobjReportDef.DefaultMeasureColsNumberFormat
        End If

        Dim objCol As RDARenderColumn
        For Each objCol In mobjRenderCols.ColumnList
            ' Only Calc and Measure columns get the default format, and each one adds a
            ' whole-column address of the form "X:X" built from its column number.
            If objCol.ColType = RDARenderColumn.Type.Calc Or objCol.ColType = RDARenderColumn.Type.Measure Then
                objRangeBatcher.AddRange(modExcel.GetXLCol(objCol.ColumnNumber) + ":" + modExcel.GetXLCol(objCol.ColumnNumber))
            End If
        Next

        ' Each batch string holds one or more addresses, and Range renders each batch in a single
        ' call.
        For Each strTargetRangeAddress As String In objRangeBatcher.RangeBatchesList
            'Render the style
            RenderDisplayStyle(mobjWB, mobjSheetTarget.Range(strTargetRangeAddress), objStyle)
        Next

        'style any column level formatting
        For Each objColumn As RDARenderColumn In mobjRenderCols.ColumnList
            ' Custom formats are applied after the default pass, to any column type, so they
            ' override the default on measure and calc columns; reversing the two passes would let
            ' the default overwrite them.
            If String.IsNullOrEmpty(objColumn.CustomNumberFormat) = False Then
                Dim objColumnFormatStyle As New StyleInfo
                objColumnFormatStyle.Format = objColumn.CustomNumberFormat
                RenderDisplayStyle(mobjWB, mobjSheetTarget.Columns(objColumn.ColumnNumber), objColumnFormatStyle)
            End If
        Next

        mobjWB.Application.ScreenUpdating = EScreenUpdateState

    End Sub


    Private Sub StyleDataBlocks()
        Dim objStyle As StyleInfo
        Dim strUsedRange As String = ""
        Dim strTargetRange As String = ""
        Dim EScreenUpdateState As Boolean

        ' The block style comes from the report definition, and its background is then forced to
        ' white on the next lines whatever colour was configured.
        objStyle = mobjReportDef.GroupDataBlockStyle

        Dim objRangeBatcher = New ExcelSafeRangeBatcher 'used to handle data sets exceeding XL's 64k column limit
        EScreenUpdateState = mobjWB.Application.ScreenUpdating
        mobjWB.Application.ScreenUpdating = False

        objStyle.BackColor = "#FFFFFF"
        ' The level asked for is one below the deepest vertical group-by level; with 2 group-by
        ' columns it is level 3. strUsedRange goes in empty and is used afterwards as the text to
        ' replace, so this call is expected to fill it with the column token found in the returned
        ' addresses.
        Dim lstGroupLevelCoordinates As List(Of String) = mobjRowGroupCoords.GetLevelCoordinateColumnRangeAddressesBatchesWithCOLToken(mobjReportDef.VerticalGroupByColumns.Length + 1, strUsedRange)
        Dim objCol As RDARenderColumn
        For Each objCol In mobjRenderCols.ColumnList
            If objCol.ColType = RDARenderColumn.Type.Measure Or objCol.ColType = RDARenderColumn.Type.Calc Then
                For Each groupLevelRange As String In lstGroupLevelCoordinates
                    ' Every block address is repeated once per measure or calc column by swapping
                    ' the token for that column, so 4 blocks and 3 such columns add 12 ranges to
                    ' the batcher.
                    strTargetRange = Replace(groupLevelRange, strUsedRange, modExcel.GetXLCol(objCol.ColumnNumber))
                    objRangeBatcher.AddRange(strTargetRange)
                Next
            End If
        Next

        For Each strTargetRangeAddress As String In objRangeBatcher.RangeBatchesList
            'Render the style
            RenderDisplayStyle(mobjWB, mobjSheetTarget.Range(strTargetRangeAddress), objStyle)
        Next

        mobjWB.Application.ScreenUpdating = EScreenUpdateState
    End Sub

    'This routine will construct the full calculation definition for the row that will be REUSED for EVERY row in the SAME data block. 
    'It replaces the specific row code references with native XL COLUMN references to the columns in the CURRENT row.
    Private Function GetRowCalcWithCOLToken(ByVal calcRow As RowSetCalcRow, ByRef columnToken As String, ByVal R1C1Format As Boolean) As String
        Dim lstDataAndCalcRows As New List(Of RowSetRowBase)
        Dim strCalc As String
        Dim blnReplaced As Boolean
        Dim objRow As RowSetRowBase

        strCalc = calcRow.Calculation

        'build list of data and calc rows
        For Each objRow In mobjRST.Rows
            If TypeOf objRow Is RowSetDataRow Then
                lstDataAndCalcRows.Add(objRow)
            ElseIf TypeOf objRow Is RowSetCalcRow Then
                lstDataAndCalcRows.Add(objRow)
            End If
        Next

        ' The caller gets the token back through the ByRef parameter; in A1 mode each row
        ' reference becomes the token followed by a row number, e.g. "<COL>12", and the caller
        ' later substitutes the real column.
        columnToken = "<COL>"
        'Set the token for the replacement column. We will then replace all referenced rows with this token
        'This column will be replaced on within an individual row, so it is constant for an individual calc row, but CANNOT be allowed to persist across multiple data rows 
        strCalc = Replace(strCalc, "+", "|")
        ' Operators become "|" and parentheses are dropped on a working copy only, to pull out the
        ' operand tokens: "(A+B)/C" becomes "A|B|C", which splits into A, B and C.
        strCalc = Replace(strCalc, "/", "|")
        strCalc = Replace(strCalc, "-", "|")
        strCalc = Replace(strCalc, "*", "|")
        strCalc = Replace(strCalc, "(", "")
        strCalc = Replace(strCalc, ")", "")

        'Now, old calc should have all operands split on the "|" char. We just need to split with vb Split and replace the rowcodes that are used.
        Dim astrOperands() As String
        astrOperands = Split(strCalc, "|")
        blnReplaced = False
        ' Replacements are made on the untouched original expression, so the operators and
        ' parentheses of the calculation survive.
        strCalc = calcRow.Calculation

        For Each strOp As String In astrOperands
            Dim objGroupCoord As RowGroupCoordinate
            strOp = Trim(strOp)
            blnReplaced = False
            'See if this operand has a rows collection entry (i.e. it is a rowcode)
            For Each objGroupCoord In mobjRowGroupCoords.CoordinateList

                Dim objRowForCoord As RowSetRowBase = CType(objGroupCoord.TempTag, RowSetRowBase)
                ' An operand is a row code when some coordinate's TempTag holds a row with that
                ' ID. Its first row then becomes "R<start>C[0]" in R1C1 mode (same column,
                ' absolute row) or "<COL><start>" otherwise, so start row 12 gives "R12C[0]" or
                ' "<COL>12".
                If Not objRowForCoord Is Nothing AndAlso objRowForCoord.ID = strOp Then
                    blnReplaced = True
                    Dim objExpression As New ExpressionProcessor(strCalc)
                    strCalc = objExpression.ReplaceOperandWithValue(strOp, CStr(IIf(R1C1Format, "R" & objGroupCoord.StartRow & "C[0]", "<COL>" & objGroupCoord.StartRow)))
                End If
            Next


            'If we did not replace with a coordinate then check if the operand is the code of another calc row. We need to recursively get the calc with col for the relevant calc
            If Not blnReplaced And Not IsNumeric(strOp) Then
                Dim blnIsCalc As Boolean = False
                Dim rstCalcRow As RowSetCalcRow = Nothing
                ' The processor is built on the expression as it stands after any earlier operand
                ' replacements.
                Dim objExpression As New ExpressionProcessor(strCalc)

                For Each objRowSetRow As RowSetRowBase In mobjRST.Rows
                    If TypeOf objRowSetRow Is RowSetCalcRow Then
                        If objRowSetRow.ID = strOp Then
                            blnIsCalc = True
                            rstCalcRow = CType(objRowSetRow, RowSetCalcRow)
                            Exit For
                        End If
                    End If
                Next

                ' A nested calc row is expanded recursively and wrapped in parentheses to keep its
                ' precedence: if C = A*B and D = C+1, D becomes "(R5C[0]*R6C[0])+1" for A and B at
                ' rows 5 and 6. Calc rows must not refer to each other in a cycle, since each
                ' reference recurses again.
                If blnIsCalc Then
                    strCalc = objExpression.ReplaceOperandWithValue(strOp, "(" & GetRowCalcWithCOLToken(rstCalcRow, columnToken, R1C1Format) & ")")
                Else
                    ' An operand that is neither a row code, a calc row nor a number is replaced
                    ' with 0, so it adds nothing to the formula.
                    strCalc = objExpression.ReplaceOperandWithValue(strOp, 0)
                End If
            End If
        Next

        If calcRow.HandleDivByZero Then
            'Use IFERROR where the Excel version supports it
            If GetExcelVersion() >= 12 Then
                strCalc = "IFERROR(" & strCalc & ", 0)"
            Else
                ' Versions before 12 lack IFERROR, so the expression is written twice: once for
                ' the error test and once for the result.
                strCalc = "IF(ISERROR(" & strCalc & "),0," & strCalc & ")"
            End If
        End If

        Return strCalc
    End Function

    Private Function GetColumnIndexOfColumn(column As ReportColumn) As Integer
        ' The column's Name is used as a range reference on the target sheet, such as a defined
        ' name, and the 1-based column number of that range is returned.
        Return mobjSheetTarget.Range(column.Name).Column
    End Function

    'This procedure will set the start and end range variables which can be used to determine at runtime if a coordinate set is contained within a report coordinate set
    Private Sub SetRowGroupCoordinates()
        ' The coordinates are built from the sheet, the first data row, the subtotal position and
        ' the group-by depth, and then refreshed before any caller reads them.
        mobjRowGroupCoords = New RowGroupCoordinates(mobjSheetTarget, DataStartRow, SubtotalsAtBottom, mobjReportDef.VerticalGroupByColumns.Length)
        mobjRowGroupCoords.RefreshCoordinates()
    End Sub


    Private Function GetNativeGroupSetGroup(ByVal rowCode As String) As RowSetRowBase
        Dim objRow As RowSetRowBase
        ' Linear search that returns the first row whose ID matches, or Nothing when no row
        ' matches.
        For Each objRow In mobjRST.Rows
            If objRow.ID = rowCode Then
                Return objRow
            End If
        Next
        Return Nothing
    End Function

    Private Function GetNativeColumnSetColumn(ByVal columnID As String) As ColumnBase
        Dim objRetCol As ColumnBase = Nothing
        Dim blnFound As Boolean = False

        ' Data columns are searched before calc columns, so a data column wins when both share a
        ' name; Nothing is returned when neither list has it.
        For Each objCol As ColumnBase In mobjCS.DataColumns
            If objCol.Name = columnID Then
                objRetCol = objCol
                blnFound = True
                Exit For
            End If
        Next

        If blnFound = False Then
            For Each objCol As ColumnBase In mobjCS.CalcColumns
                If objCol.Name = columnID Then
                    objRetCol = objCol
                    blnFound = True
                    Exit For
                End If
            Next
        End If

        Return objRetCol

    End Function


#Region " Place Holder Routines "
    'Removes all placeholders of the specified type from the calculation
    Private Function RemovePlaceHoldersOfTypeFromCalculation(ByVal placeHolderTypePrefix As String, ByVal calc As String) As String
        Dim sbCalculation As StringBuilder = New StringBuilder()
        Dim startOfPlaceHolder As Boolean = False
        Dim placeHolderText As String = ""
        ' Each "@@" toggles the scan between text and placeholder. When a placeholder closes, it
        ' is dropped if it matches "<prefix>::*" and otherwise re-emitted with its delimiters.
        ' With prefix "X", "A+@@X::p@@+@@Y::q@@" becomes "A++@@Y::q@@". A lone "@" is kept as
        ' text, and an unclosed placeholder at the end is lost.
        For intIndex As Integer = 0 To calc.Length - 1
            Dim current As String = CStr(calc(intIndex))
            If current = "@" AndAlso (intIndex + 1) < calc.Length Then
                Dim charData = calc(intIndex + 1)
                If CStr(charData) = "@" Then
                    If startOfPlaceHolder = True Then
                        If Not placeHolderText Like placeHolderTypePrefix & "::*" Then
                            sbCalculation.Append("@@" & placeHolderText & "@@")
                        End If
                        placeHolderText = ""
                    End If
                    startOfPlaceHolder = Not startOfPlaceHolder
                    ' Skips the second "@" of the delimiter so it is not read as the start of
                    ' another pair.
                    intIndex += 1
                    Continue For
                End If
            End If
            If startOfPlaceHolder = True Then
                placeHolderText = placeHolderText & current
            Else
                sbCalculation.Append(current)
            End If
        Next

        Return sbCalculation.ToString()

    End Function

    Private Function ReplaceIFPlaceHolders(ByVal biExcelFunction As String, ByVal dataRow As RowSetDataRow) As String
        If String.IsNullOrEmpty(biExcelFunction) Then Return biExcelFunction
        Dim sbResults As New StringBuilder()
        Dim demographicAccountAttributes As Dictionary(Of String, String) = Nothing
        Dim useAccountAttributes As Boolean = False
        ' The row tree is searched for the node of this data row by ID, and the search stops at
        ' the first match. Its attribute dictionary is used only when the node is below level 1,
        ' so rows found at level 1, or not found at all, fall back to parameters.
        If dataRow IsNot Nothing AndAlso mobjRowTree IsNot Nothing Then

            Dim allNodesList As List(Of TreeNode(Of KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String)))) = mobjRowTree.NodesToList()
            For Each treeNodeItem In allNodesList
                Dim treeItem As KeyValuePair(Of RowSetRowBase, Dictionary(Of String, String)) = treeNodeItem.Value
                Dim rowSetRow As RowSetRowBase = treeItem.Key
                If rowSetRow IsNot Nothing Then
                    If rowSetRow.ID = dataRow.ID Then
                        If treeNodeItem.NodeLevel > 1 Then
                            demographicAccountAttributes = treeItem.Value
                            useAccountAttributes = True
                        End If
                        Exit For
                    End If
                End If
            Next

        End If

        ' The scan uses the same "@@" toggling as RemovePlaceHoldersOfTypeFromCalculation, but
        ' here closed placeholders are resolved instead of filtered.
        Dim sCurentPlaceHolderText = False
        Dim currentPlaceHolderValue As String = ""
        Dim lstParamsArray As New List(Of String)
        For i As Integer = 0 To biExcelFunction.Length - 1
            Dim current As String = CStr(biExcelFunction(i))
            If current = "@" AndAlso (i + 1) < biExcelFunction.Length Then
                Dim charData = biExcelFunction(i + 1)
                If CStr(charData) = "@" Then
                    If sCurentPlaceHolderText = True Then
                        ' The IF placeholder has the form NAME(param,attribute). Its name and
                        ' every parenthesis are removed before splitting on commas, so neither
                        ' argument can contain commas or parentheses. Any other number of
                        ' arguments emits nothing.
                        If currentPlaceHolderValue Like RDARenderColumns.PLACEHOLDER_IFPARAMBLANKANDDETAILROWUSEACCATTRIBELSEUSEPARAM & "(*" Then
                            currentPlaceHolderValue = Replace(currentPlaceHolderValue, RDARenderColumns.PLACEHOLDER_IFPARAMBLANKANDDETAILROWUSEACCATTRIBELSEUSEPARAM, "")
                            currentPlaceHolderValue = Replace(currentPlaceHolderValue, "(", "")
                            currentPlaceHolderValue = Replace(currentPlaceHolderValue, ")", "")
                            Dim paramsArray As String() = Split(currentPlaceHolderValue, ",")
                            If paramsArray.Length = 2 Then
                                Dim sParamName As String = paramsArray(0)
                                Dim sAccountAttribName As String = paramsArray(1)
                                Dim sParamValue As String = GetParamValue(sParamName)
                                'USE THE PARAM VALUE (If available)
                                If useAccountAttributes = False OrElse Not String.IsNullOrEmpty(sParamValue) Then
                                    Dim sR1C1AddressOfParam As String = GetParamR1C1(sParamName)
                                    sbResults.Append(sR1C1AddressOfParam)
                                Else
                                    If demographicAccountAttributes IsNot Nothing Then
                                        'IF EMPTY USE DETAIL ROW ACCT ATTRIB 
                                        For Each sAttribName As String In demographicAccountAttributes.Keys
                                            If sAttribName.ToUpper() = sAccountAttribName.ToUpper() Then
                                                Dim sAttribValue As String = demographicAccountAttributes(sAttribName)
                                                If Not String.IsNullOrEmpty(sAttribValue) Then
                                                    sAttribValue = sAttribValue.Replace("""", """""")
                                                End If
                                                sbResults.Append(""""c)
                                                sbResults.Append(sAttribValue)
                                                sbResults.Append(""""c)
                                            End If
                                        Next
                                    End If
                                End If
                            Else
                                sbResults.Append("")
                            End If
                        ElseIf currentPlaceHolderValue Like "DETAIL_ACCOUNTATTRIB::*" Then
                            sbResults.Append("@@" & currentPlaceHolderValue & "@@")
                        End If
                        currentPlaceHolderValue = ""
                    End If
                    sCurentPlaceHolderText = Not sCurentPlaceHolderText
                    i += 1
                    Continue For
                End If
            End If
            If sCurentPlaceHolderText = True Then
                currentPlaceHolderValue = currentPlaceHolderValue & current
            Else
                sbResults.Append(biExcelFunction(i))
            End If
        Next
        Dim strResults As String = sbResults.ToString()
        ' Every occurrence of each attribute token is replaced with the quoted value, with names
        ' compared as text without regard to case; tokens for attributes this row lacks stay for
        ' the final removal.
        If demographicAccountAttributes IsNot Nothing AndAlso Not String.IsNullOrEmpty(biExcelFunction) Then
            For Each sAttribName As String In demographicAccountAttributes.Keys
                Dim sAttribValue As String = demographicAccountAttributes(sAttribName)
                If Not String.IsNullOrEmpty(sAttribValue) Then
                    sAttribValue = sAttribValue.Replace("""", """""")
                End If
                strResults = Replace(strResults, "@@DETAIL_ACCOUNTATTRIB::" & sAttribName & "@@", """" & sAttribValue & """", 1, -1, CompareMethod.Text)
            Next
        End If
        ' A detail attribute this row does not have yields no text.
        Return RemovePlaceHoldersOfTypeFromCalculation("DETAIL_ACCOUNTATTRIB", strResults)

    End Function

    ''' <summary>
    ''' Only IF placeholders whose first argument equals IFParamName, ignoring case, are replaced,
    ''' and the value is inserted as given with no quoting. Every other placeholder, including IF
    ''' placeholders for other parameters or with the wrong argument count, is re-emitted unchanged
    ''' with its delimiters.
    ''' </summary>
    Private Function ReplaceIFPlaceHolderUsingParamNameWithValue(ByVal biExcelFunction As String, ByVal IFParamName As String, ByVal value As String) As String
        If String.IsNullOrEmpty(biExcelFunction) Then Return biExcelFunction
        Dim sbResults As New StringBuilder()

        Dim sCurentPlaceHolderText = False
        Dim currentPlaceHolderValue As String = ""
        Dim lstParamsArray As New List(Of String)
        For i As Integer = 0 To biExcelFunction.Length - 1
            Dim current As String = CStr(biExcelFunction(i))
            If current = "@" AndAlso (i + 1) < biExcelFunction.Length Then
                Dim charData = biExcelFunction(i + 1)
                If CStr(charData) = "@" Then
                    If sCurentPlaceHolderText = True Then
                        If currentPlaceHolderValue Like RDARenderColumns.PLACEHOLDER_IFPARAMBLANKANDDETAILROWUSEACCATTRIBELSEUSEPARAM & "(*" Then
                            Dim paramsArray As String() = Split(Replace(Replace(Replace(currentPlaceHolderValue, RDARenderColumns.PLACEHOLDER_IFPARAMBLANKANDDETAILROWUSEACCATTRIBELSEUSEPARAM, ""), "(", ""), ")", ""), ",")
                            If paramsArray.Length = 2 Then
                                Dim sParamName As String = paramsArray(0)
                                Dim sAccountAttribName As String = paramsArray(1)
                                If Not String.IsNullOrEmpty(sParamName) AndAlso sParamName.ToUpper() = IFParamName.ToUpper() Then
                                    sbResults.Append(value)
                                Else
                                    sbResults.Append("@@")
                                    sbResults.Append(currentPlaceHolderValue)
                                    sbResults.Append("@@")
                                End If
                            Else
                                sbResults.Append("@@")
                                sbResults.Append(currentPlaceHolderValue)
                                sbResults.Append("@@")
                            End If
                        Else
                            sbResults.Append("@@")
                            sbResults.Append(currentPlaceHolderValue)
                            sbResults.Append("@@")
                        End If
                        currentPlaceHolderValue = ""
                    End If
                    sCurentPlaceHolderText = Not sCurentPlaceHolderText
                    i += 1
                    Continue For
                End If
            End If
            If sCurentPlaceHolderText = True Then
                currentPlaceHolderValue = currentPlaceHolderValue & current
            Else
                sbResults.Append(biExcelFunction(i))
            End If
        Next
        Return sbResults.ToString()

    End Function

    Private Function ReplaceDIMENSIONAttributePlaceHolders(ByVal biExcelFunction As String, ByVal dataRow As RowSetDataRow, ByVal attributeCellR1C1Address As String) As String
        If String.IsNullOrEmpty(biExcelFunction) Then Return biExcelFunction
        Dim strNewExcelFunction As String = biExcelFunction
        ' Only attribute-linked rows are affected. The exact token "@@DIMENSION::<attribute
        ' column>[<link name>]@@" is replaced with the given address, and the match is
        ' case-sensitive, so with column "Acct" and link "Region" only
        ' "@@DIMENSION::Acct[Region]@@" is changed. dataRow must not be Nothing when the function
        ' text is non-empty.
        If dataRow.DataLinkType = RowSetDataRow.DataLinkTypes.attribute Then
            strNewExcelFunction = strNewExcelFunction.Replace("@@DIMENSION::" & mobjCS.AccountAttributeColumnName & "[" & dataRow.DataLinkTypeName & "]@@", attributeCellR1C1Address)
        End If
        Return strNewExcelFunction

    End Function

#End Region

End Class
