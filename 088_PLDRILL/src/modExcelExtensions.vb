''' <summary>
''' Drives Excel through COM interop with helpers for checking that sheets, pivots and names exist,
''' finding header columns and last used rows, copying through the clipboard, merging and bordering
''' header rows, building and formatting pivot tables, and parenting or centering forms over the
''' Excel main window. Most routines take the workbook or sheet late-bound as Object and use
''' Err-based handling. Existence checks run under Resume Next and classify Err.Number, while the
''' copy helpers return the error text as their string result instead of raising. Several routines
''' select or activate sheets, which changes what the user sees. QuickPivot builds a pivot and then
''' passes it to FormatPivot. SetExcelNonInteractive keeps module state so that later Release calls
''' restore the screen-updating and calculation modes captured on its first call.
''' </summary>
Friend Module modExcelExtensions
''' <summary>
''' Win32 lookups used to find Excel's main window by class name and caption and to reparent a form
''' onto it; window handles are held as 32-bit Integer.
''' </summary>
Private Declare Function FindWindow Lib "User32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
Private Declare Function SetParent Lib "User32.dll" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
''' <summary>
''' Field order must match the Win32 RECT layout because GetWindowRect fills this structure by
''' reference.
''' </summary>
Public Structure RECT
Public Left As Integer
Public Top As Integer
Public Right As Integer
Public Bottom As Integer
End Structure
''' <summary>
''' Says which side of a value the localized word for total sits on; GetExcelLanguageTotalPosition
''' returns it and RemoveColDuplicateInRows consumes it.
''' </summary>
Public Enum eAppendTotalPosition
eLeft = 1
eRight = 2
End Enum
''' <summary>
''' Values are compared against the country code that GetExcelLanguagePackID reads from Excel; only
''' English, Dutch, Spanish and French are matched by the lookups at the end of the module.
''' </summary>
Private Enum eXLLangCodeIDs
Arabic = 966
Czech = 42
Danish = 45
Dutch = 31
English = 1
Farsi = 982
Finnish = 358
French = 33
German = 49
Greek = 30
Hebrew = 972
Hungarian = 36
Indian = 91
Italian = 39
Japanese = 81
Korean = 82
Norwegian = 47
Polish = 48
PortugueseBrazil = 55
Portuguese = 351
Russian = 7
SimplifiedChinese = 86
Spanish = 34
Swedish = 46
Thai = 66
TraditionalChinese = 886
Turkish = 90
Urdu = 92
Vietnamese = 84
End Enum
''' <summary>
''' Fills oRect with the window's bounding rectangle in screen coordinates; CenterFormInExcel uses
''' only its width and height.
''' </summary>
Public Declare Function GetWindowRect Lib "User32.dll" (ByVal hWnd As Integer, ByRef lpRect As RECT) As Boolean
''' <summary>
''' Probes Worksheets by name under Resume Next and sorts the outcome by error number: 9 means no
''' such sheet (False, or a raised error naming the sheet when Raiserror is set), 0 means found, and
''' any other error is re-raised with its original description.
''' </summary>
Public Function DoesSheetExist(ByRef TheBook As Object, ByVal SheetName As String, Optional ByRef Raiserror As Boolean = False) As Boolean
Dim o As Object
Dim lErrJunk As Integer
Dim sErrJunk As String
On Error Resume Next
o = TheBook.Worksheets(SheetName)
' Number and text are captured right after the probe so that the Case Else re-raise reports the
' original failure.
lErrJunk = Err.Number
sErrJunk = Err.Description
Select Case lErrJunk
Case 9
DoesSheetExist = False
If Raiserror Then
' Resume Next must be switched off first, otherwise the Raise below would be swallowed and the
' function would simply return False.
On Error GoTo 0
Err.Raise(lErrJunk, "PLPLUGA", "The worksheet [" & SheetName & "] that was specified does not exist.")
End If
Case 0
DoesSheetExist = True
Case Else
On Error GoTo 0
Err.Raise(lErrJunk,  , sErrJunk)
End Select
o = Nothing
End Function
''' <summary>
''' Uses the same probe-and-classify pattern as DoesSheetExist, but error 1004 from the PivotTables
''' lookup is the one treated as a missing pivot.
''' </summary>
Public Function DoesPivotExist(ByRef TheSheet As Object, ByVal PivotName As String, Optional ByRef Raiserror As Boolean = False) As Boolean
Dim o As Object
Dim lErrJunk As Integer
Dim sErrJunk As String
On Error Resume Next
o = TheSheet.PivotTables(PivotName)
lErrJunk = Err.Number
sErrJunk = Err.Description
Select Case lErrJunk
Case 1004
DoesPivotExist = False
If Raiserror Then
On Error GoTo 0
Err.Raise(lErrJunk, "PLPLUGA", "The PivotTable [" & PivotName & "] that was specified does not exist.")
End If
Case 0
DoesPivotExist = True
Case Else
On Error GoTo 0
Err.Raise(lErrJunk,  , sErrJunk)
End Select
o = Nothing
End Function
''' <summary>
''' Writes Formula into the start cell and fills it down the same column to the last used row of
''' RangeCol by clipboard copy. It returns CopyCellToRange's string, which is empty on success and
''' holds error text on failure. Example: StartRow 2, with RangeCol data ending at row 50, puts the
''' formula into rows 2 to 50 of Col.
''' </summary>
Public Function FormulaToDataColumn(ByRef TheBook As Object, ByVal SheetName As String, ByVal Col As Integer, ByVal StartRow As Integer, ByVal Formula As String, ByVal RangeCol As Integer) As String
On Error GoTo E_Handle
Dim lEndRow As Integer
Dim oSheet As Object
oSheet = BindExistingSheet(TheBook, SheetName)
' The end row is measured on RangeCol, not on Col, so the fill length follows an already populated
' data column.
lEndRow = GetUsedRangeRowEnd(TheBook, SheetName, RangeCol)
oSheet.Cells(StartRow, Col).Formula = Formula
FormulaToDataColumn = CopyCellToRange(TheBook, SheetName, Col, StartRow, Col, StartRow, Col, lEndRow)
oSheet = Nothing
Exit Function
E_Handle:
FormulaToDataColumn = Err.Description
Err.Clear()
End Function
''' <summary>
''' Passing Raiserror True means a missing sheet raises a named error instead of leaving the result
''' as Nothing.
''' </summary>
Public Function BindExistingSheet(ByRef TheBook As Microsoft.Office.Interop.Excel.Workbook, ByVal SheetName As String) As Microsoft.Office.Interop.Excel.Worksheet
If DoesSheetExist(TheBook, SheetName, True) Then
BindExistingSheet = TheBook.Worksheets(SheetName)
End If
End Function
''' <summary>
''' CheckCol may be a column number, a column letter (with ColMayBeAlphas) or header text resolved
''' through LocateCol. The function finds the last used row by repeated End(xlDown) jumps from row
''' 1. Example: data in rows 1-10 and 15-20 jumps to 10, 15, 20 and then to the sheet's last row,
''' where it stops moving; End(xlUp) from there returns 20.
''' </summary>
Public Function GetUsedRangeRowEnd(ByRef TheBook As Object, ByVal SheetName As String, Optional ByVal CheckCol As Object = "", Optional ByRef ColMayBeAlphas As Boolean = False) As Integer
Dim w As Object
Dim s As Object
Dim le As Object
Dim leNext As Object
' The active sheet is remembered because SafeSelectSheet below changes it; it is reselected before
' returning.
w = TheBook.ActiveSheet
s = BindExistingSheet(TheBook, SheetName)
SafeSelectSheet(s)
If IsNumeric(CheckCol) Then
CheckCol = CInt(CheckCol)
Else
If ColMayBeAlphas = True Then
' Converts a letter to an index: "B" builds Columns("B:B"), whose Column is 2.
CheckCol = s.Columns((CheckCol & ":" & CheckCol)).Column
Else
CheckCol = LocateCol(TheBook, SheetName, CheckCol)
End If
End If
le = s.Range(s.Cells(1, CheckCol), s.Cells(1, CheckCol))
leNext = le.Rows.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)
' Keeps jumping while End(xlDown) still moves further down, which skips over gaps of empty cells
' inside the column.
Do While leNext.Row > le.Row
le = leNext
leNext = le.Rows.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)
Loop
leNext = le.Rows.End(Microsoft.Office.Interop.Excel.XlDirection.xlUp)
GetUsedRangeRowEnd = CInt(leNext.Row)
s = Nothing
SafeSelectSheet(w)
w = Nothing
End Function
''' <summary>
''' Resolves CheckCol in the same way as GetUsedRangeRowEnd but selects nothing. A backwards
''' row-order Find for "*" in that column returns the row of its last non-empty cell.
''' </summary>
Public Function GetUsedRangeRowEndII(ByRef TheSheet As Object, Optional ByVal CheckCol As Object = "", Optional ByRef ColMayBeAlphas As Boolean = False) As Integer
If IsNumeric(CheckCol) Then
CheckCol = CInt(CheckCol)
Else
If ColMayBeAlphas = True Then
CheckCol = TheSheet.Columns((CheckCol & ":" & CheckCol)).Column
Else
' TheSheet.Parent is the workbook, which is what LocateCol expects along with the sheet name.
CheckCol = LocateCol(TheSheet.Parent, TheSheet.Name, CheckCol)
End If
End If
With TheSheet.Columns(CheckCol)
GetUsedRangeRowEndII = .Cells.Find(What:="*", _
SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlPrevious, _
SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows).Row
End With
End Function
''' <summary>
''' Copies one cell over a target block through the clipboard: it selects the source, copies,
''' selects the target, pastes, then reselects the sheet that was active before. It returns empty on
''' success and the error description on failure.
''' </summary>
Public Function CopyCellToRange(ByRef TheBook As Object, ByVal SheetName As String, ByVal CellToCopyCol As Integer, ByVal CellToCopyRow As Integer, ByVal PasteRangeStartCol As Integer, ByVal PasteRangeStartRow As Integer, ByVal PasteRangeEndCol As Integer, ByVal PasteRangeEndRow As Integer) As String
On Error GoTo E_Handle
Dim w As Object
Dim s As Object
w = TheBook.ActiveSheet
s = BindExistingSheet(TheBook, SheetName)
s.Select()
s.Range(s.Cells(CellToCopyRow, CellToCopyCol), s.Cells(CellToCopyRow, CellToCopyCol)).Select()
TheBook.Application.Selection.Copy()
TheBook.Application.CutCopyMode = False
TheBook.Application.Selection.Copy()
' Paste without a destination writes to the current selection, so the target block is selected and
' its sheet activated first.
s.Range(s.Cells(PasteRangeStartRow, PasteRangeStartCol), s.Cells(PasteRangeEndRow, PasteRangeEndCol)).Select()
s.Activate()
s.Paste()
w.Select()
Exit Function
E_Handle:
CopyCellToRange = Err.Description
Err.Clear()
End Function
''' <summary>
''' Scans row 1 across the UsedRange columns for an exact match of Title and returns that column
''' number as a string, or -1 if none matches. Example: a UsedRange starting at column C and 4
''' columns wide checks columns 3 to 6.
''' </summary>
Public Function LocateCol(ByRef TheBook As Object, ByVal Sheet As String, ByVal Title As String) As String
Dim lMaxCol As Integer
Dim lIndex As Integer
Dim lCol As Integer
Dim s As Object
s = TheBook.Worksheets(Sheet)
LocateCol = -1
With s
lIndex = .UsedRange.Column
lMaxCol = .UsedRange.Column + .UsedRange.Columns.Count - 1
For lCol = lIndex To lMaxCol
If .Cells(1, lCol).value = Title Then
LocateCol = lCol
Exit For
End If
Next
End With
s = Nothing
End Function
''' <summary>
''' Merges horizontal runs of equal, non-empty adjacent cells in one row between StartCol and EndCol
''' and returns an array of every column that took part, or Nothing if none did. Example: values
''' A,A,A,B,C,C in columns 1-6 give runs 1-3 and 5-6, and the function returns 1,2,3,5,6.
''' </summary>
Public Function MergeFieldsInRow(ByRef TheSheet As Object, ByVal RowNum As Integer, ByVal StartCol As Integer, ByVal EndCol As Integer, Optional ByVal BorderMerge As Boolean = False, Optional ByVal OverwriteFormulaWithVal As Boolean = False, Optional ByVal ColorIndex As Integer = -4105, Optional ByVal HeadIteriorColorIndex As Integer = -4105)
Dim nf, nt, nq, nc As Integer
Dim LookingAtVal, PreviousVal As Object
Dim rnf As Integer
Dim InList As Boolean = False
Dim a As Object
Dim rng As Object
Dim MergedCols As Object
' The loop runs to EndCol+1 so that a run ending at EndCol is closed by comparing it with the cell
' after it.
For nt = StartCol To EndCol + 1
If nt <> StartCol Then
LookingAtVal = TheSheet.Cells(RowNum, nt - 1).value
' The > "" test keeps empty cells from forming runs, even when several blanks sit side by side.
If LookingAtVal = TheSheet.Cells(RowNum, nt).value And LookingAtVal > "" Then
If InList = False Then
rnf = nt - 1
' One slot is added when a run opens; the slot is filled with {first, last} when the run closes,
' and rnf = -1 marks that no run is open.
If IsArray(a) Then
ReDim Preserve a(UBound(a) + 1)
Else
ReDim a(0)
End If
End If
InList = True
Else
InList = False
If IsArray(a) And rnf <> -1 Then
a(UBound(a)) = New Object() {rnf, nt - 1}
rnf = -1
End If
End If
End If
Next
If IsArray(a) Then
For nf = LBound(a, 1) To UBound(a, 1)
rnf = a(nf)(0)
nt = a(nf)(1)
' Every cell after the first in a run is cleared before merging, so the merged cell shows only the
' leftmost value.
For nq = rnf + 1 To nt
TheSheet.Cells(RowNum, nq).Clear()
Next
rng = TheSheet.Range(TheSheet.Cells(RowNum, rnf), TheSheet.Cells(RowNum, nt))
With rng
.Merge()
If BorderMerge = True Then
BlockRangeWithBorder(rng, Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium, ColorIndex)
End If
.Font.ColorIndex = ColorIndex
' -4105 acts as "leave the interior unchanged"; any other value gets a solid fill in that color
' index.
If HeadIteriorColorIndex <> -4105 Then
.Interior.ColorIndex = HeadIteriorColorIndex
.Interior.Pattern = Microsoft.Office.Interop.Excel.Constants.xlSolid
End If
End With
' All columns of the run, including its first, are recorded, in the shape
' BlockRemainingFieldsInRow accepts as OmmitCols.
For nc = rnf To nt
If IsArray(MergedCols) Then
ReDim Preserve MergedCols(UBound(MergedCols) + 1)
Else
ReDim MergedCols(0)
End If
MergedCols(UBound(MergedCols)) = nc
Next
Next
End If
Return MergedCols
End Function
''' <summary>
''' Styles each non-empty cell in the row one by one, skipping columns listed in OmmitCols (such as
''' those returned by MergeFieldsInRow). With BorderMerge it delegates to BlockRangeWithBorder;
''' otherwise it sets only the font color and, unless -4105, the interior fill.
''' </summary>
Public Function BlockRemainingFieldsInRow(ByRef TheSheet As Object, ByVal RowNum As Integer, ByVal StartCol As Integer, ByVal EndCol As Integer, ByVal OmmitCols As Object, Optional ByVal BorderMerge As Boolean = False, Optional ByVal FontColorIndex As Integer = -4105, Optional ByVal HeadIteriorColorIndex As Integer = -4105, Optional ByVal BorderThickness As Integer = -4138)
Dim nt As Integer
Dim PreviousVal As Object
Dim rng As Object
For nt = StartCol To EndCol
PreviousVal = TheSheet.Cells(RowNum, nt).value
If PreviousVal > "" Then
If Not modGeneral.IsIn(OmmitCols, nt) Then
rng = TheSheet.Range(TheSheet.Cells(RowNum, nt), TheSheet.Cells(RowNum, nt))
If BorderMerge = True Then
' The positional arguments are Thickness, default Color, default bold, default edges, FontColor,
' default alignment, then the interior color.
BlockRangeWithBorder(rng, BorderThickness, , , , FontColorIndex, , HeadIteriorColorIndex)
Else
rng.Font.ColorIndex = FontColorIndex
If HeadIteriorColorIndex <> -4105 Then
rng.Interior.ColorIndex = HeadIteriorColorIndex
rng.Interior.Pattern = Microsoft.Office.Interop.Excel.Constants.xlSolid
End If
End If
End If
End If
Next
End Function
''' <summary>
''' A Thickness of 0 skips borders. With BorderArray set to Nothing, the four outer edges get
''' continuous lines; otherwise each XlBordersIndex in the array is used. It then applies bold,
''' centering and the interior fill as the flags allow.
''' </summary>
Public Sub BlockRangeWithBorder(ByRef rng As Object, ByVal Thickness As Integer, Optional ByVal Color As Integer = -4105, Optional ByVal BoldText As Boolean = True, Optional ByRef BorderArray As Object = Nothing, Optional ByVal FontColor As Integer = -4105, Optional ByVal NoTextAllignment As Boolean = False, Optional ByVal InteriorColor As Integer = -4105)
Dim nt As Integer
Dim bi As Object
Dim b As Object
If Thickness = 0 Then
bi = Nothing
ElseIf IsNothing(BorderArray) Then
bi = New Object() {Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft, Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop, Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom, Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight}
Else
bi = BorderArray
End If
If IsNothing(bi) = False Then
For nt = LBound(bi, 1) To UBound(bi, 1)
b = rng
With b.Borders(bi(nt))
.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
.Weight = Thickness
.ColorIndex = Color
End With
b = Nothing
Next
End If
With rng
' FontColor is applied only together with bold; with BoldText False the font is left untouched.
If BoldText = True Then
.Font.Bold = True
.Font.ColorIndex = FontColor
End If
If NoTextAllignment = False Then
.HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
.VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
End If
If InteriorColor <> -4105 Then
.Interior.ColorIndex = InteriorColor
.Interior.Pattern = Microsoft.Office.Interop.Excel.Constants.xlSolid
End If
End With
End Sub
''' <summary>
''' Each Insert on the same range pushes the existing content down once, so RowCount new blank rows
''' end up above it.
''' </summary>
Public Sub InsertMultipleRows(ByRef InsertAtRng As Object, ByVal RowCount As Integer)
Dim n As Integer
For n = 1 To RowCount
InsertAtRng.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)
Next
End Sub
''' <summary>
''' On failure the error is re-raised with its original number and source, but the message names the
''' range that could not be found.
''' </summary>
Public Function GetRangeColIndex(ByRef oSheet As Object, ByVal RangeName As String) As Integer
On Error GoTo E_Handle
GetRangeColIndex = CInt(oSheet.Range(RangeName).Column)
Exit Function
E_Handle:
Dim lErrNo As Integer
Dim lErrDesc As String
lErrNo = Err.Number
lErrDesc = "An error occurred trying to get the column index of the range named [" & RangeName & "]. The error was [" & Err.Description & "]Make sure that the Range exists."
Err.Raise(lErrNo, Err.Source, lErrDesc)
End Function
Public Function GetRangeRowIndex(ByRef oSheet As Object, ByVal RangeName As String) As Integer
On Error GoTo E_Handle
GetRangeRowIndex = CInt(oSheet.Range(RangeName).Row)
Exit Function
E_Handle:
Dim lErrNo As Integer
Dim lErrDesc As String
lErrNo = Err.Number
lErrDesc = "An error occurred trying to get the row index of the range named [" & RangeName & "]. The error was [" & Err.Description & "]Make sure that the Range exists."
Err.Raise(lErrNo, Err.Source, lErrDesc)
End Function
''' <summary>
''' Builds an absolute whole-row reference: 5 gives "$5:$5".
''' </summary>
<System.Runtime.CompilerServices.Extension()> Public Function GetRowRangeName(ByVal Row As Integer) As String
GetRowRangeName = "$" & Row & ":$" & Row
End Function
''' <summary>
''' Deletes a sheet-level name on every sheet and then the workbook-level name; Resume Next lets
''' sheets without that name pass silently.
''' </summary>
Public Sub DeleteNamedRangeFromAllSheetsAndWorkbook(ByRef TheBook As Object, ByVal NamedRange As String)
Dim v As Object
Dim nmv As Object
On Error Resume Next
Err.Clear()
For Each v In TheBook.Worksheets
nmv = v.Names(NamedRange)
nmv.Delete()
Next
nmv = TheBook.Names(NamedRange)
nmv.Delete()
Err.Clear()
v = Nothing
nmv = Nothing
End Sub
''' <summary>
''' Reading the name's value succeeds only if the workbook knows the name; when ThrowError is set, a
''' missing name raises vbObjectError.
''' </summary>
Public Function DoesNameExist(ByVal Name As String, ByRef TheBook As Object, Optional ByVal ThrowError As Boolean = False) As Boolean
On Error Resume Next
Dim sv As String
Err.Clear()
sv = TheBook.Names(Name).value
If Err.Number = 0 Then
DoesNameExist = True
Else
DoesNameExist = False
If ThrowError = True Then
On Error GoTo 0
Err.Raise(vbObjectError, "", "The named range [" & Name & "] already exists.")
End If
End If
End Function
''' <summary>
''' Range accepts either an address or a name, so True means the text resolves to a range on this
''' sheet.
''' </summary>
Public Function DoesRangeExist(ByVal Name As String, ByRef TheSheet As Microsoft.Office.Interop.Excel.Worksheet, Optional ByVal ThrowError As Boolean = False) As Boolean
On Error Resume Next
Dim sv As String
Err.Clear()
sv = TheSheet.Range(Name).Column
If Err.Number = 0 Then
DoesRangeExist = True
Else
DoesRangeExist = False
If ThrowError = True Then
On Error GoTo 0
Err.Raise(vbObjectError, "", "The range [" & Name & "] does not exist.")
End If
End If
End Function
''' <summary>
''' Turns a quoted constant such as ="abc" into abc by removing the first "=" and then dropping the
''' first and last characters. The input needs at least two characters left after the "=", or the
''' Left call fails.
''' </summary>
Public Function NamedRangeToString(ByVal NameRange As String) As String
NameRange = Replace(NameRange, "=", "", 1, 1)
NameRange = Mid(NameRange, 2)
NameRange = Left(NameRange, Len(NameRange) - 1)
NamedRangeToString = NameRange
End Function
Public Function GetLastColNameOfRange(ByRef oRange As Object) As String
Dim lCol As Integer
' The last column index is first column + count - 1; for B2:D5 that is 4.
lCol = oRange.Columns.Column + oRange.Columns.count - 1
GetLastColNameOfRange = oRange.Worksheet.Columns(lCol).Address
' The entire-column address "$D:$D" becomes "D:$D" here, and the next line cuts it before ":$" to
' leave "D".
GetLastColNameOfRange = Mid(GetLastColNameOfRange, 2)
GetLastColNameOfRange = Left(GetLastColNameOfRange, InStr(GetLastColNameOfRange, ":$") - 1)
End Function
''' <summary>
''' Applies the same column-letter extraction to each column of the range and joins the letters with
''' commas: B2:D5 gives "B,C,D".
''' </summary>
Public Function GetAllSelectedColsList(ByRef oRange As Object) As String
Dim lCol As Integer
Dim vAdd As String
Dim oc As Object
Dim c As String
For Each oc In oRange.Columns
If Len(c) > 0 Then c = c & ","
lCol = oc.Column
vAdd = oRange.Worksheet.Columns(lCol).Address
vAdd = Mid(vAdd, 2)
vAdd = Left(vAdd, InStr(vAdd, ":$") - 1)
c = c & vAdd
Next
GetAllSelectedColsList = c
End Function
''' <summary>
''' Walks bottom-up and blanks a cell when the cell above equals it, or equals it with AppendText
''' attached on the side TotalWordPosition names. Bottom-up order means each cell is compared with
''' the cell above before that cell is changed. Example: "East","East","East" keeps only the first;
''' with eRight and " Total", "East Total" above "East" blanks the lower cell.
''' </summary>
Public Sub RemoveColDuplicateInRows(ByRef TheSheet As Object, ByVal Col As Integer, ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal AppendText As String, ByVal TotalWordPosition As eAppendTotalPosition)
Dim n As Integer
For n = EndRow To StartRow + 1 Step -1
If TotalWordPosition = eAppendTotalPosition.eRight Then
If TheSheet.Cells(n - 1, Col).value = TheSheet.Cells(n, Col).value Then
TheSheet.Cells(n, Col).value = ""
End If
If TheSheet.Cells(n - 1, Col).value = TheSheet.Cells(n, Col).value & AppendText Then
TheSheet.Cells(n, Col).value = ""
End If
Else
If TheSheet.Cells(n - 1, Col).value = TheSheet.Cells(n, Col).value Then
TheSheet.Cells(n, Col).value = ""
End If
If TheSheet.Cells(n - 1, Col).value = AppendText & TheSheet.Cells(n, Col).value Then
TheSheet.Cells(n, Col).value = ""
End If
End If
Next
End Sub
''' <summary>
''' Inserts one blank row above every non-empty cell from EndRow up to StartRow+1. Going bottom-up
''' keeps the row numbers still to visit valid after each insertion, and StartRow itself never gets
''' a row inserted above it.
''' </summary>
Public Sub InsertLineBreak(ByRef TheSheet As Object, ByVal Col As Integer, ByVal StartRow As Integer, ByVal EndRow As Integer, Optional ByRef UngroupNewRow As Boolean = False)
Dim n As Integer
For n = EndRow To StartRow + 1 Step -1
If TheSheet.Cells(n, Col).value <> "" Then
InsertMultipleRows(TheSheet.Rows(n & ":" & n), 1)
If UngroupNewRow Then
' After the insert, row n is the new blank row, so it is the row that gets ungrouped when it sits
' deeper than outline level 1.
If (TheSheet.Rows((n & ":" & n)).OutlineLevel > 1) Then
TheSheet.Rows((n & ":" & n)).Ungroup()
End If
End If
End If
Next
End Sub
''' <summary>
''' Indents each non-empty cell. With IndentIfSubTotal, it indents only cells whose next row has a
''' deeper outline level, which means the row heads a group; that check also reads row EndRow+1.
''' </summary>
Public Sub IndentUsedCells(ByRef TheSheet As Object, ByVal Col As Integer, ByVal StartRow As Integer, ByVal EndRow As Integer, Optional ByVal IndentDelta As Integer = 1, Optional ByVal IndentIfSubTotal As Boolean = False)
Dim n As Integer
With TheSheet
For n = StartRow To EndRow
If TheSheet.Cells(n, Col).value <> "" Then
If IndentIfSubTotal Then
If .Range(.Cells(n, Col), .Cells(n, Col)).EntireRow.OutlineLevel < .Range(.Cells(n + 1, Col), .Cells(n + 1, Col)).EntireRow.OutlineLevel Then
.Range(.Cells(n, Col), .Cells(n, Col)).InsertIndent(IndentDelta)
End If
Else
.Range(.Cells(n, Col), .Cells(n, Col)).InsertIndent(IndentDelta)
End If
End If
Next
End With
End Sub
''' <summary>
''' Returns the first row with a non-empty value. If there is none, the For loop leaves n at
''' EndRow+1; for example, StartRow 5 and EndRow 8, all blank, gives 9.
''' </summary>
Public Function GetNextNonBlankCell(ByRef TheSheet As Object, ByVal Col As Integer, ByVal StartRow As Integer, ByVal EndRow As Integer) As Integer
Dim n As Integer
For n = StartRow To EndRow
If TheSheet.Cells(n, Col).value > "" Then Exit For
Next
GetNextNonBlankCell = n
End Function
Public Function FindFirstValueOccurrenceInCol(ByRef TheSheet As Object, ByVal Col As Integer, ByVal StartRow As Integer, ByVal EndRow As Integer, ByVal value As Object, ByVal ReturnNegativeIfNoFind As Boolean) As Integer
Dim n As Integer
For n = StartRow To EndRow
' Both sides go through CStr, so a number and its text form count as equal.
If CStr(TheSheet.Cells(n, Col).value) = CStr(value) Then
FindFirstValueOccurrenceInCol = -1
Exit For
End If
Next
If FindFirstValueOccurrenceInCol = False Then
If ReturnNegativeIfNoFind Then
FindFirstValueOccurrenceInCol = -1
Else
FindFirstValueOccurrenceInCol = n + 2
End If
Else
FindFirstValueOccurrenceInCol = n
End If
End Function
''' <summary>
''' Returns True only if the blank item could be hidden; a field with no such item raises, and that
''' yields False. Err is cleared so the caller's error state is not affected.
''' </summary>
Public Function TryHidePivotFieldBlank(ByRef oPivotField As Object, Optional ByVal BlankIdentifier As String = "(blank)") As Boolean
On Error Resume Next
oPivotField.PivotItems(BlankIdentifier).Visible = False
TryHidePivotFieldBlank = (Err.Number = 0)
Err.Clear()
End Function
''' <summary>
''' Reuses a pivot cache with the same SourceData when allowed, or else creates a new one from
''' strRange. It resolves the destination, creates the pivot and adds row, column, page and data
''' fields. It then hides the PivotTable toolbar if that toolbar was hidden before, and hands off to
''' FormatPivot.
''' </summary>
Public Sub QuickPivot(ByRef oBook As Microsoft.Office.Interop.Excel.Workbook, _
ByVal strRange As String, _
ByVal strDestRange As String, _
ByVal strPivot As String, _
ByVal arrRowFields As Object, _
ByVal arrColFields As Object, _
ByVal arrPageFields As Object, _
ByVal arrDatFields As Object, _
Optional ByVal RowColorHead As Long = 1, _
Optional ByVal ColColorHead As Long = 1, _
Optional ByVal PageColorHead As Long = 1, _
Optional ByVal RowHeadBold As Boolean = True, _
Optional ByVal ColHeadBold As Boolean = True, _
Optional ByVal PageHeadBold As Boolean = True, _
Optional ByVal NoGridLines As Boolean = True, _
Optional ByVal ZoomWindow As Boolean = False, _
Optional ByVal ZoomFactor As Long = 100, _
Optional ByVal FreezePanes As Boolean = True, _
Optional ByVal TotalColumns As Boolean = True, _
Optional ByVal TotalRows As Boolean = True, _
Optional ByVal SubTotalRowFields As Boolean = True, _
Optional ByVal SumValues As Boolean = True, _
Optional ByVal ReUsePivotCaches As Boolean = True, _
Optional ByVal NumberFormat As String = "", _
Optional ByVal HideBlanks As Boolean = True, _
Optional ByVal AutoSort As Boolean = True, _
Optional ByVal SubTotalRows As Boolean = True)
Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
Dim oPT As Microsoft.Office.Interop.Excel.PivotTable
Dim oPivotCache As Object
Dim lCounter As Long
Dim oRange As Microsoft.Office.Interop.Excel.Range
Dim bReUseOK As Boolean
Dim sSheet As String
Dim lRowDest As Long
Dim lColDest As Long
Dim bHidePivot As Boolean
If Not IsPivotCommandBarVisible(oBook.Application) Then
bHidePivot = True
End If
If ReUsePivotCaches Then
bReUseOK = False
For Each oPivotCache In oBook.PivotCaches
' Cache reuse needs an exact string match of the source address.
If oPivotCache.SourceData = strRange Then
bReUseOK = True
Exit For
End If
Next
Else
bReUseOK = False
End If
If bReUseOK = False Then
oPivotCache = oBook.PivotCaches.Add(Microsoft.Office.Interop.Excel.XlPivotTableSourceType.xlDatabase, strRange)
End If
' An empty destination creates a new sheet, moves it after the last sheet, and targets its cell
' R1C1.
If strDestRange = "" Then
oSheet = oBook.Worksheets.Add()
oRange = oSheet.Range(oSheet.Cells(1, 1), oSheet.Cells(1, 1))
strDestRange = oSheet.Name & "!R1C1"
oSheet.Move(, oBook.Worksheets(oBook.Worksheets.count))
Else
If InStr(strDestRange, "!") Then
sSheet = Left(strDestRange, InStr(strDestRange, "!") - 1)
oSheet = oBook.Worksheets(sSheet)
Else
oSheet = oBook.ActiveSheet
End If
' Only "Sheet!R<digits>C<digits>" is parsed numerically. Example: "Report!R3C2" becomes "R3C2",
' the text between R and C gives row 3, and the text after C gives column 2.
If InStr(strDestRange, "!") <> 0 AndAlso Mid(strDestRange, InStr(strDestRange, "!") + 1) Like "R#*C#*" AndAlso Not Mid(strDestRange, InStr(strDestRange, "!") + 1) Like "*[!0-9RC]*" Then
strDestRange = Mid(strDestRange, InStr(strDestRange, "!") + 1)
lRowDest = Mid(strDestRange, InStr(strDestRange, "R") + 1, InStr(strDestRange, "C") - (InStr(strDestRange, "R") + 1))
lColDest = Mid(strDestRange, InStr(strDestRange, "C") + 1)
oRange = oSheet.Range(oSheet.Cells(lRowDest, lColDest), oSheet.Cells(lRowDest, lColDest))
Else
' Any other form is treated as an A1 address or a name on the sheet already chosen, so a sheet
' prefix is stripped first.
If InStr(strDestRange, "!") Then
strDestRange = Mid(strDestRange, InStr(strDestRange, "!") + 1)
oRange = oSheet.Range(strDestRange)
Else
oRange = oSheet.Range(strDestRange)
End If
End If
End If
' Excel version 10 or later gets an explicit pivot table version argument; older versions use the
' default.
If ExcelVersion(oBook.Application) >= 10 Then
oPT = oPivotCache.CreatePivotTable(oRange, strPivot,  , CInt(Microsoft.Office.Interop.Excel.XlPivotTableVersionList.xlPivotTableVersion10))
Else
oPT = oPivotCache.CreatePivotTable(oRange, strPivot)
End If
' oSheet is re-read from the pivot so that FormatPivot gets the right sheet in every destination
' branch.
oSheet = oPT.Parent
With oPT
.SaveData = False
End With
' The positional slots are rows, columns and pages; the final True adds to the fields already in
' the table rather than replacing them.
If Not IsNothing(arrRowFields) Then oPT.AddFields(arrRowFields,  ,  , True)
If Not IsNothing(arrColFields) Then oPT.AddFields(, arrColFields,  , True)
If Not IsNothing(arrPageFields) Then oPT.AddFields(,  , arrPageFields, True)
If Not IsNothing(arrDatFields) Then
For lCounter = LBound(arrDatFields) To UBound(arrDatFields)
With oPT.PivotFields(arrDatFields(lCounter))
.Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlDataField
If SumValues Then
.Caption = "Sum of " & arrDatFields(lCounter)
Else
.Caption = "Count of " & arrDatFields(lCounter)
End If
End With
Next lCounter
End If
If Not IsNothing(arrDatFields) Then
' With more than one data field, the Data pseudo-field is moved to the columns so that the
' measures sit side by side; a failure there is ignored.
If UBound(arrDatFields) > LBound(arrDatFields) Then
On Error Resume Next
oPT.DataPivotField.Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlColumnField
On Error GoTo 0
End If
End If
If bHidePivot Then HidePivotCommandBar(oBook.Application)
FormatPivot(oPT, oBook, oSheet, TotalColumns, TotalRows, PageColorHead, PageHeadBold, RowColorHead, RowHeadBold, ColColorHead, ColHeadBold, FreezePanes, NoGridLines, ZoomWindow, ZoomFactor, SumValues, NumberFormat, HideBlanks, AutoSort, SubTotalRowFields)
End Sub
''' <summary>
''' Styles row and page field labels, can sort them ascending, and can hide the blank item of the
''' first row field. It sets subtotals, applies Sum or Count and a number format to the data fields,
''' and handles the grand totals. Finally it colors the header row above the data, freezes panes,
''' autofits, and sets gridlines and zoom.
''' </summary>
Public Sub FormatPivot(ByRef oPT As Microsoft.Office.Interop.Excel.PivotTable, ByRef oBook As Microsoft.Office.Interop.Excel.Workbook, ByRef oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal TotalColumns As Boolean, ByVal TotalRows As Boolean, ByVal PageColorHead As Integer, ByVal PageHeadBold As Boolean, ByVal RowColorHead As Integer, ByVal RowHeadBold As Boolean, ByVal ColColorHead As Integer, ByVal ColHeadBold As Boolean, ByVal FreezePanes As Boolean, ByVal NoGridLines As Boolean, ByVal ZoomWindow As Boolean, ByVal ZoomFactor As Integer, ByVal SumValues As Boolean, ByVal NumberFormat As String, ByVal HideBlanks As Boolean, ByVal AutoSort As Boolean, ByVal SubTotalRows As Boolean)
Dim ofr As Microsoft.Office.Interop.Excel.Range
Dim lzf As Integer
Dim opf As Microsoft.Office.Interop.Excel.PivotField
Dim bTotalOK As Boolean = True
' lFldCount and lCurFld let the last row field be recognised, so it never gets a subtotal line.
Dim lFldCount As Integer = oPT.RowFields.count
Dim lCurFld As Integer = 0
Dim bUnHidePivot As Boolean
If Not IsPivotCommandBarVisible(oBook.Application) Then
bUnHidePivot = True
End If
For Each opf In oPT.RowFields
With opf
If .Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlRowField Then
lCurFld = lCurFld + 1
.LabelRange.Interior.Color = RowColorHead
.LabelRange.Font.Bold = RowHeadBold
If AutoSort Then
On Error Resume Next
.AutoSort(Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, .Name)
On Error GoTo 0
End If
If HideBlanks Then
' bTotalOK is cleared after the first row field, so only that field has its blank item hidden.
If bTotalOK Then
TryHidePivotFieldBlank(opf)
End If
bTotalOK = False
End If
If .Position <> oPT.RowFields.count Then
If SubTotalRows = False Then
' Subtotals takes 12 flags; all False removes subtotals, and only the first flag True (Automatic)
' is used below.
.Subtotals = New Object() {False, False, False, False, False, False, False, False, False, False, False, False}
Else
If lCurFld <> lFldCount Then
On Error Resume Next
.Subtotals = New Object() {True, False, False, False, False, False, False, False, False, False, False, False}
' PivotSelect picks this field's subtotal rows so they can be bolded; if the selection fails, the
' bold step is skipped.
oPT.PivotSelect(.Name & "[All;Total]")
If Err.Number = 0 Then
oSheet.Application.Selection.Font.Bold = True
End If
On Error GoTo 0
End If
End If
End If
End If
End With
Next
For Each opf In oPT.PageFields
With opf
If .Orientation = Microsoft.Office.Interop.Excel.XlPivotFieldOrientation.xlPageField Then
.LabelRange.Interior.Color = PageColorHead
.LabelRange.Font.Bold = PageHeadBold
If AutoSort Then
.AutoSort(Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, .Name)
End If
End If
End With
Next
For Each opf In oPT.DataFields
With opf
On Error Resume Next
If SumValues = True Then
.Function = Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum
Else
.Function = Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlCount
End If
On Error GoTo 0
If NumberFormat > "" Then
On Error Resume Next
' Count results keep their default format; only other functions get NumberFormat.
If .Function <> Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlCount Then
oSheet.PivotTables(oPT.Name).PivotFields(opf.Name).NumberFormat = NumberFormat
End If
On Error GoTo 0
End If
End With
Next
On Error Resume Next
If TotalColumns Then
If oPT.ColumnGrand Then
oPT.PivotSelect("Column Grand Total")
oSheet.Application.Selection.Font.Bold = True
End If
Else
oPT.ColumnGrand = False
End If
If TotalRows Then
If oPT.RowGrand Then
' The row grand total is bolded only when the pivot has no column fields; otherwise it is left as
' is.
If oPT.ColumnFields.count = 0 Then
oPT.PivotSelect("Row Grand Total")
oSheet.Application.Selection.Font.Bold = True
End If
End If
Else
oPT.RowGrand = False
End If
On Error GoTo 0
' Takes the row just above the data body across its full width; for a DataBodyRange of B5:D20 that
' is B4:D4, the column header row.
ofr = oPT.Parent.Range(oPT.Parent.Cells(oPT.DataBodyRange.Row - 1, oPT.DataBodyRange.Column), oPT.Parent.Cells(oPT.DataBodyRange.Row - 1, _
 oPT.DataBodyRange.Columns.Column + oPT.DataBodyRange.Columns.count - 1))
ofr.Interior.Color = ColColorHead
ofr.Font.Bold = ColHeadBold
If FreezePanes Then
' Freezing at the first data cell keeps the headers above it and the labels to its left in view.
ofr = oPT.Parent.Range(oPT.Parent.Cells(oPT.DataBodyRange.Row, oPT.DataBodyRange.Column), oPT.Parent.Cells(oPT.DataBodyRange.Row, oPT.DataBodyRange.Column))
oSheet.Activate()
ofr.Select()
oSheet.Application.ActiveWindow.FreezePanes = True
End If
oSheet.Activate()
oSheet.Cells.EntireColumn.AutoFit()
With oBook
On Error Resume Next
.ShowPivotTableFieldList = False
On Error GoTo 0
With .Application.ActiveWindow
If NoGridLines Then
.DisplayGridlines = False
End If
If ZoomWindow Then
lzf = ZoomFactor
' Only zoom values from 1 to 399 are applied; 0 or 400, for example, leave the zoom unchanged.
If lzf > 0 And lzf < 400 Then
.Zoom = lzf
End If
End If
End With
End With
oSheet.Cells(1, 1).Select()
If bUnHidePivot Then HidePivotCommandBar(oBook.Application)
End Sub
''' <summary>
''' A numeric version string converts directly, for example "12.0" to 12. Otherwise the part before
''' the first dot is used, and a string with neither gives 0.
''' </summary>
Public Function ExcelVersion(ByRef ExcelApp As Object) As Integer
Dim V As String
V = ExcelApp.Version
If IsNumeric(V) Then
ExcelVersion = CInt(V)
Else
If InStr(V, ".") <> 0 Then
ExcelVersion = CInt(Left(V, InStr(V, ".") - 1))
End If
End If
End Function
''' <summary>
''' Any failure, such as no bar by that name, leaves the result False.
''' </summary>
Private Function IsPivotCommandBarVisible(ByRef ExcelApp As Object) As Boolean
On Error Resume Next
IsPivotCommandBarVisible = ExcelApp.CommandBars("PivotTable").Visible
End Function
Private Sub HidePivotCommandBar(ByRef ExcelApp As Object)
On Error Resume Next
ExcelApp.CommandBars("PivotTable").Visible = False
End Sub
''' <summary>
''' Creates a sheet-scoped name 'Sheet'!Name on oRange only if that name does not already resolve on
''' the sheet; the quotes allow sheet names that contain spaces. IgnoreErrors turns on Resume Next
''' for the rest of the routine.
''' </summary>
Public Sub AddNamedRangeIfNotExist(ByVal Name As String, ByRef oSheet As Object, ByRef oRange As Object, ByVal IgnoreErrors As Boolean)
If IgnoreErrors Then
On Error Resume Next
End If
If Not DoesRangeExist(Name, oSheet) Then
oRange.Name = "'" & oSheet.Name & "'!" & Name
End If
End Sub
''' <summary>
''' Set on the first call and never reset, so the saved modes are always the ones in effect before
''' the first call.
''' </summary>
Private bNonInteractiveState As Boolean
Private lPrevScreenUpdateMode As Integer
Private lPrevCalcMode As Integer
''' <summary>
''' With Release False, it turns screen updating off (unless CalcsOnly) and switches calculation to
''' manual. With Release True, it puts back the modes saved on the first call.
''' </summary>
Public Sub SetExcelNonInteractive(ByRef App As Object, ByVal Release As Boolean, ByVal CalcsOnly As Boolean)
If bNonInteractiveState = False Then
' The Boolean is stored as an Integer (True becomes -1) and converts back to True when it is
' restored.
lPrevScreenUpdateMode = App.ScreenUpdating
lPrevCalcMode = App.Calculation
bNonInteractiveState = True
End If
If Release Then
If Not CalcsOnly Then
App.ScreenUpdating = lPrevScreenUpdateMode
End If
App.Calculation = lPrevCalcMode
Else
If Not CalcsOnly Then
App.ScreenUpdating = False
End If
App.Calculation = CInt(Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationManual)
End If
End Sub
''' <summary>
''' Reshapes a range by selector kind: the whole block, its top-left cell, its first column or first
''' row extended to the whole sheet, or its Columns. Any other kind returns Nothing.
''' </summary>
<System.Runtime.CompilerServices.Extension()> Public Function GetTypedRange(ByVal Source As Microsoft.Office.Interop.Excel.Range, ByVal eRangeType As CRangeSelector.eRangeSelectType) As Microsoft.Office.Interop.Excel.Range
If eRangeType = CRangeSelector.eRangeSelectType.eBlock Then
GetTypedRange = Source
ElseIf eRangeType = CRangeSelector.eRangeSelectType.eCell Then
GetTypedRange = Source.Cells(1, 1)
ElseIf eRangeType = CRangeSelector.eRangeSelectType.eColumn Then
GetTypedRange = Source.Columns(1).EntireColumn
ElseIf eRangeType = CRangeSelector.eRangeSelectType.eRow Then
GetTypedRange = Source.Rows(1).EntireRow
ElseIf eRangeType = CRangeSelector.eRangeSelectType.eMultipleColumns Then
GetTypedRange = Source.Columns
End If
End Function
''' <summary>
''' ReturnFriendlyName is text that If converts to Boolean, so it must read as True or False.
''' Friendly forms are a column letter ("$B:$B" becomes "B"), a row number such as "7", or a letter
''' list such as "B,C,D".
''' </summary>
<System.Runtime.CompilerServices.Extension()> Public Function GetTypedRangeAddress(ByVal Source As Microsoft.Office.Interop.Excel.Range, ByVal eRangeType As CRangeSelector.eRangeSelectType, ByVal ReturnFriendlyName As String) As String
GetTypedRangeAddress = ""
If eRangeType = CRangeSelector.eRangeSelectType.eBlock Then
GetTypedRangeAddress = Source.Address(,  , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)
ElseIf eRangeType = CRangeSelector.eRangeSelectType.eCell Then
GetTypedRangeAddress = Source.Cells(1, 1).Address
ElseIf eRangeType = CRangeSelector.eRangeSelectType.eColumn Then
If ReturnFriendlyName Then
GetTypedRangeAddress = Source.Columns(1).EntireColumn.Address
GetTypedRangeAddress = Left(GetTypedRangeAddress, InStr(GetTypedRangeAddress, ":") - 1)
GetTypedRangeAddress = Replace(GetTypedRangeAddress, "$", "")
Else
GetTypedRangeAddress = Source.Columns(1).EntireColumn.Address
End If
ElseIf eRangeType = CRangeSelector.eRangeSelectType.eRow Then
If ReturnFriendlyName Then
GetTypedRangeAddress = Source.Rows(1).EntireRow.Row
Else
GetTypedRangeAddress = Source.Rows(1).EntireRow.Address
End If
ElseIf eRangeType = CRangeSelector.eRangeSelectType.eMultipleColumns Then
If ReturnFriendlyName Then
GetTypedRangeAddress = GetAllSelectedColsList(Source)
Else
GetTypedRangeAddress = Source.Address(,  , Microsoft.Office.Interop.Excel.XlReferenceStyle.xlA1)
End If
End If
End Function
''' <summary>
''' Keeps the part before each colon and removes the dollar signs, so "$B:$B,$D:$D" becomes "B,D".
''' </summary>
Public Function MakeColumnList(ByVal MultiColAddress As String) As String
Dim ni As Long
Dim Address As String = ""
Dim s() As String
s = Split(MultiColAddress, ",")
For ni = LBound(s) To UBound(s)
If InStr(s(ni), ":") > 0 Then s(ni) = Left(s(ni), InStr(s(ni), ":") - 1)
s(ni) = Replace(s(ni), "$", "")
If Len(Address) > 0 Then Address = Address & ","
Address = Address & s(ni)
Next
MakeColumnList = Address
End Function
''' <summary>
''' Returns empty on success and the error text on failure; CutCopyMode is cleared first so that any
''' earlier copy is dropped before the new one.
''' </summary>
Public Function CopyRowToRow(ByRef oBook As Microsoft.Office.Interop.Excel.Workbook, ByVal sheetName As String, ByVal sourceRow As Integer, ByVal destRow As Integer) As String
On Error GoTo E_Handle
oBook.Application.CutCopyMode = False
oBook.Worksheets(sheetName).Rows(sourceRow).Copy()
oBook.ActiveSheet.Paste(oBook.Worksheets(sheetName).Rows(destRow))
Exit Function
E_Handle:
CopyRowToRow = Err.Description
Err.Clear()
End Function
''' <summary>
''' Copies and pastes through Worksheet.Paste with an explicit destination, so the selection is not
''' used; returns empty on success or the error description.
''' </summary>
Public Function CopyRangeToRange(ByRef TheBook As Microsoft.Office.Interop.Excel.Workbook, ByRef TheSheet As Microsoft.Office.Interop.Excel.Worksheet, ByRef oRangCopy As Microsoft.Office.Interop.Excel.Range, ByRef oRangePaste As Microsoft.Office.Interop.Excel.Range) As String
On Error GoTo E_Handle
oRangCopy.Application.CutCopyMode = False
oRangCopy.Copy()
TheSheet.Paste(oRangePaste)
Exit Function
E_Handle:
CopyRangeToRange = Err.Description
Err.Clear()
End Function
''' <summary>
''' Does nothing when the sheet or the range is missing, instead of raising.
''' </summary>
Public Sub AttemptSelectRange(ByRef oBook As Microsoft.Office.Interop.Excel.Workbook, ByVal SheetName As String, ByVal RangeName As String)
Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
If DoesSheetExist(oBook, SheetName) Then
oSheet = BindExistingSheet(oBook, SheetName)
If DoesRangeExist(RangeName, oSheet) = True Then
oSheet.Activate()
oSheet.Range(RangeName).Select()
End If
oSheet = Nothing
End If
End Sub
''' <summary>
''' Finds Excel's main window by class XLMAIN and the application caption, then makes it the parent
''' of the given window handle.
''' </summary>
Public Sub PutFormIntoExcel(ByVal hwnd As Integer, ByRef ExcelBook As Microsoft.Office.Interop.Excel.Workbook)
If Not ExcelBook Is Nothing Then
Dim hWndParent As Integer
hWndParent = FindWindow("XLMAIN", ExcelBook.Application.Caption)
SetParent(hwnd, hWndParent)
End If
End Sub
Public Sub PutFormIntoExcel(ByVal hwnd As Integer, ByVal ExcelCaption As String)
Dim hWndParent As Integer
hWndParent = FindWindow("XLMAIN", ExcelCaption)
SetParent(hwnd, hWndParent)
End Sub
''' <summary>
''' Uses only the width and height of the Excel window, not its screen position. Example: a 1200x800
''' Excel window and a 400x200 form give Left 400 and Top 300.
''' </summary>
Public Sub CenterFormInExcel(ByRef form As System.Windows.Forms.Form, ByRef ExelBook As Microsoft.Office.Interop.Excel.Workbook)
If Not ExelBook Is Nothing Then
Dim APPLICATION_HWND As Integer
APPLICATION_HWND = FindWindow("XLMAIN", ExelBook.Application.Caption)
Dim oRect As RECT
If GetWindowRect(APPLICATION_HWND, oRect) Then
Dim offScreenWidth As Integer = oRect.Right - oRect.Left
Dim offScreenHeight As Integer = oRect.Bottom - oRect.Top
form.Left = (offScreenWidth / 2) - (form.Width / 2)
form.Top = (offScreenHeight / 2) - (form.Height / 2)
End If
End If
End Sub
Public Sub CenterFormInExcel(ByRef form As System.Windows.Forms.Form, ByVal ExcelCaption As String)
Dim APPLICATION_HWND As Integer
APPLICATION_HWND = FindWindow("XLMAIN", ExcelCaption)
Dim oRect As RECT
If GetWindowRect(APPLICATION_HWND, oRect) Then
Dim offScreenWidth As Integer = oRect.Right - oRect.Left
Dim offScreenHeight As Integer = oRect.Bottom - oRect.Top
form.Left = (offScreenWidth / 2) - (form.Width / 2)
form.Top = (offScreenHeight / 2) - (form.Height / 2)
End If
End Sub
''' <summary>
''' Turns DisplayAlerts off so that Delete does not prompt, and restores it on both the success path
''' and the error path. Failures are re-raised as vbObjectError with the sheet name and the original
''' text; a missing sheet is a silent no-op.
''' </summary>
Public Sub DeleteSheet(ByRef TheBook As Microsoft.Office.Interop.Excel.Workbook, ByVal SheetName As String)
Dim BkDisp As Boolean = TheBook.Application.DisplayAlerts
On Error GoTo E_Handle
If DoesSheetExist(TheBook, SheetName) Then
TheBook.Application.DisplayAlerts = False
TheBook.Worksheets(SheetName).Delete()
TheBook.Application.DisplayAlerts = BkDisp
End If
Exit Sub
E_Handle:
' The description is copied before Err.Clear, which would otherwise erase it.
Dim sErrDesc As String = Err.Description
TheBook.Application.DisplayAlerts = BkDisp
Err.Clear()
On Error GoTo 0
Err.Raise(vbObjectError, , "Error attempting to delete sheet " & SheetName & ". Error returned was " & vbCrLf & vbCrLf & sErrDesc)
End Sub
''' <summary>
''' Activates the owning workbook first when it is not the active one, and then selects the sheet.
''' </summary>
Public Sub SafeSelectSheet(ByRef TheSheet As Object)
If Not TheSheet.Parent Is TheSheet.Parent.Application.ActiveWorkbook Then
TheSheet.Parent.Activate()
End If
TheSheet.Select()
End Sub
''' <summary>
''' Reads Excel's country code, which is compared against eXLLangCodeIDs by the two lookups below.
''' </summary>
Public Function GetExcelLanguagePackID(ByRef ExcelApp As Object) As Integer
GetExcelLanguagePackID = ExcelApp.International(CShort(Microsoft.Office.Interop.Excel.XlApplicationInternational.xlCountryCode))
End Function
''' <summary>
''' Only Dutch gets a different word ("Totaal"); every other code, including unknown ones, gets
''' "Total".
''' </summary>
Public Function GetExcelLanguagePackWordForTotal(ByVal LanguageID As Integer) As String
Dim s As String
Select Case LanguageID
Case eXLLangCodeIDs.English : s = "Total"
Case eXLLangCodeIDs.Dutch : s = "Totaal"
Case eXLLangCodeIDs.Spanish : s = "Total"
Case eXLLangCodeIDs.French : s = "Total"
Case Else : s = "Total"
End Select
Return s
End Function
''' <summary>
''' eLeft means the total word comes before the value, as RemoveColDuplicateInRows checks with
''' AppendText &amp; value; unknown codes fall back to eRight.
''' </summary>
Public Function GetExcelLanguageTotalPosition(ByVal LanguageID As Integer) As eAppendTotalPosition
Select Case LanguageID
Case eXLLangCodeIDs.English : Return eAppendTotalPosition.eRight
Case eXLLangCodeIDs.Dutch : Return eAppendTotalPosition.eLeft
Case eXLLangCodeIDs.Spanish : Return eAppendTotalPosition.eLeft
Case eXLLangCodeIDs.French : Return eAppendTotalPosition.eLeft
Case Else : Return eAppendTotalPosition.eRight
End Select
End Function
''' <summary>
''' Polls Application.Ready and pumps messages with DoEvents until Ready is True or DateDiff reports
''' more than MaxSecondsToWait seconds. If Ready cannot be read at all, it returns at once.
''' </summary>
Public Sub WaitUntilExcelInEditMode(ByRef ExcelApplication As Object, Optional ByVal MaxSecondsToWait As Int16 = 10)
Dim startTime As DateTime = Now
Err.Clear()
On Error Resume Next
Dim bIsReady As Boolean = ExcelApplication.Ready
If Err.Number > 0 Then
Err.Clear()
Exit Sub
End If
Do Until ExcelApplication.Ready = True
If DateDiff(DateInterval.Second, startTime, Now) > MaxSecondsToWait Then
Exit Do
End If
' DoEvents keeps this process's message loop running while it waits.
System.Windows.Forms.Application.DoEvents()
Loop
Err.Clear()
End Sub
End Module
