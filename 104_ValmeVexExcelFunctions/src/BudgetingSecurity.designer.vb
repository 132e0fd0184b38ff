<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetingSecurity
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetingSecurity))
        Me.tblControls = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.lblAddBudget = New System.Windows.Forms.Label()
        Me.ptbAddIcon = New System.Windows.Forms.PictureBox()
        Me.tblActiveBudgetControls = New System.Windows.Forms.TableLayoutPanel()
        Me.lblHelpText = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblTopSettings = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.lblBudgetingSecurity = New System.Windows.Forms.Label()
        Me.tblControls.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.ptbAddIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblActiveBudgetControls.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'tblControls
        '
        Me.tblControls.ColumnCount = 1
        Me.tblControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblControls.Controls.Add(Me.pnlButtons, 0, 3)
        Me.tblControls.Controls.Add(Me.tblActiveBudgetControls, 0, 2)
        Me.tblControls.Controls.Add(Me.Panel2, 0, 0)
        Me.tblControls.Controls.Add(Me.Panel3, 0, 1)
        Me.tblControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblControls.Location = New System.Drawing.Point(0, 0)
        Me.tblControls.Name = "tblControls"
        Me.tblControls.RowCount = 4
        Me.tblControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.tblControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 77.0!))
        Me.tblControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.tblControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tblControls.Size = New System.Drawing.Size(301, 393)
        Me.tblControls.TabIndex = 0
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.DarkGray
        Me.pnlButtons.Controls.Add(Me.lblAddBudget)
        Me.pnlButtons.Controls.Add(Me.ptbAddIcon)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlButtons.Location = New System.Drawing.Point(0, 358)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(301, 35)
        Me.pnlButtons.TabIndex = 39
        '
        'lblAddBudget
        '
        Me.lblAddBudget.AutoSize = True
        Me.lblAddBudget.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblAddBudget.Location = New System.Drawing.Point(37, 5)
        Me.lblAddBudget.Margin = New System.Windows.Forms.Padding(0)
        Me.lblAddBudget.Name = "lblAddBudget"
        Me.lblAddBudget.Size = New System.Drawing.Size(486, 23)
        Me.lblAddBudget.TabIndex = 39
        Me.lblAddBudget.Text = "{BUDGETING_SECURITY_ACTIVEBUDGET_SAVE_BUTTON_TEXT}"
        '
        'ptbAddIcon
        '
        Me.ptbAddIcon.Image = CType(resources.GetObject("ptbAddIcon.Image"), System.Drawing.Image)
        Me.ptbAddIcon.Location = New System.Drawing.Point(5, 4)
        Me.ptbAddIcon.Margin = New System.Windows.Forms.Padding(0)
        Me.ptbAddIcon.Name = "ptbAddIcon"
        Me.ptbAddIcon.Size = New System.Drawing.Size(28, 28)
        Me.ptbAddIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ptbAddIcon.TabIndex = 40
        Me.ptbAddIcon.TabStop = False
        '
        'tblActiveBudgetControls
        '
        Me.tblActiveBudgetControls.ColumnCount = 1
        Me.tblActiveBudgetControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblActiveBudgetControls.Controls.Add(Me.lblHelpText, 0, 0)
        Me.tblActiveBudgetControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblActiveBudgetControls.Location = New System.Drawing.Point(0, 95)
        Me.tblActiveBudgetControls.Margin = New System.Windows.Forms.Padding(0)
        Me.tblActiveBudgetControls.Name = "tblActiveBudgetControls"
        Me.tblActiveBudgetControls.RowCount = 1
        Me.tblActiveBudgetControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblActiveBudgetControls.Size = New System.Drawing.Size(301, 263)
        Me.tblActiveBudgetControls.TabIndex = 40
        '
        'lblHelpText
        '
        Me.lblHelpText.AutoSize = True
        Me.lblHelpText.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblHelpText.Location = New System.Drawing.Point(0, 0)
        Me.lblHelpText.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHelpText.Name = "lblHelpText"
        Me.lblHelpText.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.lblHelpText.Size = New System.Drawing.Size(275, 25)
        Me.lblHelpText.TabIndex = 0
        Me.lblHelpText.Text = "{BUDGETING_SETTINGS_BUDGET_SECURITY_HELP}"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblTopSettings)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(301, 18)
        Me.Panel2.TabIndex = 41
        '
        'lblTopSettings
        '
        Me.lblTopSettings.AutoSize = True
        Me.lblTopSettings.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblTopSettings.Location = New System.Drawing.Point(-3, -3)
        Me.lblTopSettings.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTopSettings.Name = "lblTopSettings"
        Me.lblTopSettings.Size = New System.Drawing.Size(59, 15)
        Me.lblTopSettings.TabIndex = 36
        Me.lblTopSettings.Text = "SETTINGS"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdBack)
        Me.Panel3.Controls.Add(Me.lblBudgetingSecurity)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 18)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(301, 77)
        Me.Panel3.TabIndex = 42
        '
        'cmdBack
        '
        Me.cmdBack.FlatAppearance.BorderSize = 0
        Me.cmdBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBack.Image = CType(resources.GetObject("cmdBack.Image"), System.Drawing.Image)
        Me.cmdBack.Location = New System.Drawing.Point(0, 35)
        Me.cmdBack.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(28, 28)
        Me.cmdBack.TabIndex = 38
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'lblBudgetingSecurity
        '
        Me.lblBudgetingSecurity.AutoSize = True
        Me.lblBudgetingSecurity.Font = New System.Drawing.Font("Segoe UI", 21.75!)
        Me.lblBudgetingSecurity.Location = New System.Drawing.Point(-6, -5)
        Me.lblBudgetingSecurity.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBudgetingSecurity.Name = "lblBudgetingSecurity"
        Me.lblBudgetingSecurity.Size = New System.Drawing.Size(114, 40)
        Me.lblBudgetingSecurity.TabIndex = 37
        Me.lblBudgetingSecurity.Text = "security"
        '
        'BudgetingSecurity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tblControls)
        Me.Name = "BudgetingSecurity"
        Me.Size = New System.Drawing.Size(301, 393)
        Me.tblControls.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        CType(Me.ptbAddIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblActiveBudgetControls.ResumeLayout(False)
        Me.tblActiveBudgetControls.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tblControls As TableLayoutPanel
    Friend WithEvents lblTopSettings As Label
    Friend WithEvents lblBudgetingSecurity As Label
    Friend WithEvents cmdBack As Button
    Friend WithEvents pnlButtons As Panel
    Friend WithEvents tblActiveBudgetControls As TableLayoutPanel
    Friend WithEvents lblHelpText As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents lblAddBudget As Label
    Friend WithEvents ptbAddIcon As PictureBox
End Class
