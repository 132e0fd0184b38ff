Imports ValmeVex.Data.MemoryDB
Imports Microsoft.Office.Interop.Excel
Imports ValmeVex.Data

''' <summary>
''' Writes the account balance result sets held in the MemStore to a new worksheet as an Excel
''' table, with a total row below it.
''' </summary>
Class AccountBalanceDrillDown


#Region "Constructor"

    Friend Sub New(ByVal excelApp As Microsoft.Office.Interop.Excel.Application, ByVal memcache As MemStore)
        _excelApp = excelApp
        _memcache = memcache
    End Sub

#End Region

#Region "Private methods"
    ''' <summary>
    ''' Returns the first unused name: the prefix, then prefix(1), prefix(2) and so on. If "X" and
    ''' "X(1)" exist, it returns "X(2)".
    ''' </summary>
    Private Function GetDrillSheetName() As String
        Dim sheet

        Dim i As Integer = 0
        Dim found = False

        Dim sheetNamePrefix As String = StringResourceTable.GetStringByResourceID("LABEL_BALANCE_DRILLDOWN_SHEET_PREFIX")
        Do While Not found

            found = True
            For Each sheet In _excelApp.ActiveWorkbook.Worksheets
                If sheet.Name = sheetNamePrefix & If(i = 0, "", "(" & i & ")") Then
                    found = False
                    Exit For
                End If
            Next

            If Not found Then i += 1
        Loop
        Return sheetNamePrefix & If(i = 0, "", "(" & i & ")")
    End Function
#End Region

#Region "Friend methods"

    Friend Sub Execute()
        Dim data As Object = GetDrillExcelData()
        Dim totalAdded = False
        'NOTE: Currently, only one account balance level drilldown is supported per formula, 
        ' throwing an error here if more than one supported account balance retrieval function is present in the formula.
        If FinancialReportingBase.DrillDownToBalanceError IsNot Nothing Then
            ' An error recorded while the cached calls ran is rethrown before any sheet is added.
            Throw FinancialReportingBase.DrillDownToBalanceError
        ElseIf data Is Nothing OrElse data.Length = 0 Then
            Throw New DrillDownException(StringResourceTable.GetStringByResourceID("ERR_DRILL_BALANCE_DRILLDOWN_NODATA"))
        End If


        'insert drill down data on a new sheet after the active sheet
        Dim objSheet As Worksheet = CType(_excelApp.ActiveWorkbook.Worksheets.Add(, _excelApp.ActiveWorkbook.ActiveSheet), Worksheet)
        objSheet.Select()
        objSheet.Activate()
        objSheet.Name = GetDrillSheetName()

        ' data is 1-based, so UBound(data, 1) is the header plus the detail rows. For 3 rows of
        ' data this writes A1 down to row 4.
        objSheet(objSheet.Cells(1, 1), objSheet.Cells(1 + UBound(data, 1) - 1, UBound(data, 2))).Value = data


        ' The first row becomes the table header (xlYes).
        objSheet.ListObjects.Add(Microsoft.Office.Interop.Excel.XlListObjectSourceType.xlSrcRange, objSheet(objSheet.Cells(1, 1), objSheet.Cells(objSheet.UsedRange.Rows.Count, objSheet.UsedRange.Columns.Count)), , Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes)
        objSheet.Names.Add("DRILL_ACCOUNTS", , , , , , , , , "=0")


        'Add formulas to the last row for all the GL Function cells with balances
        Dim lastDetailRow As Integer = objSheet.UsedRange.Rows.Count
        Dim totalRow As Integer = lastDetailRow + 1
        For i As Integer = 1 To objSheet.UsedRange.Columns.Count
            ' Totals go only under columns whose last detail cell holds a GL function formula.
            If objSheet.Cells(lastDetailRow, i).HasFormula AndAlso objSheet.Cells(lastDetailRow, i).Formula Like "=*GL*(*" Then
                ' Relative R1C1 sum that skips the header. With lastDetailRow 4 the total in row 5
                ' is =SUM(R[-3]C:R[-1]C), which covers rows 2 to 4.
                objSheet.Cells(totalRow, i).FormulaR1C1 = "=SUM(R[-" & lastDetailRow - 1 & "]C:R[-1]C)"
                If i = 1 Then totalAdded = True
            End If
        Next

        ' Add "Total" string to the total row
        If Not totalAdded Then
            objSheet.Cells(totalRow, 1).Value = StringResourceTable.GetStringByResourceID("LABEL_DRILLDOWN_BALANCEDRILLDOWN_TOTAL")
        End If
    End Sub


    Friend Function GetDrillExcelData() As Object(,)

        Dim data(,) As Object = Nothing
        Dim resultsets() As IResultSet = _memcache.GetDrillToAccountBalanceLevelResultSets()

        If resultsets Is Nothing OrElse resultsets.Length = 0 Then
            ' Nothing here makes Execute report that there is no data.
            data = Nothing
        Else
            Dim rowCount As Integer = 0
            For Each resultset As IResultSet In resultsets
                rowCount += resultset.Rows.Count
            Next

            'Need to reserve a row for the header row
            data = Array.CreateInstance(GetType(Object), {rowCount + 1, resultsets(0).ColumnNames.Length}, {1, 1})

            For i As Integer = 0 To resultsets(0).ColumnNames.Length - 1
                data(1, i + 1) = resultsets(0).ColumnNames(i)
            Next

            Dim activeRowIndex = 2
            For Each resultset As IResultSet In resultsets
                For j As Long = 1 To resultset.Rows.Count
                    Dim row As IResultSetRow = resultset.Rows(CInt(j - 1))
                    For k As Integer = 0 To row.Values.Length - 1
                        data(activeRowIndex, k + 1) = row.Values(k)
                    Next
                    activeRowIndex += 1
                Next
            Next

            Dim intColsToIgnoreForPrefix As New List(Of Integer)

            ' The column type is decided from the first data row only, and only when at least one
            ' data row exists.
            If data.GetUpperBound(0) > 1 Then
                For i As Integer = 1 To resultsets(0).ColumnNames.Length


                    ' If alphanumeric column and not a formula
                    If data(2, i) IsNot Nothing AndAlso GetType(String) Is data(2, i).GetType AndAlso Not data(2, i).ToString.StartsWith("=") Then
                        ' Add to columns to be ignored.
                        intColsToIgnoreForPrefix.Add(i)
                    End If

                Next
            End If

            For i As Integer = 2 To data.GetUpperBound(0)
                For Each intCol As Integer In intColsToIgnoreForPrefix
                    ' For alphanumeric column and if value isnt nothing, add a ' as first char to stop this being seen as a formula.
                    If data(i, intCol) IsNot Nothing Then data(i, intCol) = "'" & data(i, intCol)
                Next
            Next

        End If

        Return data
    End Function


#End Region

#Region "Private variables"
    Private _excelApp As Microsoft.Office.Interop.Excel.Application
    Private _memcache As MemStore

#End Region

End Class
