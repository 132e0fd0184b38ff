<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntelligenceDynamicRanges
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
        Me.components = New System.ComponentModel.Container()
        Me.lblDynamicRangeHeader = New System.Windows.Forms.Label()
        Me.cmdApplyDynamicRangeFormula = New System.Windows.Forms.Button()
        Me.pnlTemplateRowRange = New System.Windows.Forms.Panel()
        Me.chkExcludeZeroRows = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdAccountRuleCell = New System.Windows.Forms.Button()
        Me.txtAccountRuleCell = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdAccountRuleColumnRange = New System.Windows.Forms.Button()
        Me.txtAccountRuleColumnRange = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdTemplateRowRange = New System.Windows.Forms.Button()
        Me.txtTemplateRowRange = New System.Windows.Forms.TextBox()
        Me.lblNewAccountsDescription = New System.Windows.Forms.Label()
        Me.pnlDynamicRangeFormulaCell = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmdDynamicRangeFormulaCell = New System.Windows.Forms.Button()
        Me.txtDynamicRangeFormulaCell = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DynamicRangesTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.BackButtonTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlTemplateRowRange.SuspendLayout()
        Me.pnlDynamicRangeFormulaCell.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDynamicRangeHeader
        '
        Me.lblDynamicRangeHeader.AutoSize = True
        Me.lblDynamicRangeHeader.Font = New System.Drawing.Font("Segoe UI", 17.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDynamicRangeHeader.ForeColor = System.Drawing.Color.Black
        Me.lblDynamicRangeHeader.Location = New System.Drawing.Point(32, 0)
        Me.lblDynamicRangeHeader.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDynamicRangeHeader.Name = "lblDynamicRangeHeader"
        Me.lblDynamicRangeHeader.Size = New System.Drawing.Size(184, 31)
        Me.lblDynamicRangeHeader.TabIndex = 11
        Me.lblDynamicRangeHeader.Text = "Dynamic Ranges"
        '
        'cmdApplyDynamicRangeFormula
        '
        Me.cmdApplyDynamicRangeFormula.BackColor = System.Drawing.Color.White
        Me.cmdApplyDynamicRangeFormula.Enabled = False
        Me.cmdApplyDynamicRangeFormula.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdApplyDynamicRangeFormula.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdApplyDynamicRangeFormula.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.cmdApplyDynamicRangeFormula.ForeColor = System.Drawing.Color.Black
        Me.cmdApplyDynamicRangeFormula.Location = New System.Drawing.Point(96, 406)
        Me.cmdApplyDynamicRangeFormula.Name = "cmdApplyDynamicRangeFormula"
        Me.cmdApplyDynamicRangeFormula.Size = New System.Drawing.Size(114, 31)
        Me.cmdApplyDynamicRangeFormula.TabIndex = 42
        Me.cmdApplyDynamicRangeFormula.Text = "Next"
        Me.cmdApplyDynamicRangeFormula.UseVisualStyleBackColor = True
        '
        'pnlTemplateRowRange
        '
        Me.pnlTemplateRowRange.Controls.Add(Me.chkExcludeZeroRows)
        Me.pnlTemplateRowRange.Controls.Add(Me.Label4)
        Me.pnlTemplateRowRange.Controls.Add(Me.cmdAccountRuleCell)
        Me.pnlTemplateRowRange.Controls.Add(Me.txtAccountRuleCell)
        Me.pnlTemplateRowRange.Controls.Add(Me.Label2)
        Me.pnlTemplateRowRange.Controls.Add(Me.cmdAccountRuleColumnRange)
        Me.pnlTemplateRowRange.Controls.Add(Me.txtAccountRuleColumnRange)
        Me.pnlTemplateRowRange.Controls.Add(Me.Label1)
        Me.pnlTemplateRowRange.Controls.Add(Me.cmdTemplateRowRange)
        Me.pnlTemplateRowRange.Controls.Add(Me.txtTemplateRowRange)
        Me.pnlTemplateRowRange.Controls.Add(Me.lblNewAccountsDescription)
        Me.pnlTemplateRowRange.Location = New System.Drawing.Point(23, 41)
        Me.pnlTemplateRowRange.Name = "pnlTemplateRowRange"
        Me.pnlTemplateRowRange.Size = New System.Drawing.Size(187, 346)
        Me.pnlTemplateRowRange.TabIndex = 53
        '
        'chkExcludeZeroRows
        '
        Me.chkExcludeZeroRows.AutoSize = True
        Me.chkExcludeZeroRows.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkExcludeZeroRows.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chkExcludeZeroRows.Location = New System.Drawing.Point(6, 328)
        Me.chkExcludeZeroRows.Name = "chkExcludeZeroRows"
        Me.chkExcludeZeroRows.Size = New System.Drawing.Size(116, 17)
        Me.chkExcludeZeroRows.TabIndex = 59
        Me.chkExcludeZeroRows.Text = "Exclude Zero Rows"
        Me.chkExcludeZeroRows.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(3, 278)
        Me.Label4.MaximumSize = New System.Drawing.Size(180, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(180, 39)
        Me.Label4.TabIndex = 58
        Me.Label4.Text = "Check the box below to exclude any rows that have zero balances in this range."
        '
        'cmdAccountRuleCell
        '
        Me.cmdAccountRuleCell.BackColor = System.Drawing.Color.Transparent
        Me.cmdAccountRuleCell.BackgroundImage = My.Resources.Resources.ExcelRange
        Me.cmdAccountRuleCell.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAccountRuleCell.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAccountRuleCell.ForeColor = System.Drawing.SystemColors.Window
        Me.cmdAccountRuleCell.Location = New System.Drawing.Point(133, 242)
        Me.cmdAccountRuleCell.Name = "cmdAccountRuleCell"
        Me.cmdAccountRuleCell.Size = New System.Drawing.Size(26, 23)
        Me.cmdAccountRuleCell.TabIndex = 57
        Me.DynamicRangesTooltip.SetToolTip(Me.cmdAccountRuleCell, "Selecting an Account Rule is only mandatory when creating a Dynamic Range at GL A" &
        "ccount Level.")
        Me.cmdAccountRuleCell.UseVisualStyleBackColor = False
        '
        'txtAccountRuleCell
        '
        Me.txtAccountRuleCell.BackColor = System.Drawing.SystemColors.Control
        Me.txtAccountRuleCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAccountRuleCell.Location = New System.Drawing.Point(4, 243)
        Me.txtAccountRuleCell.Name = "txtAccountRuleCell"
        Me.txtAccountRuleCell.ReadOnly = True
        Me.txtAccountRuleCell.Size = New System.Drawing.Size(129, 20)
        Me.txtAccountRuleCell.TabIndex = 56
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(4, 192)
        Me.Label2.MaximumSize = New System.Drawing.Size(180, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 39)
        Me.Label2.TabIndex = 55
        Me.Label2.Text = "Select the cell in the Excel worksheet that contains the Account rule for this ra" &
    "nge."
        '
        'cmdAccountRuleColumnRange
        '
        Me.cmdAccountRuleColumnRange.BackColor = System.Drawing.Color.Transparent
        Me.cmdAccountRuleColumnRange.BackgroundImage = My.Resources.Resources.ExcelRange
        Me.cmdAccountRuleColumnRange.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdAccountRuleColumnRange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAccountRuleColumnRange.ForeColor = System.Drawing.SystemColors.Window
        Me.cmdAccountRuleColumnRange.Location = New System.Drawing.Point(132, 156)
        Me.cmdAccountRuleColumnRange.Name = "cmdAccountRuleColumnRange"
        Me.cmdAccountRuleColumnRange.Size = New System.Drawing.Size(26, 23)
        Me.cmdAccountRuleColumnRange.TabIndex = 54
        Me.cmdAccountRuleColumnRange.UseVisualStyleBackColor = False
        '
        'txtAccountRuleColumnRange
        '
        Me.txtAccountRuleColumnRange.BackColor = System.Drawing.SystemColors.Control
        Me.txtAccountRuleColumnRange.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAccountRuleColumnRange.Location = New System.Drawing.Point(3, 157)
        Me.txtAccountRuleColumnRange.Name = "txtAccountRuleColumnRange"
        Me.txtAccountRuleColumnRange.ReadOnly = True
        Me.txtAccountRuleColumnRange.Size = New System.Drawing.Size(129, 20)
        Me.txtAccountRuleColumnRange.TabIndex = 53
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(3, 94)
        Me.Label1.MaximumSize = New System.Drawing.Size(180, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(162, 52)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "Select the column in the Excel worksheet that will populate with your updated lis" &
    "t of Accounts."
        '
        'cmdTemplateRowRange
        '
        Me.cmdTemplateRowRange.BackColor = System.Drawing.Color.Transparent
        Me.cmdTemplateRowRange.BackgroundImage = My.Resources.Resources.ExcelRange
        Me.cmdTemplateRowRange.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdTemplateRowRange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdTemplateRowRange.ForeColor = System.Drawing.SystemColors.Window
        Me.cmdTemplateRowRange.Location = New System.Drawing.Point(132, 55)
        Me.cmdTemplateRowRange.Name = "cmdTemplateRowRange"
        Me.cmdTemplateRowRange.Size = New System.Drawing.Size(26, 23)
        Me.cmdTemplateRowRange.TabIndex = 50
        Me.cmdTemplateRowRange.UseVisualStyleBackColor = False
        '
        'txtTemplateRowRange
        '
        Me.txtTemplateRowRange.BackColor = System.Drawing.SystemColors.Control
        Me.txtTemplateRowRange.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTemplateRowRange.Location = New System.Drawing.Point(3, 56)
        Me.txtTemplateRowRange.Name = "txtTemplateRowRange"
        Me.txtTemplateRowRange.ReadOnly = True
        Me.txtTemplateRowRange.Size = New System.Drawing.Size(129, 20)
        Me.txtTemplateRowRange.TabIndex = 49
        '
        'lblNewAccountsDescription
        '
        Me.lblNewAccountsDescription.AutoSize = True
        Me.lblNewAccountsDescription.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.lblNewAccountsDescription.ForeColor = System.Drawing.Color.Black
        Me.lblNewAccountsDescription.Location = New System.Drawing.Point(3, 5)
        Me.lblNewAccountsDescription.MaximumSize = New System.Drawing.Size(180, 0)
        Me.lblNewAccountsDescription.Name = "lblNewAccountsDescription"
        Me.lblNewAccountsDescription.Size = New System.Drawing.Size(165, 39)
        Me.lblNewAccountsDescription.TabIndex = 48
        Me.lblNewAccountsDescription.Text = "Select the range of cells in the Excel worksheet that contain your template row"
        '
        'pnlDynamicRangeFormulaCell
        '
        Me.pnlDynamicRangeFormulaCell.Controls.Add(Me.Label6)
        Me.pnlDynamicRangeFormulaCell.Controls.Add(Me.Label5)
        Me.pnlDynamicRangeFormulaCell.Controls.Add(Me.cmdDynamicRangeFormulaCell)
        Me.pnlDynamicRangeFormulaCell.Controls.Add(Me.txtDynamicRangeFormulaCell)
        Me.pnlDynamicRangeFormulaCell.Controls.Add(Me.Label3)
        Me.pnlDynamicRangeFormulaCell.Location = New System.Drawing.Point(23, 41)
        Me.pnlDynamicRangeFormulaCell.Name = "pnlDynamicRangeFormulaCell"
        Me.pnlDynamicRangeFormulaCell.Size = New System.Drawing.Size(187, 187)
        Me.pnlDynamicRangeFormulaCell.TabIndex = 56
        Me.pnlDynamicRangeFormulaCell.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(2, 111)
        Me.Label6.MaximumSize = New System.Drawing.Size(180, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 13)
        Me.Label6.TabIndex = 52
        Me.Label6.Text = "Select Finish."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(3, 131)
        Me.Label5.MaximumSize = New System.Drawing.Size(180, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(166, 52)
        Me.Label5.TabIndex = 51
        Me.Label5.Text = "This will take you back to the Tools menu where you can Set Up a new range or ref" &
    "resh existing ranges"
        '
        'cmdDynamicRangeFormulaCell
        '
        Me.cmdDynamicRangeFormulaCell.BackColor = System.Drawing.Color.Transparent
        Me.cmdDynamicRangeFormulaCell.BackgroundImage = My.Resources.Resources.ExcelRange
        Me.cmdDynamicRangeFormulaCell.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdDynamicRangeFormulaCell.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDynamicRangeFormulaCell.ForeColor = System.Drawing.SystemColors.Window
        Me.cmdDynamicRangeFormulaCell.Location = New System.Drawing.Point(134, 80)
        Me.cmdDynamicRangeFormulaCell.Name = "cmdDynamicRangeFormulaCell"
        Me.cmdDynamicRangeFormulaCell.Size = New System.Drawing.Size(26, 23)
        Me.cmdDynamicRangeFormulaCell.TabIndex = 50
        Me.cmdDynamicRangeFormulaCell.UseVisualStyleBackColor = False
        '
        'txtDynamicRangeFormulaCell
        '
        Me.txtDynamicRangeFormulaCell.BackColor = System.Drawing.SystemColors.Control
        Me.txtDynamicRangeFormulaCell.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDynamicRangeFormulaCell.Location = New System.Drawing.Point(5, 81)
        Me.txtDynamicRangeFormulaCell.Name = "txtDynamicRangeFormulaCell"
        Me.txtDynamicRangeFormulaCell.ReadOnly = True
        Me.txtDynamicRangeFormulaCell.Size = New System.Drawing.Size(129, 20)
        Me.txtDynamicRangeFormulaCell.TabIndex = 49
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(4, 16)
        Me.Label3.MaximumSize = New System.Drawing.Size(180, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(180, 52)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "You have successfully set up your formula range. Select a cell in the Excel works" &
    "heet to save this formula to."
        '
        'DynamicRangesTooltip
        '
        Me.DynamicRangesTooltip.IsBalloon = True
        '
        'cmdBack
        '
        Me.cmdBack.FlatAppearance.BorderSize = 0
        Me.cmdBack.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.cmdBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBack.Image = My.Resources.Resources.back
        Me.cmdBack.Location = New System.Drawing.Point(-2, -4)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(38, 43)
        Me.cmdBack.TabIndex = 52
        Me.BackButtonTooltip.SetToolTip(Me.cmdBack, "Back")
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'IntelligenceDynamicRanges
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlDynamicRangeFormulaCell)
        Me.Controls.Add(Me.pnlTemplateRowRange)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.cmdApplyDynamicRangeFormula)
        Me.Controls.Add(Me.lblDynamicRangeHeader)
        Me.Name = "IntelligenceDynamicRanges"
        Me.Size = New System.Drawing.Size(223, 468)
        Me.pnlTemplateRowRange.ResumeLayout(False)
        Me.pnlTemplateRowRange.PerformLayout()
        Me.pnlDynamicRangeFormulaCell.ResumeLayout(False)
        Me.pnlDynamicRangeFormulaCell.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblDynamicRangeHeader As System.Windows.Forms.Label
    Friend WithEvents cmdApplyDynamicRangeFormula As System.Windows.Forms.Button
    Friend WithEvents cmdBack As Button
    Friend WithEvents pnlTemplateRowRange As Panel
    Friend WithEvents cmdTemplateRowRange As Button
    Friend WithEvents txtTemplateRowRange As TextBox
    Friend WithEvents lblNewAccountsDescription As Label
    Friend WithEvents pnlDynamicRangeFormulaCell As Panel
    Friend WithEvents cmdDynamicRangeFormulaCell As Button
    Friend WithEvents txtDynamicRangeFormulaCell As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents cmdAccountRuleColumnRange As Button
    Friend WithEvents txtAccountRuleColumnRange As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents chkExcludeZeroRows As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdAccountRuleCell As Button
    Friend WithEvents txtAccountRuleCell As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents DynamicRangesTooltip As ToolTip
    Friend WithEvents BackButtonTooltip As ToolTip
End Class
