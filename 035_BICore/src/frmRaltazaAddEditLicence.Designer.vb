<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRaltazaAddEditLicence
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cboLicType As System.Windows.Forms.ComboBox
	Public WithEvents cboUsers As System.Windows.Forms.ComboBox
	Public WithEvents lblLicType As System.Windows.Forms.Label
	Public WithEvents lblUser As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager
		resources = New System.Resources.ResourceManager(GetType(frmRaltazaAddEditLicence))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cboLicType = New System.Windows.Forms.ComboBox
		Me.cboUsers = New System.Windows.Forms.ComboBox
		Me.lblLicType = New System.Windows.Forms.Label
		Me.lblUser = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = " "
		Me.ClientSize = New System.Drawing.Size(312, 138)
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
		Me.Name = "frmRaltazaAddEditLicence"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(65, 27)
		Me.cmdCancel.Location = New System.Drawing.Point(160, 100)
		Me.cmdCancel.TabIndex = 5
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
		Me.cmdOK.Size = New System.Drawing.Size(65, 27)
		Me.cmdOK.Location = New System.Drawing.Point(85, 100)
		Me.cmdOK.TabIndex = 4
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.CausesValidation = True
		Me.cmdOK.Enabled = True
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.TabStop = True
		Me.cmdOK.Name = "cmdOK"
		Me.cboLicType.Size = New System.Drawing.Size(198, 21)
		Me.cboLicType.Location = New System.Drawing.Point(96, 45)
		Me.cboLicType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLicType.TabIndex = 3
		Me.cboLicType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboLicType.BackColor = System.Drawing.SystemColors.Window
		Me.cboLicType.CausesValidation = True
		Me.cboLicType.Enabled = True
		Me.cboLicType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboLicType.IntegralHeight = True
		Me.cboLicType.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboLicType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboLicType.Sorted = False
		Me.cboLicType.TabStop = True
		Me.cboLicType.Visible = True
		Me.cboLicType.Name = "cboLicType"
		Me.cboUsers.Size = New System.Drawing.Size(198, 21)
		Me.cboUsers.Location = New System.Drawing.Point(96, 15)
		Me.cboUsers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboUsers.TabIndex = 1
		Me.cboUsers.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboUsers.BackColor = System.Drawing.SystemColors.Window
		Me.cboUsers.CausesValidation = True
		Me.cboUsers.Enabled = True
		Me.cboUsers.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboUsers.IntegralHeight = True
		Me.cboUsers.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboUsers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboUsers.Sorted = False
		Me.cboUsers.TabStop = True
		Me.cboUsers.Visible = True
		Me.cboUsers.Name = "cboUsers"
		Me.lblLicType.Text = "License Type"
		Me.lblLicType.Size = New System.Drawing.Size(82, 16)
		Me.lblLicType.Location = New System.Drawing.Point(10, 46)
		Me.lblLicType.TabIndex = 2
		Me.lblLicType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLicType.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblLicType.BackColor = System.Drawing.SystemColors.Control
		Me.lblLicType.Enabled = True
		Me.lblLicType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLicType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLicType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLicType.UseMnemonic = True
		Me.lblLicType.Visible = True
		Me.lblLicType.AutoSize = False
		Me.lblLicType.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblLicType.Name = "lblLicType"
		Me.lblUser.Text = "User"
		Me.lblUser.Size = New System.Drawing.Size(84, 16)
		Me.lblUser.Location = New System.Drawing.Point(10, 15)
		Me.lblUser.TabIndex = 0
		Me.lblUser.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUser.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblUser.BackColor = System.Drawing.SystemColors.Control
		Me.lblUser.Enabled = True
		Me.lblUser.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUser.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUser.UseMnemonic = True
		Me.lblUser.Visible = True
		Me.lblUser.AutoSize = False
		Me.lblUser.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblUser.Name = "lblUser"
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(cboLicType)
		Me.Controls.Add(cboUsers)
		Me.Controls.Add(lblLicType)
		Me.Controls.Add(lblUser)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
