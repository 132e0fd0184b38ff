<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJoin
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents mnuDeleteTable As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuBringToFront As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuTable As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuJoinTitle As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuDiv1 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnuDeleteJoin As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuToggleJoin As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuInner As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuOuter As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuFullOuter As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuJoinType As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuJoin As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuHelpTop As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdAddTable As System.Windows.Forms.Button
	Public WithEvents vsbERs As System.Windows.Forms.VScrollBar
	Public WithEvents _cmdJoinRight_0 As System.Windows.Forms.Button
	Public WithEvents _cmdJoinLeft_0 As System.Windows.Forms.Button
	Public WithEvents _cmdDrag_0 As System.Windows.Forms.Button
	Public WithEvents _lvwTable_0 As System.Windows.Forms.ListView
    Public WithEvents _lnJoin_0 As Microsoft.VisualBasic.PowerPacks.LineShape
    Public WithEvents _shpJoinRight_0 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents _shpJoinLeft_0 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Public WithEvents picERs As System.Windows.Forms.Panel
	Public WithEvents fraERsHolder As System.Windows.Forms.Panel
	Public WithEvents hsbERs As System.Windows.Forms.HScrollBar
	Public WithEvents chkShowGridlines As System.Windows.Forms.CheckBox
	Public WithEvents txtSQL As System.Windows.Forms.TextBox
	Public WithEvents chkShowSQL As System.Windows.Forms.CheckBox
	Public WithEvents cmdApply As System.Windows.Forms.Button
	Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents cmdDrag As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdJoinLeft As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdJoinRight As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents lnJoin As LineShapeArray
    Public WithEvents lvwTable As Microsoft.VisualBasic.Compatibility.VB6.ListViewArray
    Public WithEvents shpJoinLeft As RectangleShapeArray
    Public WithEvents shpJoinRight As RectangleShapeArray
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJoin))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me._lnJoin_0 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me._shpJoinRight_0 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me._shpJoinLeft_0 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBringToFront = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuJoin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuJoinTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDiv1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDeleteJoin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToggleJoin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuJoinType = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInner = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOuter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFullOuter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdAddTable = New System.Windows.Forms.Button()
        Me.vsbERs = New System.Windows.Forms.VScrollBar()
        Me.fraERsHolder = New System.Windows.Forms.Panel()
        Me.picERs = New System.Windows.Forms.Panel()
        Me._cmdJoinRight_0 = New System.Windows.Forms.Button()
        Me._cmdJoinLeft_0 = New System.Windows.Forms.Button()
        Me._cmdDrag_0 = New System.Windows.Forms.Button()
        Me._lvwTable_0 = New System.Windows.Forms.ListView()
        Me.hsbERs = New System.Windows.Forms.HScrollBar()
        Me.chkShowGridlines = New System.Windows.Forms.CheckBox()
        Me.txtSQL = New System.Windows.Forms.TextBox()
        Me.chkShowSQL = New System.Windows.Forms.CheckBox()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdDrag = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdJoinLeft = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdJoinRight = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lnJoin = New LineShapeArray(Me.components)
        Me.lvwTable = New Microsoft.VisualBasic.Compatibility.VB6.ListViewArray(Me.components)
        Me.shpJoinLeft = New RectangleShapeArray(Me.components)
        Me.shpJoinRight = New RectangleShapeArray(Me.components)
        Me.MainMenu1.SuspendLayout()
        Me.fraERsHolder.SuspendLayout()
        Me.picERs.SuspendLayout()
        CType(Me.cmdDrag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdJoinLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdJoinRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lnJoin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lvwTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.shpJoinLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.shpJoinRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._lnJoin_0, Me._shpJoinRight_0, Me._shpJoinLeft_0})
        Me.ShapeContainer1.Size = New System.Drawing.Size(521, 184)
        Me.ShapeContainer1.TabIndex = 14
        Me.ShapeContainer1.TabStop = False
        '
        '_lnJoin_0
        '
        Me._lnJoin_0.BorderColor = System.Drawing.Color.Blue
        Me.lnJoin.SetIndex(Me._lnJoin_0, CType(0, Short))
        Me._lnJoin_0.Name = "_lnJoin_0"
        Me._lnJoin_0.Visible = False
        Me._lnJoin_0.X1 = 160
        Me._lnJoin_0.X2 = 376
        Me._lnJoin_0.Y1 = 88
        Me._lnJoin_0.Y2 = 32
        '
        '_shpJoinRight_0
        '
        Me._shpJoinRight_0.BackColor = System.Drawing.SystemColors.Window
        Me._shpJoinRight_0.BorderColor = System.Drawing.Color.Yellow
        Me._shpJoinRight_0.FillColor = System.Drawing.Color.Black
        Me.shpJoinRight.SetIndex(Me._shpJoinRight_0, CType(0, Short))
        Me._shpJoinRight_0.Location = New System.Drawing.Point(394, 24)
        Me._shpJoinRight_0.Name = "_shpJoinRight_0"
        Me._shpJoinRight_0.Size = New System.Drawing.Size(13, 13)
        Me._shpJoinRight_0.Visible = False
        '
        '_shpJoinLeft_0
        '
        Me._shpJoinLeft_0.BackColor = System.Drawing.SystemColors.Window
        Me._shpJoinLeft_0.BorderColor = System.Drawing.Color.Red
        Me._shpJoinLeft_0.FillColor = System.Drawing.Color.Black
        Me.shpJoinLeft.SetIndex(Me._shpJoinLeft_0, CType(0, Short))
        Me._shpJoinLeft_0.Location = New System.Drawing.Point(138, 80)
        Me._shpJoinLeft_0.Name = "_shpJoinLeft_0"
        Me._shpJoinLeft_0.Size = New System.Drawing.Size(13, 13)
        Me._shpJoinLeft_0.Visible = False
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTable, Me.mnuJoin, Me.mnuHelpTop})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(547, 24)
        Me.MainMenu1.TabIndex = 15
        '
        'mnuTable
        '
        Me.mnuTable.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteTable, Me.mnuBringToFront})
        Me.mnuTable.Name = "mnuTable"
        Me.mnuTable.Size = New System.Drawing.Size(46, 20)
        Me.mnuTable.Text = "Table"
        Me.mnuTable.Visible = False
        '
        'mnuDeleteTable
        '
        Me.mnuDeleteTable.Name = "mnuDeleteTable"
        Me.mnuDeleteTable.Size = New System.Drawing.Size(147, 22)
        Me.mnuDeleteTable.Text = "Remove Table"
        '
        'mnuBringToFront
        '
        Me.mnuBringToFront.Name = "mnuBringToFront"
        Me.mnuBringToFront.Size = New System.Drawing.Size(147, 22)
        Me.mnuBringToFront.Text = "Bring to Front"
        '
        'mnuJoin
        '
        Me.mnuJoin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuJoinTitle, Me.mnuDiv1, Me.mnuDeleteJoin, Me.mnuToggleJoin, Me.mnuJoinType})
        Me.mnuJoin.Name = "mnuJoin"
        Me.mnuJoin.Size = New System.Drawing.Size(40, 20)
        Me.mnuJoin.Text = "Join"
        Me.mnuJoin.Visible = False
        '
        'mnuJoinTitle
        '
        Me.mnuJoinTitle.Name = "mnuJoinTitle"
        Me.mnuJoinTitle.Size = New System.Drawing.Size(157, 22)
        Me.mnuJoinTitle.Text = "Join Title"
        '
        'mnuDiv1
        '
        Me.mnuDiv1.Name = "mnuDiv1"
        Me.mnuDiv1.Size = New System.Drawing.Size(154, 6)
        '
        'mnuDeleteJoin
        '
        Me.mnuDeleteJoin.Name = "mnuDeleteJoin"
        Me.mnuDeleteJoin.Size = New System.Drawing.Size(157, 22)
        Me.mnuDeleteJoin.Text = "Remove Join"
        '
        'mnuToggleJoin
        '
        Me.mnuToggleJoin.Name = "mnuToggleJoin"
        Me.mnuToggleJoin.Size = New System.Drawing.Size(157, 22)
        Me.mnuToggleJoin.Text = "Reverse Polarity"
        '
        'mnuJoinType
        '
        Me.mnuJoinType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInner, Me.mnuOuter, Me.mnuFullOuter})
        Me.mnuJoinType.Name = "mnuJoinType"
        Me.mnuJoinType.Size = New System.Drawing.Size(157, 22)
        Me.mnuJoinType.Text = "Set Join Type"
        '
        'mnuInner
        '
        Me.mnuInner.Name = "mnuInner"
        Me.mnuInner.Size = New System.Drawing.Size(126, 22)
        Me.mnuInner.Text = "Inner"
        '
        'mnuOuter
        '
        Me.mnuOuter.Name = "mnuOuter"
        Me.mnuOuter.Size = New System.Drawing.Size(126, 22)
        Me.mnuOuter.Text = "Outer"
        '
        'mnuFullOuter
        '
        Me.mnuFullOuter.Name = "mnuFullOuter"
        Me.mnuFullOuter.Size = New System.Drawing.Size(126, 22)
        Me.mnuFullOuter.Text = "Full Outer"
        '
        'mnuHelpTop
        '
        Me.mnuHelpTop.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp})
        Me.mnuHelpTop.Name = "mnuHelpTop"
        Me.mnuHelpTop.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelpTop.Text = "Help"
        Me.mnuHelpTop.Visible = False
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelp.Size = New System.Drawing.Size(118, 22)
        Me.mnuHelp.Text = "Help"
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.Location = New System.Drawing.Point(192, 322)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(33, 25)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdAddTable
        '
        Me.cmdAddTable.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddTable.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddTable.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddTable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddTable.Location = New System.Drawing.Point(232, 322)
        Me.cmdAddTable.Name = "cmdAddTable"
        Me.cmdAddTable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddTable.Size = New System.Drawing.Size(97, 25)
        Me.cmdAddTable.TabIndex = 0
        Me.cmdAddTable.Text = "Add Table"
        Me.cmdAddTable.UseVisualStyleBackColor = False
        '
        'vsbERs
        '
        Me.vsbERs.Cursor = System.Windows.Forms.Cursors.Default
        Me.vsbERs.LargeChange = 1
        Me.vsbERs.Location = New System.Drawing.Point(525, 29)
        Me.vsbERs.Maximum = 32767
        Me.vsbERs.Name = "vsbERs"
        Me.vsbERs.Size = New System.Drawing.Size(16, 186)
        Me.vsbERs.TabIndex = 14
        Me.vsbERs.TabStop = True
        '
        'fraERsHolder
        '
        Me.fraERsHolder.BackColor = System.Drawing.SystemColors.Control
        Me.fraERsHolder.Controls.Add(Me.picERs)
        Me.fraERsHolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraERsHolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraERsHolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraERsHolder.Location = New System.Drawing.Point(0, 24)
        Me.fraERsHolder.Name = "fraERsHolder"
        Me.fraERsHolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraERsHolder.Size = New System.Drawing.Size(531, 191)
        Me.fraERsHolder.TabIndex = 8
        '
        'picERs
        '
        Me.picERs.AllowDrop = True
        Me.picERs.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.picERs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picERs.Controls.Add(Me._cmdJoinRight_0)
        Me.picERs.Controls.Add(Me._cmdJoinLeft_0)
        Me.picERs.Controls.Add(Me._cmdDrag_0)
        Me.picERs.Controls.Add(Me._lvwTable_0)
        Me.picERs.Controls.Add(Me.ShapeContainer1)
        Me.picERs.Cursor = System.Windows.Forms.Cursors.Default
        Me.picERs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picERs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picERs.Location = New System.Drawing.Point(0, 5)
        Me.picERs.Name = "picERs"
        Me.picERs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picERs.Size = New System.Drawing.Size(525, 188)
        Me.picERs.TabIndex = 9
        Me.picERs.TabStop = True
        '
        '_cmdJoinRight_0
        '
        Me._cmdJoinRight_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdJoinRight_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdJoinRight_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._cmdJoinRight_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdJoinRight.SetIndex(Me._cmdJoinRight_0, CType(0, Short))
        Me._cmdJoinRight_0.Location = New System.Drawing.Point(296, 96)
        Me._cmdJoinRight_0.Name = "_cmdJoinRight_0"
        Me._cmdJoinRight_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdJoinRight_0.Size = New System.Drawing.Size(17, 13)
        Me._cmdJoinRight_0.TabIndex = 12
        Me._cmdJoinRight_0.Text = "R"
        Me._cmdJoinRight_0.UseVisualStyleBackColor = False
        Me._cmdJoinRight_0.Visible = False
        '
        '_cmdJoinLeft_0
        '
        Me._cmdJoinLeft_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdJoinLeft_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdJoinLeft_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._cmdJoinLeft_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdJoinLeft.SetIndex(Me._cmdJoinLeft_0, CType(0, Short))
        Me._cmdJoinLeft_0.Location = New System.Drawing.Point(216, 96)
        Me._cmdJoinLeft_0.Name = "_cmdJoinLeft_0"
        Me._cmdJoinLeft_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdJoinLeft_0.Size = New System.Drawing.Size(17, 13)
        Me._cmdJoinLeft_0.TabIndex = 11
        Me._cmdJoinLeft_0.Text = "L"
        Me._cmdJoinLeft_0.UseVisualStyleBackColor = False
        Me._cmdJoinLeft_0.Visible = False
        '
        '_cmdDrag_0
        '
        Me._cmdDrag_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdDrag_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdDrag_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdDrag_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._cmdDrag_0.Image = CType(resources.GetObject("_cmdDrag_0.Image"), System.Drawing.Image)
        Me.cmdDrag.SetIndex(Me._cmdDrag_0, CType(0, Short))
        Me._cmdDrag_0.Location = New System.Drawing.Point(40, 16)
        Me._cmdDrag_0.Name = "_cmdDrag_0"
        Me._cmdDrag_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdDrag_0.Size = New System.Drawing.Size(113, 13)
        Me._cmdDrag_0.TabIndex = 10
        Me._cmdDrag_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me._cmdDrag_0.UseVisualStyleBackColor = False
        Me._cmdDrag_0.Visible = False
        '
        '_lvwTable_0
        '
        Me._lvwTable_0.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me._lvwTable_0.AllowDrop = True
        Me._lvwTable_0.BackColor = System.Drawing.Color.White
        Me._lvwTable_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lvwTable_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lvwTable_0.HideSelection = False
        Me.lvwTable.SetIndex(Me._lvwTable_0, CType(0, Short))
        Me._lvwTable_0.LabelEdit = True
        Me._lvwTable_0.Location = New System.Drawing.Point(40, 32)
        Me._lvwTable_0.MultiSelect = False
        Me._lvwTable_0.Name = "_lvwTable_0"
        Me._lvwTable_0.Size = New System.Drawing.Size(113, 105)
        Me._lvwTable_0.TabIndex = 13
        Me._lvwTable_0.UseCompatibleStateImageBehavior = False
        Me._lvwTable_0.View = System.Windows.Forms.View.Details
        Me._lvwTable_0.Visible = False
        '
        'hsbERs
        '
        Me.hsbERs.Cursor = System.Windows.Forms.Cursors.Default
        Me.hsbERs.LargeChange = 1
        Me.hsbERs.Location = New System.Drawing.Point(0, 214)
        Me.hsbERs.Name = "hsbERs"
        Me.hsbERs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.hsbERs.Size = New System.Drawing.Size(541, 16)
        Me.hsbERs.TabIndex = 7
        Me.hsbERs.TabStop = True
        '
        'chkShowGridlines
        '
        Me.chkShowGridlines.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowGridlines.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowGridlines.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowGridlines.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowGridlines.Location = New System.Drawing.Point(104, 322)
        Me.chkShowGridlines.Name = "chkShowGridlines"
        Me.chkShowGridlines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowGridlines.Size = New System.Drawing.Size(161, 25)
        Me.chkShowGridlines.TabIndex = 6
        Me.chkShowGridlines.Text = "Show Gridlines"
        Me.chkShowGridlines.UseVisualStyleBackColor = False
        '
        'txtSQL
        '
        Me.txtSQL.AcceptsReturn = True
        Me.txtSQL.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtSQL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSQL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSQL.Location = New System.Drawing.Point(0, 234)
        Me.txtSQL.MaxLength = 0
        Me.txtSQL.Multiline = True
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.ReadOnly = True
        Me.txtSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSQL.Size = New System.Drawing.Size(545, 81)
        Me.txtSQL.TabIndex = 4
        Me.txtSQL.Visible = False
        '
        'chkShowSQL
        '
        Me.chkShowSQL.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowSQL.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowSQL.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowSQL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowSQL.Location = New System.Drawing.Point(8, 322)
        Me.chkShowSQL.Name = "chkShowSQL"
        Me.chkShowSQL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowSQL.Size = New System.Drawing.Size(97, 25)
        Me.chkShowSQL.TabIndex = 3
        Me.chkShowSQL.Text = "Show SQL"
        Me.chkShowSQL.UseVisualStyleBackColor = False
        '
        'cmdApply
        '
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApply.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(336, 322)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdApply.Size = New System.Drawing.Size(97, 25)
        Me.cmdApply.TabIndex = 2
        Me.cmdApply.Text = "&Apply"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdExit.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(440, 322)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(97, 25)
        Me.cmdExit.TabIndex = 1
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'frmJoin
        '
        Me.AcceptButton = Me.cmdApply
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdExit
        Me.ClientSize = New System.Drawing.Size(547, 642)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdAddTable)
        Me.Controls.Add(Me.vsbERs)
        Me.Controls.Add(Me.fraERsHolder)
        Me.Controls.Add(Me.hsbERs)
        Me.Controls.Add(Me.chkShowGridlines)
        Me.Controls.Add(Me.txtSQL)
        Me.Controls.Add(Me.chkShowSQL)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmJoin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Graphical Join Tool"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.fraERsHolder.ResumeLayout(False)
        Me.picERs.ResumeLayout(False)
        CType(Me.cmdDrag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdJoinLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdJoinRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lnJoin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lvwTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.shpJoinLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.shpJoinRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
