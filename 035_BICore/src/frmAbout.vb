' Shows the application's About dialog. On load it fills the version, title, license and company
' labels from application info, session values and localized labels. Clicking the URL label or the
' logo opens a web page, and OK closes the form. Key presses on the logo are passed to an
' easter-egg check.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmAbout
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Me.Close()
	End Sub
	
	Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' Any failing step below is skipped, so the form still opens with whatever labels were
		' already set.
		On Error Resume Next
		lblVersion.Text = GLOB.AXLentAdmin.GetLabel("APP_VERSION_INFO_AND_MB", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Revision, MapBlank(GetMetabaseVersion, GLOB.AXLentAdmin.GetLabel("UNKNOWN_HEAD")))
		
		If gSesh("SQLSVD") Then
			lblVersion.Text = lblVersion.Text & " (SQL)"
		End If
		
		If gSesh("SQLCESVD") Then
			lblVersion.Text = lblVersion.Text & " (SQLCE)"
		End If
		
		
		lblTitle.Text = gstrSystemName
		lblDescription.Text = My.Application.Info.Title
		ToolTip1.SetToolTip(lblEvlavoURL, GLOB.AXLentAdmin.GetLabel("LAUNCH") & " " & lblEvlavoURL.Text)
		
		lblLicenseLevel.Text = ""
		If gblnInFreeLicenseTrialMode Then
			lblLicenseLevel.Text = GLOB.AXLentAdmin.GetLabel("FREE_LIC_MODE")
		ElseIf IsAllaRixBIANDLimitedFreeLicenceMode Then 
			lblLicenseLevel.Text = GLOB.AXLentAdmin.GetLabel("FREE_LIC_MODE")
		Else
			lblLicenseLevel.Text = GetLicenseTypeDesc(gSesh("LicenseLevel"))
			
		End If
		' Text > "" is a string comparison that is true for any non-empty text, so the label hides
		' when no license description applies.
		lblLicenseLevel.Visible = lblLicenseLevel.Text > ""
		lblCompany.Text = ""
		' The company label is made visible only when a name exists; otherwise it keeps its
		' designer visibility.
		If gSesh("CompanyName") > "" Then
			lblCompany.Text = GLOB.AXLentAdmin.GetLabel("LICENSED_TO", gSesh("CompanyName"))
			lblCompany.Visible = True
		End If
		
		HyperlinkControlToEvdavia(picLogo, ToolTip1, "", gSesh("UpdateServerDomain"))
	End Sub
	
	Private Sub lblEvlavoURL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblEvlavoURL.Click
		Dim oCont As CControl
		Dim sURL As String
		oCont = New CControl
		
		On Error GoTo ErrHandler
		ShowBusy(Me)
		
		sURL = lblEvlavoURL.Text
		ShellAttempt(oCont("WebBrowser", "Main"), sURL)
		ShowReady(Me)
		Exit Sub
ErrHandler: 
		ShowReady(Me)
		' If the user picks retry, the busy state is restored and Resume reruns the statement that
		' failed; any other choice ends the handler.
		Select Case CommonEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), True)
			Case vbRetry
				ShowBusy(Me)
				Resume 
		End Select
	End Sub
	
	Private Sub cmdSysInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSysInfo.Click
		StartSysInfo()
	End Sub
	
	Private Sub picLogo_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picLogo.MouseUp
		' Integer division maps MouseButtons to VB6 codes: Left (&H100000) gives 1 and Right
		' (&H200000) gives 2.
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		
		If Button = 1 Then
			On Error Resume Next
			LaunchWebPage(CStr(picLogo.Tag))
		End If
	End Sub
	
	Private Sub picLogo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles picLogo.KeyPress
		' The character code is passed by value, so changes to KeyAscii in the overload do not
		' reach eventArgs.
		picLogo_KeyPress(CShort(Asc(eventArgs.KeyChar)))
	End Sub

	Private Sub picLogo_KeyPress(ByRef KeyAscii As Short)
		Dim intKey As Short = KeyAscii
		CheckForEasterEgg(intKey, Me)
	End Sub
End Class
