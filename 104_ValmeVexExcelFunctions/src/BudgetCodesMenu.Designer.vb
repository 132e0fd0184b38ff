<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetCodesMenu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetCodesMenu))
        Me.PnlControls = New System.Windows.Forms.Panel()
        Me.lblNoBudgetCodes = New System.Windows.Forms.Label()
        Me.CodesExsist = New Global.ValmeVex.ExcelFunctions.BudgetCodes_CodesExist()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.lblTopSettings = New System.Windows.Forms.Label()
        Me.lblBudgets = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.lblAddBudget = New System.Windows.Forms.Label()
        Me.ptbAddIcon = New System.Windows.Forms.PictureBox()
        Me.tblBudgetCodes = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.DropDownListSelection1 = New Global.ValmeVex.ExcelFunctions.DropDownListSelection()
        Me.DropDownListSelection2 = New Global.ValmeVex.ExcelFunctions.DropDownListSelection()
        Me.PnlControls.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.ptbAddIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblBudgetCodes.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlControls
        '
        Me.PnlControls.Controls.Add(Me.lblNoBudgetCodes)
        Me.PnlControls.Controls.Add(Me.CodesExsist)
        Me.PnlControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlControls.Location = New System.Drawing.Point(3, 98)
        Me.PnlControls.Name = "PnlControls"
        Me.PnlControls.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.PnlControls.Size = New System.Drawing.Size(574, 309)
        Me.PnlControls.TabIndex = 2
        '
        'lblNoBudgetCodes
        '
        Me.lblNoBudgetCodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNoBudgetCodes.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblNoBudgetCodes.Location = New System.Drawing.Point(8, 43)
        Me.lblNoBudgetCodes.Margin = New System.Windows.Forms.Padding(0)
        Me.lblNoBudgetCodes.Name = "lblNoBudgetCodes"
        Me.lblNoBudgetCodes.Size = New System.Drawing.Size(547, 21)
        Me.lblNoBudgetCodes.TabIndex = 4
        Me.lblNoBudgetCodes.Text = "{BUDGETING_SETTINGS_BUDGET_CODES_NONE}"
        '
        'CodesExsist
        '
        Me.CodesExsist.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CodesExsist.BackColor = System.Drawing.Color.White
        Me.CodesExsist.Location = New System.Drawing.Point(87, 91)
        Me.CodesExsist.Margin = New System.Windows.Forms.Padding(0)
        Me.CodesExsist.Name = "CodesExsist"
        Me.CodesExsist.Size = New System.Drawing.Size(228, 127)
        Me.CodesExsist.TabIndex = 2
        '
        'cmdBack
        '
        Me.cmdBack.FlatAppearance.BorderSize = 0
        Me.cmdBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBack.Image = CType(resources.GetObject("cmdBack.Image"), System.Drawing.Image)
        Me.cmdBack.Location = New System.Drawing.Point(0, 36)
        Me.cmdBack.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(28, 28)
        Me.cmdBack.TabIndex = 34
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'lblTopSettings
        '
        Me.lblTopSettings.AutoSize = True
        Me.lblTopSettings.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblTopSettings.Location = New System.Drawing.Point(-3, -3)
        Me.lblTopSettings.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTopSettings.Name = "lblTopSettings"
        Me.lblTopSettings.Size = New System.Drawing.Size(59, 15)
        Me.lblTopSettings.TabIndex = 35
        Me.lblTopSettings.Text = "SETTINGS"
        '
        'lblBudgets
        '
        Me.lblBudgets.AutoSize = True
        Me.lblBudgets.Font = New System.Drawing.Font("Segoe UI", 21.75!)
        Me.lblBudgets.Location = New System.Drawing.Point(-7, -3)
        Me.lblBudgets.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBudgets.Name = "lblBudgets"
        Me.lblBudgets.Size = New System.Drawing.Size(121, 40)
        Me.lblBudgets.TabIndex = 36
        Me.lblBudgets.Text = "budgets"
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.DarkGray
        Me.pnlButtons.Controls.Add(Me.lblAddBudget)
        Me.pnlButtons.Controls.Add(Me.ptbAddIcon)
        Me.pnlButtons.Location = New System.Drawing.Point(3, 413)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(574, 35)
        Me.pnlButtons.TabIndex = 37
        '
        'lblAddBudget
        '
        Me.lblAddBudget.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAddBudget.AutoSize = True
        Me.lblAddBudget.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAddBudget.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblAddBudget.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAddBudget.Location = New System.Drawing.Point(38, 6)
        Me.lblAddBudget.Margin = New System.Windows.Forms.Padding(0)
        Me.lblAddBudget.Name = "lblAddBudget"
        Me.lblAddBudget.Size = New System.Drawing.Size(443, 23)
        Me.lblAddBudget.TabIndex = 0
        Me.lblAddBudget.Text = "{BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_ADD}"
        '
        'ptbAddIcon
        '
        Me.ptbAddIcon.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ptbAddIcon.Image = CType(resources.GetObject("ptbAddIcon.Image"), System.Drawing.Image)
        Me.ptbAddIcon.Location = New System.Drawing.Point(5, 4)
        Me.ptbAddIcon.Margin = New System.Windows.Forms.Padding(0)
        Me.ptbAddIcon.Name = "ptbAddIcon"
        Me.ptbAddIcon.Size = New System.Drawing.Size(28, 28)
        Me.ptbAddIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ptbAddIcon.TabIndex = 0
        Me.ptbAddIcon.TabStop = False
        '
        'tblBudgetCodes
        '
        Me.tblBudgetCodes.ColumnCount = 1
        Me.tblBudgetCodes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetCodes.Controls.Add(Me.pnlButtons, 0, 3)
        Me.tblBudgetCodes.Controls.Add(Me.PnlControls, 0, 2)
        Me.tblBudgetCodes.Controls.Add(Me.Panel2, 0, 0)
        Me.tblBudgetCodes.Controls.Add(Me.Panel3, 0, 1)
        Me.tblBudgetCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblBudgetCodes.Location = New System.Drawing.Point(0, 0)
        Me.tblBudgetCodes.Margin = New System.Windows.Forms.Padding(0)
        Me.tblBudgetCodes.Name = "tblBudgetCodes"
        Me.tblBudgetCodes.RowCount = 4
        Me.tblBudgetCodes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.tblBudgetCodes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 77.0!))
        Me.tblBudgetCodes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetCodes.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetCodes.Size = New System.Drawing.Size(580, 451)
        Me.tblBudgetCodes.TabIndex = 38
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblTopSettings)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(580, 18)
        Me.Panel2.TabIndex = 38
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdBack)
        Me.Panel3.Controls.Add(Me.lblBudgets)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 18)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(580, 77)
        Me.Panel3.TabIndex = 39
        '
        'DropDownListSelection1
        '
        Me.DropDownListSelection1.BackColor = System.Drawing.Color.Transparent
        Me.DropDownListSelection1.DataColumn = Nothing
        Me.DropDownListSelection1.Location = New System.Drawing.Point(0, 0)
        Me.DropDownListSelection1.MaxDropDownHeight = 100
        Me.DropDownListSelection1.MultiSelections = False
        Me.DropDownListSelection1.Name = "DropDownListSelection1"
        Me.DropDownListSelection1.Selection = ""
        Me.DropDownListSelection1.Size = New System.Drawing.Size(257, 25)
        Me.DropDownListSelection1.TabIndex = 0
        '
        'DropDownListSelection2
        '
        Me.DropDownListSelection2.BackColor = System.Drawing.Color.Transparent
        Me.DropDownListSelection2.DataColumn = Nothing
        Me.DropDownListSelection2.Location = New System.Drawing.Point(0, 0)
        Me.DropDownListSelection2.MaxDropDownHeight = 100
        Me.DropDownListSelection2.MultiSelections = False
        Me.DropDownListSelection2.Name = "DropDownListSelection2"
        Me.DropDownListSelection2.Selection = ""
        Me.DropDownListSelection2.Size = New System.Drawing.Size(257, 25)
        Me.DropDownListSelection2.TabIndex = 0
        '
        'BudgetCodesMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tblBudgetCodes)
        Me.Name = "BudgetCodesMenu"
        Me.Size = New System.Drawing.Size(580, 451)
        Me.PnlControls.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        CType(Me.ptbAddIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblBudgetCodes.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlControls As Panel
	Friend WithEvents cmdBack As Button
	Friend WithEvents lblTopSettings As Label
	Friend WithEvents lblBudgets As Label
    Friend WithEvents CodesExsist As BudgetCodes_CodesExist
    Friend WithEvents pnlButtons As Panel
    Friend WithEvents lblAddBudget As Label
    Friend WithEvents DropDownListSelection1 As DropDownListSelection
    Friend WithEvents DropDownListSelection2 As DropDownListSelection
    Friend WithEvents tblBudgetCodes As TableLayoutPanel
    Friend WithEvents ptbAddIcon As PictureBox
    Friend WithEvents lblNoBudgetCodes As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
End Class
