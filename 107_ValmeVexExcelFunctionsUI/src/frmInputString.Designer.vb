<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputString
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.eleHost = New System.Windows.Forms.Integration.ElementHost()
        Me.inputString = New InputString()
        Me.SuspendLayout()
        Me.eleHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eleHost.Child = Me.inputString
        Me.ClientSize = New System.Drawing.Size(304, 172)
        Me.Controls.Add(Me.eleHost)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmInputString"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enter a Value"
        Me.ResumeLayout(False)
    End Sub

    Friend eleHost As System.Windows.Forms.Integration.ElementHost
    Friend inputString As InputString

End Class
