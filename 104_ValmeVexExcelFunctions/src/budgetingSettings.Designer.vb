<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class budgetingSettings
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
        Me.BudgetingSecurity = New Global.ValmeVex.ExcelFunctions.ButtonItem()
        Me.BudgetCodes = New Global.ValmeVex.ExcelFunctions.ButtonItem()
        Me.tblBudgetSettings = New System.Windows.Forms.TableLayoutPanel()
        Me.tblBudgetSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'BudgetingSecurity
        '
        Me.BudgetingSecurity.AutoSize = True
        Me.BudgetingSecurity.BackColor = System.Drawing.Color.White
        Me.BudgetingSecurity.ButtonEnabled = True
        Me.BudgetingSecurity.ButtonText = "{BUDGETING_SETTINGS_SECURITY_BUTTON}"
        Me.BudgetingSecurity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BudgetingSecurity.HeadingText = "{BUDGETING_SETTINGS_SECURITY_HEADING}"
        Me.BudgetingSecurity.HintText = "{BUDGETING_SETTINGS_SECURITY_TEXT}"
        Me.BudgetingSecurity.Location = New System.Drawing.Point(0, 97)
        Me.BudgetingSecurity.Margin = New System.Windows.Forms.Padding(0)
        Me.BudgetingSecurity.Name = "BudgetingSecurity"
        Me.BudgetingSecurity.Size = New System.Drawing.Size(223, 289)
        Me.BudgetingSecurity.TabIndex = 1
        '
        'BudgetCodes
        '
        Me.BudgetCodes.AutoSize = True
        Me.BudgetCodes.BackColor = System.Drawing.Color.White
        Me.BudgetCodes.ButtonEnabled = True
        Me.BudgetCodes.ButtonText = "{BUDGETING_SETTINGS_BUDGET_CODES_BUTTON}"
        Me.BudgetCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BudgetCodes.HeadingText = "{BUDGETING_SETTINGS_BUDGET_CODES_HEADING}"
        Me.BudgetCodes.HintText = "{BUDGETING_SETTINGS_BUDGET_CODES_TEXT}"
        Me.BudgetCodes.Location = New System.Drawing.Point(0, 0)
        Me.BudgetCodes.Margin = New System.Windows.Forms.Padding(0)
        Me.BudgetCodes.Name = "BudgetCodes"
        Me.BudgetCodes.Padding = New System.Windows.Forms.Padding(0, 0, 0, 15)
        Me.BudgetCodes.Size = New System.Drawing.Size(223, 97)
        Me.BudgetCodes.TabIndex = 0
        '
        'tblBudgetSettings
        '
        Me.tblBudgetSettings.ColumnCount = 1
        Me.tblBudgetSettings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetSettings.Controls.Add(Me.BudgetCodes, 0, 0)
        Me.tblBudgetSettings.Controls.Add(Me.BudgetingSecurity, 0, 1)
        Me.tblBudgetSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblBudgetSettings.Location = New System.Drawing.Point(0, 0)
        Me.tblBudgetSettings.Name = "tblBudgetSettings"
        Me.tblBudgetSettings.RowCount = 2
        Me.tblBudgetSettings.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetSettings.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetSettings.Size = New System.Drawing.Size(223, 386)
        Me.tblBudgetSettings.TabIndex = 2
        '
        'budgetingSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tblBudgetSettings)
        Me.Name = "budgetingSettings"
        Me.Size = New System.Drawing.Size(223, 386)
        Me.tblBudgetSettings.ResumeLayout(False)
        Me.tblBudgetSettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BudgetCodes As ButtonItem
    Friend WithEvents BudgetingSecurity As ButtonItem
    Friend WithEvents tblBudgetSettings As System.Windows.Forms.TableLayoutPanel
End Class
