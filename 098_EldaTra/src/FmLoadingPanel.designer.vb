<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FmLoadingPanel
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
        Me.ProgressBarMain = New System.Windows.Forms.ProgressBar
        Me.labLoading = New System.Windows.Forms.Label
        Me.lblEnsuring = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ProgressBarMain
        '
        Me.ProgressBarMain.Location = New System.Drawing.Point(40, 38)
        Me.ProgressBarMain.Name = "ProgressBarMain"
        Me.ProgressBarMain.Size = New System.Drawing.Size(150, 22)
        Me.ProgressBarMain.TabIndex = 0
        '
        'labLoading
        '
        Me.labLoading.AutoSize = True
        Me.labLoading.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLoading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.labLoading.Location = New System.Drawing.Point(25, 17)
        Me.labLoading.Name = "labLoading"
        Me.labLoading.Size = New System.Drawing.Size(188, 20)
        Me.labLoading.TabIndex = 2
        Me.labLoading.Text = My.Resources.Resources.LOADING_PLEASE_WAIT
        '
        'lblEnsuring
        '
        Me.lblEnsuring.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEnsuring.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnsuring.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblEnsuring.Location = New System.Drawing.Point(-2, 63)
        Me.lblEnsuring.Name = "lblEnsuring"
        Me.lblEnsuring.Size = New System.Drawing.Size(271, 15)
        Me.lblEnsuring.TabIndex = 3
        Me.lblEnsuring.Text = My.Resources.Resources.LOADING_REPORTS
        Me.lblEnsuring.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEnsuring.Visible = False
        '
        'FmLoadingPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(225, 100)
        Me.Controls.Add(Me.lblEnsuring)
        Me.Controls.Add(Me.labLoading)
        Me.Controls.Add(Me.ProgressBarMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FmLoadingPanel"
        Me.Opacity = 0.8
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FmLoadingPanel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProgressBarMain As System.Windows.Forms.ProgressBar
    Friend WithEvents labLoading As System.Windows.Forms.Label
    Friend WithEvents lblEnsuring As System.Windows.Forms.Label
End Class
