<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputCheckTest
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.eleHost = New System.Windows.Forms.Integration.ElementHost()
        Me.inputCheckTest = New InputCheckTest()
        Me.SuspendLayout()
        Me.eleHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eleHost.Child = Me.inputCheckTest
        Me.ClientSize = New System.Drawing.Size(304, 232)
        Me.Controls.Add(Me.eleHost)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmInputCheckTest"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select a Value"
        Me.ResumeLayout(False)
    End Sub

    Friend eleHost As System.Windows.Forms.Integration.ElementHost
    Friend inputCheckTest As InputCheckTest

End Class
