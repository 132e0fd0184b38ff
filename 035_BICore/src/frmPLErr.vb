''' <summary>
''' Error dialog that shows a failed execution's description, error number, source, native error and
''' SQL state in text boxes, and offers copy, help and OK buttons plus two clickable links.
''' ShowModal blocks the caller by pumping messages until OK hides the form. Load sets default
''' links, and SetHyperlinks replaces the label link with a query built from the text boxes, so it
''' must run after they are filled. Key presses are passed to ActionKeyCode.
''' </summary>
Friend Class frmPLErr
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
		Dim sClipboard As String
		sClipboard = vbNullString
		
		' Five "label : value" lines, each ending in a newline, in the same order as the fields on
		' the form.
		sClipboard = sClipboard & lblDesc.Text & " : " & txtDesc.Text & vbNewLine & lblErrNum.Text & " : " & txtErrNum.Text & vbNewLine & lblSource.Text & " : " & txtSource.Text & vbNewLine & lblNativeErr.Text & " : " & txtNativeError.Text & vbNewLine & lblSQLState.Text & " : " & txtSQLState.Text & vbNewLine
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(sClipboard)
	End Sub
	
	
	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		' CLng raises an error if the label is not numeric, and this handler has no error trap.
		Dim sPage As String = GLOB.AXLentAdmin.GetLabel("REPORT_EXEC_ASSIST_PAGE", Nothing)
		HTMLHelp(0, GetHelpFilePathAndName(), HH_DISPLAY_TOPIC, CLng(sPage))
	End Sub
	
	''' <summary>
	''' Show is modeless, so the loop keeps the UI responsive and returns only once the form is no
	''' longer visible, normally after cmdOK hides it.
	''' </summary>
	Public Sub ShowModal() 
		Me.Show()
		While Me.Visible
			System.Windows.Forms.Application.DoEvents()
		End While
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Me.Hide()
	End Sub
	
	Private Sub Form_Initialize()
        On Error Resume Next
		
		' The hook is attached here and detached in Load; with Resume Next, a failing check or
		' hook call is skipped silently.
		If GSesh("DisableFormsToTaskBar") = False Then
			
			If (IsBIEngine() Or IsBICore()) Then
				If IsThisWinVistaOrLater() Then HookAttach()
			End If
			
		End If
	End Sub
	
	
	Private Sub frmPLErr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
		
		If GSesh("DisableFormsToTaskBar") = False Then
			
			If (IsBIEngine() Or IsBICore()) Then
				If IsThisWinVistaOrLater() Then HookDetach()
			End If
			
		End If
        On Error GoTo 0
        ' Errors raised by the branding and link calls below are skipped rather than stopping the
        ' load.
        On Error Resume Next
		
		' In BICore the form gets no default links, so only a later SetHyperlinks call sets them.
		If IsBICore() Then Exit Sub
		
		' Both branches set the same two links; branding only adds the icon image.
		If GSesh("BrandingEnabled") And (gblnPastelLowVer Or gblnPastelHighVer Or gblnSageBICVer Or IsCalvefenVisionBIProduct() Or IsVIPBIProduct() Or IsPastelAuditorBIProduct() Or IsPastelXpress2009BIProduct() Or IsPastel2009BIProduct() Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Or IsEvdaviaWGE() Or IsAllarixBI()) Then 
			BrandingBlobToPictureCtrl("icon_rmng", imgInfoBAse)
            HyperlinkControlToEvdavia(lblInfoBase, ToolTip1, "", GSesh("HTTPServer") & "/issues.asp")
			HyperlinkControlToEvdavia(imgInfoBAse, ToolTip1, "", GSesh("UpdateServerDomain"))
		Else 
            HyperlinkControlToEvdavia(lblInfoBase, ToolTip1, "", GSesh("HTTPServer") & "/issues.asp")
			HyperlinkControlToEvdavia(imgInfoBAse, ToolTip1, "", GSesh("UpdateServerDomain"))
		End If
	End Sub
	
	Private Sub imgInfoBAse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgInfoBAse.Click
		'UPGRADE_WARNING: Couldn't resolve default property of object imgInfoBAse.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        On Error Resume Next
		LaunchWebPage(imgInfoBAse.Tag)
	End Sub
	
	Private Sub lblInfoBase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblInfoBase.Click
		'UPGRADE_WARNING: Couldn't resolve default property of object lblInfoBase.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        On Error Resume Next
		LaunchWebPage(lblInfoBase.Tag)
	End Sub
	
	Public Sub SetHyperlinks()
        ' Each field is escaped with EscapeDataString so spaces or "&" cannot break the query,
        ' e.g. "a&b" becomes "a%26b".
        HyperlinkControlToEvdavia(lblInfoBase, ToolTip1, "", GSesh("HTTPServer") & "/article.asp?" & "CODE=ExecErr" & "&Source=" & "SW" & "&SOL_ID=" & GSesh("SolutionID") & "&Num=" & System.Uri.EscapeDataString(txtErrNum.Text) & "&Desc=" & System.Uri.EscapeDataString(txtDesc.Text) & "&Src=" & System.Uri.EscapeDataString(txtSource.Text) & "&DrvErr=" & System.Uri.EscapeDataString(txtNativeError.Text) & "&SQLState=" & System.Uri.EscapeDataString(txtSQLState.Text) & "&EngVer=" & AppVersion())
        HyperlinkControlToEvdavia(imgInfoBAse, ToolTip1, "", GSesh("UpdateServerDomain"))
	End Sub
	
	
	Private Sub frmPLErr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Moves the modifier flags to the low bits: Shift gives 1, Control 2, Alt 4, so
        ' Control+Shift gives 3.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo AppEventErrorHandler

        ActionKeyCode(KeyCode, Shift, Me, "")

        Exit Sub
AppEventErrorHandler:
        ' A result of 4 re-runs the failed line; any other result drops the error and ends the
        ' handler.
        Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False)
            Case 4
                Resume
            Case Else
                'Do Not Halt, Throw or Exit since this is the Error Handling Sub
        End Select
    End Sub
End Class
