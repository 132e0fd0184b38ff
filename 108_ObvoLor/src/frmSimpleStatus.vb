' A status window that is hidden rather than closed. When IsThisWinVista is true, HookAttach runs
' during construction and HookDetach runs at Load, so the hook is active only between construction
' and the first Load.
#Region "Option Statements"
Option Strict On
Option Explicit On
#End Region

Friend Class frmSimpleStatus

#Region "Form Locals"
#End Region

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		InitializeComponent()
		Form_Initialize_Renamed()
	End Sub

#Region "Form Events"

	Private Sub Form_Initialize_Renamed()
' Errors from the check or the hook are ignored, so a failing hook does not stop construction.
On Error Resume Next
		If IsThisWinVista Then
			HookAttach()
		End If
On Error GoTo 0
	End Sub

	Private Sub frmSimpleStatus_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
On Error Resume Next
		If IsThisWinVista Then
			HookDetach()
		End If
On Error GoTo 0
	End Sub

	Private Sub frmSimpleStatus_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		e.Cancel = True 'Never Close This window.  Only hide it.
	End Sub

#End Region

End Class
