<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetingSettingUC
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
        Me.settings = New Global.ValmeVex.ExcelFunctions.budgetingSettings()
        Me.SuspendLayout()
        '
        'settings
        '
        Me.settings.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.settings.BackColor = System.Drawing.Color.White
        Me.settings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.settings.Location = New System.Drawing.Point(0, 0)
        Me.settings.Margin = New System.Windows.Forms.Padding(0)
        Me.settings.Name = "settings"
        Me.settings.Size = New System.Drawing.Size(286, 377)
        Me.settings.TabIndex = 1
        '
        'BudgetingSettingUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.settings)
        Me.Name = "BudgetingSettingUC"
        Me.Size = New System.Drawing.Size(286, 377)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents settings As budgetingSettings
End Class
