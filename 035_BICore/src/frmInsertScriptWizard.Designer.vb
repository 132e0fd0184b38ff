<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmInsertScriptWizard
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		initialized = True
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
	Public WithEvents rtfExample As System.Windows.Forms.RichTextBox
	Public WithEvents _txtParam_0 As System.Windows.Forms.TextBox
	Public WithEvents _lstCmnds_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lstCmnds_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Public WithEvents lstCmnds As System.Windows.Forms.ListView
	Public WithEvents txtDescription As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents rtfUserCommand As System.Windows.Forms.RichTextBox
	Public WithEvents lblUserCommand As System.Windows.Forms.Label
	Public WithEvents _lblParam_0 As System.Windows.Forms.Label
	Public WithEvents lblEg As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblDescription As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	'DO NOT REMOVE OR MODIFY CODE BETWEEN #Region AND #End Region
	Public WithEvents lblParam As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents txtParam As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInsertScriptWizard))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.rtfExample = New System.Windows.Forms.RichTextBox()
		Me._txtParam_0 = New System.Windows.Forms.TextBox()
		Me.lstCmnds = New System.Windows.Forms.ListView()
		Me._lstCmnds_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader()
		Me._lstCmnds_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader()
		Me.txtDescription = New System.Windows.Forms.TextBox()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOk = New System.Windows.Forms.Button()
		Me.rtfUserCommand = New System.Windows.Forms.RichTextBox()
		Me.lblUserCommand = New System.Windows.Forms.Label()
		Me._lblParam_0 = New System.Windows.Forms.Label()
		Me.lblEg = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lblDescription = New System.Windows.Forms.Label()
		Me.lblParam = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(components)
		Me.txtParam = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(components)
		Me.lstCmnds.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.lblParam, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtParam, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Text = "ETL Scipt Command Selector"
		Me.ClientSize = New System.Drawing.Size(699, 330)
		Me.Location = New System.Drawing.Point(8, 28)
		Me.ControlBox = False
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.Enabled = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmInsertScriptWizard"
		Me.rtfExample.Size = New System.Drawing.Size(465, 57)
		Me.rtfExample.Location = New System.Drawing.Point(216, 112)
		Me.rtfExample.TabIndex = 9
		Me.rtfExample.BackColor = System.Drawing.SystemColors.Control
		Me.rtfExample.ReadOnly = True
		Me.rtfExample.Rtf = resources.GetString("rtfExample.TextRTF")
		Me.rtfExample.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.rtfExample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.rtfExample.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
		Me.rtfExample.Name = "rtfExample"
		Me._txtParam_0.AutoSize = False
		Me._txtParam_0.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtParam_0.Size = New System.Drawing.Size(177, 25)
		Me._txtParam_0.Location = New System.Drawing.Point(16, 184)
		Me._txtParam_0.TabIndex = 7
		Me._txtParam_0.Text = "txtParam"
		Me._txtParam_0.Visible = False
		Me._txtParam_0.AcceptsReturn = True
		Me._txtParam_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me._txtParam_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtParam_0.CausesValidation = True
		Me._txtParam_0.Enabled = True
		Me._txtParam_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtParam_0.HideSelection = True
		Me._txtParam_0.ReadOnly = False
		Me._txtParam_0.MaxLength = 0
		Me._txtParam_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtParam_0.Multiline = False
		Me._txtParam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtParam_0.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me._txtParam_0.TabStop = True
		Me._txtParam_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me._txtParam_0.Name = "_txtParam_0"
		Me.lstCmnds.Size = New System.Drawing.Size(177, 129)
		Me.lstCmnds.Location = New System.Drawing.Point(16, 32)
		Me.lstCmnds.TabIndex = 6
		Me.lstCmnds.View = System.Windows.Forms.View.Details
		Me.lstCmnds.LabelEdit = False
		Me.lstCmnds.LabelWrap = True
		Me.lstCmnds.HideSelection = True
		Me.lstCmnds.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstCmnds.BackColor = System.Drawing.SystemColors.Window
		Me.lstCmnds.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstCmnds.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstCmnds.Name = "lstCmnds"
		Me._lstCmnds_ColumnHeader_1.Text = "Command"
		Me._lstCmnds_ColumnHeader_1.Width = 170
		Me._lstCmnds_ColumnHeader_2.Text = "Syntax"
		Me._lstCmnds_ColumnHeader_2.Width = 170
		Me.txtDescription.AutoSize = False
		Me.txtDescription.BackColor = System.Drawing.SystemColors.Control
		Me.txtDescription.Size = New System.Drawing.Size(465, 49)
		Me.txtDescription.Location = New System.Drawing.Point(216, 32)
		Me.txtDescription.ReadOnly = True
		Me.txtDescription.TabIndex = 2
		Me.txtDescription.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDescription.AcceptsReturn = True
		Me.txtDescription.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtDescription.CausesValidation = True
		Me.txtDescription.Enabled = True
		Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDescription.HideSelection = True
		Me.txtDescription.MaxLength = 0
		Me.txtDescription.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDescription.Multiline = False
		Me.txtDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtDescription.TabStop = True
		Me.txtDescription.Visible = True
		Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtDescription.Name = "txtDescription"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(608, 280)
		Me.cmdCancel.TabIndex = 1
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
		Me.cmdOk.Location = New System.Drawing.Point(536, 280)
		Me.cmdOk.TabIndex = 0
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.rtfUserCommand.Size = New System.Drawing.Size(465, 57)
		Me.rtfUserCommand.Location = New System.Drawing.Point(216, 192)
		Me.rtfUserCommand.TabIndex = 10
		Me.rtfUserCommand.BackColor = System.Drawing.SystemColors.Control
		Me.rtfUserCommand.ReadOnly = True
		Me.rtfUserCommand.Rtf = resources.GetString("rtfUserCommand.TextRTF")
		Me.rtfUserCommand.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.rtfUserCommand.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.rtfUserCommand.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
		Me.rtfUserCommand.Name = "rtfUserCommand"
		Me.lblUserCommand.Text = "Command to Insert"
		Me.lblUserCommand.Size = New System.Drawing.Size(88, 13)
		Me.lblUserCommand.Location = New System.Drawing.Point(216, 176)
		Me.lblUserCommand.TabIndex = 11
		Me.lblUserCommand.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserCommand.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblUserCommand.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserCommand.Enabled = True
		Me.lblUserCommand.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserCommand.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserCommand.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserCommand.UseMnemonic = True
		Me.lblUserCommand.Visible = True
		Me.lblUserCommand.AutoSize = True
		Me.lblUserCommand.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblUserCommand.Name = "lblUserCommand"
		Me._lblParam_0.Text = "lblParam"
		Me._lblParam_0.Size = New System.Drawing.Size(57, 17)
		Me._lblParam_0.Location = New System.Drawing.Point(16, 168)
		Me._lblParam_0.TabIndex = 8
		Me._lblParam_0.Visible = False
		Me._lblParam_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblParam_0.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me._lblParam_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblParam_0.Enabled = True
		Me._lblParam_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblParam_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblParam_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblParam_0.UseMnemonic = True
		Me._lblParam_0.AutoSize = False
		Me._lblParam_0.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me._lblParam_0.Name = "_lblParam_0"
		Me.lblEg.Text = "Example"
		Me.lblEg.Size = New System.Drawing.Size(40, 13)
		Me.lblEg.Location = New System.Drawing.Point(216, 96)
		Me.lblEg.TabIndex = 5
		Me.lblEg.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEg.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblEg.BackColor = System.Drawing.SystemColors.Control
		Me.lblEg.Enabled = True
		Me.lblEg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEg.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEg.UseMnemonic = True
		Me.lblEg.Visible = True
		Me.lblEg.AutoSize = True
		Me.lblEg.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblEg.Name = "lblEg"
		Me.Label1.Text = "&Commands"
		Me.Label1.Size = New System.Drawing.Size(52, 13)
		Me.Label1.Location = New System.Drawing.Point(16, 16)
		Me.Label1.TabIndex = 4
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Enabled = True
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.UseMnemonic = True
		Me.Label1.Visible = True
		Me.Label1.AutoSize = True
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label1.Name = "Label1"
		Me.lblDescription.Text = "Description"
		Me.lblDescription.Size = New System.Drawing.Size(53, 13)
		Me.lblDescription.Location = New System.Drawing.Point(216, 16)
		Me.lblDescription.TabIndex = 3
		Me.lblDescription.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
		Me.lblDescription.Enabled = True
		Me.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDescription.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDescription.UseMnemonic = True
		Me.lblDescription.Visible = True
		Me.lblDescription.AutoSize = True
		Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblDescription.Name = "lblDescription"
		Me.Controls.Add(rtfExample)
		Me.Controls.Add(_txtParam_0)
		Me.Controls.Add(lstCmnds)
		Me.Controls.Add(txtDescription)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOk)
		Me.Controls.Add(rtfUserCommand)
		Me.Controls.Add(lblUserCommand)
		Me.Controls.Add(_lblParam_0)
		Me.Controls.Add(lblEg)
		Me.Controls.Add(Label1)
		Me.Controls.Add(lblDescription)
		Me.lstCmnds.Columns.Add(_lstCmnds_ColumnHeader_1)
		Me.lstCmnds.Columns.Add(_lstCmnds_ColumnHeader_2)
		Me.lblParam.SetIndex(_lblParam_0, CType(0, Short))
		Me.txtParam.SetIndex(_txtParam_0, CType(0, Short))
		CType(Me.txtParam, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblParam, System.ComponentModel.ISupportInitialize).EndInit()
		Me.lstCmnds.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
