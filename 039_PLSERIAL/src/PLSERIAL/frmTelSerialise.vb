' Runs a modal-style licence entry dialog. The caller fills the read-only display fields through
' the write-only properties, shows the form, and after it hides reads Cancelled and the typed
' values. OK hides the form only when every required field is non-blank. Cancel hides it with
' Cancelled set. Edits to the total, PR1, COM or RMNG boxes recompute the standard count as
' whatever the other three leave over. KeyPress handlers limit those boxes to digits and control
' keys, and GetCheckSum passes the counts and module flags to GenLicChk.
Imports VB = Microsoft.VisualBasic
Namespace PLSERIAL
Friend Class frmTelSerialise
	Inherits System.Windows.Forms.Form
	
	Private mstrRandPIN As String
	''' <summary>
	''' True only after Cancel is clicked. Activated resets it to False and a successful OK leaves
	''' it False, so callers should read it after the form hides.
	''' </summary>
	Public Cancelled As Boolean

	''' <summary>
	''' Keeps the value and also shows it in txtBindCode for the user to read.
	''' </summary>
	WriteOnly Property RandPin() As String
		Set(ByVal Value As String)
			mstrRandPIN = Value
			txtBindCode.Text = mstrRandPIN
		End Set
	End Property
	ReadOnly Property PinCode() As String
		Get
			PinCode = txtPinCode.Text
		End Get
	End Property
	
	WriteOnly Property DDate() As String
		Set(ByVal Value As String)
			txtDate.Text = Value
		End Set
	End Property
	WriteOnly Property PLSERIALVer() As String
		Set(ByVal Value As String)
			txtPLSerialVersion.Text = Value
		End Set
	End Property
	WriteOnly Property PLDONGLEVer() As String
		Set(ByVal Value As String)
			txtPLDongleVersion.Text = Value
		End Set
	End Property
	''' <summary>
	''' CInt throws if the box is blank or not numeric. The count properties should only be read
	''' after cmdOK has passed validation and Cancelled is False.
	''' </summary>
	ReadOnly Property LicCount() As Integer
		Get
			LicCount = CInt(txtLicCount.Text)
		End Get
	End Property
	ReadOnly Property PR1LicCount() As Integer
		Get
			PR1LicCount = CInt(txtPR1LicCount.Text)
		End Get
	End Property
	ReadOnly Property RMNGLicCount() As Integer
		Get
			RMNGLicCount = CInt(txtRMNGLicCount.Text)
		End Get
	End Property
	ReadOnly Property COMLicCount() As Integer
		Get
			COMLicCount = CInt(txtCOMLicCount.Text)
		End Get
	End Property
	ReadOnly Property SECLicCount() As Integer
		Get
			' A True comparison converts to -1 in VB, so Math.Abs gives 1 when ticked and 0
			' otherwise.
			SECLicCount = Math.Abs(CInt(chkSecurityModule.CheckState = System.Windows.Forms.CheckState.Checked))
		End Get
	End Property
	ReadOnly Property OLAPLicCount() As Integer
		Get
			' When FeatureSupported(21) is False, the result is 0 whatever the checkbox shows. The
			' ETL, SAAS and GENIE properties below follow the same pattern with their own feature
			' numbers.
			If FeatureSupported(21) Then
				OLAPLicCount = Math.Abs(CInt(chkOLAPModule.CheckState = System.Windows.Forms.CheckState.Checked))
			Else
				OLAPLicCount = 0
			End If
		End Get
	End Property
	ReadOnly Property ETLLicCount() As Integer
		Get
			If FeatureSupported(32) Then
				ETLLicCount = Math.Abs(CInt(chkETLEnabled.CheckState = System.Windows.Forms.CheckState.Checked))
			Else
				ETLLicCount = 0
			End If
		End Get
	End Property
	ReadOnly Property SAASLicCount() As Integer
		Get
			If FeatureSupported(33) Then
				SAASLicCount = Math.Abs(CInt(chkSAASEnabled.CheckState = System.Windows.Forms.CheckState.Checked))
			Else
				SAASLicCount = 0
			End If
		End Get
	End Property
	ReadOnly Property GENIELicCount() As Integer
		Get
			If FeatureSupported(45) Then
				GENIELicCount = Math.Abs(CInt(chkGENIEEnabled.CheckState = System.Windows.Forms.CheckState.Checked))
			Else
				GENIELicCount = 0
			End If
		End Get
	End Property
	ReadOnly Property STDLicCount() As Integer
		Get
			' This box is filled by UpdateLicCounts rather than typed, and may hold a negative
			' number.
			STDLicCount = CInt(txtStdLicCount.Text)
		End Get
	End Property


	ReadOnly Property ProdGUID() As String
		Get
			ProdGUID = txtGUID.Text
		End Get
	End Property

	ReadOnly Property UserCheckSum() As String
		Get
			UserCheckSum = txtCheck.Text
		End Get
	End Property

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		Cancelled = True
		Me.Hide()
		
	End Sub
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		' Checks run in this order and stop at the first blank field, which gets focus. A field
		' holding only spaces counts as blank. The standard count and the checkboxes are not
		' checked.
		If Len(Trim(txtGUID.Text)) <= 0 Then
			MsgBox("Please enter a Product Code", MsgBoxStyle.Exclamation)
			txtGUID.Focus()
		ElseIf Len(Trim(txtLicCount.Text)) <= 0 Then 
			MsgBox("Please enter number of Licenses", MsgBoxStyle.Exclamation)
			txtLicCount.Focus()
		ElseIf Len(Trim(txtPinCode.Text)) <= 0 Then 
			MsgBox("Please enter Pin Code.", MsgBoxStyle.Exclamation)
			txtPinCode.Focus()
		ElseIf Len(Trim(txtPR1LicCount.Text)) <= 0 Then 
			MsgBox("Please enter number of Report Viewer (PR1) Licenses.", MsgBoxStyle.Exclamation)
			txtPR1LicCount.Focus()
		ElseIf Len(Trim(txtCOMLicCount.Text)) <= 0 Then 
			MsgBox("Please enter number of Request Server (WEB) Licenses.", MsgBoxStyle.Exclamation)
			txtCOMLicCount.Focus()
		ElseIf Len(Trim(txtRMNGLicCount.Text)) <= 0 Then 
			MsgBox("Please enter number of Report Manager (RMG) Licenses.", MsgBoxStyle.Exclamation)
			txtRMNGLicCount.Focus()
		ElseIf Len(Trim(txtCheck.Text)) <= 0 Then 
			MsgBox("Please enter Check Sumk value.", MsgBoxStyle.Exclamation)
			txtCheck.Focus()
		Else
			' Hiding rather than closing keeps the controls alive, so the caller can still read
			' the properties.
			Cancelled = False
			Me.Hide()
		End If
		
	End Sub

	Private Sub frmTelSerialise_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		' Runs each time the form becomes active, including a fresh showing, so a Cancel from an
		' earlier showing does not carry over.
		Cancelled = False
	End Sub

	Private Sub frmTelSerialise_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
		' Keeps the form from appearing on load; the caller decides when to show it.
		Me.Hide()
	End Sub

	Private Sub txtCOMLicCount_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCOMLicCount.TextChanged
		UpdateLicCounts()
	End Sub
	
	Private Sub txtCOMLicCount_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCOMLicCount.KeyPress
		
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		' The If branch is empty on purpose. Keys accepted by IsDigit or IsControlKey pass, except
		' code 22 (Ctrl+V), which is rejected. This blocks paste, so non-digit text cannot arrive
		' that way.
		If ((IsDigit(KeyAscii)) Or (IsControlKey(KeyAscii))) And (Not (KeyAscii = 22)) Then
		Else
			
			KeyAscii = 0
		End If
		' A rejected key becomes Chr(0), and setting Handled stops the box from inserting it.
		eventArgs.KeyChar = Chr(KeyAscii)
		If (KeyAscii) = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub
	
	Private Sub txtLicCount_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLicCount.TextChanged
		UpdateLicCounts()
	End Sub
	
	''' <summary>
	''' Recomputes the standard count whenever the total, PR1, COM or RMNG box changes. A box that
	''' is blank or not numeric counts as 0.
	''' </summary>
	Private Sub UpdateLicCounts()
		Dim TotLic As Integer
		Dim PR1Lic As Integer
		Dim COMLic As Integer
		Dim RMNGLic As Integer
		Dim Res As Integer
		If IsNumeric(txtLicCount.Text) Then TotLic = CInt(txtLicCount.Text)
		If IsNumeric(txtPR1LicCount.Text) Then PR1Lic = CInt(txtPR1LicCount.Text)
		If IsNumeric(txtCOMLicCount.Text) Then COMLic = CInt(txtCOMLicCount.Text)
		If IsNumeric(txtRMNGLicCount.Text) Then RMNGLic = CInt(txtRMNGLicCount.Text)
		' For example, total 10, PR1 3, COM 2 and RMNG 1 give 4. Total 2 with PR1 5 gives -3,
		' because nothing clamps the result.
		Res = TotLic - PR1Lic - COMLic - RMNGLic
		txtStdLicCount.Text = CStr(Res)
	End Sub
	
	Private Sub txtLicCount_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLicCount.KeyPress
		
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If ((IsDigit(KeyAscii)) Or (IsControlKey(KeyAscii))) And (Not (KeyAscii = 22)) Then
		Else
			
			KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If (KeyAscii) = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub
	
	Private Sub txtPR1LicCount_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPR1LicCount.TextChanged
		UpdateLicCounts()
	End Sub
	
	''' <summary>
	''' Has no declared return type, so it returns Object holding whatever GenLicChk yields. CInt
	''' throws if the COM or PR1 box is blank.
	''' </summary>
	Public Function GetCheckSum()
		
		
		Dim PR1Count As Integer
		Dim COMCount As Integer
		Dim SEC As Integer
		Dim ETL As Integer
		Dim SAAS As Integer
		Dim GENIE As Integer
		COMCount = CInt(txtCOMLicCount.Text)
		PR1Count = CInt(txtPR1LicCount.Text)
		' Reads the checkboxes directly, without the FeatureSupported checks that the ETL, SAAS
		' and GENIE properties apply, and leaves out the OLAP checkbox.
		SEC = Math.Abs(CInt(chkSecurityModule.CheckState = System.Windows.Forms.CheckState.Checked))
		ETL = Math.Abs(CInt(chkETLEnabled.CheckState = System.Windows.Forms.CheckState.Checked))
		SAAS = Math.Abs(CInt(chkSAASEnabled.CheckState = System.Windows.Forms.CheckState.Checked))
		GENIE = Math.Abs(CInt(chkGENIEEnabled.CheckState = System.Windows.Forms.CheckState.Checked))
		GetCheckSum = GenLicChk(COMCount, PR1Count, SEC, ETL, SAAS, GENIE)
		
	End Function

    ''' <summary>
    ''' Uses the same digit filter as txtLicCount_KeyPress, applied to the PR1 box.
    ''' </summary>
    Private Sub txtPR1LicCount_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPR1LicCount.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If ((IsDigit(KeyAscii)) Or (IsControlKey(KeyAscii))) And (Not (KeyAscii = 22)) Then
        Else

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii) = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub txtRMNGLicCount_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRMNGLicCount.TextChanged
        UpdateLicCounts()
    End Sub

    ''' <summary>
    ''' Uses the same digit filter again for the RMNG box. Its TextChanged handler above keeps the
    ''' standard count current.
    ''' </summary>
    Private Sub txtRMNGLicCount_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRMNGLicCount.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If ((IsDigit(KeyAscii)) Or (IsControlKey(KeyAscii))) And (Not (KeyAscii = 22)) Then
        Else

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii) = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
End Class
End Namespace
