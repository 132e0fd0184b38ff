' Launches a report or report group in a separate executable with a built command line, and
' handles the explorer form's menu commands and edit-field change events. msubRun checks the
' concurrent-run limit, resolves what to run, asserts permissions, optionally asks for a sample
' size, assembles the switches, shells the process and registers it with mdiMain's process
' monitor. The edit handlers copy control contents into the mclnCurrentEdit item indexed by the
' control's Tag and set MyDataChanged, unless mblnNotInEdit is True. Most handlers set status text
' and route errors to AppEventErrorHandler, where Retry resumes the failing statement.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports PLLIB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form
	Public ToolTip1 As ToolTip
	''' <summary>
	''' When True, the change handlers below skip caching, so edits to controls are not copied into
	''' mclnCurrentEdit.
	''' </summary>
	Private mblnNotInEdit As Boolean
	''' <summary>
	''' Offset advanced by 20 after each launch and reset to 0 once it passes 200, so it cycles 0,
	''' 20, ..., 200, 0.
	''' </summary>
	Private dw As Integer

	''' <summary>
	''' With neither oRep nor oRepGroup, runs the focused explorer item as a report;
	''' AbortBatchIfNoData only affects group runs.
	''' </summary>
	Public Sub msubRun(ByVal LimitRows As Boolean, Optional ByRef oRep As PLLIB.IBrowsable = Nothing, Optional ByRef oRepGroup As PLLIB.IBrowsable = Nothing, Optional ByVal AbortBatchIfNoData As Boolean = True)
		Dim vntSample As Object
		Dim blnExcelLink As Boolean
		Dim moRep As CXLentReport
		On Error GoTo ErrHandler
		Dim oRun As PLLIB.IBrowsable
		Dim lngProcID As Integer
		Dim lngTop As Integer
		Dim lngLeft As Integer
		Dim strCmd As String
		Dim lngRunning As Integer

		' Refuses a new run once the running count reaches glngConcurrentRun; with a limit of 3
		' and 3 running, MAX_RUN_EXCEED receives both numbers.
		lngRunning = mdiMain.RunningReportCount
		If lngRunning >= glngConcurrentRun Then
			GLOB.AXLentAdmin.Errors("MAX_RUN_EXCEED").RaiseMe(New Object() {glngConcurrentRun, lngRunning})
		End If

		Dim strSwitch As String
		' A group takes precedence if both are passed; groups use -G when AbortBatchIfNoData is
		' True, otherwise -B, and reports use -R.
		If oRep Is Nothing And oRepGroup Is Nothing Then
			status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
			moRep = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
			oRun = moRep
			strSwitch = "-R"
		ElseIf Not oRepGroup Is Nothing Then
			oRun = oRepGroup
			strSwitch = CStr(IIf(AbortBatchIfNoData, "-G", "-B"))
		Else
			oRun = oRep
			moRep = oRep
			strSwitch = "-R"
		End If

		Dim strExe As String
		Dim eMode As CXLentRoot.eOutputMode
		Dim lngPID As Integer
		' Reports and groups are checked against different pairs of secured actions; only reports
		' get pre-run assertions and the Excel-link test, so blnExcelLink stays False for groups.
		If strSwitch = "-R" Then
			XCast.CastIPermissionCheck(oRun).AssertPermissionCheck(New Object() {CType(10101, eSecuredActions), CType(10107, eSecuredActions)}, -1)
			moRep.PreRunAssertions(True, False)
			blnExcelLink = moRep.IsExcelLinkReport()
		ElseIf strSwitch = "-B" Or strSwitch = "-G" Then
			XCast.CastIPermissionCheck(oRun).AssertPermissionCheck(New Object() {CType(10201, eSecuredActions), CType(10206, eSecuredActions)}, -1)
		End If

		eMode = XCast.CastXRoot(moIxsaNixRootNode).OutPutMode

		lngTop = GetWindowAbsoluteTop(mdiMain.picShellProcs.Handle.ToInt32) + dw
		lngLeft = GetWindowAbsoluteTop(mdiMain.picShellProcs.Handle.ToInt32)
		lngTop = 0
		lngLeft = 0

		' Fixed sizes plus a "specify" entry are offered; a Nothing choice ends the run silently,
		' and a custom entry must be numeric and within 0 to 9999, so "250.6" becomes 251 through
		' CInt.
		If LimitRows Then
			vntSample = New Object() {1, 10, 50, 100, 500, 1000, GLL("SPECIFY_LABEL", Nothing)}
			vntSample = GetSelectedPopup(vntSample, False, GLL("SAMPLE_SIZE_LABEL", Nothing), Me, 0, False, 3)
			If IsNothing(vntSample(0)) Then
				Exit Sub
			End If
			If IsNumeric(vntSample(0)) Then
				vntSample = CInt(vntSample(0))
			ElseIf vntSample(0) = GLL("SPECIFY_LABEL", Nothing) Then
				vntSample = InputBox(GLL("SPECIFY_SAMPLE_SIZE", Nothing), GLL("HEAD_SAMPLE_SIZE", Nothing), "1000")
				If Not IsNumeric(Trim(vntSample)) Then
					GLOB.AXLentAdmin.Errors("SAMPLE_NOT_NUMERIC").RaiseMe()
				ElseIf CDbl(Trim(vntSample)) < 0 Or CDbl(Trim(vntSample)) > 9999 Then
					GLOB.AXLentAdmin.Errors("SAMPLE_OUT_OF_RANGE").RaiseMe()
				Else
					vntSample = CInt(CDbl(Trim(vntSample)))
				End If
			End If
		End If

		status(GLL("STAT_SHELL_REP", Nothing), False, False, False)
		' The login seed is created from the workstation, this process's id and the object ID
		' before the executable starts, and the command takes the form exe plus switch and ID,
		' such as "-R42".
		strExe = GetEvdaviaEXEPAth()
		lngPID = Math.Abs(GetProcessID(Me.Handle.ToInt32))
		CreateShellLoginSeed(GetWorkstationName(), lngPID, CInt(CStr(oRun.ID)))
		strCmd = WrapPath(My.Application.Info.DirectoryPath) & strExe & " " & strSwitch & CStr(oRun.ID)
		' Only with the process monitor on does the child get the picShellProcs handle and the -T
		' and -L values.
		If GSesh("ProcessMonitorOff") = 0 Then
			strCmd = strCmd & " -H" & mdiMain.picShellProcs.Handle.ToInt32 & " -T" & lngTop & " -L" & lngLeft
		End If
		' Appends -S with the sample size, -D when tracing or else -Z for the SQL-debug and
		' ETL-debug modes, -X for RenderScreen or list-view modes, and always -A with this
		' process's id.
		strCmd = strCmd & IIf(LimitRows, " -S" & CStr(vntSample), "") & IIf(Tracing, " -D ", IIf(eMode = CXLentRoot.eOutputMode.eExcelSQLDebug Or eMode = CXLentRoot.eOutputMode.eListViewSQLDebug Or eMode = CXLentRoot.eOutputMode.eETLDebugMode, " -Z ", "")) & IIf(GSesh("RenderScreen") Or eMode = CXLentRoot.eOutputMode.eListView Or eMode = CXLentRoot.eOutputMode.eListViewSQLDebug, " -X ", "") & " -A" & CStr(lngPID)
		strCmd &= GetPastelPartnerCmd()
		strCmd &= GetAutoConnectCmd()
		strCmd &= GetEvolutionCmd()
		strCmd &= GetSecurityCmd()
		strCmd &= GetVIPPayrollCmd()
		strCmd &= GetRowMaskCmd()
		strCmd &= GetTenantCmd(False)

		' Tracing puts the full command on the clipboard and shows it before launch.
		If Tracing Then
			status(strCmd, False, False, False)
			My.Computer.Clipboard.SetText(strCmd)
			modMain.MsgBox(strCmd, MsgBoxStyle.Information, "Debug : ShellCmd on Clipboard", "", 0)
		End If

		' The running timer is paused during launch; the error handler also re-enables it so a
		' failure does not leave it off.
		mdiMain.tmrRunning.Enabled = False
		If Not blnExcelLink Then
			If GSesh("ProcessMonitorOff") = 0 Then
				mdiMain.picShellProcs.Visible = True
			End If
		End If

		' Wait is False, so Shell returns the new process id at once instead of blocking.
		lngProcID = Shell(strCmd, AppWinStyle.NormalNoFocus, False)

		status(GLL("STAT_YIELD_OS", Nothing), False, False, False)
		' After about a second, focus is brought back to this application's window.
		DelaySleep(1000, True, 100)
		AppActivate(GetProcessID(Me.Handle.ToInt32))
		mdiMain.tmrRunning.Enabled = True

		status(GLL("STAT_NOTIFY_PM", Nothing), False, False, False)
		' The last argument is True except for Excel-link reports, matching whether picShellProcs
		' was made visible.
		If GSesh("ProcessMonitorOff") = 0 Then
			mdiMain.AddProcess(lngProcID, oRun.Name, GetProcessHandle(lngProcID), Not blnExcelLink)
		End If

		' Steps the shared offset for the next launch.
		dw = dw + 20
		If dw > 200 Then
			dw = 0
		End If

		status("", False, False, False)
		Exit Sub

ErrHandler:
		' Retry re-executes the failing statement; any other answer restores the timer and clears
		' the status.
		If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
			Resume
		End If
		mdiMain.tmrRunning.Enabled = True
		status("", False, False, False)
	End Sub

	''' <summary>
	''' Link-report events are mapped onto this form: refresh, enable or disable the whole form, and
	''' show status text.
	''' </summary>
	Private Sub mobjLinkReport_RequestGUIRefresh()
		mnuRefresh_Click(mnuRefresh, New System.EventArgs())
	End Sub

	Private Sub mobjLinkReport_RequestParentGUIDisable()
		Me.Enabled = False
	End Sub

	Private Sub mobjLinkReport_RequestParentGUIEnable()
		Me.Enabled = True
	End Sub

	Private Sub mobjLinkReport_UserStatus(ByVal message As String)
		status(message, False, False, False)
	End Sub

    ''' <summary>
    ''' Same run path as a full run, but msubRun first prompts for a row sample.
    ''' </summary>
    Public Sub mnuSample_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuSample.Click
        msubRun(True)
    End Sub

    ''' <summary>
    ''' Builds the focused report's SQL and shows it in a new, non-modal frmInfo window.
    ''' </summary>
    Public Sub mnuSQL_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuSQL.Click
        Dim moRep As CXLentReport
        Dim strSQL As String
        On Error GoTo ErrHandler
        Dim frmTemp As frmInfo

        status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
        moRep = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)

        status(GLL("STAT_BUILD_SQL", Nothing), False, False, False)
        strSQL = moRep.GetSQL(-1, "", "", "SQL", False, Nothing, True, True)

        status(GLL("STAT_BUILD_INF_WIN", Nothing), False, False, False)
        frmTemp = New frmInfo
        frmTemp.txtInfo.Text = strSQL

        status(GLL("STAT_PREV_SQL", Nothing), False, False, False)
        frmTemp.Show()

        status("", False, False, False)
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        status("", False, False, False)
    End Sub

    Public Sub mnuSwitchMetaData_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuSwitchMetaData.Click
        On Error GoTo ErrHandler
        SwitchMetaData()
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' Forwards to the mnuCustomX item with the same control-array index.
    ''' </summary>
    Public Sub mnuToolsX_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuToolsX.Click
        Dim index As Short = mnuToolsX.GetIndex(eventSender)
        mnuCustomX_Click(mnuCustomX.Item(index), New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Clears the focused report's output template after a permission check and user confirmation.
    ''' </summary>
    Public Sub mnuUnAssignTemplate_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuUnAssignTemplate.Click

        Dim moCurrentNode As PLLIB.IBrowsable
        Dim moRep As CXLentReport
        Dim moReq As IEditable
        Dim mcol As Collection
        Dim mfld As Cfield

        On Error GoTo ErrHandler

        status(GLL("STAT_SEEK_OBJ", Nothing), False, False, False)
        moRep = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)

        XCast.CastIPermissionCheck(moRep).AssertPermissionCheck(New Object() {CType(10101, eSecuredActions), CType(10110, eSecuredActions)}, -1)

        moCurrentNode = moRep
        moReq = moRep

        ' The prompt shows the report name and its current output_template value read from the raw
        ' recordset.
        If GLOB.AXLentAdmin.AskYesNoQuestion("UNASSIGN_TEMPLATE", New Object() {moCurrentNode.Name, CType(moCurrentNode.RawData, ADOR._Recordset).Fields("output_template").Value}, "") = vbYes Then

            status(GLL("STAT_UPDATE_REP", Nothing), False, False, False)
            mcol = moReq.EditFields

            mfld = mcol.Item("output_template")
            mfld.Value = ""

            ' A fresh collection holding only the blanked field is passed, so Update receives just
            ' output_template.
            mcol = New Collection
            mcol.Add(mfld, "output_template")

            moReq.Update(mcol)

        End If

        status("", False, False, False)

        ' Refresh runs whether or not the user confirmed.
        mnuRefresh_Click(mnuRefresh, New EventArgs)
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        status("", False, False, False)

    End Sub

    ''' <summary>
    ''' Unlocking delegates to ToggleReportLockStatus with False.
    ''' </summary>
    Public Sub mnuUnLock_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuUnLock.Click
        On Error GoTo ErrHandler

        status(GLL("STAT_UNLOCK_REP", Nothing), False, False, False)

        ToggleReportLockStatus(False)

        status("", False, False, False)
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        status("", False, False, False)

    End Sub

    ''' <summary>
    ''' The window menus arrange mdiMain's MDI children: cascade, horizontal tile or vertical tile.
    ''' </summary>
    Public Sub mnuWCascade_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuWCascade.Click
        Call mdiMain.LayoutMdi(System.Windows.Forms.MdiLayout.Cascade)
    End Sub

    Public Sub mnuWTileH_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuWTileH.Click
        Call mdiMain.LayoutMdi(System.Windows.Forms.MdiLayout.TileHorizontal)
    End Sub

    Public Sub mnuWTileV_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuWTileV.Click
        Call mdiMain.LayoutMdi(System.Windows.Forms.MdiLayout.TileVertical)
    End Sub

    ''' <summary>
    ''' Reads the chosen file path from the control's tooltip and checks its size against the
    ''' field's Length before storing the path.
    ''' </summary>
    Private Sub picField_Change(ByRef Index As Short)
        Dim lngLength As Integer
        Dim strPath As String
        On Error GoTo ErrHandler

        If mblnNotInEdit = False Then

            status(GLL("STAT_CACHING_CHANGES", Nothing), False, False, False)
            strPath = ToolTip1.GetToolTip(picField.Item(Index))

            lngLength = FileLen(strPath)
            ' With a Length of 65536 and a 70000-byte file, PICTURE_SIZE_EXCEED gets "65,536";
            ' otherwise the field value becomes the path.
            If lngLength > mclnCurrentEdit.Item(CInt(picField.Item(Index).Tag)).Length Then
                GLOB.AXLentAdmin.Errors("PICTURE_SIZE_EXCEED").RaiseMe(New Object() {VB6.Format(mclnCurrentEdit.Item(CInt(picField.Item(Index).Tag)).Length, "###,###,###,###")})
            Else
                mclnCurrentEdit.Item(CInt(picField.Item(Index).Tag)).value = strPath

                MyDataChanged = True
            End If

            ToolTip1.SetToolTip(picField.Item(Index), "")

        End If
        status("", False, False, False)
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        status("", False, False, False)
    End Sub

    Private Sub RichTextBox1_Change()

    End Sub

    ''' <summary>
    ''' Stores the RTF markup of the control, whereas rtfFieldMulti stores plain Text.
    ''' </summary>
    Private Sub rtfField_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles rtfField.TextChanged
        Dim Index As Short = rtfField.GetIndex(eventSender)
        On Error GoTo ErrHandler

        If mblnNotInEdit = False Then

            status(GLL("STAT_CACHING_CHANGES", Nothing), False, False, False)
            mclnCurrentEdit.Item(CInt(rtfField.Item(Index).Tag)).value = rtfField.Item(Index).Rtf

            MyDataChanged = True

        End If

        status("", False, False, False)
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' Errors from CoverText are ignored.
    ''' </summary>
    Private Sub rtfField_Enter(eventSender As Object, eventArgs As EventArgs) Handles rtfField.Enter
        Dim Index As Short = rtfField.GetIndex(eventSender)
        On Error Resume Next

        CoverText(rtfField.Item(Index))

    End Sub

    Private Sub rtfFieldMulti_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles rtfFieldMulti.TextChanged
        Dim Index As Short = rtfFieldMulti.GetIndex(eventSender)
        On Error GoTo ErrHandler

        If mblnNotInEdit = False Then

            status(GLL("STAT_CACHING_CHANGES", Nothing), False, False, False)
            mclnCurrentEdit.Item(CInt(rtfFieldMulti.Item(Index).Tag)).value = rtfFieldMulti.Item(Index).Text

            MyDataChanged = True

        End If

        status("", False, False, False)
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' On entry the control grows to reach the bottom of fraEdit, only when its top lies above that
    ''' bottom.
    ''' </summary>
    Private Sub rtfFieldMulti_Enter(eventSender As Object, eventArgs As EventArgs) Handles rtfFieldMulti.Enter
        Dim Index As Short = rtfFieldMulti.GetIndex(eventSender)
        Dim dblDifference As Integer

        dblDifference = (VB6.PixelsToTwipsY(fraEdit.Height) - VB6.PixelsToTwipsY(rtfFieldMulti.Item(Index).Top))
        If dblDifference > 0 Then
            rtfFieldMulti.Item(Index).Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(fraEdit.Height) - VB6.PixelsToTwipsY(rtfFieldMulti.Item(Index).Top))
        End If

    End Sub

    ''' <summary>
    ''' On leaving, height returns to 375 twips.
    ''' </summary>
    Private Sub rtfFieldMulti_Leave(eventSender As Object, eventArgs As EventArgs) Handles rtfFieldMulti.Leave
        Dim Index As Short = rtfFieldMulti.GetIndex(eventSender)
        rtfFieldMulti.Item(Index).Height = VB6.TwipsToPixelsY(375)
    End Sub

    ''' <summary>
    ''' Moving over rtfReportInfo removes the underline from lblMore.
    ''' </summary>
    Private Sub rtfReportInfo_MouseMove(eventSender As Object, eventArgs As MouseEventArgs) Handles rtfReportInfo.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = (System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        lblMore.Font = VB6.FontChangeUnderline(lblMore.Font, False)
    End Sub

    ''' <summary>
    ''' The scroll value moves fraScroll up; txtEditBig is realigned to the txtField whose index is
    ''' in its Tag, so a field top of 300 with scroll 120 puts it at 180.
    ''' </summary>
    Private Sub scrProps_Change(ByVal newScrollValue As Integer)
        fraScroll.Top = -newScrollValue
        If txtEditBig.Visible = True Then

            txtEditBig.Top = txtField.Item(CShort(CInt(txtEditBig.Tag))).Top + fraScroll.Top

        End If
    End Sub
End Class
