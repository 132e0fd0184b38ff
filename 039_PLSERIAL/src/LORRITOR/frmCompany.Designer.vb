Namespace LORRITOR
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCompany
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
	Public WithEvents cmdEvalLic As System.Windows.Forms.Button
	Public WithEvents txtSerialNo As System.Windows.Forms.TextBox
	Public WithEvents txtCompany As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents lblInstruct As System.Windows.Forms.Label
	Public WithEvents lblSerialNo As System.Windows.Forms.Label
	Public WithEvents lblCompany As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCompany))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdEvalLic = New System.Windows.Forms.Button()
		Me.txtSerialNo = New System.Windows.Forms.TextBox()
		Me.txtCompany = New System.Windows.Forms.TextBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.Image1 = New System.Windows.Forms.PictureBox()
		Me.lblInstruct = New System.Windows.Forms.Label()
		Me.lblSerialNo = New System.Windows.Forms.Label()
		Me.lblCompany = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.Text = "Enter License Details"
		Me.ClientSize = New System.Drawing.Size(300, 124)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.ControlBox = False
		Me.Icon = CType(resources.GetObject("frmCompany.Icon"), System.Drawing.Icon)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.Enabled = True
		Me.KeyPreview = False
		Me.MaximizeBox = True
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmCompany"
		Me.cmdEvalLic.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdEvalLic.Text = "&Trial License"
		Me.cmdEvalLic.Size = New System.Drawing.Size(105, 22)
		Me.cmdEvalLic.Location = New System.Drawing.Point(8, 96)
		Me.cmdEvalLic.TabIndex = 7
		Me.cmdEvalLic.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdEvalLic.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEvalLic.CausesValidation = True
		Me.cmdEvalLic.Enabled = True
		Me.cmdEvalLic.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEvalLic.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdEvalLic.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdEvalLic.TabStop = True
		Me.cmdEvalLic.Name = "cmdEvalLic"
		Me.txtSerialNo.AutoSize = False
		Me.txtSerialNo.Size = New System.Drawing.Size(202, 19)
		Me.txtSerialNo.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.txtSerialNo.Location = New System.Drawing.Point(87, 67)
		Me.txtSerialNo.TabIndex = 3
		Me.txtSerialNo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSerialNo.AcceptsReturn = True
		Me.txtSerialNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtSerialNo.BackColor = System.Drawing.SystemColors.Window
		Me.txtSerialNo.CausesValidation = True
		Me.txtSerialNo.Enabled = True
		Me.txtSerialNo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSerialNo.HideSelection = True
		Me.txtSerialNo.ReadOnly = False
		Me.txtSerialNo.MaxLength = 0
		Me.txtSerialNo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSerialNo.Multiline = False
		Me.txtSerialNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSerialNo.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtSerialNo.TabStop = True
		Me.txtSerialNo.Visible = True
		Me.txtSerialNo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtSerialNo.Name = "txtSerialNo"
		Me.txtCompany.AutoSize = False
		Me.txtCompany.Size = New System.Drawing.Size(202, 19)
		Me.txtCompany.Location = New System.Drawing.Point(87, 40)
		Me.txtCompany.TabIndex = 2
		Me.txtCompany.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCompany.AcceptsReturn = True
		Me.txtCompany.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtCompany.BackColor = System.Drawing.SystemColors.Window
		Me.txtCompany.CausesValidation = True
		Me.txtCompany.Enabled = True
		Me.txtCompany.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCompany.HideSelection = True
		Me.txtCompany.ReadOnly = False
		Me.txtCompany.MaxLength = 0
		Me.txtCompany.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCompany.Multiline = False
		Me.txtCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCompany.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtCompany.TabStop = True
		Me.txtCompany.Visible = True
		Me.txtCompany.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtCompany.Name = "txtCompany"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
		Me.cmdCancel.Location = New System.Drawing.Point(211, 96)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOK.Text = "OK"
		Me.AcceptButton = Me.cmdOK
		Me.cmdOK.Size = New System.Drawing.Size(73, 22)
		Me.cmdOK.Location = New System.Drawing.Point(128, 96)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.CausesValidation = True
		Me.cmdOK.Enabled = True
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.TabStop = True
		Me.cmdOK.Name = "cmdOK"
		Me.Image1.Size = New System.Drawing.Size(16, 16)
		Me.Image1.Location = New System.Drawing.Point(8, 8)
		Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
		Me.Image1.Enabled = True
		Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.Image1.Visible = True
		Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Image1.Name = "Image1"
		Me.lblInstruct.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblInstruct.Text = "Enter your Licensing Details as Supplied to you by your Evdavia Dealer"
		Me.lblInstruct.Size = New System.Drawing.Size(196, 29)
		Me.lblInstruct.Location = New System.Drawing.Point(48, 0)
		Me.lblInstruct.TabIndex = 6
		Me.lblInstruct.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblInstruct.BackColor = System.Drawing.SystemColors.Control
		Me.lblInstruct.Enabled = True
		Me.lblInstruct.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblInstruct.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblInstruct.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblInstruct.UseMnemonic = True
		Me.lblInstruct.Visible = True
		Me.lblInstruct.AutoSize = False
		Me.lblInstruct.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblInstruct.Name = "lblInstruct"
		Me.lblSerialNo.Text = "&Serial Number"
		Me.lblSerialNo.Size = New System.Drawing.Size(72, 18)
		Me.lblSerialNo.Location = New System.Drawing.Point(8, 68)
		Me.lblSerialNo.TabIndex = 5
		Me.lblSerialNo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSerialNo.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblSerialNo.BackColor = System.Drawing.SystemColors.Control
		Me.lblSerialNo.Enabled = True
		Me.lblSerialNo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSerialNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSerialNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSerialNo.UseMnemonic = True
		Me.lblSerialNo.Visible = True
		Me.lblSerialNo.AutoSize = False
		Me.lblSerialNo.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblSerialNo.Name = "lblSerialNo"
		Me.lblCompany.Text = "&Company Name"
		Me.lblCompany.Size = New System.Drawing.Size(75, 13)
		Me.lblCompany.Location = New System.Drawing.Point(8, 40)
		Me.lblCompany.TabIndex = 4
		Me.lblCompany.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompany.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCompany.BackColor = System.Drawing.SystemColors.Control
		Me.lblCompany.Enabled = True
		Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompany.UseMnemonic = True
		Me.lblCompany.Visible = True
		Me.lblCompany.AutoSize = True
		Me.lblCompany.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCompany.Name = "lblCompany"
		Me.Controls.Add(cmdEvalLic)
		Me.Controls.Add(txtSerialNo)
		Me.Controls.Add(txtCompany)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(Image1)
		Me.Controls.Add(lblInstruct)
		Me.Controls.Add(lblSerialNo)
		Me.Controls.Add(lblCompany)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
