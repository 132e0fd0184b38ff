' Shows a cached data table in a sortable list view and copies that cache to Excel. Callers set
' DataCache, DataCacheHeadings and, if needed, ParentHWND before the form loads. Load then places
' the window inside the given parent and sizes the columns to their content. Column clicks
' reconfigure the shared ListViewColumnSorter, and every copy menu item funnels into
' CopyDataToExcel. That method picks a target range and writes either the raw data or the headings
' joined with it. The export reads the cached arrays rather than the list rows, so sorting on
' screen does not change what reaches Excel.
Option Strict Off
Option Explicit On
Friend Class frmDisplayDataII
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' A value of -1 means there is no parent window; any other value is handed to SetParent when
	''' the form loads.
	''' </summary>
	Private mlngParentHWND As Integer
	Private marrData As Object
	Private marrDataHeadings As Object
	
	Private lvwColumnSorter As ListViewColumnSorter
	
	''' <summary>
	''' Values start at 1. eCurrCell and eCurrCellInsert resolve to the same active cell and differ
	''' only in the flag CopyDataToExcel passes to DataSetToExcel.
	''' </summary>
	Private Enum eCopyToExcelMehod
		eNewBook = 1
		eNewSheet
		eCurrCell
		eCurrCellInsert
	End Enum
	
	Private Sub Form_Initialize()
		On Error GoTo 0
		
		' This sentinel must be set before Load runs, because Load skips SetParent only when the
		' value is still -1.
		mlngParentHWND = -1
		
		' The branding icon is used only when branding is enabled in the session and at least one
		' of the listed checks is true; otherwise the stock icon is loaded.
		If GSesh.Item("BrandingEnabled") And (gblnPastelLowVer Or gblnPastelHighVer Or gblnSageBICVer Or (IsCalvefenVisionBIProduct()) Or (IsVIPBIProduct()) Or (IsPastelAuditorBIProduct()) Or (IsPastel2009BIProduct()) Or (IsPastelXpress2009BIProduct()) Or (IsPastelV11BIProduct()) Or (IsPastelXpressV11BIProduct()) Or (IsBIEngine()) Or (IsEvdaviaWGE()) Or (IsAllarixBI())) Then
			BrandingBlobToFormIcon("icon_app", Me)
		Else
            Me.Icon = TryGetIcon("DIMENSIONCOL")
		End If
		
		' Each caption is looked up by form name and key, with the designer text passed as the
		' fallback value.
		mnuFile.Text = GRR("frmDisplayDataII", "MNUFILE", mnuFile.Text, Nothing)
		mnuCopyA.Text = GRR("frmDisplayDataII", "MNUCOPYA", mnuCopyA.Text, Nothing)
		mnuToNewBook.Text = GRR("frmDisplayDataII", "MNUTONEWBOOK", mnuToNewBook.Text, Nothing)
		mnuToNewSheet.Text = GRR("frmDisplayDataII", "MNUTONEWSHEET", mnuToNewSheet.Text, Nothing)
		mnuToCurrCell.Text = GRR("frmDisplayDataII", "MNUTOCURRCELL", mnuToCurrCell.Text, Nothing)
		mnuToCurrCellInsert.Text = GRR("frmDisplayDataII", "MNUTOCURRCELLINSERT", mnuToCurrCellInsert.Text, Nothing)
		mnuCopyB.Text = GRR("frmDisplayDataII", "MNUCOPYB", mnuCopyB.Text, Nothing)
		mnuToNewBookB.Text = GRR("frmDisplayDataII", "MNUTONEWBOOKB", mnuToNewBookB.Text, Nothing)
		mnuToNewSheetB.Text = GRR("frmDisplayDataII", "MNUTONEWSHEETB", mnuToNewSheetB.Text, Nothing)
		mnuToCurrCellB.Text = GRR("frmDisplayDataII", "MNUTOCURRCELLB", mnuToCurrCellB.Text, Nothing)
		mnuToCurrCellInsertB.Text = GRR("frmDisplayDataII", "MNUTOCURRCELLINSERTB", mnuToCurrCellInsertB.Text, Nothing)
		' The sorter is attached once here so that ColumnClick only has to change its settings and
		' call Sort.
		lvwColumnSorter = New ListViewColumnSorter
		lstDisplayData.ListViewItemSorter = lvwColumnSorter
	End Sub
	
	Private Sub frmDisplayDataII_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		If mlngParentHWND <> -1 Then
			' ParentHWND must already be assigned when the form loads, or the window stays
			' top-level.
			SetParent(Me.Handle.ToInt32, mlngParentHWND)
		End If
		
		' The columns are sized from the rows present at load time, so the list should be filled
		' before the form is shown.
		lstDisplayData.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
	End Sub
	
	Private Sub frmDisplayDataII_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		' Errors from sizing are ignored, so a resize never raises an error.
		On Error Resume Next
		
		lstDisplayData.Width = Me.ClientRectangle.Width
		lstDisplayData.Height = Me.ClientRectangle.Height - MainMenu1.Height
	End Sub
	
	Private Sub frmDisplayDataII_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
	End Sub
	
	Private Sub lstDisplayData_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstDisplayData.ColumnClick
		Dim ColumnHead As ColumnHeader
		
		ColumnHead = lstDisplayData.Columns.Item(e.Column)
		
		' If it's the column they clicked again, reverse the order.
		If e.Column = lvwColumnSorter.SortColumn Then
			' Reverse the current sort direction for this column.
			If lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending Then
				lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
			Else
				lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
			End If
		Else
			' Set the column number that is to be sorted; default to ascending.
			lvwColumnSorter.SortColumn = e.Column
			
			' The column's Tag supplies the data type the sorter uses, and a newly chosen column
			' always starts ascending. For example, clicking column 2 sorts it ascending, clicking
			' it again sorts it descending, and clicking column 0 then sorts column 0 ascending.
			lvwColumnSorter.DataType = CStr(ColumnHead.Tag)
			lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
		End If
		
		' Perform the sort with these new sort options.
		lstDisplayData.Sort()
	End Sub
	
	''' <summary>
	''' This property is write-only and only takes effect if it is set before Load.
	''' </summary>
	Public WriteOnly Property ParentHWND() As Integer
		Set(ByVal Value As Integer)
			mlngParentHWND = Value
		End Set
	End Property
	
	''' <summary>
	''' CopyDataToExcel reads this cached array as the data to export, and the list view is never
	''' consulted.
	''' </summary>
	Public Property DataCache() As Object
		Get
			DataCache = marrData
		End Get
		Set(ByVal Value As Object)
			marrData = Value
		End Set
	End Property
	
	''' <summary>
	''' The headings are combined with DataCache through Union2DArrays, headings first, whenever a
	''' copy includes headings.
	''' </summary>
	Public Property DataCacheHeadings() As Object
		Get
			DataCacheHeadings = marrDataHeadings
		End Get
		Set(ByVal Value As Object)
			marrDataHeadings = Value
		End Set
	End Property
	
	Public Sub UnHook()
		Me.Close()
	End Sub
	
	Public Sub SignalResize()
		On Error Resume Next
		' Minimizing and then maximizing forces the Resize handler to run again, so the list
		' refills the client area; the form always ends up maximized.
		Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
	End Sub
	
	Private Sub lstDisplayData_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstDisplayData.MouseUp
        If e.Button = MouseButtons.Right Then
		End If
		
	End Sub
	
	''' <summary>
	''' The plain menu items copy only the data, while each B variant passes True so the headings
	''' are included.
	''' </summary>
	Public Sub mnuToCurrCell_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToCurrCell.Click
		CopyDataToExcel(eCopyToExcelMehod.eCurrCell, False)
		
	End Sub
	
	Public Sub mnuToCurrCellB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToCurrCellB.Click
		
		CopyDataToExcel(eCopyToExcelMehod.eCurrCell, True)
	End Sub
	Public Sub mnuToCurrCellInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToCurrCellInsert.Click
		CopyDataToExcel(eCopyToExcelMehod.eCurrCellInsert, False)
	End Sub
	
	Public Sub mnuToCurrCellInsertB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToCurrCellInsertB.Click
		CopyDataToExcel(eCopyToExcelMehod.eCurrCellInsert, True)
	End Sub
	
	Public Sub mnuToNewBook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToNewBook.Click
		
		CopyDataToExcel(eCopyToExcelMehod.eNewBook, False)
		
	End Sub
	
	Public Sub mnuToNewBookB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToNewBookB.Click
		
		CopyDataToExcel(eCopyToExcelMehod.eNewBook, True)
		
	End Sub
	
	Public Sub mnuToNewSheet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToNewSheet.Click
		
		CopyDataToExcel(eCopyToExcelMehod.eNewSheet, False)
		
	End Sub
	Public Sub mnuToNewSheetB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToNewSheetB.Click
		
		CopyDataToExcel(eCopyToExcelMehod.eNewSheet, True)
		
	End Sub
	
	Private Sub CopyDataToExcel(ByVal eMethod As eCopyToExcelMehod, ByVal IncludeHeadings As Boolean)
		Dim ExcelRange As Object
		Dim lngOleCol As Integer
		Dim strTitle As String
		
		On Error GoTo ErrHandler
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		' The current colour is kept as an OLE value so that both the normal exit and the error
		' exit can restore it.
		lngOleCol = System.Drawing.ColorTranslator.ToOle(lstDisplayData.ForeColor)
		lstDisplayData.ForeColor = System.Drawing.Color.Blue
		
		strTitle = Me.Text
		Me.Text = "Copying Data to Excel..."
		' DoEvents lets the blue text and the new title appear before the export, which may be
		' slow, blocks the UI thread.
		System.Windows.Forms.Application.DoEvents()
		
		If IncludeHeadings = False Then  'Remove The Header Heading Hack
			
			If eMethod = eCopyToExcelMehod.eNewBook Then
				ExcelRange = goIxsaNixFactory.XLInstNewBook
			ElseIf eMethod = eCopyToExcelMehod.eNewSheet Then 
				ExcelRange = goIxsaNixFactory.XLInstActiveBookNewSheet
			ElseIf eMethod = eCopyToExcelMehod.eCurrCell Then 
				ExcelRange = goIxsaNixFactory.XLInstActiveCell
			ElseIf eMethod = eCopyToExcelMehod.eCurrCellInsert Then 
				ExcelRange = goIxsaNixFactory.XLInstActiveCell
			End If
			
		Else
			
			If eMethod = eCopyToExcelMehod.eNewBook Then
				ExcelRange = goIxsaNixFactory.XLInstNewBook
				Call modIxsaNixRender.DataSetToExcel(Union2DArrays(marrDataHeadings, marrData), ExcelRange, eDataToExcelMethod.eXDTEFromColA1, -1, True, False, False, "", "", True)
			ElseIf eMethod = eCopyToExcelMehod.eNewSheet Then 
				ExcelRange = goIxsaNixFactory.XLInstActiveBookNewSheet
				Call modIxsaNixRender.DataSetToExcel(Union2DArrays(marrDataHeadings, marrData), ExcelRange, eDataToExcelMethod.eXDTEFromColA1, -1, True, False, False, "", "", True)
			ElseIf eMethod = eCopyToExcelMehod.eCurrCell Then 
				ExcelRange = goIxsaNixFactory.XLInstActiveCell
			ElseIf eMethod = eCopyToExcelMehod.eCurrCellInsert Then 
				ExcelRange = goIxsaNixFactory.XLInstActiveCell
			End If
			
		End If
		
		' If no branch matched or the factory returned nothing, a named error is raised, which
		' sends control to ErrHandler.
		If ExcelRange Is Nothing Then
			GLOB.AXLentAdmin.Errors("INVALID_EXCEL_RANGE_SPECIFIED").RaiseMe()
		Else
			
			If IncludeHeadings = False Then
				
				' The sixth argument is True only for eCurrCellInsert, which is the only
				' difference from plain eCurrCell.
				DataSetToExcel(marrData, ExcelRange, eDataToExcelMethod.eXDTEFromColA1, -1, True, eMethod = eCopyToExcelMehod.eCurrCellInsert, False, "", "", True)
			Else
				
				DataSetToExcel(Union2DArrays(marrDataHeadings, marrData), ExcelRange, eDataToExcelMethod.eXDTEFromColA1, -1, True, eMethod = eCopyToExcelMehod.eCurrCellInsert, False, "", "", True)
			End If
			
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		lstDisplayData.ForeColor = System.Drawing.ColorTranslator.FromOle(lngOleCol)
		Me.Text = strTitle
		Exit Sub
		
' The cursor, text colour and title are restored before the error is reported, so the form never
' stays in its busy state.
ErrHandler: 
		Me.Cursor = System.Windows.Forms.Cursors.Default
		lstDisplayData.ForeColor = System.Drawing.ColorTranslator.FromOle(lngOleCol)
		Me.Text = strTitle
		
		' When the handler returns 4, Resume runs the failing statement again; any other result
		' ends the sub.
		Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False)
			Case 4
				Resume
		End Select
		
	End Sub
	
	Private Sub frmDisplayDataII_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' Dividing KeyData by &H10000 shifts the modifier flags down to 1 for Shift, 2 for Ctrl
		' and 4 for Alt. For example, Ctrl+C gives &H20043, which becomes 2.
		Dim Shift As Short = eventArgs.KeyData \ &H10000

		On Error GoTo ErrHandler
		
		' Keystrokes on this form are passed to the shared key handler together with the form
		' itself and an empty string.
		ActionKeyCode(KeyCode, Shift, Me, "")
		
		Exit Sub
ErrHandler: 
		
		Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False)
			Case 4
				Resume
		End Select
		
	End Sub
End Class
