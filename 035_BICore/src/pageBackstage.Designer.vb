Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class pageBackstage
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
	Public WithEvents btnBackup As AxXtremeCommandBars.AxBackstageButton
	Public WithEvents lblBackstageSeparator1 As AxXtremeCommandBars.AxBackstageSeparator
	Public WithEvents BackstageSeparator1 As AxXtremeCommandBars.AxBackstageSeparator
	Public WithEvents btnChange As AxXtremeCommandBars.AxBackstageButton
	Public WithEvents BackstageSeparator2 As AxXtremeCommandBars.AxBackstageSeparator
	Public WithEvents btnCompact As AxXtremeCommandBars.AxBackstageButton
	Public WithEvents lblBackstageSeparator4 As AxXtremeCommandBars.AxBackstageSeparator
	Public WithEvents lblCompactDescription As System.Windows.Forms.Label
	Public WithEvents lblCompact As System.Windows.Forms.Label
	Public WithEvents lblChangeDescription As System.Windows.Forms.Label
	Public WithEvents lblChange As System.Windows.Forms.Label
	Public WithEvents lblBackupDescription As System.Windows.Forms.Label
	Public WithEvents lblBackup As System.Windows.Forms.Label
	Public WithEvents lblMainHeading As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(pageBackstage))
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.btnBackup = New AxXtremeCommandBars.AxBackstageButton
		Me.lblBackstageSeparator1 = New AxXtremeCommandBars.AxBackstageSeparator
		Me.BackstageSeparator1 = New AxXtremeCommandBars.AxBackstageSeparator
		Me.btnChange = New AxXtremeCommandBars.AxBackstageButton
		Me.BackstageSeparator2 = New AxXtremeCommandBars.AxBackstageSeparator
		Me.btnCompact = New AxXtremeCommandBars.AxBackstageButton
		Me.lblBackstageSeparator4 = New AxXtremeCommandBars.AxBackstageSeparator
		Me.lblCompactDescription = New System.Windows.Forms.Label
		Me.lblCompact = New System.Windows.Forms.Label
		Me.lblChangeDescription = New System.Windows.Forms.Label
		Me.lblChange = New System.Windows.Forms.Label
		Me.lblBackupDescription = New System.Windows.Forms.Label
		Me.lblBackup = New System.Windows.Forms.Label
		Me.lblMainHeading = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.btnBackup, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblBackstageSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.BackstageSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.btnChange, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.BackstageSeparator2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.btnCompact, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblBackstageSeparator4, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.BackColor = System.Drawing.Color.White
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.ClientSize = New System.Drawing.Size(897, 454)
		Me.Location = New System.Drawing.Point(0, 0)
		Me.Icon = CType(resources.GetObject("pageBackstage.Icon"), System.Drawing.Icon)
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.MaximizeBox = True
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "pageBackstage"
		Me.btnBackup.OcxState = CType(resources.GetObject("btnBackup.OcxState"), System.Windows.Forms.AxHost.State)
		Me.btnBackup.Size = New System.Drawing.Size(89, 89)
		Me.btnBackup.Location = New System.Drawing.Point(18, 72)
		Me.btnBackup.TabIndex = 0
		Me.btnBackup.Name = "btnBackup"
		Me.lblBackstageSeparator1.OcxState = CType(resources.GetObject("lblBackstageSeparator1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.lblBackstageSeparator1.Size = New System.Drawing.Size(553, 17)
		Me.lblBackstageSeparator1.Location = New System.Drawing.Point(16, 44)
		Me.lblBackstageSeparator1.TabIndex = 2
		Me.lblBackstageSeparator1.Name = "lblBackstageSeparator1"
		Me.BackstageSeparator1.OcxState = CType(resources.GetObject("BackstageSeparator1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.BackstageSeparator1.Size = New System.Drawing.Size(553, 17)
		Me.BackstageSeparator1.Location = New System.Drawing.Point(16, 172)
		Me.BackstageSeparator1.TabIndex = 5
		Me.BackstageSeparator1.Name = "BackstageSeparator1"
		Me.btnChange.OcxState = CType(resources.GetObject("btnChange.OcxState"), System.Windows.Forms.AxHost.State)
		Me.btnChange.Size = New System.Drawing.Size(89, 89)
		Me.btnChange.Location = New System.Drawing.Point(18, 328)
		Me.btnChange.TabIndex = 6
		Me.btnChange.Name = "btnChange"
		Me.BackstageSeparator2.OcxState = CType(resources.GetObject("BackstageSeparator2.OcxState"), System.Windows.Forms.AxHost.State)
		Me.BackstageSeparator2.Size = New System.Drawing.Size(553, 17)
		Me.BackstageSeparator2.Location = New System.Drawing.Point(17, 297)
		Me.BackstageSeparator2.TabIndex = 9
		Me.BackstageSeparator2.Name = "BackstageSeparator2"
		Me.btnCompact.OcxState = CType(resources.GetObject("btnCompact.OcxState"), System.Windows.Forms.AxHost.State)
		Me.btnCompact.Size = New System.Drawing.Size(89, 89)
		Me.btnCompact.Location = New System.Drawing.Point(18, 200)
		Me.btnCompact.TabIndex = 10
		Me.btnCompact.Name = "btnCompact"
		Me.lblBackstageSeparator4.OcxState = CType(resources.GetObject("lblBackstageSeparator4.OcxState"), System.Windows.Forms.AxHost.State)
		Me.lblBackstageSeparator4.Size = New System.Drawing.Size(9, 441)
		Me.lblBackstageSeparator4.Location = New System.Drawing.Point(569, 8)
		Me.lblBackstageSeparator4.TabIndex = 13
		Me.lblBackstageSeparator4.Name = "lblBackstageSeparator4"
		Me.lblCompactDescription.BackColor = System.Drawing.Color.White
		Me.lblCompactDescription.Text = "Compacting your Metadata can result in improved system  performance.     Dependin" & _
			"g on your usage levels it may be desirable to do this more often."
		Me.lblCompactDescription.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.lblCompactDescription.Size = New System.Drawing.Size(441, 57)
		Me.lblCompactDescription.Location = New System.Drawing.Point(119, 227)
		Me.lblCompactDescription.TabIndex = 12
		Me.lblCompactDescription.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCompactDescription.Enabled = True
		Me.lblCompactDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCompactDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompactDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompactDescription.UseMnemonic = True
		Me.lblCompactDescription.Visible = True
		Me.lblCompactDescription.AutoSize = False
		Me.lblCompactDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCompactDescription.Name = "lblCompactDescription"
		Me.lblCompact.BackColor = System.Drawing.Color.White
		Me.lblCompact.Text = "Compact Metadata Repository"
		Me.lblCompact.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.lblCompact.ForeColor = System.Drawing.Color.FromARGB(91, 91, 91)
		Me.lblCompact.Size = New System.Drawing.Size(377, 25)
		Me.lblCompact.Location = New System.Drawing.Point(120, 196)
		Me.lblCompact.TabIndex = 11
		Me.lblCompact.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCompact.Enabled = True
		Me.lblCompact.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompact.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompact.UseMnemonic = True
		Me.lblCompact.Visible = True
		Me.lblCompact.AutoSize = False
		Me.lblCompact.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCompact.Name = "lblCompact"
		Me.lblChangeDescription.BackColor = System.Drawing.Color.White
		Me.lblChangeDescription.Text = "Load another Metadata Repository."
		Me.lblChangeDescription.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.lblChangeDescription.Size = New System.Drawing.Size(391, 57)
		Me.lblChangeDescription.Location = New System.Drawing.Point(120, 353)
		Me.lblChangeDescription.TabIndex = 8
		Me.lblChangeDescription.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblChangeDescription.Enabled = True
		Me.lblChangeDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblChangeDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblChangeDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblChangeDescription.UseMnemonic = True
		Me.lblChangeDescription.Visible = True
		Me.lblChangeDescription.AutoSize = False
		Me.lblChangeDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblChangeDescription.Name = "lblChangeDescription"
		Me.lblChange.BackColor = System.Drawing.Color.White
		Me.lblChange.Text = "Change Metadata Repository"
		Me.lblChange.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.lblChange.ForeColor = System.Drawing.Color.FromARGB(91, 91, 91)
		Me.lblChange.Size = New System.Drawing.Size(377, 25)
		Me.lblChange.Location = New System.Drawing.Point(120, 325)
		Me.lblChange.TabIndex = 7
		Me.lblChange.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblChange.Enabled = True
		Me.lblChange.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblChange.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblChange.UseMnemonic = True
		Me.lblChange.Visible = True
		Me.lblChange.AutoSize = False
		Me.lblChange.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblChange.Name = "lblChange"
		Me.lblBackupDescription.BackColor = System.Drawing.Color.White
		Me.lblBackupDescription.Text = "You can backup the Metadata Repository which contains your reports and settings."
		Me.lblBackupDescription.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.lblBackupDescription.Size = New System.Drawing.Size(379, 57)
		Me.lblBackupDescription.Location = New System.Drawing.Point(120, 98)
		Me.lblBackupDescription.TabIndex = 4
		Me.lblBackupDescription.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblBackupDescription.Enabled = True
		Me.lblBackupDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblBackupDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblBackupDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblBackupDescription.UseMnemonic = True
		Me.lblBackupDescription.Visible = True
		Me.lblBackupDescription.AutoSize = False
		Me.lblBackupDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblBackupDescription.Name = "lblBackupDescription"
		Me.lblBackup.BackColor = System.Drawing.Color.White
		Me.lblBackup.Text = "Backup Metadata and Templates"
		Me.lblBackup.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.lblBackup.ForeColor = System.Drawing.Color.FromARGB(91, 91, 91)
		Me.lblBackup.Size = New System.Drawing.Size(441, 25)
		Me.lblBackup.Location = New System.Drawing.Point(120, 70)
		Me.lblBackup.TabIndex = 3
		Me.lblBackup.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblBackup.Enabled = True
		Me.lblBackup.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblBackup.UseMnemonic = True
		Me.lblBackup.Visible = True
		Me.lblBackup.AutoSize = False
		Me.lblBackup.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblBackup.Name = "lblBackup"
		Me.lblMainHeading.BackColor = System.Drawing.Color.White
		Me.lblMainHeading.Text = "Metadata Options"
		Me.lblMainHeading.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMainHeading.ForeColor = System.Drawing.Color.FromARGB(59, 59, 59)
		Me.lblMainHeading.Size = New System.Drawing.Size(417, 33)
		Me.lblMainHeading.Location = New System.Drawing.Point(16, 1)
		Me.lblMainHeading.TabIndex = 1
		Me.lblMainHeading.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblMainHeading.Enabled = True
		Me.lblMainHeading.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMainHeading.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMainHeading.UseMnemonic = True
		Me.lblMainHeading.Visible = True
		Me.lblMainHeading.AutoSize = False
		Me.lblMainHeading.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblMainHeading.Name = "lblMainHeading"
		Me.Controls.Add(btnBackup)
		Me.Controls.Add(lblBackstageSeparator1)
		Me.Controls.Add(BackstageSeparator1)
		Me.Controls.Add(btnChange)
		Me.Controls.Add(BackstageSeparator2)
		Me.Controls.Add(btnCompact)
		Me.Controls.Add(lblBackstageSeparator4)
		Me.Controls.Add(lblCompactDescription)
		Me.Controls.Add(lblCompact)
		Me.Controls.Add(lblChangeDescription)
		Me.Controls.Add(lblChange)
		Me.Controls.Add(lblBackupDescription)
		Me.Controls.Add(lblBackup)
		Me.Controls.Add(lblMainHeading)
		CType(Me.lblBackstageSeparator4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.btnCompact, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BackstageSeparator2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.btnChange, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BackstageSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblBackstageSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.btnBackup, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
