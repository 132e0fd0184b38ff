<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAboutSolution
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
	Public WithEvents cmdSysInfo As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents picLogo As System.Windows.Forms.PictureBox
	Public WithEvents imgPoweredBy As System.Windows.Forms.PictureBox
    Public WithEvents lblPoweredBy As System.Windows.Forms.Label
    Public WithEvents lblSolution As System.Windows.Forms.Label
    Public WithEvents lblCompany As System.Windows.Forms.Label
    Public WithEvents lblLicenseLevel As System.Windows.Forms.Label
    Public WithEvents lblVersion As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAboutSolution))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdSysInfo = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.imgPoweredBy = New System.Windows.Forms.PictureBox()
        Me.lblPoweredBy = New System.Windows.Forms.Label()
        Me.lblSolution = New System.Windows.Forms.Label()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.lblLicenseLevel = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmAboutSolution
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "About"
        Me.ClientSize = New System.Drawing.Size(372, 371)
        Me.Location = New System.Drawing.Point(3, 22)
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
        Me.Name = "frmAboutSolution"
        '
        'cmdSysInfo
        '
        Me.cmdSysInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdSysInfo.Text = "&System Info..."
        Me.cmdSysInfo.Size = New System.Drawing.Size(83, 23)
        Me.cmdSysInfo.Location = New System.Drawing.Point(232, 311)
        Me.cmdSysInfo.TabIndex = 2
        Me.cmdSysInfo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSysInfo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSysInfo.CausesValidation = True
        Me.cmdSysInfo.Enabled = True
        Me.cmdSysInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSysInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSysInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSysInfo.TabStop = True
        Me.cmdSysInfo.Name = "cmdSysInfo"
        '
        'cmdOK
        '
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdOK
        Me.cmdOK.Text = "OK"
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Size = New System.Drawing.Size(84, 23)
        Me.cmdOK.Location = New System.Drawing.Point(232, 279)
        Me.cmdOK.TabIndex = 1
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
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.White
        Me.picLogo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picLogo.Size = New System.Drawing.Size(140, 227)
        Me.picLogo.Location = New System.Drawing.Point(16, 32)
        Me.picLogo.TabIndex = 0
        Me.picLogo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picLogo.Dock = System.Windows.Forms.DockStyle.None
        Me.picLogo.CausesValidation = True
        Me.picLogo.Enabled = True
        Me.picLogo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picLogo.TabStop = True
        Me.picLogo.Visible = True
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.picLogo.Name = "picLogo"
        '
        'imgPoweredBy
        '
        Me.imgPoweredBy.Size = New System.Drawing.Size(16, 16)
        Me.imgPoweredBy.Location = New System.Drawing.Point(328, 351)
        Me.imgPoweredBy.Image = CType(resources.GetObject("imgPoweredBy.Image"), System.Drawing.Image)
        Me.imgPoweredBy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgPoweredBy.Visible = False
        Me.imgPoweredBy.Enabled = True
        Me.imgPoweredBy.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgPoweredBy.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.imgPoweredBy.Name = "imgPoweredBy"
        '
        'lblPoweredBy
        '
        Me.lblPoweredBy.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblPoweredBy.Text = "Powered by Evdavia"
        Me.lblPoweredBy.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPoweredBy.Size = New System.Drawing.Size(109, 14)
        Me.lblPoweredBy.Location = New System.Drawing.Point(212, 351)
        Me.lblPoweredBy.TabIndex = 7
        Me.lblPoweredBy.Visible = False
        Me.lblPoweredBy.BackColor = System.Drawing.Color.Transparent
        Me.lblPoweredBy.Enabled = True
        Me.lblPoweredBy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPoweredBy.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPoweredBy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPoweredBy.UseMnemonic = True
        Me.lblPoweredBy.AutoSize = True
        Me.lblPoweredBy.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblPoweredBy.Name = "lblPoweredBy"
        '
        'lblSolution
        '
        Me.lblSolution.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSolution.Text = "Solution"
        Me.lblSolution.Size = New System.Drawing.Size(259, 15)
        Me.lblSolution.Location = New System.Drawing.Point(5, 295)
        Me.lblSolution.TabIndex = 6
        Me.lblSolution.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSolution.BackColor = System.Drawing.Color.Transparent
        Me.lblSolution.Enabled = True
        Me.lblSolution.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSolution.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSolution.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSolution.UseMnemonic = True
        Me.lblSolution.Visible = True
        Me.lblSolution.AutoSize = False
        Me.lblSolution.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSolution.Name = "lblSolution"
        '
        'lblCompany
        '
        Me.lblCompany.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCompany.Text = "Company"
        Me.lblCompany.Size = New System.Drawing.Size(243, 25)
        Me.lblCompany.Location = New System.Drawing.Point(13, 343)
        Me.lblCompany.TabIndex = 5
        Me.lblCompany.Visible = False
        Me.lblCompany.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompany.BackColor = System.Drawing.Color.Transparent
        Me.lblCompany.Enabled = True
        Me.lblCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCompany.UseMnemonic = True
        Me.lblCompany.AutoSize = False
        Me.lblCompany.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCompany.Name = "lblCompany"
        '
        'lblLicenseLevel
        '
        Me.lblLicenseLevel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLicenseLevel.Text = "Licence Type"
        Me.lblLicenseLevel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenseLevel.Size = New System.Drawing.Size(259, 15)
        Me.lblLicenseLevel.Location = New System.Drawing.Point(13, 320)
        Me.lblLicenseLevel.TabIndex = 4
        Me.lblLicenseLevel.Visible = False
        Me.lblLicenseLevel.BackColor = System.Drawing.Color.Transparent
        Me.lblLicenseLevel.Enabled = True
        Me.lblLicenseLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLicenseLevel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLicenseLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLicenseLevel.UseMnemonic = True
        Me.lblLicenseLevel.AutoSize = False
        Me.lblLicenseLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblLicenseLevel.Name = "lblLicenseLevel"
        '
        'lblVersion
        '
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblVersion.Text = "Version"
        Me.lblVersion.Size = New System.Drawing.Size(259, 24)
        Me.lblVersion.Location = New System.Drawing.Point(5, 319)
        Me.lblVersion.TabIndex = 3
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Enabled = True
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.UseMnemonic = True
        Me.lblVersion.Visible = True
        Me.lblVersion.AutoSize = False
        Me.lblVersion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblVersion.Name = "lblVersion"
        '
        'frmAboutSolution
        '
        Me.Controls.Add(cmdSysInfo)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(picLogo)
        Me.Controls.Add(imgPoweredBy)
        Me.Controls.Add(lblPoweredBy)
        Me.Controls.Add(lblSolution)
        Me.Controls.Add(lblCompany)
        Me.Controls.Add(lblLicenseLevel)
        Me.Controls.Add(lblVersion)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
