<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPastelConfig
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents picQuestion As System.Windows.Forms.PictureBox
	Public WithEvents chkShowDetails As System.Windows.Forms.CheckBox
    Public WithEvents _staStatus_Panel1 As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents staStatus As System.Windows.Forms.StatusStrip
	Public WithEvents txtDDFPath As System.Windows.Forms.TextBox
	Public WithEvents cmdDDFFilePath As System.Windows.Forms.Button
	Public WithEvents txtOpenDATPath As System.Windows.Forms.TextBox
	Public WithEvents cmdOpenDATPath As System.Windows.Forms.Button
	Public WithEvents lblDDFPath As System.Windows.Forms.Label
	Public WithEvents lblOpenDATPath As System.Windows.Forms.Label
	Public WithEvents fraPastel As System.Windows.Forms.GroupBox
	Public WithEvents chkPervasiveServer As System.Windows.Forms.CheckBox
	Public WithEvents txtxPVSServer As System.Windows.Forms.TextBox
	Public WithEvents txtUSer As System.Windows.Forms.TextBox
	Public WithEvents txtPswd As System.Windows.Forms.TextBox
	Public WithEvents chkSave As System.Windows.Forms.CheckBox
	Public WithEvents lblEnterUser As System.Windows.Forms.Label
	Public WithEvents imgUser As System.Windows.Forms.PictureBox
	Public WithEvents imgPVSServer As System.Windows.Forms.PictureBox
	Public WithEvents lblPVSServer As System.Windows.Forms.Label
	Public WithEvents lblUser As System.Windows.Forms.Label
	Public WithEvents lblPswd As System.Windows.Forms.Label
	Public WithEvents fraPervasive As System.Windows.Forms.GroupBox
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents lblMessageAdvanced As System.Windows.Forms.Label
	Public WithEvents lblMessage As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPastelConfig))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.picQuestion = New System.Windows.Forms.PictureBox()
        Me.chkShowDetails = New System.Windows.Forms.CheckBox()
        Me.staStatus = New System.Windows.Forms.StatusStrip()
        Me._staStatus_Panel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.fraPastel = New System.Windows.Forms.GroupBox()
        Me.txtDDFPath = New System.Windows.Forms.TextBox()
        Me.cmdDDFFilePath = New System.Windows.Forms.Button()
        Me.txtOpenDATPath = New System.Windows.Forms.TextBox()
        Me.cmdOpenDATPath = New System.Windows.Forms.Button()
        Me.lblDDFPath = New System.Windows.Forms.Label()
        Me.lblOpenDATPath = New System.Windows.Forms.Label()
        Me.fraPervasive = New System.Windows.Forms.GroupBox()
        Me.chkPervasiveServer = New System.Windows.Forms.CheckBox()
        Me.txtxPVSServer = New System.Windows.Forms.TextBox()
        Me.txtUSer = New System.Windows.Forms.TextBox()
        Me.txtPswd = New System.Windows.Forms.TextBox()
        Me.chkSave = New System.Windows.Forms.CheckBox()
        Me.lblEnterUser = New System.Windows.Forms.Label()
        Me.imgUser = New System.Windows.Forms.PictureBox()
        Me.imgPVSServer = New System.Windows.Forms.PictureBox()
        Me.lblPVSServer = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lblPswd = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblMessageAdvanced = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.staStatus.SuspendLayout()
        Me.fraPastel.SuspendLayout()
        Me.fraPervasive.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'picQuestion
        '
        Me.picQuestion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picQuestion.Size = New System.Drawing.Size(33, 25)
        Me.picQuestion.Location = New System.Drawing.Point(8, 24)
        Me.picQuestion.TabIndex = 21
        Me.picQuestion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picQuestion.Dock = System.Windows.Forms.DockStyle.None
        Me.picQuestion.BackColor = System.Drawing.SystemColors.Control
        Me.picQuestion.CausesValidation = True
        Me.picQuestion.Enabled = True
        Me.picQuestion.Cursor = System.Windows.Forms.Cursors.Default
        Me.picQuestion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picQuestion.TabStop = True
        Me.picQuestion.Visible = True
        Me.picQuestion.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picQuestion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.picQuestion.Name = "picQuestion"
        '
        'chkShowDetails
        '
        Me.chkShowDetails.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkShowDetails.Text = "Show Details"
        Me.chkShowDetails.Size = New System.Drawing.Size(89, 13)
        Me.chkShowDetails.Location = New System.Drawing.Point(328, 113)
        Me.chkShowDetails.TabIndex = 2
        Me.chkShowDetails.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowDetails.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkShowDetails.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowDetails.CausesValidation = True
        Me.chkShowDetails.Enabled = True
        Me.chkShowDetails.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkShowDetails.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkShowDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkShowDetails.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkShowDetails.TabStop = True
        Me.chkShowDetails.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkShowDetails.Visible = True
        Me.chkShowDetails.Name = "chkShowDetails"
        '
        'staStatus
        '
        Me.staStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.staStatus.Size = New System.Drawing.Size(437, 20)
        Me.staStatus.Location = New System.Drawing.Point(0, 356)
        Me.staStatus.TabIndex = 19
        Me.staStatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.staStatus.Name = "staStatus"
        '
        '_staStatus_Panel1
        '
        Me._staStatus_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me._staStatus_Panel1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._staStatus_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._staStatus_Panel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me._staStatus_Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me._staStatus_Panel1.Size = New System.Drawing.Size(96, 20)
        Me._staStatus_Panel1.AutoSize = False
        '
        'fraPastel
        '
        Me.fraPastel.Text = "Create Pervasive Database Name [%1]"
        Me.fraPastel.Size = New System.Drawing.Size(417, 113)
        Me.fraPastel.Location = New System.Drawing.Point(8, 241)
        Me.fraPastel.TabIndex = 15
        Me.fraPastel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPastel.BackColor = System.Drawing.SystemColors.Control
        Me.fraPastel.Enabled = True
        Me.fraPastel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPastel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPastel.Visible = True
        Me.fraPastel.Padding = New System.Windows.Forms.Padding(0)
        Me.fraPastel.Name = "fraPastel"
        '
        'txtDDFPath
        '
        Me.txtDDFPath.AutoSize = False
        Me.txtDDFPath.BackColor = System.Drawing.SystemColors.Menu
        Me.txtDDFPath.Size = New System.Drawing.Size(385, 19)
        Me.txtDDFPath.Location = New System.Drawing.Point(8, 40)
        Me.txtDDFPath.ReadOnly = True
        Me.txtDDFPath.TabIndex = 9
        Me.txtDDFPath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDDFPath.AcceptsReturn = True
        Me.txtDDFPath.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtDDFPath.CausesValidation = True
        Me.txtDDFPath.Enabled = True
        Me.txtDDFPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDDFPath.HideSelection = True
        Me.txtDDFPath.MaxLength = 0
        Me.txtDDFPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDDFPath.Multiline = False
        Me.txtDDFPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDDFPath.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtDDFPath.TabStop = True
        Me.txtDDFPath.Visible = True
        Me.txtDDFPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtDDFPath.Name = "txtDDFPath"
        '
        'cmdDDFFilePath
        '
        Me.cmdDDFFilePath.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdDDFFilePath.Text = "..."
        Me.cmdDDFFilePath.Size = New System.Drawing.Size(17, 19)
        Me.cmdDDFFilePath.Location = New System.Drawing.Point(392, 40)
        Me.cmdDDFFilePath.TabIndex = 10
        Me.cmdDDFFilePath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDDFFilePath.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDDFFilePath.CausesValidation = True
        Me.cmdDDFFilePath.Enabled = True
        Me.cmdDDFFilePath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDDFFilePath.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDDFFilePath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDDFFilePath.TabStop = True
        Me.cmdDDFFilePath.Name = "cmdDDFFilePath"
        '
        'txtOpenDATPath
        '
        Me.txtOpenDATPath.AutoSize = False
        Me.txtOpenDATPath.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtOpenDATPath.Enabled = False
        Me.txtOpenDATPath.Size = New System.Drawing.Size(385, 19)
        Me.txtOpenDATPath.Location = New System.Drawing.Point(8, 80)
        Me.txtOpenDATPath.ReadOnly = True
        Me.txtOpenDATPath.TabIndex = 11
        Me.txtOpenDATPath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOpenDATPath.AcceptsReturn = True
        Me.txtOpenDATPath.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtOpenDATPath.CausesValidation = True
        Me.txtOpenDATPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOpenDATPath.HideSelection = True
        Me.txtOpenDATPath.MaxLength = 0
        Me.txtOpenDATPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOpenDATPath.Multiline = False
        Me.txtOpenDATPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOpenDATPath.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtOpenDATPath.TabStop = True
        Me.txtOpenDATPath.Visible = True
        Me.txtOpenDATPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtOpenDATPath.Name = "txtOpenDATPath"
        '
        'cmdOpenDATPath
        '
        Me.cmdOpenDATPath.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOpenDATPath.Text = "..."
        Me.cmdOpenDATPath.Size = New System.Drawing.Size(17, 19)
        Me.cmdOpenDATPath.Location = New System.Drawing.Point(392, 80)
        Me.cmdOpenDATPath.TabIndex = 16
        Me.cmdOpenDATPath.Visible = False
        Me.cmdOpenDATPath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpenDATPath.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenDATPath.CausesValidation = True
        Me.cmdOpenDATPath.Enabled = True
        Me.cmdOpenDATPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpenDATPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpenDATPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpenDATPath.TabStop = True
        Me.cmdOpenDATPath.Name = "cmdOpenDATPath"
        '
        'lblDDFPath
        '
        Me.lblDDFPath.Text = "Pastel DDF File Folder"
        Me.lblDDFPath.Size = New System.Drawing.Size(105, 13)
        Me.lblDDFPath.Location = New System.Drawing.Point(9, 24)
        Me.lblDDFPath.TabIndex = 18
        Me.lblDDFPath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDDFPath.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDDFPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblDDFPath.Enabled = True
        Me.lblDDFPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDDFPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDDFPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDDFPath.UseMnemonic = True
        Me.lblDDFPath.Visible = True
        Me.lblDDFPath.AutoSize = True
        Me.lblDDFPath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDDFPath.Name = "lblDDFPath"
        '
        'lblOpenDATPath
        '
        Me.lblOpenDATPath.Text = "Pastel Company Data Folder"
        Me.lblOpenDATPath.Size = New System.Drawing.Size(134, 13)
        Me.lblOpenDATPath.Location = New System.Drawing.Point(8, 64)
        Me.lblOpenDATPath.TabIndex = 17
        Me.lblOpenDATPath.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOpenDATPath.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblOpenDATPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpenDATPath.Enabled = True
        Me.lblOpenDATPath.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOpenDATPath.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOpenDATPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOpenDATPath.UseMnemonic = True
        Me.lblOpenDATPath.Visible = True
        Me.lblOpenDATPath.AutoSize = True
        Me.lblOpenDATPath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblOpenDATPath.Name = "lblOpenDATPath"
        '
        'fraPervasive
        '
        Me.fraPervasive.Text = "Pervasive Engine Connection Information"
        Me.fraPervasive.Size = New System.Drawing.Size(417, 97)
        Me.fraPervasive.Location = New System.Drawing.Point(8, 137)
        Me.fraPervasive.TabIndex = 5
        Me.fraPervasive.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPervasive.BackColor = System.Drawing.SystemColors.Control
        Me.fraPervasive.Enabled = True
        Me.fraPervasive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPervasive.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPervasive.Visible = True
        Me.fraPervasive.Padding = New System.Windows.Forms.Padding(0)
        Me.fraPervasive.Name = "fraPervasive"
        '
        'chkPervasiveServer
        '
        Me.chkPervasiveServer.Text = "Client/Server Configuration"
        Me.chkPervasiveServer.Enabled = False
        Me.chkPervasiveServer.Size = New System.Drawing.Size(153, 25)
        Me.chkPervasiveServer.Location = New System.Drawing.Point(16, 16)
        Me.chkPervasiveServer.TabIndex = 3
        Me.chkPervasiveServer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPervasiveServer.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkPervasiveServer.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkPervasiveServer.BackColor = System.Drawing.SystemColors.Control
        Me.chkPervasiveServer.CausesValidation = True
        Me.chkPervasiveServer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPervasiveServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPervasiveServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPervasiveServer.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkPervasiveServer.TabStop = True
        Me.chkPervasiveServer.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkPervasiveServer.Visible = True
        Me.chkPervasiveServer.Name = "chkPervasiveServer"
        '
        'txtxPVSServer
        '
        Me.txtxPVSServer.AutoSize = False
        Me.txtxPVSServer.Size = New System.Drawing.Size(153, 19)
        Me.txtxPVSServer.Location = New System.Drawing.Point(16, 64)
        Me.txtxPVSServer.TabIndex = 4
        Me.txtxPVSServer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtxPVSServer.AcceptsReturn = True
        Me.txtxPVSServer.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtxPVSServer.BackColor = System.Drawing.SystemColors.Window
        Me.txtxPVSServer.CausesValidation = True
        Me.txtxPVSServer.Enabled = True
        Me.txtxPVSServer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtxPVSServer.HideSelection = True
        Me.txtxPVSServer.ReadOnly = False
        Me.txtxPVSServer.MaxLength = 0
        Me.txtxPVSServer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtxPVSServer.Multiline = False
        Me.txtxPVSServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtxPVSServer.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtxPVSServer.TabStop = True
        Me.txtxPVSServer.Visible = True
        Me.txtxPVSServer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtxPVSServer.Name = "txtxPVSServer"
        '
        'txtUSer
        '
        Me.txtUSer.AutoSize = False
        Me.txtUSer.Size = New System.Drawing.Size(129, 19)
        Me.txtUSer.Location = New System.Drawing.Point(176, 64)
        Me.txtUSer.TabIndex = 7
        Me.txtUSer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUSer.AcceptsReturn = True
        Me.txtUSer.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtUSer.BackColor = System.Drawing.SystemColors.Window
        Me.txtUSer.CausesValidation = True
        Me.txtUSer.Enabled = True
        Me.txtUSer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUSer.HideSelection = True
        Me.txtUSer.ReadOnly = False
        Me.txtUSer.MaxLength = 0
        Me.txtUSer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUSer.Multiline = False
        Me.txtUSer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUSer.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtUSer.TabStop = True
        Me.txtUSer.Visible = True
        Me.txtUSer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtUSer.Name = "txtUSer"
        '
        'txtPswd
        '
        Me.txtPswd.AutoSize = False
        Me.txtPswd.Size = New System.Drawing.Size(81, 19)
        Me.txtPswd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPswd.Location = New System.Drawing.Point(312, 64)
        Me.txtPswd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPswd.TabIndex = 8
        Me.txtPswd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPswd.AcceptsReturn = True
        Me.txtPswd.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPswd.BackColor = System.Drawing.SystemColors.Window
        Me.txtPswd.CausesValidation = True
        Me.txtPswd.Enabled = True
        Me.txtPswd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPswd.HideSelection = True
        Me.txtPswd.ReadOnly = False
        Me.txtPswd.MaxLength = 0
        Me.txtPswd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPswd.Multiline = False
        Me.txtPswd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPswd.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtPswd.TabStop = True
        Me.txtPswd.Visible = True
        Me.txtPswd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPswd.Name = "txtPswd"
        '
        'chkSave
        '
        Me.chkSave.Text = "Save Username and Password"
        Me.chkSave.Size = New System.Drawing.Size(185, 25)
        Me.chkSave.Location = New System.Drawing.Point(176, 16)
        Me.chkSave.TabIndex = 6
        Me.chkSave.Visible = False
        Me.chkSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSave.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkSave.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkSave.BackColor = System.Drawing.SystemColors.Control
        Me.chkSave.CausesValidation = True
        Me.chkSave.Enabled = True
        Me.chkSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSave.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkSave.TabStop = True
        Me.chkSave.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkSave.Name = "chkSave"
        '
        'lblEnterUser
        '
        Me.lblEnterUser.Text = "Enter User Details"
        Me.lblEnterUser.Size = New System.Drawing.Size(401, 25)
        Me.lblEnterUser.Location = New System.Drawing.Point(16, 96)
        Me.lblEnterUser.TabIndex = 23
        Me.lblEnterUser.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEnterUser.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblEnterUser.BackColor = System.Drawing.SystemColors.Control
        Me.lblEnterUser.Enabled = True
        Me.lblEnterUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEnterUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEnterUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEnterUser.UseMnemonic = True
        Me.lblEnterUser.Visible = True
        Me.lblEnterUser.AutoSize = False
        Me.lblEnterUser.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblEnterUser.Name = "lblEnterUser"
        '
        'imgUser
        '
        Me.imgUser.Size = New System.Drawing.Size(16, 16)
        Me.imgUser.Location = New System.Drawing.Point(179, 44)
        Me.imgUser.Image = CType(resources.GetObject("imgUser.Image"), System.Drawing.Image)
        Me.imgUser.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgUser.Enabled = True
        Me.imgUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgUser.Visible = True
        Me.imgUser.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.imgUser.Name = "imgUser"
        '
        'imgPVSServer
        '
        Me.imgPVSServer.Size = New System.Drawing.Size(16, 16)
        Me.imgPVSServer.Location = New System.Drawing.Point(17, 46)
        Me.imgPVSServer.Image = CType(resources.GetObject("imgPVSServer.Image"), System.Drawing.Image)
        Me.imgPVSServer.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgPVSServer.Enabled = True
        Me.imgPVSServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgPVSServer.Visible = True
        Me.imgPVSServer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.imgPVSServer.Name = "imgPVSServer"
        '
        'lblPVSServer
        '
        Me.lblPVSServer.Text = "Server Machine"
        Me.lblPVSServer.Size = New System.Drawing.Size(75, 13)
        Me.lblPVSServer.Location = New System.Drawing.Point(40, 48)
        Me.lblPVSServer.TabIndex = 14
        Me.lblPVSServer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPVSServer.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblPVSServer.BackColor = System.Drawing.SystemColors.Control
        Me.lblPVSServer.Enabled = True
        Me.lblPVSServer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPVSServer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPVSServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPVSServer.UseMnemonic = True
        Me.lblPVSServer.Visible = True
        Me.lblPVSServer.AutoSize = True
        Me.lblPVSServer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPVSServer.Name = "lblPVSServer"
        '
        'lblUser
        '
        Me.lblUser.Text = "Administrative User"
        Me.lblUser.Size = New System.Drawing.Size(90, 13)
        Me.lblUser.Location = New System.Drawing.Point(200, 48)
        Me.lblUser.TabIndex = 13
        Me.lblUser.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblUser.BackColor = System.Drawing.SystemColors.Control
        Me.lblUser.Enabled = True
        Me.lblUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUser.UseMnemonic = True
        Me.lblUser.Visible = True
        Me.lblUser.AutoSize = True
        Me.lblUser.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblUser.Name = "lblUser"
        '
        'lblPswd
        '
        Me.lblPswd.Text = "Password"
        Me.lblPswd.Size = New System.Drawing.Size(46, 13)
        Me.lblPswd.Location = New System.Drawing.Point(312, 48)
        Me.lblPswd.TabIndex = 12
        Me.lblPswd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPswd.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblPswd.BackColor = System.Drawing.SystemColors.Control
        Me.lblPswd.Enabled = True
        Me.lblPswd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPswd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPswd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPswd.UseMnemonic = True
        Me.lblPswd.Visible = True
        Me.lblPswd.AutoSize = True
        Me.lblPswd.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPswd.Name = "lblPswd"
        '
        'cmdOk
        '
        Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOk.Text = "&Yes"
        Me.AcceptButton = Me.cmdOk
        Me.cmdOk.Size = New System.Drawing.Size(57, 25)
        Me.cmdOk.Location = New System.Drawing.Point(150, 97)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.CausesValidation = True
        Me.cmdOk.Enabled = True
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.TabStop = True
        Me.cmdOk.Name = "cmdOk"
        '
        'cmdCancel
        '
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdCancel
        Me.cmdCancel.Text = "&No"
        Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
        Me.cmdCancel.Location = New System.Drawing.Point(214, 97)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        '
        'lblMessageAdvanced
        '
        Me.lblMessageAdvanced.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMessageAdvanced.Text = "Message Here"
        Me.lblMessageAdvanced.Size = New System.Drawing.Size(425, 41)
        Me.lblMessageAdvanced.Location = New System.Drawing.Point(8, 368)
        Me.lblMessageAdvanced.TabIndex = 22
        Me.lblMessageAdvanced.Visible = False
        Me.lblMessageAdvanced.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessageAdvanced.BackColor = System.Drawing.SystemColors.Control
        Me.lblMessageAdvanced.Enabled = True
        Me.lblMessageAdvanced.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMessageAdvanced.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMessageAdvanced.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMessageAdvanced.UseMnemonic = True
        Me.lblMessageAdvanced.AutoSize = False
        Me.lblMessageAdvanced.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMessageAdvanced.Name = "lblMessageAdvanced"
        '
        'lblMessage
        '
        Me.lblMessage.Text = "Message Here"
        Me.lblMessage.Size = New System.Drawing.Size(369, 76)
        Me.lblMessage.Location = New System.Drawing.Point(48, 8)
        Me.lblMessage.TabIndex = 20
        Me.lblMessage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblMessage.BackColor = System.Drawing.SystemColors.Control
        Me.lblMessage.Enabled = True
        Me.lblMessage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMessage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMessage.UseMnemonic = True
        Me.lblMessage.Visible = True
        Me.lblMessage.AutoSize = False
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMessage.Name = "lblMessage"
        '
        'frmPastelConfig
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Pastel Autoconnection Wizard"
        Me.ClientSize = New System.Drawing.Size(437, 376)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Icon = CType(resources.GetObject("frmPastelConfig.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmPastelConfig"
        Me.Controls.Add(Me.picQuestion)
        Me.Controls.Add(Me.chkShowDetails)
        Me.Controls.Add(Me.staStatus)
        Me.Controls.Add(Me.fraPastel)
        Me.Controls.Add(Me.fraPervasive)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblMessageAdvanced)
        Me.Controls.Add(Me.lblMessage)
        Me.staStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._staStatus_Panel1})
        Me.fraPastel.Controls.Add(Me.txtDDFPath)
        Me.fraPastel.Controls.Add(Me.cmdDDFFilePath)
        Me.fraPastel.Controls.Add(Me.txtOpenDATPath)
        Me.fraPastel.Controls.Add(Me.cmdOpenDATPath)
        Me.fraPastel.Controls.Add(Me.lblDDFPath)
        Me.fraPastel.Controls.Add(Me.lblOpenDATPath)
        Me.fraPervasive.Controls.Add(Me.chkPervasiveServer)
        Me.fraPervasive.Controls.Add(Me.txtxPVSServer)
        Me.fraPervasive.Controls.Add(Me.txtUSer)
        Me.fraPervasive.Controls.Add(Me.txtPswd)
        Me.fraPervasive.Controls.Add(Me.chkSave)
        Me.fraPervasive.Controls.Add(Me.lblEnterUser)
        Me.fraPervasive.Controls.Add(Me.imgUser)
        Me.fraPervasive.Controls.Add(Me.imgPVSServer)
        Me.fraPervasive.Controls.Add(Me.lblPVSServer)
        Me.fraPervasive.Controls.Add(Me.lblUser)
        Me.fraPervasive.Controls.Add(Me.lblPswd)
        Me.staStatus.ResumeLayout(False)
        Me.fraPastel.ResumeLayout(False)
        Me.fraPervasive.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
