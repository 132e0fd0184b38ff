<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntelligenceTaskPaneWinPhoneStyle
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
        Me.panHome = New System.Windows.Forms.Panel()
        Me.pnlBudgetingButton = New System.Windows.Forms.Panel()
        Me.lblBudgeting = New System.Windows.Forms.Label()
        Me.cmdBudgeting = New System.Windows.Forms.Button()
        Me.pnlDesignerButton = New System.Windows.Forms.Panel()
        Me.lblDesigner = New System.Windows.Forms.Label()
        Me.cmdDesigner = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblHomeHeading = New System.Windows.Forms.Label()
        Me.lblFinancialsHeading = New System.Windows.Forms.Label()
        Me.lblBudgetsHeading = New System.Windows.Forms.Label()
        Me.tblDesigner = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlDesigners = New System.Windows.Forms.Panel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.intelliBudTaskPane = New Global.ValmeVex.ExcelFunctions.IntelligenceBudTaskPaneWinPhoneStyle()
        Me.intelliFinTaskPane = New Global.ValmeVex.ExcelFunctions.IntelligenceFinTaskPaneWinPhoneStyle()
        Me.tblBudgeting = New System.Windows.Forms.TableLayoutPanel()
        Me.intelliBudgetingTaskPane = New Global.ValmeVex.ExcelFunctions.IntelligenceBudetingTaskPane()
        Me.tblBudgetCodes = New System.Windows.Forms.TableLayoutPanel()
        Me.BudgetCodes = New Global.ValmeVex.ExcelFunctions.BudgetCodesUC()
        Me.tblBudgetingSecurity = New System.Windows.Forms.TableLayoutPanel()
        Me.BudgetingSecurity = New Global.ValmeVex.ExcelFunctions.BudgetingSecurity()
        Me.tmrSlideOut = New System.Windows.Forms.Timer(Me.components)
        Me.tblSignIn = New System.Windows.Forms.TableLayoutPanel()
        Me.BudgetingSignInSettings = New Global.ValmeVex.ExcelFunctions.BudgetingSignInSettings()
        Me.NotificationPanel = New Global.ValmeVex.ExcelFunctions.MetroStyleNotificationPanel()
        Me.metpgbProgress = New Global.ValmeVex.ExcelFunctions.MetroStyleProgressPanel()
        Me.meterrError = New Global.ValmeVex.ExcelFunctions.MetroStyleErrorPanel()
        Me.panHome.SuspendLayout()
        Me.pnlBudgetingButton.SuspendLayout()
        Me.pnlDesignerButton.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblDesigner.SuspendLayout()
        Me.pnlDesigners.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tblBudgeting.SuspendLayout()
        Me.tblBudgetCodes.SuspendLayout()
        Me.tblBudgetingSecurity.SuspendLayout()
        Me.tblSignIn.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHome
        '
        Me.panHome.Controls.Add(Me.pnlBudgetingButton)
        Me.panHome.Controls.Add(Me.pnlDesignerButton)
        Me.panHome.Controls.Add(Me.PictureBox1)
        Me.panHome.Controls.Add(Me.lblHomeHeading)
        Me.panHome.Location = New System.Drawing.Point(3, 385)
        Me.panHome.Name = "panHome"
        Me.panHome.Size = New System.Drawing.Size(268, 221)
        Me.panHome.TabIndex = 7
        '
        'pnlBudgetingButton
        '
        Me.pnlBudgetingButton.Controls.Add(Me.lblBudgeting)
        Me.pnlBudgetingButton.Controls.Add(Me.cmdBudgeting)
        Me.pnlBudgetingButton.Location = New System.Drawing.Point(31, 137)
        Me.pnlBudgetingButton.Name = "pnlBudgetingButton"
        Me.pnlBudgetingButton.Size = New System.Drawing.Size(205, 79)
        Me.pnlBudgetingButton.TabIndex = 24
        '
        'lblBudgeting
        '
        Me.lblBudgeting.AutoSize = True
        Me.lblBudgeting.BackColor = System.Drawing.Color.RoyalBlue
        Me.lblBudgeting.Font = New System.Drawing.Font("Segoe UI", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBudgeting.ForeColor = System.Drawing.Color.White
        Me.lblBudgeting.Location = New System.Drawing.Point(-1, 15)
        Me.lblBudgeting.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBudgeting.Name = "lblBudgeting"
        Me.lblBudgeting.Size = New System.Drawing.Size(37, 45)
        Me.lblBudgeting.TabIndex = 26
        Me.lblBudgeting.Text = "$"
        '
        'cmdBudgeting
        '
        Me.cmdBudgeting.AutoSize = True
        Me.cmdBudgeting.BackColor = System.Drawing.Color.RoyalBlue
        Me.cmdBudgeting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdBudgeting.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdBudgeting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBudgeting.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBudgeting.ForeColor = System.Drawing.Color.White
        Me.cmdBudgeting.Location = New System.Drawing.Point(0, 0)
        Me.cmdBudgeting.Name = "cmdBudgeting"
        Me.cmdBudgeting.Size = New System.Drawing.Size(205, 79)
        Me.cmdBudgeting.TabIndex = 20
        Me.cmdBudgeting.Text = "Budgeting" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.cmdBudgeting.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdBudgeting.UseVisualStyleBackColor = False
        '
        'pnlDesignerButton
        '
        Me.pnlDesignerButton.Controls.Add(Me.lblDesigner)
        Me.pnlDesignerButton.Controls.Add(Me.cmdDesigner)
        Me.pnlDesignerButton.Location = New System.Drawing.Point(31, 52)
        Me.pnlDesignerButton.Name = "pnlDesignerButton"
        Me.pnlDesignerButton.Size = New System.Drawing.Size(205, 79)
        Me.pnlDesignerButton.TabIndex = 24
        '
        'lblDesigner
        '
        Me.lblDesigner.AutoSize = True
        Me.lblDesigner.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDesigner.Font = New System.Drawing.Font("Segoe UI", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesigner.ForeColor = System.Drawing.Color.White
        Me.lblDesigner.Location = New System.Drawing.Point(-1, 15)
        Me.lblDesigner.Margin = New System.Windows.Forms.Padding(0)
        Me.lblDesigner.Name = "lblDesigner"
        Me.lblDesigner.Size = New System.Drawing.Size(45, 45)
        Me.lblDesigner.TabIndex = 25
        Me.lblDesigner.Text = "fx"
        '
        'cmdDesigner
        '
        Me.cmdDesigner.AutoSize = True
        Me.cmdDesigner.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdDesigner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdDesigner.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.cmdDesigner.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDesigner.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDesigner.ForeColor = System.Drawing.Color.White
        Me.cmdDesigner.Location = New System.Drawing.Point(0, 0)
        Me.cmdDesigner.Name = "cmdDesigner"
        Me.cmdDesigner.Size = New System.Drawing.Size(205, 79)
        Me.cmdDesigner.TabIndex = 19
        Me.cmdDesigner.Text = "Designer"
        Me.cmdDesigner.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.cmdDesigner.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(181, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(84, 26)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'lblHomeHeading
        '
        Me.lblHomeHeading.AutoSize = True
        Me.lblHomeHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHomeHeading.Location = New System.Drawing.Point(1, 10)
        Me.lblHomeHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHomeHeading.Name = "lblHomeHeading"
        Me.lblHomeHeading.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblHomeHeading.Size = New System.Drawing.Size(120, 15)
        Me.lblHomeHeading.TabIndex = 22
        Me.lblHomeHeading.Text = "SAGE INTELLIGENCE"
        '
        'lblFinancialsHeading
        '
        Me.lblFinancialsHeading.AutoSize = True
        Me.lblFinancialsHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFinancialsHeading.ForeColor = System.Drawing.Color.Black
        Me.lblFinancialsHeading.Location = New System.Drawing.Point(1, 3)
        Me.lblFinancialsHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblFinancialsHeading.Name = "lblFinancialsHeading"
        Me.lblFinancialsHeading.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.lblFinancialsHeading.Size = New System.Drawing.Size(78, 15)
        Me.lblFinancialsHeading.TabIndex = 20
        Me.lblFinancialsHeading.Text = "FINANCIALS"
        '
        'lblBudgetsHeading
        '
        Me.lblBudgetsHeading.AutoSize = True
        Me.lblBudgetsHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBudgetsHeading.Location = New System.Drawing.Point(79, 3)
        Me.lblBudgetsHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBudgetsHeading.Name = "lblBudgetsHeading"
        Me.lblBudgetsHeading.Size = New System.Drawing.Size(71, 15)
        Me.lblBudgetsHeading.TabIndex = 21
        Me.lblBudgetsHeading.Text = "BUDGETING"
        '
        'tblDesigner
        '
        Me.tblDesigner.ColumnCount = 1
        Me.tblDesigner.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblDesigner.Controls.Add(Me.pnlDesigners, 0, 0)
        Me.tblDesigner.Controls.Add(Me.TableLayoutPanel1, 0, 1)
        Me.tblDesigner.Location = New System.Drawing.Point(3, 10)
        Me.tblDesigner.Margin = New System.Windows.Forms.Padding(0)
        Me.tblDesigner.Name = "tblDesigner"
        Me.tblDesigner.RowCount = 2
        Me.tblDesigner.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.tblDesigner.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblDesigner.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tblDesigner.Size = New System.Drawing.Size(217, 41)
        Me.tblDesigner.TabIndex = 22
        Me.tblDesigner.Visible = False
        '
        'pnlDesigners
        '
        Me.pnlDesigners.Controls.Add(Me.btnHelp)
        Me.pnlDesigners.Controls.Add(Me.lblBudgetsHeading)
        Me.pnlDesigners.Controls.Add(Me.lblFinancialsHeading)
        Me.pnlDesigners.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDesigners.Location = New System.Drawing.Point(0, 0)
        Me.pnlDesigners.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlDesigners.Name = "pnlDesigners"
        Me.pnlDesigners.Size = New System.Drawing.Size(217, 24)
        Me.pnlDesigners.TabIndex = 23
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatAppearance.BorderSize = 0
        Me.btnHelp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.btnHelp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = My.Resources.Resources.help_large
        Me.btnHelp.Location = New System.Drawing.Point(170, 1)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(47, 23)
        Me.btnHelp.TabIndex = 30
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.intelliBudTaskPane, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.intelliFinTaskPane, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 27)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(211, 11)
        Me.TableLayoutPanel1.TabIndex = 26
        '
        'intelliBudTaskPane
        '
        Me.intelliBudTaskPane.BackColor = System.Drawing.Color.White
        Me.intelliBudTaskPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.intelliBudTaskPane.Location = New System.Drawing.Point(0, 97)
        Me.intelliBudTaskPane.Margin = New System.Windows.Forms.Padding(0)
        Me.intelliBudTaskPane.Name = "intelliBudTaskPane"
        Me.intelliBudTaskPane.Size = New System.Drawing.Size(211, 111)
        Me.intelliBudTaskPane.TabIndex = 23
        '
        'intelliFinTaskPane
        '
        Me.intelliFinTaskPane.BackColor = System.Drawing.Color.White
        Me.intelliFinTaskPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.intelliFinTaskPane.Location = New System.Drawing.Point(0, 0)
        Me.intelliFinTaskPane.Margin = New System.Windows.Forms.Padding(0)
        Me.intelliFinTaskPane.Name = "intelliFinTaskPane"
        Me.intelliFinTaskPane.Size = New System.Drawing.Size(211, 97)
        Me.intelliFinTaskPane.TabIndex = 0
        '
        'tblBudgeting
        '
        Me.tblBudgeting.ColumnCount = 1
        Me.tblBudgeting.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgeting.Controls.Add(Me.intelliBudgetingTaskPane, 0, 0)
        Me.tblBudgeting.Location = New System.Drawing.Point(3, 67)
        Me.tblBudgeting.Margin = New System.Windows.Forms.Padding(0)
        Me.tblBudgeting.Name = "tblBudgeting"
        Me.tblBudgeting.RowCount = 1
        Me.tblBudgeting.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgeting.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 67.0!))
        Me.tblBudgeting.Size = New System.Drawing.Size(214, 67)
        Me.tblBudgeting.TabIndex = 23
        Me.tblBudgeting.Visible = False
        '
        'intelliBudgetingTaskPane
        '
        Me.intelliBudgetingTaskPane.BackColor = System.Drawing.Color.White
        Me.intelliBudgetingTaskPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.intelliBudgetingTaskPane.Location = New System.Drawing.Point(0, 5)
        Me.intelliBudgetingTaskPane.Margin = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.intelliBudgetingTaskPane.Name = "intelliBudgetingTaskPane"
        Me.intelliBudgetingTaskPane.Size = New System.Drawing.Size(214, 62)
        Me.intelliBudgetingTaskPane.TabIndex = 1
        '
        'tblBudgetCodes
        '
        Me.tblBudgetCodes.ColumnCount = 1
        Me.tblBudgetCodes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetCodes.Controls.Add(Me.BudgetCodes, 0, 0)
        Me.tblBudgetCodes.Location = New System.Drawing.Point(3, 148)
        Me.tblBudgetCodes.Margin = New System.Windows.Forms.Padding(0)
        Me.tblBudgetCodes.Name = "tblBudgetCodes"
        Me.tblBudgetCodes.RowCount = 1
        Me.tblBudgetCodes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetCodes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 67.0!))
        Me.tblBudgetCodes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 67.0!))
        Me.tblBudgetCodes.Size = New System.Drawing.Size(214, 67)
        Me.tblBudgetCodes.TabIndex = 27
        Me.tblBudgetCodes.Visible = False
        '
        'BudgetCodes
        '
        Me.BudgetCodes.BackColor = System.Drawing.Color.White
        Me.BudgetCodes.Location = New System.Drawing.Point(3, 3)
        Me.BudgetCodes.Name = "BudgetCodes"
        Me.BudgetCodes.Size = New System.Drawing.Size(208, 56)
        Me.BudgetCodes.TabIndex = 0
        '
        'tblBudgetingSecurity
        '
        Me.tblBudgetingSecurity.ColumnCount = 1
        Me.tblBudgetingSecurity.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetingSecurity.Controls.Add(Me.BudgetingSecurity, 0, 0)
        Me.tblBudgetingSecurity.Location = New System.Drawing.Point(7, 227)
        Me.tblBudgetingSecurity.Margin = New System.Windows.Forms.Padding(0)
        Me.tblBudgetingSecurity.Name = "tblBudgetingSecurity"
        Me.tblBudgetingSecurity.RowCount = 1
        Me.tblBudgetingSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetingSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 62.0!))
        Me.tblBudgetingSecurity.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 62.0!))
        Me.tblBudgetingSecurity.Size = New System.Drawing.Size(214, 62)
        Me.tblBudgetingSecurity.TabIndex = 28
        Me.tblBudgetingSecurity.Visible = False
        '
        'BudgetingSecurity
        '
        Me.BudgetingSecurity.BackColor = System.Drawing.Color.White
        Me.BudgetingSecurity.Location = New System.Drawing.Point(3, 3)
        Me.BudgetingSecurity.Name = "BudgetingSecurity"
        Me.BudgetingSecurity.Size = New System.Drawing.Size(208, 56)
        Me.BudgetingSecurity.TabIndex = 0
        '
        'tmrSlideOut
        '
        '
        'tblSignIn
        '
        Me.tblSignIn.ColumnCount = 1
        Me.tblSignIn.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblSignIn.Controls.Add(Me.BudgetingSignInSettings, 0, 0)
        Me.tblSignIn.Location = New System.Drawing.Point(10, 296)
        Me.tblSignIn.Name = "tblSignIn"
        Me.tblSignIn.RowCount = 1
        Me.tblSignIn.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblSignIn.Size = New System.Drawing.Size(210, 87)
        Me.tblSignIn.TabIndex = 29
        Me.tblSignIn.Visible = False
        '
        'BudgetingSignInSettings
        '
        Me.BudgetingSignInSettings.BackColor = System.Drawing.Color.White
        Me.BudgetingSignInSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BudgetingSignInSettings.Location = New System.Drawing.Point(3, 3)
        Me.BudgetingSignInSettings.Name = "BudgetingSignInSettings"
        Me.BudgetingSignInSettings.Size = New System.Drawing.Size(204, 81)
        Me.BudgetingSignInSettings.TabIndex = 0
        '
        'NotificationPanel
        '
        Me.NotificationPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NotificationPanel.AutoScroll = True
        Me.NotificationPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.NotificationPanel.ErrorHeading = "Notification Heading..."
        Me.NotificationPanel.ErrorText = "Notification Text" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Goes here" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "quick" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "brown" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "fox"
        Me.NotificationPanel.Location = New System.Drawing.Point(0, 531)
        Me.NotificationPanel.Name = "NotificationPanel"
        Me.NotificationPanel.Size = New System.Drawing.Size(274, 193)
        Me.NotificationPanel.TabIndex = 26
        '
        'metpgbProgress
        '
        Me.metpgbProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metpgbProgress.BackColor = System.Drawing.Color.Gainsboro
        Me.metpgbProgress.Location = New System.Drawing.Point(0, 554)
        Me.metpgbProgress.Name = "metpgbProgress"
        Me.metpgbProgress.ProgressHeader = "Loading..."
        Me.metpgbProgress.ProgressHeaderTextColor = System.Drawing.Color.FromArgb(CType(CType(73, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.metpgbProgress.ProgressPercent = 0
        Me.metpgbProgress.ProgressStatus = "Loading..."
        Me.metpgbProgress.ProgressStatusTextColor = System.Drawing.Color.FromArgb(CType(CType(73, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.metpgbProgress.ProgressStyle = System.Windows.Forms.ProgressBarStyle.Blocks
        Me.metpgbProgress.Size = New System.Drawing.Size(274, 172)
        Me.metpgbProgress.TabIndex = 25
        Me.metpgbProgress.Visible = False
        '
        'meterrError
        '
        Me.meterrError.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.meterrError.AutoScroll = True
        Me.meterrError.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.meterrError.ErrorHeading = "Error Heading..."
        Me.meterrError.ErrorText = "Error Text" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Goes here"
        Me.meterrError.Location = New System.Drawing.Point(0, 554)
        Me.meterrError.Name = "meterrError"
        Me.meterrError.Size = New System.Drawing.Size(274, 172)
        Me.meterrError.TabIndex = 24
        '
        'IntelligenceTaskPaneWinPhoneStyle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tblSignIn)
        Me.Controls.Add(Me.tblBudgetingSecurity)
        Me.Controls.Add(Me.tblBudgetCodes)
        Me.Controls.Add(Me.NotificationPanel)
        Me.Controls.Add(Me.metpgbProgress)
        Me.Controls.Add(Me.meterrError)
        Me.Controls.Add(Me.tblBudgeting)
        Me.Controls.Add(Me.tblDesigner)
        Me.Controls.Add(Me.panHome)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "IntelligenceTaskPaneWinPhoneStyle"
        Me.Size = New System.Drawing.Size(274, 728)
        Me.panHome.ResumeLayout(False)
        Me.panHome.PerformLayout()
        Me.pnlBudgetingButton.ResumeLayout(False)
        Me.pnlBudgetingButton.PerformLayout()
        Me.pnlDesignerButton.ResumeLayout(False)
        Me.pnlDesignerButton.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblDesigner.ResumeLayout(False)
        Me.pnlDesigners.ResumeLayout(False)
        Me.pnlDesigners.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tblBudgeting.ResumeLayout(False)
        Me.tblBudgetCodes.ResumeLayout(False)
        Me.tblBudgetingSecurity.ResumeLayout(False)
        Me.tblSignIn.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panHome As System.Windows.Forms.Panel
    Friend WithEvents cmdBudgeting As System.Windows.Forms.Button
    Friend WithEvents cmdDesigner As System.Windows.Forms.Button
    Friend WithEvents lblFinancialsHeading As System.Windows.Forms.Label
    Friend WithEvents lblBudgetsHeading As System.Windows.Forms.Label
    Friend WithEvents tblDesigner As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents intelliFinTaskPane As IntelligenceFinTaskPaneWinPhoneStyle
    Friend WithEvents intelliBudTaskPane As IntelligenceBudTaskPaneWinPhoneStyle
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlDesigners As System.Windows.Forms.Panel
    Friend WithEvents lblHomeHeading As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents pnlBudgetingButton As System.Windows.Forms.Panel
    Private WithEvents pnlDesignerButton As System.Windows.Forms.Panel
    Friend WithEvents lblBudgeting As System.Windows.Forms.Label
    Friend WithEvents lblDesigner As System.Windows.Forms.Label
    Friend WithEvents meterrError As Global.ValmeVex.ExcelFunctions.MetroStyleErrorPanel
    Friend WithEvents metpgbProgress As Global.ValmeVex.ExcelFunctions.MetroStyleProgressPanel
    Friend WithEvents NotificationPanel As Global.ValmeVex.ExcelFunctions.MetroStyleNotificationPanel
    Friend WithEvents intelliBudgetingTaskPane As IntelligenceBudetingTaskPane
    Friend WithEvents tblBudgeting As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tblBudgetCodes As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BudgetCodes As BudgetCodesUC
    Friend WithEvents tblBudgetingSecurity As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BudgetingSecurity As BudgetingSecurity
    Friend WithEvents tmrSlideOut As System.Windows.Forms.Timer
    Friend WithEvents tblSignIn As TableLayoutPanel
    Friend WithEvents BudgetingSignInSettings As BudgetingSignInSettings
    Friend WithEvents btnHelp As Button
End Class
