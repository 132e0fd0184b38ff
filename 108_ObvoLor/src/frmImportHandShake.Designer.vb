Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmImportHandShake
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
	Public WithEvents txtPinCode As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents txtReceiver As System.Windows.Forms.TextBox
	Public WithEvents txtVendor As System.Windows.Forms.TextBox
	Public WithEvents txtLicensedUser As System.Windows.Forms.TextBox
	Public WithEvents lblPinCode As System.Windows.Forms.Label
	Public WithEvents lblVendor As System.Windows.Forms.Label
	Public WithEvents lblReceiver As System.Windows.Forms.Label
	Public WithEvents lblLicensedUser As System.Windows.Forms.Label
	Public WithEvents lblInstructions As System.Windows.Forms.Label
	Public WithEvents Line2 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents imgPhone As System.Windows.Forms.PictureBox
	Public WithEvents imgHAndShake As System.Windows.Forms.PictureBox
	Public WithEvents imgReceiver As System.Windows.Forms.PictureBox
	Public WithEvents imgLicensedUser As System.Windows.Forms.PictureBox
	Public WithEvents linHandShake As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents imgVendor As System.Windows.Forms.PictureBox
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmImportHandShake))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.txtPinCode = New System.Windows.Forms.TextBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.txtReceiver = New System.Windows.Forms.TextBox()
		Me.txtVendor = New System.Windows.Forms.TextBox()
		Me.txtLicensedUser = New System.Windows.Forms.TextBox()
		Me.lblPinCode = New System.Windows.Forms.Label()
		Me.lblVendor = New System.Windows.Forms.Label()
		Me.lblReceiver = New System.Windows.Forms.Label()
		Me.lblLicensedUser = New System.Windows.Forms.Label()
		Me.lblInstructions = New System.Windows.Forms.Label()
		Me.Line2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
		Me.imgPhone = New System.Windows.Forms.PictureBox()
		Me.imgHAndShake = New System.Windows.Forms.PictureBox()
		Me.imgReceiver = New System.Windows.Forms.PictureBox()
		Me.imgLicensedUser = New System.Windows.Forms.PictureBox()
		Me.linHandShake = New Microsoft.VisualBasic.PowerPacks.LineShape()
		Me.imgVendor = New System.Windows.Forms.PictureBox()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.Text = "Authorise Import"
		Me.ClientSize = New System.Drawing.Size(446, 389)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Icon = CType(resources.GetObject("frmImportHandShake.Icon"), System.Drawing.Icon)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.MaximizeBox = True
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmImportHandShake"
		Me.txtPinCode.AutoSize = False
		Me.txtPinCode.Size = New System.Drawing.Size(137, 19)
		Me.txtPinCode.Location = New System.Drawing.Point(296, 240)
		Me.txtPinCode.TabIndex = 8
		Me.txtPinCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPinCode.AcceptsReturn = True
		Me.txtPinCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtPinCode.BackColor = System.Drawing.SystemColors.Window
		Me.txtPinCode.CausesValidation = True
		Me.txtPinCode.Enabled = True
		Me.txtPinCode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPinCode.HideSelection = True
		Me.txtPinCode.ReadOnly = False
		Me.txtPinCode.Maxlength = 0
		Me.txtPinCode.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPinCode.MultiLine = False
		Me.txtPinCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPinCode.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtPinCode.TabStop = True
		Me.txtPinCode.Visible = True
		Me.txtPinCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtPinCode.Name = "txtPinCode"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(352, 352)
		Me.cmdCancel.TabIndex = 9
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOk.Text = "OK"
		Me.AcceptButton = Me.cmdOk
		Me.cmdOk.Size = New System.Drawing.Size(57, 25)
		Me.cmdOk.Location = New System.Drawing.Point(288, 352)
		Me.cmdOk.TabIndex = 5
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.txtReceiver.AutoSize = False
		Me.txtReceiver.BackColor = System.Drawing.SystemColors.Menu
		Me.txtReceiver.Size = New System.Drawing.Size(185, 19)
		Me.txtReceiver.Location = New System.Drawing.Point(64, 320)
		Me.txtReceiver.ReadOnly = True
		Me.txtReceiver.TabIndex = 3
		Me.txtReceiver.TabStop = False
		Me.txtReceiver.Text = "Text1"
		Me.txtReceiver.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtReceiver.AcceptsReturn = True
		Me.txtReceiver.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtReceiver.CausesValidation = True
		Me.txtReceiver.Enabled = True
		Me.txtReceiver.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtReceiver.HideSelection = True
		Me.txtReceiver.Maxlength = 0
		Me.txtReceiver.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtReceiver.MultiLine = False
		Me.txtReceiver.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtReceiver.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtReceiver.Visible = True
		Me.txtReceiver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtReceiver.Name = "txtReceiver"
		Me.txtVendor.AutoSize = False
		Me.txtVendor.BackColor = System.Drawing.SystemColors.Menu
		Me.txtVendor.Size = New System.Drawing.Size(177, 19)
		Me.txtVendor.Location = New System.Drawing.Point(256, 200)
		Me.txtVendor.TabIndex = 6
		Me.txtVendor.Text = "Text1"
		Me.txtVendor.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVendor.AcceptsReturn = True
		Me.txtVendor.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtVendor.CausesValidation = True
		Me.txtVendor.Enabled = True
		Me.txtVendor.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtVendor.HideSelection = True
		Me.txtVendor.ReadOnly = False
		Me.txtVendor.Maxlength = 0
		Me.txtVendor.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtVendor.MultiLine = False
		Me.txtVendor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtVendor.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtVendor.TabStop = True
		Me.txtVendor.Visible = True
		Me.txtVendor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtVendor.Name = "txtVendor"
		Me.txtLicensedUser.AutoSize = False
		Me.txtLicensedUser.BackColor = System.Drawing.SystemColors.Menu
		Me.txtLicensedUser.Size = New System.Drawing.Size(185, 19)
		Me.txtLicensedUser.Location = New System.Drawing.Point(64, 112)
		Me.txtLicensedUser.ReadOnly = True
		Me.txtLicensedUser.TabIndex = 1
		Me.txtLicensedUser.TabStop = False
		Me.txtLicensedUser.Text = "Text1"
		Me.txtLicensedUser.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLicensedUser.AcceptsReturn = True
		Me.txtLicensedUser.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtLicensedUser.CausesValidation = True
		Me.txtLicensedUser.Enabled = True
		Me.txtLicensedUser.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLicensedUser.HideSelection = True
		Me.txtLicensedUser.Maxlength = 0
		Me.txtLicensedUser.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLicensedUser.MultiLine = False
		Me.txtLicensedUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLicensedUser.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtLicensedUser.Visible = True
		Me.txtLicensedUser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtLicensedUser.Name = "txtLicensedUser"
		Me.lblPinCode.Text = "Enter Handshake Pin Code"
		Me.lblPinCode.Size = New System.Drawing.Size(129, 13)
		Me.lblPinCode.Location = New System.Drawing.Point(296, 224)
		Me.lblPinCode.TabIndex = 7
		Me.lblPinCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPinCode.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblPinCode.BackColor = System.Drawing.SystemColors.Control
		Me.lblPinCode.Enabled = True
		Me.lblPinCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPinCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPinCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPinCode.UseMnemonic = True
		Me.lblPinCode.Visible = True
		Me.lblPinCode.AutoSize = True
		Me.lblPinCode.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblPinCode.Name = "lblPinCode"
		Me.lblVendor.Text = "Report Developer (Container Owner)"
		Me.lblVendor.Size = New System.Drawing.Size(172, 13)
		Me.lblVendor.Location = New System.Drawing.Point(256, 184)
		Me.lblVendor.TabIndex = 4
		Me.lblVendor.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVendor.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblVendor.BackColor = System.Drawing.SystemColors.Control
		Me.lblVendor.Enabled = True
		Me.lblVendor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVendor.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVendor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVendor.UseMnemonic = True
		Me.lblVendor.Visible = True
		Me.lblVendor.AutoSize = True
		Me.lblVendor.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblVendor.Name = "lblVendor"
		Me.lblReceiver.Text = "Attempting to Import To"
		Me.lblReceiver.Size = New System.Drawing.Size(110, 13)
		Me.lblReceiver.Location = New System.Drawing.Point(64, 304)
		Me.lblReceiver.TabIndex = 2
		Me.lblReceiver.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblReceiver.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblReceiver.BackColor = System.Drawing.SystemColors.Control
		Me.lblReceiver.Enabled = True
		Me.lblReceiver.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblReceiver.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblReceiver.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblReceiver.UseMnemonic = True
		Me.lblReceiver.Visible = True
		Me.lblReceiver.AutoSize = True
		Me.lblReceiver.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblReceiver.Name = "lblReceiver"
		Me.lblLicensedUser.Text = "Report Licensed To"
		Me.lblLicensedUser.Size = New System.Drawing.Size(94, 13)
		Me.lblLicensedUser.Location = New System.Drawing.Point(64, 96)
		Me.lblLicensedUser.TabIndex = 0
		Me.lblLicensedUser.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLicensedUser.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblLicensedUser.BackColor = System.Drawing.SystemColors.Control
		Me.lblLicensedUser.Enabled = True
		Me.lblLicensedUser.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLicensedUser.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLicensedUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLicensedUser.UseMnemonic = True
		Me.lblLicensedUser.Visible = True
		Me.lblLicensedUser.AutoSize = True
		Me.lblLicensedUser.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblLicensedUser.Name = "lblLicensedUser"
		Me.lblInstructions.Size = New System.Drawing.Size(441, 81)
		Me.lblInstructions.Location = New System.Drawing.Point(8, 8)
		Me.lblInstructions.TabIndex = 10
		Me.lblInstructions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInstructions.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblInstructions.BackColor = System.Drawing.SystemColors.Control
		Me.lblInstructions.Enabled = True
		Me.lblInstructions.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInstructions.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInstructions.UseMnemonic = True
		Me.lblInstructions.Visible = True
		Me.lblInstructions.AutoSize = False
		Me.lblInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblInstructions.Name = "lblInstructions"
		Me.Line2.X1 = 80
		Me.Line2.X2 = 248
		Me.Line2.Y1 = 208
		Me.Line2.Y2 = 208
		Me.Line2.BorderColor = System.Drawing.SystemColors.WindowText
		Me.Line2.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
		Me.Line2.BorderWidth = 1
		Me.Line2.Visible = True
		Me.Line2.Name = "Line2"
		Me.imgPhone.Size = New System.Drawing.Size(32, 32)
		Me.imgPhone.Location = New System.Drawing.Point(144, 176)
		Me.imgPhone.Image = CType(resources.GetObject("imgPhone.Image"), System.Drawing.Image)
		Me.imgPhone.Enabled = True
		Me.imgPhone.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgPhone.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.imgPhone.Visible = True
		Me.imgPhone.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.imgPhone.Name = "imgPhone"
		Me.imgHAndShake.Size = New System.Drawing.Size(32, 32)
		Me.imgHAndShake.Location = New System.Drawing.Point(40, 192)
		Me.imgHAndShake.Image = CType(resources.GetObject("imgHAndShake.Image"), System.Drawing.Image)
		Me.imgHAndShake.Enabled = True
		Me.imgHAndShake.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgHAndShake.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.imgHAndShake.Visible = True
		Me.imgHAndShake.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.imgHAndShake.Name = "imgHAndShake"
		Me.imgReceiver.Size = New System.Drawing.Size(32, 32)
		Me.imgReceiver.Location = New System.Drawing.Point(24, 312)
		Me.imgReceiver.Image = CType(resources.GetObject("imgReceiver.Image"), System.Drawing.Image)
		Me.imgReceiver.Enabled = True
		Me.imgReceiver.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgReceiver.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.imgReceiver.Visible = True
		Me.imgReceiver.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.imgReceiver.Name = "imgReceiver"
		Me.imgLicensedUser.Size = New System.Drawing.Size(32, 32)
		Me.imgLicensedUser.Location = New System.Drawing.Point(16, 88)
		Me.imgLicensedUser.Image = CType(resources.GetObject("imgLicensedUser.Image"), System.Drawing.Image)
		Me.imgLicensedUser.Enabled = True
		Me.imgLicensedUser.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgLicensedUser.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.imgLicensedUser.Visible = True
		Me.imgLicensedUser.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.imgLicensedUser.Name = "imgLicensedUser"
		Me.linHandShake.X1 = 56
		Me.linHandShake.X2 = 56
		Me.linHandShake.Y1 = 120
		Me.linHandShake.Y2 = 304
		Me.linHandShake.BorderColor = System.Drawing.SystemColors.WindowText
		Me.linHandShake.BorderStyle = System.Drawing.Drawing2D.DashStyle.Solid
		Me.linHandShake.BorderWidth = 1
		Me.linHandShake.Visible = True
		Me.linHandShake.Name = "linHandShake"
		Me.imgVendor.Size = New System.Drawing.Size(32, 32)
		Me.imgVendor.Location = New System.Drawing.Point(256, 224)
		Me.imgVendor.Image = CType(resources.GetObject("imgVendor.Image"), System.Drawing.Image)
		Me.imgVendor.Enabled = True
		Me.imgVendor.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgVendor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.imgVendor.Visible = True
		Me.imgVendor.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.imgVendor.Name = "imgVendor"
		Me.Controls.Add(txtPinCode)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(txtReceiver)
		Me.Controls.Add(txtVendor)
		Me.Controls.Add(txtLicensedUser)
		Me.Controls.Add(lblPinCode)
		Me.Controls.Add(lblVendor)
		Me.Controls.Add(lblReceiver)
		Me.Controls.Add(lblLicensedUser)
		Me.Controls.Add(lblInstructions)
		Me.ShapeContainer1.Shapes.Add(Line2)
		Me.Controls.Add(imgPhone)
		Me.Controls.Add(imgHAndShake)
		Me.Controls.Add(imgReceiver)
		Me.Controls.Add(imgLicensedUser)
		Me.ShapeContainer1.Shapes.Add(linHandShake)
		Me.Controls.Add(imgVendor)
		Me.Controls.Add(ShapeContainer1)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
