Partial Class FmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SplitContainerPanel2 = New System.Windows.Forms.SplitContainer
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.TabControlMain = New System.Windows.Forms.TabControl
        Me.tabUsers = New System.Windows.Forms.TabPage
        Me.chkUserOneClickSelect = New System.Windows.Forms.CheckBox
        Me.chkAllUsers = New System.Windows.Forms.CheckBox
        Me.panelAdvancedHider = New System.Windows.Forms.Panel
        Me.lblUserOneClickSelect = New System.Windows.Forms.Label
        Me.btnManageUsers = New System.Windows.Forms.Button
        Me.lblChangePassword = New System.Windows.Forms.LinkLabel
        Me.btnRenameUser = New System.Windows.Forms.Button
        Me.btnAddUser = New System.Windows.Forms.Button
        Me.btnDeleteUser = New System.Windows.Forms.Button
        Me.lstUsers = New System.Windows.Forms.CheckedListBox
        Me.tabReports = New System.Windows.Forms.TabPage
        Me.treeReports = New System.Windows.Forms.TreeView
        Me.gbSortByOrder = New System.Windows.Forms.GroupBox
        Me.rbSortDesc = New System.Windows.Forms.RadioButton
        Me.rbSortAsc = New System.Windows.Forms.RadioButton
        Me.gbSortBy = New System.Windows.Forms.GroupBox
        Me.rbSortName = New System.Windows.Forms.RadioButton
        Me.rbSortId = New System.Windows.Forms.RadioButton
        Me.lblOCSReports = New System.Windows.Forms.Label
        Me.chkAllReports = New System.Windows.Forms.CheckBox
        Me.lstReports = New System.Windows.Forms.CheckedListBox
        Me.tabFunctions = New System.Windows.Forms.TabPage
        Me.chkAllowEdit = New System.Windows.Forms.CheckBox
        Me.rtfOutput = New System.Windows.Forms.RichTextBox
        Me.lblSearch = New System.Windows.Forms.Label
        Me.SplitContainerMain = New System.Windows.Forms.SplitContainer
        Me.panelRoles = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblSecManEnabled = New System.Windows.Forms.Label
        Me.btnSetPassword = New System.Windows.Forms.Button
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.chkSecurityParadigm = New System.Windows.Forms.CheckBox
        Me.chkSecurityOn = New System.Windows.Forms.CheckBox
        Me.boxRoles = New System.Windows.Forms.GroupBox
        Me.lblHelp = New System.Windows.Forms.Label
        Me.btnDeleteRole = New System.Windows.Forms.Button
        Me.btnAddRole = New System.Windows.Forms.Button
        Me.treeRoles = New System.Windows.Forms.TreeView
        Me.ContextMenuStripRoles = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemRoles = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenHelpFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tipInfoUsers = New System.Windows.Forms.ToolTip(Me.components)
        Me.panelLoading = New System.Windows.Forms.Panel
        Me.tipInfoReports = New System.Windows.Forms.ToolTip(Me.components)
        Me.tipInfoGeneral = New System.Windows.Forms.ToolTip(Me.components)
        Me.tipRoles = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerMain = New System.Windows.Forms.Timer(Me.components)
        Me.tipPassword = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.SplitContainerPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerPanel2.Panel1.SuspendLayout()
        Me.SplitContainerPanel2.Panel2.SuspendLayout()
        Me.SplitContainerPanel2.SuspendLayout()
        Me.TabControlMain.SuspendLayout()
        Me.tabUsers.SuspendLayout()
        Me.panelAdvancedHider.SuspendLayout()
        Me.tabReports.SuspendLayout()
        Me.gbSortByOrder.SuspendLayout()
        Me.gbSortBy.SuspendLayout()
        Me.tabFunctions.SuspendLayout()
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerMain.Panel1.SuspendLayout()
        Me.SplitContainerMain.Panel2.SuspendLayout()
        Me.SplitContainerMain.SuspendLayout()
        Me.panelRoles.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.boxRoles.SuspendLayout()
        Me.ContextMenuStripRoles.SuspendLayout()
        Me.MenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainerPanel2
        '
        Me.SplitContainerPanel2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.SplitContainerPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerPanel2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerPanel2.MinimumSize = New System.Drawing.Size(450, 250)
        Me.SplitContainerPanel2.Name = "SplitContainerPanel2"
        Me.SplitContainerPanel2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerPanel2.Panel1
        '
        Me.SplitContainerPanel2.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerPanel2.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainerPanel2.Panel1.Controls.Add(Me.txtSearch)
        Me.SplitContainerPanel2.Panel1.Controls.Add(Me.TabControlMain)
        Me.SplitContainerPanel2.Panel1.Padding = New System.Windows.Forms.Padding(10)
        Me.SplitContainerPanel2.Panel1MinSize = 150
        '
        'SplitContainerPanel2.Panel2
        '
        Me.SplitContainerPanel2.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerPanel2.Panel2.Controls.Add(Me.rtfOutput)
        Me.SplitContainerPanel2.Panel2.Controls.Add(Me.lblSearch)
        Me.SplitContainerPanel2.Panel2.Padding = New System.Windows.Forms.Padding(10)
        Me.SplitContainerPanel2.Panel2MinSize = 80
        Me.SplitContainerPanel2.Size = New System.Drawing.Size(536, 440)
        Me.SplitContainerPanel2.SplitterDistance = 305
        Me.SplitContainerPanel2.TabIndex = 0
        Me.SplitContainerPanel2.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Location = New System.Drawing.Point(287, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Search"
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.GrayText
        Me.txtSearch.Location = New System.Drawing.Point(346, 5)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(175, 20)
        Me.txtSearch.TabIndex = 12
        Me.txtSearch.TabStop = False
        Me.txtSearch.Tag = ""
        Me.txtSearch.Text = "Enter Search Term"
        Me.txtSearch.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tipInfoGeneral.SetToolTip(Me.txtSearch, "Enter Search Term")
        '
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.tabUsers)
        Me.TabControlMain.Controls.Add(Me.tabReports)
        Me.TabControlMain.Controls.Add(Me.tabFunctions)
        Me.TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TabControlMain.Location = New System.Drawing.Point(10, 10)
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        Me.TabControlMain.Size = New System.Drawing.Size(516, 285)
        Me.TabControlMain.TabIndex = 0
        '
        'tabUsers
        '
        Me.tabUsers.Controls.Add(Me.chkUserOneClickSelect)
        Me.tabUsers.Controls.Add(Me.chkAllUsers)
        Me.tabUsers.Controls.Add(Me.panelAdvancedHider)
        Me.tabUsers.Controls.Add(Me.lblChangePassword)
        Me.tabUsers.Controls.Add(Me.btnRenameUser)
        Me.tabUsers.Controls.Add(Me.btnAddUser)
        Me.tabUsers.Controls.Add(Me.btnDeleteUser)
        Me.tabUsers.Controls.Add(Me.lstUsers)
        Me.tabUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tabUsers.Location = New System.Drawing.Point(4, 22)
        Me.tabUsers.Name = "tabUsers"
        Me.tabUsers.Padding = New System.Windows.Forms.Padding(6)
        Me.tabUsers.Size = New System.Drawing.Size(508, 259)
        Me.tabUsers.TabIndex = 0
        Me.tabUsers.Text = "Users"
        Me.tabUsers.UseVisualStyleBackColor = True
        '
        'chkUserOneClickSelect
        '
        Me.chkUserOneClickSelect.AutoSize = True
        Me.chkUserOneClickSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!)
        Me.chkUserOneClickSelect.Location = New System.Drawing.Point(9, 235)
        Me.chkUserOneClickSelect.Name = "chkUserOneClickSelect"
        Me.chkUserOneClickSelect.Size = New System.Drawing.Size(115, 19)
        Me.chkUserOneClickSelect.TabIndex = 7
        Me.chkUserOneClickSelect.TabStop = False
        Me.chkUserOneClickSelect.Text = "One Click Select"
        Me.chkUserOneClickSelect.UseVisualStyleBackColor = True
        Me.chkUserOneClickSelect.Visible = False
        '
        'chkAllUsers
        '
        Me.chkAllUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAllUsers.Location = New System.Drawing.Point(9, 225)
        Me.chkAllUsers.Name = "chkAllUsers"
        Me.chkAllUsers.Size = New System.Drawing.Size(91, 19)
        Me.chkAllUsers.TabIndex = 3
        Me.chkAllUsers.TabStop = False
        Me.chkAllUsers.Text = "Select All"
        Me.chkAllUsers.UseVisualStyleBackColor = True
        '
        'panelAdvancedHider
        '
        Me.panelAdvancedHider.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelAdvancedHider.Controls.Add(Me.lblUserOneClickSelect)
        Me.panelAdvancedHider.Controls.Add(Me.btnManageUsers)
        Me.panelAdvancedHider.Location = New System.Drawing.Point(106, 225)
        Me.panelAdvancedHider.Name = "panelAdvancedHider"
        Me.panelAdvancedHider.Size = New System.Drawing.Size(393, 25)
        Me.panelAdvancedHider.TabIndex = 6
        '
        'lblUserOneClickSelect
        '
        Me.lblUserOneClickSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUserOneClickSelect.AutoSize = True
        Me.lblUserOneClickSelect.Font = New System.Drawing.Font("Arial", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblUserOneClickSelect.Location = New System.Drawing.Point(296, 4)
        Me.lblUserOneClickSelect.Name = "lblUserOneClickSelect"
        Me.lblUserOneClickSelect.Size = New System.Drawing.Size(100, 15)
        Me.lblUserOneClickSelect.TabIndex = 7
        Me.lblUserOneClickSelect.Text = "One Click Select"
        Me.lblUserOneClickSelect.Visible = False
        '
        'btnManageUsers
        '
        Me.btnManageUsers.Location = New System.Drawing.Point(286, 2)
        Me.btnManageUsers.Name = "btnManageUsers"
        Me.btnManageUsers.Size = New System.Drawing.Size(104, 23)
        Me.btnManageUsers.TabIndex = 0
        Me.btnManageUsers.TabStop = False
        Me.btnManageUsers.Text = "Manage Users"
        Me.btnManageUsers.UseVisualStyleBackColor = True
        '
        'lblChangePassword
        '
        Me.lblChangePassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChangePassword.AutoSize = True
        Me.lblChangePassword.Location = New System.Drawing.Point(130, 229)
        Me.lblChangePassword.Name = "lblChangePassword"
        Me.lblChangePassword.Size = New System.Drawing.Size(102, 13)
        Me.lblChangePassword.TabIndex = 5
        Me.lblChangePassword.TabStop = True
        Me.lblChangePassword.Text = "Change Password..."
        '
        'btnRenameUser
        '
        Me.btnRenameUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRenameUser.Location = New System.Drawing.Point(343, 227)
        Me.btnRenameUser.Name = "btnRenameUser"
        Me.btnRenameUser.Size = New System.Drawing.Size(75, 23)
        Me.btnRenameUser.TabIndex = 4
        Me.btnRenameUser.TabStop = False
        Me.btnRenameUser.Text = "Rename"
        Me.tipInfoGeneral.SetToolTip(Me.btnRenameUser, "Rename the Selected User")
        Me.btnRenameUser.UseVisualStyleBackColor = True
        '
        'btnAddUser
        '
        Me.btnAddUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddUser.Location = New System.Drawing.Point(262, 227)
        Me.btnAddUser.Name = "btnAddUser"
        Me.btnAddUser.Size = New System.Drawing.Size(75, 23)
        Me.btnAddUser.TabIndex = 2
        Me.btnAddUser.TabStop = False
        Me.btnAddUser.Text = "Add"
        Me.tipInfoGeneral.SetToolTip(Me.btnAddUser, "Add a New User")
        Me.btnAddUser.UseVisualStyleBackColor = True
        '
        'btnDeleteUser
        '
        Me.btnDeleteUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteUser.Location = New System.Drawing.Point(424, 227)
        Me.btnDeleteUser.Name = "btnDeleteUser"
        Me.btnDeleteUser.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteUser.TabIndex = 1
        Me.btnDeleteUser.TabStop = False
        Me.btnDeleteUser.Text = "Delete"
        Me.tipInfoGeneral.SetToolTip(Me.btnDeleteUser, "Delete the Selected User")
        Me.btnDeleteUser.UseVisualStyleBackColor = True
        '
        'lstUsers
        '
        Me.lstUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstUsers.ColumnWidth = 240
        Me.lstUsers.FormattingEnabled = True
        Me.lstUsers.Location = New System.Drawing.Point(4, 7)
        Me.lstUsers.MultiColumn = True
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.Size = New System.Drawing.Size(497, 199)
        Me.lstUsers.TabIndex = 1
        Me.tipInfoUsers.SetToolTip(Me.lstUsers, "Select which Users belong to this Role.")
        '
        'tabReports
        '
        Me.tabReports.Controls.Add(Me.treeReports)
        Me.tabReports.Controls.Add(Me.gbSortByOrder)
        Me.tabReports.Controls.Add(Me.gbSortBy)
        Me.tabReports.Controls.Add(Me.lblOCSReports)
        Me.tabReports.Controls.Add(Me.chkAllReports)
        Me.tabReports.Controls.Add(Me.lstReports)
        Me.tabReports.Location = New System.Drawing.Point(4, 22)
        Me.tabReports.Name = "tabReports"
        Me.tabReports.Padding = New System.Windows.Forms.Padding(6)
        Me.tabReports.Size = New System.Drawing.Size(508, 259)
        Me.tabReports.TabIndex = 1
        Me.tabReports.Text = "Reports"
        Me.tabReports.UseVisualStyleBackColor = True
        '
        'treeReports
        '
        Me.treeReports.CheckBoxes = True
        Me.treeReports.Location = New System.Drawing.Point(267, 41)
        Me.treeReports.Name = "treeReports"
        Me.treeReports.Size = New System.Drawing.Size(234, 146)
        Me.treeReports.TabIndex = 8
        Me.treeReports.Visible = False
        '
        'gbSortByOrder
        '
        Me.gbSortByOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSortByOrder.Controls.Add(Me.rbSortDesc)
        Me.gbSortByOrder.Controls.Add(Me.rbSortAsc)
        Me.gbSortByOrder.Location = New System.Drawing.Point(325, 205)
        Me.gbSortByOrder.Name = "gbSortByOrder"
        Me.gbSortByOrder.Size = New System.Drawing.Size(168, 44)
        Me.gbSortByOrder.TabIndex = 7
        Me.gbSortByOrder.TabStop = False
        '
        'rbSortDesc
        '
        Me.rbSortDesc.AutoSize = True
        Me.rbSortDesc.Location = New System.Drawing.Point(83, 17)
        Me.rbSortDesc.Name = "rbSortDesc"
        Me.rbSortDesc.Size = New System.Drawing.Size(82, 17)
        Me.rbSortDesc.TabIndex = 1
        Me.rbSortDesc.Tag = ""
        Me.rbSortDesc.Text = "Descending"
        Me.rbSortDesc.UseVisualStyleBackColor = True
        '
        'rbSortAsc
        '
        Me.rbSortAsc.AutoSize = True
        Me.rbSortAsc.Checked = True
        Me.rbSortAsc.Location = New System.Drawing.Point(7, 17)
        Me.rbSortAsc.Name = "rbSortAsc"
        Me.rbSortAsc.Size = New System.Drawing.Size(75, 17)
        Me.rbSortAsc.TabIndex = 0
        Me.rbSortAsc.TabStop = True
        Me.rbSortAsc.Tag = ""
        Me.rbSortAsc.Text = "Ascending"
        Me.rbSortAsc.UseVisualStyleBackColor = True
        '
        'gbSortBy
        '
        Me.gbSortBy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSortBy.Controls.Add(Me.rbSortName)
        Me.gbSortBy.Controls.Add(Me.rbSortId)
        Me.gbSortBy.Location = New System.Drawing.Point(186, 205)
        Me.gbSortBy.Name = "gbSortBy"
        Me.gbSortBy.Size = New System.Drawing.Size(133, 44)
        Me.gbSortBy.TabIndex = 6
        Me.gbSortBy.TabStop = False
        Me.gbSortBy.Text = "Sort by"
        '
        'rbSortName
        '
        Me.rbSortName.AutoSize = True
        Me.rbSortName.Location = New System.Drawing.Point(67, 19)
        Me.rbSortName.Name = "rbSortName"
        Me.rbSortName.Size = New System.Drawing.Size(53, 17)
        Me.rbSortName.TabIndex = 3
        Me.rbSortName.Tag = ""
        Me.rbSortName.Text = "Name"
        Me.rbSortName.UseVisualStyleBackColor = True
        '
        'rbSortId
        '
        Me.rbSortId.AutoSize = True
        Me.rbSortId.Checked = True
        Me.rbSortId.Location = New System.Drawing.Point(17, 19)
        Me.rbSortId.Name = "rbSortId"
        Me.rbSortId.Size = New System.Drawing.Size(34, 17)
        Me.rbSortId.TabIndex = 2
        Me.rbSortId.TabStop = True
        Me.rbSortId.Tag = ""
        Me.rbSortId.Text = "Id"
        Me.rbSortId.UseVisualStyleBackColor = True
        '
        'lblOCSReports
        '
        Me.lblOCSReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOCSReports.AutoSize = True
        Me.lblOCSReports.Font = New System.Drawing.Font("Arial", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblOCSReports.Location = New System.Drawing.Point(6, 234)
        Me.lblOCSReports.Name = "lblOCSReports"
        Me.lblOCSReports.Size = New System.Drawing.Size(100, 15)
        Me.lblOCSReports.TabIndex = 5
        Me.lblOCSReports.Text = "One Click Select"
        '
        'chkAllReports
        '
        Me.chkAllReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAllReports.Location = New System.Drawing.Point(9, 213)
        Me.chkAllReports.Name = "chkAllReports"
        Me.chkAllReports.Size = New System.Drawing.Size(185, 18)
        Me.chkAllReports.TabIndex = 4
        Me.chkAllReports.Text = "Select All"
        Me.chkAllReports.UseVisualStyleBackColor = True
        '
        'lstReports
        '
        Me.lstReports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstReports.CheckOnClick = True
        Me.lstReports.ColumnWidth = 240
        Me.lstReports.FormattingEnabled = True
        Me.lstReports.Location = New System.Drawing.Point(4, 7)
        Me.lstReports.MultiColumn = True
        Me.lstReports.Name = "lstReports"
        Me.lstReports.Size = New System.Drawing.Size(489, 184)
        Me.lstReports.TabIndex = 1
        Me.tipInfoReports.SetToolTip(Me.lstReports, "Select which Reports belong to this Role.")
        '
        'tabFunctions
        '
        Me.tabFunctions.Controls.Add(Me.chkAllowEdit)
        Me.tabFunctions.Location = New System.Drawing.Point(4, 22)
        Me.tabFunctions.Name = "tabFunctions"
        Me.tabFunctions.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFunctions.Size = New System.Drawing.Size(508, 259)
        Me.tabFunctions.TabIndex = 2
        Me.tabFunctions.Text = "Functions"
        Me.tabFunctions.UseVisualStyleBackColor = True
        '
        'chkAllowEdit
        '
        Me.chkAllowEdit.AutoSize = True
        Me.chkAllowEdit.Location = New System.Drawing.Point(19, 16)
        Me.chkAllowEdit.Name = "chkAllowEdit"
        Me.chkAllowEdit.Size = New System.Drawing.Size(205, 17)
        Me.chkAllowEdit.TabIndex = 0
        Me.chkAllowEdit.Text = "Allow Reports in this Role to be edited"
        Me.chkAllowEdit.UseVisualStyleBackColor = True
        '
        'rtfOutput
        '
        Me.rtfOutput.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtfOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfOutput.Location = New System.Drawing.Point(10, 10)
        Me.rtfOutput.Name = "rtfOutput"
        Me.rtfOutput.ReadOnly = True
        Me.rtfOutput.Size = New System.Drawing.Size(516, 111)
        Me.rtfOutput.TabIndex = 1
        Me.rtfOutput.TabStop = False
        Me.rtfOutput.Text = ""
        Me.rtfOutput.WordWrap = False
        '
        'lblSearch
        '
        Me.lblSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSearch.BackColor = System.Drawing.SystemColors.Control
        Me.lblSearch.Location = New System.Drawing.Point(525, 121)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(12, 10)
        Me.lblSearch.TabIndex = 2
        '
        'SplitContainerMain
        '
        Me.SplitContainerMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainerMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainerMain.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SplitContainerMain.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainerMain.MinimumSize = New System.Drawing.Size(750, 300)
        Me.SplitContainerMain.Name = "SplitContainerMain"
        '
        'SplitContainerMain.Panel1
        '
        Me.SplitContainerMain.Panel1.Controls.Add(Me.panelRoles)
        Me.SplitContainerMain.Panel1MinSize = 0
        '
        'SplitContainerMain.Panel2
        '
        Me.SplitContainerMain.Panel2.Controls.Add(Me.SplitContainerPanel2)
        Me.SplitContainerMain.Panel2MinSize = 0
        Me.SplitContainerMain.Size = New System.Drawing.Size(792, 442)
        Me.SplitContainerMain.SplitterDistance = 250
        Me.SplitContainerMain.TabIndex = 1
        Me.SplitContainerMain.TabStop = False
        '
        'panelRoles
        '
        Me.panelRoles.BackColor = System.Drawing.SystemColors.Control
        Me.panelRoles.Controls.Add(Me.GroupBox1)
        Me.panelRoles.Controls.Add(Me.boxRoles)
        Me.panelRoles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelRoles.Location = New System.Drawing.Point(0, 0)
        Me.panelRoles.Name = "panelRoles"
        Me.panelRoles.Size = New System.Drawing.Size(248, 440)
        Me.panelRoles.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblSecManEnabled)
        Me.GroupBox1.Controls.Add(Me.btnSetPassword)
        Me.GroupBox1.Controls.Add(Me.txtPassword)
        Me.GroupBox1.Controls.Add(Me.lblPassword)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.chkSecurityParadigm)
        Me.GroupBox1.Controls.Add(Me.chkSecurityOn)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(229, 86)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General"
        '
        'lblSecManEnabled
        '
        Me.lblSecManEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSecManEnabled.AutoSize = True
        Me.lblSecManEnabled.Font = New System.Drawing.Font("Arial", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblSecManEnabled.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblSecManEnabled.Location = New System.Drawing.Point(84, 44)
        Me.lblSecManEnabled.Name = "lblSecManEnabled"
        Me.lblSecManEnabled.Size = New System.Drawing.Size(107, 30)
        Me.lblSecManEnabled.TabIndex = 8
        Me.lblSecManEnabled.Text = "Security Manager" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Enabled"
        Me.lblSecManEnabled.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSecManEnabled.Visible = False
        '
        'btnSetPassword
        '
        Me.btnSetPassword.Location = New System.Drawing.Point(175, 58)
        Me.btnSetPassword.Name = "btnSetPassword"
        Me.btnSetPassword.Size = New System.Drawing.Size(48, 23)
        Me.btnSetPassword.TabIndex = 5
        Me.btnSetPassword.Text = "Set"
        Me.btnSetPassword.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(77, 60)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(93, 20)
        Me.txtPassword.TabIndex = 4
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(7, 63)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 3
        Me.lblPassword.Text = "Password"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Lock_Security_Manager
        Me.PictureBox1.Location = New System.Drawing.Point(13, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(45, 42)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'chkSecurityParadigm
        '
        Me.chkSecurityParadigm.AutoSize = True
        Me.chkSecurityParadigm.Location = New System.Drawing.Point(62, 38)
        Me.chkSecurityParadigm.Name = "chkSecurityParadigm"
        Me.chkSecurityParadigm.Size = New System.Drawing.Size(161, 17)
        Me.chkSecurityParadigm.TabIndex = 1
        Me.chkSecurityParadigm.Text = "Apply to Web Reporting only"
        Me.chkSecurityParadigm.UseVisualStyleBackColor = True
        '
        'chkSecurityOn
        '
        Me.chkSecurityOn.AutoSize = True
        Me.chkSecurityOn.Location = New System.Drawing.Point(62, 22)
        Me.chkSecurityOn.Name = "chkSecurityOn"
        Me.chkSecurityOn.Size = New System.Drawing.Size(81, 17)
        Me.chkSecurityOn.TabIndex = 0
        Me.chkSecurityOn.Text = "Security On"
        Me.chkSecurityOn.UseVisualStyleBackColor = True
        '
        'boxRoles
        '
        Me.boxRoles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.boxRoles.Controls.Add(Me.lblHelp)
        Me.boxRoles.Controls.Add(Me.btnDeleteRole)
        Me.boxRoles.Controls.Add(Me.btnAddRole)
        Me.boxRoles.Controls.Add(Me.treeRoles)
        Me.boxRoles.Location = New System.Drawing.Point(9, 102)
        Me.boxRoles.Name = "boxRoles"
        Me.boxRoles.Size = New System.Drawing.Size(229, 326)
        Me.boxRoles.TabIndex = 6
        Me.boxRoles.TabStop = False
        Me.boxRoles.Text = "Roles"
        '
        'lblHelp
        '
        Me.lblHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblHelp.AutoSize = True
        Me.lblHelp.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblHelp.Location = New System.Drawing.Point(18, 298)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(16, 16)
        Me.lblHelp.TabIndex = 8
        Me.lblHelp.Text = "?"
        Me.tipRoles.SetToolTip(Me.lblHelp, "Select a Role above and then Choose the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Users and Reports you want associated" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "with the Role.")
        '
        'btnDeleteRole
        '
        Me.btnDeleteRole.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteRole.Location = New System.Drawing.Point(148, 295)
        Me.btnDeleteRole.Name = "btnDeleteRole"
        Me.btnDeleteRole.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteRole.TabIndex = 6
        Me.btnDeleteRole.Text = "&Delete"
        Me.tipInfoGeneral.SetToolTip(Me.btnDeleteRole, "Delete the Selected Role")
        Me.btnDeleteRole.UseVisualStyleBackColor = True
        '
        'btnAddRole
        '
        Me.btnAddRole.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddRole.Location = New System.Drawing.Point(67, 295)
        Me.btnAddRole.Name = "btnAddRole"
        Me.btnAddRole.Size = New System.Drawing.Size(75, 23)
        Me.btnAddRole.TabIndex = 5
        Me.btnAddRole.Text = "&Add"
        Me.tipInfoGeneral.SetToolTip(Me.btnAddRole, "Add a New Role")
        Me.btnAddRole.UseVisualStyleBackColor = True
        '
        'treeRoles
        '
        Me.treeRoles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treeRoles.ContextMenuStrip = Me.ContextMenuStripRoles
        Me.treeRoles.HideSelection = False
        Me.treeRoles.HotTracking = True
        Me.treeRoles.Location = New System.Drawing.Point(8, 19)
        Me.treeRoles.Name = "treeRoles"
        Me.treeRoles.Size = New System.Drawing.Size(213, 270)
        Me.treeRoles.TabIndex = 0
        Me.tipInfoGeneral.SetToolTip(Me.treeRoles, "Select a Role")
        '
        'ContextMenuStripRoles
        '
        Me.ContextMenuStripRoles.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemRoles})
        Me.ContextMenuStripRoles.Name = "ContextMenuStripRoles"
        Me.ContextMenuStripRoles.Size = New System.Drawing.Size(118, 26)
        '
        'ToolStripMenuItemRoles
        '
        Me.ToolStripMenuItemRoles.Name = "ToolStripMenuItemRoles"
        Me.ToolStripMenuItemRoles.Size = New System.Drawing.Size(117, 22)
        Me.ToolStripMenuItemRoles.Text = My.Resources.Resources.BTNRENAMEUSER
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Size = New System.Drawing.Size(792, 24)
        Me.MenuStripMain.TabIndex = 0
        Me.MenuStripMain.Text = "MenuStripMain"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(93, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenHelpFileToolStripMenuItem, Me.ToolStripSeparator1, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'OpenHelpFileToolStripMenuItem
        '
        Me.OpenHelpFileToolStripMenuItem.Name = "OpenHelpFileToolStripMenuItem"
        Me.OpenHelpFileToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.OpenHelpFileToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.OpenHelpFileToolStripMenuItem.Text = "C&ontents"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(138, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'tipInfoUsers
        '
        Me.tipInfoUsers.ToolTipTitle = "Role Users"
        '
        'panelLoading
        '
        Me.panelLoading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelLoading.Location = New System.Drawing.Point(0, 0)
        Me.panelLoading.Name = "panelLoading"
        Me.panelLoading.Size = New System.Drawing.Size(792, 466)
        Me.panelLoading.TabIndex = 10
        '
        'tipInfoReports
        '
        Me.tipInfoReports.ToolTipTitle = "Role Reports"
        '
        'tipInfoGeneral
        '
        Me.tipInfoGeneral.AutoPopDelay = 5000
        Me.tipInfoGeneral.InitialDelay = 1000
        Me.tipInfoGeneral.ReshowDelay = 100
        '
        'tipRoles
        '
        Me.tipRoles.AutoPopDelay = 15000
        Me.tipRoles.InitialDelay = 500
        Me.tipRoles.ReshowDelay = 100
        Me.tipRoles.ShowAlways = True
        Me.tipRoles.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.tipRoles.ToolTipTitle = "Manage your Roles"
        '
        'TimerMain
        '
        Me.TimerMain.Interval = 500
        '
        'tipPassword
        '
        Me.tipPassword.AutoPopDelay = 5000
        Me.tipPassword.InitialDelay = 200
        Me.tipPassword.IsBalloon = True
        Me.tipPassword.ReshowDelay = 100
        '
        'FmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ClientSize = New System.Drawing.Size(792, 466)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Controls.Add(Me.SplitContainerMain)
        Me.Controls.Add(Me.panelLoading)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.MinimumSize = New System.Drawing.Size(750, 400)
        Me.Name = "FmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Security Manager"
        Me.SplitContainerPanel2.Panel1.ResumeLayout(False)
        Me.SplitContainerPanel2.Panel1.PerformLayout()
        Me.SplitContainerPanel2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerPanel2.ResumeLayout(False)
        Me.TabControlMain.ResumeLayout(False)
        Me.tabUsers.ResumeLayout(False)
        Me.tabUsers.PerformLayout()
        Me.panelAdvancedHider.ResumeLayout(False)
        Me.panelAdvancedHider.PerformLayout()
        Me.tabReports.ResumeLayout(False)
        Me.tabReports.PerformLayout()
        Me.gbSortByOrder.ResumeLayout(False)
        Me.gbSortByOrder.PerformLayout()
        Me.gbSortBy.ResumeLayout(False)
        Me.gbSortBy.PerformLayout()
        Me.tabFunctions.ResumeLayout(False)
        Me.tabFunctions.PerformLayout()
        Me.SplitContainerMain.Panel1.ResumeLayout(False)
        Me.SplitContainerMain.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerMain.ResumeLayout(False)
        Me.panelRoles.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.boxRoles.ResumeLayout(False)
        Me.boxRoles.PerformLayout()
        Me.ContextMenuStripRoles.ResumeLayout(False)
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
