<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAbout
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
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdSysInfo As System.Windows.Forms.Button
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents lblCompany As System.Windows.Forms.Label
	Public WithEvents lblLicenseLevel As System.Windows.Forms.Label
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents lblEvlavoURL As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblDisclaimer As System.Windows.Forms.Label
	Public WithEvents fraCompanyInfo As System.Windows.Forms.Panel
	Public WithEvents picLogo As System.Windows.Forms.PictureBox
	Public WithEvents lblDescription As System.Windows.Forms.Label
	Public WithEvents lblTitle As System.Windows.Forms.Label
	Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.cmdSysInfo = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.Panel()
		Me.lblCompany = New System.Windows.Forms.Label()
		Me.lblLicenseLevel = New System.Windows.Forms.Label()
		Me.lblVersion = New System.Windows.Forms.Label()
		Me.Line1 = New System.Windows.Forms.Label()
		Me.fraCompanyInfo = New System.Windows.Forms.Panel()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.lblEvlavoURL = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.lblDisclaimer = New System.Windows.Forms.Label()
		Me.picLogo = New System.Windows.Forms.PictureBox()
		Me.lblDescription = New System.Windows.Forms.Label()
		Me.lblTitle = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		Me.fraCompanyInfo.SuspendLayout()
		CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ShapeContainer1
		'
		Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
		Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
		Me.ShapeContainer1.Name = "ShapeContainer1"
		Me.ShapeContainer1.Size = New System.Drawing.Size(505, 81)
		Me.ShapeContainer1.TabIndex = 14
		Me.ShapeContainer1.TabStop = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(536, 360)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(84, 23)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'cmdSysInfo
		'
		Me.cmdSysInfo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSysInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSysInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdSysInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSysInfo.Location = New System.Drawing.Point(536, 392)
		Me.cmdSysInfo.Name = "cmdSysInfo"
		Me.cmdSysInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSysInfo.Size = New System.Drawing.Size(83, 23)
		Me.cmdSysInfo.TabIndex = 1
		Me.cmdSysInfo.Text = "&System Info..."
		Me.cmdSysInfo.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Window
		Me.Frame1.Controls.Add(Me.lblCompany)
		Me.Frame1.Controls.Add(Me.lblLicenseLevel)
		Me.Frame1.Controls.Add(Me.lblVersion)
		Me.Frame1.Controls.Add(Me.Line1)
		Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Frame1.Location = New System.Drawing.Point(8, 344)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(505, 81)
		Me.Frame1.TabIndex = 10
		'
		'lblCompany
		'
		Me.lblCompany.BackColor = System.Drawing.Color.Transparent
		Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompany.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompany.Location = New System.Drawing.Point(11, 48)
		Me.lblCompany.Name = "lblCompany"
		Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompany.Size = New System.Drawing.Size(204, 29)
		Me.lblCompany.TabIndex = 13
		Me.lblCompany.Text = "Company"
		Me.lblCompany.Visible = False
		'
		'lblLicenseLevel
		'
		Me.lblLicenseLevel.BackColor = System.Drawing.Color.Transparent
		Me.lblLicenseLevel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLicenseLevel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLicenseLevel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLicenseLevel.Location = New System.Drawing.Point(11, 32)
		Me.lblLicenseLevel.Name = "lblLicenseLevel"
		Me.lblLicenseLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLicenseLevel.Size = New System.Drawing.Size(209, 13)
		Me.lblLicenseLevel.TabIndex = 12
		Me.lblLicenseLevel.Text = "Licence Type"
		Me.lblLicenseLevel.Visible = False
		'
		'lblVersion
		'
		Me.lblVersion.BackColor = System.Drawing.Color.Transparent
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVersion.Location = New System.Drawing.Point(11, 16)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(280, 13)
		Me.lblVersion.TabIndex = 11
		Me.lblVersion.Text = "Version"
		'
		'Line1
		'
		Me.Line1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Line1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Line1.Location = New System.Drawing.Point(8, 72)
		Me.Line1.Name = "_Line1_0"
		Me.Line1.Size = New System.Drawing.Size(255, 1)
		Me.Line1.TabIndex = 0
		'
		'fraCompanyInfo
		'
		Me.fraCompanyInfo.BackColor = System.Drawing.Color.White
		Me.fraCompanyInfo.Controls.Add(Me.Label4)
		Me.fraCompanyInfo.Controls.Add(Me.lblEvlavoURL)
		Me.fraCompanyInfo.Controls.Add(Me.Label3)
		Me.fraCompanyInfo.Controls.Add(Me.lblDisclaimer)
		Me.fraCompanyInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraCompanyInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCompanyInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCompanyInfo.Location = New System.Drawing.Point(152, 632)
		Me.fraCompanyInfo.Name = "fraCompanyInfo"
		Me.fraCompanyInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCompanyInfo.Size = New System.Drawing.Size(257, 45)
		Me.fraCompanyInfo.TabIndex = 4
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(146, 24)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(14, 14)
		Me.Label4.TabIndex = 8
		Me.Label4.Text = ")."
		'
		'lblEvlavoURL
		'
		Me.lblEvlavoURL.AutoSize = True
		Me.lblEvlavoURL.BackColor = System.Drawing.Color.Transparent
		Me.lblEvlavoURL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEvlavoURL.ForeColor = System.Drawing.Color.Blue
		Me.lblEvlavoURL.Location = New System.Drawing.Point(16, 40)
		Me.lblEvlavoURL.Name = "lblEvlavoURL"
		Me.lblEvlavoURL.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEvlavoURL.Size = New System.Drawing.Size(143, 14)
		Me.lblEvlavoURL.TabIndex = 7
		Me.lblEvlavoURL.Text = "http://www.vendor.example"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(6, 24)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(11, 14)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "("
		'
		'lblDisclaimer
		'
		Me.lblDisclaimer.BackColor = System.Drawing.Color.Transparent
		Me.lblDisclaimer.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDisclaimer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDisclaimer.ForeColor = System.Drawing.Color.Black
		Me.lblDisclaimer.Location = New System.Drawing.Point(8, 48)
		Me.lblDisclaimer.Name = "lblDisclaimer"
		Me.lblDisclaimer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDisclaimer.Size = New System.Drawing.Size(272, 32)
		Me.lblDisclaimer.TabIndex = 5
		Me.lblDisclaimer.Text = "Application Developed by Vendor"
		'
		'picLogo
		'
		Me.picLogo.BackColor = System.Drawing.Color.FromArgb((CType((CType(128, Byte)), Integer)), (CType((CType(128, Byte)), Integer)), (CType((CType(255, Byte)), Integer)))
		Me.picLogo.Cursor = System.Windows.Forms.Cursors.Default
		Me.picLogo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picLogo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
		Me.picLogo.Location = New System.Drawing.Point(0, 0)
		Me.picLogo.Name = "picLogo"
		Me.picLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picLogo.Size = New System.Drawing.Size(640, 335)
		Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picLogo.TabIndex = 9
		'
		'lblDescription
		'
		Me.lblDescription.BackColor = System.Drawing.Color.Transparent
		Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDescription.ForeColor = System.Drawing.Color.Black
		Me.lblDescription.Location = New System.Drawing.Point(40, 656)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDescription.Size = New System.Drawing.Size(259, 16)
		Me.lblDescription.TabIndex = 2
		Me.lblDescription.Text = "App Description"
		'
		'lblTitle
		'
		Me.lblTitle.BackColor = System.Drawing.Color.Transparent
		Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTitle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTitle.ForeColor = System.Drawing.Color.Black
		Me.lblTitle.Location = New System.Drawing.Point(168, 632)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblTitle.Size = New System.Drawing.Size(259, 32)
		Me.lblTitle.TabIndex = 3
		Me.lblTitle.Text = "Application Title"
		Me.lblTitle.Visible = False
		'
		'frmAbout
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.CancelButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(640, 438)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.cmdSysInfo)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.fraCompanyInfo)
		Me.Controls.Add(Me.picLogo)
		Me.Controls.Add(Me.lblDescription)
		Me.Controls.Add(Me.lblTitle)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Location = New System.Drawing.Point(154, 108)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAbout"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Frame1.ResumeLayout(False)
		Me.fraCompanyInfo.ResumeLayout(False)
		Me.fraCompanyInfo.PerformLayout()
		CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
