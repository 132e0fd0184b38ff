<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntelligenceTaskPane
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
        Me.lblIntelligenceHeading = New System.Windows.Forms.Label()
        Me.lblListsHeading = New System.Windows.Forms.Label()
        Me.lblFunctionsHeading = New System.Windows.Forms.Label()
        Me.lblAccountSetsHeading = New System.Windows.Forms.Label()
        Me.cmdManageAccountSets = New System.Windows.Forms.Button()
        Me.metpgbProgress = New Global.ValmeVex.ExcelFunctions.MetroStyleProgressPanel()
        Me.metcboCompanies = New Global.ValmeVex.ExcelFunctions.MetroStyleDropDownPicker()
        Me.metlstFunctions = New Global.ValmeVex.ExcelFunctions.MetroStyleList()
        Me.metlstLists = New Global.ValmeVex.ExcelFunctions.MetroStyleList()
        Me.metlstLayouts = New Global.ValmeVex.ExcelFunctions.MetroStyleList()
        Me.meterrError = New Global.ValmeVex.ExcelFunctions.MetroStyleErrorPanel()
        Me.SuspendLayout()
        '
        'lblIntelligenceHeading
        '
        Me.lblIntelligenceHeading.AutoSize = True
        Me.lblIntelligenceHeading.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIntelligenceHeading.ForeColor = System.Drawing.Color.Black
        Me.lblIntelligenceHeading.Location = New System.Drawing.Point(18, 3)
        Me.lblIntelligenceHeading.Name = "lblIntelligenceHeading"
        Me.lblIntelligenceHeading.Size = New System.Drawing.Size(194, 25)
        Me.lblIntelligenceHeading.TabIndex = 1
        Me.lblIntelligenceHeading.Text = "SAGE INTELLIGENCE"
        Me.lblIntelligenceHeading.Visible = False
        '
        'lblListsHeading
        '
        Me.lblListsHeading.AutoSize = True
        Me.lblListsHeading.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListsHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.lblListsHeading.Location = New System.Drawing.Point(14, 25)
        Me.lblListsHeading.Name = "lblListsHeading"
        Me.lblListsHeading.Size = New System.Drawing.Size(47, 20)
        Me.lblListsHeading.TabIndex = 2
        Me.lblListsHeading.Text = "LISTS"
        '
        'lblFunctionsHeading
        '
        Me.lblFunctionsHeading.AutoSize = True
        Me.lblFunctionsHeading.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFunctionsHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(38, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.lblFunctionsHeading.Location = New System.Drawing.Point(14, 245)
        Me.lblFunctionsHeading.Name = "lblFunctionsHeading"
        Me.lblFunctionsHeading.Size = New System.Drawing.Size(90, 20)
        Me.lblFunctionsHeading.TabIndex = 3
        Me.lblFunctionsHeading.Text = "FORMULAS"
        '
        'lblAccountSetsHeading
        '
        Me.lblAccountSetsHeading.AutoSize = True
        Me.lblAccountSetsHeading.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccountSetsHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblAccountSetsHeading.Location = New System.Drawing.Point(14, 471)
        Me.lblAccountSetsHeading.Name = "lblAccountSetsHeading"
        Me.lblAccountSetsHeading.Size = New System.Drawing.Size(118, 20)
        Me.lblAccountSetsHeading.TabIndex = 4
        Me.lblAccountSetsHeading.Text = "ACCOUNT SETS"
        Me.lblAccountSetsHeading.Visible = False
        '
        'cmdManageAccountSets
        '
        Me.cmdManageAccountSets.BackColor = System.Drawing.Color.White
        Me.cmdManageAccountSets.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.cmdManageAccountSets.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdManageAccountSets.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdManageAccountSets.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdManageAccountSets.Location = New System.Drawing.Point(18, 499)
        Me.cmdManageAccountSets.Name = "cmdManageAccountSets"
        Me.cmdManageAccountSets.Size = New System.Drawing.Size(90, 28)
        Me.cmdManageAccountSets.TabIndex = 5
        Me.cmdManageAccountSets.Text = "Manage..."
        Me.cmdManageAccountSets.UseVisualStyleBackColor = False
        Me.cmdManageAccountSets.Visible = False
        '
        'metpgbProgress
        '
        Me.metpgbProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metpgbProgress.BackColor = System.Drawing.Color.Gainsboro
        Me.metpgbProgress.Location = New System.Drawing.Point(0, 435)
        Me.metpgbProgress.Name = "metpgbProgress"
        Me.metpgbProgress.ProgressHeader = "Loading..."
        Me.metpgbProgress.ProgressHeaderTextColor = System.Drawing.Color.FromArgb(CType(CType(73, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.metpgbProgress.ProgressPercent = 0
        Me.metpgbProgress.ProgressStatus = "Loading..."
        Me.metpgbProgress.ProgressStatusTextColor = System.Drawing.Color.FromArgb(CType(CType(73, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.metpgbProgress.ProgressStyle = System.Windows.Forms.ProgressBarStyle.Blocks
        Me.metpgbProgress.Size = New System.Drawing.Size(232, 109)
        Me.metpgbProgress.TabIndex = 9
        Me.metpgbProgress.Visible = False
        '
        'metcboCompanies
        '
        Me.metcboCompanies.BackColor = System.Drawing.Color.White
        Me.metcboCompanies.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(27, Byte), Integer))
        Me.metcboCompanies.HoverColor = System.Drawing.Color.Empty
        Me.metcboCompanies.ListHeaderText = "Select a GL Company"
        Me.metcboCompanies.Location = New System.Drawing.Point(155, 20)
        Me.metcboCompanies.Name = "metcboCompanies"
        Me.metcboCompanies.SelectedText = ""
        Me.metcboCompanies.Size = New System.Drawing.Size(70, 28)
        Me.metcboCompanies.TabIndex = 8
        Me.metcboCompanies.TextColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(47, Byte), Integer))
        '
        'metlstFunctions
        '
        Me.metlstFunctions.AutoScroll = True
        Me.metlstFunctions.BackColor = System.Drawing.Color.White
        Me.metlstFunctions.BorderColor = System.Drawing.Color.Empty
        Me.metlstFunctions.GridLines = False
        Me.metlstFunctions.Location = New System.Drawing.Point(20, 274)
        Me.metlstFunctions.Name = "metlstFunctions"
        Me.metlstFunctions.NoBorder = False
        Me.metlstFunctions.RowBackgroundColor = System.Drawing.Color.White
        Me.metlstFunctions.RowBorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstFunctions.RowCount = 0
        Me.metlstFunctions.RowCursor = Nothing
        Me.metlstFunctions.RowHeight = 30
        Me.metlstFunctions.RowMouseHoverColor = System.Drawing.Color.White
        Me.metlstFunctions.RowTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstFunctions.ScrollBarColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstFunctions.Size = New System.Drawing.Size(227, 153)
        Me.metlstFunctions.TabIndex = 7
        '
        'metlstLists
        '
        Me.metlstLists.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metlstLists.AutoScroll = True
        Me.metlstLists.BackColor = System.Drawing.Color.White
        Me.metlstLists.BorderColor = System.Drawing.Color.Empty
        Me.metlstLists.GridLines = False
        Me.metlstLists.Location = New System.Drawing.Point(21, 57)
        Me.metlstLists.Name = "metlstLists"
        Me.metlstLists.NoBorder = False
        Me.metlstLists.RowBackgroundColor = System.Drawing.Color.White
        Me.metlstLists.RowBorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstLists.RowCount = 0
        Me.metlstLists.RowCursor = Nothing
        Me.metlstLists.RowHeight = 30
        Me.metlstLists.RowMouseHoverColor = System.Drawing.Color.White
        Me.metlstLists.RowTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstLists.ScrollBarColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstLists.Size = New System.Drawing.Size(226, 185)
        Me.metlstLists.TabIndex = 6
        '
        'metlstLayouts
        '
        Me.metlstLayouts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metlstLayouts.AutoScroll = True
        Me.metlstLayouts.BackColor = System.Drawing.Color.White
        Me.metlstLayouts.BorderColor = System.Drawing.Color.Empty
        Me.metlstLayouts.GridLines = False
        Me.metlstLayouts.Location = New System.Drawing.Point(21, 57)
        Me.metlstLayouts.Name = "metlstLayouts"
        Me.metlstLayouts.NoBorder = False
        Me.metlstLayouts.RowBackgroundColor = System.Drawing.Color.White
        Me.metlstLayouts.RowBorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstLayouts.RowCount = 0
        Me.metlstLayouts.RowCursor = Nothing
        Me.metlstLayouts.RowHeight = 30
        Me.metlstLayouts.RowMouseHoverColor = System.Drawing.Color.White
        Me.metlstLayouts.RowTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstLayouts.ScrollBarColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstLayouts.Size = New System.Drawing.Size(226, 185)
        Me.metlstLayouts.TabIndex = 15
        '
        'meterrError
        '
        Me.meterrError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.meterrError.AutoScroll = True
        Me.meterrError.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.meterrError.ErrorHeading = "Error Heading..."
        Me.meterrError.ErrorText = "Error Text" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Goes here"
        Me.meterrError.Location = New System.Drawing.Point(-1, 413)
        Me.meterrError.Name = "meterrError"
        Me.meterrError.Size = New System.Drawing.Size(232, 132)
        Me.meterrError.TabIndex = 10
        '
        'IntelligenceTaskPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.meterrError)
        Me.Controls.Add(Me.metpgbProgress)
        Me.Controls.Add(Me.metcboCompanies)
        Me.Controls.Add(Me.metlstFunctions)
        Me.Controls.Add(Me.metlstLists)
        Me.Controls.Add(Me.cmdManageAccountSets)
        Me.Controls.Add(Me.lblAccountSetsHeading)
        Me.Controls.Add(Me.lblFunctionsHeading)
        Me.Controls.Add(Me.lblListsHeading)
        Me.Controls.Add(Me.lblIntelligenceHeading)
        Me.Name = "IntelligenceTaskPane"
        Me.Size = New System.Drawing.Size(232, 544)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblIntelligenceHeading As System.Windows.Forms.Label
    Friend WithEvents lblListsHeading As System.Windows.Forms.Label
    Friend WithEvents lblFunctionsHeading As System.Windows.Forms.Label
    Friend WithEvents lblAccountSetsHeading As System.Windows.Forms.Label
    Friend WithEvents cmdManageAccountSets As System.Windows.Forms.Button
    Friend WithEvents metlstLists As MetroStyleList
    Friend WithEvents metlstLayouts As MetroStyleList
    Friend WithEvents metlstFunctions As MetroStyleList
    Friend WithEvents metcboCompanies As MetroStyleDropDownPicker
    Friend WithEvents metpgbProgress As MetroStyleProgressPanel
    Friend WithEvents meterrError As MetroStyleErrorPanel
End Class
