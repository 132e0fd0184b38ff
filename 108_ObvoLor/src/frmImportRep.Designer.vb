Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportRep
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
        Form_Initialize_Renamed()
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
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cboTargConn As System.Windows.Forms.ComboBox
	Public WithEvents txtTargConTyp As System.Windows.Forms.TextBox
	Public WithEvents txtTargConn As System.Windows.Forms.TextBox
	Public WithEvents txtSourceConType As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents txtSourceConn As System.Windows.Forms.TextBox
	Public WithEvents cboDestination As System.Windows.Forms.ComboBox
	Public WithEvents txtTemplateSize As System.Windows.Forms.TextBox
	Public WithEvents txtTemplate As System.Windows.Forms.TextBox
	Public WithEvents txtCreateAt As System.Windows.Forms.TextBox
	Public WithEvents txtCreaedBy As System.Windows.Forms.TextBox
	Public WithEvents txtSource As System.Windows.Forms.TextBox
	Public WithEvents txtName As System.Windows.Forms.TextBox
	Public WithEvents Line1 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents lblTargConTyp As System.Windows.Forms.Label
	Public WithEvents lblTargConn As System.Windows.Forms.Label
	Public WithEvents lblSourceConType As System.Windows.Forms.Label
	Public WithEvents lblSourceConn As System.Windows.Forms.Label
	Public WithEvents lblDestination As System.Windows.Forms.Label
	Public WithEvents lblTemplateSize As System.Windows.Forms.Label
	Public WithEvents lblTemplate As System.Windows.Forms.Label
	Public WithEvents lblCreateAt As System.Windows.Forms.Label
	Public WithEvents lblCreatedBy As System.Windows.Forms.Label
	Public WithEvents lblSource As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmImportRep))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cboTargConn = New System.Windows.Forms.ComboBox
        Me.txtTargConTyp = New System.Windows.Forms.TextBox
        Me.txtTargConn = New System.Windows.Forms.TextBox
        Me.txtSourceConType = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtSourceConn = New System.Windows.Forms.TextBox
        Me.cboDestination = New System.Windows.Forms.ComboBox
        Me.txtTemplateSize = New System.Windows.Forms.TextBox
        Me.txtTemplate = New System.Windows.Forms.TextBox
        Me.txtCreateAt = New System.Windows.Forms.TextBox
        Me.txtCreaedBy = New System.Windows.Forms.TextBox
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Line1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.lblTargConTyp = New System.Windows.Forms.Label
        Me.lblTargConn = New System.Windows.Forms.Label
        Me.lblSourceConType = New System.Windows.Forms.Label
        Me.lblSourceConn = New System.Windows.Forms.Label
        Me.lblDestination = New System.Windows.Forms.Label
        Me.lblTemplateSize = New System.Windows.Forms.Label
        Me.lblTemplate = New System.Windows.Forms.Label
        Me.lblCreateAt = New System.Windows.Forms.Label
        Me.lblCreatedBy = New System.Windows.Forms.Label
        Me.lblSource = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmImportRep
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Import Report"
        Me.ClientSize = New System.Drawing.Size(465, 340)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Icon = CType(resources.GetObject("frmImportRep.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmImportRep"
        '
        'cmdAdd
        '
        Me.cmdAdd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAdd.Text = "New"
        Me.cmdAdd.Size = New System.Drawing.Size(73, 22)
        Me.cmdAdd.Location = New System.Drawing.Point(383, 273)
        Me.cmdAdd.TabIndex = 25
        Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.CausesValidation = True
        Me.cmdAdd.Enabled = True
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.TabStop = True
        Me.cmdAdd.Name = "cmdAdd"
        '
        'cboTargConn
        '
        Me.cboTargConn.Size = New System.Drawing.Size(257, 21)
        Me.cboTargConn.Location = New System.Drawing.Point(71, 313)
        Me.cboTargConn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTargConn.TabIndex = 24
        Me.cboTargConn.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTargConn.BackColor = System.Drawing.SystemColors.Window
        Me.cboTargConn.CausesValidation = True
        Me.cboTargConn.Enabled = True
        Me.cboTargConn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboTargConn.IntegralHeight = True
        Me.cboTargConn.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboTargConn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboTargConn.Sorted = False
        Me.cboTargConn.TabStop = True
        Me.cboTargConn.Visible = True
        Me.cboTargConn.Name = "cboTargConn"
        '
        'txtTargConTyp
        '
        Me.txtTargConTyp.AutoSize = False
        Me.txtTargConTyp.BackColor = System.Drawing.SystemColors.Control
        Me.txtTargConTyp.Size = New System.Drawing.Size(257, 19)
        Me.txtTargConTyp.Location = New System.Drawing.Point(199, 249)
        Me.txtTargConTyp.ReadOnly = True
        Me.txtTargConTyp.TabIndex = 23
        Me.txtTargConTyp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTargConTyp.AcceptsReturn = True
        Me.txtTargConTyp.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtTargConTyp.CausesValidation = True
        Me.txtTargConTyp.Enabled = True
        Me.txtTargConTyp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTargConTyp.HideSelection = True
        Me.txtTargConTyp.MaxLength = 0
        Me.txtTargConTyp.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTargConTyp.Multiline = False
        Me.txtTargConTyp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTargConTyp.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtTargConTyp.TabStop = True
        Me.txtTargConTyp.Visible = True
        Me.txtTargConTyp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTargConTyp.Name = "txtTargConTyp"
        '
        'txtTargConn
        '
        Me.txtTargConn.AutoSize = False
        Me.txtTargConn.BackColor = System.Drawing.SystemColors.Control
        Me.txtTargConn.Size = New System.Drawing.Size(257, 19)
        Me.txtTargConn.Location = New System.Drawing.Point(199, 225)
        Me.txtTargConn.ReadOnly = True
        Me.txtTargConn.TabIndex = 21
        Me.txtTargConn.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTargConn.AcceptsReturn = True
        Me.txtTargConn.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtTargConn.CausesValidation = True
        Me.txtTargConn.Enabled = True
        Me.txtTargConn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTargConn.HideSelection = True
        Me.txtTargConn.MaxLength = 0
        Me.txtTargConn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTargConn.Multiline = False
        Me.txtTargConn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTargConn.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtTargConn.TabStop = True
        Me.txtTargConn.Visible = True
        Me.txtTargConn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTargConn.Name = "txtTargConn"
        '
        'txtSourceConType
        '
        Me.txtSourceConType.AutoSize = False
        Me.txtSourceConType.BackColor = System.Drawing.SystemColors.Control
        Me.txtSourceConType.Size = New System.Drawing.Size(257, 19)
        Me.txtSourceConType.Location = New System.Drawing.Point(200, 176)
        Me.txtSourceConType.ReadOnly = True
        Me.txtSourceConType.TabIndex = 19
        Me.txtSourceConType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSourceConType.AcceptsReturn = True
        Me.txtSourceConType.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSourceConType.CausesValidation = True
        Me.txtSourceConType.Enabled = True
        Me.txtSourceConType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSourceConType.HideSelection = True
        Me.txtSourceConType.MaxLength = 0
        Me.txtSourceConType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSourceConType.Multiline = False
        Me.txtSourceConType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSourceConType.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSourceConType.TabStop = True
        Me.txtSourceConType.Visible = True
        Me.txtSourceConType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSourceConType.Name = "txtSourceConType"
        '
        'cmdCancel
        '
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdCancel
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
        Me.cmdCancel.Location = New System.Drawing.Point(367, 305)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdOK
        '
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOK.Text = "&Import"
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Size = New System.Drawing.Size(73, 22)
        Me.cmdOK.Location = New System.Drawing.Point(279, 305)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Enabled = True
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.TabStop = True
        Me.cmdOK.Name = "cmdOK"
        '
        'txtSourceConn
        '
        Me.txtSourceConn.AutoSize = False
        Me.txtSourceConn.BackColor = System.Drawing.SystemColors.Control
        Me.txtSourceConn.Size = New System.Drawing.Size(257, 19)
        Me.txtSourceConn.Location = New System.Drawing.Point(200, 152)
        Me.txtSourceConn.ReadOnly = True
        Me.txtSourceConn.TabIndex = 15
        Me.txtSourceConn.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSourceConn.AcceptsReturn = True
        Me.txtSourceConn.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSourceConn.CausesValidation = True
        Me.txtSourceConn.Enabled = True
        Me.txtSourceConn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSourceConn.HideSelection = True
        Me.txtSourceConn.MaxLength = 0
        Me.txtSourceConn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSourceConn.Multiline = False
        Me.txtSourceConn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSourceConn.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSourceConn.TabStop = True
        Me.txtSourceConn.Visible = True
        Me.txtSourceConn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSourceConn.Name = "txtSourceConn"
        '
        'cboDestination
        '
        Me.cboDestination.Size = New System.Drawing.Size(177, 21)
        Me.cboDestination.Location = New System.Drawing.Point(199, 273)
        Me.cboDestination.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDestination.TabIndex = 13
        Me.cboDestination.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDestination.BackColor = System.Drawing.SystemColors.Window
        Me.cboDestination.CausesValidation = True
        Me.cboDestination.Enabled = True
        Me.cboDestination.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboDestination.IntegralHeight = True
        Me.cboDestination.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboDestination.Sorted = False
        Me.cboDestination.TabStop = True
        Me.cboDestination.Visible = True
        Me.cboDestination.Name = "cboDestination"
        '
        'txtTemplateSize
        '
        Me.txtTemplateSize.AutoSize = False
        Me.txtTemplateSize.BackColor = System.Drawing.SystemColors.Control
        Me.txtTemplateSize.Size = New System.Drawing.Size(257, 19)
        Me.txtTemplateSize.Location = New System.Drawing.Point(200, 128)
        Me.txtTemplateSize.ReadOnly = True
        Me.txtTemplateSize.TabIndex = 11
        Me.txtTemplateSize.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTemplateSize.AcceptsReturn = True
        Me.txtTemplateSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtTemplateSize.CausesValidation = True
        Me.txtTemplateSize.Enabled = True
        Me.txtTemplateSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTemplateSize.HideSelection = True
        Me.txtTemplateSize.MaxLength = 0
        Me.txtTemplateSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTemplateSize.Multiline = False
        Me.txtTemplateSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTemplateSize.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtTemplateSize.TabStop = True
        Me.txtTemplateSize.Visible = True
        Me.txtTemplateSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTemplateSize.Name = "txtTemplateSize"
        '
        'txtTemplate
        '
        Me.txtTemplate.AutoSize = False
        Me.txtTemplate.BackColor = System.Drawing.SystemColors.Control
        Me.txtTemplate.Size = New System.Drawing.Size(257, 19)
        Me.txtTemplate.Location = New System.Drawing.Point(200, 104)
        Me.txtTemplate.ReadOnly = True
        Me.txtTemplate.TabIndex = 9
        Me.txtTemplate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTemplate.AcceptsReturn = True
        Me.txtTemplate.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtTemplate.CausesValidation = True
        Me.txtTemplate.Enabled = True
        Me.txtTemplate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTemplate.HideSelection = True
        Me.txtTemplate.MaxLength = 0
        Me.txtTemplate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTemplate.Multiline = False
        Me.txtTemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTemplate.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtTemplate.TabStop = True
        Me.txtTemplate.Visible = True
        Me.txtTemplate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTemplate.Name = "txtTemplate"
        '
        'txtCreateAt
        '
        Me.txtCreateAt.AutoSize = False
        Me.txtCreateAt.BackColor = System.Drawing.SystemColors.Control
        Me.txtCreateAt.Size = New System.Drawing.Size(257, 19)
        Me.txtCreateAt.Location = New System.Drawing.Point(200, 80)
        Me.txtCreateAt.ReadOnly = True
        Me.txtCreateAt.TabIndex = 7
        Me.txtCreateAt.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCreateAt.AcceptsReturn = True
        Me.txtCreateAt.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtCreateAt.CausesValidation = True
        Me.txtCreateAt.Enabled = True
        Me.txtCreateAt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCreateAt.HideSelection = True
        Me.txtCreateAt.MaxLength = 0
        Me.txtCreateAt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCreateAt.Multiline = False
        Me.txtCreateAt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCreateAt.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtCreateAt.TabStop = True
        Me.txtCreateAt.Visible = True
        Me.txtCreateAt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtCreateAt.Name = "txtCreateAt"
        '
        'txtCreaedBy
        '
        Me.txtCreaedBy.AutoSize = False
        Me.txtCreaedBy.BackColor = System.Drawing.SystemColors.Control
        Me.txtCreaedBy.Size = New System.Drawing.Size(257, 19)
        Me.txtCreaedBy.Location = New System.Drawing.Point(200, 32)
        Me.txtCreaedBy.ReadOnly = True
        Me.txtCreaedBy.TabIndex = 5
        Me.txtCreaedBy.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCreaedBy.AcceptsReturn = True
        Me.txtCreaedBy.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtCreaedBy.CausesValidation = True
        Me.txtCreaedBy.Enabled = True
        Me.txtCreaedBy.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCreaedBy.HideSelection = True
        Me.txtCreaedBy.MaxLength = 0
        Me.txtCreaedBy.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCreaedBy.Multiline = False
        Me.txtCreaedBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCreaedBy.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtCreaedBy.TabStop = True
        Me.txtCreaedBy.Visible = True
        Me.txtCreaedBy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtCreaedBy.Name = "txtCreaedBy"
        '
        'txtSource
        '
        Me.txtSource.AutoSize = False
        Me.txtSource.BackColor = System.Drawing.SystemColors.Control
        Me.txtSource.Size = New System.Drawing.Size(257, 19)
        Me.txtSource.Location = New System.Drawing.Point(200, 56)
        Me.txtSource.ReadOnly = True
        Me.txtSource.TabIndex = 3
        Me.txtSource.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSource.AcceptsReturn = True
        Me.txtSource.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSource.CausesValidation = True
        Me.txtSource.Enabled = True
        Me.txtSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSource.HideSelection = True
        Me.txtSource.MaxLength = 0
        Me.txtSource.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSource.Multiline = False
        Me.txtSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSource.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSource.TabStop = True
        Me.txtSource.Visible = True
        Me.txtSource.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSource.Name = "txtSource"
        '
        'txtName
        '
        Me.txtName.AutoSize = False
        Me.txtName.Size = New System.Drawing.Size(257, 19)
        Me.txtName.Location = New System.Drawing.Point(200, 8)
        Me.txtName.TabIndex = 1
        Me.txtName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.AcceptsReturn = True
        Me.txtName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        Me.txtName.CausesValidation = True
        Me.txtName.Enabled = True
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.HideSelection = True
        Me.txtName.ReadOnly = False
        Me.txtName.MaxLength = 0
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.Multiline = False
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtName.TabStop = True
        Me.txtName.Visible = True
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtName.Name = "txtName"
        '
        'Line1
        '
        Me.Line1.X1 = 10
        Me.Line1.X2 = 450
        Me.Line1.Y1 = 208
        Me.Line1.Y2 = 208
        Me.Line1.BorderColor = System.Drawing.SystemColors.WindowText
        Me.Line1.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.Line1.BorderWidth = 1
        Me.Line1.Visible = True
        Me.Line1.Name = "Line1"
        '
        'lblTargConTyp
        '
        Me.lblTargConTyp.Text = "Target Connection Type:"
        Me.lblTargConTyp.Size = New System.Drawing.Size(118, 13)
        Me.lblTargConTyp.Location = New System.Drawing.Point(7, 249)
        Me.lblTargConTyp.TabIndex = 22
        Me.lblTargConTyp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargConTyp.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTargConTyp.BackColor = System.Drawing.SystemColors.Control
        Me.lblTargConTyp.Enabled = True
        Me.lblTargConTyp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTargConTyp.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTargConTyp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTargConTyp.UseMnemonic = True
        Me.lblTargConTyp.Visible = True
        Me.lblTargConTyp.AutoSize = True
        Me.lblTargConTyp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTargConTyp.Name = "lblTargConTyp"
        '
        'lblTargConn
        '
        Me.lblTargConn.Text = "Target Connection:"
        Me.lblTargConn.Size = New System.Drawing.Size(91, 13)
        Me.lblTargConn.Location = New System.Drawing.Point(7, 225)
        Me.lblTargConn.TabIndex = 20
        Me.lblTargConn.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargConn.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTargConn.BackColor = System.Drawing.SystemColors.Control
        Me.lblTargConn.Enabled = True
        Me.lblTargConn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTargConn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTargConn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTargConn.UseMnemonic = True
        Me.lblTargConn.Visible = True
        Me.lblTargConn.AutoSize = True
        Me.lblTargConn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTargConn.Name = "lblTargConn"
        '
        'lblSourceConType
        '
        Me.lblSourceConType.Text = "Original Connection Type:"
        Me.lblSourceConType.Size = New System.Drawing.Size(122, 13)
        Me.lblSourceConType.Location = New System.Drawing.Point(8, 176)
        Me.lblSourceConType.TabIndex = 18
        Me.lblSourceConType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceConType.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSourceConType.BackColor = System.Drawing.SystemColors.Control
        Me.lblSourceConType.Enabled = True
        Me.lblSourceConType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSourceConType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSourceConType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSourceConType.UseMnemonic = True
        Me.lblSourceConType.Visible = True
        Me.lblSourceConType.AutoSize = True
        Me.lblSourceConType.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSourceConType.Name = "lblSourceConType"
        '
        'lblSourceConn
        '
        Me.lblSourceConn.Text = "Original Connection Name:"
        Me.lblSourceConn.Size = New System.Drawing.Size(126, 13)
        Me.lblSourceConn.Location = New System.Drawing.Point(8, 152)
        Me.lblSourceConn.TabIndex = 14
        Me.lblSourceConn.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceConn.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSourceConn.BackColor = System.Drawing.SystemColors.Control
        Me.lblSourceConn.Enabled = True
        Me.lblSourceConn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSourceConn.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSourceConn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSourceConn.UseMnemonic = True
        Me.lblSourceConn.Visible = True
        Me.lblSourceConn.AutoSize = True
        Me.lblSourceConn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSourceConn.Name = "lblSourceConn"
        '
        'lblDestination
        '
        Me.lblDestination.Text = "Report Destination:"
        Me.lblDestination.Size = New System.Drawing.Size(91, 13)
        Me.lblDestination.Location = New System.Drawing.Point(7, 273)
        Me.lblDestination.TabIndex = 12
        Me.lblDestination.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestination.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDestination.BackColor = System.Drawing.SystemColors.Control
        Me.lblDestination.Enabled = True
        Me.lblDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDestination.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDestination.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDestination.UseMnemonic = True
        Me.lblDestination.Visible = True
        Me.lblDestination.AutoSize = True
        Me.lblDestination.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDestination.Name = "lblDestination"
        '
        'lblTemplateSize
        '
        Me.lblTemplateSize.Text = "Template File Size (bytes):"
        Me.lblTemplateSize.Size = New System.Drawing.Size(123, 13)
        Me.lblTemplateSize.Location = New System.Drawing.Point(8, 128)
        Me.lblTemplateSize.TabIndex = 10
        Me.lblTemplateSize.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTemplateSize.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTemplateSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblTemplateSize.Enabled = True
        Me.lblTemplateSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTemplateSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTemplateSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTemplateSize.UseMnemonic = True
        Me.lblTemplateSize.Visible = True
        Me.lblTemplateSize.AutoSize = True
        Me.lblTemplateSize.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTemplateSize.Name = "lblTemplateSize"
        '
        'lblTemplate
        '
        Me.lblTemplate.Text = "Original Template Name:"
        Me.lblTemplate.Size = New System.Drawing.Size(116, 13)
        Me.lblTemplate.Location = New System.Drawing.Point(8, 104)
        Me.lblTemplate.TabIndex = 8
        Me.lblTemplate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTemplate.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTemplate.BackColor = System.Drawing.SystemColors.Control
        Me.lblTemplate.Enabled = True
        Me.lblTemplate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTemplate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTemplate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTemplate.UseMnemonic = True
        Me.lblTemplate.Visible = True
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTemplate.Name = "lblTemplate"
        '
        'lblCreateAt
        '
        Me.lblCreateAt.Text = "Creation Time:"
        Me.lblCreateAt.Size = New System.Drawing.Size(68, 13)
        Me.lblCreateAt.Location = New System.Drawing.Point(8, 80)
        Me.lblCreateAt.TabIndex = 6
        Me.lblCreateAt.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateAt.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCreateAt.BackColor = System.Drawing.SystemColors.Control
        Me.lblCreateAt.Enabled = True
        Me.lblCreateAt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCreateAt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCreateAt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCreateAt.UseMnemonic = True
        Me.lblCreateAt.Visible = True
        Me.lblCreateAt.AutoSize = True
        Me.lblCreateAt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCreateAt.Name = "lblCreateAt"
        '
        'lblCreatedBy
        '
        Me.lblCreatedBy.Text = "Created By Company:"
        Me.lblCreatedBy.Size = New System.Drawing.Size(102, 13)
        Me.lblCreatedBy.Location = New System.Drawing.Point(8, 32)
        Me.lblCreatedBy.TabIndex = 4
        Me.lblCreatedBy.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreatedBy.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblCreatedBy.BackColor = System.Drawing.SystemColors.Control
        Me.lblCreatedBy.Enabled = True
        Me.lblCreatedBy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCreatedBy.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCreatedBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCreatedBy.UseMnemonic = True
        Me.lblCreatedBy.Visible = True
        Me.lblCreatedBy.AutoSize = True
        Me.lblCreatedBy.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCreatedBy.Name = "lblCreatedBy"
        '
        'lblSource
        '
        Me.lblSource.Text = "Report Container Source:"
        Me.lblSource.Size = New System.Drawing.Size(120, 13)
        Me.lblSource.Location = New System.Drawing.Point(8, 56)
        Me.lblSource.TabIndex = 2
        Me.lblSource.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSource.BackColor = System.Drawing.SystemColors.Control
        Me.lblSource.Enabled = True
        Me.lblSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSource.UseMnemonic = True
        Me.lblSource.Visible = True
        Me.lblSource.AutoSize = True
        Me.lblSource.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSource.Name = "lblSource"
        '
        'lblName
        '
        Me.lblName.Text = "Report Name:"
        Me.lblName.Size = New System.Drawing.Size(66, 13)
        Me.lblName.Location = New System.Drawing.Point(8, 8)
        Me.lblName.TabIndex = 0
        Me.lblName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblName.BackColor = System.Drawing.SystemColors.Control
        Me.lblName.Enabled = True
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblName.UseMnemonic = True
        Me.lblName.Visible = True
        Me.lblName.AutoSize = True
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblName.Name = "lblName"
        '
        'frmImportRep
        '
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cboTargConn)
        Me.Controls.Add(Me.txtTargConTyp)
        Me.Controls.Add(Me.txtTargConn)
        Me.Controls.Add(Me.txtSourceConType)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtSourceConn)
        Me.Controls.Add(Me.cboDestination)
        Me.Controls.Add(Me.txtTemplateSize)
        Me.Controls.Add(Me.txtTemplate)
        Me.Controls.Add(Me.txtCreateAt)
        Me.Controls.Add(Me.txtCreaedBy)
        Me.Controls.Add(Me.txtSource)
        Me.Controls.Add(Me.txtName)
        Me.ShapeContainer1.Shapes.Add(Me.Line1)
        Me.Controls.Add(Me.lblTargConTyp)
        Me.Controls.Add(Me.lblTargConn)
        Me.Controls.Add(Me.lblSourceConType)
        Me.Controls.Add(Me.lblSourceConn)
        Me.Controls.Add(Me.lblDestination)
        Me.Controls.Add(Me.lblTemplateSize)
        Me.Controls.Add(Me.lblTemplate)
        Me.Controls.Add(Me.lblCreateAt)
        Me.Controls.Add(Me.lblCreatedBy)
        Me.Controls.Add(Me.lblSource)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
