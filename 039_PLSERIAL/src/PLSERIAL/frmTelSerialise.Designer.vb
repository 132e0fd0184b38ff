Namespace PLSERIAL
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTelSerialise
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Public WithEvents chkGENIEEnabled As System.Windows.Forms.CheckBox
	Public WithEvents chkSAASEnabled As System.Windows.Forms.CheckBox
	Public WithEvents chkETLEnabled As System.Windows.Forms.CheckBox
	Public WithEvents chkOLAPModule As System.Windows.Forms.CheckBox
	Public WithEvents chkSecurityModule As System.Windows.Forms.CheckBox
	Public WithEvents txtLicCount As System.Windows.Forms.TextBox
	Public WithEvents txtPR1LicCount As System.Windows.Forms.TextBox
	Public WithEvents txtCOMLicCount As System.Windows.Forms.TextBox
	Public WithEvents txtStdLicCount As System.Windows.Forms.TextBox
	Public WithEvents txtRMNGLicCount As System.Windows.Forms.TextBox
	Public WithEvents Line2 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents lblLicCount As System.Windows.Forms.Label
	Public WithEvents lblPR1LicCount As System.Windows.Forms.Label
	Public WithEvents lblCOMLicCount As System.Windows.Forms.Label
	Public WithEvents lblStdLicCount As System.Windows.Forms.Label
	Public WithEvents lblRMNGLicCount As System.Windows.Forms.Label
	Public WithEvents fraLics As System.Windows.Forms.GroupBox
	Public WithEvents txtCheck As System.Windows.Forms.TextBox
	Public WithEvents txtGUID As System.Windows.Forms.TextBox
	Public WithEvents txtPinCode As System.Windows.Forms.TextBox
	Public WithEvents lblCheck As System.Windows.Forms.Label
	Public WithEvents lblGUID As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblPin As System.Windows.Forms.Label
	Public WithEvents fraResponse As System.Windows.Forms.GroupBox
	Public WithEvents txtPLDongleVersion As System.Windows.Forms.TextBox
	Public WithEvents txtDate As System.Windows.Forms.TextBox
	Public WithEvents txtPLSerialVersion As System.Windows.Forms.TextBox
	Public WithEvents txtBindCode As System.Windows.Forms.TextBox
	Public WithEvents lblPLDongleVer As System.Windows.Forms.Label
	Public WithEvents lblDate As System.Windows.Forms.Label
	Public WithEvents lblBindCode As System.Windows.Forms.Label
	Public WithEvents lblDLLVersion As System.Windows.Forms.Label
	Public WithEvents fraCall As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents lblStep1 As System.Windows.Forms.Label
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTelSerialise))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.fraResponse = New System.Windows.Forms.GroupBox()
        Me.chkGENIEEnabled = New System.Windows.Forms.CheckBox()
        Me.chkSAASEnabled = New System.Windows.Forms.CheckBox()
        Me.chkETLEnabled = New System.Windows.Forms.CheckBox()
        Me.chkOLAPModule = New System.Windows.Forms.CheckBox()
        Me.chkSecurityModule = New System.Windows.Forms.CheckBox()
        Me.fraLics = New System.Windows.Forms.GroupBox()
        Me.txtLicCount = New System.Windows.Forms.TextBox()
        Me.txtPR1LicCount = New System.Windows.Forms.TextBox()
        Me.txtCOMLicCount = New System.Windows.Forms.TextBox()
        Me.txtStdLicCount = New System.Windows.Forms.TextBox()
        Me.txtRMNGLicCount = New System.Windows.Forms.TextBox()
        Me.Line2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.lblLicCount = New System.Windows.Forms.Label()
        Me.lblPR1LicCount = New System.Windows.Forms.Label()
        Me.lblCOMLicCount = New System.Windows.Forms.Label()
        Me.lblStdLicCount = New System.Windows.Forms.Label()
        Me.lblRMNGLicCount = New System.Windows.Forms.Label()
        Me.txtCheck = New System.Windows.Forms.TextBox()
        Me.txtGUID = New System.Windows.Forms.TextBox()
        Me.txtPinCode = New System.Windows.Forms.TextBox()
        Me.lblCheck = New System.Windows.Forms.Label()
        Me.lblGUID = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblPin = New System.Windows.Forms.Label()
        Me.fraCall = New System.Windows.Forms.GroupBox()
        Me.txtPLDongleVersion = New System.Windows.Forms.TextBox()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.txtPLSerialVersion = New System.Windows.Forms.TextBox()
        Me.txtBindCode = New System.Windows.Forms.TextBox()
        Me.lblPLDongleVer = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblBindCode = New System.Windows.Forms.Label()
        Me.lblDLLVersion = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblStep1 = New System.Windows.Forms.Label()
        Me.fraResponse.SuspendLayout()
        Me.fraLics.SuspendLayout()
        Me.fraCall.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.Line2, Me.Line1})
        '
        'fraResponse
        '
        Me.fraResponse.BackColor = System.Drawing.SystemColors.Control
        Me.fraResponse.Controls.Add(Me.chkGENIEEnabled)
        Me.fraResponse.Controls.Add(Me.chkSAASEnabled)
        Me.fraResponse.Controls.Add(Me.chkETLEnabled)
        Me.fraResponse.Controls.Add(Me.chkOLAPModule)
        Me.fraResponse.Controls.Add(Me.chkSecurityModule)
        Me.fraResponse.Controls.Add(Me.fraLics)
        Me.fraResponse.Controls.Add(Me.txtCheck)
        Me.fraResponse.Controls.Add(Me.txtGUID)
        Me.fraResponse.Controls.Add(Me.txtPinCode)
        Me.fraResponse.Controls.Add(Me.lblCheck)
        Me.fraResponse.Controls.Add(Me.lblGUID)
        Me.fraResponse.Controls.Add(Me.Label1)
        Me.fraResponse.Controls.Add(Me.lblPin)
        Me.fraResponse.Enabled = True
        Me.fraResponse.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraResponse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraResponse.Location = New System.Drawing.Point(8, 265)
        Me.fraResponse.Name = "fraResponse"
        Me.fraResponse.Padding = New System.Windows.Forms.Padding(0)
        Me.fraResponse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraResponse.Size = New System.Drawing.Size(441, 213)
        Me.fraResponse.TabIndex = 12
        Me.fraResponse.Visible = True
        '
        'chkGENIEEnabled
        '
        Me.chkGENIEEnabled.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkGENIEEnabled.BackColor = System.Drawing.SystemColors.Control
        Me.chkGENIEEnabled.CausesValidation = True
        Me.chkGENIEEnabled.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkGENIEEnabled.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkGENIEEnabled.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkGENIEEnabled.Enabled = True
        Me.chkGENIEEnabled.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkGENIEEnabled.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGENIEEnabled.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkGENIEEnabled.Location = New System.Drawing.Point(8, 192)
        Me.chkGENIEEnabled.Name = "chkGENIEEnabled"
        Me.chkGENIEEnabled.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkGENIEEnabled.Size = New System.Drawing.Size(113, 17)
        Me.chkGENIEEnabled.TabIndex = 40
        Me.chkGENIEEnabled.TabStop = True
        Me.chkGENIEEnabled.Text = "GENIE Enabled"
        Me.chkGENIEEnabled.Visible = True
        '
        'chkSAASEnabled
        '
        Me.chkSAASEnabled.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkSAASEnabled.BackColor = System.Drawing.SystemColors.Control
        Me.chkSAASEnabled.CausesValidation = True
        Me.chkSAASEnabled.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSAASEnabled.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkSAASEnabled.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSAASEnabled.Enabled = True
        Me.chkSAASEnabled.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkSAASEnabled.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSAASEnabled.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSAASEnabled.Location = New System.Drawing.Point(136, 168)
        Me.chkSAASEnabled.Name = "chkSAASEnabled"
        Me.chkSAASEnabled.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSAASEnabled.Size = New System.Drawing.Size(113, 17)
        Me.chkSAASEnabled.TabIndex = 39
        Me.chkSAASEnabled.TabStop = True
        Me.chkSAASEnabled.Text = "SAAS Enabled"
        Me.chkSAASEnabled.Visible = True
        '
        'chkETLEnabled
        '
        Me.chkETLEnabled.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkETLEnabled.BackColor = System.Drawing.SystemColors.Control
        Me.chkETLEnabled.CausesValidation = True
        Me.chkETLEnabled.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkETLEnabled.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkETLEnabled.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkETLEnabled.Enabled = True
        Me.chkETLEnabled.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkETLEnabled.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkETLEnabled.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkETLEnabled.Location = New System.Drawing.Point(8, 168)
        Me.chkETLEnabled.Name = "chkETLEnabled"
        Me.chkETLEnabled.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkETLEnabled.Size = New System.Drawing.Size(113, 17)
        Me.chkETLEnabled.TabIndex = 38
        Me.chkETLEnabled.TabStop = True
        Me.chkETLEnabled.Text = "ETL Enabled"
        Me.chkETLEnabled.Visible = True
        '
        'chkOLAPModule
        '
        Me.chkOLAPModule.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkOLAPModule.BackColor = System.Drawing.SystemColors.Control
        Me.chkOLAPModule.CausesValidation = True
        Me.chkOLAPModule.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOLAPModule.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkOLAPModule.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkOLAPModule.Enabled = True
        Me.chkOLAPModule.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkOLAPModule.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOLAPModule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkOLAPModule.Location = New System.Drawing.Point(136, 144)
        Me.chkOLAPModule.Name = "chkOLAPModule"
        Me.chkOLAPModule.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkOLAPModule.Size = New System.Drawing.Size(113, 17)
        Me.chkOLAPModule.TabIndex = 37
        Me.chkOLAPModule.TabStop = True
        Me.chkOLAPModule.Text = "OLAP Module On"
        Me.chkOLAPModule.Visible = False
        '
        'chkSecurityModule
        '
        Me.chkSecurityModule.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkSecurityModule.BackColor = System.Drawing.SystemColors.Control
        Me.chkSecurityModule.CausesValidation = True
        Me.chkSecurityModule.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSecurityModule.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkSecurityModule.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSecurityModule.Enabled = True
        Me.chkSecurityModule.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkSecurityModule.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSecurityModule.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSecurityModule.Location = New System.Drawing.Point(8, 144)
        Me.chkSecurityModule.Name = "chkSecurityModule"
        Me.chkSecurityModule.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSecurityModule.Size = New System.Drawing.Size(113, 17)
        Me.chkSecurityModule.TabIndex = 36
        Me.chkSecurityModule.TabStop = True
        Me.chkSecurityModule.Text = "Security Module On"
        Me.chkSecurityModule.Visible = True
        '
        'fraLics
        '
        Me.fraLics.BackColor = System.Drawing.SystemColors.Control
        Me.fraLics.Controls.Add(Me.txtLicCount)
        Me.fraLics.Controls.Add(Me.txtPR1LicCount)
        Me.fraLics.Controls.Add(Me.txtCOMLicCount)
        Me.fraLics.Controls.Add(Me.txtStdLicCount)
        Me.fraLics.Controls.Add(Me.txtRMNGLicCount)
        Me.fraLics.Controls.Add(Me.lblLicCount)
        Me.fraLics.Controls.Add(Me.lblPR1LicCount)
        Me.fraLics.Controls.Add(Me.lblCOMLicCount)
        Me.fraLics.Controls.Add(Me.lblStdLicCount)
        Me.fraLics.Controls.Add(Me.lblRMNGLicCount)
        Me.fraLics.Controls.Add(Me.ShapeContainer1)
        Me.fraLics.Enabled = True
        Me.fraLics.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLics.Location = New System.Drawing.Point(288, 16)
        Me.fraLics.Name = "fraLics"
        Me.fraLics.Padding = New System.Windows.Forms.Padding(0)
        Me.fraLics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLics.Size = New System.Drawing.Size(145, 169)
        Me.fraLics.TabIndex = 25
        Me.fraLics.Text = "Licenses"
        Me.fraLics.Visible = True
        '
        'txtLicCount
        '
        Me.txtLicCount.AcceptsReturn = True
        Me.txtLicCount.AutoSize = False
        Me.txtLicCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtLicCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtLicCount.CausesValidation = True
        Me.txtLicCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLicCount.Enabled = True
        Me.txtLicCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLicCount.HideSelection = True
        Me.txtLicCount.Location = New System.Drawing.Point(96, 16)
        Me.txtLicCount.MaxLength = 0
        Me.txtLicCount.Multiline = False
        Me.txtLicCount.Name = "txtLicCount"
        Me.txtLicCount.ReadOnly = False
        Me.txtLicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLicCount.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtLicCount.Size = New System.Drawing.Size(33, 19)
        Me.txtLicCount.TabIndex = 34
        Me.txtLicCount.TabStop = True
        Me.txtLicCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtLicCount.Visible = True
        '
        'txtPR1LicCount
        '
        Me.txtPR1LicCount.AcceptsReturn = True
        Me.txtPR1LicCount.AutoSize = False
        Me.txtPR1LicCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtPR1LicCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPR1LicCount.CausesValidation = True
        Me.txtPR1LicCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPR1LicCount.Enabled = True
        Me.txtPR1LicCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPR1LicCount.HideSelection = True
        Me.txtPR1LicCount.Location = New System.Drawing.Point(96, 120)
        Me.txtPR1LicCount.MaxLength = 0
        Me.txtPR1LicCount.Multiline = False
        Me.txtPR1LicCount.Name = "txtPR1LicCount"
        Me.txtPR1LicCount.ReadOnly = False
        Me.txtPR1LicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPR1LicCount.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtPR1LicCount.Size = New System.Drawing.Size(33, 19)
        Me.txtPR1LicCount.TabIndex = 29
        Me.txtPR1LicCount.TabStop = True
        Me.txtPR1LicCount.Text = "0"
        Me.txtPR1LicCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPR1LicCount.Visible = True
        '
        'txtCOMLicCount
        '
        Me.txtCOMLicCount.AcceptsReturn = True
        Me.txtCOMLicCount.AutoSize = False
        Me.txtCOMLicCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtCOMLicCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtCOMLicCount.CausesValidation = True
        Me.txtCOMLicCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCOMLicCount.Enabled = True
        Me.txtCOMLicCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCOMLicCount.HideSelection = True
        Me.txtCOMLicCount.Location = New System.Drawing.Point(96, 96)
        Me.txtCOMLicCount.MaxLength = 0
        Me.txtCOMLicCount.Multiline = False
        Me.txtCOMLicCount.Name = "txtCOMLicCount"
        Me.txtCOMLicCount.ReadOnly = False
        Me.txtCOMLicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCOMLicCount.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtCOMLicCount.Size = New System.Drawing.Size(33, 19)
        Me.txtCOMLicCount.TabIndex = 28
        Me.txtCOMLicCount.TabStop = True
        Me.txtCOMLicCount.Text = "0"
        Me.txtCOMLicCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtCOMLicCount.Visible = True
        '
        'txtStdLicCount
        '
        Me.txtStdLicCount.AcceptsReturn = True
        Me.txtStdLicCount.AutoSize = False
        Me.txtStdLicCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtStdLicCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtStdLicCount.CausesValidation = True
        Me.txtStdLicCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStdLicCount.Enabled = True
        Me.txtStdLicCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStdLicCount.HideSelection = True
        Me.txtStdLicCount.Location = New System.Drawing.Point(96, 48)
        Me.txtStdLicCount.MaxLength = 0
        Me.txtStdLicCount.Multiline = False
        Me.txtStdLicCount.Name = "txtStdLicCount"
        Me.txtStdLicCount.ReadOnly = True
        Me.txtStdLicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStdLicCount.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtStdLicCount.Size = New System.Drawing.Size(33, 19)
        Me.txtStdLicCount.TabIndex = 27
        Me.txtStdLicCount.TabStop = True
        Me.txtStdLicCount.Text = "0"
        Me.txtStdLicCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtStdLicCount.Visible = True
        '
        'txtRMNGLicCount
        '
        Me.txtRMNGLicCount.AcceptsReturn = True
        Me.txtRMNGLicCount.AutoSize = False
        Me.txtRMNGLicCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtRMNGLicCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtRMNGLicCount.CausesValidation = True
        Me.txtRMNGLicCount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRMNGLicCount.Enabled = True
        Me.txtRMNGLicCount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRMNGLicCount.HideSelection = True
        Me.txtRMNGLicCount.Location = New System.Drawing.Point(96, 72)
        Me.txtRMNGLicCount.MaxLength = 0
        Me.txtRMNGLicCount.Multiline = False
        Me.txtRMNGLicCount.Name = "txtRMNGLicCount"
        Me.txtRMNGLicCount.ReadOnly = False
        Me.txtRMNGLicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRMNGLicCount.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtRMNGLicCount.Size = New System.Drawing.Size(33, 19)
        Me.txtRMNGLicCount.TabIndex = 26
        Me.txtRMNGLicCount.TabStop = True
        Me.txtRMNGLicCount.Text = "0"
        Me.txtRMNGLicCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtRMNGLicCount.Visible = True
        '
        'Line2
        '
        Me.Line2.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line2.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.Line2.BorderWidth = 1
        Me.Line2.Name = "Line2"
        Me.Line2.Visible = True
        Me.Line2.X1 = 8
        Me.Line2.X2 = 88
        Me.Line2.Y1 = 27
        Me.Line2.Y2 = 27
        '
        'Line1
        '
        Me.Line1.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line1.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.Line1.BorderWidth = 1
        Me.Line1.Name = "Line1"
        Me.Line1.Visible = True
        Me.Line1.X1 = 96
        Me.Line1.X2 = 128
        Me.Line1.Y1 = 27
        Me.Line1.Y2 = 27
        '
        'lblLicCount
        '
        Me.lblLicCount.AutoSize = True
        Me.lblLicCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblLicCount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblLicCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLicCount.Enabled = True
        Me.lblLicCount.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLicCount.Location = New System.Drawing.Point(8, 24)
        Me.lblLicCount.Name = "lblLicCount"
        Me.lblLicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLicCount.Size = New System.Drawing.Size(24, 13)
        Me.lblLicCount.TabIndex = 35
        Me.lblLicCount.Text = "Total"
        Me.lblLicCount.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblLicCount.UseMnemonic = True
        Me.lblLicCount.Visible = True
        '
        'lblPR1LicCount
        '
        Me.lblPR1LicCount.AutoSize = True
        Me.lblPR1LicCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblPR1LicCount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPR1LicCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPR1LicCount.Enabled = True
        Me.lblPR1LicCount.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPR1LicCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPR1LicCount.Location = New System.Drawing.Point(8, 120)
        Me.lblPR1LicCount.Name = "lblPR1LicCount"
        Me.lblPR1LicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPR1LicCount.Size = New System.Drawing.Size(67, 13)
        Me.lblPR1LicCount.TabIndex = 33
        Me.lblPR1LicCount.Text = "Report Viewer"
        Me.lblPR1LicCount.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblPR1LicCount.UseMnemonic = True
        Me.lblPR1LicCount.Visible = True
        '
        'lblCOMLicCount
        '
        Me.lblCOMLicCount.AutoSize = True
        Me.lblCOMLicCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblCOMLicCount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCOMLicCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCOMLicCount.Enabled = True
        Me.lblCOMLicCount.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOMLicCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCOMLicCount.Location = New System.Drawing.Point(8, 96)
        Me.lblCOMLicCount.Name = "lblCOMLicCount"
        Me.lblCOMLicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCOMLicCount.Size = New System.Drawing.Size(74, 13)
        Me.lblCOMLicCount.TabIndex = 32
        Me.lblCOMLicCount.Text = "Request Server"
        Me.lblCOMLicCount.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCOMLicCount.UseMnemonic = True
        Me.lblCOMLicCount.Visible = True
        '
        'lblStdLicCount
        '
        Me.lblStdLicCount.AutoSize = True
        Me.lblStdLicCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblStdLicCount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblStdLicCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStdLicCount.Enabled = True
        Me.lblStdLicCount.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStdLicCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStdLicCount.Location = New System.Drawing.Point(8, 48)
        Me.lblStdLicCount.Name = "lblStdLicCount"
        Me.lblStdLicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStdLicCount.Size = New System.Drawing.Size(60, 13)
        Me.lblStdLicCount.TabIndex = 31
        Me.lblStdLicCount.Text = "Administrator"
        Me.lblStdLicCount.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblStdLicCount.UseMnemonic = True
        Me.lblStdLicCount.Visible = True
        '
        'lblRMNGLicCount
        '
        Me.lblRMNGLicCount.AutoSize = True
        Me.lblRMNGLicCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblRMNGLicCount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblRMNGLicCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRMNGLicCount.Enabled = True
        Me.lblRMNGLicCount.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRMNGLicCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRMNGLicCount.Location = New System.Drawing.Point(8, 72)
        Me.lblRMNGLicCount.Name = "lblRMNGLicCount"
        Me.lblRMNGLicCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRMNGLicCount.Size = New System.Drawing.Size(77, 13)
        Me.lblRMNGLicCount.TabIndex = 30
        Me.lblRMNGLicCount.Text = "Report Manager"
        Me.lblRMNGLicCount.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblRMNGLicCount.UseMnemonic = True
        Me.lblRMNGLicCount.Visible = True
        '
        'txtCheck
        '
        Me.txtCheck.AcceptsReturn = True
        Me.txtCheck.AutoSize = False
        Me.txtCheck.BackColor = System.Drawing.SystemColors.Window
        Me.txtCheck.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtCheck.CausesValidation = True
        Me.txtCheck.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCheck.Enabled = True
        Me.txtCheck.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCheck.HideSelection = True
        Me.txtCheck.Location = New System.Drawing.Point(8, 112)
        Me.txtCheck.MaxLength = 0
        Me.txtCheck.Multiline = False
        Me.txtCheck.Name = "txtCheck"
        Me.txtCheck.ReadOnly = False
        Me.txtCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCheck.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtCheck.Size = New System.Drawing.Size(273, 19)
        Me.txtCheck.TabIndex = 23
        Me.txtCheck.TabStop = True
        Me.txtCheck.Text = "0"
        Me.txtCheck.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtCheck.Visible = True
        '
        'txtGUID
        '
        Me.txtGUID.AcceptsReturn = True
        Me.txtGUID.AutoSize = False
        Me.txtGUID.BackColor = System.Drawing.SystemColors.Window
        Me.txtGUID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtGUID.CausesValidation = True
        Me.txtGUID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGUID.Enabled = True
        Me.txtGUID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGUID.HideSelection = True
        Me.txtGUID.Location = New System.Drawing.Point(8, 32)
        Me.txtGUID.MaxLength = 0
        Me.txtGUID.Multiline = False
        Me.txtGUID.Name = "txtGUID"
        Me.txtGUID.ReadOnly = False
        Me.txtGUID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGUID.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtGUID.Size = New System.Drawing.Size(273, 19)
        Me.txtGUID.TabIndex = 5
        Me.txtGUID.TabStop = True
        Me.txtGUID.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtGUID.Visible = True
        '
        'txtPinCode
        '
        Me.txtPinCode.AcceptsReturn = True
        Me.txtPinCode.AutoSize = False
        Me.txtPinCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtPinCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPinCode.CausesValidation = True
        Me.txtPinCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPinCode.Enabled = True
        Me.txtPinCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPinCode.HideSelection = True
        Me.txtPinCode.Location = New System.Drawing.Point(8, 72)
        Me.txtPinCode.MaxLength = 0
        Me.txtPinCode.Multiline = False
        Me.txtPinCode.Name = "txtPinCode"
        Me.txtPinCode.ReadOnly = False
        Me.txtPinCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPinCode.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtPinCode.Size = New System.Drawing.Size(273, 19)
        Me.txtPinCode.TabIndex = 6
        Me.txtPinCode.TabStop = True
        Me.txtPinCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPinCode.Visible = True
        '
        'lblCheck
        '
        Me.lblCheck.AutoSize = True
        Me.lblCheck.BackColor = System.Drawing.SystemColors.Control
        Me.lblCheck.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCheck.Enabled = True
        Me.lblCheck.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCheck.Location = New System.Drawing.Point(8, 96)
        Me.lblCheck.Name = "lblCheck"
        Me.lblCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCheck.Size = New System.Drawing.Size(55, 13)
        Me.lblCheck.TabIndex = 24
        Me.lblCheck.Text = "Check Sum"
        Me.lblCheck.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCheck.UseMnemonic = True
        Me.lblCheck.Visible = True
        '
        'lblGUID
        '
        Me.lblGUID.AutoSize = True
        Me.lblGUID.BackColor = System.Drawing.SystemColors.Control
        Me.lblGUID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblGUID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGUID.Enabled = True
        Me.lblGUID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGUID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGUID.Location = New System.Drawing.Point(8, 16)
        Me.lblGUID.Name = "lblGUID"
        Me.lblGUID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGUID.Size = New System.Drawing.Size(65, 13)
        Me.lblGUID.TabIndex = 17
        Me.lblGUID.Text = "Product Code"
        Me.lblGUID.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblGUID.UseMnemonic = True
        Me.lblGUID.Visible = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Enabled = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(32, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Licenses"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.UseMnemonic = True
        Me.Label1.Visible = True
        '
        'lblPin
        '
        Me.lblPin.AutoSize = True
        Me.lblPin.BackColor = System.Drawing.SystemColors.Control
        Me.lblPin.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPin.Enabled = True
        Me.lblPin.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPin.Location = New System.Drawing.Point(8, 56)
        Me.lblPin.Name = "lblPin"
        Me.lblPin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPin.Size = New System.Drawing.Size(46, 13)
        Me.lblPin.TabIndex = 15
        Me.lblPin.Text = "PIN Code"
        Me.lblPin.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblPin.UseMnemonic = True
        Me.lblPin.Visible = True
        '
        'fraCall
        '
        Me.fraCall.BackColor = System.Drawing.SystemColors.Control
        Me.fraCall.Controls.Add(Me.txtPLDongleVersion)
        Me.fraCall.Controls.Add(Me.txtDate)
        Me.fraCall.Controls.Add(Me.txtPLSerialVersion)
        Me.fraCall.Controls.Add(Me.txtBindCode)
        Me.fraCall.Controls.Add(Me.lblPLDongleVer)
        Me.fraCall.Controls.Add(Me.lblDate)
        Me.fraCall.Controls.Add(Me.lblBindCode)
        Me.fraCall.Controls.Add(Me.lblDLLVersion)
        Me.fraCall.Enabled = True
        Me.fraCall.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCall.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCall.Location = New System.Drawing.Point(8, 136)
        Me.fraCall.Name = "fraCall"
        Me.fraCall.Padding = New System.Windows.Forms.Padding(0)
        Me.fraCall.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCall.Size = New System.Drawing.Size(441, 105)
        Me.fraCall.TabIndex = 8
        Me.fraCall.Visible = True
        '
        'txtPLDongleVersion
        '
        Me.txtPLDongleVersion.AcceptsReturn = True
        Me.txtPLDongleVersion.AutoSize = False
        Me.txtPLDongleVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPLDongleVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPLDongleVersion.CausesValidation = True
        Me.txtPLDongleVersion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPLDongleVersion.Enabled = True
        Me.txtPLDongleVersion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPLDongleVersion.HideSelection = True
        Me.txtPLDongleVersion.Location = New System.Drawing.Point(216, 72)
        Me.txtPLDongleVersion.MaxLength = 0
        Me.txtPLDongleVersion.Multiline = False
        Me.txtPLDongleVersion.Name = "txtPLDongleVersion"
        Me.txtPLDongleVersion.ReadOnly = True
        Me.txtPLDongleVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPLDongleVersion.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtPLDongleVersion.Size = New System.Drawing.Size(217, 19)
        Me.txtPLDongleVersion.TabIndex = 4
        Me.txtPLDongleVersion.TabStop = True
        Me.txtPLDongleVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPLDongleVersion.Visible = True
        '
        'txtDate
        '
        Me.txtDate.AcceptsReturn = True
        Me.txtDate.AutoSize = False
        Me.txtDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtDate.CausesValidation = True
        Me.txtDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDate.Enabled = True
        Me.txtDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDate.HideSelection = True
        Me.txtDate.Location = New System.Drawing.Point(8, 72)
        Me.txtDate.MaxLength = 0
        Me.txtDate.Multiline = False
        Me.txtDate.Name = "txtDate"
        Me.txtDate.ReadOnly = True
        Me.txtDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDate.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtDate.Size = New System.Drawing.Size(201, 19)
        Me.txtDate.TabIndex = 3
        Me.txtDate.TabStop = True
        Me.txtDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtDate.Visible = True
        '
        'txtPLSerialVersion
        '
        Me.txtPLSerialVersion.AcceptsReturn = True
        Me.txtPLSerialVersion.AutoSize = False
        Me.txtPLSerialVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPLSerialVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPLSerialVersion.CausesValidation = True
        Me.txtPLSerialVersion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPLSerialVersion.Enabled = True
        Me.txtPLSerialVersion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPLSerialVersion.HideSelection = True
        Me.txtPLSerialVersion.Location = New System.Drawing.Point(216, 32)
        Me.txtPLSerialVersion.MaxLength = 0
        Me.txtPLSerialVersion.Multiline = False
        Me.txtPLSerialVersion.Name = "txtPLSerialVersion"
        Me.txtPLSerialVersion.ReadOnly = True
        Me.txtPLSerialVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPLSerialVersion.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtPLSerialVersion.Size = New System.Drawing.Size(217, 19)
        Me.txtPLSerialVersion.TabIndex = 2
        Me.txtPLSerialVersion.TabStop = True
        Me.txtPLSerialVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPLSerialVersion.Visible = True
        '
        'txtBindCode
        '
        Me.txtBindCode.AcceptsReturn = True
        Me.txtBindCode.AutoSize = False
        Me.txtBindCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtBindCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtBindCode.CausesValidation = True
        Me.txtBindCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBindCode.Enabled = True
        Me.txtBindCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBindCode.HideSelection = True
        Me.txtBindCode.Location = New System.Drawing.Point(8, 32)
        Me.txtBindCode.MaxLength = 0
        Me.txtBindCode.Multiline = False
        Me.txtBindCode.Name = "txtBindCode"
        Me.txtBindCode.ReadOnly = True
        Me.txtBindCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBindCode.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtBindCode.Size = New System.Drawing.Size(201, 19)
        Me.txtBindCode.TabIndex = 1
        Me.txtBindCode.TabStop = True
        Me.txtBindCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtBindCode.Visible = True
        '
        'lblPLDongleVer
        '
        Me.lblPLDongleVer.AutoSize = True
        Me.lblPLDongleVer.BackColor = System.Drawing.SystemColors.Control
        Me.lblPLDongleVer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPLDongleVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPLDongleVer.Enabled = True
        Me.lblPLDongleVer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPLDongleVer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPLDongleVer.Location = New System.Drawing.Point(216, 56)
        Me.lblPLDongleVer.Name = "lblPLDongleVer"
        Me.lblPLDongleVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPLDongleVer.Size = New System.Drawing.Size(119, 13)
        Me.lblPLDongleVer.TabIndex = 20
        Me.lblPLDongleVer.Text = "PLDONGLE.DLL Version"
        Me.lblPLDongleVer.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblPLDongleVer.UseMnemonic = True
        Me.lblPLDongleVer.Visible = True
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDate.Enabled = True
        Me.lblDate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDate.Location = New System.Drawing.Point(8, 56)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDate.Size = New System.Drawing.Size(23, 13)
        Me.lblDate.TabIndex = 11
        Me.lblDate.Text = "Date"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDate.UseMnemonic = True
        Me.lblDate.Visible = True
        '
        'lblBindCode
        '
        Me.lblBindCode.AutoSize = True
        Me.lblBindCode.BackColor = System.Drawing.SystemColors.Control
        Me.lblBindCode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblBindCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBindCode.Enabled = True
        Me.lblBindCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBindCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBindCode.Location = New System.Drawing.Point(8, 16)
        Me.lblBindCode.Name = "lblBindCode"
        Me.lblBindCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBindCode.Size = New System.Drawing.Size(80, 13)
        Me.lblBindCode.TabIndex = 10
        Me.lblBindCode.Text = "Verification Code"
        Me.lblBindCode.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblBindCode.UseMnemonic = True
        Me.lblBindCode.Visible = True
        '
        'lblDLLVersion
        '
        Me.lblDLLVersion.AutoSize = True
        Me.lblDLLVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblDLLVersion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDLLVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDLLVersion.Enabled = True
        Me.lblDLLVersion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDLLVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDLLVersion.Location = New System.Drawing.Point(216, 16)
        Me.lblDLLVersion.Name = "lblDLLVersion"
        Me.lblDLLVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDLLVersion.Size = New System.Drawing.Size(112, 13)
        Me.lblDLLVersion.TabIndex = 9
        Me.lblDLLVersion.Text = "PLSERIAL.DLL Version"
        Me.lblDLLVersion.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDLLVersion.UseMnemonic = True
        Me.lblDLLVersion.Visible = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Enabled = True
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(280, 509)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 22)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.TabStop = True
        Me.cmdOK.Text = "OK"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(362, 509)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = False
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Enabled = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(8, 93)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(330, 21)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "Have your serialisation details handy as you will need to supply these"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label7.UseMnemonic = True
        Me.Label7.Visible = True
        '
        'Label6
        '
        Me.Label6.AutoSize = False
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Enabled = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(421, 43)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Step 1. Obtain the latest version of PLDONGLE.DLL from your Contoso Insight VAR"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label6.UseMnemonic = True
        Me.Label6.Visible = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Enabled = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(8, 248)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(366, 18)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Step 4. Enter in the information supplied to you below"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label4.UseMnemonic = True
        Me.Label4.Visible = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Enabled = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(8, 480)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(338, 18)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Step 5. Complete the process by by pressing OK"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label3.UseMnemonic = True
        Me.Label3.Visible = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Enabled = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(8, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(438, 18)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Step 3. When prompted, please supply the following information"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label2.UseMnemonic = True
        Me.Label2.Visible = True
        '
        'lblStep1
        '
        Me.lblStep1.AutoSize = False
        Me.lblStep1.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblStep1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep1.Enabled = True
        Me.lblStep1.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep1.ForeColor = System.Drawing.Color.Blue
        Me.lblStep1.Location = New System.Drawing.Point(8, 56)
        Me.lblStep1.Name = "lblStep1"
        Me.lblStep1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep1.Size = New System.Drawing.Size(421, 43)
        Me.lblStep1.TabIndex = 13
        Me.lblStep1.Text = "Step 2. Call your Contoso Insight VAR and request Telephonic Serialisation"
        Me.lblStep1.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblStep1.UseMnemonic = True
        Me.lblStep1.Visible = True
        '
        'frmTelSerialise
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(458, 545)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraResponse)
        Me.Controls.Add(Me.fraCall)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblStep1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Enabled = True
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = False
        Me.Icon = CType(resources.GetObject("frmTelSerialise.Icon"), System.Drawing.Icon)
        Me.KeyPreview = False
        Me.Location = New System.Drawing.Point(-1, 18)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTelSerialise"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Text = "Telephonic Serialisation"
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.fraResponse.ResumeLayout(False)
        Me.fraLics.ResumeLayout(False)
        Me.fraCall.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region 
End Class
End Namespace
