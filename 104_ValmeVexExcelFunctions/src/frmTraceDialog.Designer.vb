Partial Class frmTraceDialog
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmTraceDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(1129, 495)
        Me.Name = "frmTraceDialog"
        Me.Text = "Trace (you can cancel at any time by pressing Ctrl + Break)"
        Me.ResumeLayout(False)

    End Sub

End Class
