<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRaltazaStandaloneLaunch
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
	Public WithEvents cmdLaunchSAI_OLAP As System.Windows.Forms.Button
	Public WithEvents cmdLaunchSAI_RMNG As System.Windows.Forms.Button
	Public WithEvents cmdLaunchSAI_ADMIN As System.Windows.Forms.Button
	Public WithEvents txtRaltazaUser As System.Windows.Forms.TextBox
	Public WithEvents cboRaltazaCompany As System.Windows.Forms.ComboBox
	Public WithEvents cboDBType As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Dim resources As System.Resources.ResourceManager
		resources = New System.Resources.ResourceManager(GetType(frmRaltazaStandaloneLaunch))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdLaunchSAI_OLAP = New System.Windows.Forms.Button
		Me.cmdLaunchSAI_RMNG = New System.Windows.Forms.Button
		Me.cmdLaunchSAI_ADMIN = New System.Windows.Forms.Button
		Me.txtRaltazaUser = New System.Windows.Forms.TextBox
		Me.cboRaltazaCompany = New System.Windows.Forms.ComboBox
		Me.cboDBType = New System.Windows.Forms.ComboBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Sage Raltaza Intelligence Launcher"
		Me.ClientSize = New System.Drawing.Size(305, 305)
		Me.Location = New System.Drawing.Point(3, 29)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmRaltazaStandaloneLaunch"
		Me.cmdLaunchSAI_OLAP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdLaunchSAI_OLAP.Text = "Launch OLAP Manager"
		Me.cmdLaunchSAI_OLAP.Size = New System.Drawing.Size(251, 36)
		Me.cmdLaunchSAI_OLAP.Location = New System.Drawing.Point(25, 245)
		Me.cmdLaunchSAI_OLAP.TabIndex = 5
		Me.cmdLaunchSAI_OLAP.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdLaunchSAI_OLAP.BackColor = System.Drawing.SystemColors.Control
		Me.cmdLaunchSAI_OLAP.CausesValidation = True
		Me.cmdLaunchSAI_OLAP.Enabled = True
		Me.cmdLaunchSAI_OLAP.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLaunchSAI_OLAP.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLaunchSAI_OLAP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLaunchSAI_OLAP.TabStop = True
		Me.cmdLaunchSAI_OLAP.Name = "cmdLaunchSAI_OLAP"
		Me.cmdLaunchSAI_RMNG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdLaunchSAI_RMNG.Text = "Launch Report Manager"
		Me.cmdLaunchSAI_RMNG.Size = New System.Drawing.Size(251, 36)
		Me.cmdLaunchSAI_RMNG.Location = New System.Drawing.Point(25, 200)
		Me.cmdLaunchSAI_RMNG.TabIndex = 4
		Me.cmdLaunchSAI_RMNG.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdLaunchSAI_RMNG.BackColor = System.Drawing.SystemColors.Control
		Me.cmdLaunchSAI_RMNG.CausesValidation = True
		Me.cmdLaunchSAI_RMNG.Enabled = True
		Me.cmdLaunchSAI_RMNG.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLaunchSAI_RMNG.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLaunchSAI_RMNG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLaunchSAI_RMNG.TabStop = True
		Me.cmdLaunchSAI_RMNG.Name = "cmdLaunchSAI_RMNG"
		Me.cmdLaunchSAI_ADMIN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdLaunchSAI_ADMIN.Text = "Launch Administrator Tool"
		Me.cmdLaunchSAI_ADMIN.Size = New System.Drawing.Size(251, 36)
		Me.cmdLaunchSAI_ADMIN.Location = New System.Drawing.Point(25, 155)
		Me.cmdLaunchSAI_ADMIN.TabIndex = 3
		Me.cmdLaunchSAI_ADMIN.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdLaunchSAI_ADMIN.BackColor = System.Drawing.SystemColors.Control
		Me.cmdLaunchSAI_ADMIN.CausesValidation = True
		Me.cmdLaunchSAI_ADMIN.Enabled = True
		Me.cmdLaunchSAI_ADMIN.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdLaunchSAI_ADMIN.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdLaunchSAI_ADMIN.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLaunchSAI_ADMIN.TabStop = True
		Me.cmdLaunchSAI_ADMIN.Name = "cmdLaunchSAI_ADMIN"
		Me.txtRaltazaUser.AutoSize = False
		Me.txtRaltazaUser.Size = New System.Drawing.Size(176, 21)
		Me.txtRaltazaUser.Location = New System.Drawing.Point(100, 90)
		Me.txtRaltazaUser.TabIndex = 2
		Me.txtRaltazaUser.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtRaltazaUser.AcceptsReturn = True
		Me.txtRaltazaUser.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtRaltazaUser.BackColor = System.Drawing.SystemColors.Window
		Me.txtRaltazaUser.CausesValidation = True
		Me.txtRaltazaUser.Enabled = True
		Me.txtRaltazaUser.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtRaltazaUser.HideSelection = True
		Me.txtRaltazaUser.ReadOnly = False
		Me.txtRaltazaUser.MaxLength = 0
		Me.txtRaltazaUser.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRaltazaUser.Multiline = False
		Me.txtRaltazaUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRaltazaUser.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtRaltazaUser.TabStop = True
		Me.txtRaltazaUser.Visible = True
		Me.txtRaltazaUser.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtRaltazaUser.Name = "txtRaltazaUser"
		Me.cboRaltazaCompany.Size = New System.Drawing.Size(176, 21)
		Me.cboRaltazaCompany.Location = New System.Drawing.Point(100, 50)
		Me.cboRaltazaCompany.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboRaltazaCompany.TabIndex = 1
		Me.cboRaltazaCompany.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboRaltazaCompany.BackColor = System.Drawing.SystemColors.Window
		Me.cboRaltazaCompany.CausesValidation = True
		Me.cboRaltazaCompany.Enabled = True
		Me.cboRaltazaCompany.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboRaltazaCompany.IntegralHeight = True
		Me.cboRaltazaCompany.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboRaltazaCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboRaltazaCompany.Sorted = False
		Me.cboRaltazaCompany.TabStop = True
		Me.cboRaltazaCompany.Visible = True
		Me.cboRaltazaCompany.Name = "cboRaltazaCompany"
		Me.cboDBType.Size = New System.Drawing.Size(176, 21)
		Me.cboDBType.Location = New System.Drawing.Point(100, 15)
		Me.cboDBType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDBType.TabIndex = 0
		Me.cboDBType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboDBType.BackColor = System.Drawing.SystemColors.Window
		Me.cboDBType.CausesValidation = True
		Me.cboDBType.Enabled = True
		Me.cboDBType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboDBType.IntegralHeight = True
		Me.cboDBType.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboDBType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboDBType.Sorted = False
		Me.cboDBType.TabStop = True
		Me.cboDBType.Visible = True
		Me.cboDBType.Name = "cboDBType"
		Me.Label3.Text = "Raltaza User ID"
		Me.Label3.Size = New System.Drawing.Size(81, 21)
		Me.Label3.Location = New System.Drawing.Point(10, 95)
		Me.Label3.TabIndex = 8
		Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Enabled = True
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.UseMnemonic = True
		Me.Label3.Visible = True
		Me.Label3.AutoSize = False
		Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label3.Name = "Label3"
		Me.Label2.Text = "Company"
		Me.Label2.Size = New System.Drawing.Size(81, 16)
		Me.Label2.Location = New System.Drawing.Point(10, 55)
		Me.Label2.TabIndex = 7
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Enabled = True
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.UseMnemonic = True
		Me.Label2.Visible = True
		Me.Label2.AutoSize = False
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label2.Name = "Label2"
		Me.Label1.Text = "Raltaza DB Type"
		Me.Label1.Size = New System.Drawing.Size(86, 16)
		Me.Label1.Location = New System.Drawing.Point(10, 20)
		Me.Label1.TabIndex = 6
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Enabled = True
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.UseMnemonic = True
		Me.Label1.Visible = True
		Me.Label1.AutoSize = False
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label1.Name = "Label1"
		Me.Controls.Add(cmdLaunchSAI_OLAP)
		Me.Controls.Add(cmdLaunchSAI_RMNG)
		Me.Controls.Add(cmdLaunchSAI_ADMIN)
		Me.Controls.Add(txtRaltazaUser)
		Me.Controls.Add(cboRaltazaCompany)
		Me.Controls.Add(cboDBType)
		Me.Controls.Add(Label3)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
