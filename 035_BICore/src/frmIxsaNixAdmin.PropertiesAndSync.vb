' Builds the properties pane for the selected explorer object and supplies the form's helpers for
' menus, window locking, scroll caching, message boards, explorer refresh after adds and deletes,
' shutdown, key filtering and pseudo-modal display. ShowProperties picks ShowPropertiesNew or
' ShowPropertiesOld. The new path clears the pane, builds the object's own tab, sets edit and
' lock-banner visibility for reports from the recordset's Locked field and a permission check,
' adds a tab for each qualifying child group, and then reselects the tab the user had open.
' SyncGUIAfterAdd and SyncGUIAfterDelete re-sync the explorer list through ShowObject and a
' simulated double-click. ModalShow disables the caller and shows this form; ModalCallBack
' re-enables the caller and, when it is this form type, refreshes it and moves its menu up on a
' short timer.
Imports PLLIB
Imports ADODB
Imports ADOR
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms.ListView

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two passes: the object's own tab first (with lock and permission visibility for
    ''' reports), then child-group tabs for reports that are editable. It ends by showing the first
    ''' page and restoring the previously chosen tab.
    ''' </summary>
    Private Sub ShowPropertiesNew(ByRef O As IBrowsable)

        Dim blnInaccessibleRep As Boolean
        Dim oChildren As IBrowsable

        ' Captured before the pane is rebuilt and the first page is clicked, so the tab the user
        ' had open can be reselected at the end.
        Dim strCurrentTabName As String = mstrLastSelectedTab

        '*** disable edit box while loading ***
        ClearPropertiesView()
        ' These three stay hidden unless a locked or inaccessible report below shows them again.
        rtfReportInfo.Visible = False
        rtfLockedInstructions.Visible = False
        frameLock.Visible = False

        status("Building Tabs", False, False, False)

        '************************
        '*** 1 ** Build Tabs ***
        '************************

        '*** Tab disabler ***
        If TypeOf O Is CXLentReport Then
            ' The report row's Locked field decides editability: a locked report hides both the
            ' edit tab strip and the edit frame.
            tabEdit.Visible = Not CType(O.RawData, ADOR._Recordset).Fields("Locked").Value
            fraEdit.Visible = Not CType(O.RawData, ADOR._Recordset).Fields("Locked").Value

            Dim lngLBound, lngUBound, i As Integer
            lngLBound = fraDisplay.LBound
            lngUBound = fraDisplay.UBound
            ' fraDisplay is a control array; the same permission check runs for each member, so
            ' all members get the same visibility.
            For i = lngLBound To lngUBound

                With XCast.CastIPermissionCheck(O)

                    ' A denied permission sets blnInaccessibleRep, which later shows the lock
                    ' banner and hides the edit tab and frame even for an unlocked report.
                    If Not .PermissionCheck(eSecuredActions.eSetDisplayProperties, -1) Then 'we don't care on which report you have perms
                        blnInaccessibleRep = True
                        fraDisplay(i).Visible = False

                    ElseIf gblnExpressVer Then
                        ' The express edition hides the display frames whatever the lock state.
                        fraDisplay(i).Visible = False
                    Else
                        fraDisplay(i).Visible = Not CType(O.RawData, ADOR._Recordset).Fields("Locked").Value
                    End If

                End With

            Next

            '*** End tab disabler ***

            fraEdit.BringToFront()

            ShowTab(O)

            fraEdit.Visible = Not CType(O.RawData, ADOR._Recordset).Fields("Locked").Value
            ' The lock image, caption and divider are shown exactly when the edit frame is hidden.
            imgState.Visible = CType(O.RawData, ADOR._Recordset).Fields("Locked").Value
            lblState.Visible = CType(O.RawData, ADOR._Recordset).Fields("Locked").Value
            Line1.Visible = CType(O.RawData, ADOR._Recordset).Fields("Locked").Value

            '** Lock report info display **
            If CType(O.RawData, ADOR._Recordset).Fields("Locked").Value Then

                frameLock.Visible = True
                imgState.Image = VB6.LoadResPicture("COPY_LOCK", VB6.LoadResConstants.ResBitmap)
                imgState.Visible = True
                ' Centres the label vertically on the image in twips. At 15 twips per pixel, an
                ' image at top 100 px and 32 px high with a 16 px label gives 1500 + 240 - 120 =
                ' 1620 twips, which is 108 px, so both centres sit at 116 px. Left is 50 twips
                ' past the image's right edge.
                lblState.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(imgState.Top) + VB6.PixelsToTwipsY(imgState.Height) / 2 - VB6.PixelsToTwipsY(lblState.Height) / 2)
                lblState.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(imgState.Left) + VB6.PixelsToTwipsX(imgState.Width) + 50)

                lblState.Text = GLL("REPORT_LOCKED_CAPTION", Nothing)
                rtfLockedInstructions.Text = mstrReportNameAndDesc
                ' Fills the @REPORTNAME@ and @REPORTDESC@ placeholders; a null name or description
                ' becomes an empty string through MapNull.
                rtfReportInfo.Text = Replace(Replace(mstrReportTitleAndDesc, "@REPORTNAME@", MapNull(O.Name, "")), "@REPORTDESC@", MapNull(CType(O.RawData, ADOR._Recordset).Fields("description").Value, ""))

                rtfReportInfo.Visible = True
                rtfLockedInstructions.Visible = True

            End If
            ' The inaccessible case is tested first. A locked report that is also inaccessible
            ' gets mstrReportNameAndDesc even when unlock_report_on_copy is set.
            If blnInaccessibleRep = True Then

                frameLock.Visible = True

                lblState.Text = GLL("REPORT_LOCKED_CAPTION", Nothing)
                rtfLockedInstructions.Text = mstrReportNameAndDesc
                rtfReportInfo.Text = Replace(Replace(mstrReportTitleAndDesc, "@REPORTNAME@", MapNull(O.Name, "")), "@REPORTDESC@", MapNull(CType(O.RawData, ADOR._Recordset).Fields("description").Value, ""))

                rtfReportInfo.Visible = True
                rtfLockedInstructions.Visible = True

                '*** Force Form Resize ***
                frmIxsaNixAdmin_Resize(Me, New System.EventArgs())
                tabEdit.Visible = False
                fraEdit.Visible = False
                '*************************

            ElseIf CType(O.RawData, ADOR._Recordset).Fields("Locked").Value And (MapNull(CType(O.RawData, ADOR._Recordset).Fields("unlock_report_on_copy").Value, 0) <> 0) Then
                'Res Locked Report
                frameLock.Visible = True

                lblState.Text = GLL("REPORT_LOCKED_CAPTION", Nothing)
                rtfLockedInstructions.Text = mstrResLockedReports
                rtfReportInfo.Text = Replace(Replace(mstrReportTitleAndDesc, "@REPORTNAME@", MapNull(O.Name, "")), "@REPORTDESC@", MapNull(CType(O.RawData, ADOR._Recordset).Fields("description").Value, ""))

                rtfReportInfo.Visible = True
                rtfLockedInstructions.Visible = True

                '*** Force Form Resize ***
                frmIxsaNixAdmin_Resize(Me, New System.EventArgs())

            End If

        Else
            ' Non-report objects get only their own tab, with no lock or permission handling.
            ShowTab(O)
        End If


        '*************************
        '*** 2 *** Show Children
        '*************************

        If TypeOf O Is CXLentReport Then
            oChildren = O.Children
            If Not oChildren Is Nothing Then
                ' Child tabs are built only for an unlocked report that passes the permission
                ' check outside the express edition.
                If Not CType(O.RawData, ADOR._Recordset).Fields("Locked").Value And XCast.CastIPermissionCheck(O).PermissionCheck(eSecuredActions.eSetDisplayProperties, -1) And (Not gblnExpressVer) Then

                    oChildren.Refresh()

                    If Not oChildren Is Nothing Then
                        While Not oChildren.EOF
                            ' Only children whose ID is one of these entity groups get a tab. The
                            ' cursor still advances past every child, so other groups are skipped.
                            If IsIn(New Object() {enumRptEntityGroups.eDisplay, enumRptEntityGroups.eSort, enumRptEntityGroups.eFilter, enumRptEntityGroups.eParameter, enumRptEntityGroups.eAggFilter, enumRptEntityGroups.eAggParameter, enumRptEntityGroups.eUnionChildReport, enumRptEntityGroups.eCubeRowDimension, enumRptEntityGroups.eCubeColDimension, enumRptEntityGroups.eCubePageDimension, enumRptEntityGroups.eCubeMeasure, enumRptEntityGroups.eCubeDefDimension, enumRptEntityGroups.eCubeDefMeasure, enumRptEntityGroups.eCubeDefLevel}, oChildren.ID) Then
                                ShowTab(oChildren)
                            End If
                            oChildren.MoveNext()
                        End While
                    End If
                End If
            End If
        End If

        'this should roll up to the first page automatically
        If tabEdit.Pages.Count > 0 Then

            ' Runs the same handler a user click would, so the pane reflects page 0.
            tabEdit.SelectedPage = tabEdit.Pages(0)
            tabEdit_ClickEvent(tabEdit, New System.EventArgs())

            If TypeOf O Is CXLentReport Then
                ' The edit frame is hidden again after the click handler for locked or
                ' inaccessible reports.
                If CType(O.RawData, ADOR._Recordset).Fields("Locked").Value Or blnInaccessibleRep Then
                    fraEdit.Visible = False
                End If
            Else 'Turn off connection EDITABLE properties if disablemoveconnections is set
                If TypeOf O Is CXLentCon Then
                    ' For connections, the session setting DisableViewConnectionProps hides the
                    ' editable properties.
                    If GSesh("DisableViewConnectionProps") = True Then
                        fraEdit.Visible = False
                    End If
                End If

            End If

        End If

        'REM Tracker 398
        mstrLastSelectedTab = strCurrentTabName

        ' An empty name or "PROPERTY" leaves page 0 selected. A stored name is restored only if
        ' that page exists after the rebuild; for example, a child-group tab is absent for a
        ' locked report.
        If mstrLastSelectedTab <> "" And mstrLastSelectedTab <> "PROPERTY" Then
            If RadPageViewHelper.DoesPageViewContainPage(tabEdit, mstrLastSelectedTab) Then
                tabEdit.SelectedPage = tabEdit.Pages(mstrLastSelectedTab)
                tabEdit_ClickEvent(tabEdit, New System.EventArgs())
            End If
        End If

    End Sub


    '****************************************************************
    '*** NEW METHOD needed for Sage Raltaza as only report groups
    '    will show again, leave the new method in place for both
    Private Sub ShowProperties(ByRef O As IBrowsable)

        ' Chooses between the two property builders; the callers need not know which one runs.
        If IsAllarixBI() Then
            ShowPropertiesNew(O)
        Else
            ShowPropertiesOld(O)
        End If


    End Sub


    '****************************************************************


    Public Sub HideMenuCompletely()

        ' Hides the ribbon command bars or the classic menu strip, whichever is in use.
        If IsRibbonAsOpposedToOldToolbarInUse() Then
            CommandBars.Visible = False
        Else
            MainMenu1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Applies Unhide and Enabled to every item of each MenuStrip among the form's top-level
    ''' controls. IgnoreThese, as a ParamArray, is always an array, possibly empty. Errors are
    ''' skipped item by item.
    ''' </summary>
    Private Sub HideAllMenus(ByVal Unhide As Boolean, ByVal Enabled As Boolean, ByVal ParamArray IgnoreThese() As Object)

        On Error Resume Next

        Dim O As Object
        For Each O In Controls

            If TypeOf O Is MenuStrip Then
                For Each lvMenu As ToolStripItem In O.Items
                    ProcessMenuItem(lvMenu, Unhide, Enabled, IgnoreThese)
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recursion reaches the dropdown items even when their parent is ignored, so ignoring a
    ''' top-level name does not protect its children.
    ''' </summary>
    Private Sub ProcessMenuItem(ByRef MenuItem As ToolStripItem, _
                                ByVal Unhide As Boolean, _
                                ByVal Enabled As Boolean, _
                                Optional ByVal IgnoreThese As Object = Nothing)
        Dim blnIgnored As Boolean

        ' With an array, items whose names are in it keep their state; every other item changes.
        ' Without an array every item changes.
        If IsArray(IgnoreThese) Then
            If IsIn(IgnoreThese, MenuItem.Name) Then
                blnIgnored = True
            End If
        End If

        If Not blnIgnored Then
            MenuItem.Visible = Unhide
            MenuItem.Enabled = Enabled
        End If

        If TypeOf MenuItem Is ToolStripMenuItem Then
            For Each SubItem As ToolStripItem In DirectCast(MenuItem, ToolStripMenuItem).DropDownItems
                ProcessMenuItem(SubItem, Unhide, Enabled, IgnoreThese)
            Next
        End If

    End Sub

    Private Sub ToggleTabCommandButtons(ByVal Index As Integer, ByVal Enable As Boolean)
        ' Index picks the control-array members; cmdToggleSort is a single control and changes for
        ' any index.
        cmdRemove(Index).Enabled = Enable
        cmdUp(Index).Enabled = Enable
        cmdDown(Index).Enabled = Enable
        cmdToggleSort.Enabled = Enable
    End Sub

    Private Sub LockMe()

        ' Assigning True to this Integer stores -1; UnLockMe sets it back to 0.
        mlngWindowLocked = True

        LockWindow(Handle.ToInt32)

    End Sub

    Private Sub UnLockMe()
        modGUI.UnlockWindow()
        mlngWindowLocked = 0
    End Sub

    ''' <summary>
    ''' Pushes the control's Top onto marrScrollPosSteps, growing it by one; the first call after
    ''' EditScrollReset creates a single-element array. It returns the same control, so a caller can
    ''' wrap a control reference with it inline.
    ''' </summary>
    Private Function CacheScroll(ByRef ctrlX As System.Windows.Forms.Control) As System.Windows.Forms.Control

        'remember the scroll position so that we can return it on our return update...

        If IsArray(marrScrollPosSteps) Then
            ReDim Preserve marrScrollPosSteps(UBound(marrScrollPosSteps) + 1)
        Else
            ReDim marrScrollPosSteps(0)
        End If
        marrScrollPosSteps(UBound(marrScrollPosSteps)) = ctrlX.Top

        Return ctrlX

    End Function

    Private Sub EditScrollReset()

        scrProps.Minimum = 0
        ' Maximum equals LargeChange, so the scrollbar covers one page until content is added. The
        ' scroll frame goes back to numFlyBack's top, and the cached positions are dropped.
        scrProps.Maximum = scrProps.LargeChange
        fraScroll.Top = Me.numFlyBack.Top
        marrScrollPosSteps = Nothing

    End Sub


    Private Sub ChangeControlBackColor(ByRef ctrlX As System.Windows.Forms.Control, ByRef Color As System.Drawing.Color)

        ctrlX.BackColor = Color

    End Sub

    Public Sub AssignIcon(ByRef Item As System.Windows.Forms.ListViewItem, ByRef O As IBrowsable, ByRef imgList As System.Windows.Forms.ImageList)

        ' When RunningInIDE is true, errors from modPLGUI.AssignIcon are suppressed; otherwise
        ' they reach the caller.
        If RunningInIDE() Then
            On Error Resume Next
            modPLGUI.AssignIcon(Item, O, imgList)
        Else
            modPLGUI.AssignIcon(Item, O, imgList)
        End If

    End Sub

    Public Sub PostMessage(ByVal message As String, ByRef Messenger As IMessageBoard)

        ' Routes the text by board type; any other type is ignored.
        Select Case Messenger.MessageBoardType
            Case PLLIB.eMessageBoardTypes.eStatusBar 'status bar
                status(message, False, False, False)

            Case PLLIB.eMessageBoardTypes.eMessageBox  'message box
                MsgBox(message, MsgBoxStyle.Information, MsgHeadMessage(), "", 0)
            Case PLLIB.eMessageBoardTypes.eMessagePanel  'message bar
                mdiMain.PostMessage(message, Messenger)
        End Select

    End Sub

    Public Sub ShutMessageBoard(ByRef Messenger As IMessageBoard)

        Select Case Messenger.MessageBoardType
            Case PLLIB.eMessageBoardTypes.eStatusBar 'status bar
                status("", False, False, False)

            ' A message box is already closed, so there is nothing to shut.
            Case PLLIB.eMessageBoardTypes.eMessageBox  'message box

            Case PLLIB.eMessageBoardTypes.eMessagePanel  'message bar
                mdiMain.CloseMessageBoard()
        End Select

    End Sub

    ''' <summary>
    ''' vntNewIDs may be Nothing or a numeric 0/False (nothing added), another number (one new ID,
    ''' e.g. 42 seeks child 42) or an array (each element seeks in turn). Any other type raises an
    ''' error.
    ''' </summary>
    Public Sub SyncGUIAfterAdd(ByVal vntNewIDs As Object, ByRef oBrowse As IBrowsable)
        Dim blnNoNewIDs As Boolean
        Dim lngCount As Integer

        If vntNewIDs Is Nothing Then
            blnNoNewIDs = True
        ElseIf IsNumeric(vntNewIDs) Then
            blnNoNewIDs = (vntNewIDs = False)
        ElseIf IsArray(vntNewIDs) Then
            blnNoNewIDs = False
        Else
            Err.Raise(vbObjectError, gstrSystemName, GLL("INVALID_RET_TYPE", Nothing))

        End If

        If Not blnNoNewIDs Then

            status(GLL("STAT_REFRESH_CHILDREN", Nothing), False, False, False)
            ' Children are refreshed once before seeking, so the new rows can be found.
            oBrowse.Children.Refresh()

            If IsArray(vntNewIDs) Then
                For lngCount = LBound(vntNewIDs) To UBound(vntNewIDs)
                    status(GLL("STAT_SEEK_CHILD", New Object() {CInt(vntNewIDs(lngCount))}), False, False, False)
                    oBrowse.Children.SSeek(CInt(vntNewIDs(lngCount)))
                    ' GetExplorerSelectedItemIndex gives -1 when nothing is selected; the same
                    ' value goes in both index arguments.
                    ShowObject(oBrowse.Children, GetExplorerSelectedItemIndex(), GetExplorerSelectedItemIndex(), lstExplore, Nothing)
                Next
            Else
                status(GLL("STAT_SEEK_CHILD", New Object() {CInt(vntNewIDs)}), False, False, False)
                oBrowse.Children.SSeek(CInt(vntNewIDs))
                ShowObject(oBrowse.Children, GetExplorerSelectedItemIndex(), GetExplorerSelectedItemIndex(), lstExplore, Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Needs at least two explorer rows. Removes every row after the second, then fakes a
    ''' double-click on the second row. mblnAutoRefreshing is true only during that call.
    ''' </summary>
    Public Sub SyncGUIAfterDelete(ByRef oBrowse As IBrowsable)

        While lstExplore.Items.Count > 2
            lstExplore.Items.RemoveAt(2)
        End While

        'fake event layer initialisation
        lstExplore.Items.Item(1).Tag(2) = False
        lstExplore.Items.Item(1).Selected = True
        mblnAutoRefreshing = True
        lstExplore_DoubleClick(lstExplore, New System.EventArgs())
        mblnAutoRefreshing = False

    End Sub


    Public Sub ForceUpdateClientLibs(ByVal NoReview As Boolean)

        ' The update tool is launched first; the shutdown then ignores errors and ends the
        ' process.
        LaunchUpdateTool(NoReview)
        ForceAppShutDown(True)

    End Sub

    Public Sub ForceAppShutDown(Optional ByVal IgnoreErrors As Boolean = False)

        Dim F As Form

        ' The root node reference is released before the forms close.
        moIxsaNixRootNode = Nothing

        If IgnoreErrors Then
            ' With IgnoreErrors, a form that fails to close does not stop the shutdown.
            On Error Resume Next
        End If

        ' Copies OpenForms into an ArrayList because closing a form changes that collection during
        ' enumeration. This form and mdiMain close last, then End stops the process.
        For Each F In New ArrayList(My.Application.OpenForms)
            If Not F Is Me And Not F Is mdiMain Then
                F.Close()
            End If
        Next

        Me.Close()
        mdiMain.Close()
        End

    End Sub

    Public Sub SerialiseWorkstationLogon()

        WorkstationLogon(True)

    End Sub

    Private Sub txtFieldDigits_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFieldDigits.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = txtFieldDigits.GetIndex(eventSender)
        On Error Resume Next


        '***********************************************************************
        '*** Allow - sign for exponental integers only such as tax rate %s ******
        If mclnCurrentEdit(txtFieldDigits(Index).Tag).EditMethod = enumEditMethod.GridEdit Then
            ' Grid-edit fields also accept 45 ('-'). Character 22 (Ctrl+V) is rejected in both
            ' branches, so text cannot be pasted through it.
            If (IsDigit(KeyAscii) Or IsControlKey(KeyAscii) Or KeyAscii = 45) And KeyAscii <> 22 Then
                ' Do nothing - Digit inputted
            Else
                KeyAscii = 0
            End If
        Else
            '***********************************************************************
            If (IsDigit(KeyAscii) Or IsControlKey(KeyAscii)) And KeyAscii <> 22 Then
                ' Do nothing - Digit inputted
            Else
                KeyAscii = 0
            End If
        End If


        ' Rejected keys become Chr(0) with Handled set, so the textbox drops them.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtFieldDecimal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFieldDecimal.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = txtFieldDecimal.GetIndex(eventSender)

        ' A '.' is accepted only if the text holds none yet: "12" accepts it, "1.2" does not. The
        ' check covers the whole text, including any selected '.' the key would replace.
        If (IsDigit(KeyAscii) Or IsControlKey(KeyAscii) Or (KeyAscii = 46 And InStr(txtFieldDecimal(Index).Text, ".") <= 0)) And KeyAscii <> 22 Then
            ' Do nothing - Digit inputted
        Else
            KeyAscii = 0

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtFieldMulti_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldMulti.TextChanged

        Dim Index As Short = txtFieldMulti.GetIndex(eventSender)

        On Error GoTo TextChanged_Error

        ' The change reaches the edit item keyed by the textbox Tag and sets MyDataChanged only
        ' while mblnNotInEdit is False.
        If Not mblnNotInEdit Then

            status(GLL("STAT_CACHING_CHANGES", Nothing), False, False, False)

            mclnCurrentEdit(txtFieldMulti(Index).Tag).value = Me.txtFieldMulti(Index).Text
            MyDataChanged = True
        End If

        status("", False, False, False)
        Exit Sub
TextChanged_Error:

        ' A handler result of 4 retries the failing statement; any other result clears the status
        ' and exits.
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
            Case 4
                Resume
        End Select

        status("", False, False, False)

    End Sub
    Public Sub ApplyEdits()
        ' Runs the same path as clicking the update button.
        cmdUpdate_Click(cmdUpdate, New System.EventArgs())
    End Sub
    Public Function EvdaviaErrorHandler(ByRef lngNumber As Integer, ByRef strSource As String, ByRef strDescription As String, ByRef strHelpFile As String, ByRef strHelpContext As String, Optional ByVal AttemptToLogError As Boolean = True) As Integer

        Return AppEventErrorHandler(lngNumber, strSource, strDescription, strHelpFile, strHelpContext, AttemptToLogError)

    End Function
    ''' <summary>
    ''' Makes this form behave modally without ShowDialog: it is hidden, restyled, centred over the
    ''' caller and shown, and then the caller is disabled. ModalCallBack undoes the disabling. The
    ''' function returns Nothing.
    ''' </summary>
    Public Function ModalShow(ByRef Caller As Form, Optional ByRef UpdateControl As Object = Nothing, Optional ByVal HideControlBox As Boolean = True, Optional ByVal HideMaxButton As Boolean = True, Optional ByVal HideMinButton As Boolean = True)

        Hide()


        'Set the parent form the control that called this modeless object for callback
        'purposes, ie update not any other methods
        ParentFormCaller = Caller
        ParentFormUpdateControl = UpdateControl

        If HideControlBox Then
            modControlBox.HideControlBoxMenu(Handle.ToInt32, modControlBox.eControlBoxItems.SC_CLOSE)
        End If

        ModalShow = Nothing

        Dim lngStyle As Integer

        ' Each option clears its bit with And Not and leaves the other style bits as they were.
        lngStyle = GetWindowLongPtr(Handle, GWL_STYLE)

        If HideMinButton Then
            lngStyle = lngStyle And (Not WS_MINIMIZEBOX)
        End If
        If HideMaxButton Then
            lngStyle = lngStyle And (Not WS_MAXIMIZEBOX)
        End If
        If HideControlBox Then
            lngStyle = lngStyle And (Not WS_SYSMENU) ' Remove the system menu (so the control box won't show)
        End If

        lngStyle = SetWindowLongPtr(Handle, GWL_STYLE, lngStyle)

        Refresh()

        VB6.SetDefault(cmdOK, True)

        CentreFormOverForm(Me, Caller)


        MyBase.Show()

        BringToFront()
        ' The caller is activated before this form, so focus ends on this form.
        Caller.Activate()

        Activate()

        ' Disabled last, after this form is visible; the caller stays disabled until ModalCallBack
        ' runs.
        Caller.Enabled = False


    End Function

    Public Function ModalCallBack(ByRef Caller As Form, ByVal PassBack As Object) As Boolean

        '    move menu back up from drop down
        Dim ctrlParent As frmIxsaNixAdmin

        ctrlParent = TryCast(Caller, frmIxsaNixAdmin)
        ' Any caller is re-enabled. Only a caller that is an frmIxsaNixAdmin is refreshed,
        ' focused and has its menu moved.
        If Not Caller Is Nothing Then
            ' Any caller is re-enabled, but only an frmIxsaNixAdmin caller is refreshed, given
            ' explorer focus and has its menu moved up.
            Caller.Enabled = True
        End If
        If Not Caller Is Nothing AndAlso Not ctrlParent Is Nothing Then
            ctrlParent.mnuRefresh_Click(Me, New System.EventArgs())
            ctrlParent.lstExplore.Focus()
            ctrlParent.ResetPreCloseFlagsOnClose = True

            ctrlParent.LateMoveMenuUp()

        End If
    End Function


    ''' <summary>
    ''' Created once on first use with its handler attached once, so repeated LateMoveMenuUp calls
    ''' restart the same timer without stacking handlers.
    ''' </summary>
    Public tmrMoveMenuUp As Timer

    Public Sub LateMoveMenuUp()
        If tmrMoveMenuUp Is Nothing Then
            tmrMoveMenuUp = New Timer()

            tmrMoveMenuUp.Interval = 10

            AddHandler tmrMoveMenuUp.Tick, AddressOf tmrMoveMenuUp_Tick
        End If

        tmrMoveMenuUp.Start()
    End Sub

    Private Sub tmrMoveMenuUp_Tick(sender As Object, e As EventArgs)
        ' Stopped first so each Start produces a single tick.
        tmrMoveMenuUp.[Stop]()

        ' Moves the menu only when the ribbon is in use and its active menu bar is visible.
        If Not IsRibbonAsOpposedToOldToolbarInUse() Then Return

        If CommandBars.ActiveMenuBar IsNot Nothing AndAlso CommandBars.ActiveMenuBar.Visible Then
            MoveMenuUp()
        End If
    End Sub


    ''' <summary>
    ''' Counts the object in the item's Tag(0) plus its Parent chain: no parent gives 1, a parent
    ''' with no parent gives 2.
    ''' </summary>
    Private Function GetNodeLevel(ByRef Item As System.Windows.Forms.ListViewItem) As Short
        Dim oX As Object

        oX = Item.Tag(0)
        GetNodeLevel = 1

        While Not oX.Parent Is Nothing
            oX = oX.Parent

            GetNodeLevel = GetNodeLevel + 1
        End While

    End Function
    ''' <summary>The index of the explorer's selected entry, -1 when none is selected.</summary>
    Private Function GetExplorerSelectedItemIndex() As Integer
        If lstExplore.SelectedItems.Count = 0 Then Return -1
        Return lstExplore.SelectedItems(0).Index
    End Function

End Class
