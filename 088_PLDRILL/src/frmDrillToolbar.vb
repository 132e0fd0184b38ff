' Part of a form class whose menu item Click handler closes the form.
Option Strict Off
Option Explicit On


Partial Friend Class frmDrillToolbar
    Inherits System.Windows.Forms.Form

    Public Sub mnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuClose.Click
        ' Close raises FormClosing, where a handler may still cancel the close.
        Me.Close()
    End Sub

End Class
