Partial Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIxsaNixAdmin))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me._cmdRemove_16 = New System.Windows.Forms.Button
Me._cmdAdd_16 = New System.Windows.Forms.Button
Me._cmdUp_16 = New System.Windows.Forms.Button
Me._cmdDown_16 = New System.Windows.Forms.Button
Me._cmdRemove_15 = New System.Windows.Forms.Button
Me._cmdAdd_15 = New System.Windows.Forms.Button
Me._cmdUp_15 = New System.Windows.Forms.Button
Me._cmdDown_15 = New System.Windows.Forms.Button
Me._cmdDown_14 = New System.Windows.Forms.Button
Me._cmdUp_14 = New System.Windows.Forms.Button
Me._cmdAdd_14 = New System.Windows.Forms.Button
Me._cmdRemove_14 = New System.Windows.Forms.Button
Me._cmdRemove_13 = New System.Windows.Forms.Button
Me._cmdAdd_13 = New System.Windows.Forms.Button
Me._cmdUp_13 = New System.Windows.Forms.Button
Me._cmdDown_13 = New System.Windows.Forms.Button
Me._cmdRemove_12 = New System.Windows.Forms.Button
Me._cmdAdd_12 = New System.Windows.Forms.Button
Me._cmdUp_12 = New System.Windows.Forms.Button
Me._cmdDown_12 = New System.Windows.Forms.Button
Me._cmdRemove_11 = New System.Windows.Forms.Button
Me._cmdAdd_11 = New System.Windows.Forms.Button
Me._cmdUp_11 = New System.Windows.Forms.Button
Me._cmdDown_11 = New System.Windows.Forms.Button
Me.cmdToggleSort = New System.Windows.Forms.Button
Me._cmdAdd_1 = New System.Windows.Forms.Button
Me._cmdRemove_1 = New System.Windows.Forms.Button
Me._cmdUp_1 = New System.Windows.Forms.Button
Me._cmdDown_1 = New System.Windows.Forms.Button
Me._cmdDown_10 = New System.Windows.Forms.Button
Me._cmdUp_10 = New System.Windows.Forms.Button
Me._cmdAdd_10 = New System.Windows.Forms.Button
Me._cmdRemove_10 = New System.Windows.Forms.Button
Me._cmdDown_9 = New System.Windows.Forms.Button
Me._cmdUp_9 = New System.Windows.Forms.Button
Me._cmdAdd_9 = New System.Windows.Forms.Button
Me._cmdRemove_9 = New System.Windows.Forms.Button
Me._cmdDown_8 = New System.Windows.Forms.Button
Me._cmdUp_8 = New System.Windows.Forms.Button
Me._cmdAdd_8 = New System.Windows.Forms.Button
Me._cmdRemove_8 = New System.Windows.Forms.Button
Me._cmdDown_7 = New System.Windows.Forms.Button
Me._cmdUp_7 = New System.Windows.Forms.Button
Me._cmdAdd_7 = New System.Windows.Forms.Button
Me._cmdRemove_7 = New System.Windows.Forms.Button
Me._cmdDown_6 = New System.Windows.Forms.Button
Me._cmdUp_6 = New System.Windows.Forms.Button
Me._cmdAdd_6 = New System.Windows.Forms.Button
Me._cmdRemove_6 = New System.Windows.Forms.Button
Me._cmdRemove_5 = New System.Windows.Forms.Button
Me._cmdAdd_5 = New System.Windows.Forms.Button
Me._cmdUp_5 = New System.Windows.Forms.Button
Me._cmdDown_5 = New System.Windows.Forms.Button
Me._cmdDown_4 = New System.Windows.Forms.Button
Me._cmdUp_4 = New System.Windows.Forms.Button
Me._cmdAdd_4 = New System.Windows.Forms.Button
Me._cmdRemove_4 = New System.Windows.Forms.Button
Me._cmdCustCmd_0 = New System.Windows.Forms.Button
Me._cmdRemove_3 = New System.Windows.Forms.Button
Me._cmdAdd_3 = New System.Windows.Forms.Button
Me._cmdUp_3 = New System.Windows.Forms.Button
Me._cmdDown_3 = New System.Windows.Forms.Button
Me._cmdDown_2 = New System.Windows.Forms.Button
Me._cmdUp_2 = New System.Windows.Forms.Button
Me._cmdAdd_2 = New System.Windows.Forms.Button
Me._cmdRemove_2 = New System.Windows.Forms.Button
Me._cmdDown_0 = New System.Windows.Forms.Button
Me._cmdUp_0 = New System.Windows.Forms.Button
Me._cmdRemove_0 = New System.Windows.Forms.Button
Me._cmdAdd_0 = New System.Windows.Forms.Button
Me.chkShowAdvanced = New System.Windows.Forms.CheckBox
Me._cmdSelectSysVar_0 = New System.Windows.Forms.Button
Me._cmdField_0 = New System.Windows.Forms.Button
Me.cmdUpdate = New System.Windows.Forms.Button
Me.Line1 = New System.Windows.Forms.Label
Me.MainMenu1 = New System.Windows.Forms.MenuStrip
Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
Me.mnuBackup = New System.Windows.Forms.ToolStripMenuItem
Me.mnuSwitchMetaData = New System.Windows.Forms.ToolStripMenuItem
Me.mnuCompact = New System.Windows.Forms.ToolStripMenuItem
Me.mnuCentraliseUpdates = New System.Windows.Forms.ToolStripMenuItem
Me.mnuProxy = New System.Windows.Forms.ToolStripMenuItem
Me.mnuFileDiv1 = New System.Windows.Forms.ToolStripSeparator
Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
Me.mnuOpenExplore = New System.Windows.Forms.ToolStripMenuItem
Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem
Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem
Me.mnuAddChildren = New System.Windows.Forms.ToolStripMenuItem
Me.mnuRun = New System.Windows.Forms.ToolStripMenuItem
Me.mnuSQL = New System.Windows.Forms.ToolStripMenuItem
Me.mnuSample = New System.Windows.Forms.ToolStripMenuItem
Me.mnuDesign = New System.Windows.Forms.ToolStripMenuItem
Me.mnuMakeTemplate = New System.Windows.Forms.ToolStripMenuItem
Me.mnuUnAssignTemplate = New System.Windows.Forms.ToolStripMenuItem
Me.mnuLock = New System.Windows.Forms.ToolStripMenuItem
Me.mnuUnLock = New System.Windows.Forms.ToolStripMenuItem
Me.mnuInfo = New System.Windows.Forms.ToolStripMenuItem
Me.mnuCreatePipFile = New System.Windows.Forms.ToolStripMenuItem
Me.mnuParse = New System.Windows.Forms.ToolStripMenuItem
Me.mnuProperties = New System.Windows.Forms.ToolStripMenuItem
Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHistory = New System.Windows.Forms.ToolStripMenuItem
Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
Me.mnuMoveNext = New System.Windows.Forms.ToolStripMenuItem
Me.mnuMovePrevious = New System.Windows.Forms.ToolStripMenuItem
Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
Me.mnuMove = New System.Windows.Forms.ToolStripMenuItem
Me.mnuAggregate = New System.Windows.Forms.ToolStripMenuItem
Me.mnuTools = New System.Windows.Forms.ToolStripSeparator
Me._mnuToolsX_0 = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelpRoot = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
Me.mnuLibInfo = New System.Windows.Forms.ToolStripMenuItem
Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
Me.mnuAboutSolution = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelpDiv1 = New System.Windows.Forms.ToolStripSeparator
Me.mnuHelpWebSite = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelpDiv2 = New System.Windows.Forms.ToolStripSeparator
Me.mnuAcademyWebSite = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelpDiv4 = New System.Windows.Forms.ToolStripSeparator
Me.mnuHelpInfoBase = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelpDiv3 = New System.Windows.Forms.ToolStripSeparator
Me.mnuHelpContactUs = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelpDiv5 = New System.Windows.Forms.ToolStripSeparator
Me.mnuHelpFeedback = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelpDiv6 = New System.Windows.Forms.ToolStripSeparator
Me.mnuHelpPoweredBy = New System.Windows.Forms.ToolStripMenuItem
Me.mnuHelpDiv7 = New System.Windows.Forms.ToolStripSeparator
Me.mnuHelpDataDictionary = New System.Windows.Forms.ToolStripMenuItem
Me.mnuMainEdit = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_0 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_1 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_2 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_3 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_4 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_5 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_6 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_7 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_8 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_9 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainEditX_10 = New System.Windows.Forms.ToolStripMenuItem
Me.mnuMainReport = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainReportX_0 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainReportX_1 = New System.Windows.Forms.ToolStripMenuItem
Me.mnuMainInstance = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainInstanceX_0 = New System.Windows.Forms.ToolStripMenuItem
Me.mnuCustom = New System.Windows.Forms.ToolStripMenuItem
Me._mnuCustomX_0 = New System.Windows.Forms.ToolStripMenuItem
Me.mnuWindow = New System.Windows.Forms.ToolStripMenuItem
Me.mnuWTileH = New System.Windows.Forms.ToolStripMenuItem
Me.mnuWTileV = New System.Windows.Forms.ToolStripMenuItem
Me.mnuWCascade = New System.Windows.Forms.ToolStripMenuItem
Me.mnuMainHelp = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainHelpX_0 = New System.Windows.Forms.ToolStripMenuItem
Me._mnuMainHelpX_1 = New System.Windows.Forms.ToolStripMenuItem
Me.frameLock = New System.Windows.Forms.Panel
Me.rtfLockedInstructions = New System.Windows.Forms.RichTextBox
Me.rtfReportInfo = New System.Windows.Forms.RichTextBox
Me.imgState = New System.Windows.Forms.PictureBox
Me.lblState = New System.Windows.Forms.Label
Me.lblMore = New System.Windows.Forms.Label
Me._fraDisplay_16 = New System.Windows.Forms.Panel
Me._lstDisplay_16 = New System.Windows.Forms.ListView
Me._fraDisplay_15 = New System.Windows.Forms.Panel
Me._lstDisplay_15 = New System.Windows.Forms.ListView
Me._fraDisplay_14 = New System.Windows.Forms.Panel
Me._lstDisplay_14 = New System.Windows.Forms.ListView
Me._fraDisplay_13 = New System.Windows.Forms.Panel
Me._lstDisplay_13 = New System.Windows.Forms.ListView
Me._fraDisplay_12 = New System.Windows.Forms.Panel
Me._lstDisplay_12 = New System.Windows.Forms.ListView
Me._fraDisplay_11 = New System.Windows.Forms.Panel
Me._lstDisplay_11 = New System.Windows.Forms.ListView
Me._fraDisplay_1 = New System.Windows.Forms.Panel
Me._lstDisplay_1 = New System.Windows.Forms.ListView
Me._fraDisplay_10 = New System.Windows.Forms.Panel
Me._lstDisplay_10 = New System.Windows.Forms.ListView
Me._fraDisplay_9 = New System.Windows.Forms.Panel
Me._lstDisplay_9 = New System.Windows.Forms.ListView
Me._fraDisplay_8 = New System.Windows.Forms.Panel
Me._lstDisplay_8 = New System.Windows.Forms.ListView
Me._fraDisplay_7 = New System.Windows.Forms.Panel
Me._lstDisplay_7 = New System.Windows.Forms.ListView
Me._fraDisplay_6 = New System.Windows.Forms.Panel
Me._lstDisplay_6 = New System.Windows.Forms.ListView
Me.timAutoRefresh = New System.Windows.Forms.Timer(Me.components)
Me._fraDisplay_5 = New System.Windows.Forms.Panel
Me._lstDisplay_5 = New System.Windows.Forms.ListView
Me.picAdmin = New System.Windows.Forms.Panel
Me.lblServer = New System.Windows.Forms.Label
Me._fraDisplay_4 = New System.Windows.Forms.Panel
Me._lstDisplay_4 = New System.Windows.Forms.ListView
Me.picExplore = New System.Windows.Forms.Panel
Me.lstExplore = New System.Windows.Forms.ListView
Me.cmdOK = New System.Windows.Forms.Button
Me.cmdCancel = New System.Windows.Forms.Button
Me.stsMain = New System.Windows.Forms.StatusStrip
Me._stsMain_Progress = New System.Windows.Forms.ToolStripStatusLabel
Me._stsMain_Status = New System.Windows.Forms.ToolStripStatusLabel
Me._stsMain_Count = New System.Windows.Forms.ToolStripStatusLabel
Me._fraDisplay_3 = New System.Windows.Forms.Panel
Me._lstDisplay_3 = New System.Windows.Forms.ListView
Me._fraDisplay_2 = New System.Windows.Forms.Panel
Me._lstDisplay_2 = New System.Windows.Forms.ListView
Me._fraDisplay_0 = New System.Windows.Forms.Panel
Me._lstDisplay_0 = New System.Windows.Forms.ListView
Me.imgAll = New System.Windows.Forms.ImageList(Me.components)
Me.fraEdit = New System.Windows.Forms.Panel
Me.txtEditBig = New System.Windows.Forms.TextBox
Me.fraShowAdvanced = New System.Windows.Forms.Panel
Me.scrProps = New System.Windows.Forms.VScrollBar
Me.fraScroll = New System.Windows.Forms.Panel
Me._cboLookup_0 = New System.Windows.Forms.ComboBox
Me._picField_0 = New System.Windows.Forms.PictureBox
Me._txtFieldDecimal_0 = New System.Windows.Forms.TextBox
Me._lstField_0 = New System.Windows.Forms.ListView
Me._txtFieldDigits_0 = New System.Windows.Forms.TextBox
Me._cmdExec_0 = New System.Windows.Forms.Button
Me._rtfField_0 = New System.Windows.Forms.RichTextBox
Me._txtFieldMulti_0 = New System.Windows.Forms.TextBox
Me._chkField_0 = New System.Windows.Forms.CheckBox
Me._txtField_0 = New System.Windows.Forms.TextBox
Me._cboField_0 = New System.Windows.Forms.ComboBox
Me._rtfFieldMulti_0 = New System.Windows.Forms.RichTextBox
Me._lblField_0 = New System.Windows.Forms.Label
Me.lblDesc = New System.Windows.Forms.Label
Me.imgMoreProps = New System.Windows.Forms.PictureBox
Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
Me.prgMain = New System.Windows.Forms.ProgressBar
Me.tlbMain = New System.Windows.Forms.ToolStrip
Me.cboField = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
Me.cboLookup = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
Me.chkField = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
Me.cmdAdd = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.cmdCustCmd = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.cmdDown = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.cmdExec = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.cmdField = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.cmdRemove = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.cmdSelectSysVar = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.cmdUp = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
Me.fraDisplay = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
Me.lblField = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
Me.lstDisplay = New Microsoft.VisualBasic.Compatibility.VB6.ListViewArray(Me.components)
Me.lstField = New Microsoft.VisualBasic.Compatibility.VB6.ListViewArray(Me.components)
Me.mnuCustomX = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
Me.mnuMainEditX = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
Me.mnuMainHelpX = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
Me.mnuMainInstanceX = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
Me.mnuMainReportX = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
Me.mnuToolsX = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
Me.picField = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
Me.rtfField = New Microsoft.VisualBasic.Compatibility.VB6.RichTextBoxArray(Me.components)
Me.rtfFieldMulti = New Microsoft.VisualBasic.Compatibility.VB6.RichTextBoxArray(Me.components)
Me.txtField = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
Me.txtFieldDecimal = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
Me.txtFieldDigits = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
Me.txtFieldMulti = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
Me.tabEdit = New Telerik.WinControls.UI.RadPageView
Me.ImageManager = New AxXtremeCommandBars.AxImageManager
Me.CommandBars = New AxXtremeCommandBars.AxCommandBars
Me.MainMenu1.SuspendLayout()
Me.frameLock.SuspendLayout()
CType(Me.imgState, System.ComponentModel.ISupportInitialize).BeginInit()
Me._fraDisplay_16.SuspendLayout()
Me._fraDisplay_15.SuspendLayout()
Me._fraDisplay_14.SuspendLayout()
Me._fraDisplay_13.SuspendLayout()
Me._fraDisplay_12.SuspendLayout()
Me._fraDisplay_11.SuspendLayout()
Me._fraDisplay_1.SuspendLayout()
Me._fraDisplay_10.SuspendLayout()
Me._fraDisplay_9.SuspendLayout()
Me._fraDisplay_8.SuspendLayout()
Me._fraDisplay_7.SuspendLayout()
Me._fraDisplay_6.SuspendLayout()
Me._fraDisplay_5.SuspendLayout()
Me.picAdmin.SuspendLayout()
Me._fraDisplay_4.SuspendLayout()
Me.picExplore.SuspendLayout()
Me.stsMain.SuspendLayout()
Me._fraDisplay_3.SuspendLayout()
Me._fraDisplay_2.SuspendLayout()
Me._fraDisplay_0.SuspendLayout()
Me.fraEdit.SuspendLayout()
Me.fraShowAdvanced.SuspendLayout()
Me.fraScroll.SuspendLayout()
CType(Me._picField_0, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.imgMoreProps, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cboField, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cboLookup, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.chkField, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdAdd, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdCustCmd, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdDown, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdExec, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdField, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdRemove, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdSelectSysVar, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.cmdUp, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.fraDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.lblField, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.lstDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.lstField, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.mnuCustomX, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.mnuMainEditX, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.mnuMainHelpX, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.mnuMainInstanceX, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.mnuMainReportX, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.mnuToolsX, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.picField, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.rtfField, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.rtfFieldMulti, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.txtField, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.txtFieldDecimal, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.txtFieldDigits, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.txtFieldMulti, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.tabEdit, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.ImageManager, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.CommandBars, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'_cmdRemove_16
'
Me._cmdRemove_16.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_16.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_16.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_16.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_16, CType(16, Short))
Me._cmdRemove_16.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_16.Name = "_cmdRemove_16"
Me._cmdRemove_16.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_16.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_16.TabIndex = 134
Me._cmdRemove_16.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_16, "Remove Union Sub Reports")
Me._cmdRemove_16.UseVisualStyleBackColor = False
'
'_cmdAdd_16
'
Me._cmdAdd_16.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_16.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_16.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_16.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_16, CType(16, Short))
Me._cmdAdd_16.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_16.Name = "_cmdAdd_16"
Me._cmdAdd_16.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_16.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_16.TabIndex = 133
Me._cmdAdd_16.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_16, "Add Union Sub Reports")
Me._cmdAdd_16.UseVisualStyleBackColor = False
'
'_cmdUp_16
'
Me._cmdUp_16.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_16.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_16.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_16.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_16.Image = CType(resources.GetObject("_cmdUp_16.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_16, CType(16, Short))
Me._cmdUp_16.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_16.Name = "_cmdUp_16"
Me._cmdUp_16.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_16.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_16.TabIndex = 132
Me._cmdUp_16.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_16, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_16.UseVisualStyleBackColor = False
'
'_cmdDown_16
'
Me._cmdDown_16.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_16.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_16.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_16.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_16.Image = CType(resources.GetObject("_cmdDown_16.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_16, CType(16, Short))
Me._cmdDown_16.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_16.Name = "_cmdDown_16"
Me._cmdDown_16.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_16.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_16.TabIndex = 131
Me._cmdDown_16.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_16, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_16.UseVisualStyleBackColor = False
'
'_cmdRemove_15
'
Me._cmdRemove_15.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_15.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_15.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_15.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_15, CType(15, Short))
Me._cmdRemove_15.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_15.Name = "_cmdRemove_15"
Me._cmdRemove_15.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_15.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_15.TabIndex = 128
Me._cmdRemove_15.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_15, "Remove Union Sub Reports")
Me._cmdRemove_15.UseVisualStyleBackColor = False
'
'_cmdAdd_15
'
Me._cmdAdd_15.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_15.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_15.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_15.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_15, CType(15, Short))
Me._cmdAdd_15.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_15.Name = "_cmdAdd_15"
Me._cmdAdd_15.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_15.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_15.TabIndex = 127
Me._cmdAdd_15.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_15, "Add Union Sub Reports")
Me._cmdAdd_15.UseVisualStyleBackColor = False
'
'_cmdUp_15
'
Me._cmdUp_15.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_15.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_15.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_15.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_15.Image = CType(resources.GetObject("_cmdUp_15.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_15, CType(15, Short))
Me._cmdUp_15.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_15.Name = "_cmdUp_15"
Me._cmdUp_15.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_15.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_15.TabIndex = 126
Me._cmdUp_15.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_15, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_15.UseVisualStyleBackColor = False
'
'_cmdDown_15
'
Me._cmdDown_15.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_15.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_15.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_15.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_15.Image = CType(resources.GetObject("_cmdDown_15.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_15, CType(15, Short))
Me._cmdDown_15.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_15.Name = "_cmdDown_15"
Me._cmdDown_15.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_15.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_15.TabIndex = 125
Me._cmdDown_15.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_15, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_15.UseVisualStyleBackColor = False
'
'_cmdDown_14
'
Me._cmdDown_14.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_14.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_14.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_14.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_14.Image = CType(resources.GetObject("_cmdDown_14.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_14, CType(14, Short))
Me._cmdDown_14.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_14.Name = "_cmdDown_14"
Me._cmdDown_14.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_14.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_14.TabIndex = 122
Me._cmdDown_14.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_14, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_14.UseVisualStyleBackColor = False
'
'_cmdUp_14
'
Me._cmdUp_14.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_14.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_14.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_14.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_14.Image = CType(resources.GetObject("_cmdUp_14.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_14, CType(14, Short))
Me._cmdUp_14.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_14.Name = "_cmdUp_14"
Me._cmdUp_14.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_14.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_14.TabIndex = 121
Me._cmdUp_14.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_14, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_14.UseVisualStyleBackColor = False
'
'_cmdAdd_14
'
Me._cmdAdd_14.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_14.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_14.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_14.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_14, CType(14, Short))
Me._cmdAdd_14.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_14.Name = "_cmdAdd_14"
Me._cmdAdd_14.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_14.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_14.TabIndex = 120
Me._cmdAdd_14.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_14, "Add Union Sub Reports")
Me._cmdAdd_14.UseVisualStyleBackColor = False
'
'_cmdRemove_14
'
Me._cmdRemove_14.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_14.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_14.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_14.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_14, CType(14, Short))
Me._cmdRemove_14.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_14.Name = "_cmdRemove_14"
Me._cmdRemove_14.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_14.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_14.TabIndex = 119
Me._cmdRemove_14.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_14, "Remove Union Sub Reports")
Me._cmdRemove_14.UseVisualStyleBackColor = False
'
'_cmdRemove_13
'
Me._cmdRemove_13.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_13.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_13.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_13.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_13, CType(13, Short))
Me._cmdRemove_13.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_13.Name = "_cmdRemove_13"
Me._cmdRemove_13.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_13.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_13.TabIndex = 116
Me._cmdRemove_13.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_13, "Remove Union Sub Reports")
Me._cmdRemove_13.UseVisualStyleBackColor = False
'
'_cmdAdd_13
'
Me._cmdAdd_13.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_13.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_13.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_13.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_13, CType(13, Short))
Me._cmdAdd_13.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_13.Name = "_cmdAdd_13"
Me._cmdAdd_13.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_13.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_13.TabIndex = 115
Me._cmdAdd_13.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_13, "Add Union Sub Reports")
Me._cmdAdd_13.UseVisualStyleBackColor = False
'
'_cmdUp_13
'
Me._cmdUp_13.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_13.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_13.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_13.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_13.Image = CType(resources.GetObject("_cmdUp_13.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_13, CType(13, Short))
Me._cmdUp_13.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_13.Name = "_cmdUp_13"
Me._cmdUp_13.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_13.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_13.TabIndex = 114
Me._cmdUp_13.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_13, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_13.UseVisualStyleBackColor = False
'
'_cmdDown_13
'
Me._cmdDown_13.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_13.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_13.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_13.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_13.Image = CType(resources.GetObject("_cmdDown_13.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_13, CType(13, Short))
Me._cmdDown_13.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_13.Name = "_cmdDown_13"
Me._cmdDown_13.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_13.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_13.TabIndex = 113
Me._cmdDown_13.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_13, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_13.UseVisualStyleBackColor = False
'
'_cmdRemove_12
'
Me._cmdRemove_12.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_12.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_12.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_12.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_12, CType(12, Short))
Me._cmdRemove_12.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_12.Name = "_cmdRemove_12"
Me._cmdRemove_12.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_12.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_12.TabIndex = 110
Me._cmdRemove_12.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_12, "Remove Union Sub Reports")
Me._cmdRemove_12.UseVisualStyleBackColor = False
'
'_cmdAdd_12
'
Me._cmdAdd_12.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_12.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_12.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_12.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_12, CType(12, Short))
Me._cmdAdd_12.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_12.Name = "_cmdAdd_12"
Me._cmdAdd_12.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_12.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_12.TabIndex = 109
Me._cmdAdd_12.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_12, "Add Union Sub Reports")
Me._cmdAdd_12.UseVisualStyleBackColor = False
'
'_cmdUp_12
'
Me._cmdUp_12.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_12.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_12.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_12.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_12.Image = CType(resources.GetObject("_cmdUp_12.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_12, CType(12, Short))
Me._cmdUp_12.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_12.Name = "_cmdUp_12"
Me._cmdUp_12.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_12.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_12.TabIndex = 108
Me._cmdUp_12.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_12, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_12.UseVisualStyleBackColor = False
'
'_cmdDown_12
'
Me._cmdDown_12.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_12.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_12.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_12.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_12.Image = CType(resources.GetObject("_cmdDown_12.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_12, CType(12, Short))
Me._cmdDown_12.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_12.Name = "_cmdDown_12"
Me._cmdDown_12.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_12.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_12.TabIndex = 107
Me._cmdDown_12.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_12, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_12.UseVisualStyleBackColor = False
'
'_cmdRemove_11
'
Me._cmdRemove_11.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_11.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_11.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_11.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_11, CType(11, Short))
Me._cmdRemove_11.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_11.Name = "_cmdRemove_11"
Me._cmdRemove_11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_11.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_11.TabIndex = 104
Me._cmdRemove_11.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_11, "Remove Union Sub Reports")
Me._cmdRemove_11.UseVisualStyleBackColor = False
'
'_cmdAdd_11
'
Me._cmdAdd_11.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_11.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_11.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_11.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_11, CType(11, Short))
Me._cmdAdd_11.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_11.Name = "_cmdAdd_11"
Me._cmdAdd_11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_11.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_11.TabIndex = 103
Me._cmdAdd_11.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_11, "Add Union Sub Reports")
Me._cmdAdd_11.UseVisualStyleBackColor = False
'
'_cmdUp_11
'
Me._cmdUp_11.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_11.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_11.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_11.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_11.Image = CType(resources.GetObject("_cmdUp_11.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_11, CType(11, Short))
Me._cmdUp_11.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_11.Name = "_cmdUp_11"
Me._cmdUp_11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_11.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_11.TabIndex = 102
Me._cmdUp_11.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_11, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_11.UseVisualStyleBackColor = False
'
'_cmdDown_11
'
Me._cmdDown_11.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_11.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_11.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_11.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_11.Image = CType(resources.GetObject("_cmdDown_11.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_11, CType(11, Short))
Me._cmdDown_11.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_11.Name = "_cmdDown_11"
Me._cmdDown_11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_11.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_11.TabIndex = 101
Me._cmdDown_11.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_11, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_11.UseVisualStyleBackColor = False
'
'cmdToggleSort
'
Me.cmdToggleSort.BackColor = System.Drawing.SystemColors.Control
Me.cmdToggleSort.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdToggleSort.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdToggleSort.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdToggleSort.Image = CType(resources.GetObject("cmdToggleSort.Image"), System.Drawing.Image)
Me.cmdToggleSort.Location = New System.Drawing.Point(128, 136)
Me.cmdToggleSort.Name = "cmdToggleSort"
Me.cmdToggleSort.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdToggleSort.Size = New System.Drawing.Size(67, 22)
Me.cmdToggleSort.TabIndex = 28
Me.cmdToggleSort.Text = "Asc/Desc"
Me.ToolTip1.SetToolTip(Me.cmdToggleSort, "Toggles the Sort Order of the Selected Sort Field")
Me.cmdToggleSort.UseVisualStyleBackColor = False
'
'_cmdAdd_1
'
Me._cmdAdd_1.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_1.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_1.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_1, CType(1, Short))
Me._cmdAdd_1.Location = New System.Drawing.Point(128, 8)
Me._cmdAdd_1.Name = "_cmdAdd_1"
Me._cmdAdd_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_1.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_1.TabIndex = 17
Me._cmdAdd_1.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_1, "Add Sort Fields")
Me._cmdAdd_1.UseVisualStyleBackColor = False
'
'_cmdRemove_1
'
Me._cmdRemove_1.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_1.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_1.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_1, CType(1, Short))
Me._cmdRemove_1.Location = New System.Drawing.Point(128, 40)
Me._cmdRemove_1.Name = "_cmdRemove_1"
Me._cmdRemove_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_1.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_1.TabIndex = 16
Me._cmdRemove_1.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_1, "Remove Sort Fields")
Me._cmdRemove_1.UseVisualStyleBackColor = False
'
'_cmdUp_1
'
Me._cmdUp_1.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_1.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_1.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_1.Image = CType(resources.GetObject("_cmdUp_1.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_1, CType(1, Short))
Me._cmdUp_1.Location = New System.Drawing.Point(128, 72)
Me._cmdUp_1.Name = "_cmdUp_1"
Me._cmdUp_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_1.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_1.TabIndex = 15
Me._cmdUp_1.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_1, "Move a Sort Field up in Priority")
Me._cmdUp_1.UseVisualStyleBackColor = False
'
'_cmdDown_1
'
Me._cmdDown_1.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_1.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_1.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_1.Image = CType(resources.GetObject("_cmdDown_1.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_1, CType(1, Short))
Me._cmdDown_1.Location = New System.Drawing.Point(128, 104)
Me._cmdDown_1.Name = "_cmdDown_1"
Me._cmdDown_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_1.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_1.TabIndex = 14
Me._cmdDown_1.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_1, "Move a Sort Field down in Priority")
Me._cmdDown_1.UseVisualStyleBackColor = False
'
'_cmdDown_10
'
Me._cmdDown_10.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_10.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_10.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_10.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_10.Image = CType(resources.GetObject("_cmdDown_10.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_10, CType(10, Short))
Me._cmdDown_10.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_10.Name = "_cmdDown_10"
Me._cmdDown_10.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_10.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_10.TabIndex = 96
Me._cmdDown_10.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_10, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_10.UseVisualStyleBackColor = False
'
'_cmdUp_10
'
Me._cmdUp_10.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_10.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_10.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_10.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_10.Image = CType(resources.GetObject("_cmdUp_10.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_10, CType(10, Short))
Me._cmdUp_10.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_10.Name = "_cmdUp_10"
Me._cmdUp_10.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_10.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_10.TabIndex = 95
Me._cmdUp_10.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_10, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_10.UseVisualStyleBackColor = False
'
'_cmdAdd_10
'
Me._cmdAdd_10.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_10.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_10.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_10.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_10, CType(10, Short))
Me._cmdAdd_10.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_10.Name = "_cmdAdd_10"
Me._cmdAdd_10.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_10.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_10.TabIndex = 94
Me._cmdAdd_10.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_10, "Add Union Sub Reports")
Me._cmdAdd_10.UseVisualStyleBackColor = False
'
'_cmdRemove_10
'
Me._cmdRemove_10.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_10.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_10.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_10.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_10, CType(10, Short))
Me._cmdRemove_10.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_10.Name = "_cmdRemove_10"
Me._cmdRemove_10.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_10.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_10.TabIndex = 93
Me._cmdRemove_10.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_10, "Remove Union Sub Reports")
Me._cmdRemove_10.UseVisualStyleBackColor = False
'
'_cmdDown_9
'
Me._cmdDown_9.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_9.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_9.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_9.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_9.Image = CType(resources.GetObject("_cmdDown_9.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_9, CType(9, Short))
Me._cmdDown_9.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_9.Name = "_cmdDown_9"
Me._cmdDown_9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_9.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_9.TabIndex = 90
Me._cmdDown_9.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_9, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_9.UseVisualStyleBackColor = False
'
'_cmdUp_9
'
Me._cmdUp_9.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_9.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_9.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_9.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_9.Image = CType(resources.GetObject("_cmdUp_9.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_9, CType(9, Short))
Me._cmdUp_9.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_9.Name = "_cmdUp_9"
Me._cmdUp_9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_9.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_9.TabIndex = 89
Me._cmdUp_9.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_9, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_9.UseVisualStyleBackColor = False
'
'_cmdAdd_9
'
Me._cmdAdd_9.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_9.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_9.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_9.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_9, CType(9, Short))
Me._cmdAdd_9.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_9.Name = "_cmdAdd_9"
Me._cmdAdd_9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_9.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_9.TabIndex = 88
Me._cmdAdd_9.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_9, "Add Union Sub Reports")
Me._cmdAdd_9.UseVisualStyleBackColor = False
'
'_cmdRemove_9
'
Me._cmdRemove_9.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_9.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_9.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_9.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_9, CType(9, Short))
Me._cmdRemove_9.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_9.Name = "_cmdRemove_9"
Me._cmdRemove_9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_9.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_9.TabIndex = 87
Me._cmdRemove_9.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_9, "Remove Union Sub Reports")
Me._cmdRemove_9.UseVisualStyleBackColor = False
'
'_cmdDown_8
'
Me._cmdDown_8.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_8.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_8.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_8.Image = CType(resources.GetObject("_cmdDown_8.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_8, CType(8, Short))
Me._cmdDown_8.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_8.Name = "_cmdDown_8"
Me._cmdDown_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_8.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_8.TabIndex = 84
Me._cmdDown_8.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_8, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_8.UseVisualStyleBackColor = False
'
'_cmdUp_8
'
Me._cmdUp_8.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_8.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_8.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_8.Image = CType(resources.GetObject("_cmdUp_8.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_8, CType(8, Short))
Me._cmdUp_8.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_8.Name = "_cmdUp_8"
Me._cmdUp_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_8.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_8.TabIndex = 83
Me._cmdUp_8.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_8, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_8.UseVisualStyleBackColor = False
'
'_cmdAdd_8
'
Me._cmdAdd_8.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_8.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_8.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_8, CType(8, Short))
Me._cmdAdd_8.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_8.Name = "_cmdAdd_8"
Me._cmdAdd_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_8.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_8.TabIndex = 82
Me._cmdAdd_8.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_8, "Add Union Sub Reports")
Me._cmdAdd_8.UseVisualStyleBackColor = False
'
'_cmdRemove_8
'
Me._cmdRemove_8.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_8.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_8.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_8, CType(8, Short))
Me._cmdRemove_8.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_8.Name = "_cmdRemove_8"
Me._cmdRemove_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_8.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_8.TabIndex = 81
Me._cmdRemove_8.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_8, "Remove Union Sub Reports")
Me._cmdRemove_8.UseVisualStyleBackColor = False
'
'_cmdDown_7
'
Me._cmdDown_7.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_7.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_7.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_7.Image = CType(resources.GetObject("_cmdDown_7.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_7, CType(7, Short))
Me._cmdDown_7.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_7.Name = "_cmdDown_7"
Me._cmdDown_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_7.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_7.TabIndex = 78
Me._cmdDown_7.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_7, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_7.UseVisualStyleBackColor = False
'
'_cmdUp_7
'
Me._cmdUp_7.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_7.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_7.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_7.Image = CType(resources.GetObject("_cmdUp_7.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_7, CType(7, Short))
Me._cmdUp_7.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_7.Name = "_cmdUp_7"
Me._cmdUp_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_7.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_7.TabIndex = 77
Me._cmdUp_7.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_7, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_7.UseVisualStyleBackColor = False
'
'_cmdAdd_7
'
Me._cmdAdd_7.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_7.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_7.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_7, CType(7, Short))
Me._cmdAdd_7.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_7.Name = "_cmdAdd_7"
Me._cmdAdd_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_7.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_7.TabIndex = 76
Me._cmdAdd_7.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_7, "Add Union Sub Reports")
Me._cmdAdd_7.UseVisualStyleBackColor = False
'
'_cmdRemove_7
'
Me._cmdRemove_7.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_7.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_7.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_7, CType(7, Short))
Me._cmdRemove_7.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_7.Name = "_cmdRemove_7"
Me._cmdRemove_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_7.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_7.TabIndex = 75
Me._cmdRemove_7.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_7, "Remove Union Sub Reports")
Me._cmdRemove_7.UseVisualStyleBackColor = False
'
'_cmdDown_6
'
Me._cmdDown_6.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_6.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_6.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_6.Image = CType(resources.GetObject("_cmdDown_6.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_6, CType(6, Short))
Me._cmdDown_6.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_6.Name = "_cmdDown_6"
Me._cmdDown_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_6.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_6.TabIndex = 72
Me._cmdDown_6.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_6, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_6.UseVisualStyleBackColor = False
'
'_cmdUp_6
'
Me._cmdUp_6.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_6.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_6.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_6.Image = CType(resources.GetObject("_cmdUp_6.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_6, CType(6, Short))
Me._cmdUp_6.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_6.Name = "_cmdUp_6"
Me._cmdUp_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_6.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_6.TabIndex = 71
Me._cmdUp_6.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_6, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_6.UseVisualStyleBackColor = False
'
'_cmdAdd_6
'
Me._cmdAdd_6.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_6.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_6.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_6, CType(6, Short))
Me._cmdAdd_6.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_6.Name = "_cmdAdd_6"
Me._cmdAdd_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_6.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_6.TabIndex = 70
Me._cmdAdd_6.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_6, "Add Union Sub Reports")
Me._cmdAdd_6.UseVisualStyleBackColor = False
'
'_cmdRemove_6
'
Me._cmdRemove_6.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_6.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_6.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_6, CType(6, Short))
Me._cmdRemove_6.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_6.Name = "_cmdRemove_6"
Me._cmdRemove_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_6.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_6.TabIndex = 69
Me._cmdRemove_6.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_6, "Remove Union Sub Reports")
Me._cmdRemove_6.UseVisualStyleBackColor = False
'
'_cmdRemove_5
'
Me._cmdRemove_5.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_5.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_5.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_5, CType(5, Short))
Me._cmdRemove_5.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_5.Name = "_cmdRemove_5"
Me._cmdRemove_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_5.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_5.TabIndex = 65
Me._cmdRemove_5.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_5, "Remove Union Sub Reports")
Me._cmdRemove_5.UseVisualStyleBackColor = False
'
'_cmdAdd_5
'
Me._cmdAdd_5.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_5.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_5.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_5, CType(5, Short))
Me._cmdAdd_5.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_5.Name = "_cmdAdd_5"
Me._cmdAdd_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_5.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_5.TabIndex = 64
Me._cmdAdd_5.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_5, "Add Union Sub Reports")
Me._cmdAdd_5.UseVisualStyleBackColor = False
'
'_cmdUp_5
'
Me._cmdUp_5.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_5.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_5.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_5.Image = CType(resources.GetObject("_cmdUp_5.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_5, CType(5, Short))
Me._cmdUp_5.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_5.Name = "_cmdUp_5"
Me._cmdUp_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_5.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_5.TabIndex = 63
Me._cmdUp_5.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_5, "Moves a Union Sub Report Up in the Order")
Me._cmdUp_5.UseVisualStyleBackColor = False
'
'_cmdDown_5
'
Me._cmdDown_5.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_5.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_5.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_5.Image = CType(resources.GetObject("_cmdDown_5.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_5, CType(5, Short))
Me._cmdDown_5.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_5.Name = "_cmdDown_5"
Me._cmdDown_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_5.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_5.TabIndex = 62
Me._cmdDown_5.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_5, "Moves a Union Sub Report Down in the Order")
Me._cmdDown_5.UseVisualStyleBackColor = False
'
'_cmdDown_4
'
Me._cmdDown_4.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_4.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_4.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_4.Image = CType(resources.GetObject("_cmdDown_4.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_4, CType(4, Short))
Me._cmdDown_4.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_4.Name = "_cmdDown_4"
Me._cmdDown_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_4.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_4.TabIndex = 55
Me._cmdDown_4.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_4, "Moves a Parameter Down in the Order")
Me._cmdDown_4.UseVisualStyleBackColor = False
'
'_cmdUp_4
'
Me._cmdUp_4.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_4.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_4.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_4.Image = CType(resources.GetObject("_cmdUp_4.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_4, CType(4, Short))
Me._cmdUp_4.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_4.Name = "_cmdUp_4"
Me._cmdUp_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_4.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_4.TabIndex = 54
Me._cmdUp_4.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_4, "Moves a Parameter Up in the Order")
Me._cmdUp_4.UseVisualStyleBackColor = False
'
'_cmdAdd_4
'
Me._cmdAdd_4.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_4.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_4.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_4, CType(4, Short))
Me._cmdAdd_4.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_4.Name = "_cmdAdd_4"
Me._cmdAdd_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_4.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_4.TabIndex = 53
Me._cmdAdd_4.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_4, "Add a Parameter")
Me._cmdAdd_4.UseVisualStyleBackColor = False
'
'_cmdRemove_4
'
Me._cmdRemove_4.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_4.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_4.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_4, CType(4, Short))
Me._cmdRemove_4.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_4.Name = "_cmdRemove_4"
Me._cmdRemove_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_4.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_4.TabIndex = 52
Me._cmdRemove_4.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_4, "Removes Parameters")
Me._cmdRemove_4.UseVisualStyleBackColor = False
'
'_cmdCustCmd_0
'
Me._cmdCustCmd_0.BackColor = System.Drawing.SystemColors.Control
Me._cmdCustCmd_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdCustCmd_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdCustCmd_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCustCmd.SetIndex(Me._cmdCustCmd_0, CType(0, Short))
Me._cmdCustCmd_0.Location = New System.Drawing.Point(8, 336)
Me._cmdCustCmd_0.Name = "_cmdCustCmd_0"
Me._cmdCustCmd_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdCustCmd_0.Size = New System.Drawing.Size(67, 22)
Me._cmdCustCmd_0.TabIndex = 44
Me._cmdCustCmd_0.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdCustCmd_0, "Add a Filter")
Me._cmdCustCmd_0.UseVisualStyleBackColor = False
'
'_cmdRemove_3
'
Me._cmdRemove_3.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_3.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_3.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_3, CType(3, Short))
Me._cmdRemove_3.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_3.Name = "_cmdRemove_3"
Me._cmdRemove_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_3.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_3.TabIndex = 26
Me._cmdRemove_3.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_3, "Removes Parameters")
Me._cmdRemove_3.UseVisualStyleBackColor = False
'
'_cmdAdd_3
'
Me._cmdAdd_3.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_3.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_3.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_3, CType(3, Short))
Me._cmdAdd_3.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_3.Name = "_cmdAdd_3"
Me._cmdAdd_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_3.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_3.TabIndex = 25
Me._cmdAdd_3.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_3, "Add a Parameter")
Me._cmdAdd_3.UseVisualStyleBackColor = False
'
'_cmdUp_3
'
Me._cmdUp_3.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_3.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_3.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_3.Image = CType(resources.GetObject("_cmdUp_3.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_3, CType(3, Short))
Me._cmdUp_3.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_3.Name = "_cmdUp_3"
Me._cmdUp_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_3.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_3.TabIndex = 24
Me._cmdUp_3.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_3, "Moves a Parameter Up in the Order")
Me._cmdUp_3.UseVisualStyleBackColor = False
'
'_cmdDown_3
'
Me._cmdDown_3.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_3.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_3.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_3.Image = CType(resources.GetObject("_cmdDown_3.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_3, CType(3, Short))
Me._cmdDown_3.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_3.Name = "_cmdDown_3"
Me._cmdDown_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_3.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_3.TabIndex = 23
Me._cmdDown_3.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_3, "Moves a Parameter Down in the Order")
Me._cmdDown_3.UseVisualStyleBackColor = False
'
'_cmdDown_2
'
Me._cmdDown_2.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_2.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_2.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdDown_2.Image = CType(resources.GetObject("_cmdDown_2.Image"), System.Drawing.Image)
Me.cmdDown.SetIndex(Me._cmdDown_2, CType(2, Short))
Me._cmdDown_2.Location = New System.Drawing.Point(216, 104)
Me._cmdDown_2.Name = "_cmdDown_2"
Me._cmdDown_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_2.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_2.TabIndex = 21
Me._cmdDown_2.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_2, "Moves a Filter Down in the Order")
Me._cmdDown_2.UseVisualStyleBackColor = False
'
'_cmdUp_2
'
Me._cmdUp_2.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_2.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_2.ForeColor = System.Drawing.SystemColors.ControlText
Me._cmdUp_2.Image = CType(resources.GetObject("_cmdUp_2.Image"), System.Drawing.Image)
Me.cmdUp.SetIndex(Me._cmdUp_2, CType(2, Short))
Me._cmdUp_2.Location = New System.Drawing.Point(216, 72)
Me._cmdUp_2.Name = "_cmdUp_2"
Me._cmdUp_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_2.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_2.TabIndex = 20
Me._cmdUp_2.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_2, "Moves a Filter Up in the Order")
Me._cmdUp_2.UseVisualStyleBackColor = False
'
'_cmdAdd_2
'
Me._cmdAdd_2.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_2.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_2.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_2, CType(2, Short))
Me._cmdAdd_2.Location = New System.Drawing.Point(216, 8)
Me._cmdAdd_2.Name = "_cmdAdd_2"
Me._cmdAdd_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_2.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_2.TabIndex = 11
Me._cmdAdd_2.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_2, "Add a Filter")
Me._cmdAdd_2.UseVisualStyleBackColor = False
'
'_cmdRemove_2
'
Me._cmdRemove_2.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_2.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_2.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_2, CType(2, Short))
Me._cmdRemove_2.Location = New System.Drawing.Point(216, 40)
Me._cmdRemove_2.Name = "_cmdRemove_2"
Me._cmdRemove_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_2.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_2.TabIndex = 10
Me._cmdRemove_2.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_2, "Removes Filters")
Me._cmdRemove_2.UseVisualStyleBackColor = False
'
'_cmdDown_0
'
Me._cmdDown_0.BackColor = System.Drawing.SystemColors.Control
Me._cmdDown_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdDown_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdDown_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdDown.SetIndex(Me._cmdDown_0, CType(0, Short))
Me._cmdDown_0.Location = New System.Drawing.Point(128, 104)
Me._cmdDown_0.Name = "_cmdDown_0"
Me._cmdDown_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdDown_0.Size = New System.Drawing.Size(67, 22)
Me._cmdDown_0.TabIndex = 8
Me._cmdDown_0.Text = "Move Down"
Me.ToolTip1.SetToolTip(Me._cmdDown_0, "Moves a Display Field Down (And to the right in the Report)")
Me._cmdDown_0.UseVisualStyleBackColor = False
'
'_cmdUp_0
'
Me._cmdUp_0.BackColor = System.Drawing.SystemColors.Control
Me._cmdUp_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdUp_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdUp_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdUp.SetIndex(Me._cmdUp_0, CType(0, Short))
Me._cmdUp_0.Location = New System.Drawing.Point(128, 71)
Me._cmdUp_0.Name = "_cmdUp_0"
Me._cmdUp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdUp_0.Size = New System.Drawing.Size(67, 22)
Me._cmdUp_0.TabIndex = 7
Me._cmdUp_0.Text = "Move Up"
Me.ToolTip1.SetToolTip(Me._cmdUp_0, "Moves a Display Field Up (And to the left in the Report)")
Me._cmdUp_0.UseVisualStyleBackColor = False
'
'_cmdRemove_0
'
Me._cmdRemove_0.BackColor = System.Drawing.SystemColors.Control
Me._cmdRemove_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdRemove_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdRemove_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdRemove.SetIndex(Me._cmdRemove_0, CType(0, Short))
Me._cmdRemove_0.Location = New System.Drawing.Point(128, 40)
Me._cmdRemove_0.Name = "_cmdRemove_0"
Me._cmdRemove_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdRemove_0.Size = New System.Drawing.Size(67, 22)
Me._cmdRemove_0.TabIndex = 6
Me._cmdRemove_0.Text = "Remove"
Me.ToolTip1.SetToolTip(Me._cmdRemove_0, "Remove Report Display Fields")
Me._cmdRemove_0.UseVisualStyleBackColor = False
'
'_cmdAdd_0
'
Me._cmdAdd_0.BackColor = System.Drawing.SystemColors.Control
Me._cmdAdd_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdAdd_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdAdd_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdAdd.SetIndex(Me._cmdAdd_0, CType(0, Short))
Me._cmdAdd_0.Location = New System.Drawing.Point(128, 8)
Me._cmdAdd_0.Name = "_cmdAdd_0"
Me._cmdAdd_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdAdd_0.Size = New System.Drawing.Size(67, 22)
Me._cmdAdd_0.TabIndex = 5
Me._cmdAdd_0.Text = "Add"
Me.ToolTip1.SetToolTip(Me._cmdAdd_0, "Add Report Display Fields")
Me._cmdAdd_0.UseVisualStyleBackColor = False
'
'chkShowAdvanced
'
Me.chkShowAdvanced.BackColor = System.Drawing.Color.White
Me.chkShowAdvanced.Cursor = System.Windows.Forms.Cursors.Default
Me.chkShowAdvanced.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.chkShowAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
Me.chkShowAdvanced.Location = New System.Drawing.Point(8, 16)
Me.chkShowAdvanced.Name = "chkShowAdvanced"
Me.chkShowAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.chkShowAdvanced.Size = New System.Drawing.Size(265, 17)
Me.chkShowAdvanced.TabIndex = 41
Me.chkShowAdvanced.Text = "Show Advanced"
Me.ToolTip1.SetToolTip(Me.chkShowAdvanced, "Makes Advanced Properties Available")
Me.chkShowAdvanced.UseVisualStyleBackColor = False
'
'_cmdSelectSysVar_0
'
Me._cmdSelectSysVar_0.BackColor = System.Drawing.SystemColors.Control
Me._cmdSelectSysVar_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdSelectSysVar_0.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdSelectSysVar_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdSelectSysVar.SetIndex(Me._cmdSelectSysVar_0, CType(0, Short))
Me._cmdSelectSysVar_0.Location = New System.Drawing.Point(88, 104)
Me._cmdSelectSysVar_0.Name = "_cmdSelectSysVar_0"
Me._cmdSelectSysVar_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdSelectSysVar_0.Size = New System.Drawing.Size(25, 19)
Me._cmdSelectSysVar_0.TabIndex = 99
Me._cmdSelectSysVar_0.Text = "@"
Me.ToolTip1.SetToolTip(Me._cmdSelectSysVar_0, "Select System Variable")
Me._cmdSelectSysVar_0.UseVisualStyleBackColor = False
Me._cmdSelectSysVar_0.Visible = False
'
'_cmdField_0
'
Me._cmdField_0.BackColor = System.Drawing.SystemColors.Control
Me._cmdField_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdField_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdField_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdField.SetIndex(Me._cmdField_0, CType(0, Short))
Me._cmdField_0.Location = New System.Drawing.Point(8, 104)
Me._cmdField_0.Name = "_cmdField_0"
Me._cmdField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdField_0.Size = New System.Drawing.Size(25, 19)
Me._cmdField_0.TabIndex = 34
Me._cmdField_0.Text = "..."
Me.ToolTip1.SetToolTip(Me._cmdField_0, "Browse Templates")
Me._cmdField_0.UseVisualStyleBackColor = False
Me._cmdField_0.Visible = False
'
'cmdUpdate
'
Me.cmdUpdate.BackColor = System.Drawing.SystemColors.Control
Me.cmdUpdate.Cursor = System.Windows.Forms.Cursors.Default
Me.cmdUpdate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdUpdate.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdUpdate.Location = New System.Drawing.Point(264, 48)
Me.cmdUpdate.Name = "cmdUpdate"
Me.cmdUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdUpdate.Size = New System.Drawing.Size(65, 22)
Me.cmdUpdate.TabIndex = 19
Me.cmdUpdate.Text = "Apply"
Me.ToolTip1.SetToolTip(Me.cmdUpdate, "Saves Your Changes")
Me.cmdUpdate.UseVisualStyleBackColor = False
'
'Line1
'
Me.Line1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.Line1.ForeColor = System.Drawing.SystemColors.WindowText
Me.Line1.Location = New System.Drawing.Point(8, 40)
Me.Line1.Name = "Line1"
Me.Line1.Size = New System.Drawing.Size(81, 1)
Me.Line1.TabIndex = 142
'
'MainMenu1
'
Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuHelpRoot, Me.mnuMainEdit, Me.mnuMainReport, Me.mnuMainInstance, Me.mnuCustom, Me.mnuWindow, Me.mnuMainHelp})
Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
Me.MainMenu1.Name = "MainMenu1"
Me.MainMenu1.Size = New System.Drawing.Size(760, 24)
Me.MainMenu1.TabIndex = 140
'
'mnuFile
'
Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBackup, Me.mnuSwitchMetaData, Me.mnuCompact, Me.mnuCentraliseUpdates, Me.mnuProxy, Me.mnuFileDiv1, Me.mnuExit})
Me.mnuFile.Name = "mnuFile"
Me.mnuFile.Size = New System.Drawing.Size(37, 20)
Me.mnuFile.Text = "&File"
Me.mnuFile.Visible = False
'
'mnuBackup
'
Me.mnuBackup.Name = "mnuBackup"
Me.mnuBackup.Size = New System.Drawing.Size(241, 22)
Me.mnuBackup.Text = "Backup Metadata && Templates"
'
'mnuSwitchMetaData
'
Me.mnuSwitchMetaData.Name = "mnuSwitchMetaData"
Me.mnuSwitchMetaData.Size = New System.Drawing.Size(241, 22)
Me.mnuSwitchMetaData.Text = "Change MetaData Repository"
'
'mnuCompact
'
Me.mnuCompact.Name = "mnuCompact"
Me.mnuCompact.Size = New System.Drawing.Size(241, 22)
Me.mnuCompact.Text = "Compact MetaData"
'
'mnuCentraliseUpdates
'
Me.mnuCentraliseUpdates.Name = "mnuCentraliseUpdates"
Me.mnuCentraliseUpdates.Size = New System.Drawing.Size(241, 22)
Me.mnuCentraliseUpdates.Text = "Change Software Update Folder"
'
'mnuProxy
'
Me.mnuProxy.Name = "mnuProxy"
Me.mnuProxy.Size = New System.Drawing.Size(241, 22)
Me.mnuProxy.Text = "Configure Internet Connection"
'
'mnuFileDiv1
'
Me.mnuFileDiv1.Name = "mnuFileDiv1"
Me.mnuFileDiv1.Size = New System.Drawing.Size(238, 6)
'
'mnuExit
'
Me.mnuExit.Name = "mnuExit"
Me.mnuExit.Size = New System.Drawing.Size(241, 22)
Me.mnuExit.Text = "E&xit"
'
'mnuEdit
'
Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenExplore, Me.mnuRename, Me.mnuDelete, Me.mnuAddChildren, Me.mnuRun, Me.mnuSQL, Me.mnuSample, Me.mnuDesign, Me.mnuMakeTemplate, Me.mnuUnAssignTemplate, Me.mnuLock, Me.mnuUnLock, Me.mnuInfo, Me.mnuCreatePipFile, Me.mnuParse, Me.mnuProperties, Me.mnuRefresh, Me.mnuHistory, Me.mnuOpen, Me.mnuMoveNext, Me.mnuMovePrevious, Me.mnuCopy, Me.mnuPaste, Me.mnuMove, Me.mnuAggregate, Me.mnuTools, Me._mnuToolsX_0})
Me.mnuEdit.Name = "mnuEdit"
Me.mnuEdit.Size = New System.Drawing.Size(39, 20)
Me.mnuEdit.Text = "&Edit"
'
'mnuOpenExplore
'
Me.mnuOpenExplore.Name = "mnuOpenExplore"
Me.mnuOpenExplore.Size = New System.Drawing.Size(207, 22)
Me.mnuOpenExplore.Text = "Open"
'
'mnuRename
'
Me.mnuRename.Name = "mnuRename"
Me.mnuRename.Size = New System.Drawing.Size(207, 22)
Me.mnuRename.Text = "Rename"
'
'mnuDelete
'
Me.mnuDelete.Name = "mnuDelete"
Me.mnuDelete.Size = New System.Drawing.Size(207, 22)
Me.mnuDelete.Text = "&Delete"
'
'mnuAddChildren
'
Me.mnuAddChildren.Name = "mnuAddChildren"
Me.mnuAddChildren.Size = New System.Drawing.Size(207, 22)
Me.mnuAddChildren.Text = "Add"
'
'mnuRun
'
Me.mnuRun.Name = "mnuRun"
Me.mnuRun.Size = New System.Drawing.Size(207, 22)
Me.mnuRun.Text = "&Run"
'
'mnuSQL
'
Me.mnuSQL.Name = "mnuSQL"
Me.mnuSQL.Size = New System.Drawing.Size(207, 22)
Me.mnuSQL.Text = "Preview SQL"
'
'mnuSample
'
Me.mnuSample.Name = "mnuSample"
Me.mnuSample.Size = New System.Drawing.Size(207, 22)
Me.mnuSample.Text = "Run Sample"
'
'mnuDesign
'
Me.mnuDesign.Name = "mnuDesign"
Me.mnuDesign.Size = New System.Drawing.Size(207, 22)
Me.mnuDesign.Text = "Design"
'
'mnuMakeTemplate
'
Me.mnuMakeTemplate.Name = "mnuMakeTemplate"
Me.mnuMakeTemplate.Size = New System.Drawing.Size(207, 22)
Me.mnuMakeTemplate.Text = "Create and Link Template"
'
'mnuUnAssignTemplate
'
Me.mnuUnAssignTemplate.Name = "mnuUnAssignTemplate"
Me.mnuUnAssignTemplate.Size = New System.Drawing.Size(207, 22)
Me.mnuUnAssignTemplate.Text = "Un-link Template"
'
'mnuLock
'
Me.mnuLock.Name = "mnuLock"
Me.mnuLock.Size = New System.Drawing.Size(207, 22)
Me.mnuLock.Text = "&Lock"
'
'mnuUnLock
'
Me.mnuUnLock.Name = "mnuUnLock"
Me.mnuUnLock.Size = New System.Drawing.Size(207, 22)
Me.mnuUnLock.Text = "&UnLock"
'
'mnuInfo
'
Me.mnuInfo.Name = "mnuInfo"
Me.mnuInfo.Size = New System.Drawing.Size(207, 22)
Me.mnuInfo.Text = "Info..."
'
'mnuCreatePipFile
'
Me.mnuCreatePipFile.Name = "mnuCreatePipFile"
Me.mnuCreatePipFile.Size = New System.Drawing.Size(207, 22)
Me.mnuCreatePipFile.Text = "Create PR1 File"
'
'mnuParse
'
Me.mnuParse.Name = "mnuParse"
Me.mnuParse.Size = New System.Drawing.Size(207, 22)
Me.mnuParse.Text = "Check/Test"
'
'mnuProperties
'
Me.mnuProperties.Name = "mnuProperties"
Me.mnuProperties.Size = New System.Drawing.Size(207, 22)
Me.mnuProperties.Text = "Properties"
'
'mnuRefresh
'
Me.mnuRefresh.Name = "mnuRefresh"
Me.mnuRefresh.Size = New System.Drawing.Size(207, 22)
Me.mnuRefresh.Text = "Refresh"
'
'mnuHistory
'
Me.mnuHistory.Name = "mnuHistory"
Me.mnuHistory.Size = New System.Drawing.Size(207, 22)
Me.mnuHistory.Text = "History"
'
'mnuOpen
'
Me.mnuOpen.Name = "mnuOpen"
Me.mnuOpen.Size = New System.Drawing.Size(207, 22)
Me.mnuOpen.Text = "Open Instance"
'
'mnuMoveNext
'
Me.mnuMoveNext.Name = "mnuMoveNext"
Me.mnuMoveNext.Size = New System.Drawing.Size(207, 22)
Me.mnuMoveNext.Text = "Move Next"
'
'mnuMovePrevious
'
Me.mnuMovePrevious.Name = "mnuMovePrevious"
Me.mnuMovePrevious.Size = New System.Drawing.Size(207, 22)
Me.mnuMovePrevious.Text = "Move Previous"
'
'mnuCopy
'
Me.mnuCopy.Name = "mnuCopy"
Me.mnuCopy.Size = New System.Drawing.Size(207, 22)
Me.mnuCopy.Text = "Copy"
'
'mnuPaste
'
Me.mnuPaste.Name = "mnuPaste"
Me.mnuPaste.Size = New System.Drawing.Size(207, 22)
Me.mnuPaste.Text = "Paste"
'
'mnuMove
'
Me.mnuMove.Name = "mnuMove"
Me.mnuMove.Size = New System.Drawing.Size(207, 22)
Me.mnuMove.Text = "Move To"
'
'mnuAggregate
'
Me.mnuAggregate.Name = "mnuAggregate"
Me.mnuAggregate.Size = New System.Drawing.Size(207, 22)
Me.mnuAggregate.Text = "Apply Aggregate"
Me.mnuAggregate.Visible = False
'
'mnuTools
'
Me.mnuTools.Name = "mnuTools"
Me.mnuTools.Size = New System.Drawing.Size(204, 6)
'
'_mnuToolsX_0
'
Me.mnuToolsX.SetIndex(Me._mnuToolsX_0, CType(0, Short))
Me._mnuToolsX_0.Name = "_mnuToolsX_0"
Me._mnuToolsX_0.Size = New System.Drawing.Size(207, 22)
Me._mnuToolsX_0.Text = "X"
Me._mnuToolsX_0.Visible = False
'
'mnuHelpRoot
'
Me.mnuHelpRoot.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp, Me.mnuLibInfo, Me.mnuAbout, Me.mnuAboutSolution, Me.mnuHelpDiv1, Me.mnuHelpWebSite, Me.mnuHelpDiv2, Me.mnuAcademyWebSite, Me.mnuHelpDiv4, Me.mnuHelpInfoBase, Me.mnuHelpDiv3, Me.mnuHelpContactUs, Me.mnuHelpDiv5, Me.mnuHelpFeedback, Me.mnuHelpDiv6, Me.mnuHelpPoweredBy, Me.mnuHelpDiv7, Me.mnuHelpDataDictionary})
Me.mnuHelpRoot.Name = "mnuHelpRoot"
Me.mnuHelpRoot.Size = New System.Drawing.Size(44, 20)
Me.mnuHelpRoot.Text = "Help"
Me.mnuHelpRoot.Visible = False
'
'mnuHelp
'
Me.mnuHelp.Name = "mnuHelp"
Me.mnuHelp.Size = New System.Drawing.Size(202, 22)
Me.mnuHelp.Text = "Help"
'
'mnuLibInfo
'
Me.mnuLibInfo.Name = "mnuLibInfo"
Me.mnuLibInfo.Size = New System.Drawing.Size(202, 22)
Me.mnuLibInfo.Text = "Library File Info"
'
'mnuAbout
'
Me.mnuAbout.Name = "mnuAbout"
Me.mnuAbout.Size = New System.Drawing.Size(202, 22)
Me.mnuAbout.Text = "About"
'
'mnuAboutSolution
'
Me.mnuAboutSolution.Name = "mnuAboutSolution"
Me.mnuAboutSolution.Size = New System.Drawing.Size(202, 22)
Me.mnuAboutSolution.Text = "About Solution"
'
'mnuHelpDiv1
'
Me.mnuHelpDiv1.Name = "mnuHelpDiv1"
Me.mnuHelpDiv1.Size = New System.Drawing.Size(199, 6)
'
'mnuHelpWebSite
'
Me.mnuHelpWebSite.Name = "mnuHelpWebSite"
Me.mnuHelpWebSite.Size = New System.Drawing.Size(202, 22)
Me.mnuHelpWebSite.Text = "Evdavia Website"
'
'mnuHelpDiv2
'
Me.mnuHelpDiv2.Name = "mnuHelpDiv2"
Me.mnuHelpDiv2.Size = New System.Drawing.Size(199, 6)
'
'mnuAcademyWebSite
'
Me.mnuAcademyWebSite.Name = "mnuAcademyWebSite"
Me.mnuAcademyWebSite.Size = New System.Drawing.Size(202, 22)
Me.mnuAcademyWebSite.Text = "Evdavia Academy"
'
'mnuHelpDiv4
'
Me.mnuHelpDiv4.Name = "mnuHelpDiv4"
Me.mnuHelpDiv4.Size = New System.Drawing.Size(199, 6)
'
'mnuHelpInfoBase
'
Me.mnuHelpInfoBase.Name = "mnuHelpInfoBase"
Me.mnuHelpInfoBase.Size = New System.Drawing.Size(202, 22)
Me.mnuHelpInfoBase.Text = "Search Website InfoBase"
'
'mnuHelpDiv3
'
Me.mnuHelpDiv3.Name = "mnuHelpDiv3"
Me.mnuHelpDiv3.Size = New System.Drawing.Size(199, 6)
'
'mnuHelpContactUs
'
Me.mnuHelpContactUs.Name = "mnuHelpContactUs"
Me.mnuHelpContactUs.Size = New System.Drawing.Size(202, 22)
Me.mnuHelpContactUs.Text = "Contact Us"
'
'mnuHelpDiv5
'
Me.mnuHelpDiv5.Name = "mnuHelpDiv5"
Me.mnuHelpDiv5.Size = New System.Drawing.Size(199, 6)
'
'mnuHelpFeedback
'
Me.mnuHelpFeedback.Name = "mnuHelpFeedback"
Me.mnuHelpFeedback.Size = New System.Drawing.Size(202, 22)
Me.mnuHelpFeedback.Text = "Give Us Feedback"
'
'mnuHelpDiv6
'
Me.mnuHelpDiv6.Name = "mnuHelpDiv6"
Me.mnuHelpDiv6.Size = New System.Drawing.Size(199, 6)
'
'mnuHelpPoweredBy
'
Me.mnuHelpPoweredBy.Name = "mnuHelpPoweredBy"
Me.mnuHelpPoweredBy.Size = New System.Drawing.Size(202, 22)
Me.mnuHelpPoweredBy.Text = "&Powered by Evdavia"
'
'mnuHelpDiv7
'
Me.mnuHelpDiv7.Name = "mnuHelpDiv7"
Me.mnuHelpDiv7.Size = New System.Drawing.Size(199, 6)
'
'mnuHelpDataDictionary
'
Me.mnuHelpDataDictionary.Name = "mnuHelpDataDictionary"
Me.mnuHelpDataDictionary.Size = New System.Drawing.Size(202, 22)
Me.mnuHelpDataDictionary.Text = "Data Dictionary"
'
'mnuMainEdit
'
Me.mnuMainEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuMainEditX_0, Me._mnuMainEditX_1, Me._mnuMainEditX_2, Me._mnuMainEditX_3, Me._mnuMainEditX_4, Me._mnuMainEditX_5, Me._mnuMainEditX_6, Me._mnuMainEditX_7, Me._mnuMainEditX_8, Me._mnuMainEditX_9, Me._mnuMainEditX_10})
Me.mnuMainEdit.Name = "mnuMainEdit"
Me.mnuMainEdit.Size = New System.Drawing.Size(54, 20)
Me.mnuMainEdit.Text = "&Action"
'
'_mnuMainEditX_0
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_0, CType(0, Short))
Me._mnuMainEditX_0.Name = "_mnuMainEditX_0"
Me._mnuMainEditX_0.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_0.Text = "X"
'
'_mnuMainEditX_1
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_1, CType(1, Short))
Me._mnuMainEditX_1.Name = "_mnuMainEditX_1"
Me._mnuMainEditX_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
Me._mnuMainEditX_1.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_1.Text = "X - mnuMoveNext"
'
'_mnuMainEditX_2
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_2, CType(2, Short))
Me._mnuMainEditX_2.Name = "_mnuMainEditX_2"
Me._mnuMainEditX_2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
Me._mnuMainEditX_2.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_2.Text = "X - mnuMovePrevious"
'
'_mnuMainEditX_3
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_3, CType(3, Short))
Me._mnuMainEditX_3.Name = "_mnuMainEditX_3"
Me._mnuMainEditX_3.ShortcutKeys = System.Windows.Forms.Keys.F12
Me._mnuMainEditX_3.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_3.Text = "X - mnuAddChildren"
'
'_mnuMainEditX_4
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_4, CType(4, Short))
Me._mnuMainEditX_4.Name = "_mnuMainEditX_4"
Me._mnuMainEditX_4.ShortcutKeys = System.Windows.Forms.Keys.Delete
Me._mnuMainEditX_4.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_4.Text = "X - mnuDelete"
'
'_mnuMainEditX_5
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_5, CType(5, Short))
Me._mnuMainEditX_5.Name = "_mnuMainEditX_5"
Me._mnuMainEditX_5.ShortcutKeys = System.Windows.Forms.Keys.F5
Me._mnuMainEditX_5.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_5.Text = "X - mnuRefresh"
'
'_mnuMainEditX_6
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_6, CType(6, Short))
Me._mnuMainEditX_6.Name = "_mnuMainEditX_6"
Me._mnuMainEditX_6.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
Me._mnuMainEditX_6.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_6.Text = "X - mnuProperties"
'
'_mnuMainEditX_7
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_7, CType(7, Short))
Me._mnuMainEditX_7.Name = "_mnuMainEditX_7"
Me._mnuMainEditX_7.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
Me._mnuMainEditX_7.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_7.Text = "X - mnuCopy"
'
'_mnuMainEditX_8
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_8, CType(8, Short))
Me._mnuMainEditX_8.Name = "_mnuMainEditX_8"
Me._mnuMainEditX_8.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
Me._mnuMainEditX_8.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_8.Text = "X - mnuPaste"
'
'_mnuMainEditX_9
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_9, CType(9, Short))
Me._mnuMainEditX_9.Name = "_mnuMainEditX_9"
Me._mnuMainEditX_9.ShortcutKeys = System.Windows.Forms.Keys.F2
Me._mnuMainEditX_9.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_9.Text = "X - mnuRename"
'
'_mnuMainEditX_10
'
Me.mnuMainEditX.SetIndex(Me._mnuMainEditX_10, CType(10, Short))
Me._mnuMainEditX_10.Name = "_mnuMainEditX_10"
Me._mnuMainEditX_10.Size = New System.Drawing.Size(233, 22)
Me._mnuMainEditX_10.Text = "X - mnuMove"
'
'mnuMainReport
'
Me.mnuMainReport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuMainReportX_0, Me._mnuMainReportX_1})
Me.mnuMainReport.Name = "mnuMainReport"
Me.mnuMainReport.Size = New System.Drawing.Size(54, 20)
Me.mnuMainReport.Text = "&Report"
'
'_mnuMainReportX_0
'
Me.mnuMainReportX.SetIndex(Me._mnuMainReportX_0, CType(0, Short))
Me._mnuMainReportX_0.Name = "_mnuMainReportX_0"
Me._mnuMainReportX_0.Size = New System.Drawing.Size(179, 22)
Me._mnuMainReportX_0.Text = "X"
'
'_mnuMainReportX_1
'
Me.mnuMainReportX.SetIndex(Me._mnuMainReportX_1, CType(1, Short))
Me._mnuMainReportX_1.Name = "_mnuMainReportX_1"
Me._mnuMainReportX_1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
Me._mnuMainReportX_1.Size = New System.Drawing.Size(179, 22)
Me._mnuMainReportX_1.Text = "X - mnuRun"
'
'mnuMainInstance
'
Me.mnuMainInstance.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuMainInstanceX_0})
Me.mnuMainInstance.Name = "mnuMainInstance"
Me.mnuMainInstance.Size = New System.Drawing.Size(63, 20)
Me.mnuMainInstance.Text = "&Instance"
'
'_mnuMainInstanceX_0
'
Me.mnuMainInstanceX.SetIndex(Me._mnuMainInstanceX_0, CType(0, Short))
Me._mnuMainInstanceX_0.Name = "_mnuMainInstanceX_0"
Me._mnuMainInstanceX_0.Size = New System.Drawing.Size(81, 22)
Me._mnuMainInstanceX_0.Text = "X"
'
'mnuCustom
'
Me.mnuCustom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuCustomX_0})
Me.mnuCustom.Name = "mnuCustom"
Me.mnuCustom.Size = New System.Drawing.Size(46, 20)
Me.mnuCustom.Text = "&Tools"
'
'_mnuCustomX_0
'
Me.mnuCustomX.SetIndex(Me._mnuCustomX_0, CType(0, Short))
Me._mnuCustomX_0.Name = "_mnuCustomX_0"
Me._mnuCustomX_0.Size = New System.Drawing.Size(81, 22)
Me._mnuCustomX_0.Text = "X"
'
'mnuWindow
'
Me.mnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWTileH, Me.mnuWTileV, Me.mnuWCascade})
Me.mnuWindow.Name = "mnuWindow"
Me.mnuWindow.Size = New System.Drawing.Size(63, 20)
Me.mnuWindow.Text = "&Window"
'
'mnuWTileH
'
Me.mnuWTileH.Name = "mnuWTileH"
Me.mnuWTileH.Size = New System.Drawing.Size(159, 22)
Me.mnuWTileH.Text = "Tile &Horizontally"
'
'mnuWTileV
'
Me.mnuWTileV.Name = "mnuWTileV"
Me.mnuWTileV.Size = New System.Drawing.Size(159, 22)
Me.mnuWTileV.Text = "Tile &Vertically"
'
'mnuWCascade
'
Me.mnuWCascade.Name = "mnuWCascade"
Me.mnuWCascade.Size = New System.Drawing.Size(159, 22)
Me.mnuWCascade.Text = "&Cascade"
'
'mnuMainHelp
'
Me.mnuMainHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._mnuMainHelpX_0, Me._mnuMainHelpX_1})
Me.mnuMainHelp.Name = "mnuMainHelp"
Me.mnuMainHelp.Size = New System.Drawing.Size(44, 20)
Me.mnuMainHelp.Text = "&Help"
'
'_mnuMainHelpX_0
'
Me.mnuMainHelpX.SetIndex(Me._mnuMainHelpX_0, CType(0, Short))
Me._mnuMainHelpX_0.Name = "_mnuMainHelpX_0"
Me._mnuMainHelpX_0.Size = New System.Drawing.Size(161, 22)
Me._mnuMainHelpX_0.Text = "X"
'
'_mnuMainHelpX_1
'
Me.mnuMainHelpX.SetIndex(Me._mnuMainHelpX_1, CType(1, Short))
Me._mnuMainHelpX_1.Name = "_mnuMainHelpX_1"
Me._mnuMainHelpX_1.ShortcutKeys = System.Windows.Forms.Keys.F1
Me._mnuMainHelpX_1.Size = New System.Drawing.Size(161, 22)
Me._mnuMainHelpX_1.Text = "X - mnuHelp"
'
'frameLock
'
Me.frameLock.BackColor = System.Drawing.SystemColors.Control
Me.frameLock.Controls.Add(Me.rtfLockedInstructions)
Me.frameLock.Controls.Add(Me.rtfReportInfo)
Me.frameLock.Controls.Add(Me.imgState)
Me.frameLock.Controls.Add(Me.lblState)
Me.frameLock.Controls.Add(Me.lblMore)
Me.frameLock.Controls.Add(Me.Line1)
Me.frameLock.Cursor = System.Windows.Forms.Cursors.Arrow
Me.frameLock.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.frameLock.ForeColor = System.Drawing.SystemColors.ControlText
Me.frameLock.Location = New System.Drawing.Point(201, 79)
Me.frameLock.Name = "frameLock"
Me.frameLock.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.frameLock.Size = New System.Drawing.Size(369, 169)
Me.frameLock.TabIndex = 137
Me.frameLock.Visible = False
'
'rtfLockedInstructions
'
Me.rtfLockedInstructions.BackColor = System.Drawing.SystemColors.Control
Me.rtfLockedInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None
Me.rtfLockedInstructions.Cursor = System.Windows.Forms.Cursors.Arrow
Me.rtfLockedInstructions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.rtfLockedInstructions.Location = New System.Drawing.Point(121, 7)
Me.rtfLockedInstructions.Name = "rtfLockedInstructions"
Me.rtfLockedInstructions.ReadOnly = True
Me.rtfLockedInstructions.Size = New System.Drawing.Size(57, 49)
Me.rtfLockedInstructions.TabIndex = 139
Me.rtfLockedInstructions.TabStop = False
Me.rtfLockedInstructions.Text = "rtfLockedInstructions"
'
'rtfReportInfo
'
Me.rtfReportInfo.BackColor = System.Drawing.SystemColors.Control
Me.rtfReportInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
Me.rtfReportInfo.Cursor = System.Windows.Forms.Cursors.Arrow
Me.rtfReportInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.rtfReportInfo.Location = New System.Drawing.Point(202, 8)
Me.rtfReportInfo.Name = "rtfReportInfo"
Me.rtfReportInfo.ReadOnly = True
Me.rtfReportInfo.Size = New System.Drawing.Size(41, 57)
Me.rtfReportInfo.TabIndex = 140
Me.rtfReportInfo.TabStop = False
Me.rtfReportInfo.Text = "rtfReportInfo"
'
'imgState
'
Me.imgState.BackColor = System.Drawing.SystemColors.Control
Me.imgState.Cursor = System.Windows.Forms.Cursors.Arrow
Me.imgState.Location = New System.Drawing.Point(0, 0)
Me.imgState.Name = "imgState"
Me.imgState.Size = New System.Drawing.Size(96, 97)
Me.imgState.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
Me.imgState.TabIndex = 141
Me.imgState.TabStop = False
Me.imgState.Visible = False
'
'lblState
'
Me.lblState.AutoSize = True
Me.lblState.BackColor = System.Drawing.SystemColors.Control
Me.lblState.Cursor = System.Windows.Forms.Cursors.Arrow
Me.lblState.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblState.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblState.Location = New System.Drawing.Point(0, 104)
Me.lblState.Name = "lblState"
Me.lblState.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblState.Size = New System.Drawing.Size(68, 21)
Me.lblState.TabIndex = 141
Me.lblState.Text = "Label1"
'
'lblMore
'
Me.lblMore.BackColor = System.Drawing.SystemColors.Control
Me.lblMore.Cursor = System.Windows.Forms.Cursors.Arrow
Me.lblMore.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblMore.ForeColor = System.Drawing.SystemColors.Highlight
Me.lblMore.Location = New System.Drawing.Point(0, 1)
Me.lblMore.Name = "lblMore"
Me.lblMore.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblMore.Size = New System.Drawing.Size(57, 17)
Me.lblMore.TabIndex = 138
Me.lblMore.Text = "lblMore"
Me.lblMore.Visible = False
'
'_fraDisplay_16
'
Me._fraDisplay_16.BackColor = System.Drawing.Color.White
Me._fraDisplay_16.Controls.Add(Me._cmdRemove_16)
Me._fraDisplay_16.Controls.Add(Me._cmdAdd_16)
Me._fraDisplay_16.Controls.Add(Me._cmdUp_16)
Me._fraDisplay_16.Controls.Add(Me._cmdDown_16)
Me._fraDisplay_16.Controls.Add(Me._lstDisplay_16)
Me._fraDisplay_16.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_16.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_16, CType(16, Short))
Me._fraDisplay_16.Location = New System.Drawing.Point(592, 416)
Me._fraDisplay_16.Name = "_fraDisplay_16"
Me._fraDisplay_16.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_16.Size = New System.Drawing.Size(289, 57)
Me._fraDisplay_16.TabIndex = 130
Me._fraDisplay_16.Text = "Frame1"
'
'_lstDisplay_16
'
Me._lstDisplay_16.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_16.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_16.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_16.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_16, CType(16, Short))
Me._lstDisplay_16.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_16.Name = "_lstDisplay_16"
Me._lstDisplay_16.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_16.TabIndex = 135
Me._lstDisplay_16.UseCompatibleStateImageBehavior = False
Me._lstDisplay_16.View = System.Windows.Forms.View.Details
'
'_fraDisplay_15
'
Me._fraDisplay_15.BackColor = System.Drawing.Color.White
Me._fraDisplay_15.Controls.Add(Me._cmdRemove_15)
Me._fraDisplay_15.Controls.Add(Me._cmdAdd_15)
Me._fraDisplay_15.Controls.Add(Me._cmdUp_15)
Me._fraDisplay_15.Controls.Add(Me._cmdDown_15)
Me._fraDisplay_15.Controls.Add(Me._lstDisplay_15)
Me._fraDisplay_15.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_15.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_15, CType(15, Short))
Me._fraDisplay_15.Location = New System.Drawing.Point(608, 392)
Me._fraDisplay_15.Name = "_fraDisplay_15"
Me._fraDisplay_15.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_15.Size = New System.Drawing.Size(289, 57)
Me._fraDisplay_15.TabIndex = 124
Me._fraDisplay_15.Text = "Frame1"
'
'_lstDisplay_15
'
Me._lstDisplay_15.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_15.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_15.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_15.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_15, CType(15, Short))
Me._lstDisplay_15.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_15.Name = "_lstDisplay_15"
Me._lstDisplay_15.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_15.TabIndex = 129
Me._lstDisplay_15.UseCompatibleStateImageBehavior = False
Me._lstDisplay_15.View = System.Windows.Forms.View.Details
'
'_fraDisplay_14
'
Me._fraDisplay_14.BackColor = System.Drawing.Color.White
Me._fraDisplay_14.Controls.Add(Me._cmdDown_14)
Me._fraDisplay_14.Controls.Add(Me._cmdUp_14)
Me._fraDisplay_14.Controls.Add(Me._cmdAdd_14)
Me._fraDisplay_14.Controls.Add(Me._cmdRemove_14)
Me._fraDisplay_14.Controls.Add(Me._lstDisplay_14)
Me._fraDisplay_14.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_14.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_14, CType(14, Short))
Me._fraDisplay_14.Location = New System.Drawing.Point(616, 368)
Me._fraDisplay_14.Name = "_fraDisplay_14"
Me._fraDisplay_14.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_14.Size = New System.Drawing.Size(289, 57)
Me._fraDisplay_14.TabIndex = 118
Me._fraDisplay_14.Text = "Frame1"
'
'_lstDisplay_14
'
Me._lstDisplay_14.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_14.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_14.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_14, CType(14, Short))
Me._lstDisplay_14.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_14.Name = "_lstDisplay_14"
Me._lstDisplay_14.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_14.TabIndex = 123
Me._lstDisplay_14.UseCompatibleStateImageBehavior = False
Me._lstDisplay_14.View = System.Windows.Forms.View.Details
'
'_fraDisplay_13
'
Me._fraDisplay_13.BackColor = System.Drawing.Color.White
Me._fraDisplay_13.Controls.Add(Me._cmdRemove_13)
Me._fraDisplay_13.Controls.Add(Me._cmdAdd_13)
Me._fraDisplay_13.Controls.Add(Me._cmdUp_13)
Me._fraDisplay_13.Controls.Add(Me._cmdDown_13)
Me._fraDisplay_13.Controls.Add(Me._lstDisplay_13)
Me._fraDisplay_13.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_13.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_13, CType(13, Short))
Me._fraDisplay_13.Location = New System.Drawing.Point(632, 336)
Me._fraDisplay_13.Name = "_fraDisplay_13"
Me._fraDisplay_13.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_13.Size = New System.Drawing.Size(289, 57)
Me._fraDisplay_13.TabIndex = 112
Me._fraDisplay_13.Text = "Frame1"
'
'_lstDisplay_13
'
Me._lstDisplay_13.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_13.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_13.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_13, CType(13, Short))
Me._lstDisplay_13.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_13.Name = "_lstDisplay_13"
Me._lstDisplay_13.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_13.TabIndex = 117
Me._lstDisplay_13.UseCompatibleStateImageBehavior = False
Me._lstDisplay_13.View = System.Windows.Forms.View.Details
'
'_fraDisplay_12
'
Me._fraDisplay_12.BackColor = System.Drawing.Color.White
Me._fraDisplay_12.Controls.Add(Me._cmdRemove_12)
Me._fraDisplay_12.Controls.Add(Me._cmdAdd_12)
Me._fraDisplay_12.Controls.Add(Me._cmdUp_12)
Me._fraDisplay_12.Controls.Add(Me._cmdDown_12)
Me._fraDisplay_12.Controls.Add(Me._lstDisplay_12)
Me._fraDisplay_12.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_12.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_12, CType(12, Short))
Me._fraDisplay_12.Location = New System.Drawing.Point(640, 312)
Me._fraDisplay_12.Name = "_fraDisplay_12"
Me._fraDisplay_12.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_12.Size = New System.Drawing.Size(289, 65)
Me._fraDisplay_12.TabIndex = 106
Me._fraDisplay_12.Text = "Frame1"
'
'_lstDisplay_12
'
Me._lstDisplay_12.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_12.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_12.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_12, CType(12, Short))
Me._lstDisplay_12.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_12.Name = "_lstDisplay_12"
Me._lstDisplay_12.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_12.TabIndex = 111
Me._lstDisplay_12.UseCompatibleStateImageBehavior = False
Me._lstDisplay_12.View = System.Windows.Forms.View.Details
'
'_fraDisplay_11
'
Me._fraDisplay_11.BackColor = System.Drawing.Color.White
Me._fraDisplay_11.Controls.Add(Me._cmdRemove_11)
Me._fraDisplay_11.Controls.Add(Me._cmdAdd_11)
Me._fraDisplay_11.Controls.Add(Me._cmdUp_11)
Me._fraDisplay_11.Controls.Add(Me._cmdDown_11)
Me._fraDisplay_11.Controls.Add(Me._lstDisplay_11)
Me._fraDisplay_11.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_11.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_11, CType(11, Short))
Me._fraDisplay_11.Location = New System.Drawing.Point(648, 288)
Me._fraDisplay_11.Name = "_fraDisplay_11"
Me._fraDisplay_11.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_11.Size = New System.Drawing.Size(289, 57)
Me._fraDisplay_11.TabIndex = 100
Me._fraDisplay_11.Text = "Frame1"
'
'_lstDisplay_11
'
Me._lstDisplay_11.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_11.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_11.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_11, CType(11, Short))
Me._lstDisplay_11.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_11.Name = "_lstDisplay_11"
Me._lstDisplay_11.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_11.TabIndex = 105
Me._lstDisplay_11.UseCompatibleStateImageBehavior = False
Me._lstDisplay_11.View = System.Windows.Forms.View.Details
'
'_fraDisplay_1
'
Me._fraDisplay_1.BackColor = System.Drawing.Color.White
Me._fraDisplay_1.Controls.Add(Me.cmdToggleSort)
Me._fraDisplay_1.Controls.Add(Me._cmdAdd_1)
Me._fraDisplay_1.Controls.Add(Me._cmdRemove_1)
Me._fraDisplay_1.Controls.Add(Me._cmdUp_1)
Me._fraDisplay_1.Controls.Add(Me._cmdDown_1)
Me._fraDisplay_1.Controls.Add(Me._lstDisplay_1)
Me._fraDisplay_1.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_1.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_1, CType(1, Short))
Me._fraDisplay_1.Location = New System.Drawing.Point(632, 312)
Me._fraDisplay_1.Name = "_fraDisplay_1"
Me._fraDisplay_1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_1.Size = New System.Drawing.Size(217, 161)
Me._fraDisplay_1.TabIndex = 13
Me._fraDisplay_1.Text = "fraDisplay"
'
'_lstDisplay_1
'
Me._lstDisplay_1.AllowColumnReorder = True
Me._lstDisplay_1.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_1.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_1.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_1, CType(1, Short))
Me._lstDisplay_1.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_1.Name = "_lstDisplay_1"
Me._lstDisplay_1.Size = New System.Drawing.Size(121, 137)
Me._lstDisplay_1.TabIndex = 18
Me._lstDisplay_1.UseCompatibleStateImageBehavior = False
Me._lstDisplay_1.View = System.Windows.Forms.View.Details
'
'_fraDisplay_10
'
Me._fraDisplay_10.BackColor = System.Drawing.Color.White
Me._fraDisplay_10.Controls.Add(Me._cmdDown_10)
Me._fraDisplay_10.Controls.Add(Me._cmdUp_10)
Me._fraDisplay_10.Controls.Add(Me._cmdAdd_10)
Me._fraDisplay_10.Controls.Add(Me._cmdRemove_10)
Me._fraDisplay_10.Controls.Add(Me._lstDisplay_10)
Me._fraDisplay_10.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_10.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_10, CType(10, Short))
Me._fraDisplay_10.Location = New System.Drawing.Point(648, 256)
Me._fraDisplay_10.Name = "_fraDisplay_10"
Me._fraDisplay_10.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_10.Size = New System.Drawing.Size(289, 193)
Me._fraDisplay_10.TabIndex = 92
Me._fraDisplay_10.Text = "Frame1"
'
'_lstDisplay_10
'
Me._lstDisplay_10.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_10.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_10.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_10, CType(10, Short))
Me._lstDisplay_10.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_10.Name = "_lstDisplay_10"
Me._lstDisplay_10.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_10.TabIndex = 97
Me._lstDisplay_10.UseCompatibleStateImageBehavior = False
Me._lstDisplay_10.View = System.Windows.Forms.View.Details
'
'_fraDisplay_9
'
Me._fraDisplay_9.BackColor = System.Drawing.Color.White
Me._fraDisplay_9.Controls.Add(Me._cmdDown_9)
Me._fraDisplay_9.Controls.Add(Me._cmdUp_9)
Me._fraDisplay_9.Controls.Add(Me._cmdAdd_9)
Me._fraDisplay_9.Controls.Add(Me._cmdRemove_9)
Me._fraDisplay_9.Controls.Add(Me._lstDisplay_9)
Me._fraDisplay_9.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_9.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_9, CType(9, Short))
Me._fraDisplay_9.Location = New System.Drawing.Point(648, 224)
Me._fraDisplay_9.Name = "_fraDisplay_9"
Me._fraDisplay_9.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_9.Size = New System.Drawing.Size(289, 193)
Me._fraDisplay_9.TabIndex = 86
Me._fraDisplay_9.Text = "Frame1"
'
'_lstDisplay_9
'
Me._lstDisplay_9.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_9.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_9.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_9, CType(9, Short))
Me._lstDisplay_9.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_9.Name = "_lstDisplay_9"
Me._lstDisplay_9.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_9.TabIndex = 91
Me._lstDisplay_9.UseCompatibleStateImageBehavior = False
Me._lstDisplay_9.View = System.Windows.Forms.View.Details
'
'_fraDisplay_8
'
Me._fraDisplay_8.BackColor = System.Drawing.Color.White
Me._fraDisplay_8.Controls.Add(Me._cmdDown_8)
Me._fraDisplay_8.Controls.Add(Me._cmdUp_8)
Me._fraDisplay_8.Controls.Add(Me._cmdAdd_8)
Me._fraDisplay_8.Controls.Add(Me._cmdRemove_8)
Me._fraDisplay_8.Controls.Add(Me._lstDisplay_8)
Me._fraDisplay_8.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_8.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_8, CType(8, Short))
Me._fraDisplay_8.Location = New System.Drawing.Point(640, 200)
Me._fraDisplay_8.Name = "_fraDisplay_8"
Me._fraDisplay_8.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_8.Size = New System.Drawing.Size(289, 193)
Me._fraDisplay_8.TabIndex = 80
Me._fraDisplay_8.Text = "Frame1"
'
'_lstDisplay_8
'
Me._lstDisplay_8.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_8.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_8.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_8, CType(8, Short))
Me._lstDisplay_8.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_8.Name = "_lstDisplay_8"
Me._lstDisplay_8.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_8.TabIndex = 85
Me._lstDisplay_8.UseCompatibleStateImageBehavior = False
Me._lstDisplay_8.View = System.Windows.Forms.View.Details
'
'_fraDisplay_7
'
Me._fraDisplay_7.BackColor = System.Drawing.Color.White
Me._fraDisplay_7.Controls.Add(Me._cmdDown_7)
Me._fraDisplay_7.Controls.Add(Me._cmdUp_7)
Me._fraDisplay_7.Controls.Add(Me._cmdAdd_7)
Me._fraDisplay_7.Controls.Add(Me._cmdRemove_7)
Me._fraDisplay_7.Controls.Add(Me._lstDisplay_7)
Me._fraDisplay_7.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_7.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_7, CType(7, Short))
Me._fraDisplay_7.Location = New System.Drawing.Point(632, 176)
Me._fraDisplay_7.Name = "_fraDisplay_7"
Me._fraDisplay_7.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_7.Size = New System.Drawing.Size(289, 193)
Me._fraDisplay_7.TabIndex = 74
Me._fraDisplay_7.Text = "Frame1"
'
'_lstDisplay_7
'
Me._lstDisplay_7.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_7.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_7.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_7, CType(7, Short))
Me._lstDisplay_7.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_7.Name = "_lstDisplay_7"
Me._lstDisplay_7.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_7.TabIndex = 79
Me._lstDisplay_7.UseCompatibleStateImageBehavior = False
Me._lstDisplay_7.View = System.Windows.Forms.View.Details
'
'_fraDisplay_6
'
Me._fraDisplay_6.BackColor = System.Drawing.Color.White
Me._fraDisplay_6.Controls.Add(Me._cmdDown_6)
Me._fraDisplay_6.Controls.Add(Me._cmdUp_6)
Me._fraDisplay_6.Controls.Add(Me._cmdAdd_6)
Me._fraDisplay_6.Controls.Add(Me._cmdRemove_6)
Me._fraDisplay_6.Controls.Add(Me._lstDisplay_6)
Me._fraDisplay_6.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_6.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_6, CType(6, Short))
Me._fraDisplay_6.Location = New System.Drawing.Point(632, 152)
Me._fraDisplay_6.Name = "_fraDisplay_6"
Me._fraDisplay_6.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_6.Size = New System.Drawing.Size(289, 193)
Me._fraDisplay_6.TabIndex = 68
Me._fraDisplay_6.Text = "Frame1"
'
'_lstDisplay_6
'
Me._lstDisplay_6.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_6.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_6.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_6, CType(6, Short))
Me._lstDisplay_6.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_6.Name = "_lstDisplay_6"
Me._lstDisplay_6.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_6.TabIndex = 73
Me._lstDisplay_6.UseCompatibleStateImageBehavior = False
Me._lstDisplay_6.View = System.Windows.Forms.View.Details
'
'timAutoRefresh
'
Me.timAutoRefresh.Interval = 5000
'
'_fraDisplay_5
'
Me._fraDisplay_5.BackColor = System.Drawing.Color.White
Me._fraDisplay_5.Controls.Add(Me._cmdRemove_5)
Me._fraDisplay_5.Controls.Add(Me._cmdAdd_5)
Me._fraDisplay_5.Controls.Add(Me._cmdUp_5)
Me._fraDisplay_5.Controls.Add(Me._cmdDown_5)
Me._fraDisplay_5.Controls.Add(Me._lstDisplay_5)
Me._fraDisplay_5.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_5.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_5, CType(5, Short))
Me._fraDisplay_5.Location = New System.Drawing.Point(624, 128)
Me._fraDisplay_5.Name = "_fraDisplay_5"
Me._fraDisplay_5.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_5.Size = New System.Drawing.Size(289, 193)
Me._fraDisplay_5.TabIndex = 61
Me._fraDisplay_5.Text = "Frame1"
'
'_lstDisplay_5
'
Me._lstDisplay_5.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_5.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_5.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_5, CType(5, Short))
Me._lstDisplay_5.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_5.Name = "_lstDisplay_5"
Me._lstDisplay_5.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_5.TabIndex = 66
Me._lstDisplay_5.UseCompatibleStateImageBehavior = False
Me._lstDisplay_5.View = System.Windows.Forms.View.Details
'
'picAdmin
'
Me.picAdmin.BackColor = System.Drawing.SystemColors.Control
Me.picAdmin.Controls.Add(Me.lblServer)
Me.picAdmin.Cursor = System.Windows.Forms.Cursors.Arrow
Me.picAdmin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.picAdmin.ForeColor = System.Drawing.SystemColors.ControlText
Me.picAdmin.Location = New System.Drawing.Point(224, 168)
Me.picAdmin.Name = "picAdmin"
Me.picAdmin.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.picAdmin.Size = New System.Drawing.Size(104, 16)
Me.picAdmin.TabIndex = 58
Me.picAdmin.TabStop = True
'
'lblServer
'
Me.lblServer.BackColor = System.Drawing.SystemColors.Control
Me.lblServer.Cursor = System.Windows.Forms.Cursors.Arrow
Me.lblServer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblServer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
Me.lblServer.Location = New System.Drawing.Point(0, 0)
Me.lblServer.Name = "lblServer"
Me.lblServer.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblServer.Size = New System.Drawing.Size(100, 13)
Me.lblServer.TabIndex = 59
Me.lblServer.Text = "Open Server Folder"
'
'_fraDisplay_4
'
Me._fraDisplay_4.BackColor = System.Drawing.Color.White
Me._fraDisplay_4.Controls.Add(Me._cmdDown_4)
Me._fraDisplay_4.Controls.Add(Me._cmdUp_4)
Me._fraDisplay_4.Controls.Add(Me._cmdAdd_4)
Me._fraDisplay_4.Controls.Add(Me._cmdRemove_4)
Me._fraDisplay_4.Controls.Add(Me._lstDisplay_4)
Me._fraDisplay_4.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_4.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_4, CType(4, Short))
Me._fraDisplay_4.Location = New System.Drawing.Point(608, 96)
Me._fraDisplay_4.Name = "_fraDisplay_4"
Me._fraDisplay_4.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_4.Size = New System.Drawing.Size(289, 193)
Me._fraDisplay_4.TabIndex = 51
Me._fraDisplay_4.Text = "Frame1"
'
'_lstDisplay_4
'
Me._lstDisplay_4.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_4.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_4.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_4, CType(4, Short))
Me._lstDisplay_4.Location = New System.Drawing.Point(8, 8)
Me._lstDisplay_4.Name = "_lstDisplay_4"
Me._lstDisplay_4.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_4.TabIndex = 56
Me._lstDisplay_4.UseCompatibleStateImageBehavior = False
Me._lstDisplay_4.View = System.Windows.Forms.View.Details
'
'picExplore
'
Me.picExplore.BackColor = System.Drawing.SystemColors.Control
Me.picExplore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.picExplore.Controls.Add(Me._cmdCustCmd_0)
Me.picExplore.Controls.Add(Me.lstExplore)
Me.picExplore.Cursor = System.Windows.Forms.Cursors.Arrow
Me.picExplore.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.picExplore.ForeColor = System.Drawing.SystemColors.WindowText
Me.picExplore.Location = New System.Drawing.Point(0, 49)
Me.picExplore.Name = "picExplore"
Me.picExplore.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.picExplore.Size = New System.Drawing.Size(191, 509)
Me.picExplore.TabIndex = 43
Me.picExplore.TabStop = True
'
'lstExplore
'
Me.lstExplore.BackColor = System.Drawing.SystemColors.Window
Me.lstExplore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
Me.lstExplore.Cursor = System.Windows.Forms.Cursors.Arrow
Me.lstExplore.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lstExplore.ForeColor = System.Drawing.SystemColors.WindowText
Me.lstExplore.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
Me.lstExplore.HideSelection = False
Me.lstExplore.Location = New System.Drawing.Point(0, 0)
Me.lstExplore.MultiSelect = False
Me.lstExplore.Name = "lstExplore"
Me.lstExplore.Size = New System.Drawing.Size(241, 329)
Me.lstExplore.TabIndex = 45
Me.lstExplore.UseCompatibleStateImageBehavior = False
Me.lstExplore.View = System.Windows.Forms.View.Details
'
'cmdOK
'
Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Arrow
Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdOK.Location = New System.Drawing.Point(360, 568)
Me.cmdOK.Name = "cmdOK"
Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdOK.Size = New System.Drawing.Size(73, 22)
Me.cmdOK.TabIndex = 31
Me.cmdOK.Text = "OK"
Me.cmdOK.UseVisualStyleBackColor = False
Me.cmdOK.Visible = False
'
'cmdCancel
'
Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Arrow
Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdCancel.Location = New System.Drawing.Point(440, 568)
Me.cmdCancel.Name = "cmdCancel"
Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
Me.cmdCancel.TabIndex = 30
Me.cmdCancel.Text = "Cancel"
Me.cmdCancel.UseVisualStyleBackColor = False
Me.cmdCancel.Visible = False
'
'stsMain
'
Me.stsMain.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.stsMain.ImageScalingSize = New System.Drawing.Size(20, 20)
Me.stsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._stsMain_Progress, Me._stsMain_Status, Me._stsMain_Count})
Me.stsMain.Location = New System.Drawing.Point(0, 558)
Me.stsMain.Name = "stsMain"
Me.stsMain.Size = New System.Drawing.Size(760, 24)
Me.stsMain.TabIndex = 29
'
'_stsMain_Progress
'
Me._stsMain_Progress.AutoSize = False
Me._stsMain_Progress.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
Me._stsMain_Progress.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
Me._stsMain_Progress.Margin = New System.Windows.Forms.Padding(0)
Me._stsMain_Progress.Name = "_stsMain_Progress"
Me._stsMain_Progress.Size = New System.Drawing.Size(135, 24)
Me._stsMain_Progress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
Me._stsMain_Progress.Visible = False
'
'_stsMain_Status
'
Me._stsMain_Status.AutoSize = False
Me._stsMain_Status.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
Me._stsMain_Status.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
Me._stsMain_Status.Margin = New System.Windows.Forms.Padding(0)
Me._stsMain_Status.Name = "_stsMain_Status"
Me._stsMain_Status.Size = New System.Drawing.Size(660, 24)
Me._stsMain_Status.Spring = True
Me._stsMain_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'_stsMain_Count
'
Me._stsMain_Count.AutoSize = False
Me._stsMain_Count.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
Me._stsMain_Count.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
Me._stsMain_Count.Margin = New System.Windows.Forms.Padding(0)
Me._stsMain_Count.Name = "_stsMain_Count"
Me._stsMain_Count.Size = New System.Drawing.Size(85, 24)
Me._stsMain_Count.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'_fraDisplay_3
'
Me._fraDisplay_3.BackColor = System.Drawing.Color.White
Me._fraDisplay_3.Controls.Add(Me._cmdRemove_3)
Me._fraDisplay_3.Controls.Add(Me._cmdAdd_3)
Me._fraDisplay_3.Controls.Add(Me._cmdUp_3)
Me._fraDisplay_3.Controls.Add(Me._cmdDown_3)
Me._fraDisplay_3.Controls.Add(Me._lstDisplay_3)
Me._fraDisplay_3.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_3.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_3, CType(3, Short))
Me._fraDisplay_3.Location = New System.Drawing.Point(592, 56)
Me._fraDisplay_3.Name = "_fraDisplay_3"
Me._fraDisplay_3.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_3.Size = New System.Drawing.Size(289, 193)
Me._fraDisplay_3.TabIndex = 22
Me._fraDisplay_3.Text = "Frame1"
'
'_lstDisplay_3
'
Me._lstDisplay_3.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_3.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_3.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_3, CType(3, Short))
Me._lstDisplay_3.Location = New System.Drawing.Point(0, 8)
Me._lstDisplay_3.Name = "_lstDisplay_3"
Me._lstDisplay_3.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_3.TabIndex = 27
Me._lstDisplay_3.UseCompatibleStateImageBehavior = False
Me._lstDisplay_3.View = System.Windows.Forms.View.Details
'
'_fraDisplay_2
'
Me._fraDisplay_2.BackColor = System.Drawing.Color.White
Me._fraDisplay_2.Controls.Add(Me._cmdDown_2)
Me._fraDisplay_2.Controls.Add(Me._cmdUp_2)
Me._fraDisplay_2.Controls.Add(Me._cmdAdd_2)
Me._fraDisplay_2.Controls.Add(Me._cmdRemove_2)
Me._fraDisplay_2.Controls.Add(Me._lstDisplay_2)
Me._fraDisplay_2.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_2.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_2, CType(2, Short))
Me._fraDisplay_2.Location = New System.Drawing.Point(561, 392)
Me._fraDisplay_2.Name = "_fraDisplay_2"
Me._fraDisplay_2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_2.Size = New System.Drawing.Size(289, 145)
Me._fraDisplay_2.TabIndex = 9
Me._fraDisplay_2.Text = "Frame1"
'
'_lstDisplay_2
'
Me._lstDisplay_2.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_2.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_2.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_2, CType(2, Short))
Me._lstDisplay_2.Location = New System.Drawing.Point(16, 8)
Me._lstDisplay_2.Name = "_lstDisplay_2"
Me._lstDisplay_2.Size = New System.Drawing.Size(185, 97)
Me._lstDisplay_2.TabIndex = 12
Me._lstDisplay_2.UseCompatibleStateImageBehavior = False
Me._lstDisplay_2.View = System.Windows.Forms.View.Details
'
'_fraDisplay_0
'
Me._fraDisplay_0.BackColor = System.Drawing.Color.White
Me._fraDisplay_0.Controls.Add(Me._cmdDown_0)
Me._fraDisplay_0.Controls.Add(Me._cmdUp_0)
Me._fraDisplay_0.Controls.Add(Me._cmdRemove_0)
Me._fraDisplay_0.Controls.Add(Me._cmdAdd_0)
Me._fraDisplay_0.Controls.Add(Me._lstDisplay_0)
Me._fraDisplay_0.Cursor = System.Windows.Forms.Cursors.Arrow
Me._fraDisplay_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._fraDisplay_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraDisplay.SetIndex(Me._fraDisplay_0, CType(0, Short))
Me._fraDisplay_0.Location = New System.Drawing.Point(312, 416)
Me._fraDisplay_0.Name = "_fraDisplay_0"
Me._fraDisplay_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._fraDisplay_0.Size = New System.Drawing.Size(217, 169)
Me._fraDisplay_0.TabIndex = 3
Me._fraDisplay_0.Text = "Frame1"
'
'_lstDisplay_0
'
Me._lstDisplay_0.BackColor = System.Drawing.SystemColors.Window
Me._lstDisplay_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstDisplay_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstDisplay_0.HideSelection = False
Me.lstDisplay.SetIndex(Me._lstDisplay_0, CType(0, Short))
Me._lstDisplay_0.Location = New System.Drawing.Point(8, 16)
Me._lstDisplay_0.Name = "_lstDisplay_0"
Me._lstDisplay_0.Size = New System.Drawing.Size(121, 137)
Me._lstDisplay_0.TabIndex = 4
Me._lstDisplay_0.UseCompatibleStateImageBehavior = False
Me._lstDisplay_0.View = System.Windows.Forms.View.Details
'
'imgAll
'
Me.imgAll.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
Me.imgAll.ImageSize = New System.Drawing.Size(16, 16)
Me.imgAll.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
'
'fraEdit
'
Me.fraEdit.BackColor = System.Drawing.Color.White
Me.fraEdit.Controls.Add(Me.txtEditBig)
Me.fraEdit.Controls.Add(Me.fraShowAdvanced)
Me.fraEdit.Controls.Add(Me.scrProps)
Me.fraEdit.Controls.Add(Me.fraScroll)
Me.fraEdit.Controls.Add(Me.cmdUpdate)
Me.fraEdit.Controls.Add(Me.imgMoreProps)
Me.fraEdit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.fraEdit.ForeColor = System.Drawing.SystemColors.WindowText
Me.fraEdit.Location = New System.Drawing.Point(232, 256)
Me.fraEdit.Name = "fraEdit"
Me.fraEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fraEdit.Size = New System.Drawing.Size(345, 225)
Me.fraEdit.TabIndex = 0
Me.fraEdit.Text = "Edit"
'
'txtEditBig
'
Me.txtEditBig.AcceptsReturn = True
Me.txtEditBig.BackColor = System.Drawing.SystemColors.Window
Me.txtEditBig.Cursor = System.Windows.Forms.Cursors.IBeam
Me.txtEditBig.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.txtEditBig.ForeColor = System.Drawing.SystemColors.WindowText
Me.txtEditBig.Location = New System.Drawing.Point(240, 184)
Me.txtEditBig.MaxLength = 0
Me.txtEditBig.Multiline = True
Me.txtEditBig.Name = "txtEditBig"
Me.txtEditBig.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.txtEditBig.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
Me.txtEditBig.Size = New System.Drawing.Size(97, 81)
Me.txtEditBig.TabIndex = 42
Me.txtEditBig.TabStop = False
Me.txtEditBig.Visible = False
'
'fraShowAdvanced
'
Me.fraShowAdvanced.BackColor = System.Drawing.Color.White
Me.fraShowAdvanced.Controls.Add(Me.chkShowAdvanced)
Me.fraShowAdvanced.Cursor = System.Windows.Forms.Cursors.Arrow
Me.fraShowAdvanced.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.fraShowAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraShowAdvanced.Location = New System.Drawing.Point(8, 152)
Me.fraShowAdvanced.Name = "fraShowAdvanced"
Me.fraShowAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fraShowAdvanced.Size = New System.Drawing.Size(201, 41)
Me.fraShowAdvanced.TabIndex = 40
'
'scrProps
'
Me.scrProps.Cursor = System.Windows.Forms.Cursors.Default
Me.scrProps.LargeChange = 4
Me.scrProps.Location = New System.Drawing.Point(304, 96)
Me.scrProps.Maximum = 13
Me.scrProps.Name = "scrProps"
Me.scrProps.Size = New System.Drawing.Size(17, 81)
Me.scrProps.TabIndex = 39
Me.scrProps.TabStop = True
'
'fraScroll
'
Me.fraScroll.BackColor = System.Drawing.Color.White
Me.fraScroll.Controls.Add(Me._cmdSelectSysVar_0)
Me.fraScroll.Controls.Add(Me._cboLookup_0)
Me.fraScroll.Controls.Add(Me._picField_0)
Me.fraScroll.Controls.Add(Me._txtFieldDecimal_0)
Me.fraScroll.Controls.Add(Me._lstField_0)
Me.fraScroll.Controls.Add(Me._txtFieldDigits_0)
Me.fraScroll.Controls.Add(Me._cmdExec_0)
Me.fraScroll.Controls.Add(Me._rtfField_0)
Me.fraScroll.Controls.Add(Me._txtFieldMulti_0)
Me.fraScroll.Controls.Add(Me._chkField_0)
Me.fraScroll.Controls.Add(Me._txtField_0)
Me.fraScroll.Controls.Add(Me._cmdField_0)
Me.fraScroll.Controls.Add(Me._cboField_0)
Me.fraScroll.Controls.Add(Me._rtfFieldMulti_0)
Me.fraScroll.Controls.Add(Me._lblField_0)
Me.fraScroll.Controls.Add(Me.lblDesc)
Me.fraScroll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.fraScroll.ForeColor = System.Drawing.SystemColors.ControlText
Me.fraScroll.Location = New System.Drawing.Point(8, 24)
Me.fraScroll.Name = "fraScroll"
Me.fraScroll.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.fraScroll.Size = New System.Drawing.Size(225, 145)
Me.fraScroll.TabIndex = 32
'
'_cboLookup_0
'
Me._cboLookup_0.BackColor = System.Drawing.SystemColors.Window
Me._cboLookup_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cboLookup_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cboLookup_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.cboLookup.SetIndex(Me._cboLookup_0, CType(0, Short))
Me._cboLookup_0.Location = New System.Drawing.Point(8, 80)
Me._cboLookup_0.Name = "_cboLookup_0"
Me._cboLookup_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cboLookup_0.Size = New System.Drawing.Size(185, 22)
Me._cboLookup_0.TabIndex = 98
Me._cboLookup_0.Visible = False
'
'_picField_0
'
Me._picField_0.BackColor = System.Drawing.SystemColors.Control
Me._picField_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
Me._picField_0.Cursor = System.Windows.Forms.Cursors.Default
Me._picField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._picField_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.picField.SetIndex(Me._picField_0, CType(0, Short))
Me._picField_0.Location = New System.Drawing.Point(64, 56)
Me._picField_0.Name = "_picField_0"
Me._picField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._picField_0.Size = New System.Drawing.Size(49, 19)
Me._picField_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
Me._picField_0.TabIndex = 67
Me._picField_0.TabStop = False
Me._picField_0.Visible = False
'
'_txtFieldDecimal_0
'
Me._txtFieldDecimal_0.AcceptsReturn = True
Me._txtFieldDecimal_0.BackColor = System.Drawing.SystemColors.Window
Me._txtFieldDecimal_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._txtFieldDecimal_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._txtFieldDecimal_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._txtFieldDecimal_0.ImeMode = System.Windows.Forms.ImeMode.Disable
Me.txtFieldDecimal.SetIndex(Me._txtFieldDecimal_0, CType(0, Short))
Me._txtFieldDecimal_0.Location = New System.Drawing.Point(40, 80)
Me._txtFieldDecimal_0.MaxLength = 0
Me._txtFieldDecimal_0.Name = "_txtFieldDecimal_0"
Me._txtFieldDecimal_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._txtFieldDecimal_0.Size = New System.Drawing.Size(185, 20)
Me._txtFieldDecimal_0.TabIndex = 60
Me._txtFieldDecimal_0.Visible = False
'
'_lstField_0
'
Me._lstField_0.BackColor = System.Drawing.SystemColors.Window
Me._lstField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lstField_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._lstField_0.HideSelection = False
Me.lstField.SetIndex(Me._lstField_0, CType(0, Short))
Me._lstField_0.LabelEdit = True
Me._lstField_0.Location = New System.Drawing.Point(112, 112)
Me._lstField_0.Name = "_lstField_0"
Me._lstField_0.Size = New System.Drawing.Size(73, 25)
Me._lstField_0.TabIndex = 57
Me._lstField_0.UseCompatibleStateImageBehavior = False
Me._lstField_0.View = System.Windows.Forms.View.Details
Me._lstField_0.Visible = False
'
'_txtFieldDigits_0
'
Me._txtFieldDigits_0.AcceptsReturn = True
Me._txtFieldDigits_0.BackColor = System.Drawing.SystemColors.Window
Me._txtFieldDigits_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._txtFieldDigits_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._txtFieldDigits_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._txtFieldDigits_0.ImeMode = System.Windows.Forms.ImeMode.Disable
Me.txtFieldDigits.SetIndex(Me._txtFieldDigits_0, CType(0, Short))
Me._txtFieldDigits_0.Location = New System.Drawing.Point(40, 16)
Me._txtFieldDigits_0.MaxLength = 0
Me._txtFieldDigits_0.Name = "_txtFieldDigits_0"
Me._txtFieldDigits_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._txtFieldDigits_0.Size = New System.Drawing.Size(185, 20)
Me._txtFieldDigits_0.TabIndex = 50
Me._txtFieldDigits_0.Visible = False
'
'_cmdExec_0
'
Me._cmdExec_0.BackColor = System.Drawing.SystemColors.Control
Me._cmdExec_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cmdExec_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cmdExec_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.cmdExec.SetIndex(Me._cmdExec_0, CType(0, Short))
Me._cmdExec_0.Location = New System.Drawing.Point(40, 104)
Me._cmdExec_0.Name = "_cmdExec_0"
Me._cmdExec_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cmdExec_0.Size = New System.Drawing.Size(41, 19)
Me._cmdExec_0.TabIndex = 48
Me._cmdExec_0.Text = "Exec"
Me._cmdExec_0.UseVisualStyleBackColor = False
Me._cmdExec_0.Visible = False
'
'_rtfField_0
'
Me._rtfField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.rtfField.SetIndex(Me._rtfField_0, CType(0, Short))
Me._rtfField_0.Location = New System.Drawing.Point(88, 88)
Me._rtfField_0.Name = "_rtfField_0"
Me._rtfField_0.Size = New System.Drawing.Size(113, 25)
Me._rtfField_0.TabIndex = 47
Me._rtfField_0.Text = ""
Me._rtfField_0.Visible = False
'
'_txtFieldMulti_0
'
Me._txtFieldMulti_0.AcceptsReturn = True
Me._txtFieldMulti_0.BackColor = System.Drawing.SystemColors.Window
Me._txtFieldMulti_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._txtFieldMulti_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._txtFieldMulti_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._txtFieldMulti_0.ImeMode = System.Windows.Forms.ImeMode.Disable
Me.txtFieldMulti.SetIndex(Me._txtFieldMulti_0, CType(0, Short))
Me._txtFieldMulti_0.Location = New System.Drawing.Point(96, 32)
Me._txtFieldMulti_0.MaxLength = 0
Me._txtFieldMulti_0.Multiline = True
Me._txtFieldMulti_0.Name = "_txtFieldMulti_0"
Me._txtFieldMulti_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._txtFieldMulti_0.Size = New System.Drawing.Size(185, 19)
Me._txtFieldMulti_0.TabIndex = 46
Me._txtFieldMulti_0.Visible = False
'
'_chkField_0
'
Me._chkField_0.BackColor = System.Drawing.Color.White
Me._chkField_0.Cursor = System.Windows.Forms.Cursors.Default
Me._chkField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._chkField_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.chkField.SetIndex(Me._chkField_0, CType(0, Short))
Me._chkField_0.Location = New System.Drawing.Point(200, 56)
Me._chkField_0.Name = "_chkField_0"
Me._chkField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._chkField_0.Size = New System.Drawing.Size(17, 17)
Me._chkField_0.TabIndex = 36
Me._chkField_0.UseVisualStyleBackColor = False
Me._chkField_0.Visible = False
'
'_txtField_0
'
Me._txtField_0.AcceptsReturn = True
Me._txtField_0.BackColor = System.Drawing.SystemColors.Window
Me._txtField_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._txtField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._txtField_0.ForeColor = System.Drawing.SystemColors.WindowText
Me._txtField_0.ImeMode = System.Windows.Forms.ImeMode.Disable
Me.txtField.SetIndex(Me._txtField_0, CType(0, Short))
Me._txtField_0.Location = New System.Drawing.Point(8, 32)
Me._txtField_0.MaxLength = 0
Me._txtField_0.Name = "_txtField_0"
Me._txtField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._txtField_0.Size = New System.Drawing.Size(185, 20)
Me._txtField_0.TabIndex = 35
Me._txtField_0.Visible = False
'
'_cboField_0
'
Me._cboField_0.BackColor = System.Drawing.SystemColors.Window
Me._cboField_0.Cursor = System.Windows.Forms.Cursors.Default
Me._cboField_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me._cboField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._cboField_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.cboField.SetIndex(Me._cboField_0, CType(0, Short))
Me._cboField_0.Location = New System.Drawing.Point(8, 56)
Me._cboField_0.Name = "_cboField_0"
Me._cboField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._cboField_0.Size = New System.Drawing.Size(185, 22)
Me._cboField_0.TabIndex = 33
Me._cboField_0.Visible = False
'
'_rtfFieldMulti_0
'
Me._rtfFieldMulti_0.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.rtfFieldMulti.SetIndex(Me._rtfFieldMulti_0, CType(0, Short))
Me._rtfFieldMulti_0.Location = New System.Drawing.Point(128, 88)
Me._rtfFieldMulti_0.Name = "_rtfFieldMulti_0"
Me._rtfFieldMulti_0.Size = New System.Drawing.Size(129, 25)
Me._rtfFieldMulti_0.TabIndex = 136
Me._rtfFieldMulti_0.Text = ""
Me._rtfFieldMulti_0.Visible = False
'
'_lblField_0
'
Me._lblField_0.AutoSize = True
Me._lblField_0.BackColor = System.Drawing.Color.White
Me._lblField_0.Cursor = System.Windows.Forms.Cursors.Default
Me._lblField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me._lblField_0.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblField.SetIndex(Me._lblField_0, CType(0, Short))
Me._lblField_0.Location = New System.Drawing.Point(8, 16)
Me._lblField_0.Name = "_lblField_0"
Me._lblField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._lblField_0.Size = New System.Drawing.Size(59, 14)
Me._lblField_0.TabIndex = 38
Me._lblField_0.Text = "Field Name"
Me._lblField_0.Visible = False
'
'lblDesc
'
Me.lblDesc.BackColor = System.Drawing.SystemColors.Control
Me.lblDesc.Cursor = System.Windows.Forms.Cursors.Default
Me.lblDesc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.lblDesc.ForeColor = System.Drawing.SystemColors.ControlText
Me.lblDesc.Location = New System.Drawing.Point(24, 88)
Me.lblDesc.Name = "lblDesc"
Me.lblDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.lblDesc.Size = New System.Drawing.Size(168, 37)
Me.lblDesc.TabIndex = 37
Me.lblDesc.Text = "Label1"
'
'imgMoreProps
'
Me.imgMoreProps.Cursor = System.Windows.Forms.Cursors.Default
Me.imgMoreProps.Image = CType(resources.GetObject("imgMoreProps.Image"), System.Drawing.Image)
Me.imgMoreProps.Location = New System.Drawing.Point(256, 136)
Me.imgMoreProps.Name = "imgMoreProps"
Me.imgMoreProps.Size = New System.Drawing.Size(16, 16)
Me.imgMoreProps.TabIndex = 43
Me.imgMoreProps.TabStop = False
Me.imgMoreProps.Visible = False
'
'imgToolbar
'
Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
Me.imgToolbar.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
Me.imgToolbar.Images.SetKeyName(0, "mnuAddChildren")
Me.imgToolbar.Images.SetKeyName(1, "mnuPaste")
Me.imgToolbar.Images.SetKeyName(2, "mnuCopy")
Me.imgToolbar.Images.SetKeyName(3, "Warn1")
Me.imgToolbar.Images.SetKeyName(4, "Warn2")
Me.imgToolbar.Images.SetKeyName(5, "mnuSerialise")
Me.imgToolbar.Images.SetKeyName(6, "mnuAbout")
Me.imgToolbar.Images.SetKeyName(7, "mnuRun")
Me.imgToolbar.Images.SetKeyName(8, "mnuDelete")
Me.imgToolbar.Images.SetKeyName(9, "mnuMakeTemplate")
Me.imgToolbar.Images.SetKeyName(10, "mnuDesign")
Me.imgToolbar.Images.SetKeyName(11, "mnuLock")
Me.imgToolbar.Images.SetKeyName(12, "mnuHistory")
Me.imgToolbar.Images.SetKeyName(13, "mnuSample")
Me.imgToolbar.Images.SetKeyName(14, "mnuRefresh")
Me.imgToolbar.Images.SetKeyName(15, "mnuUnLock")
Me.imgToolbar.Images.SetKeyName(16, "mnuUnAssignTemplate")
Me.imgToolbar.Images.SetKeyName(17, "mnuUpdateMetabase")
Me.imgToolbar.Images.SetKeyName(18, "mnuSampleData")
Me.imgToolbar.Images.SetKeyName(19, "mnuOpen")
Me.imgToolbar.Images.SetKeyName(20, "mnuParse")
Me.imgToolbar.Images.SetKeyName(21, "mnuProperties")
Me.imgToolbar.Images.SetKeyName(22, "mnuCreatePipFile")
Me.imgToolbar.Images.SetKeyName(23, "mnuInfo")
Me.imgToolbar.Images.SetKeyName(24, "mnuHelp")
Me.imgToolbar.Images.SetKeyName(25, "mnuSQL")
Me.imgToolbar.Images.SetKeyName(26, "mnuMove")
'
'prgMain
'
Me.prgMain.Cursor = System.Windows.Forms.Cursors.Arrow
Me.prgMain.Location = New System.Drawing.Point(200, 448)
Me.prgMain.Name = "prgMain"
Me.prgMain.Size = New System.Drawing.Size(105, 9)
Me.prgMain.TabIndex = 49
Me.prgMain.Visible = False
'
'tlbMain
'
Me.tlbMain.CanOverflow = False
Me.tlbMain.Location = New System.Drawing.Point(0, 24)
Me.tlbMain.Name = "tlbMain"
Me.tlbMain.Size = New System.Drawing.Size(760, 25)
Me.tlbMain.TabIndex = 2
'
'tabEdit
'
Me.tabEdit.Location = New System.Drawing.Point(264, 48)
Me.tabEdit.Name = "tabEdit"
Me.tabEdit.Size = New System.Drawing.Size(331, 191)
Me.tabEdit.ViewMode = Telerik.WinControls.UI.PageViewMode.Strip
Me.tabEdit.TabIndex = 1
CType(Me.tabEdit.GetChildAt(0), Telerik.WinControls.UI.RadPageViewStripElement).StripButtons = Not Telerik.WinControls.UI.StripViewButtons.None
'
'ImageManager
'
Me.ImageManager.Enabled = True
Me.ImageManager.Location = New System.Drawing.Point(265, 492)
Me.ImageManager.Name = "ImageManager"
Me.ImageManager.OcxState = CType(resources.GetObject("ImageManager.OcxState"), System.Windows.Forms.AxHost.State)
Me.ImageManager.Size = New System.Drawing.Size(24, 24)
Me.ImageManager.TabIndex = 138
'
'CommandBars
'
Me.CommandBars.Enabled = True
Me.CommandBars.Location = New System.Drawing.Point(196, 261)
Me.CommandBars.Name = "CommandBars"
Me.CommandBars.OcxState = CType(resources.GetObject("CommandBars.OcxState"), System.Windows.Forms.AxHost.State)
Me.CommandBars.Size = New System.Drawing.Size(24, 24)
Me.CommandBars.TabIndex = 139
'
'frmIxsaNixAdmin
'
Me.AcceptButton = Me.cmdUpdate
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.SystemColors.Control
Me.CancelButton = Me.cmdCancel
Me.ClientSize = New System.Drawing.Size(760, 582)
Me.Controls.Add(Me.frameLock)
Me.Controls.Add(Me._fraDisplay_16)
Me.Controls.Add(Me._fraDisplay_15)
Me.Controls.Add(Me._fraDisplay_14)
Me.Controls.Add(Me._fraDisplay_13)
Me.Controls.Add(Me._fraDisplay_12)
Me.Controls.Add(Me._fraDisplay_11)
Me.Controls.Add(Me._fraDisplay_1)
Me.Controls.Add(Me._fraDisplay_10)
Me.Controls.Add(Me._fraDisplay_9)
Me.Controls.Add(Me._fraDisplay_8)
Me.Controls.Add(Me._fraDisplay_7)
Me.Controls.Add(Me._fraDisplay_6)
Me.Controls.Add(Me._fraDisplay_5)
Me.Controls.Add(Me.picAdmin)
Me.Controls.Add(Me._fraDisplay_4)
Me.Controls.Add(Me.picExplore)
Me.Controls.Add(Me.cmdOK)
Me.Controls.Add(Me.cmdCancel)
Me.Controls.Add(Me.stsMain)
Me.Controls.Add(Me._fraDisplay_3)
Me.Controls.Add(Me._fraDisplay_2)
Me.Controls.Add(Me._fraDisplay_0)
Me.Controls.Add(Me.fraEdit)
Me.Controls.Add(Me.prgMain)
Me.Controls.Add(Me.tabEdit)
Me.Controls.Add(Me.tlbMain)
Me.Controls.Add(Me.ImageManager)
Me.Controls.Add(Me.CommandBars)
Me.Controls.Add(Me.MainMenu1)
Me.Cursor = System.Windows.Forms.Cursors.Arrow
Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
Me.KeyPreview = True
Me.Location = New System.Drawing.Point(11, -181)
Me.Name = "frmIxsaNixAdmin"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
Me.Text = "Evdavia Main Form"
Me.MainMenu1.ResumeLayout(False)
Me.MainMenu1.PerformLayout()
Me.frameLock.ResumeLayout(False)
Me.frameLock.PerformLayout()
CType(Me.imgState, System.ComponentModel.ISupportInitialize).EndInit()
Me._fraDisplay_16.ResumeLayout(False)
Me._fraDisplay_15.ResumeLayout(False)
Me._fraDisplay_14.ResumeLayout(False)
Me._fraDisplay_13.ResumeLayout(False)
Me._fraDisplay_12.ResumeLayout(False)
Me._fraDisplay_11.ResumeLayout(False)
Me._fraDisplay_1.ResumeLayout(False)
Me._fraDisplay_10.ResumeLayout(False)
Me._fraDisplay_9.ResumeLayout(False)
Me._fraDisplay_8.ResumeLayout(False)
Me._fraDisplay_7.ResumeLayout(False)
Me._fraDisplay_6.ResumeLayout(False)
Me._fraDisplay_5.ResumeLayout(False)
Me.picAdmin.ResumeLayout(False)
Me._fraDisplay_4.ResumeLayout(False)
Me.picExplore.ResumeLayout(False)
Me.stsMain.ResumeLayout(False)
Me.stsMain.PerformLayout()
Me._fraDisplay_3.ResumeLayout(False)
Me._fraDisplay_2.ResumeLayout(False)
Me._fraDisplay_0.ResumeLayout(False)
Me.fraEdit.ResumeLayout(False)
Me.fraEdit.PerformLayout()
Me.fraShowAdvanced.ResumeLayout(False)
Me.fraScroll.ResumeLayout(False)
Me.fraScroll.PerformLayout()
CType(Me._picField_0, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.imgMoreProps, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cboField, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cboLookup, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.chkField, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdAdd, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdCustCmd, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdDown, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdExec, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdField, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdRemove, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdSelectSysVar, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.cmdUp, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.fraDisplay, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.lblField, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.lstDisplay, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.lstField, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.mnuCustomX, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.mnuMainEditX, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.mnuMainHelpX, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.mnuMainInstanceX, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.mnuMainReportX, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.mnuToolsX, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.picField, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.rtfField, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.rtfFieldMulti, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.txtField, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.txtFieldDecimal, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.txtFieldDigits, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.txtFieldMulti, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.tabEdit, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.ImageManager, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.CommandBars, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
#End Region
End Class
