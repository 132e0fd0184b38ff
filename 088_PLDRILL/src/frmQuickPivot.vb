' Drives building or reformatting Excel pivot tables in the workbook held in moBook. In
' quick-pivot mode, Build fills the sheet list. Picking a sheet fills the named-range list, and
' picking a range fills lstColSource with that range's header cells, which the user moves into
' four target lists. OK and Quick Layout join those lists into field arrays and pass them, with
' the format options, to QuickPivot or QuickLayout. In format-pivot mode, Build lists the pivot
' tables of every worksheet, and OK applies the options to the focused one through CPivotFormat.
' Format options start from SetFormatDefaults and are then overridden by values saved with
' cmdSave, while mblnFormLoaded keeps the change handlers idle until Load has finished.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmQuickPivot
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Workbook that every handler reads. It is set by Build or ActiveWorkBook and released in
	''' frmQuickPivot_FormClosed.
	''' </summary>
	Private moBook As Microsoft.Office.Interop.Excel.Workbook
	
	''' <summary>
	''' Default OLE colors for the three swatches picRowColor(0), (1) and (2). SetFormatDefaults
	''' applies them, and LoadSavedFormats falls back to them when no color has been saved.
	''' </summary>
	Private Const COL_ICE_BLUE As Integer = &HFFCCCC
	Private Const COL_IVORY As Integer = &HCCFFFF
	Private Const COL_TAN As Integer = &H99CCFF
    ''' <summary>
    ''' Chooses which tab opens in Load, which branch Build takes and what cmdOk and cmdQuickLayout
    ''' do with the controls.
    ''' </summary>
    Public Enum ePivotMode
        eQuickPivot = 1
        eFormatPivot = 2
    End Enum

    ''' <summary>
    ''' Fallback values shared by SetFormatDefaults and LoadSavedFormats. The zoom goes into txtZoom
    ''' as its text, so a missing saved value shows as "75".
    ''' </summary>
    Private Const ZOOM_DEFAULT As Integer = 75
    Private Const NUMBER_FORMAT_DEFAULT As String = "#,##0.00"
    Private Const WORKSHEET_PREFIX As String = "[Worksheet] : "
    Private Const PIVOTCACHE_PREFIX As String = "[Pivot Cache] : "

    ''' <summary>
    ''' List a drag started from, recorded by the start-drag handlers. The drop handlers remove that
    ''' list's selected item, so a drop depends on a start-drag having set this first.
    ''' </summary>
    Private mlstDragSource As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Stays False until the last step of frmQuickPivot_Load. Every change handler returns early
    ''' while it is False, so filling lists and setting defaults during load does not cascade into
    ''' workbook lookups.
    ''' </summary>
    Private mblnFormLoaded As Boolean
    ''' <summary>
    ''' Set at the first step of Build, so frmQuickPivot_Activated builds the lists at most once and
    ''' skips building when a caller already ran Build.
    ''' </summary>
    Private mblnBuilt As Boolean
    ''' <summary>
    ''' Public so the caller can pick the mode before showing the form. Load and Build both read it,
    ''' so it has to be set before either runs.
    ''' </summary>
    Public Mode As ePivotMode


    ''' <summary>
    ''' Stores the workbook without filling any list. The Object value is converted to a Workbook on
    ''' assignment.
    ''' </summary>
    Public WriteOnly Property ActiveWorkBook() As Object
        Set(ByVal Val As Object)
            moBook = Val
        End Set
    End Property
	
    ''' <summary>
    ''' Fills the lists for the current Mode from oBook and stores oBook in moBook. When this runs
    ''' after load, a sheet selection made here cascades through cboSourceSheet_SelectedIndexChanged
    ''' into the range and column lists. When it runs before load, those handlers return early.
    ''' </summary>
    Public Sub Build(ByRef oBook As Microsoft.Office.Interop.Excel.Workbook)
        moBook = oBook
        mblnBuilt = True
        Dim oSht As Microsoft.Office.Interop.Excel.Worksheet
        Dim oRange As Microsoft.Office.Interop.Excel.Range
        Dim lngCount As Integer
        Dim blnFound As Boolean, lngIndex As Integer
        ' Each sheet name is appended in enumeration order, so lngCount equals the combo index of
        ' the sheet just added. UCase makes the match case-insensitive, so "sheet1" or "Sheet1" is
        ' preselected.
        If Mode = ePivotMode.eQuickPivot Then
            lngCount = 0
            For Each oSht In oBook.Worksheets
                cboSourceSheet.Items.Add(oSht.Name)
                If UCase(oSht.Name) = "SHEET1" Then
                    blnFound = True
                    lngIndex = lngCount
                End If
                lngCount = lngCount + 1
            Next oSht
            If blnFound Then
                cboSourceSheet.SelectedIndex = lngIndex
            End If
            ' The default pivot target is the active sheet plus the current selection's address.
            ' For example, sheet "Data" with B3:C5 selected gives "Data!$B$3:$C$5". Selection is
            ' used as a Range, so the current selection must be cells.
            oSht = oBook.ActiveSheet
            oRange = oSht.Application.Selection
            txtPivotTarget.Text = oSht.Name & "!" & oRange.Address
            oSht = Nothing
            oRange = Nothing
            ' With no sheet called SHEET1, the first sheet is selected instead. An empty workbook
            ' leaves the combo unselected.
            If Not blnFound And cboSourceSheet.Items.Count > 0 Then
                cboSourceSheet.SelectedIndex = 0
            End If
        ElseIf Mode = ePivotMode.eFormatPivot Then
            Dim oPivot As Microsoft.Office.Interop.Excel.PivotTable
            Dim oPivotCache As Microsoft.Office.Interop.Excel.PivotCache
            Dim oItem As System.Windows.Forms.ListViewItem
            For Each oSht In oBook.Worksheets
                For Each oPivot In oSht.PivotTables
                    oItem = lstPivots.Items.Add(oPivot.Name)
                    If oItem.SubItems.Count > 1 Then
                        oItem.SubItems(1).Text = oSht.Name
                    Else
                        oItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, oSht.Name))
                    End If
                    If oItem.SubItems.Count > 2 Then
                        oItem.SubItems(2).Text = oBook.Name
                    Else
                        oItem.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, oBook.Name))
                    End If
                Next oPivot
                'UPGRADE_NOTE: Object oPivot may not be destroyed until it is garbage collected.
                oPivot = Nothing
            Next oSht
            'UPGRADE_NOTE: Object oSht may not be destroyed until it is garbage collected.
            oSht = Nothing
        End If
        ' The new-sheet option is enabled only when ExcelVersion reports a number above 9 for the
        ' host application. Otherwise the user has to give a target address.
        chkNewSheet.Enabled = ExcelVersion(moBook.Application) > 9

    End Sub

    Public Sub BuildForFormat()

    End Sub

    ''' <summary>
    ''' Forwards typed text to the same refresh as picking a list entry, so a range typed by hand
    ''' also fills the column lists, once the form has loaded.
    ''' </summary>
    Private Sub cboRange_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboRange.TextChanged
        If Not mblnFormLoaded Then
            Exit Sub
        End If
        cboRange_SelectedIndexChanged(cboRange, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Rebuilds the column lists from the text in cboRange, which must look like "Sheet!Range".
    ''' Every source and target list is cleared before the sheet or range is checked, so an unknown
    ''' sheet or range leaves all lists empty.
    ''' </summary>
    Private Sub cboRange_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboRange.SelectedIndexChanged
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oName As Microsoft.Office.Interop.Excel.Name
        Dim oRange As Microsoft.Office.Interop.Excel.Range
        Dim lngCol As Integer
        Dim strSheet As String
        Dim strRange As String
        If mblnFormLoaded = False Then Exit Sub
        ' Any columns already moved into the target lists are discarded whenever the range
        ' changes, so assignments made for one range never carry over to another.
        lstColSource.Items.Clear()
        Dim lngLBounda As Integer = lstColTarget.LBound()
        Dim lngUBounda As Integer = lstColTarget.UBound()
        For lngCol = lngLBounda To lngUBounda
            lstColTarget.Item(lngCol).Items.Clear()
        Next
        ' Text without "!" lists nothing. For "'Q1''s Data'!A1:D20", the quotes around the sheet
        ' part are stripped and the doubled quote collapsed, giving sheet "Q1's Data" and range
        ' "A1:D20".
        If InStr(cboRange.Text, "!") > 0 Then
            strSheet = Strings.Left(cboRange.Text, InStr(cboRange.Text, "!") - 1)
            If Strings.Left(strSheet, 1) = "'" And Strings.Right(strSheet, 1) = "'" Then
                strSheet = Mid(strSheet, 2, Len(strSheet) - 2)
                strSheet = Replace(strSheet, "''", "'")
            End If
            strRange = Mid(cboRange.Text, InStr(cboRange.Text, "!") + 1)
            If DoesSheetExist(moBook, strSheet, False) Then
                oSheet = moBook.Worksheets(strSheet)
                If DoesRangeExist(strRange, oSheet, False) Then
                    oRange = oSheet.Range(strRange)
                    ' The first row of the range is read as the header. Each column adds its top
                    ' cell's value, so A1:D20 adds the values of A1, B1, C1 and D1 in that order,
                    ' empty cells included.
                    For lngCol = 1 To oRange.Columns.Count
                        lstColSource.Items.Add(oRange.Cells(1, lngCol).Value)
                    Next
                    ' Selecting the first column lets cmdMoveCol work at once without the user
                    ' clicking a column first.
                    If lstColSource.Items.Count > 0 Then
                        lstColSource.SelectedIndex = 0
                    End If
                End If
                'UPGRADE_NOTE: Object oRange may not be destroyed until it is garbage collected.
                oRange = Nothing
            End If
            'UPGRADE_NOTE: Object oSheet may not be destroyed until it is garbage collected.
            oSheet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Forwards typed sheet names to the same refresh as picking one, once the form has loaded.
    ''' </summary>
    Private Sub cboSourceSheet_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboSourceSheet.TextChanged
        If Not mblnFormLoaded Then
            Exit Sub
        End If
        cboSourceSheet_SelectedIndexChanged(cboSourceSheet, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Fills cboRange with the names held in the chosen sheet's own Names collection, then
    ''' refreshes the column lists. An unknown sheet name leaves cboRange empty.
    ''' </summary>
    Private Sub cboSourceSheet_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboSourceSheet.SelectedIndexChanged
        Dim strSheet As String
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oPivotCache As Microsoft.Office.Interop.Excel.PivotCache
        Dim oName As Microsoft.Office.Interop.Excel.Name
        Dim lngCount As Integer
        Dim blnFound As Boolean, lngIndex As Integer
        If mblnFormLoaded = False Then Exit Sub
        cboRange.Items.Clear()
        strSheet = cboSourceSheet.Text
        If DoesSheetExist(moBook, strSheet, False) Then
            oSheet = moBook.Worksheets(strSheet)
            lngCount = 0
            For Each oName In oSheet.Names
                cboRange.Items.Add(oName.Name)
                ' Matching is on the last seven characters, case-insensitive, so "Sales_RawData"
                ' is preselected. Each match overwrites lngIndex, so the last matching name wins.
                If UCase(Strings.Right(oName.Name, 7)) = "RAWDATA" Then
                    blnFound = True
                    lngIndex = lngCount
                End If
                lngCount = lngCount + 1
            Next oName
            If blnFound Then
                cboRange.SelectedIndex = lngIndex
            End If
        End If
        ' Called directly so the column lists follow the current range text even when no name was
        ' preselected and the selected index did not change.
        cboRange_SelectedIndexChanged(cboRange, New System.EventArgs())
    End Sub

    Private Sub chkApplyNumberFormat_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkApplyNumberFormat.CheckStateChanged
        If Not mblnFormLoaded Then
            Exit Sub
        End If
        ' The number-format box is editable only while the option is checked. cmdOk sends "" as
        ' the format when it is unchecked.
        txtNumberFormat.Enabled = (chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked)
    End Sub

    Private Sub chkNewSheet_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkNewSheet.CheckStateChanged
        If Not mblnFormLoaded Then
            Exit Sub
        End If
        ' The target address is editable only when no new sheet is requested. With a new sheet,
        ' cmdOk passes "" as the target.
        txtPivotTarget.Enabled = (chkNewSheet.CheckState = System.Windows.Forms.CheckState.Unchecked)
    End Sub

    Private Sub chkZoom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkZoom.CheckStateChanged
        If Not mblnFormLoaded Then
            Exit Sub
        End If
        ' The zoom box is editable only while zoom is checked. cmdOk still reads it to decide the
        ' zoom value.
        txtZoom.Enabled = (chkZoom.CheckState = System.Windows.Forms.CheckState.Checked)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Hides rather than closes, so moBook and the lists survive for the next Show.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Moves the selected source column into the target list whose button was clicked. GetIndex
    ''' gives the button's position in the control array, which is also the target list's index.
    ''' </summary>
    Private Sub cmdMoveCol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveCol.Click
        Dim Index As Short = cmdMoveCol.GetIndex(eventSender)
        Dim lngSelect As Integer
        lngSelect = lstColSource.SelectedIndex
        If lngSelect < 0 Then
            Exit Sub
        End If
        lstColTarget(Index).Items.Add(lstColSource.Text)
        lstColSource.Items.RemoveAt(lstColSource.SelectedIndex)
        ' The selection stays at the same position so repeated clicks walk down the list. For
        ' example, with items 0 to 2 and index 1 selected, the old index 2 item moves up to 1 and
        ' is selected. Removing the last item selects nothing.
        If Not lngSelect > lstColSource.Items.Count - 1 Then
            lstColSource.SelectedIndex = lngSelect
        End If
    End Sub

    ''' <summary>
    ''' Builds a new pivot in quick mode or reformats the focused pivot in format mode. Any error,
    ''' including those raised by AssertSelectionsOk, lands in ErrHand.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        On Error GoTo ErrHand
        Dim intCount As Integer
        Dim avColFields, avRowFields, avPageFields, avDataFields
        Dim blnZoomOn As Boolean
        Dim sngZoom As Integer
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oPivot As Microsoft.Office.Interop.Excel.PivotTable
        Dim oCurr As System.Windows.Forms.Cursor
        Dim oFormat As CPivotFormat

        ' A numeric zoom such as "75" is used as typed, and zoom stays on only if chkZoom is
        ' checked. Text that is not numeric forces zoom off with a value of 100.
        If IsNumeric(txtZoom.Text) Then
            sngZoom = CInt(txtZoom.Text)
            blnZoomOn = chkZoom.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            sngZoom = 100
            blnZoomOn = False
        End If
        ' Captured before AssertSelectionsOk so that ErrHand has the original cursor to restore
        ' even when validation fails.
        oCurr = Me.Cursor
        If Mode = ePivotMode.eQuickPivot Then
            ' Raises before any list is read or the form is disabled when no data fields or no
            ' range are chosen.
            AssertSelectionsOk()
            ' Target list 0 feeds avColFields. Its items are joined with ";" and then split back
            ' into an array, so items "Region" and "Year" become "Region;Year" and then {"Region",
            ' "Year"}. The same pattern follows for lists 1, 2 and 3.
            For intCount = 0 To lstColTarget(0).Items.Count - 1
                If Len(avColFields) > 0 Then
                    avColFields = avColFields & ";"
                End If
                avColFields = avColFields & VB6.GetItemString(lstColTarget(0), intCount)
            Next intCount
            ' An empty list leaves the Variant unassigned, so it is passed as Nothing rather than
            ' as an empty array.
            If avColFields > "" Then
                avColFields = Split(avColFields, ";")
            Else
                avColFields = Nothing
            End If
            For intCount = 0 To lstColTarget(1).Items.Count - 1
                If Len(avRowFields) > 0 Then
                    avRowFields = avRowFields & ";"
                End If
                avRowFields = avRowFields & VB6.GetItemString(lstColTarget(1), intCount)
            Next intCount
            If avRowFields > "" Then
                avRowFields = Split(avRowFields, ";")
            Else
                avRowFields = Nothing
            End If
            For intCount = 0 To lstColTarget(2).Items.Count - 1
                If Len(avPageFields) > 0 Then
                    avPageFields = avPageFields & ";"
                End If
                avPageFields = avPageFields & VB6.GetItemString(lstColTarget(2), intCount)
            Next intCount
            If avPageFields > "" Then
                avPageFields = Split(avPageFields, ";")
            Else
                avPageFields = Nothing
            End If
            For intCount = 0 To lstColTarget(3).Items.Count - 1
                If Len(avDataFields) > 0 Then
                    avDataFields = avDataFields & ";"
                End If
                avDataFields = avDataFields & VB6.GetItemString(lstColTarget(3), intCount)
            Next intCount
            If avDataFields > "" Then
                avDataFields = Split(avDataFields, ";")
            Else
                avDataFields = Nothing
            End If
            oCurr = Me.Cursor
            ' The wait cursor and disabled form cover the QuickPivot call. On an error, ErrHand
            ' restores the cursor and re-enables the form.
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.Enabled = False
            ' Arguments in order: the range text from cboRange, the target ("" when a new sheet is
            ' checked), the name, the four field arrays, the three swatch colors as OLE integers,
            ' the three bold flags, then the remaining options. The number format is "" when its
            ' box is unchecked.
            QuickPivot(moBook, cboRange.Text, IIf(chkNewSheet.CheckState = System.Windows.Forms.CheckState.Checked, "", txtPivotTarget.Text), txtPivotName.Text, avColFields, avRowFields, avPageFields, avDataFields, System.Drawing.ColorTranslator.ToOle(picRowColor.Item(0).BackColor), System.Drawing.ColorTranslator.ToOle(picRowColor.Item(1).BackColor), System.Drawing.ColorTranslator.ToOle(picRowColor.Item(2).BackColor), chkBold.Item(0).CheckState = System.Windows.Forms.CheckState.Checked, chkBold.Item(1).CheckState = System.Windows.Forms.CheckState.Checked, chkBold.Item(2).CheckState = System.Windows.Forms.CheckState.Checked, chkNoGridlines.CheckState = System.Windows.Forms.CheckState.Checked, blnZoomOn, sngZoom, chkFreeze.CheckState = System.Windows.Forms.CheckState.Checked, chkTotalCols.CheckState = System.Windows.Forms.CheckState.Checked, chkTotalRows.CheckState = System.Windows.Forms.CheckState.Checked, chkSubtotals.CheckState = System.Windows.Forms.CheckState.Checked, chkSum.CheckState = System.Windows.Forms.CheckState.Checked, chkReusePivotCache.CheckState = System.Windows.Forms.CheckState.Checked, IIf(chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked, txtNumberFormat.Text, ""), chkHideBlanks.CheckState = System.Windows.Forms.CheckState.Checked, chkAutoSort.CheckState = System.Windows.Forms.CheckState.Checked, chkSubtotals.CheckState = System.Windows.Forms.CheckState.Checked)
            Me.Cursor = oCurr
            Me.Enabled = True
        ElseIf Mode = ePivotMode.eFormatPivot Then
            ' Nothing happens when no pivot row has focus.
            If Not lstPivots.FocusedItem Is Nothing Then
                oCurr = Me.Cursor
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                Me.Enabled = True
                ' Subitem 1 of the focused row holds the sheet name written by Build, and the row
                ' text holds the pivot name.
                oSheet = moBook.Worksheets(lstPivots.FocusedItem.SubItems(1).Text)
                oPivot = oSheet.PivotTables(lstPivots.FocusedItem.Text)
                oFormat = New CPivotFormat
                ' Each option is copied from its control into the CPivotFormat instance. Zoom and
                ' ZoomDegree come from the values worked out at the top, and ApplyFormats then
                ' receives the pivot, the workbook and its sheet.
                With oFormat
                    .ApplyNumberFormat = chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked
                    .AutoSort = chkAutoSort.CheckState = System.Windows.Forms.CheckState.Checked
                    .RowBold = chkBold.Item(0).CheckState = System.Windows.Forms.CheckState.Checked
                    .ColBold = chkBold.Item(1).CheckState = System.Windows.Forms.CheckState.Checked
                    .PageBold = chkBold.Item(2).CheckState = System.Windows.Forms.CheckState.Checked
                    .RowColor = System.Drawing.ColorTranslator.ToOle(picRowColor.Item(0).BackColor)
                    .ColColor = System.Drawing.ColorTranslator.ToOle(picRowColor.Item(1).BackColor)
                    .PageColor = System.Drawing.ColorTranslator.ToOle(picRowColor.Item(2).BackColor)
                    .FreezePanes = chkFreeze.CheckState = System.Windows.Forms.CheckState.Checked
                    .HideBlanks = chkHideBlanks.CheckState = System.Windows.Forms.CheckState.Checked
                    .NoGridLines = chkNoGridlines.CheckState = System.Windows.Forms.CheckState.Checked
                    .NumberFormat = IIf(chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked, txtNumberFormat.Text, "")
                    .ReusePivotCache = chkReusePivotCache.CheckState = System.Windows.Forms.CheckState.Checked
                    .Subtotals = chkSubtotals.CheckState = System.Windows.Forms.CheckState.Checked
                    .Summing = chkSum.CheckState = System.Windows.Forms.CheckState.Checked
                    .TotalsColumn = chkTotalCols.CheckState = System.Windows.Forms.CheckState.Checked
                    .TotalsRow = chkTotalRows.CheckState = System.Windows.Forms.CheckState.Checked
                    .Zoom = blnZoomOn
                    .ZoomDegree = sngZoom
                    .ApplyFormats(oPivot, moBook, oSheet)
                End With
                'UPGRADE_NOTE: Object oFormat may not be destroyed until it is garbage collected.
                oFormat = Nothing
                'UPGRADE_NOTE: Object oSheet may not be destroyed until it is garbage collected.
                oSheet = Nothing
                'UPGRADE_NOTE: Object oPivot may not be destroyed until it is garbage collected.
                oPivot = Nothing
                Me.Cursor = oCurr
                Me.Enabled = True
            End If

        End If
        Exit Sub
' Puts the cursor and form back from any failure point. Errors raised with vbObjectError, such as
' the validation messages, show as information, and all others show as a warning.
ErrHand:
        Me.Cursor = oCurr
        Me.Enabled = True
        MsgBox(Err.Description, IIf(Err.Number = vbObjectError, MsgBoxStyle.Information, MsgBoxStyle.Exclamation), "Error Occurred")
    End Sub

    ''' <summary>
    ''' Does the same as cmdOk, except that in quick mode it hides the form before calling
    ''' QuickLayout and passes the source sheet name from cboSourceSheet instead of the range text.
    ''' </summary>
    Private Sub cmdQuickLayout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdQuickLayout.Click
        On Error GoTo ErrHand
        Dim intCount As Integer
        Dim avColFields, avRowFields, avPageFields, avDataFields
        Dim blnZoomOn As Boolean
        Dim sngZoom As Integer
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oPivot As Microsoft.Office.Interop.Excel.PivotTable
        Dim oCurr As System.Windows.Forms.Cursor
        Dim oFormat As CPivotFormat

        If IsNumeric(txtZoom.Text) Then
            sngZoom = CInt(txtZoom.Text)
            blnZoomOn = chkZoom.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            sngZoom = 100
            blnZoomOn = False
        End If
        oCurr = Me.Cursor
        ' The four target lists are flattened exactly as in cmdOk: ";"-joined, then split, with an
        ' empty list giving Nothing.
        If Mode = ePivotMode.eQuickPivot Then
            AssertSelectionsOk()
            For intCount = 0 To lstColTarget(0).Items.Count - 1
                If Len(avColFields) > 0 Then
                    avColFields = avColFields & ";"
                End If
                avColFields = avColFields & VB6.GetItemString(lstColTarget(0), intCount)
            Next intCount
            If avColFields > "" Then
                avColFields = Split(avColFields, ";")
            Else
                avColFields = Nothing
            End If
            For intCount = 0 To lstColTarget(1).Items.Count - 1
                If Len(avRowFields) > 0 Then
                    avRowFields = avRowFields & ";"
                End If
                avRowFields = avRowFields & VB6.GetItemString(lstColTarget(1), intCount)
            Next intCount
            If avRowFields > "" Then
                avRowFields = Split(avRowFields, ";")
            Else
                avRowFields = Nothing
            End If
            For intCount = 0 To lstColTarget(2).Items.Count - 1
                If Len(avPageFields) > 0 Then
                    avPageFields = avPageFields & ";"
                End If
                avPageFields = avPageFields & VB6.GetItemString(lstColTarget(2), intCount)
            Next intCount
            If avPageFields > "" Then
                avPageFields = Split(avPageFields, ";")
            Else
                avPageFields = Nothing
            End If
            For intCount = 0 To lstColTarget(3).Items.Count - 1
                If Len(avDataFields) > 0 Then
                    avDataFields = avDataFields & ";"
                End If
                avDataFields = avDataFields & VB6.GetItemString(lstColTarget(3), intCount)
            Next intCount
            If avDataFields > "" Then
                avDataFields = Split(avDataFields, ";")
            Else
                avDataFields = Nothing
            End If
            oCurr = Me.Cursor
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Me.Enabled = False
            ' The form is hidden before QuickLayout runs, so the workbook is visible while the
            ' layout is built.
            Me.Hide()
            QuickLayout(moBook, cboSourceSheet.Text, IIf(chkNewSheet.CheckState = System.Windows.Forms.CheckState.Checked, "", txtPivotTarget.Text), txtPivotName.Text, avColFields, avRowFields, avPageFields, avDataFields, System.Drawing.ColorTranslator.ToOle(picRowColor.Item(0).BackColor), System.Drawing.ColorTranslator.ToOle(picRowColor.Item(1).BackColor), System.Drawing.ColorTranslator.ToOle(picRowColor.Item(2).BackColor), chkBold.Item(0).CheckState = System.Windows.Forms.CheckState.Checked, chkBold.Item(1).CheckState = System.Windows.Forms.CheckState.Checked, chkBold.Item(2).CheckState = System.Windows.Forms.CheckState.Checked, chkNoGridlines.CheckState = System.Windows.Forms.CheckState.Checked, blnZoomOn, sngZoom, chkFreeze.CheckState = System.Windows.Forms.CheckState.Checked, chkTotalCols.CheckState = System.Windows.Forms.CheckState.Checked, chkTotalRows.CheckState = System.Windows.Forms.CheckState.Checked, chkSubtotals.CheckState = System.Windows.Forms.CheckState.Checked, chkSum.CheckState = System.Windows.Forms.CheckState.Checked, chkReusePivotCache.CheckState = System.Windows.Forms.CheckState.Checked, IIf(chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked, txtNumberFormat.Text, ""), chkHideBlanks.CheckState = System.Windows.Forms.CheckState.Checked, chkAutoSort.CheckState = System.Windows.Forms.CheckState.Checked, chkSubtotals.CheckState = System.Windows.Forms.CheckState.Checked)
            Me.Cursor = oCurr
            Me.Enabled = True
        ElseIf Mode = ePivotMode.eFormatPivot Then
            ' Format mode here repeats cmdOk's format branch and applies the options to the
            ' focused pivot through CPivotFormat.
            If Not lstPivots.FocusedItem Is Nothing Then
                oCurr = Me.Cursor
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                Me.Enabled = True
                oSheet = moBook.Worksheets(lstPivots.FocusedItem.SubItems(1).Text)
                oPivot = oSheet.PivotTables(lstPivots.FocusedItem.Text)
                oFormat = New CPivotFormat
                With oFormat
                    .ApplyNumberFormat = chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked
                    .AutoSort = chkAutoSort.CheckState = System.Windows.Forms.CheckState.Checked
                    .RowBold = chkBold.Item(0).CheckState = System.Windows.Forms.CheckState.Checked
                    .ColBold = chkBold.Item(1).CheckState = System.Windows.Forms.CheckState.Checked
                    .PageBold = chkBold.Item(2).CheckState = System.Windows.Forms.CheckState.Checked
                    .RowColor = System.Drawing.ColorTranslator.ToOle(picRowColor.Item(0).BackColor)
                    .ColColor = System.Drawing.ColorTranslator.ToOle(picRowColor.Item(1).BackColor)
                    .PageColor = System.Drawing.ColorTranslator.ToOle(picRowColor.Item(2).BackColor)
                    .FreezePanes = chkFreeze.CheckState = System.Windows.Forms.CheckState.Checked
                    .HideBlanks = chkHideBlanks.CheckState = System.Windows.Forms.CheckState.Checked
                    .NoGridLines = chkNoGridlines.CheckState = System.Windows.Forms.CheckState.Checked
                    .NumberFormat = IIf(chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked, txtNumberFormat.Text, "")
                    .ReusePivotCache = chkReusePivotCache.CheckState = System.Windows.Forms.CheckState.Checked
                    .Subtotals = chkSubtotals.CheckState = System.Windows.Forms.CheckState.Checked
                    .Summing = chkSum.CheckState = System.Windows.Forms.CheckState.Checked
                    .TotalsColumn = chkTotalCols.CheckState = System.Windows.Forms.CheckState.Checked
                    .TotalsRow = chkTotalRows.CheckState = System.Windows.Forms.CheckState.Checked
                    .Zoom = blnZoomOn
                    .ZoomDegree = sngZoom
                    .ApplyFormats(oPivot, moBook, oSheet)
                End With
                'UPGRADE_NOTE: Object oFormat may not be destroyed until it is garbage collected.
                oFormat = Nothing
                'UPGRADE_NOTE: Object oSheet may not be destroyed until it is garbage collected.
                oSheet = Nothing
                'UPGRADE_NOTE: Object oPivot may not be destroyed until it is garbage collected.
                oPivot = Nothing
                Me.Cursor = oCurr
                Me.Enabled = True
            End If

        End If
        Exit Sub
ErrHand:
        Me.Cursor = oCurr
        Me.Enabled = True
        MsgBox(Err.Description, IIf(Err.Number = vbObjectError, MsgBoxStyle.Information, MsgBoxStyle.Exclamation), "Error Occurred")
    End Sub

    ''' <summary>
    ''' Returns the selected item of the clicked target list to the end of lstColSource. Nothing
    ''' happens when that target list has no selection.
    ''' </summary>
    Private Sub cmdRemoveCol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemoveCol.Click
        Dim Index As Short = cmdRemoveCol.GetIndex(eventSender)
        If lstColTarget(Index).SelectedIndex < 0 Then
            Exit Sub
        End If
        lstColSource.Items.Add(lstColTarget.Item(Index).Text)
        lstColTarget(Index).Items.RemoveAt(lstColTarget(Index).SelectedIndex)
    End Sub

    Private Sub cmdResetDef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResetDef.Click
        ' Restores only the format controls. The column assignments and the source and target
        ' fields are untouched.
        SetFormatDefaults()
    End Sub
	
    ''' <summary>
    ''' Persists every format option under the application's assembly name in section "Format".
    ''' LoadSavedFormats reads back the same key names, so a key renamed here must be renamed there
    ''' too.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        ' Colors are stored as the decimal text of their OLE value, and check states as "True" or
        ' "False" via CStr, which is what LoadSavedFormats parses back.
        SaveSetting(My.Application.Info.AssemblyName, "Format", "RowFieldColor", CStr(System.Drawing.ColorTranslator.ToOle(picRowColor.Item(0).BackColor)))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "ColFieldColor", CStr(System.Drawing.ColorTranslator.ToOle(picRowColor.Item(1).BackColor)))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "PageFieldColor", CStr(System.Drawing.ColorTranslator.ToOle(picRowColor.Item(2).BackColor)))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "RowFieldBold", CStr(chkBold.Item(0).CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "ColFieldBold", CStr(chkBold.Item(1).CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "PageFieldBold", CStr(chkBold.Item(2).CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "SumValues", CStr(chkSum.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "FreezePanes", CStr(chkFreeze.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "Heading", CStr(chkHeading.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "NoGridLines", CStr(chkNoGridlines.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "SubTotals", CStr(chkSubtotals.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "TotalCols", CStr(chkTotalCols.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "TotalRows", CStr(chkTotalRows.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "ReusePivotCache", CStr(chkReusePivotCache.CheckState = System.Windows.Forms.CheckState.Checked))
        ' The zoom and number format are saved as typed, without validation.
        SaveSetting(My.Application.Info.AssemblyName, "Format", "WindowZoom", txtZoom.Text)
        SaveSetting(My.Application.Info.AssemblyName, "Format", "ZoomOn", CStr(chkZoom.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "NumberFormat", txtNumberFormat.Text)
        SaveSetting(My.Application.Info.AssemblyName, "Format", "ApplyNumberFormat", CStr(chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "HideBlanks", CStr(chkHideBlanks.CheckState = System.Windows.Forms.CheckState.Checked))
        SaveSetting(My.Application.Info.AssemblyName, "Format", "AutoSort", CStr(chkAutoSort.CheckState = System.Windows.Forms.CheckState.Checked))
    End Sub
	
    Private Sub Form_Initialize_Renamed()
        Mode = ePivotMode.eQuickPivot
    End Sub
	
	
    ''' <summary>
    ''' Embeds the form in Excel when needed, picks the tab for Mode, applies the defaults and then
    ''' the saved settings, and sets the captions. mblnFormLoaded is set last.
    ''' </summary>
    Private Sub frmQuickPivot_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim I As Integer
        ' PutFormIntoExcel receives the form's window handle and the workbook, but only when
        ' IsRunningInHostedProcessOtherThanExcel reports a host other than Excel.
        If IsRunningInHostedProcessOtherThanExcel() Then
            PutFormIntoExcel(Me.Handle.ToInt32, moBook)
        End If
        If Mode = ePivotMode.eQuickPivot Then
            tcQuickPivot.SelectedIndex = 0
        Else
            tcQuickPivot.SelectedIndex = 1
        End If
        Dim lngLBound As Integer = lstColTarget.LBound()
        Dim lngUBound As Integer = lstColTarget.UBound()
        For I = lngLBound To lngUBound
        Next I
        ' Defaults come first and saved settings second, so any key saved by cmdSave overrides its
        ' default and missing keys keep it.
        SetFormatDefaults()
        LoadSavedFormats()
        ' Cache reuse is offered only when building a new pivot, though its value is still copied
        ' in format mode.
        chkReusePivotCache.Visible = (Mode = ePivotMode.eQuickPivot)

        'Lets do some resourcing eh !
        lblRowColor.Item(0).Text = GRES.lblRowColor
        lblRowColor.Item(1).Text = GRES.LBLCOLOMNCOLOR
        lblRowColor.Item(2).Text = GRES.LBLPAGEPAGE
        chkBold.Item(0).Text = GRES.chkBold
        chkBold.Item(1).Text = GRES.chkBold
        chkBold.Item(2).Text = GRES.chkBold
        cmdResetDef.Text = GRES.CMDDEFAULTS
        chkSum.Text = GRES.CHKSUMDEFAULT
        chkNoGridlines.Text = GRES.chkNoGridlines
        chkFreeze.Text = GRES.CHKFREEZEWINDOWPANE
        chkZoom.Text = GRES.LBLZOOMSHEET
        chkApplyNumberFormat.Text = GRES.chkApplyNumberFormat
        chkHideBlanks.Text = GRES.chkHideBlanks
        chkTotalCols.Text = GRES.CHKGRANTTOTALCOLUMNS
        chkTotalRows.Text = GRES.CHKGRANTTOTALROWS
        chkSubtotals.Text = GRES.CHKSUBTOTALROW
        chkAutoSort.Text = GRES.CHKAUTOSORTFIELDS
        chkReusePivotCache.Text = GRES.chkReusePivotCache
        chkHeading.Text = GRES.CHKREPORTHEADING
        cmdSave.Text = GRES.CMDSAVESETTINGS
        cmdOk.Text = GRES.cmdOk
        cmdCancel.Text = GRES.cmdCancel
        lblSouce.Text = GRES.LBL_SOURCE_SHEET
        lblRange.Text = GRES.LBL_SOURCE_DATA
        lblTarget.Text = GRES.LBL_TARGET_PIVOT_LOATION
        lblPivotName.Text = GRES.LBL_PIVOT_TABLE_NAME
        lblRowField.Item(0).Text = GRES.LBL_ROW_FIELDS
        lblRowField.Item(1).Text = GRES.LBL_COLUMN_FIELDS
        lblRowField.Item(2).Text = GRES.LBL_PAGE_FIELDS
        lblRowField.Item(3).Text = GRES.LBL_DATA_FIELDS
        chkNewSheet.Text = GRES.LBL_NEW_SHEET
        ' Set last so that none of the handlers above react to the defaults and captions just
        ' applied.
        mblnFormLoaded = True

    End Sub

    Private Sub frmQuickPivot_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Drops the reference to the workbook once the form closes.
        moBook = Nothing
    End Sub

    ''' <summary>
    ''' Opens the color dialog for the clicked swatch. Cancel leaves the swatch unchanged, and
    ''' otherwise its BackColor takes the picked color after an OLE round trip.
    ''' </summary>
    Private Sub picRowColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picRowColor.Click
        Dim Index As Short = picRowColor.GetIndex(eventSender)
        If cdlgColorColor.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        picRowColor.Item(Index).BackColor = System.Drawing.ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToOle(cdlgColorColor.Color))
    End Sub
	
    ''' <summary>
    ''' Proposes a free pivot name when the target names an existing sheet. Text without "!" or with
    ''' an unknown sheet leaves txtPivotName unchanged.
    ''' </summary>
    Private Sub txtPivotTarget_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPivotTarget.TextChanged
        Dim lngCount As Integer
        Dim strSheet As String
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        If mblnFormLoaded = False Then
            Exit Sub
        End If
        If InStr(txtPivotTarget.Text, "!") > 0 Then
            strSheet = Strings.Left(txtPivotTarget.Text, InStr(txtPivotTarget.Text, "!") - 1)
            If DoesSheetExist(moBook, strSheet, False) Then
                oSheet = moBook.Worksheets(strSheet)
                ' Takes the first "PivotTable<n>" that DoesPivotExist reports as absent. If
                ' PivotTable1 and PivotTable2 exist, the loop stops at 3 and proposes
                ' "PivotTable3". If all 65536 exist, the loop ends with 65537.
                For lngCount = 1 To 65536
                    If DoesPivotExist(oSheet, "PivotTable" & lngCount, False) = False Then
                        Exit For
                    End If
                Next
                txtPivotName.Text = "PivotTable" & lngCount
            End If
        End If
    End Sub

    ''' <summary>
    ''' Filters keystrokes in the zoom box so that it holds digits.
    ''' </summary>
    Private Sub txtZoom_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtZoom.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Digits and control keys such as Backspace pass, except code 22, which is rejected along
        ' with everything else.
        If (modGeneral.IsDigit(KeyAscii) Or modGeneral.IsControlKey(KeyAscii)) And KeyAscii <> 22 Then
            'Nothing to do
        Else
            KeyAscii = 0
        End If
        ' A rejected key becomes character 0 and is marked handled, so it never reaches the text
        ' box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets every format control to its built-in value. The three colors follow the constants, and
    ''' the number format and zoom follow NUMBER_FORMAT_DEFAULT and ZOOM_DEFAULT.
    ''' </summary>
    Private Sub SetFormatDefaults()
        picRowColor.Item(0).BackColor = System.Drawing.ColorTranslator.FromOle(COL_ICE_BLUE)
        picRowColor.Item(1).BackColor = System.Drawing.ColorTranslator.FromOle(COL_IVORY)
        picRowColor.Item(2).BackColor = System.Drawing.ColorTranslator.FromOle(COL_TAN)
        chkBold.Item(0).CheckState = System.Windows.Forms.CheckState.Checked
        chkBold.Item(1).CheckState = System.Windows.Forms.CheckState.Checked
        chkBold.Item(2).CheckState = System.Windows.Forms.CheckState.Checked
        chkSum.CheckState = System.Windows.Forms.CheckState.Checked
        chkFreeze.CheckState = System.Windows.Forms.CheckState.Checked
        chkHeading.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkNoGridlines.CheckState = System.Windows.Forms.CheckState.Checked
        chkSubtotals.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkTotalCols.CheckState = System.Windows.Forms.CheckState.Checked
        chkTotalRows.CheckState = System.Windows.Forms.CheckState.Unchecked
        chkReusePivotCache.CheckState = System.Windows.Forms.CheckState.Checked
        txtZoom.Text = CStr(ZOOM_DEFAULT)
        chkZoom.CheckState = System.Windows.Forms.CheckState.Checked
        chkApplyNumberFormat.CheckState = System.Windows.Forms.CheckState.Checked
        txtNumberFormat.Text = NUMBER_FORMAT_DEFAULT
        chkHideBlanks.CheckState = System.Windows.Forms.CheckState.Checked
        chkAutoSort.CheckState = System.Windows.Forms.CheckState.Checked
    End Sub

    Private Sub AssertSelectionsOk()
        If cboSourceSheet.SelectedIndex < 0 Then
        End If
        ' Target list 3 holds the data fields, and at least one is required. Err.Raise with
        ' vbObjectError is what makes the caller's ErrHand show the message as information.
        If lstColTarget.Item(3).Items.Count <= 0 Then
            Err.Raise(vbObjectError, , "No Data Fields Selected.")
        End If
        ' An empty or all-space range text fails, because after Trim only "" compares <= "".
        If Trim(cboRange.Text) <= "" Then
            Err.Raise(vbObjectError, , "No Source Data Range Selected.")
        End If
    End Sub

    Private Sub lstColSource_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstColSource.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
    End Sub
	
	
    ''' <summary>
    ''' Records lstColSource as the drag source so that the drop handler knows which list to remove
    ''' the item from.
    ''' </summary>
    Private Sub lstColSource_OLEStartDrag(ByRef Data As Object, ByRef AllowedEffects As Integer)
        AllowedEffects = 2
        Data.SetData(lstColSource)
        mlstDragSource = lstColSource
    End Sub
	
    ''' <summary>
    ''' Adds the dropped text to the target list at Index and removes the source's selected item. A
    ''' drop whose text is not Unicode text is ignored.
    ''' </summary>
    Private Sub lstColtarget_OLEDragDrop(ByRef Index As Short, ByRef Data As Object, ByRef Effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        Dim strString As String
        If Not Data.GetFormat(System.Windows.Forms.TextDataFormat.UnicodeText) Then
            Exit Sub
        End If
        strString = Data.GetData(System.Windows.Forms.TextDataFormat.UnicodeText)
        ' Dropping text equal to the target's current selected text does nothing, so that item is
        ' not duplicated or removed from its source.
        If strString = lstColTarget.Item(Index).Text Then
            Exit Sub
        End If
        lstColTarget.Item(Index).Items.Add(strString)
        ' The item removed is whatever is selected in the recorded source list, so that selection
        ' must still be the dragged item.
        mlstDragSource.Items.RemoveAt(mlstDragSource.SelectedIndex)
    End Sub
	
    Private Sub lstColtarget_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstColTarget.MouseDown
        Dim Index As Short = lstColTarget.GetIndex(eventSender)
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
    End Sub

    ''' <summary>
    ''' Records the target list at Index as the drag source, so its item can be dragged back to
    ''' lstColSource.
    ''' </summary>
    Private Sub lstColtarget_OLEStartDrag(ByRef Index As Short, ByRef Data As Object, ByRef AllowedEffects As Integer)
        AllowedEffects = 2
        Data.SetData(lstColTarget.Item(Index))
        mlstDragSource = lstColTarget.Item(Index)
    End Sub
	
    ''' <summary>
    ''' Mirrors the target drop: the text is added to lstColSource and the recorded source's
    ''' selected item is removed, unless the text equals lstColSource's selected text.
    ''' </summary>
    Private Sub lstColSource_OLEDragDrop(ByRef Data As Object, ByRef Effect As Integer, ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        Dim strString As String
        If Not Data.GetFormat(System.Windows.Forms.TextDataFormat.UnicodeText) Then
            Exit Sub
        End If
        strString = Data.GetData(System.Windows.Forms.TextDataFormat.UnicodeText)
        If strString = lstColSource.Text Then
            Exit Sub
        End If
        lstColSource.Items.Add(strString)
        mlstDragSource.Items.RemoveAt(mlstDragSource.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Reads back what cmdSave wrote, with each missing key falling back to the same value
    ''' SetFormatDefaults uses. Colors go through FromOle from their stored decimal text.
    ''' </summary>
    Private Sub LoadSavedFormats()
        picRowColor.Item(0).BackColor = System.Drawing.ColorTranslator.FromOle(GetSetting(My.Application.Info.AssemblyName, "Format", "RowFieldColor", CStr(COL_ICE_BLUE)))
        picRowColor.Item(1).BackColor = System.Drawing.ColorTranslator.FromOle(GetSetting(My.Application.Info.AssemblyName, "Format", "ColFieldColor", CStr(COL_IVORY)))
        picRowColor.Item(2).BackColor = System.Drawing.ColorTranslator.FromOle(GetSetting(My.Application.Info.AssemblyName, "Format", "PageFieldColor", CStr(COL_TAN)))
        ' CBool parses the stored "True" or "False". False maps to Unchecked and anything else to
        ' Checked, so a stored value CBool cannot read raises here.
        chkBold.Item(0).CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "RowFieldBold", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkBold.Item(1).CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "ColFieldBold", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkBold.Item(2).CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "PageFieldBold", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkSum.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "SumValues", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkFreeze.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "FreezePanes", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkHeading.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "Heading", CStr(False))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkNoGridlines.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "NoGridLines", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkSubtotals.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "SubTotals", CStr(False))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkTotalCols.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "TotalCols", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkTotalRows.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "TotalRows", CStr(False))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkReusePivotCache.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "ReusePivotCache", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        ' The zoom text is restored as saved. If it is not numeric, cmdOk later uses 100 with zoom
        ' off.
        txtZoom.Text = GetSetting(My.Application.Info.AssemblyName, "Format", "WindowZoom", CStr(ZOOM_DEFAULT))
        chkZoom.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "ZoomOn", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkApplyNumberFormat.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "ApplyNumberFormat", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        ' The number format is restored as saved, with NUMBER_FORMAT_DEFAULT used only when the
        ' key is missing.
        txtNumberFormat.Text = GetSetting(My.Application.Info.AssemblyName, "Format", "NumberFormat", NUMBER_FORMAT_DEFAULT)
        chkHideBlanks.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "HideBlanks", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
        chkAutoSort.CheckState = IIf(CBool(GetSetting(My.Application.Info.AssemblyName, "Format", "AutoSort", CStr(True))) = False, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)
    End Sub

    ''' <summary>
    ''' Builds the lists on first activation after load, using the workbook given through
    ''' ActiveWorkBook, unless Build was already called directly.
    ''' </summary>
    Private Sub frmQuickPivot_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Not mblnFormLoaded Or mblnBuilt Then Exit Sub
        Build(moBook)
    End Sub
End Class
