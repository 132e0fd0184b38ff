Imports System.Drawing.Color

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmStamp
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
	Public WithEvents chkHideContIP As System.Windows.Forms.CheckBox
	Public WithEvents chkHipeExprIP As System.Windows.Forms.CheckBox
	Public WithEvents fraProtection As System.Windows.Forms.GroupBox
	Public WithEvents optCreatorNoChange As System.Windows.Forms.RadioButton
	Public WithEvents optCreatorTakeover As System.Windows.Forms.RadioButton
	Public WithEvents optCreatorRemove As System.Windows.Forms.RadioButton
	Public WithEvents optCreatorChange As System.Windows.Forms.RadioButton
	Public WithEvents txtCreatorChange As System.Windows.Forms.TextBox
	Public WithEvents fraOwnerShip As System.Windows.Forms.GroupBox
	Public WithEvents optAnyone As System.Windows.Forms.RadioButton
	Public WithEvents optStampCompany As System.Windows.Forms.RadioButton
	Public WithEvents optStampAnyone As System.Windows.Forms.RadioButton
	Public WithEvents txtStampCompany As System.Windows.Forms.TextBox
	Public WithEvents fraUsage As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.fraProtection = New System.Windows.Forms.GroupBox()
        Me.chkHideContIP = New System.Windows.Forms.CheckBox()
        Me.chkHipeExprIP = New System.Windows.Forms.CheckBox()
        Me.fraOwnerShip = New System.Windows.Forms.GroupBox()
        Me.optCreatorNoChange = New System.Windows.Forms.RadioButton()
        Me.optCreatorTakeover = New System.Windows.Forms.RadioButton()
        Me.optCreatorRemove = New System.Windows.Forms.RadioButton()
        Me.optCreatorChange = New System.Windows.Forms.RadioButton()
        Me.txtCreatorChange = New System.Windows.Forms.TextBox()
        Me.fraUsage = New System.Windows.Forms.GroupBox()
        Me.optAnyone = New System.Windows.Forms.RadioButton()
        Me.optStampCompany = New System.Windows.Forms.RadioButton()
        Me.optStampAnyone = New System.Windows.Forms.RadioButton()
        Me.txtStampCompany = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.fraProtection.SuspendLayout()
        Me.fraOwnerShip.SuspendLayout()
        Me.fraUsage.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(280, 400)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'fraProtection
        '
        Me.fraProtection.BackColor = System.Drawing.SystemColors.Control
        Me.fraProtection.Controls.Add(Me.chkHideContIP)
        Me.fraProtection.Controls.Add(Me.chkHipeExprIP)
        Me.fraProtection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraProtection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraProtection.Location = New System.Drawing.Point(8, 312)
        Me.fraProtection.Name = "fraProtection"
        Me.fraProtection.Padding = New System.Windows.Forms.Padding(0)
        Me.fraProtection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraProtection.Size = New System.Drawing.Size(361, 81)
        Me.fraProtection.TabIndex = 8
        Me.fraProtection.TabStop = False
        Me.fraProtection.Text = "Protection within Destination System(s)"
        '
        'chkHideContIP
        '
        Me.chkHideContIP.BackColor = System.Drawing.SystemColors.Control
        Me.chkHideContIP.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHideContIP.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHideContIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHideContIP.Location = New System.Drawing.Point(16, 16)
        Me.chkHideContIP.Name = "chkHideContIP"
        Me.chkHideContIP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHideContIP.Size = New System.Drawing.Size(217, 25)
        Me.chkHideContIP.TabIndex = 10
        Me.chkHideContIP.Text = "Lock Container in destination system(s)"
        Me.chkHideContIP.UseVisualStyleBackColor = False
        '
        'chkHipeExprIP
        '
        Me.chkHipeExprIP.BackColor = System.Drawing.SystemColors.Control
        Me.chkHipeExprIP.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHipeExprIP.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHipeExprIP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHipeExprIP.Location = New System.Drawing.Point(16, 40)
        Me.chkHipeExprIP.Name = "chkHipeExprIP"
        Me.chkHipeExprIP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHipeExprIP.Size = New System.Drawing.Size(233, 25)
        Me.chkHipeExprIP.TabIndex = 9
        Me.chkHipeExprIP.Text = "Lock Expressions in destination system(s)"
        Me.chkHipeExprIP.UseVisualStyleBackColor = False
        '
        'fraOwnerShip
        '
        Me.fraOwnerShip.BackColor = System.Drawing.SystemColors.Control
        Me.fraOwnerShip.Controls.Add(Me.optCreatorNoChange)
        Me.fraOwnerShip.Controls.Add(Me.optCreatorTakeover)
        Me.fraOwnerShip.Controls.Add(Me.optCreatorRemove)
        Me.fraOwnerShip.Controls.Add(Me.optCreatorChange)
        Me.fraOwnerShip.Controls.Add(Me.txtCreatorChange)
        Me.fraOwnerShip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOwnerShip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOwnerShip.Location = New System.Drawing.Point(8, 152)
        Me.fraOwnerShip.Name = "fraOwnerShip"
        Me.fraOwnerShip.Padding = New System.Windows.Forms.Padding(0)
        Me.fraOwnerShip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOwnerShip.Size = New System.Drawing.Size(361, 153)
        Me.fraOwnerShip.TabIndex = 6
        Me.fraOwnerShip.TabStop = False
        Me.fraOwnerShip.Text = "Container Ownership in Destination System(s)"
        '
        'optCreatorNoChange
        '
        Me.optCreatorNoChange.BackColor = System.Drawing.SystemColors.Control
        Me.optCreatorNoChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCreatorNoChange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCreatorNoChange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCreatorNoChange.Location = New System.Drawing.Point(16, 24)
        Me.optCreatorNoChange.Name = "optCreatorNoChange"
        Me.optCreatorNoChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCreatorNoChange.Size = New System.Drawing.Size(265, 17)
        Me.optCreatorNoChange.TabIndex = 15
        Me.optCreatorNoChange.TabStop = True
        Me.optCreatorNoChange.Text = "Retain Existing Ownership"
        Me.optCreatorNoChange.UseVisualStyleBackColor = False
        '
        'optCreatorTakeover
        '
        Me.optCreatorTakeover.BackColor = System.Drawing.SystemColors.Control
        Me.optCreatorTakeover.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCreatorTakeover.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCreatorTakeover.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCreatorTakeover.Location = New System.Drawing.Point(16, 72)
        Me.optCreatorTakeover.Name = "optCreatorTakeover"
        Me.optCreatorTakeover.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCreatorTakeover.Size = New System.Drawing.Size(265, 17)
        Me.optCreatorTakeover.TabIndex = 13
        Me.optCreatorTakeover.TabStop = True
        Me.optCreatorTakeover.Text = "Allow destination system to take over Ownership"
        Me.optCreatorTakeover.UseVisualStyleBackColor = False
        '
        'optCreatorRemove
        '
        Me.optCreatorRemove.BackColor = System.Drawing.SystemColors.Control
        Me.optCreatorRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCreatorRemove.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCreatorRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCreatorRemove.Location = New System.Drawing.Point(16, 48)
        Me.optCreatorRemove.Name = "optCreatorRemove"
        Me.optCreatorRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCreatorRemove.Size = New System.Drawing.Size(265, 17)
        Me.optCreatorRemove.TabIndex = 12
        Me.optCreatorRemove.TabStop = True
        Me.optCreatorRemove.Text = "Remove Creator Ownership from Container"
        Me.optCreatorRemove.UseVisualStyleBackColor = False
        '
        'optCreatorChange
        '
        Me.optCreatorChange.BackColor = System.Drawing.SystemColors.Control
        Me.optCreatorChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCreatorChange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCreatorChange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCreatorChange.Location = New System.Drawing.Point(16, 96)
        Me.optCreatorChange.Name = "optCreatorChange"
        Me.optCreatorChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCreatorChange.Size = New System.Drawing.Size(265, 17)
        Me.optCreatorChange.TabIndex = 11
        Me.optCreatorChange.TabStop = True
        Me.optCreatorChange.Text = "Change Owner to at Import: - "
        Me.optCreatorChange.UseVisualStyleBackColor = False
        '
        'txtCreatorChange
        '
        Me.txtCreatorChange.AcceptsReturn = True
        Me.txtCreatorChange.BackColor = System.Drawing.SystemColors.Window
        Me.txtCreatorChange.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCreatorChange.Enabled = False
        Me.txtCreatorChange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCreatorChange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCreatorChange.Location = New System.Drawing.Point(32, 120)
        Me.txtCreatorChange.MaxLength = 0
        Me.txtCreatorChange.Name = "txtCreatorChange"
        Me.txtCreatorChange.ReadOnly = True
        Me.txtCreatorChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCreatorChange.Size = New System.Drawing.Size(233, 19)
        Me.txtCreatorChange.TabIndex = 7
        '
        'fraUsage
        '
        Me.fraUsage.BackColor = System.Drawing.SystemColors.Control
        Me.fraUsage.Controls.Add(Me.optAnyone)
        Me.fraUsage.Controls.Add(Me.optStampCompany)
        Me.fraUsage.Controls.Add(Me.optStampAnyone)
        Me.fraUsage.Controls.Add(Me.txtStampCompany)
        Me.fraUsage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraUsage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraUsage.Location = New System.Drawing.Point(8, 8)
        Me.fraUsage.Name = "fraUsage"
        Me.fraUsage.Padding = New System.Windows.Forms.Padding(0)
        Me.fraUsage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraUsage.Size = New System.Drawing.Size(361, 137)
        Me.fraUsage.TabIndex = 1
        Me.fraUsage.TabStop = False
        Me.fraUsage.Text = "Export file Usage"
        '
        'optAnyone
        '
        Me.optAnyone.BackColor = System.Drawing.SystemColors.Control
        Me.optAnyone.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAnyone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAnyone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAnyone.Location = New System.Drawing.Point(16, 24)
        Me.optAnyone.Name = "optAnyone"
        Me.optAnyone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAnyone.Size = New System.Drawing.Size(329, 18)
        Me.optAnyone.TabIndex = 5
        Me.optAnyone.TabStop = True
        Me.optAnyone.Text = "Allow anyone to import and export for re-distribution"
        Me.optAnyone.UseVisualStyleBackColor = False
        '
        'optStampCompany
        '
        Me.optStampCompany.BackColor = System.Drawing.SystemColors.Control
        Me.optStampCompany.Cursor = System.Windows.Forms.Cursors.Default
        Me.optStampCompany.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optStampCompany.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStampCompany.Location = New System.Drawing.Point(16, 72)
        Me.optStampCompany.Name = "optStampCompany"
        Me.optStampCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optStampCompany.Size = New System.Drawing.Size(329, 18)
        Me.optStampCompany.TabIndex = 4
        Me.optStampCompany.TabStop = True
        Me.optStampCompany.Text = "Allow only this named Company to import the file: - "
        Me.optStampCompany.UseVisualStyleBackColor = False
        '
        'optStampAnyone
        '
        Me.optStampAnyone.BackColor = System.Drawing.SystemColors.Control
        Me.optStampAnyone.Cursor = System.Windows.Forms.Cursors.Default
        Me.optStampAnyone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optStampAnyone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStampAnyone.Location = New System.Drawing.Point(16, 48)
        Me.optStampAnyone.Name = "optStampAnyone"
        Me.optStampAnyone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optStampAnyone.Size = New System.Drawing.Size(329, 18)
        Me.optStampAnyone.TabIndex = 3
        Me.optStampAnyone.TabStop = True
        Me.optStampAnyone.Text = "Allow anyone to import and export but not export for re-distribution"
        Me.optStampAnyone.UseVisualStyleBackColor = False
        '
        'txtStampCompany
        '
        Me.txtStampCompany.AcceptsReturn = True
        Me.txtStampCompany.BackColor = System.Drawing.SystemColors.Window
        Me.txtStampCompany.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStampCompany.Enabled = False
        Me.txtStampCompany.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStampCompany.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStampCompany.Location = New System.Drawing.Point(16, 96)
        Me.txtStampCompany.MaxLength = 0
        Me.txtStampCompany.Name = "txtStampCompany"
        Me.txtStampCompany.ReadOnly = True
        Me.txtStampCompany.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStampCompany.Size = New System.Drawing.Size(257, 19)
        Me.txtStampCompany.TabIndex = 2
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(192, 400)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(73, 22)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&Ok"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'frmStamp
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(382, 431)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraProtection)
        Me.Controls.Add(Me.fraOwnerShip)
        Me.Controls.Add(Me.fraUsage)
        Me.Controls.Add(Me.cmdOK)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmStamp"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Export Options"
        Me.fraProtection.ResumeLayout(False)
        Me.fraOwnerShip.ResumeLayout(False)
        Me.fraUsage.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
