Imports System.Windows.Forms
Imports Evdavia.NET.ReportTreeInterfaces
Imports ValmeVex.ExcelFunctions.UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class IntelligenceBudTaskPaneWinPhoneStyle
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IntelligenceBudTaskPaneWinPhoneStyle))
        Me.lblListsTab = New System.Windows.Forms.Label()
        Me.lblFunctionsTab = New System.Windows.Forms.Label()
        Me.lblToolsTab = New System.Windows.Forms.Label()
        Me.lblEllipsisTab = New System.Windows.Forms.Label()
        Me.lbEllipsisListBox = New System.Windows.Forms.ListBox()
        Me.cmdManageTrees = New System.Windows.Forms.Button()
        Me.cmdManageLayouts = New System.Windows.Forms.Button()
        Me.lblMissingAccountsHeading = New System.Windows.Forms.Label()
        Me.cmdCurrentSheet = New System.Windows.Forms.Button()
        Me.cmdAllSheets = New System.Windows.Forms.Button()
        Me.lblRefresh = New System.Windows.Forms.Label()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.metddlMissingAccountsQueryType = New Global.ValmeVex.ExcelFunctions.MetroStyleDropDownPicker()
        Me.metcboCompanies = New Global.ValmeVex.ExcelFunctions.MetroStyleDropDownPicker()
        Me.Functions = New Global.ValmeVex.ExcelFunctions.IntelligenceFunctions()
        Me.Lists = New Global.ValmeVex.ExcelFunctions.IntelligenceLists()
        Me.lblNewAccountsHeading = New System.Windows.Forms.Label()
        Me.metddlNewAccountsDetail = New Global.ValmeVex.ExcelFunctions.MetroStyleDropDownPicker()
        Me.SuspendLayout()
        '
        'lblListsTab
        '
        Me.lblListsTab.AutoSize = True
        Me.lblListsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListsTab.Location = New System.Drawing.Point(1, 0)
        Me.lblListsTab.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblListsTab.Name = "lblListsTab"
        Me.lblListsTab.Size = New System.Drawing.Size(65, 40)
        Me.lblListsTab.TabIndex = 10
        Me.lblListsTab.Text = "lists"
        '
        'lblFunctionsTab
        '
        Me.lblFunctionsTab.AutoSize = True
        Me.lblFunctionsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFunctionsTab.Location = New System.Drawing.Point(76, 0)
        Me.lblFunctionsTab.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFunctionsTab.Name = "lblFunctionsTab"
        Me.lblFunctionsTab.Size = New System.Drawing.Size(128, 40)
        Me.lblFunctionsTab.TabIndex = 11
        Me.lblFunctionsTab.Text = "formulas"
        '
        'lblToolsTab
        '
        Me.lblToolsTab.AutoSize = True
        Me.lblToolsTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToolsTab.Location = New System.Drawing.Point(235, 0)
        Me.lblToolsTab.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblToolsTab.Name = "lblToolsTab"
        Me.lblToolsTab.Size = New System.Drawing.Size(80, 40)
        Me.lblToolsTab.TabIndex = 20
        Me.lblToolsTab.Text = "tools"
        '
        'lblEllipsisTab
        '
        Me.lblEllipsisTab.Font = New System.Drawing.Font("Segoe UI", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEllipsisTab.Location = New System.Drawing.Point(27, 0)
        Me.lblEllipsisTab.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEllipsisTab.Name = "lblEllipsisTab"
        Me.lblEllipsisTab.Size = New System.Drawing.Size(13333, 49)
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
        Me.lbEllipsisListBox.Location = New System.Drawing.Point(160, 49)
        Me.lbEllipsisListBox.Margin = New System.Windows.Forms.Padding(4)
        Me.lbEllipsisListBox.Name = "lbEllipsisListBox"
        Me.lbEllipsisListBox.Size = New System.Drawing.Size(67, 25)
        Me.lbEllipsisListBox.TabIndex = 28
        Me.lbEllipsisListBox.Visible = False
        '
        'cmdManageTrees
        '
        Me.cmdManageTrees.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdManageTrees.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdManageTrees.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdManageTrees.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdManageTrees.Location = New System.Drawing.Point(197, 85)
        Me.cmdManageTrees.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdManageTrees.Name = "cmdManageTrees"
        Me.cmdManageTrees.Size = New System.Drawing.Size(93, 34)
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
        Me.cmdManageLayouts.Location = New System.Drawing.Point(197, 85)
        Me.cmdManageLayouts.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdManageLayouts.Name = "cmdManageLayouts"
        Me.cmdManageLayouts.Size = New System.Drawing.Size(93, 34)
        Me.cmdManageLayouts.TabIndex = 30
        Me.cmdManageLayouts.Text = "Manage"
        Me.cmdManageLayouts.UseVisualStyleBackColor = True
        '
        'lblMissingAccountsHeading
        '
        Me.lblMissingAccountsHeading.AutoSize = True
        Me.lblMissingAccountsHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMissingAccountsHeading.Location = New System.Drawing.Point(11, 114)
        Me.lblMissingAccountsHeading.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMissingAccountsHeading.Name = "lblMissingAccountsHeading"
        Me.lblMissingAccountsHeading.Size = New System.Drawing.Size(101, 15)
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
        'lblRefresh
        '
        Me.lblRefresh.AutoSize = True
        Me.lblRefresh.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRefresh.Location = New System.Drawing.Point(11, 178)
        Me.lblRefresh.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRefresh.Name = "lblRefresh"
        Me.lblRefresh.Size = New System.Drawing.Size(46, 15)
        Me.lblRefresh.TabIndex = 32
        Me.lblRefresh.Text = "Refresh"
        '
        'cmdBack
        '
        Me.cmdBack.FlatAppearance.BorderSize = 0
        Me.cmdBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBack.Image = CType(resources.GetObject("cmdBack.Image"), System.Drawing.Image)
        Me.cmdBack.Location = New System.Drawing.Point(4, 49)
        Me.cmdBack.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(37, 34)
        Me.cmdBack.TabIndex = 33
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRefresh.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRefresh.Location = New System.Drawing.Point(196, 170)
        Me.cmdRefresh.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(94, 34)
        Me.cmdRefresh.TabIndex = 34
        Me.cmdRefresh.Text = "Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'metddlMissingAccountsQueryType
        '
        Me.metddlMissingAccountsQueryType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metddlMissingAccountsQueryType.BackColor = System.Drawing.Color.White
        Me.metddlMissingAccountsQueryType.BorderColor = System.Drawing.Color.Black
        Me.metddlMissingAccountsQueryType.DisableListHeader = True
        Me.metddlMissingAccountsQueryType.HoverColor = System.Drawing.Color.Black
        Me.metddlMissingAccountsQueryType.ListHeaderText = Nothing
        Me.metddlMissingAccountsQueryType.Location = New System.Drawing.Point(197, 110)
        Me.metddlMissingAccountsQueryType.Margin = New System.Windows.Forms.Padding(5)
        Me.metddlMissingAccountsQueryType.Name = "metddlMissingAccountsQueryType"
        Me.metddlMissingAccountsQueryType.SelectedText = "View"
        Me.metddlMissingAccountsQueryType.Size = New System.Drawing.Size(93, 34)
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
        Me.metcboCompanies.ListHeaderText = "Select a Company"
        Me.metcboCompanies.Location = New System.Drawing.Point(197, 85)
        Me.metcboCompanies.Margin = New System.Windows.Forms.Padding(5)
        Me.metcboCompanies.Name = "metcboCompanies"
        Me.metcboCompanies.SelectedText = ""
        Me.metcboCompanies.Size = New System.Drawing.Size(93, 34)
        Me.metcboCompanies.TabIndex = 9
        Me.metcboCompanies.TextColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(47, Byte), Integer))
        Me.metcboCompanies.UseCustomWidth = False
        '
        'Functions
        '
        Me.Functions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Functions.BackColor = System.Drawing.Color.White
        Me.Functions.Location = New System.Drawing.Point(0, 85)
        Me.Functions.Margin = New System.Windows.Forms.Padding(5)
        Me.Functions.Name = "Functions"
        Me.Functions.Size = New System.Drawing.Size(357, 560)
        Me.Functions.TabIndex = 14
        '
        'Lists
        '
        Me.Lists.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lists.BackColor = System.Drawing.Color.White
        Me.Lists.Location = New System.Drawing.Point(0, 137)
        Me.Lists.Margin = New System.Windows.Forms.Padding(5)
        Me.Lists.Name = "Lists"
        Me.Lists.Size = New System.Drawing.Size(357, 560)
        Me.Lists.TabIndex = 13
        '
        'lblNewAccountsHeading
        '
        Me.lblNewAccountsHeading.AutoSize = True
        Me.lblNewAccountsHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewAccountsHeading.Location = New System.Drawing.Point(11, 236)
        Me.lblNewAccountsHeading.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNewAccountsHeading.Name = "lblNewAccountsHeading"
        Me.lblNewAccountsHeading.Size = New System.Drawing.Size(117, 15)
        Me.lblNewAccountsHeading.TabIndex = 35
        Me.lblNewAccountsHeading.Text = "Show Account Detail"
        '
        'metddlNewAccountsDetail
        '
        Me.metddlNewAccountsDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metddlNewAccountsDetail.BackColor = System.Drawing.Color.White
        Me.metddlNewAccountsDetail.BorderColor = System.Drawing.Color.Black
        Me.metddlNewAccountsDetail.DisableListHeader = True
        Me.metddlNewAccountsDetail.HoverColor = System.Drawing.Color.Black
        Me.metddlNewAccountsDetail.ListHeaderText = Nothing
        Me.metddlNewAccountsDetail.Location = New System.Drawing.Point(197, 231)
        Me.metddlNewAccountsDetail.Margin = New System.Windows.Forms.Padding(5)
        Me.metddlNewAccountsDetail.Name = "metddlNewAccountsDetail"
        Me.metddlNewAccountsDetail.SelectedText = "View"
        Me.metddlNewAccountsDetail.Size = New System.Drawing.Size(93, 34)
        Me.metddlNewAccountsDetail.TabIndex = 36
        Me.metddlNewAccountsDetail.TextColor = System.Drawing.Color.Black
        Me.metddlNewAccountsDetail.UseCustomWidth = True
        '
        'IntelligenceBudTaskPaneWinPhoneStyle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblNewAccountsHeading)
        Me.Controls.Add(Me.metddlNewAccountsDetail)
        Me.Controls.Add(Me.metddlMissingAccountsQueryType)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.lblRefresh)
        Me.Controls.Add(Me.lblMissingAccountsHeading)
        Me.Controls.Add(Me.cmdManageTrees)
        Me.Controls.Add(Me.cmdManageLayouts)
        Me.Controls.Add(Me.metcboCompanies)
        Me.Controls.Add(Me.Functions)
        Me.Controls.Add(Me.Lists)
        Me.Controls.Add(Me.lblToolsTab)
        Me.Controls.Add(Me.lblFunctionsTab)
        Me.Controls.Add(Me.lblListsTab)
        Me.Controls.Add(Me.lblEllipsisTab)
        Me.Controls.Add(Me.lbEllipsisListBox)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "IntelligenceBudTaskPaneWinPhoneStyle"
        Me.Size = New System.Drawing.Size(297, 672)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents metcboCompanies As MetroStyleDropDownPicker
    Friend WithEvents lblListsTab As System.Windows.Forms.Label
    Friend WithEvents lblFunctionsTab As System.Windows.Forms.Label
    Friend WithEvents lblToolsTab As System.Windows.Forms.Label
    Friend WithEvents lblEllipsisTab As System.Windows.Forms.Label
    Friend WithEvents lbEllipsisListBox As System.Windows.Forms.ListBox
    Friend WithEvents Lists As IntelligenceLists
    Friend WithEvents Functions As IntelligenceFunctions
    Friend WithEvents cmdManageTrees As System.Windows.Forms.Button
    Friend WithEvents cmdManageLayouts As System.Windows.Forms.Button
    Friend WithEvents lblMissingAccountsHeading As System.Windows.Forms.Label
    Friend WithEvents metddlMissingAccountsQueryType As MetroStyleDropDownPicker
    Friend WithEvents cmdCurrentSheet As System.Windows.Forms.Button
    Friend WithEvents cmdAllSheets As System.Windows.Forms.Button
    Friend WithEvents lblRefresh As Label
    Friend WithEvents cmdBack As Button
    Friend WithEvents cmdRefresh As Button
    Friend WithEvents lblNewAccountsHeading As Label
    Friend WithEvents metddlNewAccountsDetail As MetroStyleDropDownPicker
End Class
