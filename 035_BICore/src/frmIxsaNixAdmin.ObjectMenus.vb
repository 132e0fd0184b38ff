' Menu click handlers for an explorer-style admin form. Most handlers look up the object behind
' the focused or selected list row with GetBrowseableObjectFromTag, show a status message, act on
' the object through one of its interfaces (history, properties, move, paste, check, rename, run,
' make template), and then bring the list back in line. Errors go to LocalErr, where a result of 4
' from AppEventErrorHandler retries the failing statement and any other result clears the status
' bar. Child browser windows made by goIxsaNixFactory disable this form and keep a reference back
' to it. The three menu arrays dispatch by Tag through CallByName.
Imports PLLIB
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports Telerik.WinControls.UI
Imports System.Linq

Partial Friend Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Time of the last accepted Run click, used by mnuRun_Click to drop repeated clicks. It starts
	''' at the Date default, so the first click always passes the five-second test.
	''' </summary>
	Private mdtLastTimeRunPressed As Date
	
#Region "Public declarations "
	''' <summary>
	''' Set on child browsers opened from the history and properties handlers so that they point
	''' back to the form that opened them.
	''' </summary>
	Public InstantiatingForm As System.Windows.Forms.Form
#End Region
	
#Region "Form and menu x-refs "
	
	''' <summary>
	''' Declared WithEvents, so the report's events are wired to this form while the field holds it.
	''' mnuMakeTemplate_Click fills it and clears it on both the success path and the error path.
	''' </summary>
	Private WithEvents mobjLinkReport As CXLentReport
#End Region
	
	''' <summary>
	''' Works on the first selected row of the control that has focus, not on lstExplore's focused
	''' item, so mctrlWithFocus must be a ListView with a selection. Otherwise the cast or Item(0)
	''' fails and control goes to LocalErr.
	''' </summary>
	Public Sub mnuHistory_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHistory.Click
		On Error GoTo LocalErr
		Dim lfrmHistory As frmIxsaNixAdmin
		
		status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
		
		Dim oReport As CXLentReport = GetBrowseableObjectFromTag(CType(mctrlWithFocus, System.Windows.Forms.ListView).SelectedItems.Item(0).Tag, True)
' Asserts the proxy and schedule permissions on the report before any instances are loaded. If the
' check fails, the instance load and the browser are skipped.
CBSecure: XCast.CastIPermissionCheck(oReport).AssertPermissionCheck(New Object() {eSecuredActions.eProxy, eSecuredActions.eSchedule}, -1)
		
		Dim objInstance As IBrowsable = New CXLentInstance
		
		' Parent is assigned before Refresh so that the refresh loads this report's instances.
		objInstance.Parent = oReport
		objInstance.Refresh()
		If objInstance.NoData = False Then
			
			' The history browser copies this window's state and size, converted from pixels to
			' the twips the factory takes.
			lfrmHistory = modIxsaNixAdmin.goIxsaNixFactory.GetIxsaNixBrowser(objInstance, enumModes.eHistory, Me.WindowState, VB6.PixelsToTwipsX(Me.Width), VB6.PixelsToTwipsY(Me.Height), "", "", False, -1, False)
			' This form stays disabled while the child is shown. The child holds it as both
			' ParentFormCaller and InstantiatingForm.
			Me.Enabled = False
			lfrmHistory.HideMenuCompletely()
			lfrmHistory.ParentFormCaller = Me
			lfrmHistory.InstantiatingForm = Me
		Else
			' With no instances, no browser opens and the NO_INSTANCES error is raised with the
			' report's name.
			GLOB.AXLentAdmin.Errors.Item("NO_INSTANCES").RaiseMe(UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oReport).Name)
		End If
TidyUpAndExit: lfrmHistory = Nothing
		
		status("", False, False, False)
		Exit Sub
LocalErr: 
		' A result of 4 resumes at the statement that failed, so the whole step is retried. Any
		' other result falls through and clears the status bar.
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	Public Sub mnuLibInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLibInfo.Click
		Dim vForceAdmin As Object
		
		' Passes False to the client library check and does nothing else.
		Call modIxsaNixAdmin.CheckClientLibs(False)
		
	End Sub
	
	Public Sub mnuLock_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLock.Click
		On Error GoTo LocalErr
		status(GLL("STAT_LOCKING", Nothing), False, False, False)
		
		' True is passed to lock the report; the status message is shown before the call and
		' cleared after it.
		Call ToggleReportLockStatus(True)
		
TidyUpAndExit: 
		status("", False, False, False)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	''' <summary>
	''' Dispatcher for the menu array. The clicked item's Tag plus "_Click" names the handler that
	''' is called by late binding with the same sender and args. For example, a Tag of "mnuRename"
	''' calls mnuRename_Click. Targets must stay Public with this signature, and a Tag with no
	''' matching method raises an error into LocalErr.
	''' </summary>
	Public Sub mnuMainEditX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMainEditX.Click
		Dim index As Short = mnuMainEditX.GetIndex(eventSender)
		On Error GoTo LocalErr
		CallByName(Me, mnuMainEditX.Item(index).Tag & "_Click", CallType.Method, eventSender, eventArgs)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
	End Sub
	
	''' <summary>
	''' Same Tag-based dispatch as mnuMainEditX_Click, for the Help menu array.
	''' </summary>
	Public Sub mnuMainHelpX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMainHelpX.Click
		Dim index As Short = mnuMainHelpX.GetIndex(eventSender)
		On Error GoTo LocalErr
		CallByName(Me, mnuMainHelpX.Item(index).Tag & "_Click", CallType.Method, eventSender, eventArgs)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
	End Sub
	
	''' <summary>
	''' Same Tag-based dispatch as mnuMainEditX_Click, for the Report menu array.
	''' </summary>
	Public Sub mnuMainReportX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMainReportX.Click
		Dim index As Short = mnuMainReportX.GetIndex(eventSender)
		On Error GoTo LocalErr
		CallByName(Me, mnuMainReportX.Item(index).Tag & "_Click", CallType.Method, eventSender, eventArgs)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
	End Sub
	
	''' <summary>
	''' Builds a template from the report on lstExplore's focused row. The success message appears
	''' only when MakeTemplate returns True.
	''' </summary>
	Public Sub mnuMakeTemplate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMakeTemplate.Click
		Dim lstrReportTemplate As Object
		On Error GoTo LocalErr
		Dim sError As String
		Dim iError As Integer
		Dim sSource As String
		Dim sHelpFile As String
		Dim sHelpContext As String
		
		mobjLinkReport = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
		If Not mobjLinkReport Is Nothing Then
			' Gives the report this form as its signal UI before MakeTemplate runs.
			UpgradeSupport.PLLIBICast_definst.CastXSignalUI(mobjLinkReport).UI = Me
			With mobjLinkReport
				If .MakeTemplate(lstrReportTemplate) Then
					' A failed activation of the main window is ignored for this one call, and the
					' handler then goes back to LocalErr.
					On Error Resume Next
					AppActivate(My.Forms.mdiMain.Text)
					On Error GoTo LocalErr
					'UPGRADE_WARNING: Couldn't resolve default property of object lstrReportTemplate. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					MsgBox(GLOB.AXLentAdmin.Messages.Item("CREATE_TEMPLATE_SUCCESS").Value, vbInformation, MsgHeadCompleteSuccess, "", 0)
				End If
			End With
			mobjLinkReport = Nothing
		End If
		
		Exit Sub
LocalErr: 
		' The error details are copied first because the cleanup calls below may change Err before
		' it is reported.
		sError = Err.Description
		iError = Err.Number
		sSource = Err.Source
		
		' Cleanup after a failure part-way through: re-enable the form, reset the progress bar and
		' release Excel through the factory.
		If Not (Me.Enabled) Then
			Me.Enabled = True
		End If
		
		Progress(-1, 100, 1, "", True)
		
		goIxsaNixFactory.ReleaseExcel()
		
		Select Case modErrorHandler.AppEventErrorHandler(iError, sSource, sError, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		mobjLinkReport = Nothing
		
		status("", False, False, False)
	End Sub
	
	''' <summary>
	''' Moves the object on the focused row. When Move returns True, the row and its expanded
	''' children leave the list and focus goes to the row above. For example, removing index 3
	''' focuses index 2, and removing index 0 focuses the new index 0.
	''' </summary>
	Public Sub mnuMove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMove.Click
		On Error GoTo LocalErr
		Dim i As Integer
		
		status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
		
		' The object must implement IMoveable, or the assignment fails into LocalErr.
		Dim oMoveable As IMoveable = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
		If oMoveable.Move Then
			status(GLL("STAT_REMOVING_CHILDREN", Nothing), False, False, False)
			' Children are collapsed first so that their rows do not stay behind after the parent
			' row is removed.
			DeExplode(lstExplore.FocusedItem)
			
			status(GLL("STAT_MOVING", Nothing), False, False, False)
			i = lstExplore.FocusedItem.Index
			lstExplore.Items.RemoveAt(lstExplore.FocusedItem.Index)
			' If the list is now empty, Items.Item(0) fails and control goes to LocalErr.
			lstExplore.FocusedItem = lstExplore.Items.Item(Math.Max(i - 1, 0))
			lstExplore_ItemClick(lstExplore.FocusedItem)
		End If
		oMoveable = Nothing
TidyUpAndExit: 
		status("", False, False, False)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	''' <summary>
	''' Does nothing with no focused row or on the last row. Otherwise it focuses and selects the
	''' next row, and ItemClick refreshes the views for it.
	''' </summary>
	Public Sub mnuMoveNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMoveNext.Click
		If Not lstExplore.FocusedItem Is Nothing Then
			If lstExplore.FocusedItem.Index < lstExplore.Items.Count - 1 Then
				lstExplore.FocusedItem = lstExplore.Items.Item(lstExplore.FocusedItem.Index + 1)
				lstExplore.FocusedItem.Selected = True
				lstExplore_ItemClick(lstExplore.FocusedItem)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Mirror of mnuMoveNext_Click, stopping at index 0.
	''' </summary>
	Public Sub mnuMovePrevious_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuMovePrevious.Click
		If Not lstExplore.FocusedItem Is Nothing Then
			If lstExplore.FocusedItem.Index > 0 Then
				lstExplore.FocusedItem = lstExplore.Items.Item(lstExplore.FocusedItem.Index - 1)
				lstExplore.FocusedItem.Selected = True
				lstExplore_ItemClick(lstExplore.FocusedItem)
			End If
		End If
	End Sub
	
	Public Sub mnuOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpen.Click
		On Error GoTo LocalErr
		
		status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
		
		Dim oBrowsable As IBrowsable = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
		status(GLL("STAT_OPENING", Nothing), False, False, False)
' The object must cast to an instance; OOpen is called on it directly.
CBSecure: XCast.CastXInstance(oBrowsable).OOpen()
		
		status("", False, False, False)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	''' <summary>
	''' Opens the focused item by simulating a double-click.
	''' </summary>
	Public Sub mnuOpenExplore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpenExplore.Click
		Dim litems As Integer
		Dim lintnewitems As Integer
		
		lstExplore.Focus()
		
		litems = lstExplore.Items.Count()
		
		lstExplore_DoubleClick(lstExplore, New System.EventArgs())
		
		lintnewitems = lstExplore.Items.Count()
		
		' A drop in row count means the double-click collapsed an item that was already open, so
		' it is repeated to open it again. For example, 10 rows fall to 7 after the collapse, and
		' a second double-click brings them back.
		If lintnewitems < litems Then
			lstExplore_DoubleClick(lstExplore, New System.EventArgs())
		End If
	End Sub
	
	Public Sub mnuParse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuParse.Click
		On Error GoTo LocalErr
		Dim oMsg As IMessage
		Dim vParentTypeName As Object
		
		Dim sError As String
		Dim iError As Integer
		Dim sSource As String
		Dim sHelpFile As String
		Dim sHelpContext As String
		Dim lstrTitle As String
		
		status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
		
		Dim oBrowse As IBrowsable = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
		
		status(GLL("STAT_PARSING", Nothing), False, False, False)
		' Parse returns an empty string when the check passes; any other text is shown as the
		' failure message.
		sError = UpgradeSupport.PLLIBICast_definst.CastXParseable(oBrowse).Parse()
		
		' Mandatory fields are checked whatever Parse returned, with the object's own assertions
		' when it uses them and the shared check otherwise.
		If TypeOf oBrowse Is IExposeMandatoryFields Then
			With CType(oBrowse, _IExposeMandatoryFields)
				If .UsesCustomMandatoryAssertions Then
					.CustomMandatoryAssertions()
				Else
					modIxsaNixAdmin.AssertMandatoryFields(oBrowse, False)
				End If
			End With
		End If
		
		If sError <> "" Then
			MsgBox(sError, vbInformation, MsgHeadCheckFailed, "", 0)
		Else
			lstrTitle = GLL("CHECK_SUCCEEDED", New Object() {oBrowse.TypeName, oBrowse.Name})
			MsgBox(lstrTitle, vbInformation, GLL("HEAD_SUCCESS", Nothing), "", 0)
		End If
		
TidyUpAndExit: status("", False, False, False)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	Public Sub mnuPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPaste.Click
		On Error GoTo LocalErr
		Dim oPasteInto As IPasteInto, oPasted As Object
		
		status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
		
		oPasteInto = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
' moCopyInstructs holds the last copy; the target decides whether it accepts it before anything is
' pasted.
TryPaste: If oPasteInto.CanPasteThis(moCopyInstructs) Then
			status(GLL("STAT_PASTING", Nothing), False, False, False)
			oPasted = oPasteInto.Paste(moCopyInstructs)
			' Adds the pasted object to the list under the target.
			SyncGUIAfterAdd(oPasted, oPasteInto)
		End If
		oPasteInto = Nothing
		
TidyUpAndExit: status("", False, False, False)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	Public Sub mnuProperties_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProperties.Click
		On Error GoTo LocalErr
		Dim oProp As IBrowsable
		Dim oChildOf As Object
		Dim lfrmProp As frmIxsaNixAdmin
		
		Dim sError As String
		Dim iError As Integer
		Dim sSource As String
		Dim sHelpFile As String
		Dim sHelpContext As String
		
		status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
		
		' Falls back to lstExplore when no control has focus yet.
		If mctrlWithFocus Is Nothing Then
			mctrlWithFocus = lstExplore
		End If
		
		oProp = GetBrowseableObjectFromTag(CType(mctrlWithFocus, ListView).SelectedItems.Item(0).Tag, True)
		' Report entities get a taller property window, 7700 twips against 6500, with the same
		' 6100 width and window state 0.
		If TypeOf oProp Is CXLentRptEntity Then
			lfrmProp = goIxsaNixFactory.GetIxsaNixBrowser(oProp, enumModes.ePropertyView, 0, 6100, 7700, "", "", False, -1, False)
		Else
			lfrmProp = goIxsaNixFactory.GetIxsaNixBrowser(oProp, enumModes.ePropertyView, 0, 6100, 6500, "", "", False, -1, False)
		End If

		lfrmProp.Cursor = Cursors.Arrow
		lfrmProp.HideMenuCompletely()
		' As with history, this form is disabled and the child holds references back to it.
		Me.Enabled = False
		
		lfrmProp.ParentFormCaller = Me
		lfrmProp.InstantiatingForm = Me
		lfrmProp = Nothing
		status("", False, False, False)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	Public Sub mnuProxy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuProxy.Click
		On Error GoTo LocalErr
		SetInternetProxySettings(Me)
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	''' <summary>
	''' Overload with no parameters, so code can ask for a refresh without event args.
	''' </summary>
	Public Sub mnuRefresh_Click()
		mnuRefresh_Click(mnuRefresh, New System.EventArgs())
	End Sub
	''' <summary>
	''' Refreshes the focused row and keeps its expanded state. It collapses the row, clicks it
	''' again, reassigns its icon, and then re-expands it from freshly fetched Children.
	''' </summary>
	Public Sub mnuRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRefresh.Click
		Dim oBrw As IBrowsable
		Dim lblnWasExpanded As Boolean
		
		If lstExplore.FocusedItem Is Nothing Then
			Exit Sub
		End If
		
		' Expansion is recorded before collapsing, because after DeExplode the row always reads as
		' collapsed.
		lblnWasExpanded = IsListViewItemExpanded(lstExplore.FocusedItem)
		If lblnWasExpanded = True Then
			DeExplode(lstExplore.FocusedItem)
		End If
		
		lstExplore_ItemClick(lstExplore.FocusedItem)
		
		'we re-assign the icon because the icon will, for example, change for a copied account,
		'when it is in alarm, whereas for it's source account it won't change when it enters (or returns from) alarm
		'the icon for a copied account can change too when it is restricted...or unrestricted, but the source
		oBrw = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
		AssignIcon(lstExplore.FocusedItem, oBrw, lstExplore.SmallImageList)
		
		If lblnWasExpanded = True Then
			Explode(oBrw.Children, lstExplore.FocusedItem, False)
		End If
		
	End Sub
	
	
	''' <summary>
	''' Reports are renamed with True and all other objects with False. The row text is then reset
	''' from the object's Name.
	''' </summary>
	Public Sub mnuRename_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRename.Click
		On Error GoTo LocalErr
		Dim oBrw As IBrowsable
		Dim oItem As System.Windows.Forms.ListViewItem
		
		oBrw = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
		oItem = lstExplore.FocusedItem
		If Not oItem Is Nothing Then
			status(GLL("STAT_RENAMING", Nothing), False, False, False)
			
			If TypeOf oBrw Is CXLentReport Then
				RenameObject(True)
			Else
				RenameObject(False)
			End If
			oItem.Text = oBrw.Name
			status("", False, False, False)
		End If
TidyUpAndExit: 
		Exit Sub
LocalErr: 
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
	
	''' <summary>
	''' Runs the focused objects through msubRun.
	''' </summary>
	Public Sub mnuRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRun.Click
		Dim lvarSelClientView As Object
		Dim lvarSelClient As Object
		
		On Error Resume Next
		
		' With glngConcurrentRun set to 1, a click within five seconds of the last accepted one is
		' dropped. For example, after a click at 10:00:00, a click at 10:00:03 (difference 3)
		' exits, and a click at 10:00:06 runs.
		If modIxsaNixAdmin.glngConcurrentRun = 1 Then
			If DateDiff(DateInterval.Second, mdtLastTimeRunPressed, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) _
			 < 5 Then Exit Sub
		End If
		
		' The time is recorded before the run starts and whatever the glngConcurrentRun setting,
		' so the window counts from the last accepted click.
		mdtLastTimeRunPressed = Now
		
		On Error GoTo 0
		
		On Error GoTo LocalErr
		
		'we may be running, but all these objects are instances
CBSecure0: Me.Enabled = False
		' The form is disabled for the length of the run so that no further clicks reach it.
		msubRun(False, Nothing, Nothing, True)
CBSecure1: Me.Enabled = True
		
TidyUpAndExit: 
		Exit Sub
LocalErr: 
		' The re-enable after msubRun is skipped on error, so the form is enabled here before the
		' handler reports the error.
		Me.Enabled = True
		
		
		Select Case modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
			Case 4 : Resume 
		End Select
		
		status("", False, False, False)
	End Sub
End Class
