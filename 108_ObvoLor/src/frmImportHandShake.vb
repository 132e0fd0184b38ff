' Shows the import handshake instructions and records in Cancelled which button the user pressed,
' hiding the form so the caller can read the result.
Option Strict Off
Option Explicit On
Friend Class frmImportHandShake
	Inherits System.Windows.Forms.Form
	
	Public Cancelled As Boolean
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Cancelled = True
		' Hiding rather than closing keeps this instance usable, so Cancelled can still be read
		' after the form disappears.
		Me.Hide()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Cancelled = False
		Me.Hide()
	End Sub
	
	Private Sub frmImportHandShake_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		lblInstructions.Text = modInOut.GRES.LABEL_IMPORTHANDSHAKE_INSTRUCTIONS
		
	End Sub
End Class
