' Builds and drives the editing side of the admin form: tab pages for the selected object, the
' lock panel's report-info layout, and mouse and keyboard handling for the display and explorer
' lists. ShowTabs and ShowTab create tab pages whose Tag holds the object and its ID; list items
' carry the same pair, and handlers call SSeek with that ID to reposition the shared object before
' use. Form fields carry state between events: du for the ghosted item, dv for the drop target,
' mitmDragging for the dragged item, and mctrlWithFocus for the focused list. Drag reordering
' needs MouseDown, then the drag timer, then MouseMove, then MouseUp, in that order. Event
' handlers send runtime errors to AppEventErrorHandler, and a result of 4 retries the failing
' statement.
Option Strict Off
Option Explicit On

Imports BICore
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Color
Imports System.Drawing.FontStyle
Imports System.IO
Imports System.Text

Imports Telerik.WinControls.UI

Imports ADOR
Imports PLLIB
Imports WeldaTo.frmIxsaNixAdmin.enumSideTabs

Imports ADODB
Imports Newtonsoft.Json
Imports System.Windows
Imports WeldaTo.modGlobalisation
Imports WeldaTo.modGUILookups

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form
	
#Region "RichTextBox Helper"
	''' <summary>
	''' Sets the control's text in three attempts, each run only if the one before it threw. The
	''' plain-text attempt streams UTF-8 bytes and the last one streams UTF-16 bytes. If the last
	''' attempt also fails, its exception reaches the caller.
	''' </summary>
	Private Sub SafeSetRichTextBoxText(oCtrl As RichTextBox, content As String)
		Try
			' Try RTF first (works in most cases)
			oCtrl.Rtf = content
		Catch ex As Exception
			' Fall back to PlainText if RTF fails
			Try
				oCtrl.LoadFile(New IO.MemoryStream(Encoding.UTF8.GetBytes(content)), RichTextBoxStreamType.PlainText)
			Catch ex2 As Exception
				' Last resort - load as UnicodePlainText
				oCtrl.LoadFile(New IO.MemoryStream(Encoding.Unicode.GetBytes(content)), RichTextBoxStreamType.UnicodePlainText)
			End Try
		End Try
	End Sub
#End Region
	
	''' <summary>
	''' Raises a runtime error with source "ShowEdits" and a localized message that names the
	''' missing field, so callers' On Error handlers receive it like any other error.
	''' </summary>
	Private Sub HandleMissingMetabaseFieldError(ErrNum As Integer, Field As String)
		Err.Raise(ErrNum, "ShowEdits", GLL("METABASE_FIELD_MISSING", Field))
	End Sub
	
    ''' <summary>
    ''' Maps the group's enum ID to a fixed tab name, so each group kind gets its own named page. An
    ''' ID matching none of the listed values leaves the name as "". Any other object type gets a
    ''' single "PROPERTY" page. The new page is returned as well as added.
    ''' </summary>
    Private Function ShowTab(ByRef O As IBrowsable) As Object
        Dim sTabName As String = ""
            If TypeOf O Is CXLentRptEntityGrp Then
                If O.ID = CXLentRptEntityGrp.enumType.DISPLAY Then sTabName = "DISPLAY"
                If O.ID = CXLentRptEntityGrp.enumType.FILTER Then sTabName = "FILTER"
                If O.ID = CXLentRptEntityGrp.enumType.SORT Then sTabName = "SORT"
                If O.ID = CXLentRptEntityGrp.enumType.PARAMETER Then sTabName = "PARAMETER"
                If O.ID = CXLentRptEntityGrp.enumType.AGG_FILTER Then sTabName = "AGGFILTER"
                If O.ID = CXLentRptEntityGrp.enumType.AGG_PARAMETER Then sTabName = "AGGPARAMETER"
                If O.ID = CXLentRptEntityGrp.enumType.UNION_LINK Then sTabName = "UNIONLINK"
                If O.ID = CXLentRptEntityGrp.enumType.ROW_DIMENSION Then sTabName = "ROWDIMENSION"
                If O.ID = CXLentRptEntityGrp.enumType.COL_DIMENSION Then sTabName = "COLDIMENSION"
                If O.ID = CXLentRptEntityGrp.enumType.MEASURE Then sTabName = "MEASURE"
                If O.ID = CXLentRptEntityGrp.enumType.CUBE_DEF_DIMENSION Then sTabName = "CUBEDEFDIMENSION"
                If O.ID = CXLentRptEntityGrp.enumType.CUBE_DEF_MEASURE Then sTabName = "CUBEDEFMEASURE"
                If O.ID = CXLentRptEntityGrp.enumType.PAGE_DIMENSION Then sTabName = "PAGEDIMENSION"
                ' The removal runs before CreatePageViewPage, so the new page takes the place of
                ' any page already shown under that name.
                RemovePageViewPageIfFound(tabEdit, sTabName)
                ShowTab = CreatePageViewPage(sTabName, TranslateCaption(O.Name, "TABDESC"))
                tabEdit.Pages.Add(ShowTab)
            Else
                sTabName = "PROPERTY"
                RemovePageViewPageIfFound(tabEdit, sTabName)
                ShowTab = CreatePageViewPage(sTabName, TranslateCaption("Properties", "TABDESC"))
                tabEdit.Pages.Add(ShowTab)
            End If
        fraEdit.Visible = False

        ' The tab control is raised only when a cover panel exists but is not parented. Otherwise
        ' the stacking order is left alone.
        If gCoverPanel IsNot Nothing AndAlso gCoverPanel.Parent Is Nothing Then tabEdit.BringToFront()

        
        ' Pumps pending messages so the new page is drawn before the tag and state image are set.
        System.Windows.Forms.Application.DoEvents()
        ' Same object-plus-ID pair as list item tags, so later code can SSeek the object back to
        ' this row.
        ShowTab.Tag = New Object() {O, O.ID}
        If imgAll.Images.ContainsKey(O.TypeKey) Then imgState.Image = imgAll.Images(O.TypeKey)
        imgState.Visible = True
        lblMore.BringToFront()
    End Function

    ''' <summary>
    ''' Rebuilds every page from scratch. Editable objects get a Properties page with the edit frame
    ''' filled by ShowEdits and aligned to the content area. Reports also get one page per child
    ''' row.
    ''' </summary>
    Private Sub ShowTabs(ByRef O As IBrowsable)
        Dim oTab As Object
        
        Dim rsT As IBrowsable
		
		tabEdit.Pages.Clear()
		UnShowEdits()
		
		If TypeOf O Is IEditable Then
			oTab = CreatePageViewPage("Properties", GLL("OBJ_PROPERTIES", Nothing))
			tabEdit.Pages.Add(oTab)
			oTab.Tag = New Object() {O, O.ID}
			
			ShowEdits(O)
            fraEdit.Top = GetContentAreaTop(tabEdit)
		End If

        If TypeOf O Is CXLentReport Then
            If O.Children IsNot Nothing Then
                ' rsT is a single cursor-like object shared by all child pages. Each page stores
                ' the ID at that point of the loop, so a consumer must SSeek to that ID rather
                ' than rely on the object's current position.
                rsT = O.Children
				
				' Refresh rewinds the children before walking them until EOF, so earlier reads do
				' not leave the loop starting mid-way.
				rsT.Refresh()
				Do While Not rsT.EOF
					oTab = CreatePageViewPage(rsT.Name, rsT.Name)
					tabEdit.Pages.Add(oTab)
					oTab.Tag = New Object() {rsT, rsT.ID}
					rsT.MoveNext()
				Loop 
            End If
		End If

	End Sub
	
	''' <summary>
	''' Unloads the dynamically loaded copies of each edit control array. The loops start at 1
	''' because element 0 is the design-time element, which cannot be unloaded and serves as the
	''' template for new copies.
	''' </summary>
	Sub UnShowEdits()
        Dim i As Integer
        
        For i = 1 To txtField.Count - 1
            txtField.Unload(i)
        Next 
        For i = 1 To txtFieldMulti.Count - 1
            txtFieldMulti.Unload(i)
        Next 
        For i = 1 To rtfField.Count - 1
            rtfField.Unload(i)
        Next 
        For i = 1 To lblField.Count - 1
            lblField.Unload(i)
        Next
        For i = 1 To chkField.Count - 1
            chkField.Unload(i)
        Next 
        For i = 1 To cmdField.Count - 1
            cmdField.Unload(i)
        Next 
    End Sub

    ''' <summary>
    ''' When the form runs outside MDI mode and it is the parent's last child, the MDI main window
    ''' is closed too, so no empty shell stays open.
    ''' </summary>
    Private Sub Form_Terminate()
        ' Perform cleanup if required.

		On Error GoTo 0
		If mblnNonMDI Then
			If IsFormLoaded("mdiMain") Then
				If Me.MdiParent.MdiChildren.Count = 1 Then
					mdiMain.Close()
				End If
			End If
		End If
	End Sub

    ''' <summary>
    ''' On Error Resume Next lets every later step run even if an earlier one throws. The split
    ''' percentage is saved before the references are released.
    ''' </summary>
    Private Sub frmIxsaNixAdmin_FormClosed(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next

        If ParentFormCaller IsNot Nothing Then If ParentFormCaller.ResetPreCloseFlagsOnClose Then ParentFormCaller.ResetPreCloseFlags()
        

        SetScreenSetting("LastScreenSplit", LeftPanePercent)

        moIxsaNixRootNode = Nothing
        mvntRootNode = Nothing
        mclnCurrentEdit = Nothing
        mclnMenus = Nothing
        mctrlActiveListView = Nothing
        moLastSelectedO = Nothing
        mitmLastSelected = Nothing
        mctrlWithFocus = Nothing
        marrScrollPosSteps = Nothing
        moCopyInstructs = Nothing
        HookedPropertyObject = Nothing
        mitmDragging = Nothing
        ParentFormCaller = Nothing
        ParentFormUpdateControl = Nothing


    End Sub

    Private Sub frameLock_MouseMove(eventSender As System.Object, eventArgs As MouseEventArgs) Handles frameLock.MouseMove
        ' MouseButtons.Left is &H100000 and Right is &H200000, so the integer division yields 1 or
        ' 2. Shift divides by &H10000, giving Shift=1, Control=2 and Alt=4.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ' With lblMore_MouseMove this makes the hover effect: the label is underlined while the
        ' pointer is over it and loses the underline once the pointer moves onto the surrounding
        ' frame.
        lblMore.Font = VB6.FontChangeUnderline(lblMore.Font, False)
    End Sub

    ''' <summary>
    ''' Expands the lock panel to show the full report info and restacks the controls below it. An
    ''' empty ReportInfo keeps the box's current RTF.
    ''' </summary>
    Private Sub lblMore_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles lblMore.Click
        Dim oRTF As RichTextBox


        oRTF = rtfReportInfo
        oRTF.Rtf = IIf(ReportInfo <> "", ReportInfo, oRTF.Rtf)

        oRTF.Width = CInt(frameLock.Width - VB6.TwipsToPixelsX(50))
        ' The height is set in twips from the index of the last line. For a last line index of 10,
        ' (10-4)*20*15+1350 = 3150 twips, about 210 pixels at 96 DPI.
        oRTF.Height = CInt(VB6.TwipsToPixelsY((rtfReportInfo.GetLineFromCharIndex(Len(rtfReportInfo.Text)) - 4) * 20 * 15 + 1350))
        oRTF.Left = CInt(VB6.TwipsToPixelsX(150))
        oRTF.Top = CInt(VB6.TwipsToPixelsY(400))
        oRTF = Nothing

        With lblMore
            .Visible = False
        End With

        With Line1
            Dim intX1 As Integer = CInt(VB6.TwipsToPixelsX(150))
            ' Y1 and Y2 are equal, so the size below is one pixel high and Line1 draws as a
            ' horizontal rule half a label-height under the info box.
            Dim intY1 As Integer = CInt(VB6.TwipsToPixelsY(400) + rtfReportInfo.Height + lblMore.Height / 2)
            Dim intX2 As Integer = CInt(frameLock.Width - VB6.TwipsToPixelsX(200))
            Dim intY2 As Integer = CInt(VB6.TwipsToPixelsY(400) + rtfReportInfo.Height + lblMore.Height / 2)
            .Size = New System.Drawing.Size(intX2 - intX1 + 1, intY2 - intY1 + 1)
            .Location = New System.Drawing.Point(intX1, intY1)
        End With

        ' The image is placed relative to the new info-box height, and lblState is then centred on
        ' it vertically. Both must follow the resize above.
        imgState.Top = CInt(rtfReportInfo.Height + VB6.TwipsToPixelsY(800))
        imgState.Left = CInt(VB6.TwipsToPixelsX(150))

        lblState.Top = CInt(imgState.Top + imgState.Height / 2 - lblState.Height / 2)
        lblState.Left = CInt(imgState.Left + imgState.Width + VB6.TwipsToPixelsX(200))

        With rtfLockedInstructions
            .Width = CInt(frameLock.Width - VB6.TwipsToPixelsX(50))
            ' Fills the remaining frame height below the info box. Its top is 1150 twips below the
            ' box, clearing the rule, image and state label.
            .Height = CInt(frameLock.Height - rtfReportInfo.Height - VB6.TwipsToPixelsY(350))
            .Left = CInt(VB6.TwipsToPixelsX(150))
            .Top = CInt(VB6.TwipsToPixelsY(400) + rtfReportInfo.Height + VB6.TwipsToPixelsY(1150))
        End With
    End Sub


    Private Sub lblMore_MouseMove(eventSender As System.Object, eventArgs As MouseEventArgs) Handles lblMore.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        lblMore.Font = VB6.FontChangeUnderline(lblMore.Font, True)
    End Sub

    Private Sub lblServer_Click(eventSender As Object, eventArgs As EventArgs) Handles lblServer.Click

        On Error Resume Next
        ' The path is quoted so Explorer accepts spaces in it. Any failure to launch is ignored.
        Shell("explorer """ & GSesh("ServerPath") & """", AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Records which display list has focus, then replays the click for its focused item so the
    ''' context menu and tab buttons match that list.
    ''' </summary>
    Private Sub lstDisplay_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles lstDisplay.Enter
        Dim Index As Short = lstDisplay.GetIndex(eventSender)

        mctrlWithFocus = lstDisplay.Item(Index)

        lstDisplay_ItemClick(Index, lstDisplay.Item(Index).FocusedItem)
    End Sub

    Private Sub lstDisplay_ItemSelectionChanged(eventSender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lstDisplay.ItemSelectionChanged

        ' Only selection fires the click logic. Deselection events are ignored, so the previous
        ' menu state stays until another item is chosen.
        If e.IsSelected Then
            Dim Index As Short = lstDisplay.GetIndex(eventSender)
            lstDisplay_ItemClick(Index, e.Item)
        End If

    End Sub
    ''' <summary>
    ''' Ghosts the chosen item and un-ghosts the previous one in du, builds the context menu for its
    ''' object, and enables the tab's buttons. Index 0 is passed to ShowContextMenu as a flag for
    ''' the first display list.
    ''' </summary>
    Private Sub lstDisplay_ItemClick(ByRef Index As Short, ByVal Item As ListViewItem)
        Dim O As IBrowsable
        Dim Unused As Object

        On Error GoTo EvtErr

        If Item IsNot Nothing Then

            status(GLL("STAT_SEEK_OBJ", Nothing), False, False, True)
            O = GetBrowseableObjectFromTag(Item.Tag, True)
            If du IsNot Nothing Then
                ' du can belong to another display list or may have been removed, so it is
                ' un-ghosted only if this list still holds it.
                If lstDisplay(Index).Items.Contains(du) Then
                    UpgradeHelpers.System_Windows_Forms_ListView.SetGhosted(du, False)
                End If
            End If
            UpgradeHelpers.System_Windows_Forms_ListView.SetGhosted(Item, True)
            du = Item

            status(GLL("STAT_BUILD_MENU", Nothing), False, False, True)
            Unused = Nothing
            ShowContextMenu(O, Unused, Index = 0)
            ToggleTabCommandButtons(Index, True)
        Else
            ShowContextMenu(Nothing, Unused, False)
            ToggleTabCommandButtons(Index, False)
        End If

        status("", False, False, True)
        Exit Sub
EvtErr:
        ' A handler result of 4 retries the failing statement. Any other result ends the handler
        ' without clearing the status text.
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
            Case 4
                Resume
        End Select

    End Sub

    Private Sub lstDisplay_KeyUp(eventSender As System.Object, eventArgs As KeyEventArgs) Handles lstDisplay.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short

        Index = lstDisplay.GetIndex(eventSender)
        On Error GoTo EvtErr

        ' Key code 46 is the Delete key. It runs the remove command of the same index, but only
        ' when an item is focused.
        If KeyCode = 46 Then
            If lstDisplay.Item(Index).FocusedItem IsNot Nothing Then
                cmdRemove_Click(cmdRemove.Item(Index), New System.EventArgs())
            End If
        End If

        Exit Sub
EvtErr:
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
            Case 4
                Resume
        End Select
    End Sub

    Private Sub lstDisplay_Leave(eventSender As System.Object, eventArgs As System.EventArgs) Handles lstDisplay.Leave
        Dim Index As Short = lstDisplay.GetIndex(eventSender)

        ' An empty Browsable resets the context menu, and focus tracking returns to the explorer
        ' list.
        ShowContextMenu(New Browsable, Nothing, False)

        mctrlWithFocus = lstExplore
    End Sub

    Private Sub lstDisplay_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstDisplay.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Integer = eventArgs.X
        Dim Y As Integer = eventArgs.Y
        Dim Index As Short = lstDisplay.GetIndex(eventSender)

        ' A left press records the item and arms a 100 ms timer; a press on empty space starts
        ' nothing. Any other button stores the point in mX and mY_Renamed.
        If Button = 1 Then
            mitmDragging = lstDisplay(Index).GetItemAt(X, Y)
            If mitmDragging IsNot Nothing Then
                ' The timer is created once and the Tick handler attached once. Later presses only
                ' reuse it with a new list index in Tag.
                If tmrDisplayDrag Is Nothing Then
                    tmrDisplayDrag = New System.Windows.Forms.Timer()
                    tmrDisplayDrag.Interval = 100
                    AddHandler tmrDisplayDrag.Tick, AddressOf tmrDisplayDrag_Tick
                End If

                tmrDisplayDrag.Tag = Index
                tmrDisplayDrag.Start()
            End If
        Else
            mX = X : mY_Renamed = Y
        End If
    End Sub

    Private Sub tmrDisplayDrag_Tick(sender As Object, e As EventArgs)

        ' Stopping first makes each press a one-shot check. If the left button is still held after
        ' 100 ms, it is treated as a drag: the item turns bold and the cursor changes.
        tmrDisplayDrag.Stop()
        If System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
            Dim Index As Short = tmrDisplayDrag.Tag
            With mitmDragging
                .Font = New System.Drawing.Font(mitmDragging.Font, System.Drawing.FontStyle.Bold)
            End With
            With lstDisplay(Index)
                .Cursor = Cursors.NoMoveVert
            End With
        End If

    End Sub

    Private Sub lstDisplay_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstDisplay.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim Index As Short = lstDisplay.GetIndex(eventSender)

        ' During a drag, dv tracks the item under the pointer. The previous target is set back to
        ' regular before the new one is bolded, so only one target is highlighted.
        If (mitmDragging IsNot Nothing) Then
            If (dv IsNot Nothing) Then
                dv.Font = New System.Drawing.Font(dv.Font, System.Drawing.FontStyle.Regular)
            End If

            dv = lstDisplay(Index).GetItemAt(eventArgs.X, eventArgs.Y)

            If (dv IsNot Nothing) Then
                dv.Font = New System.Drawing.Font(dv.Font, System.Drawing.FontStyle.Bold)
            End If
        End If
    End Sub

    Private Sub lstDisplay_MouseUp(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstDisplay.MouseUp
        Dim Button As System.Windows.Forms.MouseButtons = eventArgs.Button
        Dim X As Integer = eventArgs.X
        Dim Y As Integer = eventArgs.Y
        Dim Index As Short = lstDisplay.GetIndex(eventSender)
        Dim Itm As ListViewItem
        Dim O As IBrowsable
        Dim lngMovement, lngStart As Integer
        Dim Unused As Object

        Dim i As Integer

        On Error GoTo EvtErr

        mctrlActiveListView = lstDisplay.Item(Index)
        Itm = lstDisplay(Index).GetItemAt(X, Y)

        ' A right click seeks the item's object to its stored ID and pops up the edit menu. A left
        ' release ends any drag and reorders.
        If Button = System.Windows.Forms.MouseButtons.Right Then
            If Itm IsNot Nothing Then

                status(GLL("STAT_BUILD_MENU", Nothing), False, False, False)
                O = Itm.Tag(0)
                O.SSeek(Itm.Tag(1))
                Unused = lstDisplay
                ShowContextMenu(O, Unused, Index = 0)
                lstDisplay = Unused

                status("", False, False, False)

                PopupMenu(mnuEdit, eventArgs.Location)
            End If
        Else
            lstDisplay(Index).Cursor = System.Windows.Forms.Cursors.Default
            If mitmDragging IsNot Nothing Then
                mitmDragging.Font = New System.Drawing.Font(mitmDragging.Font, System.Drawing.FontStyle.Regular)
                Itm = lstDisplay(Index).GetItemAt(X, Y)
                If Itm IsNot Nothing Then
                    ' Movement is the index difference, for example dragging from 2 to 5 gives 3.
                    ' When it is nonzero it is recomputed from the first selected item, so with
                    ' items 1 and 2 selected and 2 dropped on 5, the movement becomes 4.
                    lngMovement = Itm.Index - mitmDragging.Index
                    If lngMovement <> 0 Then
                        ' They may have moved more than 1 item, make sure we get the right one to move here.
                        For i = 0 To lstDisplay(Index).Items.Count - 1
                            If lstDisplay(Index).Items.Item(i).Selected Then
                                lngStart = lstDisplay(Index).Items.Item(i).Index
                                Exit For
                            End If
                        Next
                        lngMovement = Itm.Index - lngStart
                    End If

                    status(GLL("STAT_REORDER", Nothing), False, False, False)


                    ' The extra parentheses pass the list by value, so ReorderObject cannot
                    ' replace the control array element.
                    ReorderObject((lstDisplay.Item(Index)), lngMovement)

                    Itm.Font = New System.Drawing.Font(Itm.Font, System.Drawing.FontStyle.Regular)

                    mitmDragging = Nothing

                    status("", False, False, False)

                End If
                mitmDragging = Nothing
            End If
        End If

        Exit Sub
EvtErr:
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
            Case 4
                Resume
        End Select

        ' Reached only when the handler does not resume, clearing any status text left from the
        ' failed step.
        status("", False, False, False)

    End Sub

    ''' <summary>
    ''' Toggles the double-clicked explorer item between exploded and collapsed. The permission
    ''' checked depends on the object's type. Element 2 of the item's tag array records whether its
    ''' children are currently shown.
    ''' </summary>
    Sub lstExplore_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles lstExplore.DoubleClick
        Dim Itm As ListViewItem
        Dim V As Object
        Dim O, cO As IBrowsable
        Dim blnRemExTest As Boolean

        If Tracing Then TraceEvent("In DblClick Event")

        On Error GoTo EvtErr
        If (lstExplore.FocusedItem Is Nothing And Not mblnInObjectSeekMode And Not mblnAutoRefreshing) Then Exit Sub

        Itm = lstExplore.FocusedItem
        V = Itm.Tag

        status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
        O = GetBrowseableObjectFromTag(V, True)
        If Tracing Then TraceEvent("DblClick: " & O.ID & " : " & O.Name)
        cO = O.Children

        If TypeOf O Is CXLentReport Then
            ' Outside WeldaTo the permission check runs before the locked and express-version
            ' exits; under WeldaTo it runs after them at the later check, so those exits happen
            ' without a check.
            If Not IsWeldaTo() Then CastIPermissionCheck(O).AssertPermissionCheck(New Object() {eSecuredActions.ReportOpen, eSecuredActions.ReportClose}, -1)

            ' Locked reports and the express version leave without toggling, and both clear the
            ' status first.
            If CType(O.RawData, ADOR._Recordset).Fields("Locked").Value Then
                status("", False, False, False)
                Exit Sub
            End If
            If gblnExpressVer Then
                status("", False, False, False)
                Exit Sub
            End If

            If IsWeldaTo() Then CastIPermissionCheck(O).AssertPermissionCheck(New Object() {eSecuredActions.ReportOpen, eSecuredActions.ReportClose}, -1)
            ' Excel-link reports are run instead of expanded.
            If CastXReport(O).IsExcelLinkReport Then
                mnuRun_Click(mnuRun, New System.EventArgs())
                Exit Sub
            End If


        ElseIf TypeOf O Is CXLentGroup Then
            CastIPermissionCheck(O).AssertPermissionCheck(New Object() {eSecuredActions.ReportGroupOpen, eSecuredActions.ReportGroupClose}, -1)
        ElseIf TypeOf O Is CXLentConTyp Then
            CastIPermissionCheck(O).AssertPermissionCheck(New Object() {eSecuredActions.ConnectionTypeOpen, eSecuredActions.ConnectionTypeClose}, -1)
        ElseIf TypeOf O Is CXLentCon Then
            CastIPermissionCheck(O).AssertPermissionCheck(New Object() {eSecuredActions.ConnectionOpen, eSecuredActions.ConnectionClose}, -1)
        ElseIf TypeOf O Is CXLentContainer Then
            CastIPermissionCheck(O).AssertPermissionCheck(New Object() {eSecuredActions.FolderOpen, eSecuredActions.FolderClose}, -1)
        ElseIf TypeOf O Is CXLentRoot Then
            ' The root's system-options check applies only in administrator mode. Other modes
            ' toggle the root without a check.
            If mode = enumModes.eAdministrator Then CastIPermissionCheck(O).AssertPermissionCheck(New Object() {eSecuredActions.SystemOptionsOpen, eSecuredActions.SystemOptionsClose}, -1)
        End If

        ' LockMe is paired with UnLockMe on both the normal path and the error path, so a failure
        ' does not leave the form locked.
        LockMe()

        If V(2) Then
            ' Children are exploded - we are to drill up
            status(GLL("STAT_DRILL_UP", Nothing), False, False, False)
            blnRemExTest = DeExplode(Itm)

            V(2) = False
            ' Groups are re-iconed after each toggle, so their icon can follow the new expanded
            ' state.
            If TypeOf O Is CXLentGroup Then AssignIcon(Itm, O, (lstExplore.SmallImageList))
        Else

            status(GLL("STAT_EXPLODING", Nothing), False, False, False)
            Explode(cO, Itm, blnRemExTest)
            V(2) = True
            If TypeOf O Is CXLentGroup Then AssignIcon(Itm, O, (lstExplore.SmallImageList))
        End If

        status("", False, False, False)
        ' The updated array is written back to the item's tag, so the next double-click sees the
        ' new state.
        Itm.Tag = V

        If Tracing Then TraceEvent("Out DblClick Event")
        UnLockMe()


        Exit Sub
EvtErr:
        ' The form is unlocked before the error handler runs, so any dialog it shows is not
        ' blocked.
        UnLockMe()
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
            Case 4
                Resume
        End Select

        status("", False, False, False)


    End Sub
End Class
