Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStoredProc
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
	Public WithEvents chkShowinstructions As System.Windows.Forms.CheckBox
	Public WithEvents txtCallSyntax As System.Windows.Forms.TextBox
	Public WithEvents txtTip As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents txtArgs As System.Windows.Forms.TextBox
	Public WithEvents txtName As System.Windows.Forms.TextBox
	Public WithEvents lblCallSyntax As System.Windows.Forms.Label
	Public WithEvents lblArguments As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStoredProc))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkShowinstructions = New System.Windows.Forms.CheckBox
		Me.txtCallSyntax = New System.Windows.Forms.TextBox
		Me.txtTip = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.txtArgs = New System.Windows.Forms.TextBox
		Me.txtName = New System.Windows.Forms.TextBox
		Me.lblCallSyntax = New System.Windows.Forms.Label
		Me.lblArguments = New System.Windows.Forms.Label
		Me.lblName = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.Text = "Specify Stored Procedure Details"
		Me.ClientSize = New System.Drawing.Size(502, 225)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.ControlBox = False
		Me.KeyPreview = True
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.Enabled = True
		Me.MaximizeBox = True
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmStoredProc"
		Me.chkShowinstructions.Text = "Show instructions"
		Me.chkShowinstructions.Size = New System.Drawing.Size(129, 17)
		Me.chkShowinstructions.Location = New System.Drawing.Point(8, 144)
		Me.chkShowinstructions.TabIndex = 9
		Me.chkShowinstructions.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkShowinstructions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShowinstructions.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkShowinstructions.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkShowinstructions.BackColor = System.Drawing.SystemColors.Control
		Me.chkShowinstructions.CausesValidation = True
		Me.chkShowinstructions.Enabled = True
		Me.chkShowinstructions.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShowinstructions.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShowinstructions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShowinstructions.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkShowinstructions.TabStop = True
		Me.chkShowinstructions.Visible = True
		Me.chkShowinstructions.Name = "chkShowinstructions"
		Me.txtCallSyntax.AutoSize = False
		Me.txtCallSyntax.BackColor = System.Drawing.SystemColors.Menu
		Me.txtCallSyntax.Size = New System.Drawing.Size(185, 19)
		Me.txtCallSyntax.Location = New System.Drawing.Point(8, 112)
		Me.txtCallSyntax.ReadOnly = True
		Me.txtCallSyntax.TabIndex = 7
		Me.txtCallSyntax.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCallSyntax.AcceptsReturn = True
		Me.txtCallSyntax.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtCallSyntax.CausesValidation = True
		Me.txtCallSyntax.Enabled = True
		Me.txtCallSyntax.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCallSyntax.HideSelection = True
		Me.txtCallSyntax.MaxLength = 0
		Me.txtCallSyntax.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtCallSyntax.MultiLine = False
		Me.txtCallSyntax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCallSyntax.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtCallSyntax.TabStop = True
		Me.txtCallSyntax.Visible = True
		Me.txtCallSyntax.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtCallSyntax.Name = "txtCallSyntax"
		Me.txtTip.AutoSize = False
		Me.txtTip.BackColor = System.Drawing.SystemColors.Menu
		Me.txtTip.Size = New System.Drawing.Size(297, 209)
		Me.txtTip.Location = New System.Drawing.Point(200, 8)
		Me.txtTip.MultiLine = True
		Me.txtTip.TabIndex = 6
		Me.txtTip.Text = "1. Enter the name of the Database Stored Procedure" & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & "2. Enter a comma delimited list of input parameters. This list " & ChrW(13) & ChrW(10) & "must match those expected by the Stored Procedure. e.g. " & ChrW(13) & ChrW(10) & "1,3,'abc','01 Nov 2004'. Leave blank if the Stored Procedure " & ChrW(13) & ChrW(10) & "expects no arguments." & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & "3. Delimit Non-numeric arguments in the list with single " & ChrW(13) & ChrW(10) & "quotation marks (e.g. 'abc')." & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & "4. Note : Use Pass Through Container Variables  to " & ChrW(13) & ChrW(10) & "dynamically parameterise the Stored Procedure at report run " & ChrW(13) & ChrW(10) & "time. e.g. '@STARTDATE@','@ENDDATE@',@CUSTID@" & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & "(see help file for more details" & _
		")" & ChrW(13) & ChrW(10) & ""
		Me.txtTip.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtTip.AcceptsReturn = True
		Me.txtTip.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtTip.CausesValidation = True
		Me.txtTip.Enabled = True
		Me.txtTip.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTip.HideSelection = True
		Me.txtTip.ReadOnly = False
		Me.txtTip.MaxLength = 0
		Me.txtTip.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTip.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTip.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtTip.TabStop = True
		Me.txtTip.Visible = True
		Me.txtTip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.txtTip.Name = "txtTip"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(128, 184)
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
		Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOk.Text = "OK"
		Me.AcceptButton = Me.cmdOk
		Me.cmdOk.Size = New System.Drawing.Size(57, 25)
		Me.cmdOk.Location = New System.Drawing.Point(64, 184)
		Me.cmdOk.TabIndex = 4
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.txtArgs.AutoSize = False
		Me.txtArgs.Size = New System.Drawing.Size(185, 19)
		Me.txtArgs.Location = New System.Drawing.Point(8, 72)
		Me.txtArgs.TabIndex = 2
		Me.txtArgs.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtArgs.AcceptsReturn = True
		Me.txtArgs.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtArgs.BackColor = System.Drawing.SystemColors.Window
		Me.txtArgs.CausesValidation = True
		Me.txtArgs.Enabled = True
		Me.txtArgs.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtArgs.HideSelection = True
		Me.txtArgs.ReadOnly = False
		Me.txtArgs.MaxLength = 0
		Me.txtArgs.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtArgs.MultiLine = False
		Me.txtArgs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtArgs.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtArgs.TabStop = True
		Me.txtArgs.Visible = True
		Me.txtArgs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtArgs.Name = "txtArgs"
		Me.txtName.AutoSize = False
		Me.txtName.Size = New System.Drawing.Size(185, 19)
		Me.txtName.Location = New System.Drawing.Point(8, 32)
		Me.txtName.TabIndex = 0
		Me.txtName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtName.AcceptsReturn = True
		Me.txtName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtName.BackColor = System.Drawing.SystemColors.Window
		Me.txtName.CausesValidation = True
		Me.txtName.Enabled = True
		Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtName.HideSelection = True
		Me.txtName.ReadOnly = False
		Me.txtName.MaxLength = 0
		Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtName.MultiLine = False
		Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtName.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtName.TabStop = True
		Me.txtName.Visible = True
		Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtName.Name = "txtName"
		Me.lblCallSyntax.Text = "Call Syntax:"
		Me.lblCallSyntax.Size = New System.Drawing.Size(55, 13)
		Me.lblCallSyntax.Location = New System.Drawing.Point(8, 96)
		Me.lblCallSyntax.TabIndex = 8
		Me.lblCallSyntax.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCallSyntax.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblCallSyntax.BackColor = System.Drawing.SystemColors.Control
		Me.lblCallSyntax.Enabled = True
		Me.lblCallSyntax.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCallSyntax.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCallSyntax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCallSyntax.UseMnemonic = True
		Me.lblCallSyntax.Visible = True
		Me.lblCallSyntax.AutoSize = True
		Me.lblCallSyntax.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblCallSyntax.Name = "lblCallSyntax"
		Me.lblArguments.Text = "Input Arguments:"
		Me.lblArguments.Size = New System.Drawing.Size(80, 13)
		Me.lblArguments.Location = New System.Drawing.Point(8, 56)
		Me.lblArguments.TabIndex = 3
		Me.lblArguments.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblArguments.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblArguments.BackColor = System.Drawing.SystemColors.Control
		Me.lblArguments.Enabled = True
		Me.lblArguments.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblArguments.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblArguments.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblArguments.UseMnemonic = True
		Me.lblArguments.Visible = True
		Me.lblArguments.AutoSize = True
		Me.lblArguments.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblArguments.Name = "lblArguments"
		Me.lblName.Text = "Stored Procedure &Name:"
		Me.lblName.Size = New System.Drawing.Size(117, 13)
		Me.lblName.Location = New System.Drawing.Point(8, 16)
		Me.lblName.TabIndex = 1
		Me.lblName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblName.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblName.BackColor = System.Drawing.SystemColors.Control
		Me.lblName.Enabled = True
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.UseMnemonic = True
		Me.lblName.Visible = True
		Me.lblName.AutoSize = True
		Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblName.Name = "lblName"
		Me.Controls.Add(chkShowinstructions)
		Me.Controls.Add(txtCallSyntax)
		Me.Controls.Add(txtTip)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(txtArgs)
		Me.Controls.Add(txtName)
		Me.Controls.Add(lblCallSyntax)
		Me.Controls.Add(lblArguments)
		Me.Controls.Add(lblName)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
