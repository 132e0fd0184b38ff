<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParam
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
	Public WithEvents scrParams As System.Windows.Forms.VScrollBar
	Public WithEvents _cmdSelect_0 As System.Windows.Forms.Button
	Public WithEvents _txtSelect_0 As System.Windows.Forms.TextBox
	Public WithEvents _lblSelect_0 As System.Windows.Forms.Label
	Public WithEvents _lblOp_0 As System.Windows.Forms.Label
	Public WithEvents fraParamBoxes As System.Windows.Forms.Panel
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents _lblType_0 As System.Windows.Forms.Label
	Public WithEvents _fraParam_0 As System.Windows.Forms.Panel
	Public WithEvents tabEdit As Telerik.WinControls.UI.RadPageView
	Public WithEvents _stsMain_Panel1 As System.Windows.Forms.ToolStripStatusLabel
	Public WithEvents stsMain As System.Windows.Forms.StatusStrip
	Public WithEvents imgRep2 As System.Windows.Forms.PictureBox
	Public WithEvents imgRep As System.Windows.Forms.PictureBox
	Public WithEvents lblRepName As System.Windows.Forms.Label
	Public WithEvents cmdSelect As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents fraParam As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
	Public WithEvents lblOp As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents lblSelect As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents lblType As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents txtSelect As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmParam))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._fraParam_0 = New System.Windows.Forms.Panel
		Me.scrParams = New System.Windows.Forms.VScrollBar
		Me.fraParamBoxes = New System.Windows.Forms.Panel
		Me._cmdSelect_0 = New System.Windows.Forms.Button
		Me._txtSelect_0 = New System.Windows.Forms.TextBox
		Me._lblSelect_0 = New System.Windows.Forms.Label
		Me._lblOp_0 = New System.Windows.Forms.Label
		Me.cmdOk = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me._lblType_0 = New System.Windows.Forms.Label
		Me.tabEdit = New Telerik.WinControls.UI.RadPageView
		Me.stsMain = New System.Windows.Forms.StatusStrip
		Me._stsMain_Panel1 = New System.Windows.Forms.ToolStripStatusLabel
		Me.imgRep2 = New System.Windows.Forms.PictureBox
		Me.imgRep = New System.Windows.Forms.PictureBox
		Me.lblRepName = New System.Windows.Forms.Label
		Me.cmdSelect = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.fraParam = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(components)
		Me.lblOp = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.lblSelect = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.lblType = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.txtSelect = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(components)
		Me._fraParam_0.SuspendLayout()
		Me.fraParamBoxes.SuspendLayout()
		Me.stsMain.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.tabEdit, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdSelect, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.fraParam, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblOp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblSelect, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblType, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtSelect, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Enter Report Parameters"
		Me.ClientSize = New System.Drawing.Size(256, 497)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.ControlBox = False
		Me.Icon = CType(resources.GetObject("frmParam.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmParam"
		Me._fraParam_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._fraParam_0.Size = New System.Drawing.Size(257, 201)
		Me._fraParam_0.Location = New System.Drawing.Point(0, 264)
		Me._fraParam_0.TabIndex = 2
		Me._fraParam_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._fraParam_0.BackColor = System.Drawing.Color.White
		Me._fraParam_0.Enabled = True
		Me._fraParam_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._fraParam_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._fraParam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraParam_0.Visible = True
		Me._fraParam_0.Name = "_fraParam_0"
		Me.scrParams.Size = New System.Drawing.Size(17, 25)
		Me.scrParams.Location = New System.Drawing.Point(8, 168)
		Me.scrParams.TabIndex = 12
		Me.scrParams.CausesValidation = True
		Me.scrParams.Enabled = True
		Me.scrParams.LargeChange = 1
		Me.scrParams.Maximum = 32767
		Me.scrParams.Minimum = 0
		Me.scrParams.Cursor = System.Windows.Forms.Cursors.Default
		Me.scrParams.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.scrParams.SmallChange = 1
		Me.scrParams.TabStop = True
		Me.scrParams.Value = 0
		Me.scrParams.Visible = True
		Me.scrParams.Name = "scrParams"
		Me.fraParamBoxes.Size = New System.Drawing.Size(257, 81)
		Me.fraParamBoxes.Location = New System.Drawing.Point(0, 0)
		Me.fraParamBoxes.TabIndex = 7
		Me.fraParamBoxes.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraParamBoxes.BackColor = System.Drawing.Color.White
		Me.fraParamBoxes.Enabled = True
		Me.fraParamBoxes.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraParamBoxes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraParamBoxes.Visible = True
		Me.fraParamBoxes.Padding = New System.Windows.Forms.Padding(0)
		Me.fraParamBoxes.Name = "fraParamBoxes"
		Me._cmdSelect_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me._cmdSelect_0.Text = "..."
		Me._cmdSelect_0.Enabled = False
		Me._cmdSelect_0.Size = New System.Drawing.Size(25, 19)
		Me._cmdSelect_0.Location = New System.Drawing.Point(224, 32)
		Me._cmdSelect_0.TabIndex = 9
		Me._cmdSelect_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdSelect_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdSelect_0.CausesValidation = True
		Me._cmdSelect_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdSelect_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdSelect_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdSelect_0.TabStop = True
		Me._cmdSelect_0.Name = "_cmdSelect_0"
		Me._txtSelect_0.AutoSize = False
		Me._txtSelect_0.Size = New System.Drawing.Size(217, 19)
		Me._txtSelect_0.Location = New System.Drawing.Point(8, 32)
		Me._txtSelect_0.TabIndex = 8
		Me.ToolTip1.SetToolTip(Me._txtSelect_0, "Enter the Parameter Value Here")
		Me._txtSelect_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtSelect_0.AcceptsReturn = True
		Me._txtSelect_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me._txtSelect_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtSelect_0.CausesValidation = True
		Me._txtSelect_0.Enabled = True
		Me._txtSelect_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtSelect_0.HideSelection = True
		Me._txtSelect_0.ReadOnly = False
		Me._txtSelect_0.MaxLength = 0
		Me._txtSelect_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtSelect_0.MultiLine = False
		Me._txtSelect_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtSelect_0.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me._txtSelect_0.TabStop = True
		Me._txtSelect_0.Visible = True
		Me._txtSelect_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._txtSelect_0.Name = "_txtSelect_0"
		Me._lblSelect_0.Text = "Parameter Name"
		Me._lblSelect_0.Size = New System.Drawing.Size(81, 13)
		Me._lblSelect_0.Location = New System.Drawing.Point(8, 16)
		Me._lblSelect_0.TabIndex = 11
		Me._lblSelect_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblSelect_0.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._lblSelect_0.BackColor = System.Drawing.Color.White
		Me._lblSelect_0.Enabled = True
		Me._lblSelect_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelect_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelect_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelect_0.UseMnemonic = True
		Me._lblSelect_0.Visible = True
		Me._lblSelect_0.AutoSize = True
		Me._lblSelect_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._lblSelect_0.Name = "_lblSelect_0"
		Me._lblOp_0.Text = "Op"
		Me._lblOp_0.ForeColor = System.Drawing.Color.Black
		Me._lblOp_0.Size = New System.Drawing.Size(14, 13)
		Me._lblOp_0.Location = New System.Drawing.Point(208, 16)
		Me._lblOp_0.TabIndex = 10
		Me._lblOp_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblOp_0.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._lblOp_0.BackColor = System.Drawing.Color.White
		Me._lblOp_0.Enabled = True
		Me._lblOp_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblOp_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblOp_0.UseMnemonic = True
		Me._lblOp_0.Visible = True
		Me._lblOp_0.AutoSize = True
		Me._lblOp_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._lblOp_0.Name = "_lblOp_0"
		Me.cmdOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOk.Text = "OK"
		Me.AcceptButton = Me.cmdOk
		Me.cmdOk.Size = New System.Drawing.Size(57, 25)
		Me.cmdOk.Location = New System.Drawing.Point(120, 168)
		Me.cmdOk.TabIndex = 0
		Me.ToolTip1.SetToolTip(Me.cmdOk, "Run the Report")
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
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(184, 168)
		Me.cmdCancel.TabIndex = 1
		Me.ToolTip1.SetToolTip(Me.cmdCancel, "Cancel the Report")
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me._lblType_0.Text = "Field Type"
		Me._lblType_0.Size = New System.Drawing.Size(105, 29)
		Me._lblType_0.Location = New System.Drawing.Point(256, 24)
		Me._lblType_0.TabIndex = 4
		Me._lblType_0.Visible = False
		Me._lblType_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblType_0.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._lblType_0.BackColor = System.Drawing.Color.White
		Me._lblType_0.Enabled = True
		Me._lblType_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblType_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblType_0.UseMnemonic = True
		Me._lblType_0.AutoSize = True
		Me._lblType_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._lblType_0.Name = "_lblType_0"
		Me.tabEdit.Size = New System.Drawing.Size(417, 49)
		Me.tabEdit.Location = New System.Drawing.Point(0, 48)
		Me.tabEdit.TabIndex = 3
		Me.tabEdit.Name = "tabEdit"
		Me.tabEdit.ViewMode = Telerik.WinControls.UI.PageViewMode.Strip
		CType(Me.tabEdit.GetChildAt(0), Telerik.WinControls.UI.RadPageViewStripElement).StripButtons = (CType(-1, Telerik.WinControls.UI.StripViewButtons))
		Me.stsMain.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.stsMain.Size = New System.Drawing.Size(256, 17)
		Me.stsMain.Location = New System.Drawing.Point(0, 480)
		Me.stsMain.TabIndex = 6
		Me.stsMain.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.stsMain.Name = "stsMain"
		Me._stsMain_Panel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
		Me._stsMain_Panel1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		Me._stsMain_Panel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._stsMain_Panel1.BorderSides = (CType(((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
					Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
					Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom)), System.Windows.Forms.ToolStripStatusLabelBorderSides))
		Me._stsMain_Panel1.Margin = New System.Windows.Forms.Padding(0)
		Me._stsMain_Panel1.Size = New System.Drawing.Size(96, 17)
		Me._stsMain_Panel1.AutoSize = False
		Me.imgRep2.Size = New System.Drawing.Size(16, 16)
		Me.imgRep2.Location = New System.Drawing.Point(240, 168)
		Me.imgRep2.Image = CType(resources.GetObject("imgRep2.Image"), System.Drawing.Image)
		Me.imgRep2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.imgRep2.Visible = False
		Me.imgRep2.Enabled = True
		Me.imgRep2.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgRep2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.imgRep2.Name = "imgRep2"
		Me.imgRep.Size = New System.Drawing.Size(16, 16)
		Me.imgRep.Location = New System.Drawing.Point(0, 168)
		Me.imgRep.Image = CType(resources.GetObject("imgRep.Image"), System.Drawing.Image)
		Me.imgRep.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.imgRep.Visible = False
		Me.imgRep.Enabled = True
		Me.imgRep.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgRep.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.imgRep.Name = "imgRep"
		Me.lblRepName.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblRepName.BackColor = System.Drawing.Color.Transparent
		Me.lblRepName.Text = "lblRepName"
		Me.lblRepName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRepName.ForeColor = System.Drawing.Color.Black
		Me.lblRepName.Size = New System.Drawing.Size(193, 20)
		Me.lblRepName.Location = New System.Drawing.Point(32, 168)
		Me.lblRepName.TabIndex = 5
		Me.lblRepName.Enabled = True
		Me.lblRepName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblRepName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRepName.UseMnemonic = True
		Me.lblRepName.Visible = True
		Me.lblRepName.AutoSize = False
		Me.lblRepName.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblRepName.Name = "lblRepName"
		Me.Controls.Add(_fraParam_0)
		Me.Controls.Add(tabEdit)
		Me.Controls.Add(stsMain)
		Me.Controls.Add(imgRep2)
		Me.Controls.Add(imgRep)
		Me.Controls.Add(lblRepName)
		Me._fraParam_0.Controls.Add(scrParams)
		Me._fraParam_0.Controls.Add(fraParamBoxes)
		Me._fraParam_0.Controls.Add(cmdOk)
		Me._fraParam_0.Controls.Add(cmdCancel)
		Me._fraParam_0.Controls.Add(_lblType_0)
		Me.fraParamBoxes.Controls.Add(_cmdSelect_0)
		Me.fraParamBoxes.Controls.Add(_txtSelect_0)
		Me.fraParamBoxes.Controls.Add(_lblSelect_0)
		Me.fraParamBoxes.Controls.Add(_lblOp_0)
		Me.stsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me._stsMain_Panel1})
		Me.cmdSelect.SetIndex(_cmdSelect_0, CType(0, Short))
		Me.fraParam.SetIndex(_fraParam_0, CType(0, Short))
		Me.lblOp.SetIndex(_lblOp_0, CType(0, Short))
		Me.lblSelect.SetIndex(_lblSelect_0, CType(0, Short))
		Me.lblType.SetIndex(_lblType_0, CType(0, Short))
		Me.txtSelect.SetIndex(_txtSelect_0, CType(0, Short))
		CType(Me.txtSelect, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblType, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblSelect, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblOp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.fraParam, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdSelect, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.tabEdit, System.ComponentModel.ISupportInitialize).EndInit()
		Me._fraParam_0.ResumeLayout(False)
		Me.fraParamBoxes.ResumeLayout(False)
		Me.stsMain.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
