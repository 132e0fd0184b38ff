<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkImportOverview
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
        Me.lblOverallProgress = New System.Windows.Forms.Label()
        Me.pbOverallProgress = New System.Windows.Forms.ProgressBar()
        Me.lblCurrentImport = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblOverallProgress
        '
        Me.lblOverallProgress.AutoSize = True
        Me.lblOverallProgress.Location = New System.Drawing.Point(11, 103)
        Me.lblOverallProgress.Name = "lblOverallProgress"
        Me.lblOverallProgress.Size = New System.Drawing.Size(37, 13)
        Me.lblOverallProgress.TabIndex = 0
        Me.lblOverallProgress.Text = "Status"
        '
        'pbOverallProgress
        '
        Me.pbOverallProgress.Location = New System.Drawing.Point(12, 27)
        Me.pbOverallProgress.Name = "pbOverallProgress"
        Me.pbOverallProgress.Size = New System.Drawing.Size(440, 25)
        Me.pbOverallProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbOverallProgress.TabIndex = 1
        '
        'lblCurrentImport
        '
        Me.lblCurrentImport.AutoSize = True
        Me.lblCurrentImport.Location = New System.Drawing.Point(12, 9)
        Me.lblCurrentImport.Name = "lblCurrentImport"
        Me.lblCurrentImport.Size = New System.Drawing.Size(60, 13)
        Me.lblCurrentImport.TabIndex = 2
        Me.lblCurrentImport.Text = "Importing X"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(354, 94)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(98, 27)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'BulkImportOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 133)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblCurrentImport)
        Me.Controls.Add(Me.pbOverallProgress)
        Me.Controls.Add(Me.lblOverallProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "BulkImportOverview"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Report Import Status"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblOverallProgress As Label
    Friend WithEvents pbOverallProgress As ProgressBar
    Friend WithEvents lblCurrentImport As Label
    Friend WithEvents btnCancel As Button
End Class
