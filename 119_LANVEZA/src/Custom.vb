' Adds a Retained Income (RETINC) row to a financial report workbook as an Excel add-in procedure.
' The constructor builds one user-procedure descriptor and registers it through the base class.
' FinaliseRETINC reads the report layout from a ColumnSet built on the first worksheet. It stops
' if an identifier cell already says RETINC; otherwise it finds rows whose Type is "R", inserts a
' copied row at each one, writes values or formulas from the first virtual row, and applies UPDATE
' formulas. GetXLCol turns column numbers into letters for the address strings, and failures come
' back as a "[FAIL]:" string instead of an exception.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports RENNORO.FRD.SharedFormulas


Partial Public Class Custom
    Inherits IAddInBaseClass

    Public Sub New()
        Dim userProc = GetFinaliseRETINCAddIn()

        'Group all user procs in one Sub with parameter CUserProc type to minimize the items in Add In Property panel 
        Call AddUserProcs(userProc)
    End Sub

    ''' <summary>
    ''' Gives the column letters for a 1-based column number; 0 gives "". One pass splits Col into a
    ''' base-26 remainder and a quotient, and a remainder of 0 borrows one from the quotient and
    ''' becomes "Z". Examples: 28 gives quotient 1 and remainder 2, so "AB"; 52 gives quotient 2 and
    ''' remainder 0, so "AZ"; 703 gives quotient 27 and remainder 1, so GetXLCol(27) "AA" plus "A",
    ''' which is "AAA".
    ''' </summary>
    Public Function GetXLCol(Col As Integer) As String
        Dim letters As String, Col1 As Long, Col2 As Long

        ' 16384 is the last column Excel allows (XFD).
        If Col > 16384 Then
            Throw New Exception("Can't handle this many columns in Excel : " & Col)
        End If

        letters = ""
        Col1 = Col
        Col2 = 0
        Do While Col1 <> 0
            ' Col = 26 exactly takes this branch and yields "Z" at once.
            If Col1 = 26 Then
                If Col = 26 Then
                    letters = letters & "Z"
                    Exit Do
                Else
                    letters = letters & "A"
                    Exit Do
                End If
            End If
            Col2 = Col1 Mod 26
            Col1 = Col1 \ 26
            If Col1 > 0 Then
                If Col1 > 26 Then
                    If Col2 = 0 Then
                        ' The quotient needs more than one letter, so it is converted by
                        ' recursion. For 702 this is GetXLCol(26) "Z" plus "Z", giving "ZZ".
                        letters = letters & GetXLCol(Col1 - 1) & "Z"
                    Else
                        letters = letters & GetXLCol(Col1)
                        letters = letters & Chr(65 + Col2 - 1)
                        Col1 = 0
                        Exit Do
                    End If
                Else
                    If Col2 = 0 Then
                        letters = letters & Chr(64 + Col1 - 1) & "Z"
                    Else
                        letters = letters & Chr(64 + Col1)
                    End If
                End If
            End If
            If Col2 > 0 Then
                letters = letters & Chr(65 + Col2 - 1)
            End If
            If Col2 > 26 Then
                Col1 = Col2 Mod 26
            Else
                Col1 = 0
            End If
        Loop

        GetXLCol = letters
    End Function
    ''' <summary>
    ''' Clears the COM reference count and then sets the caller's variable to Nothing, since the
    ''' parameter is passed ByRef.
    ''' </summary>
    Private Sub ReleaseCOMObject(ByRef objCOM As Object)
        If Not objCOM Is Nothing Then
            Call Marshal.ReleaseComObject(objCOM)
            Call Marshal.FinalReleaseComObject(objCOM)
            objCOM = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Always returns a string: "" when there is nothing to do or the work completed, and "[FAIL]:
    ''' message" when any step throws. Callers must therefore check the text rather than catch an
    ''' exception.
    ''' </summary>
    Public Function FinaliseRETINC(ByRef TheBook As Object, UI_Info As Object) As String
        Try
            ' The first worksheet's name serves as the sheet to edit and also as the range name
            ' handed to ColumnSet.
            Dim ReportRangeName As String = TheBook.Worksheets(1).Name
            Dim cs As New ColumnSet(TheBook, ReportRangeName)

            Dim xlsRprtSheet = TheBook.Worksheets(ReportRangeName)

            If cs.VirtualRows Is Nothing Then
                Return ""
            End If
            If cs.VirtualRows.Length = 0 Then
                Return ""
            End If

            'Generate the Retained Income row
            xlsRprtSheet.Visible = True
            Dim xlsRprtRanges = xlsRprtSheet.Range(cs.IdentifierColumns(0).Name).Value
            Dim lastRowIndex As Long = -1
            Dim xlsLastRow As Object = Nothing
            Dim AllVariables As New List(Of Variable)
            Dim AllVariablesXlsNativeFormulae As New List(Of Variable)
            ' This count bounds both scans below and sets the last row of the Type column read.
            Dim lastRowUsed As Long = GetUsedRowsIncludingUnusedFirstRows(xlsRprtSheet)
            'Logic reqd for Insert New Row after every distinct whatever is the type in cs.virtualrows(0).NewRowForEveryDistinctValueInColumn
            Dim RowIndexesToInsertNewRowAt As New List(Of Long)
            Dim colForIdentifyingDistinctValue As String = cs.VirtualRows(0).NewRowForEveryDistinctValueInColumn
            Dim xlsReportColForIdentifyingDistinctValue As Object = Nothing
            ' An empty setting means only the first "R" row gets a RETINC row. Otherwise each "R"
            ' row with a value in that column not seen before gets one.
            Dim NewRowForEveryDistinctValueInColumn As Boolean = Not String.IsNullOrEmpty(colForIdentifyingDistinctValue)
            Dim existingDistinctValuesForNewRowsInsertionRequirements As New List(Of String)

            If NewRowForEveryDistinctValueInColumn Then
                xlsReportColForIdentifyingDistinctValue = xlsRprtSheet.Range(colForIdentifyingDistinctValue).Value
            End If
            ' The probe turns a missing "Type" name into a readable message before the column
            ' lookup below.
            Try
                Dim typeRange As Object = xlsRprtSheet.Range("Type")
            Catch ex As Exception
                Throw New Exception("Named range ""Type"" doesn't exist")
            End Try

            Dim xlsTypeColumn As Long = xlsRprtSheet.Range("Type").Column

            ' Reading from row 1 makes array index i equal sheet row i, so the indexes found here
            ' can be used as row numbers.
            Dim TypeVals = xlsRprtSheet.Range(GetXLCol(xlsTypeColumn) & "1:" & GetXLCol(xlsTypeColumn) & lastRowUsed).Value
            Dim foundExistingRETINCOrExcludeRow As Boolean = False


            'Scan through the identifier column and try to find an existing RETINC row
            'If a RETINC row exists, do not 'touch' the template, assuming the user already setup everything properly
            If IsArray(xlsRprtRanges) Then
                Dim i As Long
                ' The scan starts one past the lower bound, so row 1 is skipped as a header.
                For i = LBound(xlsRprtRanges) + 1 To lastRowUsed
                    If Not xlsRprtRanges(i, 1) Is Nothing Then
                        If Not String.IsNullOrEmpty(xlsRprtRanges(i, 1)) Then
                            If xlsRprtRanges(i, 1).ToString.ToUpper() = "RETINC" Then
                                foundExistingRETINCOrExcludeRow = True
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            If foundExistingRETINCOrExcludeRow Then Return ""

            'Scan through All Type List and find the rows marked as R after which a RETINC row is written
            If IsArray(TypeVals) Then
                Dim i As Long
                For i = LBound(TypeVals) + 1 To lastRowUsed
                    If Not TypeVals(i, 1) Is Nothing Then
                        If Not String.IsNullOrEmpty(TypeVals(i, 1)) Then
                            ' Type matching ignores case, so "r" also counts.
                            If TypeVals(i, 1).ToString.ToUpper = "R" Then
                                lastRowIndex = i
                                If NewRowForEveryDistinctValueInColumn = False Then
                                    RowIndexesToInsertNewRowAt.Add(lastRowIndex)
                                    Exit For
                                Else

                                    'We need to write a RETINC row if a new distinct value is found in the identifying column
                                    Dim thisCellVal As String = ""
                                    Dim unique As Boolean = True
                                    ' An empty or Nothing cell is treated as "", so all such "R"
                                    ' rows share one slot. Example: "R" rows holding A, a, B and
                                    ' an empty cell produce insert points for A, B and the empty
                                    ' value, since "a" matches "A" without regard to case.
                                    If Not xlsReportColForIdentifyingDistinctValue(i, 1) Is Nothing Then
                                        If Not String.IsNullOrEmpty(xlsReportColForIdentifyingDistinctValue(i, 1)) Then
                                            thisCellVal = xlsReportColForIdentifyingDistinctValue(i, 1)
                                        End If
                                    End If
                                    For Each sValue As String In existingDistinctValuesForNewRowsInsertionRequirements
                                        If sValue.ToUpper() = thisCellVal.ToUpper Then unique = False
                                    Next
                                    If unique Then
                                        RowIndexesToInsertNewRowAt.Add(lastRowIndex)
                                        existingDistinctValuesForNewRowsInsertionRequirements.Add(thisCellVal)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            If RowIndexesToInsertNewRowAt.Count = 0 Then
                Return ""
            End If

            ' Both lists receive the same Variable instances. Their order matters because each
            ' substitution below rewrites the text that later names are searched in.
            For Each sv As ReportVariable In cs.CommonReportVariables
                Dim v As New Variable
                v.Name = sv.Name
                v.Calc = sv.Calculation
                AllVariables.Add(v)
                AllVariablesXlsNativeFormulae.Add(v)
            Next
            ' This rewrites ValueCalc on the ColumnSet's cells in place, so the insert loop sees
            ' formulas rather than variable names.
            For Each cell As VirtualCell In cs.VirtualRows(0).Cells
                If Not cell.ValueCalc Is Nothing Then
                    For Each v As Variable In AllVariables
                        If cell.ValueCalc.IndexOf(v.Name) <> -1 Then
                            cell.ValueCalc = Replace(cell.ValueCalc, v.Name, VariableEvaluator.GetVariableExcelFormula(xlsRprtSheet.Name, v, AllVariablesXlsNativeFormulae))
                        End If
                    Next
                End If
            Next

            For insertNewRowAfterRowIndex As Integer = 0 To RowIndexesToInsertNewRowAt.Count - 1
                lastRowIndex = RowIndexesToInsertNewRowAt(insertNewRowAfterRowIndex)
                'Insert new row 
                Call xlsRprtSheet.Select()
                ' Copy followed by Insert with xlDown places the copied row at lastRowIndex and
                ' pushes the original "R" row to lastRowIndex + 1.
                Call xlsRprtSheet.Rows(lastRowIndex).Select()
                Call xlsRprtSheet.Rows(lastRowIndex).Copy()
                Call xlsRprtSheet.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)

                'Shift all the row indexes which are higher than lastRowIndex one row down
                For i As Integer = 0 To RowIndexesToInsertNewRowAt.Count - 1
                    If RowIndexesToInsertNewRowAt(i) > lastRowIndex Then
                        RowIndexesToInsertNewRowAt(i) += 1
                    End If
                Next

                'Set RETINC formula into the inserted new row
                For Each cell As VirtualCell In cs.VirtualRows(0).Cells
                    ' A literal Value takes precedence over ValueCalc for the same cell.
                    If Not String.IsNullOrEmpty(cell.Value) Then
                        Dim xlsRange As Object
                        Try
                            xlsRange = xlsRprtSheet.Range(cell.ColumnName)
                        Catch ex As Exception
                            Throw New Exception("Named range """ & cell.ColumnName & """ doesn't exist")
                        End Try
                        ' Cells(lastRowIndex, 1) is relative to the named range, so it lands on
                        ' sheet row lastRowIndex only when that range starts at row 1.
                        xlsRange.Cells(lastRowIndex, 1).Value = cell.Value
                    ElseIf Not String.IsNullOrEmpty(cell.ValueCalc) Then
                        For Each dc As StaticColumn In cs.DataColumns
                            ' ColumnName acts as a Like pattern over data column names, with both
                            ' sides in upper case. For example, "P*" fills every data column
                            ' starting with P, and $$CURRCOL in each formula becomes that column's
                            ' name.
                            If dc.Name.ToUpper Like cell.ColumnName.ToUpper Then
                                Dim xlsRange As Object
                                Try
                                    xlsRange = xlsRprtSheet.Range(dc.Name)
                                Catch ex As Exception
                                    Throw New Exception("Named range """ & dc.Name & """ doesn't exist")
                                End Try
                                xlsRange.Cells(lastRowIndex, 1).Formula = "=" & Replace(cell.ValueCalc, "$$CURRCOL", dc.Name)
                            End If
                        Next
                    End If
                Next

                'Apply UPDATEs to the inserted new row

                If cs.ModifyCells Is Nothing = False Then
                    ' UPDATE formulas go to lastRowIndex + 1, which is the shifted original "R"
                    ' row, not the inserted copy.
                    For Each cm As ModifyCell In cs.ModifyCells
                        For Each dc As StaticColumn In cs.DataColumns
                            If cm.UPDATEColumnName.ToUpper = dc.Name.ToUpper Then
                                Dim setValue As String = cm.SETValue
                                For Each v As Variable In AllVariables
                                    If setValue.IndexOf(v.Name) <> -1 Then
                                        setValue = Replace(setValue, v.Name, VariableEvaluator.GetVariableExcelFormula(xlsRprtSheet.Name, v, AllVariablesXlsNativeFormulae))
                                    End If
                                Next
                                Dim xlsRange = xlsRprtSheet.Range(dc.Name)
                                ' Sheet qualifiers are removed in both the quoted form (inner
                                ' apostrophes doubled) and the bare form, so references resolve on
                                ' the current sheet.
                                setValue = setValue.Replace("'" & Replace(xlsRprtSheet.Name, "'", "''") & "'!", "").Replace(xlsRprtSheet.Name & "!", "") 'setValue contains formula generated from VariableEvaluator.GetVariableExcelFormula() can be with defined name format i.e. Sheet1!A1, all reference replaced with "" to form A1 only.

                                xlsRange.Cells(lastRowIndex + 1, 1).Formula = "=" & setValue

                                ' Only the first data column whose name equals the UPDATE column,
                                ' ignoring case, is written.
                                Exit For
                            End If
                        Next
                    Next
                End If

            Next


            Return ""
        Catch ex As Exception
            Return "[FAIL]: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' The name match ignores case. A missing property and a property whose value is an empty
    ''' string both return valueIfNotExist.
    ''' </summary>
    Private Function GetCustomProperty(TheBook As Object, propertyName As String, valueIfNotExist As String) As String
        Dim res As String = ""
        For Each p In TheBook.CustomDocumentProperties
            If p.Name.ToString.ToUpper = propertyName.ToUpper Then
                res = p.Value.ToString
                Exit For
            End If
        Next
        If res = "" Then res = valueIfNotExist
        Return res
    End Function

    Private Function MapNothing(val As Object, ValueIfNothing As String) As String
        If val Is Nothing Then Return ValueIfNothing
        Return val.ToString()
    End Function

    ''' <summary>
    ''' Builds the descriptor that the constructor passes to AddUserProcs. Name must match the
    ''' FinaliseRETINC procedure it describes.
    ''' </summary>
    Private Function GetFinaliseRETINCAddIn() As CUserProc

        Dim finaliseRETINCProc As New CUserProc
        With finaliseRETINCProc
            .Name = "FinaliseRETINC"
            .Description = "Use this Add-in function on all Financial Report Designer Reports to generate a row of data with calculated Retaine Income. This is essential for the Balancing of Financials."
            .UseWhen = "Retained Income needs to be generated in your Financial Report"
        End With

        Return finaliseRETINCProc

    End Function

    ''' <summary>
    ''' Collects the non-empty first-column values of rangeName from row 2 onward. The loop stops at
    ''' the row count of the "RawData" range on the same sheet, not at the size of rangeName.
    ''' </summary>
    Public Function GetDistinctRangeColumn1Values(ByRef theBook As Object, sheetName As String, rangeName As String, startingRowsToIgnore As Long) As List(Of String)

        Dim distinctItems As New List(Of String)
        Dim xlsRange = theBook.Worksheets(sheetName).Range(rangeName).Value
        Dim lastRowIndex As Long = theBook.Worksheets(sheetName).Range("RawData").Rows.Count

        For i = LBound(xlsRange) + 1 To lastRowIndex
            If Not String.IsNullOrEmpty(xlsRange(i, 1)) Then
                distinctItems.Add(xlsRange(i, 1))
            End If
        Next

        ' Distinct uses default string equality, so values that differ only in case are kept as
        ' separate items.
        distinctItems = distinctItems.Distinct().ToList() 'Linq. to remove duplicates.  

        Return distinctItems
    End Function

    Public Function Test() As String
        Return "Test"
    End Function

End Class
