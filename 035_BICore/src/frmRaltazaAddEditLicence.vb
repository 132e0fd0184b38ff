''' <summary>
''' Dialog where the user picks a user and a licence type. Both buttons only hide the form, so the
''' caller can still read the combo boxes and GotResult afterwards. OK sets the result flag only
''' once both lists have a selection.
''' </summary>
Friend Class frmRaltazaAddEditLicence
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Starts False and becomes True only in the OK handler after validation; Cancel leaves it
	''' unchanged.
	''' </summary>
	Private mblnGotResult As Boolean
	
	ReadOnly Property GotResult() As Boolean
		Get
			GotResult = mblnGotResult
		End Get
	End Property
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Me.Hide()
		
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If cboUsers.SelectedIndex < 0 Then
			MsgBox(GLOB.AXLentAdmin.GetLabel("SELECT_USER", Nothing), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GLOB.AXLentAdmin.GetLabel("SELECT_USER_CAPTION", Nothing), "", 0)
			Exit Sub
		ElseIf cboLicType.SelectedIndex < 0 Then 
			MsgBox(GLOB.AXLentAdmin.GetLabel("SELECT_LIC_TYPE", Nothing), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GLOB.AXLentAdmin.GetLabel("SELECT_LIC_TYPE_CAPTION", Nothing), "", 0)
			Exit Sub
		End If
		mblnGotResult = True
		Me.Hide()
	End Sub
	
	Private Sub frmRaltazaAddEditLicence_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		' Keys keeps modifiers above bit 16, so integer division yields Shift=1, Control=2 and
		' Alt=4; for example, Shift+A gives 1.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		On Error GoTo ErrHandler
		ActionKeyCode(KeyCode, Shift, Me, "")
		' Pressing Alt puts an ampersand in front of both button captions.
		If KeyCode = System.Windows.Forms.Keys.Menu Then
			cmdOK.Text = "&" & cmdOK.Text
			cmdCancel.Text = "&" & cmdCancel.Text
		End If
		Exit Sub
		
ErrHandler: 
		' A handler result of 4 retries the failing statement; any other value ends the sub.
		Select Case AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False)
			Case 4
				Resume 
		End Select
	End Sub
	
	Private Sub frmRaltazaAddEditLicence_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		If IsBICore Then
			lblUser.Text = GLL("USER", Nothing)
			lblLicType.Text = GLL("LICENCE_TYPE", Nothing)
			cmdOK.Text = GRR("frmPicker", "CMDOK", "OK", Nothing)
			cmdCancel.Text = GRR("frmPicker", "CMDCANCEL", "Cancel", Nothing)
		End If
	End Sub
End Class
