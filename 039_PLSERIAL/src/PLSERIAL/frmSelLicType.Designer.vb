Namespace PLSERIAL
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSelLicType
	Inherits System.Windows.Forms.Form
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
	Public WithEvents _optType_3 As System.Windows.Forms.RadioButton
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents _optType_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optType_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optType_0 As System.Windows.Forms.RadioButton
	Public WithEvents lblInstruct As System.Windows.Forms.Label
	Public WithEvents optType As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSelLicType))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._optType_3 = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me._optType_2 = New System.Windows.Forms.RadioButton()
        Me._optType_1 = New System.Windows.Forms.RadioButton()
        Me._optType_0 = New System.Windows.Forms.RadioButton()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.optType = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        CType(Me.optType, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'frmSelLicType
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Select License Type"
        Me.ClientSize = New System.Drawing.Size(218, 236)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.ControlBox = False
        Me.Icon = CType(resources.GetObject("frmSelLicType.Icon"), System.Drawing.Icon)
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
        Me.Name = "frmSelLicType"
        '
        '_optType_3
        '
        Me._optType_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optType_3.Text = "optRMNG"
        Me._optType_3.Size = New System.Drawing.Size(185, 25)
        Me._optType_3.Location = New System.Drawing.Point(8, 104)
        Me._optType_3.TabIndex = 6
        Me._optType_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optType_3.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optType_3.BackColor = System.Drawing.SystemColors.Control
        Me._optType_3.CausesValidation = True
        Me._optType_3.Enabled = True
        Me._optType_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optType_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optType_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optType_3.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optType_3.TabStop = True
        Me._optType_3.Checked = False
        Me._optType_3.Visible = True
        Me._optType_3.Name = "_optType_3"
        '
        'cmdOK
        '
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOK.Text = "OK"
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Size = New System.Drawing.Size(73, 22)
        Me.cmdOK.Location = New System.Drawing.Point(32, 136)
        Me.cmdOK.TabIndex = 5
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
        'cmdCancel
        '
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdCancel
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
        Me.cmdCancel.Location = New System.Drawing.Point(115, 136)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        '
        '_optType_2
        '
        Me._optType_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optType_2.Text = "optWeb"
        Me._optType_2.Size = New System.Drawing.Size(185, 25)
        Me._optType_2.Location = New System.Drawing.Point(8, 72)
        Me._optType_2.TabIndex = 2
        Me._optType_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optType_2.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optType_2.BackColor = System.Drawing.SystemColors.Control
        Me._optType_2.CausesValidation = True
        Me._optType_2.Enabled = True
        Me._optType_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optType_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optType_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optType_2.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optType_2.TabStop = True
        Me._optType_2.Checked = False
        Me._optType_2.Visible = True
        Me._optType_2.Name = "_optType_2"
        '
        '_optType_1
        '
        Me._optType_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optType_1.Text = "optPR1"
        Me._optType_1.Size = New System.Drawing.Size(185, 25)
        Me._optType_1.Location = New System.Drawing.Point(8, 40)
        Me._optType_1.TabIndex = 1
        Me._optType_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optType_1.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optType_1.BackColor = System.Drawing.SystemColors.Control
        Me._optType_1.CausesValidation = True
        Me._optType_1.Enabled = True
        Me._optType_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optType_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optType_1.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optType_1.TabStop = True
        Me._optType_1.Checked = False
        Me._optType_1.Visible = True
        Me._optType_1.Name = "_optType_1"
        '
        '_optType_0
        '
        Me._optType_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optType_0.Text = "optStd"
        Me._optType_0.Size = New System.Drawing.Size(177, 25)
        Me._optType_0.Location = New System.Drawing.Point(8, 8)
        Me._optType_0.TabIndex = 0
        Me._optType_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optType_0.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._optType_0.BackColor = System.Drawing.SystemColors.Control
        Me._optType_0.CausesValidation = True
        Me._optType_0.Enabled = True
        Me._optType_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optType_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optType_0.Appearance = System.Windows.Forms.Appearance.Normal
        Me._optType_0.TabStop = True
        Me._optType_0.Checked = False
        Me._optType_0.Visible = True
        Me._optType_0.Name = "_optType_0"
        '
        'lblInstruct
        '
        Me.lblInstruct.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblInstruct.Text = "This is the first time that this workstation is attempting to access Evdavia. Pl" & _
"ease select the type of license that the workstation requires."
        Me.lblInstruct.Size = New System.Drawing.Size(209, 57)
        Me.lblInstruct.Location = New System.Drawing.Point(8, 168)
        Me.lblInstruct.TabIndex = 3
        Me.lblInstruct.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.BackColor = System.Drawing.SystemColors.Control
        Me.lblInstruct.Enabled = True
        Me.lblInstruct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInstruct.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInstruct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInstruct.UseMnemonic = True
        Me.lblInstruct.Visible = True
        Me.lblInstruct.AutoSize = False
        Me.lblInstruct.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblInstruct.Name = "lblInstruct"
        Me.Controls.Add(_optType_3)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(_optType_2)
        Me.Controls.Add(_optType_1)
        Me.Controls.Add(_optType_0)
        Me.Controls.Add(lblInstruct)
        Me.optType.SetIndex(_optType_3, CType(3, Short))
        Me.optType.SetIndex(_optType_2, CType(2, Short))
        Me.optType.SetIndex(_optType_1, CType(1, Short))
        Me.optType.SetIndex(_optType_0, CType(0, Short))
        CType(Me.optType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
End Namespace
