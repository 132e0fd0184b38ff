<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmPopup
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
        Me.btnRepos1 = New System.Windows.Forms.Button()
        Me.btnRepos2 = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnRepos1
        '
        Me.btnRepos1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnRepos1.Location = New System.Drawing.Point(32, 30)
        Me.btnRepos1.Name = "btnRepos1"
        Me.btnRepos1.Size = New System.Drawing.Size(200, 36)
        Me.btnRepos1.TabIndex = 0
        Me.btnRepos1.Text = "SQL"
        Me.btnRepos1.UseVisualStyleBackColor = True
        '
        'btnRepos2
        '
        Me.btnRepos2.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnRepos2.Location = New System.Drawing.Point(32, 84)
        Me.btnRepos2.Name = "btnRepos2"
        Me.btnRepos2.Size = New System.Drawing.Size(200, 36)
        Me.btnRepos2.TabIndex = 1
        Me.btnRepos2.Text = "Pervasive"
        Me.btnRepos2.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(157, 149)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'fmPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(264, 186)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnRepos2)
        Me.Controls.Add(Me.btnRepos1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "fmPopup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select a Repository"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnRepos1 As System.Windows.Forms.Button
    Friend WithEvents btnRepos2 As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
