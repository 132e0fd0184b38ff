' Collects a company name and serial number: OK copies both text boxes into the public fields and
' clears Cancelled, Cancel sets it, and each only hides the form so the caller can still read the
' fields afterwards.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace LORRITOR
Friend Class frmCompany
	Inherits System.Windows.Forms.Form

	Public Cancelled As Boolean
	Public SerialNo As String
	Public Company As String
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Cancelled = True
		Me.Hide()
	End Sub

	''' <summary>
	''' Only fills both boxes with TRIAL; SerialNo and Company get these values only once OK is
	''' pressed.
	''' </summary>
	Private Sub cmdEvalLic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEvalLic.Click
		With txtCompany
			.Text = "TRIAL"
		End With
		With txtSerialNo
			.Text = "TRIAL"
		End With
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		SerialNo = txtSerialNo.Text
		Company = txtCompany.Text
		Cancelled = False
		Me.Hide()
	End Sub
End Class
End Namespace
