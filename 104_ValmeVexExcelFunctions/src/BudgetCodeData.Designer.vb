<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetCodeData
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetCodeData))
        Me.lblBudgets = New System.Windows.Forms.Label()
        Me.lblTopBudgets = New System.Windows.Forms.Label()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.pnlControls = New System.Windows.Forms.Panel()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.lblDelete = New System.Windows.Forms.Label()
        Me.lblSave = New System.Windows.Forms.Label()
        Me.ptbDeleteIcon = New System.Windows.Forms.PictureBox()
        Me.ptbAddIcon = New System.Windows.Forms.PictureBox()
        Me.tblBudgetControls = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlControls.SuspendLayout()
        CType(Me.ptbDeleteIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ptbAddIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblBudgetControls.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblBudgets
        '
        Me.lblBudgets.AutoSize = True
        Me.lblBudgets.Font = New System.Drawing.Font("Segoe UI", 21.75!)
        Me.lblBudgets.Location = New System.Drawing.Point(-7, -3)
        Me.lblBudgets.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBudgets.Name = "lblBudgets"
        Me.lblBudgets.Size = New System.Drawing.Size(169, 40)
        Me.lblBudgets.TabIndex = 39
        Me.lblBudgets.Text = "new budget"
        '
        'lblTopBudgets
        '
        Me.lblTopBudgets.AutoSize = True
        Me.lblTopBudgets.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblTopBudgets.Location = New System.Drawing.Point(-3, -3)
        Me.lblTopBudgets.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTopBudgets.Name = "lblTopBudgets"
        Me.lblTopBudgets.Size = New System.Drawing.Size(57, 15)
        Me.lblTopBudgets.TabIndex = 38
        Me.lblTopBudgets.Text = "BUDGETS"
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
        Me.cmdBack.TabIndex = 37
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'pnlControls
        '
        Me.pnlControls.Controls.Add(Me.txtDescription)
        Me.pnlControls.Controls.Add(Me.txtCode)
        Me.pnlControls.Controls.Add(Me.lblDescription)
        Me.pnlControls.Controls.Add(Me.lblCode)
        Me.pnlControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlControls.Location = New System.Drawing.Point(0, 95)
        Me.pnlControls.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(249, 416)
        Me.pnlControls.TabIndex = 40
        '
        'txtDescription
        '
        Me.txtDescription.AcceptsReturn = True
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescription.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.Location = New System.Drawing.Point(4, 100)
        Me.txtDescription.Margin = New System.Windows.Forms.Padding(30)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(232, 93)
        Me.txtDescription.TabIndex = 40
        '
        'txtCode
        '
        Me.txtCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCode.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCode.Location = New System.Drawing.Point(4, 34)
        Me.txtCode.Margin = New System.Windows.Forms.Padding(0)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(232, 25)
        Me.txtCode.TabIndex = 39
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblDescription.Location = New System.Drawing.Point(0, 75)
        Me.lblDescription.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(441, 23)
        Me.lblDescription.TabIndex = 38
        Me.lblDescription.Text = "{BUDGETING_SETTINGS_BUDGET_CODES_DESCRIPTION}"
        '
        'lblCode
        '
        Me.lblCode.AutoSize = True
        Me.lblCode.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCode.Font = New System.Drawing.Font("Segoe UI", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCode.Location = New System.Drawing.Point(0, 13)
        Me.lblCode.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(380, 23)
        Me.lblCode.TabIndex = 37
        Me.lblCode.Text = "{BUDGETING_SETTINGS_BUDGET_CODES_CODE}"
        '
        'lblDelete
        '
        Me.lblDelete.AutoSize = True
        Me.lblDelete.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblDelete.Location = New System.Drawing.Point(36, 39)
        Me.lblDelete.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDelete.Name = "lblDelete"
        Me.lblDelete.Size = New System.Drawing.Size(464, 23)
        Me.lblDelete.TabIndex = 2
        Me.lblDelete.Text = "{BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_DELETE}"
        '
        'lblSave
        '
        Me.lblSave.AutoSize = True
        Me.lblSave.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblSave.Location = New System.Drawing.Point(36, 5)
        Me.lblSave.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSave.Name = "lblSave"
        Me.lblSave.Size = New System.Drawing.Size(448, 23)
        Me.lblSave.TabIndex = 0
        Me.lblSave.Text = "{BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_SAVE}"
        '
        'ptbDeleteIcon
        '
        Me.ptbDeleteIcon.Image = CType(resources.GetObject("ptbDeleteIcon.Image"), System.Drawing.Image)
        Me.ptbDeleteIcon.Location = New System.Drawing.Point(5, 38)
        Me.ptbDeleteIcon.Margin = New System.Windows.Forms.Padding(0)
        Me.ptbDeleteIcon.Name = "ptbDeleteIcon"
        Me.ptbDeleteIcon.Size = New System.Drawing.Size(28, 28)
        Me.ptbDeleteIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ptbDeleteIcon.TabIndex = 3
        Me.ptbDeleteIcon.TabStop = False
        '
        'ptbAddIcon
        '
        Me.ptbAddIcon.Image = CType(resources.GetObject("ptbAddIcon.Image"), System.Drawing.Image)
        Me.ptbAddIcon.Location = New System.Drawing.Point(5, 4)
        Me.ptbAddIcon.Margin = New System.Windows.Forms.Padding(0)
        Me.ptbAddIcon.Name = "ptbAddIcon"
        Me.ptbAddIcon.Size = New System.Drawing.Size(28, 28)
        Me.ptbAddIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ptbAddIcon.TabIndex = 1
        Me.ptbAddIcon.TabStop = False
        '
        'tblBudgetControls
        '
        Me.tblBudgetControls.ColumnCount = 1
        Me.tblBudgetControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetControls.Controls.Add(Me.pnlButtons, 0, 3)
        Me.tblBudgetControls.Controls.Add(Me.Panel2, 0, 1)
        Me.tblBudgetControls.Controls.Add(Me.pnlControls, 0, 2)
        Me.tblBudgetControls.Controls.Add(Me.Panel3, 0, 0)
        Me.tblBudgetControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblBudgetControls.Location = New System.Drawing.Point(0, 0)
        Me.tblBudgetControls.Name = "tblBudgetControls"
        Me.tblBudgetControls.RowCount = 4
        Me.tblBudgetControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.tblBudgetControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 77.0!))
        Me.tblBudgetControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetControls.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetControls.Size = New System.Drawing.Size(249, 581)
        Me.tblBudgetControls.TabIndex = 42
        '
        'pnlButtons
        '
        Me.pnlButtons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlButtons.BackColor = System.Drawing.Color.DarkGray
        Me.pnlButtons.Controls.Add(Me.lblSave)
        Me.pnlButtons.Controls.Add(Me.ptbDeleteIcon)
        Me.pnlButtons.Controls.Add(Me.lblDelete)
        Me.pnlButtons.Controls.Add(Me.ptbAddIcon)
        Me.pnlButtons.Location = New System.Drawing.Point(0, 511)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(249, 70)
        Me.pnlButtons.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cmdBack)
        Me.Panel2.Controls.Add(Me.lblBudgets)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 18)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(249, 77)
        Me.Panel2.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblTopBudgets)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(249, 18)
        Me.Panel3.TabIndex = 44
        '
        'BudgetCodeData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tblBudgetControls)
        Me.Name = "BudgetCodeData"
        Me.Size = New System.Drawing.Size(249, 581)
        Me.pnlControls.ResumeLayout(False)
        Me.pnlControls.PerformLayout()
        CType(Me.ptbDeleteIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ptbAddIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblBudgetControls.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblBudgets As Label
    Friend WithEvents lblTopBudgets As Label
    Friend WithEvents cmdBack As Button
    Friend WithEvents pnlControls As Panel
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents txtCode As TextBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents lblCode As Label
    Friend WithEvents lblSave As Label
    Friend WithEvents tblBudgetControls As TableLayoutPanel
    Friend WithEvents ptbAddIcon As PictureBox
    Friend WithEvents ptbDeleteIcon As PictureBox
    Friend WithEvents lblDelete As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents pnlButtons As Panel
End Class
