<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmSQLDebug
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Form_Initialize()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As ToolTip
	Public WithEvents mnuOpen As ToolStripMenuItem
	Public WithEvents mnuSave As ToolStripMenuItem
	Public WithEvents mnuSaveAs As ToolStripMenuItem
	Public WithEvents mnuDiv1 As ToolStripSeparator
	Public WithEvents mnuExit As ToolStripMenuItem
	Public WithEvents mnuFile As ToolStripMenuItem
	Public WithEvents mnuFind As ToolStripMenuItem
	Public WithEvents mnuFindNext As ToolStripMenuItem
	Public WithEvents mnuReplace As ToolStripMenuItem
	Public WithEvents mnuEdit As ToolStripMenuItem
	Public WithEvents mnuExecute As ToolStripMenuItem
	Public WithEvents mnuCancel As ToolStripMenuItem
	Public WithEvents mnuDiv2 As ToolStripSeparator
	Public WithEvents mnuToScreen As ToolStripMenuItem
	Public WithEvents mnuToExcel As ToolStripMenuItem
	Public WithEvents mnuQuery As ToolStripMenuItem
	Public WithEvents mnuInsertTable As ToolStripMenuItem
	Public WithEvents mnuInserView As ToolStripMenuItem
	Public WithEvents mnuInsertField As ToolStripMenuItem
	Public WithEvents mnuInsertETLCommand As ToolStripMenuItem
	Public WithEvents mnuInsert As ToolStripMenuItem
	Public WithEvents mnuHelpF1 As ToolStripMenuItem
	Public WithEvents mnuHelpAbout As ToolStripMenuItem
	Public WithEvents mnuHelp As ToolStripMenuItem
	Public WithEvents MainMenu1 As MenuStrip
	Public WithEvents cmdExceedTip As Button
	Public WithEvents rtfSQL As RichTextBox
	Public WithEvents chkLimitRows As CheckBox
	Public WithEvents txtRows As TextBox
	Public WithEvents Command5 As Button
	Public WithEvents cmdEditCancel As Button
	Public WithEvents Command3 As Button
	Public WithEvents fraEditButtons As Panel
	Public WithEvents ROWS As ToolStripStatusLabel
	Public WithEvents CONN As ToolStripStatusLabel
	Public WithEvents stsInfo As StatusStrip
	Public WithEvents tmrClock As Timer
	Public WithEvents lnAlc As Panel
	Public WithEvents cmdCancelAsync As Button
	Public WithEvents cmdCanel As Button
	Public WithEvents cmdContinue As Button
	Public WithEvents cmdOk As Button
	Public WithEvents txtSQL As TextBox
	Public WithEvents lstDisplayData As ListView
    Public WithEvents imgAlc As PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSQLDebug))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command5 = New System.Windows.Forms.Button()
		Me.cmdEditCancel = New System.Windows.Forms.Button()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.cmdCanel = New System.Windows.Forms.Button()
		Me.cmdContinue = New System.Windows.Forms.Button()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
		Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuDiv1 = New System.Windows.Forms.ToolStripSeparator()
		Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuFind = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuFindNext = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuReplace = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuQuery = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuExecute = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuCancel = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuDiv2 = New System.Windows.Forms.ToolStripSeparator()
		Me.mnuToScreen = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuToExcel = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuInsert = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuInsertTable = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuInserView = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuInsertField = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuInsertETLCommand = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuHelpF1 = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
		Me.cmdExceedTip = New System.Windows.Forms.Button()
		Me.rtfSQL = New System.Windows.Forms.RichTextBox()
		Me.fraEditButtons = New System.Windows.Forms.Panel()
		Me.chkLimitRows = New System.Windows.Forms.CheckBox()
		Me.txtRows = New System.Windows.Forms.TextBox()
		Me.stsInfo = New System.Windows.Forms.StatusStrip()
		Me.ROWS = New System.Windows.Forms.ToolStripStatusLabel()
		Me.CONN = New System.Windows.Forms.ToolStripStatusLabel()
		Me.tmrClock = New System.Windows.Forms.Timer(Me.components)
		Me.lnAlc = New System.Windows.Forms.Panel()
		Me.cmdCancelAsync = New System.Windows.Forms.Button()
		Me.txtSQL = New System.Windows.Forms.TextBox()
		Me.lstDisplayData = New System.Windows.Forms.ListView()
		Me.imgAlc = New System.Windows.Forms.PictureBox()
		Me.MainMenu1.SuspendLayout
		Me.fraEditButtons.SuspendLayout
		Me.stsInfo.SuspendLayout
		CType(Me.imgAlc,System.ComponentModel.ISupportInitialize).BeginInit
		Me.SuspendLayout
		'
		'Command5
		'
		Me.Command5.BackColor = System.Drawing.SystemColors.Control
		Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command5.Location = New System.Drawing.Point(16, 80)
		Me.Command5.Name = "Command5"
		Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command5.Size = New System.Drawing.Size(57, 25)
		Me.Command5.TabIndex = 11
		Me.Command5.Text = "&Execute"
		Me.ToolTip1.SetToolTip(Me.Command5, "F5")
		Me.Command5.UseVisualStyleBackColor = false
		'
		'cmdEditCancel
		'
		Me.cmdEditCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEditCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdEditCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.cmdEditCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEditCancel.Location = New System.Drawing.Point(16, 48)
		Me.cmdEditCancel.Name = "cmdEditCancel"
		Me.cmdEditCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdEditCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdEditCancel.TabIndex = 10
		Me.cmdEditCancel.Text = "Cancel"
		Me.ToolTip1.SetToolTip(Me.cmdEditCancel, "Discard Changes")
		Me.cmdEditCancel.UseVisualStyleBackColor = false
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Location = New System.Drawing.Point(16, 16)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(57, 25)
		Me.Command3.TabIndex = 9
		Me.Command3.Text = "OK"
		Me.ToolTip1.SetToolTip(Me.Command3, "Save Changes and Close")
		Me.Command3.UseVisualStyleBackColor = false
		'
		'cmdCanel
		'
		Me.cmdCanel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCanel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCanel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCanel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.cmdCanel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCanel.Location = New System.Drawing.Point(304, 392)
		Me.cmdCanel.Name = "cmdCanel"
		Me.cmdCanel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCanel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCanel.TabIndex = 3
		Me.cmdCanel.Text = "Cancel"
		Me.ToolTip1.SetToolTip(Me.cmdCanel, "Abort Report")
		Me.cmdCanel.UseVisualStyleBackColor = false
		'
		'cmdContinue
		'
		Me.cmdContinue.BackColor = System.Drawing.SystemColors.Control
		Me.cmdContinue.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdContinue.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.cmdContinue.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdContinue.Location = New System.Drawing.Point(432, 392)
		Me.cmdContinue.Name = "cmdContinue"
		Me.cmdContinue.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdContinue.Size = New System.Drawing.Size(57, 25)
		Me.cmdContinue.TabIndex = 2
		Me.cmdContinue.Text = "&Continue"
		Me.ToolTip1.SetToolTip(Me.cmdContinue, "Continue Running the Report")
		Me.cmdContinue.UseVisualStyleBackColor = false
		'
		'cmdOk
		'
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(368, 392)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(57, 25)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "Test &SQL"
        Me.ToolTip1.SetToolTip(Me.cmdOk, "Test that the SQL is OK")
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuQuery, Me.mnuInsert, Me.mnuHelp})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(515, 24)
        Me.MainMenu1.TabIndex = 17
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.mnuDiv1, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "File"
        Me.mnuFile.Visible = False
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(114, 22)
        Me.mnuOpen.Text = "&Open"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(114, 22)
        Me.mnuSave.Text = "&Save"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(114, 22)
        Me.mnuSaveAs.Text = "Save &As"
        '
        'mnuDiv1
        '
        Me.mnuDiv1.Name = "mnuDiv1"
        Me.mnuDiv1.Size = New System.Drawing.Size(111, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(114, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFind, Me.mnuFindNext, Me.mnuReplace})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(39, 20)
        Me.mnuEdit.Text = "Edit"
        '
        'mnuFind
        '
        Me.mnuFind.Name = "mnuFind"
        Me.mnuFind.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F),System.Windows.Forms.Keys)
        Me.mnuFind.Size = New System.Drawing.Size(167, 22)
        Me.mnuFind.Text = "&Find..."
        '
        'mnuFindNext
        '
        Me.mnuFindNext.Name = "mnuFindNext"
        Me.mnuFindNext.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.mnuFindNext.Size = New System.Drawing.Size(167, 22)
        Me.mnuFindNext.Text = "Find &Next"
        '
        'mnuReplace
        '
        Me.mnuReplace.Name = "mnuReplace"
        Me.mnuReplace.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H),System.Windows.Forms.Keys)
        Me.mnuReplace.Size = New System.Drawing.Size(167, 22)
        Me.mnuReplace.Text = "&Replace..."
        '
        'mnuQuery
        '
        Me.mnuQuery.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExecute, Me.mnuCancel, Me.mnuDiv2, Me.mnuToScreen, Me.mnuToExcel})
        Me.mnuQuery.Name = "mnuQuery"
        Me.mnuQuery.Size = New System.Drawing.Size(51, 20)
        Me.mnuQuery.Text = "&Query"
        Me.mnuQuery.Visible = False
        '
        'mnuExecute
        '
        Me.mnuExecute.Name = "mnuExecute"
        Me.mnuExecute.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnuExecute.Size = New System.Drawing.Size(156, 22)
        Me.mnuExecute.Text = "&Execute"
        '
        'mnuCancel
        '
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.mnuCancel.Size = New System.Drawing.Size(156, 22)
        Me.mnuCancel.Text = "Cancel"
        '
        'mnuDiv2
        '
        Me.mnuDiv2.Name = "mnuDiv2"
        Me.mnuDiv2.Size = New System.Drawing.Size(153, 6)
        '
        'mnuToScreen
        '
        Me.mnuToScreen.Checked = true
        Me.mnuToScreen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToScreen.Name = "mnuToScreen"
        Me.mnuToScreen.Size = New System.Drawing.Size(156, 22)
        Me.mnuToScreen.Text = "Results To Grid"
        '
        'mnuToExcel
        '
        Me.mnuToExcel.Name = "mnuToExcel"
        Me.mnuToExcel.Size = New System.Drawing.Size(156, 22)
        Me.mnuToExcel.Text = "Results To Excel"
        '
        'mnuInsert
        '
        Me.mnuInsert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInsertTable, Me.mnuInserView, Me.mnuInsertField, Me.mnuInsertETLCommand})
        Me.mnuInsert.Name = "mnuInsert"
        Me.mnuInsert.Size = New System.Drawing.Size(48, 20)
        Me.mnuInsert.Text = "Insert"
        Me.mnuInsert.Visible = False
        '
        'mnuInsertTable
        '
        Me.mnuInsertTable.Name = "mnuInsertTable"
        Me.mnuInsertTable.Size = New System.Drawing.Size(184, 22)
        Me.mnuInsertTable.Text = "Insert Table"
        '
        'mnuInserView
        '
        Me.mnuInserView.Name = "mnuInserView"
        Me.mnuInserView.Size = New System.Drawing.Size(184, 22)
        Me.mnuInserView.Text = "Insert View"
        '
        'mnuInsertField
        '
        Me.mnuInsertField.Name = "mnuInsertField"
        Me.mnuInsertField.Size = New System.Drawing.Size(184, 22)
        Me.mnuInsertField.Text = "Insert Field"
        '
        'mnuInsertETLCommand
        '
        Me.mnuInsertETLCommand.Name = "mnuInsertETLCommand"
        Me.mnuInsertETLCommand.Size = New System.Drawing.Size(184, 22)
        Me.mnuInsertETLCommand.Text = "Insert ETL Command"
        Me.mnuInsertETLCommand.Visible = false
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpF1, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        Me.mnuHelp.Visible = False
        '
        'mnuHelpF1
        '
        Me.mnuHelpF1.Name = "mnuHelpF1"
        Me.mnuHelpF1.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelpF1.Size = New System.Drawing.Size(118, 22)
        Me.mnuHelpF1.Text = "Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(118, 22)
        Me.mnuHelpAbout.Text = "&About"
        '
        'cmdExceedTip
        '
        Me.cmdExceedTip.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.cmdExceedTip.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExceedTip.Enabled = false
        Me.cmdExceedTip.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdExceedTip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExceedTip.Location = New System.Drawing.Point(8, 344)
        Me.cmdExceedTip.Name = "cmdExceedTip"
        Me.cmdExceedTip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExceedTip.Size = New System.Drawing.Size(513, 25)
        Me.cmdExceedTip.TabIndex = 15
        Me.cmdExceedTip.Text = "The query contains more than the maximum allowed of 300 columns. The first 300 ha"& _ 
    "ve been displayed."
        Me.cmdExceedTip.UseVisualStyleBackColor = false
        Me.cmdExceedTip.Visible = false
        '
        'rtfSQL
        '
        Me.rtfSQL.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.rtfSQL.Location = New System.Drawing.Point(440, 224)
        Me.rtfSQL.Name = "rtfSQL"
        Me.rtfSQL.Size = New System.Drawing.Size(41, 57)
        Me.rtfSQL.TabIndex = 14
        Me.rtfSQL.Text = ""
        '
        'fraEditButtons
        '
        Me.fraEditButtons.BackColor = System.Drawing.SystemColors.Control
        Me.fraEditButtons.Controls.Add(Me.chkLimitRows)
        Me.fraEditButtons.Controls.Add(Me.txtRows)
        Me.fraEditButtons.Controls.Add(Me.Command5)
        Me.fraEditButtons.Controls.Add(Me.cmdEditCancel)
        Me.fraEditButtons.Controls.Add(Me.Command3)
        Me.fraEditButtons.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.fraEditButtons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraEditButtons.Location = New System.Drawing.Point(422, 30)
        Me.fraEditButtons.Name = "fraEditButtons"
        Me.fraEditButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraEditButtons.Size = New System.Drawing.Size(89, 169)
        Me.fraEditButtons.TabIndex = 8
        Me.fraEditButtons.Visible = false
        '
        'chkLimitRows
        '
        Me.chkLimitRows.BackColor = System.Drawing.SystemColors.Control
        Me.chkLimitRows.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLimitRows.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.chkLimitRows.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLimitRows.Location = New System.Drawing.Point(8, 120)
        Me.chkLimitRows.Name = "chkLimitRows"
        Me.chkLimitRows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLimitRows.Size = New System.Drawing.Size(73, 17)
        Me.chkLimitRows.TabIndex = 13
        Me.chkLimitRows.Text = "Limit Rows"
        Me.chkLimitRows.UseVisualStyleBackColor = false
        '
        'txtRows
        '
        Me.txtRows.AcceptsReturn = true
        Me.txtRows.BackColor = System.Drawing.SystemColors.Window
        Me.txtRows.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRows.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txtRows.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRows.Location = New System.Drawing.Point(8, 136)
        Me.txtRows.MaxLength = 0
        Me.txtRows.Name = "txtRows"
        Me.txtRows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRows.Size = New System.Drawing.Size(73, 20)
        Me.txtRows.TabIndex = 12
        '
        'stsInfo
        '
        Me.stsInfo.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.stsInfo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ROWS, Me.CONN})
        Me.stsInfo.Location = New System.Drawing.Point(0, 416)
        Me.stsInfo.Name = "stsInfo"
        Me.stsInfo.Size = New System.Drawing.Size(515, 22)
        Me.stsInfo.TabIndex = 7
        Me.stsInfo.Visible = false
        '
        'ROWS
        '
        Me.ROWS.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom),System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ROWS.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ROWS.Margin = New System.Windows.Forms.Padding(0)
        Me.ROWS.Name = "ROWS"
        Me.ROWS.Size = New System.Drawing.Size(95, 22)
        Me.ROWS.Text = "            "
        Me.ROWS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CONN
        '
        Me.CONN.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom),System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.CONN.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.CONN.Margin = New System.Windows.Forms.Padding(0)
        Me.CONN.Name = "CONN"
        Me.CONN.Size = New System.Drawing.Size(88, 22)
        Me.CONN.Text = "           "
        Me.CONN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tmrClock
        '
        Me.tmrClock.Interval = 300
        '
        'lnAlc
        '
        Me.lnAlc.BackColor = System.Drawing.Color.White
        Me.lnAlc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lnAlc.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lnAlc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lnAlc.Location = New System.Drawing.Point(32, 416)
        Me.lnAlc.Name = "lnAlc"
        Me.lnAlc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lnAlc.Size = New System.Drawing.Size(73, 1)
        Me.lnAlc.TabIndex = 5
        Me.lnAlc.Visible = false
        '
        'cmdCancelAsync
        '
        Me.cmdCancelAsync.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancelAsync.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancelAsync.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.cmdCancelAsync.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancelAsync.Location = New System.Drawing.Point(240, 392)
        Me.cmdCancelAsync.Name = "cmdCancelAsync"
        Me.cmdCancelAsync.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancelAsync.Size = New System.Drawing.Size(57, 25)
        Me.cmdCancelAsync.TabIndex = 4
        Me.cmdCancelAsync.Text = "Stop"
        Me.cmdCancelAsync.UseVisualStyleBackColor = false
        Me.cmdCancelAsync.Visible = false
        '
        'txtSQL
        '
        Me.txtSQL.AcceptsReturn = true
        Me.txtSQL.BackColor = System.Drawing.SystemColors.Window
        Me.txtSQL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSQL.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txtSQL.ForeColor = System.Drawing.Color.Blue
        Me.txtSQL.Location = New System.Drawing.Point(0, 24)
        Me.txtSQL.MaxLength = 0
        Me.txtSQL.Multiline = true
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSQL.Size = New System.Drawing.Size(417, 361)
        Me.txtSQL.TabIndex = 0
        '
        'lstDisplayData
        '
        Me.lstDisplayData.BackColor = System.Drawing.SystemColors.Window
        Me.lstDisplayData.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lstDisplayData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDisplayData.FullRowSelect = true
        Me.lstDisplayData.GridLines = true
        Me.lstDisplayData.HideSelection = false
        Me.lstDisplayData.Location = New System.Drawing.Point(0, 496)
        Me.lstDisplayData.Name = "lstDisplayData"
        Me.lstDisplayData.Size = New System.Drawing.Size(489, 129)
        Me.lstDisplayData.TabIndex = 6
        Me.lstDisplayData.UseCompatibleStateImageBehavior = false
        Me.lstDisplayData.View = System.Windows.Forms.View.Details
        Me.lstDisplayData.Visible = false
        '
        'imgAlc
        '
        Me.imgAlc.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgAlc.Image = CType(resources.GetObject("imgAlc.Image"),System.Drawing.Image)
        Me.imgAlc.Location = New System.Drawing.Point(0, 400)
        Me.imgAlc.Name = "imgAlc"
        Me.imgAlc.Size = New System.Drawing.Size(16, 16)
        Me.imgAlc.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgAlc.TabIndex = 16
        Me.imgAlc.TabStop = false
        Me.imgAlc.Visible = false
        '
        'frmSQLDebug
        '
        Me.AcceptButton = Me.cmdContinue
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 14!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"),System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CancelButton = Me.cmdCanel
        Me.ClientSize = New System.Drawing.Size(515, 438)
        Me.Controls.Add(Me.cmdExceedTip)
        Me.Controls.Add(Me.rtfSQL)
        Me.Controls.Add(Me.fraEditButtons)
        Me.Controls.Add(Me.stsInfo)
        Me.Controls.Add(Me.lnAlc)
        Me.Controls.Add(Me.cmdCancelAsync)
        Me.Controls.Add(Me.cmdCanel)
        Me.Controls.Add(Me.cmdContinue)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtSQL)
        Me.Controls.Add(Me.lstDisplayData)
        Me.Controls.Add(Me.imgAlc)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(11, 49)
        Me.Name = "frmSQLDebug"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "SQL Debugger"
        Me.MainMenu1.ResumeLayout(false)
        Me.MainMenu1.PerformLayout
        Me.fraEditButtons.ResumeLayout(false)
        Me.fraEditButtons.PerformLayout
        Me.stsInfo.ResumeLayout(false)
        Me.stsInfo.PerformLayout
        CType(Me.imgAlc,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
#End Region 
End Class
