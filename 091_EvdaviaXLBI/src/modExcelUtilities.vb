''' <summary>
''' Helpers that drive an Excel workbook through late-bound objects, so every call resolves at run
''' time. DoesSheetExist and BindExistingSheet check sheets by name, and GetUsedRangeRowEnd uses
''' them with LocateCol to find the last filled row of a column. GetDistinctRangeColumn1Values
''' builds on that row count, while the remaining helpers add, hide, select or delete sheet content.
''' </summary>
Public Module modExcelUtilities

	Public Const xlVeryHidden As Integer = 2    'apparently it's not in VSTO library. The vb equivalent is 2
	Public Const xlUp As Integer = -4162        'Actually applies to application object

	Public Function DoesSheetExist(ByRef TheBook As Object, ByVal SheetName As String, Optional ByVal Raiserror As Boolean = False) As Boolean

		' Resume Next lets a failed Worksheets lookup leave its code in Err instead of throwing;
		' error 9 means no sheet has that name.
		On Error Resume Next

		Dim objDummy As Object = TheBook.Worksheets(SheetName)
		If Err.Number <> 0 Then
			Select Case Err.Number
				Case 9
					DoesSheetExist = False
					If Raiserror Then
						On Error GoTo 0
						Err.Raise(9, "DALBENO", String.Format(LangResource.GetResValue("DALBENO_MODEXCELUTILITIES_DOESSHEETEXIST_WORKSHEET_NOT_EXIST", "The worksheet [{0}] that was specified does not exist."), SheetName))
					Else
					End If
				Case Else
					' The number and description are copied first because On Error GoTo 0 clears
					' Err.
					Dim errNumber As Integer = Err.Number
					Dim errDescription As String = Err.Description
					On Error GoTo 0
					Err.Raise(errNumber, , errDescription)
			End Select
		Else
			DoesSheetExist = True
		End If

	End Function

	''' <summary>
	''' Deletes the row directly, so the sheet need not be active or visible.
	''' </summary>
	Public Sub RemoveRow(ByRef TheBook As Object, ByVal SheetName As String, ByVal RowNumber As Long)

		' Builds a whole-row reference such as "5:5" and shifts the cells below up.
		TheBook.Worksheets(SheetName).Rows(RowNumber & ":" & RowNumber).Delete(Shift:=xlUp)

	End Sub

	Public Function CreateNewSheet(ByRef TheBook As Object, ByVal SheetName As String) As Object

		Dim xlNewSheet As Object

		' Passing the last sheet as the After argument appends the new sheet at the end of the
		' workbook.
		xlNewSheet = TheBook.Worksheets.Add(, TheBook.Worksheets(TheBook.Worksheets.Count))
		xlNewSheet.Name = SheetName
		Return xlNewSheet

	End Function

	Public Sub MakeSheetVeryHidden(ByRef TheBook As Object, ByVal SheetName As String)

		TheBook.Worksheets(SheetName).Visible = xlVeryHidden

	End Sub

	Public Function LocateCol(ByRef TheBook As Object, ByVal Sheet As String, ByVal Title As String) As String
		Dim c, FirstCol, LastCol As Long
		Dim xlLastCell As Long = -4161
		With TheBook.Worksheets(Sheet)
			' Stays -1 when no header in row 1 matches. Only columns inside UsedRange are
			' searched, for example 3 to 6 when it starts at C and spans four columns.
			LocateCol = -1
			FirstCol = .UsedRange.Column
			LastCol = .UsedRange.Column + .UsedRange.Columns.Count - 1
			For c = FirstCol To LastCol
				If .Cells(1, c).Value = Title Then
					LocateCol = c
					Exit For
				End If
			Next c
		End With
	End Function

	Public Function BindExistingSheet(ByRef TheBook As Object, ByVal SheetName As String) As Object

		' With Raiserror True, a missing sheet raises error 9 instead of returning False.
		If DoesSheetExist(TheBook, SheetName, True) Then Return TheBook.Worksheets(SheetName)
		Return Nothing

	End Function

	Public Sub SafeSelectSheet(ByRef TheSheet As Object)

		' Selecting a sheet in a workbook that is not active fails, so its workbook is activated
		' first.
		If Not TheSheet.Parent Is TheSheet.Parent.Application.ActiveWorkbook Then TheSheet.Parent.Activate()
		TheSheet.Select()

	End Sub

	Public Function GetUsedRangeRowEnd(ByRef TheBook As Object, ByVal SheetName As String, Optional ByVal CheckCol As Object = "", Optional ByVal ColMayBeAlphas As Boolean = False) As Long

		Dim xlThisSheet, xlCheckCel, xlPrevSheet, xlResultCel As Object
		Dim xlToUp As Long = -4121
		Dim xlLastCell As Long = -4162

		xlPrevSheet = TheBook.ActiveSheet()
		xlThisSheet = BindExistingSheet(TheBook, SheetName)
		' CheckCol can be a number, a column letter (Columns("B:B").Column gives 2) or a header
		' title found by LocateCol. The default "" is not numeric, so it is searched as a title.
		If IsNumeric(CheckCol) Then CheckCol = CLng(CheckCol) Else If ColMayBeAlphas Then CheckCol = xlThisSheet.Columns(CheckCol & ":" & CheckCol).Column Else CheckCol = LocateCol(TheBook, SheetName, CheckCol)
		xlCheckCel = xlThisSheet.Range(xlThisSheet.Cells(1, CheckCol), xlThisSheet.Cells(1, CheckCol))

		'Start in the same cell as the next column header in the spreadsheet.
		xlResultCel = xlCheckCel.Rows.End(xlToUp)

		' Keeps jumping with End while each jump lands on a lower row, so gaps in the column are
		' passed; the last End call gives the row returned.
		While xlResultCel.Row > xlCheckCel.Row
			xlCheckCel = xlResultCel
			xlResultCel = xlCheckCel.Rows.End(xlToUp)
		End While

		xlResultCel = xlCheckCel.Rows.End(xlLastCell)
		GetUsedRangeRowEnd = xlResultCel.Row

		xlThisSheet = Nothing
		' Puts back the sheet that was active before, since the lookups may change the active one.
		SafeSelectSheet(xlPrevSheet)
		xlPrevSheet = Nothing

	End Function

	Public Function GetDistinctRangeColumn1Values(ByRef theBook As Object, ByVal sheetName As String, ByVal rangeName As String, ByVal startingRowsToIgnore As Long) As List(Of String)
		Dim vals As New List(Of String)
		Dim rngList As Object = theBook.Worksheets(sheetName).Range(rangeName)
		' The end row is measured on column 1 of the whole sheet, while r indexes cells relative
		' to the range.
		Dim toRow = GetUsedRangeRowEnd(theBook, sheetName, 1)

		' With startingRowsToIgnore = 1, reading starts at the range's second row, skipping one
		' header row.
		For r = startingRowsToIgnore + 1 To toRow
			vals.Add(CStr(rngList.Cells(r, 1).Value))
		Next

		Return vals.Distinct.ToList
	End Function

	Public Function GetUsedRowsIncludingUnusedFirstRows(ByVal worksheet As Object)

		If worksheet.UsedRange.Rows.Count > 0 Then
			' Returns the sheet row of UsedRange's last row, so blank rows above it still count: a
			' UsedRange of B3:D10 gives 10.
			Return worksheet.UsedRange.Rows(worksheet.UsedRange.Rows.Count).Row
		Else
			Return 0
		End If

	End Function

	Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As IntPtr) As IntPtr

	Public Function GetExcelProcessID(ByVal excelApplication As Object) As Integer
		Dim excelProcessId As IntPtr
		' The process id arrives through the ByRef argument, taken from the Excel application's
		' main window handle.
		GetWindowThreadProcessId(excelApplication.hWnd, excelProcessId)
		Return excelProcessId.ToInt32
	End Function

End Module
