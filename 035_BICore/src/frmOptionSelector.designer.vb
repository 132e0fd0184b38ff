<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionSelector
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Form_Initialize_Designer()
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
	Public WithEvents scrScroll As System.Windows.Forms.VScrollBar
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents imgInfo As System.Windows.Forms.PictureBox
	Public WithEvents fraCommand As System.Windows.Forms.Panel
	Public WithEvents _optContType_0 As System.Windows.Forms.RadioButton
	Public WithEvents _chkOption_0 As System.Windows.Forms.CheckBox
	Public WithEvents picSelect As System.Windows.Forms.Panel
	Public WithEvents fraScroll As System.Windows.Forms.Panel
	Public WithEvents fraSelect As System.Windows.Forms.GroupBox
    Public WithEvents lblLongCaption As System.Windows.Forms.Label
    Public WithEvents chkOption As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Public WithEvents optContType As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptionSelector))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.imgInfo = New System.Windows.Forms.PictureBox()
		Me.fraSelect = New System.Windows.Forms.GroupBox()
		Me.scrScroll = New System.Windows.Forms.VScrollBar()
		Me.fraCommand = New System.Windows.Forms.Panel()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.fraScroll = New System.Windows.Forms.Panel()
		Me.picSelect = New System.Windows.Forms.Panel()
		Me._optContType_0 = New System.Windows.Forms.RadioButton()
		Me._chkOption_0 = New System.Windows.Forms.CheckBox()
		Me.lblLongCaption = New System.Windows.Forms.Label()
		Me.chkOption = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
		Me.optContType = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
		CType(Me.imgInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraSelect.SuspendLayout()
		Me.fraCommand.SuspendLayout()
		Me.fraScroll.SuspendLayout()
		Me.picSelect.SuspendLayout()
		CType(Me.chkOption, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.optContType, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'imgInfo
		'
		Me.imgInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgInfo.Image = CType(resources.GetObject("imgInfo.Image"), System.Drawing.Image)
		Me.imgInfo.Location = New System.Drawing.Point(8, 0)
		Me.imgInfo.Name = "imgInfo"
		Me.imgInfo.Size = New System.Drawing.Size(32, 32)
		Me.imgInfo.TabIndex = 4
		Me.imgInfo.TabStop = False
		Me.ToolTip1.SetToolTip(Me.imgInfo, "Online Help")
		Me.imgInfo.Visible = False
		'
		'fraSelect
		'
		Me.fraSelect.BackColor = System.Drawing.SystemColors.Control
		Me.fraSelect.Controls.Add(Me.scrScroll)
		Me.fraSelect.Controls.Add(Me.fraCommand)
		Me.fraSelect.Controls.Add(Me.fraScroll)
		Me.fraSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraSelect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraSelect.Location = New System.Drawing.Point(7, 23)
		Me.fraSelect.Name = "fraSelect"
		Me.fraSelect.Padding = New System.Windows.Forms.Padding(0)
		Me.fraSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraSelect.Size = New System.Drawing.Size(273, 177)
		Me.fraSelect.TabIndex = 0
		Me.fraSelect.TabStop = False
		Me.fraSelect.Text = "fraSelect"
		'
		'scrScroll
		'
		Me.scrScroll.Cursor = System.Windows.Forms.Cursors.Default
		Me.scrScroll.LargeChange = 1
		Me.scrScroll.Location = New System.Drawing.Point(256, 24)
		Me.scrScroll.Maximum = 32767
		Me.scrScroll.Name = "scrScroll"
		Me.scrScroll.Size = New System.Drawing.Size(17, 105)
		Me.scrScroll.TabIndex = 5
		Me.scrScroll.TabStop = True
		'
		'fraCommand
		'
		Me.fraCommand.BackColor = System.Drawing.SystemColors.Control
		Me.fraCommand.Controls.Add(Me.cmdCancel)
		Me.fraCommand.Controls.Add(Me.cmdOk)
		Me.fraCommand.Controls.Add(Me.imgInfo)
		Me.fraCommand.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraCommand.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraCommand.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCommand.Location = New System.Drawing.Point(0, 136)
		Me.fraCommand.Name = "fraCommand"
		Me.fraCommand.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCommand.Size = New System.Drawing.Size(257, 33)
		Me.fraCommand.TabIndex = 1
		Me.fraCommand.Text = "fraCommand"
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(166, 7)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOk
		'
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(85, 8)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(73, 25)
		Me.cmdOk.TabIndex = 2
		Me.cmdOk.Text = "OK"
		Me.cmdOk.UseVisualStyleBackColor = False
		'
		'fraScroll
		'
		Me.fraScroll.BackColor = System.Drawing.SystemColors.Control
		Me.fraScroll.Controls.Add(Me.picSelect)
		Me.fraScroll.Cursor = System.Windows.Forms.Cursors.Default
		Me.fraScroll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraScroll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraScroll.Location = New System.Drawing.Point(0, 16)
		Me.fraScroll.Name = "fraScroll"
		Me.fraScroll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraScroll.Size = New System.Drawing.Size(257, 113)
		Me.fraScroll.TabIndex = 4
		Me.fraScroll.Text = "fraScroll"
		'
		'picSelect
		'
		Me.picSelect.BackColor = System.Drawing.SystemColors.Control
		Me.picSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.picSelect.Controls.Add(Me._optContType_0)
		Me.picSelect.Controls.Add(Me._chkOption_0)
		Me.picSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.picSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picSelect.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picSelect.Location = New System.Drawing.Point(7, 4)
		Me.picSelect.Name = "picSelect"
		Me.picSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picSelect.Size = New System.Drawing.Size(250, 109)
		Me.picSelect.TabIndex = 7
		Me.picSelect.TabStop = True
		'
		'_optContType_0
		'
		Me._optContType_0.BackColor = System.Drawing.SystemColors.Control
		Me._optContType_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optContType_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optContType_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optContType.SetIndex(Me._optContType_0, CType(0, Short))
		Me._optContType_0.Location = New System.Drawing.Point(3, 34)
		Me._optContType_0.Name = "_optContType_0"
		Me._optContType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optContType_0.Size = New System.Drawing.Size(257, 41)
		Me._optContType_0.TabIndex = 9
		Me._optContType_0.TabStop = True
		Me._optContType_0.Text = "Option1"
		Me._optContType_0.UseVisualStyleBackColor = False
		Me._optContType_0.Visible = False
		'
		'_chkOption_0
		'
		Me._chkOption_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkOption_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkOption_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._chkOption_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkOption.SetIndex(Me._chkOption_0, CType(0, Short))
		Me._chkOption_0.Location = New System.Drawing.Point(3, 2)
		Me._chkOption_0.Name = "_chkOption_0"
		Me._chkOption_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkOption_0.Size = New System.Drawing.Size(257, 33)
		Me._chkOption_0.TabIndex = 8
		Me._chkOption_0.Text = "Check1"
		Me._chkOption_0.UseVisualStyleBackColor = False
		Me._chkOption_0.Visible = False
		'
		'lblLongCaption
		'
		Me.lblLongCaption.BackColor = System.Drawing.SystemColors.Control
		Me.lblLongCaption.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLongCaption.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLongCaption.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLongCaption.Location = New System.Drawing.Point(8, 0)
		Me.lblLongCaption.Name = "lblLongCaption"
		Me.lblLongCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLongCaption.Size = New System.Drawing.Size(241, 41)
		Me.lblLongCaption.TabIndex = 6
		Me.lblLongCaption.Text = "lblLongCaption"
		Me.lblLongCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblLongCaption.Visible = False
		'
		'frmOptionSelector
		'
		Me.AcceptButton = Me.cmdOk
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(287, 201)
		Me.ControlBox = False
		Me.Controls.Add(Me.fraSelect)
		Me.Controls.Add(Me.lblLongCaption)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOptionSelector"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.Text = "Caption Here"
		Me.TopMost = True
		CType(Me.imgInfo, System.ComponentModel.ISupportInitialize).EndInit()
		Me.fraSelect.ResumeLayout(False)
		Me.fraCommand.ResumeLayout(False)
		Me.fraScroll.ResumeLayout(False)
		Me.picSelect.ResumeLayout(False)
		CType(Me.chkOption, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.optContType, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
