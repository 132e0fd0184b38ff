' Explorer list view events and edit-menu actions for the admin form. Clicking, checking or
' pressing keys on an item in lstExplore resolves its browsable object, which then drives the
' zone, the context menu, the properties pane and auto-refresh. Shared fields carry state between
' handlers. Examples are the last mouse or focused-item position, the item that is highlighted,
' and a flag that stops the focus handler from rebuilding the menu while an item click is still
' running. Popup menus are built on demand as copies of the available Edit and tools menu items,
' and each copy forwards its click to the item it was copied from.
Option Strict Off
Option Explicit On

Imports PLLIB

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by MouseDown with the pointer position, or by Enter and Ctrl+F5 with the focused
    ''' item's Position, for handlers such as lstExplore_DoubleClick to read.
    ''' </summary>
    Public mX As Integer
    Public mY_Renamed As Integer

#Region "Generic Tree Handlers"

#Region "Listview handlers"

    Private mctrlActiveListView As System.Windows.Forms.ListView
    Private mbnKeyDownWasFirst As Boolean
    ''' <summary>
    ''' Set only while lstExplore_ItemCheck is forwarding to lstExplore_ItemClick, and holds the
    ''' check state the item is about to take; it is Nothing at all other times.
    ''' </summary>
    Private mnCheckNewValue As System.Nullable(Of Boolean)
    ''' <summary>
    ''' Holds the most recently shown explorer popup so that the next popup can dispose it first,
    ''' which keeps at most one popup alive.
    ''' </summary>
    Private mctlExplorerPopup As System.Windows.Forms.ContextMenuStrip

    ''' <summary>
    ''' The item that lstExplore_ItemClick last marked as ghosted, so the next click can unmark it.
    ''' </summary>
    Private mitmLastSelected As System.Windows.Forms.ListViewItem


#Region "lstExplore"
    ''' <summary>
    ''' True while lstExplore_ItemClick is running, so that lstExplore_Enter does not replace the
    ''' menu that the click is building.
    ''' </summary>
    Private mblnInItemClickEvent As Boolean

    Private Sub lstExplore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstExplore.Enter
        If Tracing Then TraceEvent("In lstExplore_GotFocus Event")
        On Error GoTo ErrorHandler
        ' Focus that arrives during an item click is ignored here, because lstExplore_ItemClick
        ' calls ShowContextMenu itself with the object it resolved.
        If mblnInItemClickEvent = False Then

            mctrlWithFocus = lstExplore

            status(GLL("STAT_SEEK_OBJ"))
            Dim oO As IBrowsable
            ' The object is taken from the focused item, then from the first selected item, and
            ' otherwise from an empty Browsable, so that a menu is still built for an empty list.
            If Not lstExplore.FocusedItem Is Nothing Then
                Dim uFoc As ListViewItem
                uFoc = lstExplore.FocusedItem
                oO = GetBrowseableObjectFromTag(uFoc.Tag, False)
            ElseIf lstExplore.SelectedItems.Count > 0 Then
                oO = GetBrowseableObjectFromTag(lstExplore.SelectedItems(0).Tag, False)
            Else
                oO = New Browsable
            End If
            status(GLL("STAT_BUILD_MENU"))
            Dim vArr As Object = Nothing
            ShowContextMenu(oO, vArr, False)
            status("")
        End If

        If Tracing Then TraceEvent("Out lstExplore_GotFocus Event")
        Exit Sub
ErrorHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) = MsgBoxResult.Retry Then Resume
        status("")
    End Sub

    Private Sub lstExplore_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles lstExplore.ItemCheck

        Dim item As System.Windows.Forms.ListViewItem
        ' Selecting the item first makes the forwarded click work on the item whose box was
        ' toggled, not on an older selection.
        item = lstExplore.Items(eventArgs.Index)

        item.Selected = True
        mnCheckNewValue = (eventArgs.NewValue = System.Windows.Forms.CheckState.Checked)
        lstExplore_ItemClick(item)
        mnCheckNewValue = Nothing

    End Sub

    Private Sub lstExplore_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)

        ' SelectedItems(0) stands in for a missing Item further down, so the focused item is
        ' selected when nothing else is. With neither, the routine exits before the flag is set.
        If lstExplore.SelectedItems.Count = 0 Then
            If lstExplore.FocusedItem Is Nothing Then
                Exit Sub
            Else
                lstExplore.FocusedItem.Selected = True
            End If
        End If

        mblnInItemClickEvent = True

        If Tracing Then TraceEvent("In lstExplore_ItemClick Event")

        On Error GoTo ErrorHandler

        UnHookPropertyAddIn(Me)

        ' The old item is cleared only if its Name still exists in the list, because a refresh may
        ' have removed it since it was highlighted.
        If Not mitmLastSelected Is Nothing Then
            If lstExplore.Items.ContainsKey(mitmLastSelected.Name) Then
                With mitmLastSelected
                    'porting  - Patch Listview Ghosted Property missing in ListView class
                    'http://www.vbforums.com/showthread.php?228200-Ghosted-ListView-item
                    UpgradeHelpers.System_Windows_Forms_ListView.SetGhosted(mitmLastSelected, False)
                    If Not IsBICore() And Not IsEvdaviaSTD() Then
                        .ForeColor = Color.Black
                    End If
                End With
            End If
        End If

        status(GLL("STAT_SEEK_OBJ"))
        Dim itm As ListViewItem
        itm = Item
        If itm Is Nothing Then itm = lstExplore.SelectedItems(0)
        mitmLastSelected = itm
        Dim v As Object
        v = itm.Tag
        Dim oO As IBrowsable
        oO = GetBrowseableObjectFromTag(v, True)
        ' moLastSelectedO is updated alongside mitmLastSelected, so both always refer to the same
        ' click.
        moLastSelectedO = oO

        If Tracing Then TraceEvent("Click: " & CStr(oO.ID) & " : " & oO.Name)

        'porting  - Patch Listview Ghosted Property missing in ListView class
        'http://www.vbforums.com/showthread.php?228200-Ghosted-ListView-item
        UpgradeHelpers.System_Windows_Forms_ListView.SetGhosted(itm, True)
        If Not IsBICore() And Not IsEvdaviaSTD() Then
            itm.ForeColor = Color.Blue
        End If

        status(GLL("STAT_ZONE_IN"))
        ZoneIn(moIxsaNixRootNode, itm.Name)

        status(GLL("STAT_BUILD_MENU_PROP"))
        ' LockMe and UnLockMe wrap the menu rebuild, and the error handler also calls UnLockMe so
        ' that the form is not left locked after a failure.
        LockMe()
        ShowContextMenu(oO, Nothing, False)

        UnLockMe()

        ShowProperties(oO)
        ' The resize handler is called directly so that the layout is recalculated after
        ' ShowProperties has filled the properties pane.
        frmIxsaNixAdmin_Resize(Me, New System.EventArgs())

        If TypeOf oO Is ISelectable Then
            With PLLIBICast_definst.CastXSelectable(oO)
                ' When reached from lstExplore_ItemCheck, Checked still holds the state from
                ' before the click, because ItemCheck fires before the new value is stored, so the
                ' new value passed from that event is used instead.
                If mnCheckNewValue.HasValue Then
                    .Selected = mnCheckNewValue.Value
                Else
                    .Selected = itm.Checked
                End If
            End With
        End If

        If TypeOf oO Is ISignalUI Then
            With PLLIBICast_definst.CastXSignalUI(oO)
                .UI = Me
            End With
        End If

        If TypeOf oO Is IMessageBoard Then
            With PLLIBICast_definst.CastXMessageBoard(oO)
                .MessageBoard = Me
            End With
        End If

        ' The # in Like matches exactly one digit, so "PLMonitorGroup3" enables auto-refresh but
        ' "PLMonitorGroup12" does not. A stored autorefresh of 30 gives an interval of 30000,
        ' while 0 or a null value turns auto-refresh off.
        If oO.TypeKEY Like "PLMonitorGroup#" Then
            AutoRefresh = False

            If MapNull(oO.RawData.Fields("autorefresh").Value, 0) <> 0 Then
                AutoRefreshInterval = MapNull(oO.RawData.Fields("autorefresh").Value, 0) * 1000
                AutoRefresh = True
            Else
                AutoRefresh = False
            End If

        Else
            AutoRefresh = False
        End If

        status("")

        scrProps.Value = 0
        If Tracing Then TraceEvent("Out lstExplore_ItemClick Event")

        mblnInItemClickEvent = False

        Me.Select()

        Exit Sub

ErrorHandler:
        ' The error number, description and source are copied at once, before UnLockMe and the
        ' other calls run, so that those calls cannot change the values before they are checked
        ' and reported.
        Dim o As ErrObject = Err
        Dim lErrNo As Integer = Err.Number
        Dim sErrDesc As String = Err.Description


        Dim sSource As String = o.Source
        o = Nothing

        UnLockMe()

        ' If the object behind the item has gone, whether by the ITEM_IS_GONE error or by error
        ' 3021, the row is removed and the view is refreshed, and no error message is shown.
        If lErrNo = GLOB.AXLentAdmin.Errors("ITEM_IS_GONE").Number Then
            lstExplore.Items.RemoveAt(itm.Index)
            mnuRefresh_Click(mnuRefresh, New System.EventArgs())
            GoTo ExitHandler
        ElseIf lErrNo = 3021 Then
            'Item not found error
            lstExplore.Items.RemoveAt(itm.Index)
            mnuRefresh_Click(mnuRefresh, New System.EventArgs())
            GoTo ExitHandler
        End If

        Dim strHelpPath As String = "", strHelpCtx As String = ""

        Select Case AppEventErrorHandler(lErrNo, sSource, sErrDesc, strHelpPath, strHelpCtx)
            Case MsgBoxResult.Retry
                ' Resume runs the failing statement again, and a Retry can repeat any number of
                ' times.
                Resume
        End Select

ExitHandler:
        status("")

        mblnInItemClickEvent = False

    End Sub

    Private Sub lstExplore_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstExplore.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Integer division by &H10000 moves the modifier bits down: Shift gives 1, Ctrl gives 2
        ' and Alt gives 4. Holding Shift while pressing F5, for example, gives &H10074 \ &H10000 =
        ' 1.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        On Error Resume Next
        mbnKeyDownWasFirst = True

        ' Pressing Shift by itself reports ShiftKey together with the Shift modifier, so Shift is
        ' 1 and the list switches to showing sources. lstExplore_KeyUp switches it back to names
        ' when Shift is released.
        If Shift = 1 Then
            ToggleNameAndSource("SRC")
        End If

    End Sub


    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Enter is caught here because the list view would otherwise process it before the KeyDown
        ' and KeyUp handlers see it. Returning True marks the key as handled, and the focused
        ' item's position stands in for the mouse position that a double-click would have
        ' supplied.
        If Not Me.lstExplore.FocusedItem Is Nothing And System.Object.ReferenceEquals(Me.ActiveControl, Me.lstExplore) Then

            If keyData = Keys.Enter Then

                Me.mX = Me.lstExplore.FocusedItem.Position.X
                Me.mY_Renamed = Me.lstExplore.FocusedItem.Position.Y
                lstExplore_DoubleClick(Me.lstExplore, New System.EventArgs)

                Return True

            End If

        End If

        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function


    Private Sub lstExplore_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstExplore.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If Tracing Then TraceEvent("In lstExplore_KeyUp Event")

        On Error GoTo ErrorHandler

        ' A focused item and focus on lstExplore are both required, so Delete typed while another
        ' control has focus never deletes explorer objects.
        If Not lstExplore.FocusedItem Is Nothing And Me.ActiveControl Is lstExplore Then
            If KeyCode = System.Windows.Forms.Keys.Delete Then
                ' The Delete key runs the menu action only when that menu item is enabled and
                ' visible, so the keyboard respects the same availability as the menu.
                If Me.mnuDelete.Enabled = True And Me.mnuDelete.Visible = True Then
                    mnuDelete_Click(Me.mnuDelete, New System.EventArgs())
                End If
            End If

            If KeyCode = System.Windows.Forms.Keys.F5 And Shift = 2 Then
                Me.mX = Me.lstExplore.FocusedItem.Position.X
                Me.mY_Renamed = Me.lstExplore.FocusedItem.Position.Y
            End If
        End If

        ' When Shift itself is released, no modifier is left in KeyData, so Shift is 0 and the
        ' list goes back to showing names.
        If Shift = 0 And KeyCode = System.Windows.Forms.Keys.ShiftKey Then
            ToggleNameAndSource("NAME")
        End If

        mbnKeyDownWasFirst = False

        If Tracing Then TraceEvent("Out lstExplore_KeyUp Event")

        Exit Sub

ErrorHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) = MsgBoxResult.Retry Then Resume
    End Sub

    Private Sub lstExplore_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstExplore.Leave
        If Tracing Then TraceEvent("In lstExplore_LostFocus Event")
        Dim o As IBrowsable
        o = New Browsable
        Dim vArr As Object = Nothing
        Me.ShowContextMenu(o, vArr, False)

        If Tracing Then TraceEvent("Out lstExplore_LostFocus Event")

    End Sub

    Private Sub lstExplore_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstExplore.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        If Tracing Then TraceEvent("In lstExplore_MouseDown Event")

        On Error GoTo ErrorHandler

        ' Recorded on every press so that MouseUp can tell a right release that follows a left
        ' press apart from a true right click.
        _mouseDownLeftClick = eventArgs.Button = System.Windows.Forms.MouseButtons.Left

        mX = X
        mY_Renamed = Y

        If Tracing Then TraceEvent("Out lstExplore_MouseDown Event")

        Exit Sub
ErrorHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) = MsgBoxResult.Retry Then Resume
    End Sub

#End Region

#Region "lstExploreMouseUp"

    Private Sub lstExplore_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstExplore.MouseUp
        If Tracing Then TraceEvent("In lstExplore_MouseUp Event")
        On Error GoTo ErrorHandler


        mctrlActiveListView = lstExplore

        Dim i As System.Windows.Forms.ListViewItem
        i = lstExplore.GetItemAt(eventArgs.X, eventArgs.Y)
        ' The object menu pops up only when the pointer is over an item and the button is the
        ' right one, and not when a left press began the gesture.
        If Not i Is Nothing Then
            If eventArgs.Button = System.Windows.Forms.MouseButtons.Right And Not _mouseDownLeftClick Then
                PopupExplorerTreeViewObjectContextMenu(eventArgs.Location)
            End If
        End If

        If Tracing Then TraceEvent("Out lstExplore_MouseUp Event")

        Exit Sub
ErrorHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) = MsgBoxResult.Retry Then Resume
    End Sub


#End Region


    Private Sub PopupMenu(ByVal menu As System.Windows.Forms.ToolStripMenuItem, ByVal position As System.Drawing.Point)

        ' The previous popup is disposed before the new one is built, so repeated right-clicks do
        ' not accumulate menus.
        If Not mctlExplorerPopup Is Nothing Then mctlExplorerPopup.Dispose()
        Dim popup As New System.Windows.Forms.ContextMenuStrip
        mctlExplorerPopup = popup

        For Each menuItem As System.Windows.Forms.ToolStripItem In Me.mnuEdit.DropDownItems

            If Not menuItem.Available Then Continue For

            ' Only drop-down items are copied, so separators and other non-menu entries in mnuEdit
            ' are left out. The copy's Click calls PerformClick on the original, so the existing
            ' menu handler does the work.
            If TypeOf menuItem Is System.Windows.Forms.ToolStripDropDownItem Then

                Dim popupItem As New System.Windows.Forms.ToolStripMenuItem(menuItem.Text)

                popupItem.Tag = menuItem.Tag

                popup.Items.Add(popupItem)

                AddHandler popupItem.Click, AddressOf menuItem.PerformClick

            End If

        Next

        ' The popup opens at the current cursor, converted to client coordinates of the form.
        popup.Show(Me, Me.PointToClient(System.Windows.Forms.Cursor.Position))

    End Sub

    Private Sub PopupExplorerTreeViewObjectContextMenu(ByVal position As System.Drawing.Point)

        If Not mctlExplorerPopup Is Nothing Then mctlExplorerPopup.Dispose()
        Dim popup As New System.Windows.Forms.ContextMenuStrip
        mctlExplorerPopup = popup

        For Each menuItem As System.Windows.Forms.ToolStripItem In Me.mnuEdit.DropDownItems

            If Not menuItem.Available Then Continue For

            If TypeOf menuItem Is System.Windows.Forms.ToolStripDropDownItem Then

                Dim popupItem As New System.Windows.Forms.ToolStripMenuItem(menuItem.Text)

                ' Unlike PopupMenu, this copy also carries over Enabled, so greyed-out Edit
                ' commands are shown greyed out here as well.
                popupItem.Enabled = menuItem.Enabled

                popupItem.Tag = menuItem.Tag

                popup.Items.Add(popupItem)

                AddHandler popupItem.Click, AddressOf menuItem.PerformClick
            End If

        Next

        ' The custom tools entries are appended only when the control array holds more than one
        ' item. Any entry whose text is "-" becomes a separator.
        If Me.mnuToolsX.Count() > 1 Then

            For i As Integer = Me.mnuToolsX.LBound To Me.mnuToolsX.UBound

                Dim oItem As System.Windows.Forms.ToolStripItem

                oItem = Me.mnuToolsX.Item(i)

                If Not oItem.Available Then Continue For

                If TypeOf oItem Is System.Windows.Forms.ToolStripDropDownItem Then

                    Dim nItem As System.Windows.Forms.ToolStripItem

                    If oItem.Text = "-" Then
                        nItem = New System.Windows.Forms.ToolStripSeparator
                    Else
                        nItem = New System.Windows.Forms.ToolStripMenuItem(oItem.Text)
                    End If

                    nItem.Tag = oItem.Tag

                    popup.Items.Add(nItem)

                    ' Every copied tools item shares mnuCustomItem_Click, and Tag is copied so
                    ' that the handler receives an item whose Tag matches the original.
                    AddHandler nItem.Click, AddressOf Me.mnuCustomItem_Click

                End If

            Next
        End If


        Dim Meths = Me.GetType.GetMethods()

        popup.Show(Me, Me.PointToClient(System.Windows.Forms.Cursor.Position))

    End Sub

#End Region

#End Region

#Region " Menu Functions "

    Public Sub mnuAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAbout.Click
        ' Errors from the about box are suppressed only when the code is not running in the IDE.
        If Not RunningInIDE() Then On Error Resume Next
        Call AboutEvdavia(My.Forms.mdiMain)
    End Sub

    Public Sub mnuAboutSolution_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAboutSolution.Click
        Call AboutIntegration(Me)
    End Sub

    Public Sub mnuAddChildren_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAddChildren.Click

        On Error GoTo ErrorHandler

        Dim oIAddChildren As IAddChildren
        If Not Me.lstExplore.FocusedItem Is Nothing Then
            ' The focused item's Tag is indexed, and element 0 is used as the IAddChildren object,
            ' with the first selected item used when nothing has focus.
            oIAddChildren = Me.lstExplore.FocusedItem.Tag(0)
        ElseIf Me.lstExplore.SelectedItems.Count > 0 Then
            oIAddChildren = Me.lstExplore.SelectedItems(0).Tag(0)
        End If

        Dim oO As IBrowsable
        oO = oIAddChildren

        status(GLL("STAT_ADDING"), True)
        ' The result of UserAdd is handed to SyncGUIAfterAdd together with the parent object, so
        ' the explorer can show what was added beneath it.
        SyncGUIAfterAdd((oIAddChildren.UserAdd()), oO)
        status("", , True)
        Me.Activate()

        Exit Sub

ErrorHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) = MsgBoxResult.Retry Then Resume
        status("", , True)

    End Sub

    Public Sub mnuAggregate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAggregate.Click

        On Error GoTo ErrorHandler

        ' Aggregation runs only when the first display list has focus, and it acts on the selected
        ' rows of that list.
        If mctrlWithFocus Is lstDisplay(0) Then

            status("Apply Aggregate")

            Dim oListView As ListView

            oListView = lstDisplay.Item(0)

            Dim lRow As Integer

            Dim oListItem As ListViewItem

            Dim oClass As IDeletable
            Dim oO As IBrowsable
            Dim oOC As IBrowsable
            Dim sItem As CXLentRptEntity
            Dim oItem As CXLentRptEntity

            Dim lType As Integer = 0

            ' Codes and names are paired by position, so "Sum" at index 1 goes with code 3 and
            ' "Average" at index 5 goes with code 4.
            Dim aFuncsCode() As Integer = {0, 3, 2, 1, 5, 4}
            Dim aFuncsNominations() As String = {"None", "Sum", "Min", "Max", "Count", "Average"}

            Dim resFunc As Integer = modOptionSelector.UserSelectOption(aFuncsCode,
                                                                        aFuncsNominations,
                                                                        GLL("SELECT_MEASURE_FUNC"),
                                                                        , , "OK", "Cancel")

            ' A negative result from the selector ends the command without changing anything.
            If resFunc < 0 Then
                Exit Sub
            End If

            For Each oListItem In oListView.Items
                If oListItem.Selected Then
                    oClass = GetBrowseableObjectFromTag(oListItem.Tag, True)
                    oO = oClass
                    oOC = oO
                    oItem = XCast.CastXRptEntity(oOC)
                    oO = oOC
                    sItem = oItem
                    ' Entities whose source cannot be aggregated are skipped, so a mixed selection
                    ' updates only the eligible rows.
                    If sItem.CanSourceBeAggregated Then
                        sItem.ApplyAggregator(resFunc)
                    End If
                    sItem = Nothing
                End If
            Next

            ' Clicking the focused explorer item again rebuilds the menu and properties, so they
            ' reflect the new aggregators.
            If Not lstExplore.FocusedItem Is Nothing Then
                lstExplore_ItemClick(lstExplore.FocusedItem)
            End If

        End If

        Exit Sub

ErrorHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) = MsgBoxResult.Retry Then Resume
        status("")
    End Sub

    Public Sub mnuBackup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuBackup.Click
        On Error GoTo ErrorHandler

        Dim sCmd As String
        Dim lErr As Integer

        If GLOB.AXLentAdmin.AskYesNoQuestion("BACKUP_EVDAVIA_SHUTDOWN") = MsgBoxResult.Yes Then

            ' The connection from GSesh is appended to the command line only for the editions
            ' tested here, giving for example a quoted path to PLMAINT.EXE, then BACKUP, then the
            ' connection.
            If IsAllarixBI() Or IsBICore() Then
                sCmd = """" & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE"" BACKUP " & GSesh.Item("Conn")
            Else
                sCmd = """" & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE"" BACKUP"
            End If

            ' The elevated launch is used only for the editions tested here, and every other case
            ' uses a plain Launch with normal focus.
            If (IsBICore() Or IsAllarixBI()) And Not IsSimplyAccounting() Then
                LaunchModuleWithAttemptedElevationForVista(eVistaElavateModes.eLaunchBackup, False, sCmd)
            Else
                lErr = Launch(sCmd, AppWinStyle.NormalFocus)
            End If

            ' The main MDI form is closed straight after the launch, which is why the user is
            ' asked first whether to shut down.
            My.Forms.mdiMain.Close()
        End If

        Exit Sub
ErrorHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) = MsgBoxResult.Retry Then Resume

        status("")
    End Sub

    Public Sub mnuCentraliseUpdates_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCentraliseUpdates.Click
        On Error GoTo ErrorHandler

        ' The status text is shown while CentraliseSoftUpdates runs and cleared afterwards. The
        ' error handler also clears it if the call fails.
        status(GLL("STAT_CENTRALISE_UPD"))
        Call CentraliseSoftUpdates()
        status("")

        Exit Sub
ErrorHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) = MsgBoxResult.Retry Then Resume

        status("")
    End Sub

#End Region

End Class
