' Registers a set of add-in procedures with a host framework and implements them against an Excel
' workbook passed in late-bound as TheBook. Every public procedure takes the workbook plus a UI
' info object and returns an empty string on success or a failure message. FinaliseRETINC reads a
' column model from the first worksheet, copies one row per group of "R"-typed rows and fills the
' copies with values and formulas. _doMapAccountCategories reads saved mappings from workbook
' custom document properties, shows a mapping dialog, writes mapped labels into a named column and
' saves the result back as properties. Most procedures switch the thread culture to en-US while
' they run and restore it in Finally, then force garbage collection to release COM references.
Imports Evdavia.XLBI
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class Custom
    Inherits IAddInBaseClass

#Region "Add-in initialization. DO NOT REMOVE THIS."

    ''' <summary>
    ''' Each Get...AddIn factory builds a CUserProc describing one public procedure, and
    ''' AddUserProcs hands it to the base class; five procedures are registered here.
    ''' </summary>
    Public Sub New()

        'Purpose: Initialize all custom add-ins.

        AddUserProcs(GetSampleAddin1)
        AddUserProcs(GetSampleAddin2)
        AddUserProcs(GetFinaliseRETINCAddIn)
        AddUserProcs(GetMapAccountCategoriesAddIn)
        AddUserProcs(GetAddNewAccountsAddIn)
    End Sub

#End Region

    ''' <summary>
    ''' The window handle of the Excel application is passed to the user32 call, which writes the
    ''' owning process ID into the ByRef IntPtr; the call's own return value, the thread ID, is
    ''' ignored.
    ''' </summary>
    Public Function GetExcelProcessID(ByVal excelApplication) As Integer
        Dim excelApplicationProcessId As IntPtr
        GetWindowThreadProcessId(excelApplication.hWnd, excelApplicationProcessId)
        Return excelApplicationProcessId.ToInt32
    End Function

    ''' <summary>
    ''' Converts a 1-based column number to its letter name by splitting off the last digit in base
    ''' 26 with no zero digit, recursing for the leading part once it exceeds 26. For example, 28
    ''' gives Col2 = 2 and Col1 = 1, so "A" and then "B" are appended to give "AB". Zero or a
    ''' negative number skips all branches and returns an empty string.
    ''' </summary>
    Public Function GetXLCol(Col As Integer) As String
        Dim Tmp As String

        'Purpose: Convert 1,2,3,4,... to A,B,C,D... etc for Excel Column

        If Col > 16384 Then
            ' 16384 is the last column of a worksheet (XFD), so larger numbers are rejected before
            ' any conversion.
            Throw New Exception(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETXLCOL_TOO_MANY_COLUMNS", "Can't handle this many columns in Excel : ") & Col)
        End If

        ' Col1 holds the part not yet converted, and Col2 holds the current base-26 remainder.
        Dim Col1 As Long
        Dim Col2 As Long
        Dim Temp As Long
        Tmp = ""
        Col1 = Col
        Col2 = 0
        Do While Col1 <> 0
            ' Col1 can equal 26 here only on the first pass, when Col itself is 26, because every
            ' later pass sets Col1 to zero or to a remainder below 26.
            If Col1 = 26 Then
                If Col = 26 Then
                    ' Handle special case of Col = 26
                    Tmp = (Tmp & "Z")
                Else
                    ' Handle special case of Col = 52, 78, 104, etc
                    Tmp = (Tmp & "A")
                End If
                Exit Do
            End If
            ' A remainder of 0 means the last letter is "Z", and the leading part must then be
            ' reduced by one, since this numbering has no zero digit.
            Col2 = Col1 Mod 26
            Col1 = Col1 \ 26
            ' Col1 is now the count of whole 26-blocks, which becomes the leading letter or
            ' letters.
            If Col1 > 0 Then
                ' More than 26 blocks needs two or more leading letters, so those are produced by
                ' a recursive call. For example, 703 gives Col2 = 1 and Col1 = 27; GetXLCol(27)
                ' returns "AA", so the result is "AAA".
                If Col1 > 26 Then
                    If Col2 = 0 Then
                        ' For example, 702 gives Col2 = 0 and Col1 = 27, so GetXLCol(26) = "Z"
                        ' plus "Z" gives "ZZ". The loop then ends on the next check, because Col2
                        ' is 0.
                        Tmp = Tmp & GetXLCol(Col1 - 1) & "Z"
                    Else
                        ' The recursion has already produced every leading letter, so the final
                        ' letter is appended and the loop exits at once.
                        Tmp = Tmp & GetXLCol(Col1) & Chr(65 + Col2 - 1)
                        Col1 = 0
                        Exit Do
                    End If
                Else
                    If Col2 = 0 Then
                        ' With a zero remainder the leading letter steps back by one. For example,
                        ' 52 gives Col1 = 2, so Chr(65) = "A" and then "Z" give "AZ".
                        Tmp = (Tmp & Chr(65 + Col1 - 2) & "Z")
                    Else
                        Tmp = (Tmp & Chr(65 + Col1 - 1))
                    End If
                End If
            End If
            ' A non-zero remainder is the last letter. When the remainder is zero, the "Z" was
            ' already appended above.
            If Col2 > 0 Then
                Tmp = (Tmp & Chr(65 + Col2 - 1))
            End If
            ' Col2 is a Mod 26 result and never exceeds 26, so this always sets Col1 to 0 and the
            ' loop runs one pass after the special case.
            If Col2 > 26 Then
                Temp = Fix(Col2 Mod 26)
                Col1 = Temp
            Else
                Col1 = 0
            End If
        Loop
        ' The function name is assigned as its return value, VB-style.
        GetXLCol = (Tmp)
    End Function

    ''' <summary>
    ''' Drops the runtime callable wrapper's references and then sets the caller's variable to
    ''' Nothing through ByRef, so the caller cannot use the released wrapper again.
    ''' </summary>
    Private Sub ReleaseCOMObject(ByRef objCOM As Object)
        If Not objCOM Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)
            objCOM = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies each selected "R"-typed row of the first worksheet and fills the copies from the
    ''' first virtual row of the column model. The method returns early without changes when a row
    ''' is already tagged RETINC in the identifier column. The result string is empty on success or
    ''' an early exit, and "[FAIL]: " plus the message on any exception.
    ''' </summary>
    Public Function FinaliseRETINC(ByRef TheBook As Object, UI_Info As Object) As String

        'Purpose: prepares income statement

        Const xlDown As Integer = -4121

        ' The caller's culture is captured before the switch, so Finally can restore it on every
        ' exit path, including the early returns.
        Dim SystemCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

        Dim VirtualRows As Evdavia.XLBI.ColumnSet
        Dim InputBook As Object
        Dim InputSheet As Object
        Dim oRangeR As Object
        Dim oRangeType As Object
        Dim oRangeIdent As Object
        Dim application As Object
        Dim app As Object
        Dim newRangeName As String
        Dim newRangeRow As Long
        Dim newRangeCol As Long
        Dim newRangeValue As Object
        Dim objVariables As List(Of Evdavia.XLBI.Variable)
        Dim objVariables2 As List(Of Evdavia.XLBI.Variable)
        Dim dblXLCell As Object
        Dim lngXLLastRow As Long
        Dim lngRowsIn As List(Of Long)
        Dim lngRETINCRow As Long
        Dim varValuesR As Object
        Dim varValuesIdent As Object
        Dim boolKeyColumn As Boolean
        Dim lngColType_RE As Long
        Dim varValuesType As Object
        Dim blnTypeFound As Boolean
        Dim lngMovedRows As Long
        Dim strGroupByField As String
        Dim col_SRows_Grouped As List(Of String)
        Dim strRowGroup As String
        Dim boolRowFound As Boolean
        Dim boolRowHasNotBeenAdded As Boolean

        Try

            'Load res file if needed
            If LangResource.LocalResourceRequired = True Then
                If LangResource.LocalResourceLoaded = False Then
                    LangResource.LoadResourceFile(TheBook)
                End If
            End If

            ' The en-US culture keeps the formula text and the numbers written into cells in the
            ' form that the Formula property expects.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")

            'input sheet
            Dim InputSheetName As String = TheBook.Worksheets(1).Name

            'Setup fields
            VirtualRows = New Evdavia.XLBI.ColumnSet(TheBook, InputSheetName)

            InputSheet = TheBook.Worksheets(InputSheetName)

            ' A model with no virtual rows gives nothing to copy, so the method returns success
            ' without touching the sheet.
            If VirtualRows.VirtualRows Is Nothing Then
                Return ""
            Else
                If VirtualRows.VirtualRows.Length = 0 Then
                    Return ""
                End If
            End If

            InputSheet.Visible = True

            'retrieve identifier column
            oRangeR = InputSheet.Range(VirtualRows.IdentifierColumns(0).Name)
            ' Value of a multi-cell range is a 1-based two-dimensional array. The IsArray check
            ' below handles a single-cell range, which returns a scalar instead.
            varValuesR = oRangeR.Value

            'look for tag RETINC in the column. If existing do not duplicate the last row, 
            'otherwise duplicates the last row
            lngRETINCRow = -1
            objVariables = New List(Of Evdavia.XLBI.Variable)
            objVariables2 = New List(Of Evdavia.XLBI.Variable)
            ' This last used row bounds both scans below, so the identifier range and the Type
            ' range must cover at least this many rows.
            lngXLLastRow = GetUsedRowsIncludingUnusedFirstRows(InputSheet)

            lngRowsIn = New List(Of Long)
            ' When the first virtual row names a group-by column, one row is copied per distinct
            ' value in that column. Without one, only the first "R" row is copied.
            strGroupByField = VirtualRows.VirtualRows(0).NewRowForEveryDistinctValueInColumn
            oRangeIdent = Nothing
            varValuesIdent = Nothing
            boolKeyColumn = If(String.IsNullOrEmpty(strGroupByField), False, True)
            col_SRows_Grouped = New List(Of String)

            ' The group-by name is used directly as a named range on the input sheet, so a missing
            ' name throws and ends the method with "[FAIL]".
            If boolKeyColumn Then
                'Used for aggregating multiple rows with the same value according to the group by column in the model
                oRangeIdent = InputSheet.Range(strGroupByField)
                varValuesIdent = oRangeIdent.Value
            End If

            'Locate row_type column
            Try
                ' A separate probe turns a missing "Type" name into a clear localized message
                ' instead of a generic COM error.
                Dim test = InputSheet.Range("Type") 'isolate this specific range
            Catch ex As Exception
                Throw New Exception(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_FINALISERETINC_NAMED_RANGE_DOESNT_EXIST", "Named range ""Type"" doesn't exist"))
            End Try

            lngColType_RE = InputSheet.Range("Type").Column
            ' The Type values are read from row 1 to the last used row of that column's letter
            ' range. The array index then equals the sheet row, and the scan below uses it as a
            ' sheet row number.
            varValuesType = InputSheet.Range(GetXLCol(lngColType_RE) & "1" & ":" & GetXLCol(lngColType_RE) & lngXLLastRow).Value

            'Look for Row RETINC
            boolRowFound = False
            If IsArray(varValuesR) Then
                ' Starting one past the lower bound skips the header row. The match ignores case,
                ' so "retinc" also counts as already finalised.
                For lngXLRow_RE = LBound(varValuesR, 1) + 1 To lngXLLastRow
                    If varValuesR(lngXLRow_RE, 1) IsNot Nothing AndAlso Not String.IsNullOrEmpty(varValuesR(lngXLRow_RE, 1)) Then
                        If varValuesR(lngXLRow_RE, 1).ToString.ToUpper = "RETINC" Then
                            boolRowFound = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' A RETINC row means the sheet was already finalised, so returning here stops a second
            ' run from adding duplicate rows.
            If boolRowFound Then
                'Skip adding new rows as it already exists
                Return ""
            End If

            'Find rows flagged "R"
            If IsArray(varValuesType) Then
                ' Only a cell whose text is "R" in any case is a candidate. Empty and Nothing
                ' cells are skipped before ToString is called.
                For lngXLRow_RE = LBound(varValuesType, 1) + 1 To lngXLLastRow
                    If varValuesType(lngXLRow_RE, 1) IsNot Nothing AndAlso Not String.IsNullOrEmpty(varValuesType(lngXLRow_RE, 1)) Then
                        If varValuesType(lngXLRow_RE, 1).ToString.ToUpper = "R" Then
                            lngRETINCRow = lngXLRow_RE
                            ' Without a group-by column, only the first "R" row is kept and the
                            ' scan stops.
                            If Not boolKeyColumn Then
                                lngRowsIn.Add(lngRETINCRow)
                                Exit For
                            Else
                                'Need to aggregate rows with the same unique values
                                strRowGroup = ""
                                boolRowHasNotBeenAdded = True
                                ' The group value is read at the sheet row index, which lines up
                                ' only when the group-by range starts at row 1. Empty cells map to
                                ' the group "", so all blank-group rows share one copy.
                                If varValuesIdent(lngRETINCRow, 1) IsNot Nothing AndAlso Not String.IsNullOrEmpty(varValuesIdent(lngRETINCRow, 1)) Then
                                    strRowGroup = varValuesIdent(lngRETINCRow, 1)
                                End If
                                ' This is a linear, case-insensitive duplicate check. Rows "Sales"
                                ' and "SALES" fall in one group, and only the first row seen for
                                ' each group is kept.
                                For Each col_SRows_Grouped_Value In col_SRows_Grouped
                                    If col_SRows_Grouped_Value.ToUpper = strRowGroup.ToUpper Then
                                        boolRowHasNotBeenAdded = False
                                    End If
                                Next
                                If boolRowHasNotBeenAdded Then
                                    lngRowsIn.Add(lngRETINCRow)
                                    col_SRows_Grouped.Add(strRowGroup)
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' If there is no "R" row, or every candidate was a duplicate, the method ends without
            ' inserting anything.
            If lngRowsIn.Count = 0 Then
                'Nothing was found to add
                Return ""
            End If

            'clear the defaults
            For Each objVariable In VirtualRows.CommonReportVariables
                ' The same Variable instance goes into both lists, so objVariables2 is the full
                ' set that the evaluator can resolve names against while each one is expanded.
                Dim newVariable As New Evdavia.XLBI.Variable
                newVariable.Name = objVariable.Name
                newVariable.Calc = objVariable.Calculation
                objVariables.Add(newVariable)
                objVariables2.Add(newVariable)
            Next

            'Include variables at column level or at virtual row level
            For Each virtualCell As Evdavia.XLBI.VirtualCell In VirtualRows.VirtualRows(0).Cells
                ' The ValueCalc of the shared first virtual row is rewritten in place, once before
                ' the copy loop. Each variable name found in it is replaced by the Excel formula
                ' text that the evaluator produces for it.
                If virtualCell.ValueCalc IsNot Nothing Then
                    For Each objVariable As Evdavia.XLBI.Variable In objVariables
                        If virtualCell.ValueCalc.IndexOf(objVariable.Name) <> -1 Then
                            virtualCell.ValueCalc = Replace(virtualCell.ValueCalc, objVariable.Name, Evdavia.XLBI.VariableEvaluator.GetVariableExcelFormula(InputSheet.Name, objVariable, objVariables2))
                        End If
                    Next
                End If
            Next

            ' The rows are processed in the order they were found. The index adjustment below
            ' keeps later entries pointing at their original rows after each insert.
            For lngLoop = 0 To lngRowsIn.Count - 1
                lngRETINCRow = lngRowsIn(lngLoop)

                'select the new row
                InputSheet.Select()
                ' Rows(...).Copy followed by Insert on the selection pastes the copied row above
                ' the original. The copy takes the index lngRETINCRow and the source row moves
                ' down to lngRETINCRow + 1.
                InputSheet.Rows(lngRETINCRow).Select()

                'copy the row
                InputSheet.Rows(lngRETINCRow).Copy()

                'insert
                app = InputSheet.Application
                application = app.Selection
                ' xlDown (-4121) moves the existing cells down to make room for the pasted row.
                application.Insert(Shift:=xlDown)

                ' Every stored row below the insert point moves down by one. For example, rows {5,
                ' 9} become {5, 10} after inserting at 5.
                For i = 0 To lngRowsIn.Count - 1
                    If lngRowsIn(i) > lngRETINCRow Then
                        lngRowsIn(i) += 1
                    End If
                Next

                'Replace variables at column level with a cell value
                For Each virtualCell As Evdavia.XLBI.VirtualCell In VirtualRows.VirtualRows(0).Cells
                    ' A literal Value takes priority: it is written as-is and the cell's ValueCalc
                    ' is then ignored.
                    If String.IsNullOrEmpty(virtualCell.Value) = False Then
                        'Find the cell name
                        Dim columnName As Object

                        Try
                            columnName = InputSheet.Range(virtualCell.ColumnName)
                        Catch ex As Exception
                            Continue For
                        End Try

                        ' Cells(row, 1) is relative to the named range's first cell, so it hits
                        ' sheet row lngRETINCRow only when the name starts at row 1, as a
                        ' whole-column name does.
                        columnName.Cells(lngRETINCRow, 1).Value = virtualCell.Value
                    ElseIf String.IsNullOrEmpty(virtualCell.ValueCalc) = False Then
                        ' ColumnName is used as a Like pattern, so one virtual cell can fill
                        ' several data columns. $$CURRCOL is replaced by each matching column's
                        ' name in turn.
                        For Each objColumn In VirtualRows.DataColumns
                            'Find the correct column name that the variables column refers to
                            If objColumn.Name.ToUpper Like virtualCell.ColumnName.ToUpper Then

                                Dim columnName As Object

                                Try
                                    columnName = InputSheet.Range(objColumn.Name)
                                Catch ex As Exception
                                    Continue For
                                End Try

                                ' Column names that do not exist as named ranges on the sheet were
                                ' skipped above, so the formula is written only into resolvable
                                ' columns.
                                columnName.Cells(lngRETINCRow, 1).Formula = "=" & Replace(virtualCell.ValueCalc, "$$CURRCOL", objColumn.Name)
                            End If
                        Next
                    End If

                Next

                ' ModifyCells entries apply to the row at lngRETINCRow + 1, which after the insert
                ' is the source row that was copied, not the new copy.
                If VirtualRows.ModifyCells IsNot Nothing Then
                    For Each objMod As Evdavia.XLBI.ModifyCell In VirtualRows.ModifyCells
                        ' Only the first data column whose name equals UPDATEColumnName, ignoring
                        ' case, is updated; Exit For stops the search there.
                        For Each objColumn As Evdavia.XLBI.StaticColumn In VirtualRows.DataColumns
                            'Find the correct column name that the variables column refers to
                            If objMod.UPDATEColumnName.ToUpper = objColumn.Name.ToUpper Then
                                ' Variable names are replaced with their Excel formula text before
                                ' the sheet qualifier is stripped, quoted ("'Sheet Name'!") or
                                ' not ("SheetName!").
                                Dim strSETValue As String = objMod.SETValue

                                'Replace variables defined in the variable tag
                                For Each objVariable In objVariables
                                    If strSETValue.IndexOf(objVariable.Name) <> -1 Then
                                        strSETValue = Replace(strSETValue, objVariable.Name, Evdavia.XLBI.VariableEvaluator.GetVariableExcelFormula(InputSheet.Name, objVariable, objVariables2))
                                    End If
                                Next

                                Dim oRowRange As Object
                                Dim oRowRange2 As Object

                                'Find the column range
                                oRowRange = InputSheet.Range(objColumn.Name)

                                'Remove the sheet name from the formula
                                strSETValue = strSETValue.Replace("'" & Replace(InputSheet.Name, "'", "''") & "'!", "").Replace(InputSheet.Name & "!", "")

                                ' The +1 offset points at the row moved down by the insert, using
                                ' the same name-relative addressing as the value writes above.
                                oRowRange2 = oRowRange.Cells(lngRETINCRow + 1, 1)

                                ' With the sheet qualifier stripped, the references resolve
                                ' against this sheet, the one that holds the formula.
                                oRowRange2.Formula = "=" & strSETValue
                                Exit For
                            End If
                        Next
                    Next
                End If

            Next

            Return ""

        Catch er As Exception

            ' Errors become a "[FAIL]: " result instead of propagating, so the caller gets the
            ' message as text.
            Return ("[FAIL]: " & er.Message)

        Finally

            'get rid of the threading code
            Threading.Thread.CurrentThread.CurrentCulture = SystemCulture

            ' Collecting twice, with finalizers waited on in between, lets finalizers release COM
            ' wrappers before the explicit releases below.
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            'get rid of the input
            If application IsNot Nothing Then
                ' FinalReleaseComObject drops every reference count on these wrappers at once, and
                ' the variables are then cleared.
                Marshal.FinalReleaseComObject(application)
            End If
            application = Nothing
            If app IsNot Nothing Then
                Marshal.FinalReleaseComObject(app)
            End If
            app = Nothing
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

            'get rid of the input
            VirtualRows = Nothing

            'get rid of the output
            If oRangeR IsNot Nothing Then
                ' These ranges and the sheet are released one by one. ReleaseCOMObject also sets
                ' each variable to Nothing.
                Marshal.ReleaseComObject(oRangeR)
                Marshal.FinalReleaseComObject(oRangeR)
                ReleaseCOMObject(oRangeR)
                System.GC.Collect()
            End If
            If InputSheet IsNot Nothing Then
                Marshal.ReleaseComObject(InputSheet)
                Marshal.FinalReleaseComObject(InputSheet)
                ReleaseCOMObject(InputSheet)
                System.GC.Collect()
            End If
            If oRangeIdent IsNot Nothing Then
                Marshal.ReleaseComObject(oRangeIdent)
                Marshal.FinalReleaseComObject(oRangeIdent)
                ReleaseCOMObject(oRangeIdent)
                System.GC.Collect()
            End If

        End Try

    End Function

    ''' <summary>
    ''' Asks an IPC client bound to this workbook's Excel process to add new accounts. The method
    ''' returns an empty string on success or "[FAIL]: " plus the message, and always restores the
    ''' caller's culture.
    ''' </summary>
    Public Function AddNewAccounts(ByRef TheBook As Object, UI_Info As Object) As String

        Dim SystemCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")

            ' The client is built from the process ID of TheBook's Excel instance, found through
            ' its window handle.
            Dim client As ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient = New ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient(GetExcelProcessID(TheBook.Application))
            client.AddNewAccounts()

            Return ""

        Catch er As Exception

            Return ("[FAIL]: " & er.Message)

        Finally

            'get rid of the threading code
            Threading.Thread.CurrentThread.CurrentCulture = SystemCulture

            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()
            System.GC.WaitForPendingFinalizers()

        End Try

    End Function

    ''' <summary>
    ''' Looks up a custom document property by name, ignoring case, and returns its value as a
    ''' string.
    ''' </summary>
    Private Function GetCustomProperty(TheBook As Object, propertyName As String, valueIfNotExist As String) As String

        Dim CDP As Object

        GetCustomProperty = ""
        For Each CDP In TheBook.CustomDocumentProperties
            If CDP.Name.ToString.ToUpper = propertyName.ToUpper Then
                GetCustomProperty = CDP.Value.ToString
                Exit For
            End If
        Next
        ' A property that exists but holds an empty value is treated the same as a missing one, so
        ' the default is returned.
        If GetCustomProperty = "" Then
            GetCustomProperty = valueIfNotExist
        End If

    End Function

    ''' <summary>
    ''' Turns a Nothing cell value into the given default, so dictionary lookups on blank cells use
    ''' "" instead of failing.
    ''' </summary>
    Private Function MapNothing(Val As Object, ValueIfNothing As String) As String
        If Val Is Nothing Then
            MapNothing = ValueIfNothing
        Else
            MapNothing = Val.ToString
        End If

    End Function

    ''' <summary>
    ''' Shows the mapping dialog and applies its result: each data row's value in MapColumnName is
    ''' looked up through the dialog's mappings and then through the saved category dictionary, and
    ''' the label found is written into the column named NewColumnMappedName. The mappings, the
    ''' dialog's labels and the category items are then saved as string custom document properties
    ''' for the next run. NoScreenIfNoUnmapped skips the dialog when every value is already mapped.
    ''' A Cancel returns "" after the header and name setup, without rewriting the column. Any
    ''' exception returns "[FAIL]: " plus its message.
    ''' </summary>
    Private Function _doMapAccountCategories(ByRef TheBook As Object, UI_Info As Object, MapColumnName As String, NewColumnMappedName As String, Optional NoScreenIfNoUnmapped As Integer = 0, Optional UseCustomisedLabels As Boolean = False) As String

        'Purpose: Ask user to map columns

        Const ACCOUNTCATEGORIES As String = "EvdaviaMapper_CategoryItem"
        ' The value 4 is the Office msoPropertyTypeString constant used when adding the string
        ' properties below.
        Const msoPropertyTypeString As Integer = 4
        ' The first dictionary is filled from the category-item properties, keyed by category. The
        ' second is rebuilt from the saved chunk text as source value to mapped group, the same
        ' pairs the dialog returns in MappedItems.
        Dim dicitionaryCategoryToMapped As New Dictionary(Of String, String)
        Dim dicitionaryMappedToCategory As New Dictionary(Of String, String)
        Dim listColumnNames As New List(Of String)
        Dim ColFound As Boolean = False
        Dim TargetColumn As Long = 0
        Dim LongestRowInRawData As Long = 0

        ''''''''''''''''''''''''''''''''''''''''''''''''
        'Get all column Values for RawData.Column(1)
        Dim RawDataSheet
        Dim sQuery_Part4 As String = ""
        Dim app As Object
        Dim frm As frmMAPDATA = Nothing

        Dim SystemCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

        Try

            'Load res file if needed
            If LangResource.LocalResourceRequired = True Then
                If LangResource.LocalResourceLoaded = False Then
                    LangResource.LoadResourceFile(TheBook)
                End If
            End If

            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")

            RawDataSheet = TheBook.Worksheets(1)
            ' This turns off any AutoFilter on the sheet before its rows are read.
            RawDataSheet.AutoFilterMode = False

            'Get the last row in the active worksheet
            LongestRowInRawData = GetUsedRowsIncludingUnusedFirstRows(RawDataSheet)


            ' Each matching property value must contain "<|>". A value without the separator, or a
            ' repeated category key, throws and ends the method with "[FAIL]".
            For i As Integer = 1 To TheBook.CustomDocumentProperties.Count
                Dim CDPItem As Object = TheBook.CustomDocumentProperties(i)
                If CDPItem.Name.ToString.ToUpper Like ACCOUNTCATEGORIES.ToUpper & "*" Then
                    ' The part before "<|>" is the category and the part after it is the label
                    ' written to the sheet, matching how the category items are saved near the
                    ' end.
                    Dim arr() As String = Split(CDPItem.Value.ToString, "<|>")
                    dicitionaryCategoryToMapped.Add(arr(0), arr(1))
                End If

                'get rid of this CDP from memory
                Marshal.ReleaseComObject(CDPItem)
                Marshal.FinalReleaseComObject(CDPItem)
                CDPItem = Nothing
            Next

            'Distinct list of Category from MapColumns
            listColumnNames = GetDistinctRangeColumn1Values(theBook:=TheBook, sheetName:=TheBook.Worksheets(1).name, rangeName:=MapColumnName, startingRowsToIgnore:=1)

            'check if an excel range exists
            Dim rng As Object
            ' The name can be workbook-level or sheet-scoped, so both "Name" and "Sheet!Name"
            ' forms are compared, ignoring case.
            For Each rng In RawDataSheet.Names
                If rng.Name.ToString.ToUpper = NewColumnMappedName.ToUpper Or rng.Name.ToString.ToUpper = (RawDataSheet.Name & "!" & NewColumnMappedName).ToUpper Then
                    ' A name whose reference was deleted points at #REF!. It is removed and
                    ' ColFound stays False, so the column is located again or created below.
                    If rng.Value = "=" & RawDataSheet.Name & "!" & "#REF!" Then
                        rng.Delete()
                        Exit For
                    Else
                        'existing range
                        With RawDataSheet.Range(rng.Name)
                            ' An existing valid name supplies the target column directly, and no
                            ' header search is done.
                            TargetColumn = .Column
                        End With
                        ColFound = True
                        Exit For
                    End If
                End If

            Next

            Dim CDP As Object
            Dim new_m_cellsCurrentReportCategory As Object
            Dim lo_m_cellsCurrentReportCategory As Object

            'if the Mapped column exists get its column number, else create it
            If ColFound = False Then
                'Store the used part of the first row to lo_m_cellsCurrentReportCategory
                lo_m_cellsCurrentReportCategory = RawDataSheet.Range(RawDataSheet.Cells(1, 1), RawDataSheet.Cells(1, RawDataSheet.UsedRange.Columns.Count))
                'get an array of the header values and look for the column number of the Mapped column
                Dim varLoadListColumns As Object = lo_m_cellsCurrentReportCategory.Value
                ColFound = False
                ' The header row is searched first, so a column that has the header text but no
                ' name is reused instead of a new one being added.
                For rank As Integer = LBound(varLoadListColumns, 2) To UBound(varLoadListColumns, 2)
                    If varLoadListColumns(1, rank) IsNot Nothing Then
                        If varLoadListColumns(1, rank).ToString.ToUpper = NewColumnMappedName.ToUpper Then
                            TargetColumn = rank
                            ColFound = True
                            Exit For
                        End If
                    End If
                Next
                'use the column after RawData if not found from the above look
                If ColFound = False Then
                    ' The fallback column is RawData's column count plus one, which is the first
                    ' column after RawData only when RawData starts in column A.
                    TargetColumn = RawDataSheet.Range("RawData").Columns.Count + 1 'could use listColumnNames.count instead; it is already distinctly populated with categories
                End If

                'Add a Description Column to RawData meta tagging each row
                new_m_cellsCurrentReportCategory = RawDataSheet.Cells(1, TargetColumn)
                ' The header is written and a sheet-level name is then added for the whole column,
                ' so later Range(NewColumnMappedName) calls find it.
                new_m_cellsCurrentReportCategory.Value = NewColumnMappedName

                'add to RawData.Names the Column name referring to the whole column
                RawDataSheet.Names.Add(Name:=NewColumnMappedName, RefersToR1C1:=RawDataSheet.Columns(TargetColumn))
            End If
            'container for the concatinated string
            sQuery_Part4 = ""

            Dim lngDocProp As Integer

            Dim sFilters_List As New System.Text.StringBuilder

            'loop thru TheBook.CustomDocumentProperties and get all items under name like 'ExcelGenieAccountCategories*' and concat them
            For lngDocProp = 1 To TheBook.CustomDocumentProperties.Count
                ' The chunks are appended in collection order. Their concatenation is the text
                ' that was split into pieces of at most 255 characters when it was last saved.
                CDP = TheBook.CustomDocumentProperties(lngDocProp)
                ' Unlike the category-item match above, this Like comparison is case-sensitive.
                If CDP.Name Like "ExcelGenieAccountCategories*" Then
                    sFilters_List.Append(CDP.Value)
                End If
                'get rid of this CDP from memory
                Marshal.ReleaseComObject(CDP)
                Marshal.FinalReleaseComObject(CDP)
                CDP = Nothing
            Next
            sQuery_Part4 = sFilters_List.ToString

            Dim arrMapped() As String
            Dim arrMapped2() As String
            Dim s As String
            Dim t As KeyValuePair(Of String, String)
            Dim u As String

            ' Empty saved text means no earlier mappings, so every distinct source value is left
            ' as unmapped.
            If Not sQuery_Part4 = "" Then

                'Separate the custom properties into unique pairs of account categories and mapped categories
                arrMapped = Split(sQuery_Part4, vbCrLf)

                'Split the custom properties into two: account categories and mapped categories
                For Each s In arrMapped

                    ' Each line is "group<separator>source value", the reverse of the dictionary's
                    ' key and value order. A line without the separator makes arrMapped2(1) throw.
                    arrMapped2 = Split(s, "<-!----!---!-->")

                    ' The source value becomes the key. A source value that appears twice in the
                    ' saved text throws here.
                    dicitionaryMappedToCategory.Add(arrMapped2(1), arrMapped2(0))

                Next

                'Remove items already in the saved layout categories
                For Each t In dicitionaryMappedToCategory
                    ' Values already mapped are removed from the distinct list, so listColumnNames
                    ' ends up holding only unmapped values. The comparison is case-sensitive, and
                    ' Exit For leaves before the modified list is enumerated again.
                    For Each u In listColumnNames
                        If t.Key = u Then
                            listColumnNames.Remove(u)
                            Exit For
                        End If
                    Next
                Next

            End If

            ' The parts are joined and then formatted, so the {0} in part 4 receives the target
            ' column name.
            Dim strMapInfo As String = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_DETAILMSG_PART1", "This form allows you to manage the mapping between financial categories and Row Reporting Groups for the following reasons:") & Environment.NewLine
            strMapInfo &= LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_DETAILMSG_PART2", "1. The default report designer layouts within this report require these mappings to be setup as they are not specific to your General Ledger.") & Environment.NewLine
            strMapInfo &= LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_DETAILMSG_PART3", "2. You can add your own customized Row Reporting Groups to change your available row options when designing your reports.") & Environment.NewLine & Environment.NewLine
            strMapInfo &= LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_DETAILMSG_PART4", "The mappings and groupings performed here are saved within a grouping field in Sheet1 of your Excel Workbook called ‘{0}’. Please select the Help Icon to learn more about this form.") & Environment.NewLine
            strMapInfo = String.Format(strMapInfo, NewColumnMappedName)

            ' The two constructor calls differ only in the resource keys used for the captions,
            ' the second set ending in "2".
            If UseCustomisedLabels Then
                frm = New frmMAPDATA(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_MAP_FINANCIAL_CATEGORIES", "Map Financial Categories to Row Reporting Groups"), strMapInfo, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_ROW_REPORTING_GROUPS", "Row Reporting Groups"), LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_MAPPED_SYSTEM_CATEGORIES", "Mapped Categories"), LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_UNMAPPED_SYSTEM_CATEGORIES", "Unmapped Categories"), dicitionaryCategoryToMapped, dicitionaryMappedToCategory, listColumnNames, MapColumnName, NewColumnMappedName, GetHelpFilePath(TheBook))
            Else
                frm = New frmMAPDATA(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_MAP_FINANCIAL_CATEGORIES2", "Map Financial Categories to Row Reporting Groups"), strMapInfo, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_ROW_REPORTING_GROUPS2", "Row Reporting Groups"), LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_MAPPED_SYSTEM_CATEGORIES2", "Mapped Categories"), LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM__DOMAPACCOUNTCATEGORIES_UNMAPPED_SYSTEM_CATEGORIES2", "Unmapped Categories"), dicitionaryCategoryToMapped, dicitionaryMappedToCategory, listColumnNames, MapColumnName, NewColumnMappedName, GetHelpFilePath(TheBook))
            End If

            frm.txtGroupFrom.Text = MapColumnName
            frm.txtGroupInto.Text = NewColumnMappedName

            ' When nothing is unmapped and the caller asked to skip the screen, the dialog is not
            ' shown. The column is still rewritten below from the form's initial MappedItems.
            If listColumnNames.Count = 0 And NoScreenIfNoUnmapped <> 0 Then
                'do nothing
            Else
                frm.TopMost = True
                ' Cancel ends the method here with "" and without rewriting the column. A header
                ' or name added above stays in the workbook.
                If frm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                    frm.Close()
                    frm.Dispose()
                    frm = Nothing
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    GC.Collect()
                    GC.WaitForPendingFinalizers()


                    'get rid of the input
                    Marshal.ReleaseComObject(RawDataSheet)
                    ' The sheet wrapper is released and set to Nothing before the early return, so
                    ' Finally has nothing more to release for it.
                    Marshal.FinalReleaseComObject(RawDataSheet)
                    RawDataSheet = Nothing
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    Return ""
                End If
            End If

            Dim MapColumnNameColumn As Long = RawDataSheet.Range(MapColumnName).Column

            Dim MatrixWithCat As Object
            Dim MapColumnNameRange As Object

            ' The source values from row 1 to the last used row are read in one call. Index (r, 1)
            ' equals sheet row r, because the range starts at row 1.
            MatrixWithCat = RawDataSheet.Range(RawDataSheet.Cells(1, MapColumnNameColumn), RawDataSheet.Cells(LongestRowInRawData, MapColumnNameColumn)).Value

            Dim NewColumnNamedMappedNameColumn As Long = RawDataSheet.Range(NewColumnMappedName).Column

            Dim MatrixWithCatMapped As Object

            ' This is kept as a Range, not a Value, so the rebuilt array can be written back in a
            ' single assignment below.
            MatrixWithCatMapped = RawDataSheet.Range(RawDataSheet.Cells(1, NewColumnNamedMappedNameColumn), RawDataSheet.Cells(LongestRowInRawData, NewColumnNamedMappedNameColumn))

            'clear the range
            RawDataSheet.Range(NewColumnMappedName).Clear()

            Dim MatrixWithCatMapped_Value As Object

            ' The value array is read after the Clear, so every cell starts empty. Rows with no
            ' mapping stay blank instead of keeping old labels.
            MatrixWithCatMapped_Value = MatrixWithCatMapped.Value

            ' Row 1 is the header and is restored, because the Clear above also removed it.
            MatrixWithCatMapped_Value(1, 1) = NewColumnMappedName 'put a header in
            Dim intRow As Long
            ' Row 1 is skipped, so a header is never treated as a source value.
            For intRow = 2 To LongestRowInRawData

                ' This is a two-step lookup: the source value maps to a group in MappedItems, and
                ' the group maps to a label in the category dictionary. For example, "Cash" mapped
                ' to "CA", with "CA" -> "Current Assets" saved, writes "Current Assets". If either
                ' step misses, the row stays empty.
                If frm.MappedItems.ContainsKey(MapNothing(MatrixWithCat(intRow, 1), "")) AndAlso dicitionaryCategoryToMapped.ContainsKey(frm.MappedItems.Item(MapNothing(MatrixWithCat(intRow, 1), ""))) Then
                    MatrixWithCatMapped_Value(intRow, 1) = dicitionaryCategoryToMapped.Item(frm.MappedItems.Item(MapNothing(MatrixWithCat(intRow, 1), "")))
                End If

            Next

            'store it properly (OK / Cancel)
            MatrixWithCatMapped.Value = MatrixWithCatMapped_Value

            ' The mappings are saved as lines of "group<separator>source value" joined by CRLF.
            ' This is exactly the format parsed at the start, so a saved mapping round-trips.
            Dim sDictionary As New System.Text.StringBuilder
            For Each keyValue In frm.MappedItems
                ' CRLF is placed only between lines, so splitting the text yields no empty
                ' trailing entry.
                If sDictionary.Length > 0 Then sDictionary.Append(vbCrLf)
                sDictionary.Append(keyValue.Value) 'key
                sDictionary.Append("<-!----!---!-->")
                sDictionary.Append(keyValue.Key) 'value
            Next

            'Note. We could also build a list of items from the standard categories which are NOT in the DefaultCategories_DICTIONARY and store those in .Value(2)

            'split this into chunks of 255 characters and store each one in a custom document property

            Dim listChunks As New List(Of String)
            Dim chunk As Short = 0
            ' Text of up to 255 characters is saved as a single chunk, which keeps each property
            ' value within 255 characters.
            If sDictionary.Length <= 255 Then
                listChunks.Add(sDictionary.ToString)
            Else

                Dim idx_sDictionary As Integer

                ' The counter reaches 255 at every 255th character, and the 255 characters ending
                ' there are copied as one chunk.
                For idx_sDictionary = 0 To sDictionary.Length - 1
                    chunk = chunk + 1
                    If chunk = 255 Then
                        chunk = 0
                        Dim buffer(254) As Char
                        ' At idx = 254 this copies characters 0 to 254. At idx = 509 it copies
                        ' characters 255 to 509.
                        sDictionary.CopyTo(idx_sDictionary - 255 + 1, buffer, 0, 255) 'down to index - 255
                        listChunks.Add(New String(buffer))
                        ' If fewer than 256 characters remain after this chunk, they form the last
                        ' chunk and the loop ends. For example, a 600-character text gives chunks
                        ' of 255, 255 and 90 characters.
                        If idx_sDictionary + 255 + 1 > sDictionary.Length Then
                            'copy everything from index to end
                            Dim remainingLength As Short = sDictionary.Length - idx_sDictionary - 1
                            ' remainingLength is Length - idx - 1. For 600 characters at idx = 509
                            ' this is 90, copied from index 510 to the end.
                            Dim bufferNext(remainingLength - 1) As Char
                            sDictionary.CopyTo(idx_sDictionary + 1, bufferNext, 0, remainingLength)
                            listChunks.Add(New String(bufferNext))
                            Exit For
                        End If
                    End If
                Next
            End If

            'store each chunk as a custom document property in TheBook. The name of the Custom Document Property is ExcelGenieAccountCategories<number>
            'First, remove any existing custom document properties named 'ExcelGenieAccountCategories*'

            Dim CDPToDelete As Object
            Dim blnDeleted As Boolean
            Do
                blnDeleted = False
                For lngDocProp = 1 To TheBook.CustomDocumentProperties.Count
                    CDP = TheBook.CustomDocumentProperties(lngDocProp)
                    ' Deleting changes the collection indexes, so the scan restarts from 1 after
                    ' each delete and stops after a pass that deletes nothing. This removes every
                    ' EvdaviaMapper_* property as well as the chunks; all of them are written
                    ' again below.
                    If CDP.Name Like "ExcelGenieAccountCategories*" Or CDP.Name Like "EvdaviaMapper_*" Then
                        CDPToDelete = TheBook.CustomDocumentProperties(CDP.Name)
                        CDPToDelete.Delete()
                        blnDeleted = True
                        Exit For
                    End If

                    'get rid of this CDP from memory
                    Marshal.ReleaseComObject(CDP)
                    Marshal.FinalReleaseComObject(CDP)
                    CDP = Nothing
                Next
            Loop While blnDeleted


            'This dialog/mapping instruction info will be displayed in the Upload Wizard
            TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_Title", LinkToContent:=False, Type:=msoPropertyTypeString, Value:=frm.Text)
            TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_Description", LinkToContent:=False, Type:=msoPropertyTypeString, Value:=frm.lblDescription.Text)
            TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_MapTOListDescription", LinkToContent:=False, Type:=msoPropertyTypeString, Value:=frm.lblMapTO.Text)
            TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_MapFROMListDescription", LinkToContent:=False, Type:=msoPropertyTypeString, Value:=frm.lblMapFROM.Text)
            TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_UnMappedListDescription", LinkToContent:=False, Type:=msoPropertyTypeString, Value:=frm.lblUnmapped.Text)
            TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_OKButtonDescription", LinkToContent:=False, Type:=msoPropertyTypeString, Value:=frm.cmdOK.Text)
            TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_MapColumnName", LinkToContent:=False, Type:=msoPropertyTypeString, Value:=MapColumnName)
            TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_NewColumnMappedName", LinkToContent:=False, Type:=msoPropertyTypeString, Value:=NewColumnMappedName)

            ' The category items are numbered from 1, in the order of the dialog's list view, as
            ' "category<|>label" pairs that the loop at the start reads back.
            Dim lngLoop As Long = 1
            'Save the Mappings in CDP to be used later
            For Each lwiItem As ListViewItem In frm.lvwMapTO.Items
                'store it as a custom property

                TheBook.CustomDocumentProperties.Add(Name:="EvdaviaMapper_CategoryItem" & lngLoop, LinkToContent:=False, Type:=msoPropertyTypeString, Value:=lwiItem.Text & "<|>" & lwiItem.SubItems(1).Text)
                lngLoop += 1
            Next

            ' In design mode the chunk properties removed above are not written again, so the next
            ' run starts with every source value unmapped.
            If Not frm.MapperDesignMode Then 'Only save this when the mappings are not made in Mapper Design Mode

                'store the layout categories too
                Dim intToken As Long = 0
                ' The chunks are numbered from 0 in order. The reader concatenates them in
                ' collection order, not by their number.
                For Each Str As String In listChunks
                    TheBook.CustomDocumentProperties.Add(Name:="ExcelGenieAccountCategories" & intToken, LinkToContent:=False, Type:=msoPropertyTypeString, Value:=Str)
                    intToken = intToken + 1
                Next
            End If

            'get this object from memory!
            If Not frm Is Nothing Then
                ' The form is closed and disposed on success. Finally disposes it again only if
                ' the variable is still set, which covers the error paths.
                frm.Close()
                frm.Dispose()
            End If

            Return ""

        Catch ex As Exception
            Return "[FAIL]: " & ex.Message
        Finally
            ' The caller's culture is restored even when the method fails or returns early.
            Threading.Thread.CurrentThread.CurrentCulture = SystemCulture

            'get rid of the input
            RawDataSheet = Nothing

            ' On error paths the form may still be open, so it is disposed here. On the Cancel
            ' path frm is already Nothing.
            If frm IsNot Nothing Then
                frm.Dispose()
                frm = Nothing
            End If

        End Try

    End Function


    ''' <summary>
    ''' Builds a help folder path from the value of the workbook name ENG_BI_CORE_LOCATION. If that
    ''' name does not exist, the result is Nothing.
    ''' </summary>
    Private Function GetHelpFilePath(ByRef TheBook As Object) As String
        Dim TheBookNames As Object

        If DoesNameExist("ENG_BI_CORE_LOCATION", TheBook, False) = True Then
            TheBookNames = TheBook.Names("ENG_BI_CORE_LOCATION")
            GetHelpFilePath = TheBookNames.Value
            ' A name's Value is its formula text, like ="C:\x", so the "=" and the quotes are
            ' removed to leave the bare path.
            GetHelpFilePath = Replace(GetHelpFilePath, "=", "")
            GetHelpFilePath = Replace(GetHelpFilePath, """", "")

            'append the root BIRES directory to the ENG_BI_ROOT_BIRES
            GetHelpFilePath = (GetHelpFilePath & "\BIRES\Help\" & GetLanguageCode(TheBook) & "\")
        End If
    End Function

    ''' <summary>
    ''' Returns the language code held in the workbook name ENG_BI_LANG_CODE, with quotes and "="
    ''' removed. If the name cannot be read, the function falls back to "en".
    ''' </summary>
    Private Function GetLanguageCode(ByRef TheBook As Object) As String

        GetLanguageCode = "en"
        Try
            ' A missing name throws here, and the empty Catch leaves the "en" default in place.
            GetLanguageCode = TheBook.Names.Item("ENG_BI_LANG_CODE").Value
            GetLanguageCode = GetLanguageCode.Replace(Chr(34), "")
            GetLanguageCode = GetLanguageCode.Replace("=", "")
        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Reports whether a workbook-level name exists by trying to read its value and checking for a
    ''' resulting error.
    ''' </summary>
    Public Function DoesNameExist(Name As String, ByRef TheBook As Object, Optional ThrowError As Boolean = False) As Boolean

        ' Resume Next turns the failed lookup into an Err.Number check, so no exception leaves
        ' this method unless ThrowError asks for one.
        On Error Resume Next
        Err.Clear()
        Dim strValue As String = TheBook.names(Name).value 'Throw an error if it doesn't exist
        If Err.Number = 0 Then
            DoesNameExist = True
        Else
            DoesNameExist = False
            ' With ThrowError set, a missing name raises a vbObjectError with a localized message,
            ' after error trapping is turned back on.
            If ThrowError Then
                On Error GoTo 0
                Err.Raise(vbObjectError, , String.Format(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_DOESNAMEEXIST_RANGE_ALREADY_EXISTS", "The named range [{0}] already exists."), Name))
            End If
        End If

    End Function

#Region "Add your functions as methods of this class."

    ''' <summary>
    ''' Uses the caption resource keys without the "2" suffix. Otherwise it is the same as
    ''' MapAccountCategoriesCust.
    ''' </summary>
    Public Function MapAccountCategories(ByRef TheBook As Object, UI_Info As Object, MapColumnName As String, NewColumnMappedName As String, Optional NoScreenIfNoUnmapped As Integer = 0) As String
        Return _doMapAccountCategories(TheBook, UI_Info, MapColumnName, NewColumnMappedName, NoScreenIfNoUnmapped, False)
    End Function

    ''' <summary>
    ''' Passes True for UseCustomisedLabels, which selects the caption resource keys with the "2"
    ''' suffix.
    ''' </summary>
    Public Function MapAccountCategoriesCust(ByRef TheBook As Object, UI_Info As Object, MapColumnName As String, NewColumnMappedName As String, Optional NoScreenIfNoUnmapped As Integer = 0) As String
        Return _doMapAccountCategories(TheBook, UI_Info, MapColumnName, NewColumnMappedName, NoScreenIfNoUnmapped, True)
    End Function

    ''' <summary>
    ''' Shows the workbook name in a message box. Errors return the bare exception message, without
    ''' the "[FAIL]: " prefix used elsewhere.
    ''' </summary>
    Public Function Sample1(ByRef TheBook As Object, UI_Info As Object) As String

        ' Purpose: Very simple sample code.

        Try

            MessageBox.Show(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_SAMPLE1_INSIDE_THE_ADDIN", "Inside the add-in: The Excel Book is called ") & TheBook.name, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_SAMPLE1_IN_SAMPLE1_METHOD", "In Sample1 Method"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return ""

        Catch ex As Exception
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' The Name matches the public FinaliseRETINC method, and the procedure takes no extra
    ''' parameters.
    ''' </summary>
    Private Function GetFinaliseRETINCAddIn() As CUserProc

        ' Purpose: Define the FinaliseRETINC procedure to Add-In management system.

        GetFinaliseRETINCAddIn = New CUserProc
        With GetFinaliseRETINCAddIn

            .Name = "FinaliseRETINC"
            .Description = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETFINALISERETINCADDIN_PREPARES_RETAINED_INCOME", "Prepares retained income")
            .UseWhen = "ALWAYS"

        End With

    End Function

    ''' <summary>
    ''' The three parameters are declared in the same order as MapAccountCategories' arguments after
    ''' TheBook and UI_Info: the source column, the target column and the skip-screen flag.
    ''' </summary>
    Private Function GetMapAccountCategoriesAddIn() As CUserProc

        ' Purpose: Define the MapAccountCategories procedure to Add-In management system.

        GetMapAccountCategoriesAddIn = New CUserProc
        With GetMapAccountCategoriesAddIn

            .Name = "MapAccountCategories"
            .Description = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETMAPACCOUNTCATEGORIESADDIN_GROUP_ACCOUNT_CATEGORIES", "Group account categories")
            .UseWhen = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETMAPACCOUNTCATEGORIESADDIN_ALWAYS", "ALWAYS")

            ' "GROUPNAME" and "PrimaryGrouping" are given as the last two AddParameter arguments
            ' for the two column parameters.
            .AddParameter("GroupFromColumn", LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETMAPACCOUNTCATEGORIESADDIN_COLUMN_GROUP_FROM", "A column in Sheet1 to group from"), 1, "", "GROUPNAME", "GROUPNAME")
            .AddParameter("GroupIntoColumn", LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETMAPACCOUNTCATEGORIESADDIN_COLUMN_GROUP_INTO", "A column in Sheet1 to group into"), 1, "", "PrimaryGrouping", "PrimaryGrouping")
            .AddParameter("DisplayOnlyIfMappingsNeeded", LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETMAPACCOUNTCATEGORIESADDIN_DISPLAY_MAPPINGS", "Only display the mapping screen if mappings need to be done - enter 1 for YES else enter 0 for NO"), 2, "", "1", "1")

        End With

    End Function

    ''' <summary>
    ''' The Name matches the public AddNewAccounts method, and no parameters are declared.
    ''' </summary>
    Private Function GetAddNewAccountsAddIn() As CUserProc

        ' Purpose: Define the AddNewAccounts procedure to Add-In management system.

        GetAddNewAccountsAddIn = New CUserProc
        With GetAddNewAccountsAddIn

            .Name = "AddNewAccounts"
            .Description = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_ADDNEWACCOUNTS", "Add New Accounts")
            .UseWhen = "ALWAYS"

        End With

    End Function

    ''' <summary>
    ''' Registers Sample1 with no parameters. Its UseWhen text comes from resources.
    ''' </summary>
    Private Function GetSampleAddin1() As CUserProc

        ' Purpose: Define this procedure to Add-In management system.

        GetSampleAddin1 = New CUserProc
        With GetSampleAddin1

            .Name = "Sample1"
            .Description = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETSAMPLEADDIN1_HELLO_WORLD", "Sample Hello World Add In with no parameters.")
            .UseWhen = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETSAMPLEADDIN1_ILLUSTRATE_RENDERING", "To illustrate a simple Evdavia rendering Add-In")

        End With

    End Function

    ''' <summary>
    ''' Like Sample1, but it also shows the TestParam argument in the message. Errors return the
    ''' bare message.
    ''' </summary>
    Public Function Sample2(ByRef TheBook As Object, UI_Info As Object, TestParam As String) As String

        ' Purpose: Very simple sample code that uses a parameter.

        Try

            MessageBox.Show(String.Format(LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_SAMPLE2_INSIDE_THE_ADMIN", "Inside the add-in: The Excel Book is called {0} and the parameter you passed in was {1}"), TheBook.name, TestParam), LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_SAMPLE2_IN_SAMPLE1_METHOD", "In Sample1 Method"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return ""

        Catch ex As Exception
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Registers Sample2 with one parameter, TestParam, which matches Sample2's third argument.
    ''' </summary>
    Private Function GetSampleAddin2() As CUserProc

        ' Purpose: Define this procedure to Add-In management system.

        GetSampleAddin2 = New CUserProc
        With GetSampleAddin2

            .Name = "Sample2"
            .Description = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETSAMPLEADDIN2_HELLO_WORLD", "Sample Hello World Add In with 1 parameters.")
            .UseWhen = LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETSAMPLEADDIN2_ILLUSTRATE_RENDERING", "To illustrate a simple Evdavia rendering Add-In with a parameter passed in")

            .AddParameter("TestParam", LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETSAMPLEADDIN2_A_TEST_PARAMETER", "A test parameter"), -1, LangResource.GetResValue("EXCELGENIEEVDAVIAADDIN_CUSTOM_GETSAMPLEADDIN2_LONG_DESCRIPTION", "Long Description of  parameter function here"), "Sheet1", "Sheet1")

        End With

    End Function

#End Region

#Region "UI"

    ''' <summary>
    ''' Reads a named range on a sheet and returns its distinct non-empty values from the first
    ''' column, skipping the first row. The scan stops at the row count of RawData, so the named
    ''' range must cover at least that many rows.
    ''' </summary>
    Public Function GetDistinctRangeColumn1Values(ByRef theBook As Object, sheetName As String, rangeName As String, startingRowsToIgnore As Long) As List(Of String)
        'Purpose: Get NAMEDRANGE value at sheetName

        Dim listColumnValues As New List(Of String)
        Dim rawDataValues As Object = theBook.Worksheets(sheetName).Range(rangeName).Value
        Dim rawDataSheetRows As Long
        rawDataSheetRows = theBook.Worksheets(sheetName).Range("RawData").Rows.Count 'we will go down only as many rows as RawData will have
        ' The loop always skips exactly one row from the array's lower bound, whatever
        ' startingRowsToIgnore is set to.
        For index As Long = LBound(rawDataValues, 1) + 1 To rawDataSheetRows
            ' Empty and Nothing cells are left out. The values kept are made distinct afterwards,
            ' and that comparison is case-sensitive.
            If Not String.IsNullOrEmpty(rawDataValues(index, 1)) Then
                listColumnValues.Add(rawDataValues(index, 1))
            End If
        Next

        'We want to return only the distinct values of this column
        GetDistinctRangeColumn1Values = listColumnValues.Distinct.ToList()


    End Function

    ''' <summary>
    ''' Returns the constant "Test", with no other behaviour.
    ''' </summary>
    Public Function Test() As String
        Return "Test"
    End Function

#End Region


#Region "Useful Windows ComApi"

    ''' <summary>
    ''' Declares the user32 function that writes the process ID owning a window into the ByRef
    ''' argument. The return value of the call is the thread ID.
    ''' </summary>
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As IntPtr) As IntPtr

#End Region


End Class
