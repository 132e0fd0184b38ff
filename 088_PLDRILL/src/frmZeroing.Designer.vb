<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmZeroing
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
    Public WithEvents arsRowSelection As IxmerixRangeSelector
    Public WithEvents chkUnhideFirst As System.Windows.Forms.CheckBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents arsColumn As IxmerixRangeSelector
	Public WithEvents lblColumn As System.Windows.Forms.Label
    Public WithEvents lblRowSelection As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmZeroing))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.arsRowSelection = New PLDRILL.IxmerixRangeSelector
		Me.chkUnhideFirst = New System.Windows.Forms.CheckBox
		Me.cmdOk = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.arsColumn = New PLDRILL.IxmerixRangeSelector
		Me.lblColumn = New System.Windows.Forms.Label
		Me.lblRowSelection = New System.Windows.Forms.Label
		Me.SuspendLayout()
		ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Enter Ranges For Hiding Zero Rows"
		Me.ClientSize = New System.Drawing.Size(211, 89)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.ControlBox = False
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
		Me.Name = "frmZeroing"
		Me.arsRowSelection.Size = New System.Drawing.Size(89, 17)
		Me.arsRowSelection.Location = New System.Drawing.Point(7, 29)
		Me.arsRowSelection.TabIndex = 5
		Me.arsRowSelection.Name = "arsRowSelection"
		Me.chkUnhideFirst.Text = "Unhide Hidden Rows First"
		Me.chkUnhideFirst.Size = New System.Drawing.Size(193, 17)
		Me.chkUnhideFirst.Location = New System.Drawing.Point(15, 156)
		Me.chkUnhideFirst.TabIndex = 4
		Me.chkUnhideFirst.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkUnhideFirst.Visible = False
		Me.chkUnhideFirst.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkUnhideFirst.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkUnhideFirst.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkUnhideFirst.BackColor = System.Drawing.SystemColors.Control
		Me.chkUnhideFirst.CausesValidation = True
		Me.chkUnhideFirst.Enabled = True
		Me.chkUnhideFirst.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkUnhideFirst.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkUnhideFirst.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkUnhideFirst.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkUnhideFirst.TabStop = True
		Me.chkUnhideFirst.Name = "chkUnhideFirst"
		Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOk.Text = "OK"
		Me.AcceptButton = CType(cmdOk, System.Windows.Forms.IButtonControl)
		Me.cmdOk.Size = New System.Drawing.Size(57, 25)
		Me.cmdOk.Location = New System.Drawing.Point(70, 56)
		Me.cmdOk.TabIndex = 2
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = CType(cmdCancel, System.Windows.Forms.IButtonControl)
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(134, 56)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.arsColumn.Size = New System.Drawing.Size(89, 17)
		Me.arsColumn.Location = New System.Drawing.Point(104, 29)
		Me.arsColumn.TabIndex = 6
		Me.arsColumn.Name = "arsColumn"
		Me.lblColumn.Text = "Column with &Values"
		Me.lblColumn.Size = New System.Drawing.Size(92, 13)
		Me.lblColumn.Location = New System.Drawing.Point(104, 8)
		Me.lblColumn.TabIndex = 1
		Me.lblColumn.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblColumn.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblColumn.BackColor = System.Drawing.SystemColors.Control
		Me.lblColumn.Enabled = True
		Me.lblColumn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblColumn.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblColumn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblColumn.UseMnemonic = True
		Me.lblColumn.Visible = True
		Me.lblColumn.AutoSize = True
		Me.lblColumn.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblColumn.Name = "lblColumn"
		Me.lblRowSelection.Text = "&Row Range"
		Me.lblRowSelection.Size = New System.Drawing.Size(57, 13)
		Me.lblRowSelection.Location = New System.Drawing.Point(8, 8)
		Me.lblRowSelection.TabIndex = 0
		Me.lblRowSelection.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRowSelection.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblRowSelection.BackColor = System.Drawing.SystemColors.Control
		Me.lblRowSelection.Enabled = True
		Me.lblRowSelection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblRowSelection.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRowSelection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRowSelection.UseMnemonic = True
		Me.lblRowSelection.Visible = True
		Me.lblRowSelection.AutoSize = True
		Me.lblRowSelection.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblRowSelection.Name = "lblRowSelection"
		Me.Controls.Add(arsRowSelection)
		Me.Controls.Add(chkUnhideFirst)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(arsColumn)
		Me.Controls.Add(lblColumn)
		Me.Controls.Add(lblRowSelection)
		Me.ResumeLayout(False)
		Me.PerformLayout()
    End Sub

#End Region 
End Class
