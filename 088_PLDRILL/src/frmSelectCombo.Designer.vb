<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectCombo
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
	Public WithEvents chkUseRepCode As System.Windows.Forms.CheckBox
	Public WithEvents lstSelect As System.Windows.Forms.ListView
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelectCombo))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.chkUseRepCode = New System.Windows.Forms.CheckBox()
		Me.lstSelect = New System.Windows.Forms.ListView()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.Text = "Select"
		Me.ClientSize = New System.Drawing.Size(372, 247)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.ControlBox = False
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmSelectCombo"
		Me.chkUseRepCode.Text = "Use Report Code"
		Me.chkUseRepCode.Size = New System.Drawing.Size(193, 17)
		Me.chkUseRepCode.Location = New System.Drawing.Point(8, 184)
		Me.chkUseRepCode.TabIndex = 3
		Me.chkUseRepCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkUseRepCode.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkUseRepCode.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkUseRepCode.BackColor = System.Drawing.SystemColors.Control
		Me.chkUseRepCode.CausesValidation = True
		Me.chkUseRepCode.Enabled = True
		Me.chkUseRepCode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkUseRepCode.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkUseRepCode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkUseRepCode.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkUseRepCode.TabStop = True
		Me.chkUseRepCode.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkUseRepCode.Visible = True
		Me.chkUseRepCode.Name = "chkUseRepCode"
		Me.lstSelect.Size = New System.Drawing.Size(353, 169)
		Me.lstSelect.Location = New System.Drawing.Point(8, 8)
		Me.lstSelect.TabIndex = 2
		Me.lstSelect.View = System.Windows.Forms.View.Details
		Me.lstSelect.LabelEdit = False
		Me.lstSelect.LabelWrap = True
		Me.lstSelect.HideSelection = True
		Me.lstSelect.FullRowSelect = True
		Me.lstSelect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstSelect.BackColor = System.Drawing.SystemColors.Window
		Me.lstSelect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstSelect.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstSelect.Name = "lstSelect"
		Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOk.Text = "OK"
		Me.AcceptButton = cmdOk
		Me.cmdOk.Size = New System.Drawing.Size(57, 25)
		Me.cmdOk.Location = New System.Drawing.Point(240, 216)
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
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(304, 216)
		Me.cmdCancel.TabIndex = 0
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.Controls.Add(chkUseRepCode)
		Me.Controls.Add(lstSelect)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(cmdCancel)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
