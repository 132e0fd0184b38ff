<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmLogin
    Inherits System.Windows.Forms.Form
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
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtUserName As System.Windows.Forms.TextBox
    Public WithEvents txtPassword As System.Windows.Forms.TextBox
    Public WithEvents lblUser As System.Windows.Forms.Label
    Public WithEvents lblPassword As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLogin))
        components = New System.ComponentModel.Container
        ToolTip1 = New System.Windows.Forms.ToolTip(components)
        cmdOK = New System.Windows.Forms.Button
        cmdCancel = New System.Windows.Forms.Button
        txtUserName = New System.Windows.Forms.TextBox
        txtPassword = New System.Windows.Forms.TextBox
        lblUser = New System.Windows.Forms.Label
        lblPassword = New System.Windows.Forms.Label
        Me.SuspendLayout()
        ToolTip1.Active = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Login"
        Me.ClientSize = New System.Drawing.Size(250, 93)
        Me.Location = New System.Drawing.Point(189, 232)
        Me.ControlBox = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmLogin"
        cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        cmdOK.Text = "OK"
        Me.AcceptButton = cmdOK
        cmdOK.Size = New System.Drawing.Size(73, 22)
        cmdOK.Location = New System.Drawing.Point(48, 64)
        cmdOK.TabIndex = 4
        cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cmdOK.BackColor = System.Drawing.SystemColors.Control
        cmdOK.CausesValidation = True
        cmdOK.Enabled = True
        cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        cmdOK.TabStop = True
        cmdOK.Name = "cmdOK"
        cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = cmdCancel
        cmdCancel.Text = "Cancel"
        cmdCancel.Size = New System.Drawing.Size(73, 22)
        cmdCancel.Location = New System.Drawing.Point(130, 64)
        cmdCancel.TabIndex = 5
        cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        cmdCancel.BackColor = System.Drawing.SystemColors.Control
        cmdCancel.CausesValidation = True
        cmdCancel.Enabled = True
        cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        cmdCancel.TabStop = True
        cmdCancel.Name = "cmdCancel"
        txtUserName.AutoSize = False
        txtUserName.Size = New System.Drawing.Size(155, 18)
        txtUserName.Location = New System.Drawing.Point(86, 8)
        txtUserName.TabIndex = 1
        txtUserName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        txtUserName.AcceptsReturn = True
        txtUserName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        txtUserName.BackColor = System.Drawing.SystemColors.Window
        txtUserName.CausesValidation = True
        txtUserName.Enabled = True
        txtUserName.ForeColor = System.Drawing.SystemColors.WindowText
        txtUserName.HideSelection = True
        txtUserName.ReadOnly = False
        txtUserName.Maxlength = 0
        txtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
        txtUserName.MultiLine = False
        txtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        txtUserName.ScrollBars = System.Windows.Forms.ScrollBars.None
        txtUserName.TabStop = True
        txtUserName.Visible = True
        txtUserName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        txtUserName.Name = "txtUserName"
        txtPassword.AutoSize = False
        txtPassword.Size = New System.Drawing.Size(155, 19)
        txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        txtPassword.Location = New System.Drawing.Point(86, 35)
        txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        txtPassword.TabIndex = 3
        txtPassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        txtPassword.AcceptsReturn = True
        txtPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        txtPassword.BackColor = System.Drawing.SystemColors.Window
        txtPassword.CausesValidation = True
        txtPassword.Enabled = True
        txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        txtPassword.HideSelection = True
        txtPassword.ReadOnly = False
        txtPassword.Maxlength = 0
        txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        txtPassword.MultiLine = False
        txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        txtPassword.ScrollBars = System.Windows.Forms.ScrollBars.None
        txtPassword.TabStop = True
        txtPassword.Visible = True
        txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        txtPassword.Name = "txtPassword"
        lblUser.Text = "&Login ID:"
        lblUser.Size = New System.Drawing.Size(72, 18)
        lblUser.Location = New System.Drawing.Point(7, 10)
        lblUser.TabIndex = 0
        lblUser.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblUser.TextAlign = System.Drawing.ContentAlignment.TopLeft
        lblUser.BackColor = System.Drawing.SystemColors.Control
        lblUser.Enabled = True
        lblUser.ForeColor = System.Drawing.SystemColors.ControlText
        lblUser.Cursor = System.Windows.Forms.Cursors.Default
        lblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblUser.UseMnemonic = True
        lblUser.Visible = True
        lblUser.AutoSize = False
        lblUser.BorderStyle = System.Windows.Forms.BorderStyle.None
        lblUser.Name = "lblUser"
        lblPassword.Text = "&Password:"
        lblPassword.Size = New System.Drawing.Size(72, 18)
        lblPassword.Location = New System.Drawing.Point(7, 36)
        lblPassword.TabIndex = 2
        lblPassword.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblPassword.TextAlign = System.Drawing.ContentAlignment.TopLeft
        lblPassword.BackColor = System.Drawing.SystemColors.Control
        lblPassword.Enabled = True
        lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        lblPassword.UseMnemonic = True
        lblPassword.Visible = True
        lblPassword.AutoSize = False
        lblPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        lblPassword.Name = "lblPassword"
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(txtUserName)
        Me.Controls.Add(txtPassword)
        Me.Controls.Add(lblUser)
        Me.Controls.Add(lblPassword)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
