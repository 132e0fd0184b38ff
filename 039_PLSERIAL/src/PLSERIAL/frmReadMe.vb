' Read-only text viewer form: its text box is resized to fill the client area on every resize, and
' the close button closes the form.
Namespace PLSERIAL
Friend Class frmReadMe
	
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	
	Private Sub frmReadMe_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		
		txtReadme.Width = Me.ClientRectangle.Width
		txtReadme.Height = Me.ClientRectangle.Height
		
	End Sub
End Class
End Namespace
