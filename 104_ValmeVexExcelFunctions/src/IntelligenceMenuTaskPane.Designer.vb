<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntelligenceMenuTaskPane
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cmdFinancials = New System.Windows.Forms.Button()
        Me.cmdBudgets = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdFinancials
        '
        Me.cmdFinancials.Location = New System.Drawing.Point(65, 79)
        Me.cmdFinancials.Name = "cmdFinancials"
        Me.cmdFinancials.Size = New System.Drawing.Size(75, 23)
        Me.cmdFinancials.TabIndex = 0
        Me.cmdFinancials.Text = "Financials"
        Me.cmdFinancials.UseVisualStyleBackColor = True
        '
        'cmdBudgets
        '
        Me.cmdBudgets.Location = New System.Drawing.Point(65, 157)
        Me.cmdBudgets.Name = "cmdBudgets"
        Me.cmdBudgets.Size = New System.Drawing.Size(75, 23)
        Me.cmdBudgets.TabIndex = 1
        Me.cmdBudgets.Text = "Budgets"
        Me.cmdBudgets.UseVisualStyleBackColor = True
        '
        'IntelligenceMenuTaskPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.cmdBudgets)
        Me.Controls.Add(Me.cmdFinancials)
        Me.Name = "IntelligenceMenuTaskPane"
        Me.Size = New System.Drawing.Size(223, 546)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdFinancials As System.Windows.Forms.Button
    Friend WithEvents cmdBudgets As System.Windows.Forms.Button

End Class
