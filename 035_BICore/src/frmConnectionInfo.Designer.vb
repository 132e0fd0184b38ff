<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnectionInfo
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
	Public WithEvents chkSavePassword As System.Windows.Forms.CheckBox
	Public WithEvents chkIsPVSAutoConnect As System.Windows.Forms.CheckBox
	Public WithEvents cmdBrowseCAT As System.Windows.Forms.Button
	Public WithEvents cmdBrowseSRV As System.Windows.Forms.Button
	Public WithEvents txtSys As System.Windows.Forms.TextBox
	Public WithEvents txtNAme As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents txtServer As System.Windows.Forms.TextBox
	Public WithEvents cmdTest As System.Windows.Forms.Button
	Public WithEvents txtPWD As System.Windows.Forms.TextBox
	Public WithEvents txtUID As System.Windows.Forms.TextBox
	Public WithEvents txtCat As System.Windows.Forms.TextBox
	Public WithEvents cmdSubmit As System.Windows.Forms.Button
	Public WithEvents lblServer As System.Windows.Forms.Label
	Public WithEvents lblPWD As System.Windows.Forms.Label
	Public WithEvents lblUID As System.Windows.Forms.Label
	Public WithEvents lblConn As System.Windows.Forms.Label
	Public WithEvents lblConType As System.Windows.Forms.Label
	Public WithEvents lblCat As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConnectionInfo))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkSavePassword = New System.Windows.Forms.CheckBox
		Me.chkIsPVSAutoConnect = New System.Windows.Forms.CheckBox
		Me.cmdBrowseCAT = New System.Windows.Forms.Button
		Me.cmdBrowseSRV = New System.Windows.Forms.Button
		Me.txtSys = New System.Windows.Forms.TextBox
		Me.txtNAme = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.txtServer = New System.Windows.Forms.TextBox
		Me.cmdTest = New System.Windows.Forms.Button
		Me.txtPWD = New System.Windows.Forms.TextBox
		Me.txtUID = New System.Windows.Forms.TextBox
		Me.txtCat = New System.Windows.Forms.TextBox
		Me.cmdSubmit = New System.Windows.Forms.Button
		Me.lblServer = New System.Windows.Forms.Label
		Me.lblPWD = New System.Windows.Forms.Label
		Me.lblUID = New System.Windows.Forms.Label
		Me.lblConn = New System.Windows.Forms.Label
		Me.lblConType = New System.Windows.Forms.Label
		Me.lblCat = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Text = "Connection Info"
		Me.ClientSize = New System.Drawing.Size(330, 281)
		Me.Location = New System.Drawing.Point(3, 19)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmConnectionInfo"
		Me.chkSavePassword.Text = "Save Password"
		Me.chkSavePassword.Size = New System.Drawing.Size(97, 17)
		Me.chkSavePassword.Location = New System.Drawing.Point(224, 224)
		Me.chkSavePassword.TabIndex = 18
		Me.chkSavePassword.Visible = False
		Me.chkSavePassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkSavePassword.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkSavePassword.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkSavePassword.BackColor = System.Drawing.SystemColors.Control
		Me.chkSavePassword.CausesValidation = True
		Me.chkSavePassword.Enabled = True
		Me.chkSavePassword.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSavePassword.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSavePassword.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSavePassword.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkSavePassword.TabStop = True
		Me.chkSavePassword.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkSavePassword.Name = "chkSavePassword"
		Me.chkIsPVSAutoConnect.Text = "Use Pastel Auto Connection System"
		Me.chkIsPVSAutoConnect.Size = New System.Drawing.Size(209, 17)
		Me.chkIsPVSAutoConnect.Location = New System.Drawing.Point(8, 256)
		Me.chkIsPVSAutoConnect.TabIndex = 17
		Me.chkIsPVSAutoConnect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkIsPVSAutoConnect.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkIsPVSAutoConnect.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkIsPVSAutoConnect.BackColor = System.Drawing.SystemColors.Control
		Me.chkIsPVSAutoConnect.CausesValidation = True
		Me.chkIsPVSAutoConnect.Enabled = True
		Me.chkIsPVSAutoConnect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkIsPVSAutoConnect.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkIsPVSAutoConnect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkIsPVSAutoConnect.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkIsPVSAutoConnect.TabStop = True
		Me.chkIsPVSAutoConnect.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkIsPVSAutoConnect.Visible = True
		Me.chkIsPVSAutoConnect.Name = "chkIsPVSAutoConnect"
		Me.cmdBrowseCAT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdBrowseCAT.Text = "..."
		Me.cmdBrowseCAT.Enabled = False
		Me.cmdBrowseCAT.Size = New System.Drawing.Size(17, 17)
		Me.cmdBrowseCAT.Location = New System.Drawing.Point(200, 144)
		Me.cmdBrowseCAT.TabIndex = 16
		Me.cmdBrowseCAT.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBrowseCAT.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowseCAT.CausesValidation = True
		Me.cmdBrowseCAT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowseCAT.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBrowseCAT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBrowseCAT.TabStop = True
		Me.cmdBrowseCAT.Name = "cmdBrowseCAT"
		Me.cmdBrowseSRV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdBrowseSRV.Text = "..."
		Me.cmdBrowseSRV.Enabled = False
		Me.cmdBrowseSRV.Size = New System.Drawing.Size(17, 17)
		Me.cmdBrowseSRV.Location = New System.Drawing.Point(200, 104)
		Me.cmdBrowseSRV.TabIndex = 15
		Me.cmdBrowseSRV.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBrowseSRV.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowseSRV.CausesValidation = True
		Me.cmdBrowseSRV.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowseSRV.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBrowseSRV.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBrowseSRV.TabStop = True
		Me.cmdBrowseSRV.Name = "cmdBrowseSRV"
		Me.txtSys.AutoSize = False
		Me.txtSys.BackColor = System.Drawing.SystemColors.Menu
		Me.txtSys.Enabled = False
		Me.txtSys.Size = New System.Drawing.Size(209, 19)
		Me.txtSys.Location = New System.Drawing.Point(8, 16)
		Me.txtSys.ReadOnly = True
		Me.txtSys.TabIndex = 1
		Me.txtSys.TabStop = False
		Me.txtSys.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSys.AcceptsReturn = True
		Me.txtSys.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtSys.CausesValidation = True
		Me.txtSys.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSys.HideSelection = True
		Me.txtSys.MaxLength = 0
		Me.txtSys.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSys.MultiLine = False
		Me.txtSys.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSys.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtSys.Visible = True
		Me.txtSys.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtSys.Name = "txtSys"
		Me.txtNAme.AutoSize = False
		Me.txtNAme.Size = New System.Drawing.Size(209, 19)
		Me.txtNAme.Location = New System.Drawing.Point(8, 64)
		Me.txtNAme.TabIndex = 3
		Me.txtNAme.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtNAme.AcceptsReturn = True
		Me.txtNAme.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtNAme.BackColor = System.Drawing.SystemColors.Window
		Me.txtNAme.CausesValidation = True
		Me.txtNAme.Enabled = True
		Me.txtNAme.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtNAme.HideSelection = True
		Me.txtNAme.ReadOnly = False
		Me.txtNAme.MaxLength = 0
		Me.txtNAme.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtNAme.MultiLine = False
		Me.txtNAme.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNAme.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtNAme.TabStop = True
		Me.txtNAme.Visible = True
		Me.txtNAme.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtNAme.Name = "txtNAme"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = CType(Me.cmdCancel, System.Windows.Forms.IButtonControl)
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(89, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(232, 56)
		Me.cmdCancel.TabIndex = 14
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.txtServer.AutoSize = False
		Me.txtServer.Size = New System.Drawing.Size(193, 19)
		Me.txtServer.Location = New System.Drawing.Point(8, 104)
		Me.txtServer.TabIndex = 5
		Me.txtServer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtServer.AcceptsReturn = True
		Me.txtServer.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtServer.BackColor = System.Drawing.SystemColors.Window
		Me.txtServer.CausesValidation = True
		Me.txtServer.Enabled = True
		Me.txtServer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtServer.HideSelection = True
		Me.txtServer.ReadOnly = False
		Me.txtServer.MaxLength = 0
		Me.txtServer.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtServer.MultiLine = False
		Me.txtServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtServer.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtServer.TabStop = True
		Me.txtServer.Visible = True
		Me.txtServer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtServer.Name = "txtServer"
		Me.cmdTest.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdTest.Text = "Test"
		Me.cmdTest.Enabled = False
		Me.cmdTest.Size = New System.Drawing.Size(89, 25)
		Me.cmdTest.Location = New System.Drawing.Point(232, 88)
		Me.cmdTest.TabIndex = 13
		Me.cmdTest.Visible = False
		Me.cmdTest.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdTest.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTest.CausesValidation = True
		Me.cmdTest.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTest.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTest.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTest.TabStop = True
		Me.cmdTest.Name = "cmdTest"
		Me.txtPWD.AutoSize = False
		Me.txtPWD.Size = New System.Drawing.Size(209, 19)
		Me.txtPWD.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtPWD.Location = New System.Drawing.Point(8, 224)
		Me.txtPWD.TabIndex = 11
		Me.txtPWD.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPWD.AcceptsReturn = True
		Me.txtPWD.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtPWD.BackColor = System.Drawing.SystemColors.Window
		Me.txtPWD.CausesValidation = True
		Me.txtPWD.Enabled = True
		Me.txtPWD.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPWD.HideSelection = True
		Me.txtPWD.ReadOnly = False
		Me.txtPWD.MaxLength = 0
		Me.txtPWD.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPWD.MultiLine = False
		Me.txtPWD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPWD.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtPWD.TabStop = True
		Me.txtPWD.Visible = True
		Me.txtPWD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtPWD.Name = "txtPWD"
		Me.txtUID.AutoSize = False
		Me.txtUID.Size = New System.Drawing.Size(209, 19)
		Me.txtUID.Location = New System.Drawing.Point(8, 184)
		Me.txtUID.TabIndex = 9
		Me.txtUID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUID.AcceptsReturn = True
		Me.txtUID.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtUID.BackColor = System.Drawing.SystemColors.Window
		Me.txtUID.CausesValidation = True
		Me.txtUID.Enabled = True
		Me.txtUID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUID.HideSelection = True
		Me.txtUID.ReadOnly = False
		Me.txtUID.MaxLength = 0
		Me.txtUID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtUID.MultiLine = False
		Me.txtUID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUID.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtUID.TabStop = True
		Me.txtUID.Visible = True
		Me.txtUID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtUID.Name = "txtUID"
		Me.txtCat.AutoSize = False
		Me.txtCat.Size = New System.Drawing.Size(193, 19)
		Me.txtCat.Location = New System.Drawing.Point(8, 144)
		Me.txtCat.TabIndex = 7
		Me.txtCat.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCat.AcceptsReturn = True
		Me.txtCat.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtCat.BackColor = System.Drawing.SystemColors.Window
		Me.txtCat.CausesValidation = True
		Me.txtCat.Enabled = True
		Me.txtCat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCat.HideSelection = True
		Me.txtCat.ReadOnly = False
		Me.txtCat.MaxLength = 0
		Me.txtCat.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCat.MultiLine = False
		Me.txtCat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCat.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtCat.TabStop = True
		Me.txtCat.Visible = True
		Me.txtCat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtCat.Name = "txtCat"
		Me.cmdSubmit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdSubmit.Text = "&Add"
		Me.AcceptButton = CType(Me.cmdSubmit, System.Windows.Forms.IButtonControl)
		Me.cmdSubmit.Size = New System.Drawing.Size(89, 25)
		Me.cmdSubmit.Location = New System.Drawing.Point(232, 24)
		Me.cmdSubmit.TabIndex = 12
		Me.cmdSubmit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSubmit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSubmit.CausesValidation = True
		Me.cmdSubmit.Enabled = True
		Me.cmdSubmit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSubmit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSubmit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSubmit.TabStop = True
		Me.cmdSubmit.Name = "cmdSubmit"
		Me.lblServer.Text = "&Server:"
		Me.lblServer.Size = New System.Drawing.Size(34, 13)
		Me.lblServer.Location = New System.Drawing.Point(8, 88)
		Me.lblServer.TabIndex = 4
		Me.lblServer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblServer.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblServer.BackColor = System.Drawing.SystemColors.Control
		Me.lblServer.Enabled = True
		Me.lblServer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblServer.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblServer.UseMnemonic = True
		Me.lblServer.Visible = True
		Me.lblServer.AutoSize = True
		Me.lblServer.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblServer.Name = "lblServer"
		Me.lblPWD.Text = "&Password:"
		Me.lblPWD.Size = New System.Drawing.Size(137, 17)
		Me.lblPWD.Location = New System.Drawing.Point(8, 208)
		Me.lblPWD.TabIndex = 10
		Me.lblPWD.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPWD.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblPWD.BackColor = System.Drawing.SystemColors.Control
		Me.lblPWD.Enabled = True
		Me.lblPWD.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPWD.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPWD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPWD.UseMnemonic = True
		Me.lblPWD.Visible = True
		Me.lblPWD.AutoSize = False
		Me.lblPWD.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblPWD.Name = "lblPWD"
		Me.lblUID.Text = "&User Id:"
		Me.lblUID.Size = New System.Drawing.Size(137, 17)
		Me.lblUID.Location = New System.Drawing.Point(8, 168)
		Me.lblUID.TabIndex = 8
		Me.lblUID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUID.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblUID.BackColor = System.Drawing.SystemColors.Control
		Me.lblUID.Enabled = True
		Me.lblUID.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUID.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUID.UseMnemonic = True
		Me.lblUID.Visible = True
		Me.lblUID.AutoSize = False
		Me.lblUID.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblUID.Name = "lblUID"
		Me.lblConn.Text = "&Connection Name"
		Me.lblConn.Size = New System.Drawing.Size(85, 13)
		Me.lblConn.Location = New System.Drawing.Point(8, 48)
		Me.lblConn.TabIndex = 2
		Me.lblConn.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblConn.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblConn.BackColor = System.Drawing.SystemColors.Control
		Me.lblConn.Enabled = True
		Me.lblConn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblConn.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblConn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblConn.UseMnemonic = True
		Me.lblConn.Visible = True
		Me.lblConn.AutoSize = True
		Me.lblConn.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblConn.Name = "lblConn"
		Me.lblConType.Text = "&System:"
		Me.lblConType.Size = New System.Drawing.Size(37, 13)
		Me.lblConType.Location = New System.Drawing.Point(8, 0)
		Me.lblConType.TabIndex = 0
		Me.lblConType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblConType.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblConType.BackColor = System.Drawing.SystemColors.Control
		Me.lblConType.Enabled = True
		Me.lblConType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblConType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblConType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblConType.UseMnemonic = True
		Me.lblConType.Visible = True
		Me.lblConType.AutoSize = True
		Me.lblConType.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblConType.Name = "lblConType"
		Me.lblCat.Text = "Catalog:"
		Me.lblCat.Size = New System.Drawing.Size(39, 13)
		Me.lblCat.Location = New System.Drawing.Point(8, 128)
		Me.lblCat.TabIndex = 6
		Me.lblCat.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCat.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCat.BackColor = System.Drawing.SystemColors.Control
		Me.lblCat.Enabled = True
		Me.lblCat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCat.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCat.UseMnemonic = True
		Me.lblCat.Visible = True
		Me.lblCat.AutoSize = True
		Me.lblCat.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCat.Name = "lblCat"
		Me.Controls.Add(chkSavePassword)
		Me.Controls.Add(chkIsPVSAutoConnect)
		Me.Controls.Add(cmdBrowseCAT)
		Me.Controls.Add(cmdBrowseSRV)
		Me.Controls.Add(txtSys)
		Me.Controls.Add(txtNAme)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(txtServer)
		Me.Controls.Add(cmdTest)
		Me.Controls.Add(txtPWD)
		Me.Controls.Add(txtUID)
		Me.Controls.Add(txtCat)
		Me.Controls.Add(cmdSubmit)
		Me.Controls.Add(lblServer)
		Me.Controls.Add(lblPWD)
		Me.Controls.Add(lblUID)
		Me.Controls.Add(lblConn)
		Me.Controls.Add(lblConType)
		Me.Controls.Add(lblCat)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
