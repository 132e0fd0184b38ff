' Drives the admin form's status bar, progress bar, in-place editing overlay, menu and toolbar
' setup, pending-change saving and property tab building for the object selected in the explorer
' list. Edits go into mclnCurrentEdit items and are committed by calling cmdUpdate_Click, after
' which the explorer item is refreshed or clicked again so the view shows the stored state. status
' keeps a shared dx flag: once a call sets it, later status calls do nothing until one passes
' ReEnableProc. Progress shows its title through status, so titles are also silenced while dx is
' set. SaveIfRequired clears MyDataChanged on every path it takes.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Color
Imports Microsoft.VisualBasic.Compatibility
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports System.Windows.Forms
Imports PLLIB

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Text for the lock instructions of locked reports that unlock on copy; it is loaded as RTF
    ''' when it starts with {\rtf1, otherwise as plain text.
    ''' </summary>
    Private mstrResLockedReports As String
    Private mstrReportTitleAndDesc As String
    ''' <summary>
    ''' Holds the filled template with the full, untruncated description, set only when the
    ''' description exceeds 350 characters.
    ''' </summary>
    Private ReportInfo As String
    ''' <summary>
    ''' Created on first use by txtField_Enter and reused afterwards, so only one Tick handler is
    ''' ever attached.
    ''' </summary>
    Private mFocusTimer As Timer

    ''' <summary>
    ''' Read and reset by SaveIfRequired to decide whether to ask about or commit pending edits.
    ''' </summary>
    Public Property MyDataChanged As Boolean

    ''' <summary>
    ''' When a writable field whose edit method is not plain text gets focus, lays txtEditBig over
    ''' it with the same look and text; the field index goes into txtEditBig.Tag so the overlay
    ''' knows which field it edits.
    ''' </summary>
    Private Sub txtField_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtField.Enter
        Dim Index As Short = txtField.GetIndex(eventSender)
        ' From here any failing line is skipped and the handler carries on.
        On Error Resume Next
        txtField(Index).SelectAll()
        ' The field's Tag is the key of its entry in mclnCurrentEdit, which supplies the edit
        ' method.
        Dim lngEditMethod As Integer = mclnCurrentEdit.Item(CInt(txtField(Index).Tag)).EditMethod
        If txtField(Index).ReadOnly = False And lngEditMethod <> PLLIB.enumEditMethod.eText Then

            txtEditBig.PasswordChar = txtField(Index).PasswordChar
            txtEditBig.Left = txtField(Index).Left
            ' Subtracting the scroll value puts the overlay where the field currently appears in
            ' the scrolled panel.
            txtEditBig.Top = txtField(Index).Top - scrProps.Value
            txtEditBig.Width = txtField(Index).Width
            If IsIn(New Object() {PLLIB.enumEditMethod.eMultiLine, PLLIB.enumEditMethod.eMemo}, lngEditMethod) Then

                ' Multi-line and memo fields get an overlay that reaches from its top to the
                ' bottom of fraEdit, worked out in twips and converted back to pixels.
                txtEditBig.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraEdit.Height) - VB6.PixelsToTwipsY(txtEditBig.Top))
            Else
                ' Other kinds get two field heights plus a label height plus 100 twips; with
                ' 300-twip fields and a 200-twip label that is 900 twips.
                txtEditBig.Height = VB6.TwipsToPixelsY(2 * VB6.PixelsToTwipsY(txtField(0).Height) + VB6.PixelsToTwipsY(lblField(0).Height) + 100)
            End If

            txtEditBig.MaxLength = txtField(Index).MaxLength
            txtEditBig.ForeColor = txtField(Index).ForeColor
            txtEditBig.BackColor = txtField(Index).BackColor
            ' The font is rebuilt at the field's size and face but always in regular style.
            txtEditBig.Font = New Drawing.Font(txtField(Index).Font.Name, txtField(Index).Font.SizeInPoints, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
            txtEditBig.Tag = Index
            txtEditBig.Text = txtField(Index).Text
            txtEditBig.Visible = True
            txtEditBig.BringToFront()
            ' Single-line content is fully selected so typing replaces it; multi-line content gets
            ' no selection.
            If Not IsIn(New Object() {PLLIB.enumEditMethod.eMultiLine, PLLIB.enumEditMethod.eMemo}, lngEditMethod) Then
                txtEditBig.SelectAll()
            Else
                txtEditBig.SelectionLength = 0
            End If
            'Set a very small timer to focus the new textbox
            If mFocusTimer Is Nothing Then
                mFocusTimer = New Timer()
                AddHandler mFocusTimer.Tick, AddressOf FocusTimerElapsed
            End If
            mFocusTimer.Interval = 10
            ' Stopping before starting restarts the 10 ms countdown if an earlier tick is still
            ' pending.
            mFocusTimer.Stop()
            mFocusTimer.Start()
        End If
    End Sub

    Private Sub FocusTimerElapsed(ByVal sender As Object, ByVal e As EventArgs)
        ' Stopping first makes the timer fire only once per start.
        mFocusTimer.Stop()
        txtEditBig.Focus()
    End Sub


    ''' <summary>
    ''' Sets the focused report's locked value, commits it, then redraws its icon and clicks the
    ''' item again so the properties show the new lock state.
    ''' </summary>
    Private Sub ToggleReportLockStatus(ByVal Locked As Boolean)
        Dim R As CXLentReport
        R = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
        Dim O As IBrowsable = R

        ' The permission assertion runs before the locked value is written.
        CastIPermissionCheck(O).AssertPermissionCheck(New Object() {CType(10101, PLLIB.eSecuredActions), CType(10103, PLLIB.eSecuredActions)}, -1)


        mclnCurrentEdit.Item("locked").value = Locked

        cmdUpdate_Click(cmdUpdate, New System.EventArgs())
        AssignIcon(lstExplore.FocusedItem, O, lstExplore.SmallImageList)
        lstExplore_ItemClick(lstExplore.FocusedItem)
    End Sub

    ''' <summary>
    ''' Asks for a new name in a lookup dialog prefilled with the current name and capped at the
    ''' name field's length, and commits only a changed name.
    ''' </summary>
    Private Sub RenameObject(Optional ByVal IsReport As Boolean = False)

        Dim sOrig As Object = mclnCurrentEdit.Item("name").value 'Store the original name
        Dim enteredName As Object

        Dim nameMaxLength As Int32 = mclnCurrentEdit.Item("name").Length


        Dim o As PLLIB.IBrowsable = Nothing
        Dim DidCancel As Boolean = False
        Dim renamePrompt As String = GLL("USER_RENAME_OBJ", sOrig)

        enteredName = UserSelectMultiple( _
           o, DidCancel, enumSelectMode.eUserLookup, renamePrompt, Nothing, Nothing, Me, Me.Handle.ToInt32, _
           sOrig, Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", _
           False, False, Nothing, Nothing, False, nameMaxLength, Nothing _
            )
        ' A cancelled dialog or a non-array result changes nothing.
        If IsArray(enteredName) Then
            ' Only the first element of the returned array is used.
            enteredName = enteredName(LBound(enteredName))
            If enteredName <> sOrig Then
                mclnCurrentEdit.Item("name").value = enteredName 'dialog rules
                cmdUpdate_Click(cmdUpdate, New System.EventArgs()) 'force an update
                mnuRefresh_Click(mnuRefresh, New System.EventArgs())   'as a work round to prevent sorting problems
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set by status when DisableProcTilInstructed is passed; while it is True every status call
    ''' returns at once unless it passes ReEnableProc.
    ''' </summary>
    Private dx As Boolean

    ''' <summary>
    ''' Order matters: ReEnableProc clears dx before the check and DisableProcTilInstructed sets it
    ''' only at the end, so the disabling call itself still shows its text; e.g. status("Load",
    ''' True) displays, status("x") is then ignored, and status("", , True) clears the text and
    ''' re-enables.
    ''' </summary>
    Public Overloads Sub status(Optional ByVal value As String = "", Optional ByVal DisableProcTilInstructed As Boolean = False, Optional ByVal ReEnableProc As Boolean = False, Optional ByVal BypassCursorSet As Boolean = False)

        On Error Resume Next


        If ReEnableProc Then dx = False
        If dx Then Exit Sub

        If Not BypassCursorSet Then

            ' An empty value means idle and restores the normal cursors; any text means busy and
            ' switches to wait cursors.
            If value = "" Then
                Cursor = System.Windows.Forms.Cursors.SizeWE
                fraEdit.Cursor = System.Windows.Forms.Cursors.Arrow
                tabEdit.Cursor = System.Windows.Forms.Cursors.Arrow
                lstExplore.Cursor = System.Windows.Forms.Cursors.Arrow
            Else

                ' The text shown is the BUSY_STATUS resource filled with the value.
                value = GLL("BUSY_STATUS", value)
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                fraEdit.Cursor = System.Windows.Forms.Cursors.WaitCursor
                tabEdit.Cursor = System.Windows.Forms.Cursors.WaitCursor
                lstExplore.Cursor = System.Windows.Forms.Cursors.WaitCursor
            End If
        End If

        Dim oItem As Object

        oItem = stsMain.Items("_stsMain_Status")
        If Not oItem Is Nothing Then
            oItem.Text = value
        End If

        On Error Resume Next
        ' The object count panel is refreshed from lstExplore's item count on every call that gets
        ' this far.
        oItem = stsMain.Items("_stsMain_Count")
        If oItem Is Nothing = False Then
            oItem.Text = GLL("HEAD_OBJ_COUNT", lstExplore.Items.Count)
        End If

        If DisableProcTilInstructed Then dx = DisableProcTilInstructed
    End Sub


    ''' <summary>
    ''' The licence or trial warning the start sets; it stands in the status bar's first panel
    ''' with the warning image.
    ''' </summary>
    Public WriteOnly Property Warning() As String
        Set(ByVal value As String)
            ' Uses the panel named _stsMain_Progress, which Progress also shows and hides.
            _stsMain_Progress.Text = value
            _stsMain_Progress.Image = imgToolbar.Images("Warn1")
        End Set
    End Property

    ''' <summary>
    ''' A value of -1 hides the bar; any other value shows it over the progress panel, sets its
    ''' range and value, optionally shows the title and yields to pending events.
    ''' </summary>
    Public Sub Progress(ByVal value As Integer, ByVal Max As Integer, ByVal Min As Integer, ByVal Title As String, Optional ByVal YieldEvents As Boolean = True)

        On Error GoTo UrgentErrors

        If value = -1 Then
            stsMain.Items.Item("_stsMain_Progress").Visible = False
            prgMain.Visible = False
            prgMain.Value = prgMain.Minimum
        Else
            If stsMain.Items.Item("_stsMain_Progress").Visible = False Then
                prgMain.Left = stsMain.Items.Item("_stsMain_Progress").Bounds.Left
                ' Centres the bar vertically within the status strip.
                prgMain.Top = stsMain.Top + stsMain.Height / 2 - prgMain.Height / 2
                prgMain.Width = stsMain.Items.Item("_stsMain_Progress").Width
                prgMain.Visible = True
                stsMain.Items.Item("_stsMain_Progress").Visible = True
                ' Left is read again after the panel is made visible, so it reflects the panel's
                ' bounds while shown.
                prgMain.Left = stsMain.Items.Item("_stsMain_Progress").Bounds.Left
                prgMain.BringToFront()
            End If
            With prgMain
                ' Value drops to the old Minimum and Maximum is first set to Min+1 before the real
                ' Max, moving the bounds in an order that keeps Minimum below Maximum; e.g. going
                ' to 200..300 sets Minimum 200, Maximum 201, then 300.
                .Value = .Minimum
                .Minimum = Min
                .Maximum = .Minimum + 1
                If .Maximum <> Max Then .Maximum = Max
                ' Minimum is applied again in case setting Maximum changed it.
                If .Minimum <> Min Then .Minimum = Min
                .Value = value
            End With 'prgmain
            If Title <> "" Then Call status(Title, False)
            ' Yielding lets the form repaint and handle input during long loops.
            If YieldEvents Then Application.DoEvents()
        End If
        Exit Sub
' Any error hides the bar and its panel instead of reaching the caller.
UrgentErrors:
        stsMain.Items.Item("_stsMain_Progress").Visible = False
        prgMain.Visible = False

    End Sub

    ''' <summary>
    ''' Wraps mnuX in a CMenu, finds or loads its entry in the negotiated menu array, copies the
    ''' localised caption to it, and adds or updates a matching toolbar button.
    ''' </summary>
    Private Function BuildMenuItem(ByRef mnuX As System.Windows.Forms.ToolStripItem, ByRef NegotiatedParent As VB6.ToolStripMenuItemArray, ByRef ContextTypes As Object, Optional ByVal AddButton As Boolean = True, Optional ByVal ButtonStyle As Integer = 0, Optional ByVal RebuildMode As Boolean = False) As CMenu
        Dim oMenu As CMenu
        Dim mnuNegotiated As System.Windows.Forms.ToolStripMenuItem = Nothing
        oMenu = New CMenu
        Dim oButton As Object
        Dim i As Integer
        With oMenu
            .MMe = mnuX
            For i = NegotiatedParent.LBound To NegotiatedParent.UBound
                ' The entry is found by the caption "X - " followed by the menu item's name.
                If "X - " & mnuX.Name = NegotiatedParent(i).Text Then
                    mnuNegotiated = NegotiatedParent(i)
                    Exit For
                End If
            Next
            If mnuNegotiated Is Nothing Then
                ' With no match a new array element is loaded and used.
                NegotiatedParent.Load(NegotiatedParent.UBound + 1)
                mnuNegotiated = NegotiatedParent(NegotiatedParent.UBound)
            End If
            ' The caption is looked up in the MAINMENU resources keyed by its current text.
            mnuX.Text = GResourceManager("MAINMENU", mnuX.Text, mnuX.Text)
            mnuNegotiated.Text = mnuX.Text
            mnuNegotiated.Tag = mnuX.Name
            mnuNegotiated.Visible = True
            .NegiotiatedParentMenu = mnuNegotiated
            .ContextObjects = ContextTypes
            If AddButton Then
                ' A rebuild reuses the existing toolbar button with the menu's name and only
                ' refreshes its tooltip; otherwise a new button is added whose image key is the
                ' menu name.
                If Not RebuildMode Then
                    oButton = New System.Windows.Forms.ToolStripButton
                    oButton.ImageKey = mnuX.Name
                    oButton.Name = mnuX.Name
                    tlbMain.Items.Add(oButton)
                    oButton.ToolTipText = mnuX.Text
                Else
                    oButton = tlbMain.Items(mnuX.Name)
                    oButton.ToolTipText = mnuX.Text
                End If
            End If
        End With
        BuildMenuItem = oMenu
        oMenu = Nothing
    End Function

    ''' <summary>
    ''' With pending changes, a prompt answered Yes commits them and refreshes the explorer item; No
    ''' optionally reloads the focused item, dropping the edits; without a prompt the changes are
    ''' committed directly.
    ''' </summary>
    Public Sub SaveIfRequired(Optional ByVal Prompt As Boolean = True, Optional ByVal ReloadIfNoSelected As Boolean = False)
        If MyDataChanged Then
            If Prompt Then
                If GLOB.AXLentAdmin.AskYesNoQuestion("ASK_SAVE_OBJ_CHANGES", Nothing, GLL("HEAD_SAVE_CHANGES", Nothing)) = MsgBoxResult.Yes Then
                    MyDataChanged = False
                    cmdUpdate_Click(cmdUpdate, New System.EventArgs())
                    ' The refresh targets mLVILastLastSelectedItem; the focused item is only
                    ' checked for being set.
                    If lstExplore.FocusedItem IsNot Nothing Then RefreshExplorerItem(mLVILastLastSelectedItem)
                Else
                    If ReloadIfNoSelected Then
                        If lstExplore.FocusedItem IsNot Nothing Then
                            MyDataChanged = False
                            ' Clicking the item again reloads its stored values over the edits.
                            lstExplore_ItemClick(lstExplore.FocusedItem)
                        End If
                    End If
                End If
            Else
                MyDataChanged = False
                cmdUpdate_Click(cmdUpdate, New System.EventArgs())
            End If
        End If
        ' Cleared on every path, including No without a reload, so those edits are no longer
        ' tracked as pending.
        MyDataChanged = False
    End Sub

    ''' <summary>
    ''' Clears the properties view and builds its tabs for O; for reports the Locked field decides
    ''' whether edit frames, lock notices and child entity tabs appear.
    ''' </summary>
    Private Sub ShowPropertiesOld(ByRef O As PLLIB.IBrowsable)
        Dim i As Integer
        Dim oChild As PLLIB.IBrowsable
        ' Kept here and restored at the end because the tab clicks made while building can change
        ' mstrLastSelectedTab.
        Dim strLastTab As String = mstrLastSelectedTab
        ClearPropertiesView()
        rtfReportInfo.Visible = False
        rtfLockedInstructions.Visible = False
        frameLock.Visible = False
        tabEdit.Visible = True
        status("Building Tabs")
        Dim strName As String
        Dim strDesc As String
        If TypeOf O Is CXLentReport Then
            tabEdit.Visible = Not O.RawData.Fields("Locked").Value
            fraEdit.Visible = Not O.RawData.Fields("Locked").Value
            ' Each display frame is hidden without the permission or in the express version,
            ' otherwise it is shown only for unlocked reports.
            For i = fraDisplay.LBound To fraDisplay.UBound
                If Not CastIPermissionCheck(O).PermissionCheck(CType(10103, PLLIB.eSecuredActions), -1) Then
                    fraDisplay(i).Visible = False
                ElseIf gblnExpressVer Then
                    fraDisplay(i).Visible = False
                Else
                    fraDisplay(i).Visible = Not O.RawData.Fields("Locked").Value
                End If
            Next
            fraEdit.BringToFront()
            ShowTab(O)
            fraEdit.Visible = Not O.RawData.Fields("Locked").Value
            imgState.Visible = O.RawData.Fields("Locked").Value
            lblState.Visible = O.RawData.Fields("Locked").Value
            Line1.Visible = O.RawData.Fields("Locked").Value
            strName = MapNull(O.Name, "")
            strDesc = MapNull(O.RawData.Fields("description").Value, "")
            ' A 400-character description is shown as its first 350 characters plus "...", with
            ' lblMore shown and ReportInfo keeping the full text.
            If strDesc.Length > 350 Then
                ReportInfo = Replace(Replace(mstrReportTitleAndDesc, "@REPORTNAME@", strName), "@REPORTDESC@", strDesc)
                strDesc = strDesc.Substring(0, 350) & "..."
                lblMore.Visible = True
            End If
            If O.RawData.Fields("Locked").Value Then
                frameLock.Visible = True
                imgState.Image = TryGetImageCaseSensitive("png3031")
                imgState.Visible = True
                ' The state label is centred on the lock image and placed 50 twips to its right.
                lblState.Top = imgState.Top + imgState.Height / 2 - lblState.Height / 2
                lblState.Left = imgState.Left + imgState.Width + VB6.TwipsToPixelsX(50)
                lblState.Text = GLL("REPORT_LOCKED", Nothing)
                ' The resource text is loaded as RTF when it starts with {\rtf1, otherwise as
                ' plain text.
                If GLL("REPORT_LOCKED_DESCRIPTION_LABEL", Nothing).StartsWith("{\rtf1") Then
                    rtfLockedInstructions.Rtf = GLL("REPORT_LOCKED_DESCRIPTION_LABEL", Nothing)
                Else
                    rtfLockedInstructions.Text = GLL("REPORT_LOCKED_DESCRIPTION_LABEL", Nothing)
                End If
                rtfReportInfo.Rtf = Replace(Replace(mstrReportTitleAndDesc, "@REPORTNAME@", strName), "@REPORTDESC@", strDesc)
                rtfReportInfo.Visible = True
                rtfLockedInstructions.Visible = True
            End If
            ' Locked reports that unlock on copy, with a null flag read as 0, replace the caption
            ' and instructions set above.
            If O.RawData.Fields("Locked").Value And MapNull(O.RawData.Fields("unlock_report_on_copy").Value, 0) <> 0 Then
                frameLock.Visible = True
                lblState.Text = GLL("REPORT_LOCKED_CAPTION", Nothing)
                If mstrResLockedReports.StartsWith("{\rtf1") Then
                    rtfLockedInstructions.Rtf = mstrResLockedReports
                Else
                    rtfLockedInstructions.Text = mstrResLockedReports
                End If
                rtfReportInfo.Rtf = Replace(Replace(mstrReportTitleAndDesc, "@REPORTNAME@", strName), "@REPORTDESC@", strDesc)
                rtfReportInfo.Visible = True
                rtfLockedInstructions.Visible = True
            End If
        Else
            ShowTab(O)
        End If
        If TypeOf O Is CXLentReport Then
            oChild = O.Children
            If oChild IsNot Nothing Then
                ' Child entity tabs are built only for unlocked reports with the permission
                ' outside the express version.
                If Not O.RawData.Fields("Locked").Value And CastIPermissionCheck(O).PermissionCheck(CType(10103, PLLIB.eSecuredActions), -1) And Not gblnExpressVer Then
                    oChild.Refresh()
                    If oChild IsNot Nothing Then
                        ' Children are walked like a recordset, and only those whose ID is in the
                        ' listed entity groups get a tab.
                        Do While Not oChild.EOF
                            If IsIn(New Object() {enumRptEntityGroups.eDisplay, enumRptEntityGroups.eSort, enumRptEntityGroups.eFilter, enumRptEntityGroups.eParameter, enumRptEntityGroups.eAggFilter, enumRptEntityGroups.eAggParameter, enumRptEntityGroups.eUnionChildReport, enumRptEntityGroups.eCubeRowDimension, enumRptEntityGroups.eCubeColDimension, enumRptEntityGroups.eCubePageDimension, enumRptEntityGroups.eCubeMeasure, enumRptEntityGroups.eCubeDefDimension, enumRptEntityGroups.eCubeDefMeasure, enumRptEntityGroups.eCubeDefLevel}, oChild.ID) Then ShowTab(oChild)
                            oChild.MoveNext()
                        Loop
                    End If
                End If
            End If
        End If
        If tabEdit.Pages.Count > 0 Then
            tabEdit.SelectedPage = tabEdit.Pages(0)
            ' Selecting the first page and raising the click fills it; fraEdit is then hidden
            ' again for locked reports.
            tabEdit_ClickEvent(tabEdit, New System.EventArgs())
            If TypeOf O Is CXLentReport Then
                If O.RawData.Fields("Locked").Value Then fraEdit.Visible = False
            End If
        End If
        mstrLastSelectedTab = strLastTab
        ' The earlier tab is selected again unless it was empty or PROPERTY, and only if a page
        ' with that name now exists.
        If mstrLastSelectedTab <> "" And mstrLastSelectedTab <> "PROPERTY" Then
            If RadPageViewHelper.DoesPageViewContainPage(tabEdit, mstrLastSelectedTab) Then
                tabEdit.SelectedPage = tabEdit.Pages(mstrLastSelectedTab)
                tabEdit_ClickEvent(tabEdit, New System.EventArgs())
            End If
        End If
    End Sub

End Class
