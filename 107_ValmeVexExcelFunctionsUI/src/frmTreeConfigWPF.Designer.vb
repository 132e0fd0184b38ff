<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTreeConfigWPF
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.eleHostRepTreeBase = New System.Windows.Forms.Integration.ElementHost()
        Me.reportingTreeBase = New ReportingTreeBase()
        Me.SuspendLayout()
        '
        'eleHostRepTreeBase
        '
        Me.eleHostRepTreeBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eleHostRepTreeBase.Location = New System.Drawing.Point(0, 0)
        Me.eleHostRepTreeBase.Name = "eleHostRepTreeBase"
        Me.eleHostRepTreeBase.Size = New System.Drawing.Size(846, 598)
        Me.eleHostRepTreeBase.TabIndex = 0
        Me.eleHostRepTreeBase.Text = "ElementHost1"
        Me.eleHostRepTreeBase.Child = Me.reportingTreeBase
        '
        'frmTreeConfigWPF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(846, 598)
        Me.Controls.Add(Me.eleHostRepTreeBase)
        Me.Name = "frmTreeConfigWPF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Reporting Tree"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents eleHostRepTreeBase As System.Windows.Forms.Integration.ElementHost
    Friend reportingTreeBase As ReportingTreeBase
End Class
