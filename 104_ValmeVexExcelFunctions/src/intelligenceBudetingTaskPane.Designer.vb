<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntelligenceBudetingTaskPane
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IntelligenceBudetingTaskPane))
        Me.lblToolsTab = New System.Windows.Forms.Label()
        Me.lblEllipsisTab = New System.Windows.Forms.Label()
        Me.lbEllipsisListBox = New System.Windows.Forms.ListBox()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.lblSettingsTab = New System.Windows.Forms.Label()
        Me.holdingPanel = New System.Windows.Forms.Panel()
        Me.tools = New BudgetTools()
        Me.settings = New Global.ValmeVex.ExcelFunctions.BudgetingSettingUC()
        Me.lblBudgetingHeading = New System.Windows.Forms.Label()
        Me.holdingPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblToolsTab
        '
        Me.lblToolsTab.AutoSize = True
        Me.lblToolsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolsTab.Location = New System.Drawing.Point(-7, 14)
        Me.lblToolsTab.Margin = New System.Windows.Forms.Padding(0)
        Me.lblToolsTab.Name = "lblToolsTab"
        Me.lblToolsTab.Size = New System.Drawing.Size(80, 40)
        Me.lblToolsTab.TabIndex = 20
        Me.lblToolsTab.Text = "tools"
        '
        'lblEllipsisTab
        '
        Me.lblEllipsisTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEllipsisTab.Location = New System.Drawing.Point(14, 14)
        Me.lblEllipsisTab.Margin = New System.Windows.Forms.Padding(0)
        Me.lblEllipsisTab.Name = "lblEllipsisTab"
        Me.lblEllipsisTab.Size = New System.Drawing.Size(10000, 40)
        Me.lblEllipsisTab.TabIndex = 27
        Me.lblEllipsisTab.Text = "..."
        Me.lblEllipsisTab.Visible = False
        '
        'lbEllipsisListBox
        '
        Me.lbEllipsisListBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.lbEllipsisListBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbEllipsisListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lbEllipsisListBox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEllipsisListBox.Location = New System.Drawing.Point(120, 57)
        Me.lbEllipsisListBox.Name = "lbEllipsisListBox"
        Me.lbEllipsisListBox.Size = New System.Drawing.Size(50, 20)
        Me.lbEllipsisListBox.TabIndex = 28
        Me.lbEllipsisListBox.Visible = False
        '
        'cmdBack
        '
        Me.cmdBack.FlatAppearance.BorderSize = 0
        Me.cmdBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBack.Image = CType(resources.GetObject("cmdBack.Image"), System.Drawing.Image)
        Me.cmdBack.Location = New System.Drawing.Point(2, 55)
        Me.cmdBack.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(28, 28)
        Me.cmdBack.TabIndex = 33
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'lblSettingsTab
        '
        Me.lblSettingsTab.AutoSize = True
        Me.lblSettingsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettingsTab.Location = New System.Drawing.Point(63, 14)
        Me.lblSettingsTab.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSettingsTab.Name = "lblSettingsTab"
        Me.lblSettingsTab.Size = New System.Drawing.Size(116, 40)
        Me.lblSettingsTab.TabIndex = 34
        Me.lblSettingsTab.Text = "settings"
        '
        'holdingPanel
        '
        Me.holdingPanel.Controls.Add(Me.tools)
        Me.holdingPanel.Controls.Add(Me.settings)
        Me.holdingPanel.Location = New System.Drawing.Point(4, 94)
        Me.holdingPanel.Name = "holdingPanel"
        Me.holdingPanel.Size = New System.Drawing.Size(271, 451)
        Me.holdingPanel.TabIndex = 36
        '
        'tools
        '
        Me.tools.BackColor = System.Drawing.Color.White
        Me.tools.Location = New System.Drawing.Point(3, 197)
        Me.tools.Margin = New System.Windows.Forms.Padding(0)
        Me.tools.Name = "tools"
        Me.tools.Size = New System.Drawing.Size(268, 164)
        Me.tools.TabIndex = 1
        '
        'settings
        '
        Me.settings.BackColor = System.Drawing.Color.White
        Me.settings.Location = New System.Drawing.Point(3, 37)
        Me.settings.Margin = New System.Windows.Forms.Padding(0)
        Me.settings.Name = "settings"
        Me.settings.Size = New System.Drawing.Size(271, 146)
        Me.settings.TabIndex = 0
        '
        'lblBudgetingHeading
        '
        Me.lblBudgetingHeading.AutoSize = True
        Me.lblBudgetingHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBudgetingHeading.Location = New System.Drawing.Point(-1, -3)
        Me.lblBudgetingHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBudgetingHeading.Name = "lblBudgetingHeading"
        Me.lblBudgetingHeading.Size = New System.Drawing.Size(71, 15)
        Me.lblBudgetingHeading.TabIndex = 37
        Me.lblBudgetingHeading.Text = "BUDGETING"
        '
        'IntelligenceBudetingTaskPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblBudgetingHeading)
        Me.Controls.Add(Me.holdingPanel)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.lblSettingsTab)
        Me.Controls.Add(Me.lblToolsTab)
        Me.Controls.Add(Me.lblEllipsisTab)
        Me.Controls.Add(Me.lbEllipsisListBox)
        Me.Name = "IntelligenceBudetingTaskPane"
        Me.Size = New System.Drawing.Size(274, 546)
        Me.holdingPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblToolsTab As Label
    Friend WithEvents lblEllipsisTab As Label
    Friend WithEvents lbEllipsisListBox As ListBox
    Friend WithEvents cmdBack As Button
    Friend WithEvents lblSettingsTab As Label
    Friend WithEvents holdingPanel As Panel
    Friend WithEvents settings As BudgetingSettingUC
    Friend WithEvents tools As BudgetTools
    Friend WithEvents lblBudgetingHeading As Label
End Class
