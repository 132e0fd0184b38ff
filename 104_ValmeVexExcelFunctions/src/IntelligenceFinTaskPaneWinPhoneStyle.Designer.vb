<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntelligenceFinTaskPaneWinPhoneStyle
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IntelligenceFinTaskPaneWinPhoneStyle))
        Me.lblListsTab = New System.Windows.Forms.Label()
        Me.lblFunctionsTab = New System.Windows.Forms.Label()
        Me.lblReportingTreesTab = New System.Windows.Forms.Label()
        Me.lblToolsTab = New System.Windows.Forms.Label()
        Me.lblLayoutsTab = New System.Windows.Forms.Label()
        Me.lblEllipsisTab = New System.Windows.Forms.Label()
        Me.lbEllipsisListBox = New System.Windows.Forms.ListBox()
        Me.cmdManageTrees = New System.Windows.Forms.Button()
        Me.cmdManageLayouts = New System.Windows.Forms.Button()
        Me.lblMissingAccountsHeading = New System.Windows.Forms.Label()
        Me.cmdCurrentSheet = New System.Windows.Forms.Button()
        Me.cmdAllSheets = New System.Windows.Forms.Button()
        Me.lblNewAccountsHeading = New System.Windows.Forms.Label()
        Me.lblMissingAccountsDescription = New System.Windows.Forms.Label()
        Me.lblNewAccountsDescription = New System.Windows.Forms.Label()
        Me.cmdNewAccountsSetup = New System.Windows.Forms.Button()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.cmdNewAccountsRefresh = New System.Windows.Forms.Button()
        Me.DynamicRangesTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DynamicRanges = New Global.ValmeVex.ExcelFunctions.IntelligenceDynamicRanges()
        Me.metddlMissingAccountsQueryType = New Global.ValmeVex.ExcelFunctions.MetroStyleDropDownPicker()
        Me.metcboCompanies = New Global.ValmeVex.ExcelFunctions.MetroStyleDropDownPicker()
        Me.ReportingTrees = New Global.ValmeVex.ExcelFunctions.IntelligenceReportingTrees()
        Me.Functions = New Global.ValmeVex.ExcelFunctions.IntelligenceFunctions()
        Me.Lists = New Global.ValmeVex.ExcelFunctions.IntelligenceLists()
        Me.Layouts = New Global.ValmeVex.ExcelFunctions.IntelligenceLayouts()
        Me.SuspendLayout()
        '
        'lblListsTab
        '
        Me.lblListsTab.AutoSize = True
        Me.lblListsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListsTab.Location = New System.Drawing.Point(1, 0)
        Me.lblListsTab.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblListsTab.Name = "lblListsTab"
        Me.lblListsTab.Size = New System.Drawing.Size(65, 40)
        Me.lblListsTab.TabIndex = 10
        Me.lblListsTab.Text = "lists"
        '
        'lblFunctionsTab
        '
        Me.lblFunctionsTab.AutoSize = True
        Me.lblFunctionsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFunctionsTab.Location = New System.Drawing.Point(57, 0)
        Me.lblFunctionsTab.Name = "lblFunctionsTab"
        Me.lblFunctionsTab.Size = New System.Drawing.Size(128, 40)
        Me.lblFunctionsTab.TabIndex = 11
        Me.lblFunctionsTab.Text = "formulas"
        '
        'lblReportingTreesTab
        '
        Me.lblReportingTreesTab.AutoSize = True
        Me.lblReportingTreesTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportingTreesTab.Location = New System.Drawing.Point(174, 0)
        Me.lblReportingTreesTab.Name = "lblReportingTreesTab"
        Me.lblReportingTreesTab.Size = New System.Drawing.Size(79, 40)
        Me.lblReportingTreesTab.TabIndex = 12
        Me.lblReportingTreesTab.Text = "trees"
        '
        'lblToolsTab
        '
        Me.lblToolsTab.AutoSize = True
        Me.lblToolsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolsTab.Location = New System.Drawing.Point(220, 0)
        Me.lblToolsTab.Name = "lblToolsTab"
        Me.lblToolsTab.Size = New System.Drawing.Size(80, 40)
        Me.lblToolsTab.TabIndex = 20
        Me.lblToolsTab.Text = "tools"
        '
        'lblLayoutsTab
        '
        Me.lblLayoutsTab.AutoSize = True
        Me.lblLayoutsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLayoutsTab.Location = New System.Drawing.Point(1, 0)
        Me.lblLayoutsTab.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLayoutsTab.Name = "lblLayoutsTab"
        Me.lblLayoutsTab.Size = New System.Drawing.Size(108, 40)
        Me.lblLayoutsTab.TabIndex = 29
        Me.lblLayoutsTab.Text = "layouts"
        '
        'lblEllipsisTab
        '
        Me.lblEllipsisTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEllipsisTab.Location = New System.Drawing.Point(20, 0)
        Me.lblEllipsisTab.Name = "lblEllipsisTab"
        Me.lblEllipsisTab.Size = New System.Drawing.Size(7500, 32)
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
        Me.lbEllipsisListBox.Location = New System.Drawing.Point(120, 40)
        Me.lbEllipsisListBox.Name = "lbEllipsisListBox"
        Me.lbEllipsisListBox.Size = New System.Drawing.Size(38, 16)
        Me.lbEllipsisListBox.TabIndex = 28
        Me.lbEllipsisListBox.Visible = False
        '
        'cmdManageTrees
        '
        Me.cmdManageTrees.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdManageTrees.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdManageTrees.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdManageTrees.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdManageTrees.ForeColor = System.Drawing.Color.Black
        Me.cmdManageTrees.Location = New System.Drawing.Point(104, 69)
        Me.cmdManageTrees.Name = "cmdManageTrees"
        Me.cmdManageTrees.Size = New System.Drawing.Size(114, 31)
        Me.cmdManageTrees.TabIndex = 18
        Me.cmdManageTrees.Text = "Manage"
        Me.cmdManageTrees.UseVisualStyleBackColor = True
        '
        'cmdManageLayouts
        '
        Me.cmdManageLayouts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdManageLayouts.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdManageLayouts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdManageLayouts.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdManageLayouts.ForeColor = System.Drawing.Color.Black
        Me.cmdManageLayouts.Location = New System.Drawing.Point(104, 69)
        Me.cmdManageLayouts.Name = "cmdManageLayouts"
        Me.cmdManageLayouts.Size = New System.Drawing.Size(114, 31)
        Me.cmdManageLayouts.TabIndex = 30
        Me.cmdManageLayouts.Text = "Manage"
        Me.cmdManageLayouts.UseVisualStyleBackColor = True
        '
        'lblMissingAccountsHeading
        '
        Me.lblMissingAccountsHeading.AutoSize = True
        Me.lblMissingAccountsHeading.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.lblMissingAccountsHeading.ForeColor = System.Drawing.Color.Black
        Me.lblMissingAccountsHeading.Location = New System.Drawing.Point(6, 79)
        Me.lblMissingAccountsHeading.Name = "lblMissingAccountsHeading"
        Me.lblMissingAccountsHeading.Size = New System.Drawing.Size(131, 21)
        Me.lblMissingAccountsHeading.TabIndex = 23
        Me.lblMissingAccountsHeading.Text = "Missing Accounts"
        '
        'cmdCurrentSheet
        '
        Me.cmdCurrentSheet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCurrentSheet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdCurrentSheet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCurrentSheet.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCurrentSheet.Location = New System.Drawing.Point(37, 69)
        Me.cmdCurrentSheet.Name = "cmdCurrentSheet"
        Me.cmdCurrentSheet.Size = New System.Drawing.Size(104, 28)
        Me.cmdCurrentSheet.TabIndex = 21
        Me.cmdCurrentSheet.Text = "Current Sheet"
        Me.cmdCurrentSheet.UseVisualStyleBackColor = True
        '
        'cmdAllSheets
        '
        Me.cmdAllSheets.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAllSheets.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdAllSheets.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAllSheets.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAllSheets.Location = New System.Drawing.Point(37, 103)
        Me.cmdAllSheets.Name = "cmdAllSheets"
        Me.cmdAllSheets.Size = New System.Drawing.Size(104, 28)
        Me.cmdAllSheets.TabIndex = 22
        Me.cmdAllSheets.Text = "All Sheets"
        Me.cmdAllSheets.UseVisualStyleBackColor = True
        '
        'lblNewAccountsHeading
        '
        Me.lblNewAccountsHeading.AutoSize = True
        Me.lblNewAccountsHeading.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.lblNewAccountsHeading.ForeColor = System.Drawing.Color.Black
        Me.lblNewAccountsHeading.Location = New System.Drawing.Point(5, 188)
        Me.lblNewAccountsHeading.Name = "lblNewAccountsHeading"
        Me.lblNewAccountsHeading.Size = New System.Drawing.Size(185, 21)
        Me.lblNewAccountsHeading.TabIndex = 33
        Me.lblNewAccountsHeading.Text = "Dynamic Range Manager"
        '
        'lblMissingAccountsDescription
        '
        Me.lblMissingAccountsDescription.AutoSize = True
        Me.lblMissingAccountsDescription.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.lblMissingAccountsDescription.ForeColor = System.Drawing.Color.Black
        Me.lblMissingAccountsDescription.Location = New System.Drawing.Point(8, 106)
        Me.lblMissingAccountsDescription.MaximumSize = New System.Drawing.Size(180, 0)
        Me.lblMissingAccountsDescription.Name = "lblMissingAccountsDescription"
        Me.lblMissingAccountsDescription.Size = New System.Drawing.Size(174, 39)
        Me.lblMissingAccountsDescription.TabIndex = 35
        Me.lblMissingAccountsDescription.Text = "Lists all GL accounts in the chart of accounts which are not appearing in your re" & _
    "port."
        '
        'lblNewAccountsDescription
        '
        Me.lblNewAccountsDescription.AutoSize = True
        Me.lblNewAccountsDescription.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.lblNewAccountsDescription.ForeColor = System.Drawing.Color.Black
        Me.lblNewAccountsDescription.Location = New System.Drawing.Point(7, 212)
        Me.lblNewAccountsDescription.MaximumSize = New System.Drawing.Size(180, 0)
        Me.lblNewAccountsDescription.Name = "lblNewAccountsDescription"
        Me.lblNewAccountsDescription.Size = New System.Drawing.Size(178, 104)
        Me.lblNewAccountsDescription.TabIndex = 36
        Me.lblNewAccountsDescription.Text = resources.GetString("lblNewAccountsDescription.Text")
        '
        'cmdNewAccountsSetup
        '
        Me.cmdNewAccountsSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewAccountsSetup.BackColor = System.Drawing.Color.White
        Me.cmdNewAccountsSetup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdNewAccountsSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdNewAccountsSetup.Font = New System.Drawing.Font("Segoe UI", 10.2!)
        Me.cmdNewAccountsSetup.ForeColor = System.Drawing.Color.Black
        Me.cmdNewAccountsSetup.Location = New System.Drawing.Point(104, 304)
        Me.cmdNewAccountsSetup.Name = "cmdNewAccountsSetup"
        Me.cmdNewAccountsSetup.Size = New System.Drawing.Size(114, 31)
        Me.cmdNewAccountsSetup.TabIndex = 38
        Me.cmdNewAccountsSetup.Text = "Set Up"
        Me.cmdNewAccountsSetup.UseVisualStyleBackColor = True
        '
        'cmdBack
        '
        Me.cmdBack.FlatAppearance.BorderSize = 0
        Me.cmdBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBack.Image = CType(resources.GetObject("cmdBack.Image"), System.Drawing.Image)
        Me.cmdBack.Location = New System.Drawing.Point(3, 40)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(21, 23)
        Me.cmdBack.TabIndex = 32
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdNewAccountsRefresh
        '
        Me.cmdNewAccountsRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewAccountsRefresh.BackColor = System.Drawing.Color.White
        Me.cmdNewAccountsRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdNewAccountsRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdNewAccountsRefresh.Font = New System.Drawing.Font("Segoe UI", 10.2!)
        Me.cmdNewAccountsRefresh.ForeColor = System.Drawing.Color.Black
        Me.cmdNewAccountsRefresh.Location = New System.Drawing.Point(104, 351)
        Me.cmdNewAccountsRefresh.Name = "cmdNewAccountsRefresh"
        Me.cmdNewAccountsRefresh.Size = New System.Drawing.Size(114, 31)
        Me.cmdNewAccountsRefresh.TabIndex = 40
        Me.cmdNewAccountsRefresh.Text = "Refresh"
        Me.cmdNewAccountsRefresh.UseVisualStyleBackColor = True
        '
        'DynamicRangesTooltip
        '
        Me.DynamicRangesTooltip.IsBalloon = True
        '
        'DynamicRanges
        '
        Me.DynamicRanges.AutoSize = True
        Me.DynamicRanges.BackColor = System.Drawing.Color.White
        Me.DynamicRanges.Location = New System.Drawing.Point(-1, 0)
        Me.DynamicRanges.Name = "DynamicRanges"
        Me.DynamicRanges.Size = New System.Drawing.Size(223, 540)
        Me.DynamicRanges.TabIndex = 39
        '
        'metddlMissingAccountsQueryType
        '
        Me.metddlMissingAccountsQueryType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metddlMissingAccountsQueryType.BackColor = System.Drawing.Color.White
        Me.metddlMissingAccountsQueryType.BorderColor = System.Drawing.Color.Black
        Me.metddlMissingAccountsQueryType.DisableListHeader = True
        Me.metddlMissingAccountsQueryType.HoverColor = System.Drawing.Color.Black
        Me.metddlMissingAccountsQueryType.ListHeaderText = Nothing
        Me.metddlMissingAccountsQueryType.Location = New System.Drawing.Point(104, 151)
        Me.metddlMissingAccountsQueryType.Margin = New System.Windows.Forms.Padding(4)
        Me.metddlMissingAccountsQueryType.Name = "metddlMissingAccountsQueryType"
        Me.metddlMissingAccountsQueryType.SelectedText = "View"
        Me.metddlMissingAccountsQueryType.Size = New System.Drawing.Size(114, 31)
        Me.metddlMissingAccountsQueryType.TabIndex = 25
        Me.metddlMissingAccountsQueryType.TextColor = System.Drawing.Color.Black
        Me.metddlMissingAccountsQueryType.UseCustomWidth = True
        '
        'metcboCompanies
        '
        Me.metcboCompanies.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metcboCompanies.BackColor = System.Drawing.Color.White
        Me.metcboCompanies.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(27, Byte), Integer))
        Me.metcboCompanies.DisableListHeader = False
        Me.metcboCompanies.HoverColor = System.Drawing.Color.Empty
        Me.metcboCompanies.ListHeaderText = "Select a GL Company"
        Me.metcboCompanies.Location = New System.Drawing.Point(104, 69)
        Me.metcboCompanies.Margin = New System.Windows.Forms.Padding(4)
        Me.metcboCompanies.Name = "metcboCompanies"
        Me.metcboCompanies.SelectedText = ""
        Me.metcboCompanies.Size = New System.Drawing.Size(114, 31)
        Me.metcboCompanies.TabIndex = 9
        Me.metcboCompanies.TextColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(47, Byte), Integer))
        Me.metcboCompanies.UseCustomWidth = False
        '
        'ReportingTrees
        '
        Me.ReportingTrees.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReportingTrees.AutoSize = True
        Me.ReportingTrees.BackColor = System.Drawing.Color.White
        Me.ReportingTrees.Location = New System.Drawing.Point(-1, 111)
        Me.ReportingTrees.Margin = New System.Windows.Forms.Padding(4)
        Me.ReportingTrees.Name = "ReportingTrees"
        Me.ReportingTrees.Size = New System.Drawing.Size(202, 370)
        Me.ReportingTrees.TabIndex = 15
        '
        'Functions
        '
        Me.Functions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Functions.AutoSize = True
        Me.Functions.BackColor = System.Drawing.Color.White
        Me.Functions.Location = New System.Drawing.Point(0, 69)
        Me.Functions.Margin = New System.Windows.Forms.Padding(4)
        Me.Functions.Name = "Functions"
        Me.Functions.Size = New System.Drawing.Size(201, 461)
        Me.Functions.TabIndex = 14
        '
        'Lists
        '
        Me.Lists.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lists.AutoSize = True
        Me.Lists.BackColor = System.Drawing.Color.White
        Me.Lists.Location = New System.Drawing.Point(0, 111)
        Me.Lists.Margin = New System.Windows.Forms.Padding(4)
        Me.Lists.Name = "Lists"
        Me.Lists.Size = New System.Drawing.Size(201, 461)
        Me.Lists.TabIndex = 13
        '
        'Layouts
        '
        Me.Layouts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Layouts.AutoSize = True
        Me.Layouts.BackColor = System.Drawing.Color.White
        Me.Layouts.Location = New System.Drawing.Point(0, 111)
        Me.Layouts.Margin = New System.Windows.Forms.Padding(4)
        Me.Layouts.Name = "Layouts"
        Me.Layouts.Size = New System.Drawing.Size(222, 461)
        Me.Layouts.TabIndex = 31
        '
        'IntelligenceFinTaskPaneWinPhoneStyle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Maroon
        Me.Controls.Add(Me.cmdNewAccountsRefresh)
        Me.Controls.Add(Me.DynamicRanges)
        Me.Controls.Add(Me.cmdNewAccountsSetup)
        Me.Controls.Add(Me.metddlMissingAccountsQueryType)
        Me.Controls.Add(Me.lblNewAccountsDescription)
        Me.Controls.Add(Me.lblMissingAccountsDescription)
        Me.Controls.Add(Me.lblNewAccountsHeading)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.lblMissingAccountsHeading)
        Me.Controls.Add(Me.cmdManageTrees)
        Me.Controls.Add(Me.cmdManageLayouts)
        Me.Controls.Add(Me.metcboCompanies)
        Me.Controls.Add(Me.ReportingTrees)
        Me.Controls.Add(Me.Functions)
        Me.Controls.Add(Me.Lists)
        Me.Controls.Add(Me.Layouts)
        Me.Controls.Add(Me.lblToolsTab)
        Me.Controls.Add(Me.lblReportingTreesTab)
        Me.Controls.Add(Me.lblFunctionsTab)
        Me.Controls.Add(Me.lblListsTab)
        Me.Controls.Add(Me.lblLayoutsTab)
        Me.Controls.Add(Me.lblEllipsisTab)
        Me.Controls.Add(Me.lbEllipsisListBox)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "IntelligenceFinTaskPaneWinPhoneStyle"
        Me.Size = New System.Drawing.Size(223, 540)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents metcboCompanies As MetroStyleDropDownPicker
    Friend WithEvents lblLayoutsTab As System.Windows.Forms.Label
    Friend WithEvents lblListsTab As System.Windows.Forms.Label
    Friend WithEvents lblFunctionsTab As System.Windows.Forms.Label
    Friend WithEvents lblReportingTreesTab As System.Windows.Forms.Label
    Friend WithEvents lblToolsTab As System.Windows.Forms.Label
    Friend WithEvents lblEllipsisTab As Label
    Friend WithEvents lbEllipsisListBox As ListBox
    Friend WithEvents Layouts As IntelligenceLayouts
    Friend WithEvents Lists As IntelligenceLists
    Friend WithEvents Functions As IntelligenceFunctions
    Friend WithEvents ReportingTrees As IntelligenceReportingTrees
    Friend WithEvents cmdManageTrees As System.Windows.Forms.Button
    Friend WithEvents cmdManageLayouts As System.Windows.Forms.Button
    Friend WithEvents lblMissingAccountsHeading As System.Windows.Forms.Label
    Friend WithEvents metddlMissingAccountsQueryType As MetroStyleDropDownPicker
    Friend WithEvents cmdCurrentSheet As System.Windows.Forms.Button
    Friend WithEvents cmdAllSheets As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents lblNewAccountsHeading As System.Windows.Forms.Label
    Friend WithEvents lblMissingAccountsDescription As System.Windows.Forms.Label
    Friend WithEvents lblNewAccountsDescription As System.Windows.Forms.Label
    Friend WithEvents cmdNewAccountsSetup As System.Windows.Forms.Button
    Friend WithEvents DynamicRanges As IntelligenceDynamicRanges
    Friend WithEvents cmdNewAccountsRefresh As System.Windows.Forms.Button
    Friend WithEvents DynamicRangesTooltip As System.Windows.Forms.ToolTip

End Class
