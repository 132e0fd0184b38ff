<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainOrFullAccountPicker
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
        Me.dgvwRows = New System.Windows.Forms.DataGridView()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.radMainAccount = New System.Windows.Forms.RadioButton()
        Me.radFullAccount = New System.Windows.Forms.RadioButton()
        CType(Me.dgvwRows, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvwRows
        '
        Me.dgvwRows.AllowUserToAddRows = False
        Me.dgvwRows.AllowUserToDeleteRows = False
        Me.dgvwRows.AllowUserToResizeRows = False
        Me.dgvwRows.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvwRows.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvwRows.Location = New System.Drawing.Point(13, 50)
        Me.dgvwRows.MultiSelect = False
        Me.dgvwRows.Name = "dgvwRows"
        Me.dgvwRows.Size = New System.Drawing.Size(666, 307)
        Me.dgvwRows.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(604, 374)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 29)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(522, 374)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 29)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'radMainAccount
        '
        Me.radMainAccount.AutoSize = True
        Me.radMainAccount.Location = New System.Drawing.Point(13, 17)
        Me.radMainAccount.Name = "radMainAccount"
        Me.radMainAccount.Size = New System.Drawing.Size(91, 17)
        Me.radMainAccount.TabIndex = 9
        Me.radMainAccount.TabStop = True
        Me.radMainAccount.Text = "Main Account"
        Me.radMainAccount.UseVisualStyleBackColor = True
        '
        'radFullAccount
        '
        Me.radFullAccount.AutoSize = True
        Me.radFullAccount.Location = New System.Drawing.Point(116, 17)
        Me.radFullAccount.Name = "radFullAccount"
        Me.radFullAccount.Size = New System.Drawing.Size(84, 17)
        Me.radFullAccount.TabIndex = 10
        Me.radFullAccount.TabStop = True
        Me.radFullAccount.Text = "Full Account"
        Me.radFullAccount.UseVisualStyleBackColor = True
        '
        'frmMainOrFullAccountPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(686, 415)
        Me.Controls.Add(Me.radFullAccount)
        Me.Controls.Add(Me.radMainAccount)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.dgvwRows)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMainOrFullAccountPicker"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Choose Main Account or Full Account"
        CType(Me.dgvwRows, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvwRows As System.Windows.Forms.DataGridView
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents radMainAccount As System.Windows.Forms.RadioButton
    Friend WithEvents radFullAccount As System.Windows.Forms.RadioButton
End Class
