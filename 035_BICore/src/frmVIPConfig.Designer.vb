<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmVIPConfig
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
	Public WithEvents cmdBack As System.Windows.Forms.Button
	Public WithEvents _lstFiles_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lstFiles_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lstFiles_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lstFiles_ColumnHeader_4 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstFiles As System.Windows.Forms.ListView
	Public WithEvents lblFiles As System.Windows.Forms.Label
	Public WithEvents fraStep2 As System.Windows.Forms.Panel
	Public WithEvents picQuestion As System.Windows.Forms.PictureBox
	Public WithEvents Option2 As System.Windows.Forms.RadioButton
	Public WithEvents optNothing As System.Windows.Forms.RadioButton
	Public WithEvents optSelect As System.Windows.Forms.RadioButton
	Public WithEvents lblMessage As System.Windows.Forms.Label
	Public WithEvents fraStep1 As System.Windows.Forms.Panel
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmVIPConfig))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdBack = New System.Windows.Forms.Button
		Me.fraStep2 = New System.Windows.Forms.Panel
		Me.lstFiles = New System.Windows.Forms.ListView
		Me._lstFiles_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
		Me._lstFiles_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
		Me._lstFiles_ColumnHeader_3 = New System.Windows.Forms.ColumnHeader
		Me._lstFiles_ColumnHeader_4 = New System.Windows.Forms.ColumnHeader
		Me.lblFiles = New System.Windows.Forms.Label
		Me.picQuestion = New System.Windows.Forms.PictureBox
		Me.fraStep1 = New System.Windows.Forms.Panel
		Me.Option2 = New System.Windows.Forms.RadioButton
		Me.optNothing = New System.Windows.Forms.RadioButton
		Me.optSelect = New System.Windows.Forms.RadioButton
		Me.lblMessage = New System.Windows.Forms.Label
		Me.Picture1 = New System.Windows.Forms.PictureBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.Label2 = New System.Windows.Forms.Label
		Me.fraStep2.SuspendLayout()
		Me.lstFiles.SuspendLayout()
		Me.fraStep1.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "VIP ODBC Setup Wizard for BIM"
		Me.ClientSize = New System.Drawing.Size(467, 765)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.ControlBox = False
		Me.Icon = CType(resources.GetObject("frmVIPConfig.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmVIPConfig"
		Me.cmdBack.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = CType(Me.cmdBack, System.Windows.Forms.IButtonControl)
		Me.cmdBack.Text = "&Back"
		Me.cmdBack.Size = New System.Drawing.Size(57, 25)
		Me.cmdBack.Location = New System.Drawing.Point(248, 272)
		Me.cmdBack.TabIndex = 13
		Me.cmdBack.Visible = False
		Me.cmdBack.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBack.CausesValidation = True
		Me.cmdBack.Enabled = True
		Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBack.TabStop = True
		Me.cmdBack.Name = "cmdBack"
		Me.fraStep2.Size = New System.Drawing.Size(449, 249)
		Me.fraStep2.Location = New System.Drawing.Point(8, 304)
		Me.fraStep2.TabIndex = 10
		Me.fraStep2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraStep2.BackColor = System.Drawing.SystemColors.Control
		Me.fraStep2.Enabled = True
		Me.fraStep2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraStep2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraStep2.Visible = True
		Me.fraStep2.Padding = New System.Windows.Forms.Padding(0)
		Me.fraStep2.Name = "fraStep2"
		Me.lstFiles.Size = New System.Drawing.Size(433, 209)
		Me.lstFiles.Location = New System.Drawing.Point(8, 32)
		Me.lstFiles.TabIndex = 11
		Me.lstFiles.View = System.Windows.Forms.View.Details
		Me.lstFiles.LabelWrap = True
		Me.lstFiles.HideSelection = True
		Me.lstFiles.CheckBoxes = True
		Me.lstFiles.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstFiles.BackColor = System.Drawing.SystemColors.Window
		Me.lstFiles.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstFiles.LabelEdit = True
		Me.lstFiles.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstFiles.Name = "lstFiles"
		Me._lstFiles_ColumnHeader_1.Text = "File"
		Me._lstFiles_ColumnHeader_1.Width = 170
		Me._lstFiles_ColumnHeader_2.Text = "Installer Version"
		Me._lstFiles_ColumnHeader_2.Width = 170
		Me._lstFiles_ColumnHeader_3.Text = "Target File Exists"
		Me._lstFiles_ColumnHeader_3.Width = 170
		Me._lstFiles_ColumnHeader_4.Text = "Installed Version"
		Me._lstFiles_ColumnHeader_4.Width = 170
		Me.lblFiles.Text = "Files that will be installed:"
		Me.lblFiles.Size = New System.Drawing.Size(118, 13)
		Me.lblFiles.Location = New System.Drawing.Point(8, 16)
		Me.lblFiles.TabIndex = 12
		Me.lblFiles.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFiles.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblFiles.BackColor = System.Drawing.SystemColors.Control
		Me.lblFiles.Enabled = True
		Me.lblFiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFiles.UseMnemonic = True
		Me.lblFiles.Visible = True
		Me.lblFiles.AutoSize = True
		Me.lblFiles.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblFiles.Name = "lblFiles"
		Me.picQuestion.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picQuestion.Size = New System.Drawing.Size(32, 32)
		Me.picQuestion.Location = New System.Drawing.Point(8, 24)
		Me.picQuestion.Image = CType(resources.GetObject("picQuestion.Image"), System.Drawing.Image)
		Me.picQuestion.TabIndex = 0
		Me.picQuestion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picQuestion.Dock = System.Windows.Forms.DockStyle.None
		Me.picQuestion.BackColor = System.Drawing.SystemColors.Control
		Me.picQuestion.CausesValidation = True
		Me.picQuestion.Enabled = True
		Me.picQuestion.Cursor = System.Windows.Forms.Cursors.Default
		Me.picQuestion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picQuestion.TabStop = True
		Me.picQuestion.Visible = True
		Me.picQuestion.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.picQuestion.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.picQuestion.Name = "picQuestion"
		Me.fraStep1.Size = New System.Drawing.Size(417, 241)
		Me.fraStep1.Location = New System.Drawing.Point(40, 0)
		Me.fraStep1.TabIndex = 5
		Me.fraStep1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraStep1.BackColor = System.Drawing.SystemColors.Control
		Me.fraStep1.Enabled = True
		Me.fraStep1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraStep1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraStep1.Visible = True
		Me.fraStep1.Padding = New System.Windows.Forms.Padding(0)
		Me.fraStep1.Name = "fraStep1"
		Me.Option2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.Option2.Text = "3. Attempt Connection via existing Transoft ODBC Drivers"
		Me.Option2.Enabled = False
		Me.Option2.Size = New System.Drawing.Size(345, 25)
		Me.Option2.Location = New System.Drawing.Point(8, 168)
		Me.Option2.TabIndex = 8
		Me.Option2.Visible = False
		Me.Option2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Option2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.Option2.BackColor = System.Drawing.SystemColors.Control
		Me.Option2.CausesValidation = True
		Me.Option2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option2.Appearance = System.Windows.Forms.Appearance.Normal
		Me.Option2.TabStop = True
		Me.Option2.Checked = False
		Me.Option2.Name = "Option2"
		Me.optNothing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optNothing.Text = "2. Nothing, I will call support to install manually and access BIM later."
		Me.optNothing.Size = New System.Drawing.Size(345, 25)
		Me.optNothing.Location = New System.Drawing.Point(8, 136)
		Me.optNothing.TabIndex = 7
		Me.optNothing.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optNothing.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optNothing.BackColor = System.Drawing.SystemColors.Control
		Me.optNothing.CausesValidation = True
		Me.optNothing.Enabled = True
		Me.optNothing.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optNothing.Cursor = System.Windows.Forms.Cursors.Default
		Me.optNothing.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optNothing.Appearance = System.Windows.Forms.Appearance.Normal
		Me.optNothing.TabStop = True
		Me.optNothing.Checked = False
		Me.optNothing.Visible = True
		Me.optNothing.Name = "optNothing"
		Me.optSelect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optSelect.Text = "1. Allow BIM to guide the installation of the ODBC drivers now"
		Me.optSelect.Size = New System.Drawing.Size(321, 25)
		Me.optSelect.Location = New System.Drawing.Point(8, 104)
		Me.optSelect.TabIndex = 6
		Me.optSelect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optSelect.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.optSelect.BackColor = System.Drawing.SystemColors.Control
		Me.optSelect.CausesValidation = True
		Me.optSelect.Enabled = True
		Me.optSelect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.optSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optSelect.Appearance = System.Windows.Forms.Appearance.Normal
		Me.optSelect.TabStop = True
		Me.optSelect.Checked = False
		Me.optSelect.Visible = True
		Me.optSelect.Name = "optSelect"
		Me.lblMessage.Text = "The VIP ODBC Drivers are required by the BIM Module. These drivers do not appear" & " to be installed. BIM can attempt to guide you through their installation. Please" & " note if you have Transoft ODBC Drivers " & " installed and used by other applications such as Syspro then this is not recommen" & "ded and you should contact ODBC Support to help you configure these manually"
		Me.lblMessage.Size = New System.Drawing.Size(369, 76)
		Me.lblMessage.Location = New System.Drawing.Point(16, 24)
		Me.lblMessage.TabIndex = 9
		Me.lblMessage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblMessage.BackColor = System.Drawing.SystemColors.Control
		Me.lblMessage.Enabled = True
		Me.lblMessage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMessage.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMessage.UseMnemonic = True
		Me.lblMessage.Visible = True
		Me.lblMessage.AutoSize = False
		Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblMessage.Name = "lblMessage"
		Me.Picture1.Size = New System.Drawing.Size(49, 49)
		Me.Picture1.Location = New System.Drawing.Point(16, 248)
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.TabIndex = 3
		Me.Picture1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Picture1.Dock = System.Windows.Forms.DockStyle.None
		Me.Picture1.BackColor = System.Drawing.SystemColors.Control
		Me.Picture1.CausesValidation = True
		Me.Picture1.Enabled = True
		Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.TabStop = True
		Me.Picture1.Visible = True
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
		Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Picture1.Name = "Picture1"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdCancel.Text = "&Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(376, 272)
		Me.cmdCancel.TabIndex = 2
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
		Me.cmdOk.Text = "&Next"
		Me.AcceptButton = CType(Me.cmdOk, System.Windows.Forms.IButtonControl)
		Me.cmdOk.Size = New System.Drawing.Size(57, 25)
		Me.cmdOk.Location = New System.Drawing.Point(312, 272)
		Me.cmdOk.TabIndex = 1
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.Label2.Text = "For assistance please contact VIP ODBC Support:"
		Me.Label2.Size = New System.Drawing.Size(149, 37)
		Me.Label2.Location = New System.Drawing.Point(72, 256)
		Me.Label2.TabIndex = 4
		Me.Label2.Visible = False
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Enabled = True
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.UseMnemonic = True
		Me.Label2.AutoSize = False
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label2.Name = "Label2"
		Me.Controls.Add(cmdBack)
		Me.Controls.Add(fraStep2)
		Me.Controls.Add(picQuestion)
		Me.Controls.Add(fraStep1)
		Me.Controls.Add(Picture1)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(Label2)
		Me.fraStep2.Controls.Add(lstFiles)
		Me.fraStep2.Controls.Add(lblFiles)
		Me.lstFiles.Columns.Add(_lstFiles_ColumnHeader_1)
		Me.lstFiles.Columns.Add(_lstFiles_ColumnHeader_2)
		Me.lstFiles.Columns.Add(_lstFiles_ColumnHeader_3)
		Me.lstFiles.Columns.Add(_lstFiles_ColumnHeader_4)
		Me.fraStep1.Controls.Add(Option2)
		Me.fraStep1.Controls.Add(optNothing)
		Me.fraStep1.Controls.Add(optSelect)
		Me.fraStep1.Controls.Add(lblMessage)
		Me.fraStep2.ResumeLayout(False)
		Me.lstFiles.ResumeLayout(False)
		Me.fraStep1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
