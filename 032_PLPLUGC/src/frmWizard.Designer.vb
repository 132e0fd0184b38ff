Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWizard
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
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
    Public WithEvents txtDescription As System.Windows.Forms.TextBox
    Public WithEvents cmdChangeListStyle As System.Windows.Forms.Button
    Public WithEvents imgWizard As System.Windows.Forms.ImageList
    Public WithEvents lvwFunc As System.Windows.Forms.ListView
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cboDLL As System.Windows.Forms.ComboBox
    Public WithEvents cboModule As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblDLL As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWizard))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtDescription = New System.Windows.Forms.TextBox
		Me.cmdChangeListStyle = New System.Windows.Forms.Button
		Me.imgWizard = New System.Windows.Forms.ImageList
		Me.lvwFunc = New System.Windows.Forms.ListView
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.cboDLL = New System.Windows.Forms.ComboBox
		Me.cboModule = New System.Windows.Forms.ComboBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblDLL = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Choose Add-In Function"
		Me.ClientSize = New System.Drawing.Size(490, 292)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.ControlBox = False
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
		Me.Name = "frmWizard"
		Me.txtDescription.AutoSize = False
		Me.txtDescription.Size = New System.Drawing.Size(225, 225)
		Me.txtDescription.Location = New System.Drawing.Point(256, 24)
		Me.txtDescription.ReadOnly = True
		Me.txtDescription.Multiline = True
		Me.txtDescription.TabIndex = 9
		Me.txtDescription.TabStop = False
		Me.txtDescription.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDescription.AcceptsReturn = True
		Me.txtDescription.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtDescription.BackColor = System.Drawing.SystemColors.Window
		Me.txtDescription.CausesValidation = True
		Me.txtDescription.Enabled = True
		Me.txtDescription.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDescription.HideSelection = True
		Me.txtDescription.MaxLength = 0
		Me.txtDescription.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtDescription.Visible = True
		Me.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtDescription.Name = "txtDescription"
		Me.cmdChangeListStyle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdChangeListStyle.Text = "List Style"
		Me.cmdChangeListStyle.Size = New System.Drawing.Size(81, 25)
		Me.cmdChangeListStyle.Location = New System.Drawing.Point(160, 256)
		Me.cmdChangeListStyle.TabIndex = 8
		Me.cmdChangeListStyle.Visible = False
		Me.cmdChangeListStyle.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdChangeListStyle.BackColor = System.Drawing.SystemColors.Control
		Me.cmdChangeListStyle.CausesValidation = True
		Me.cmdChangeListStyle.Enabled = True
		Me.cmdChangeListStyle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdChangeListStyle.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdChangeListStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdChangeListStyle.TabStop = True
		Me.cmdChangeListStyle.Name = "cmdChangeListStyle"
		Me.imgWizard.ImageSize = New System.Drawing.Size(16, 16)
		Me.imgWizard.TransparentColor = System.Drawing.Color.FromArgb(192, 192, 192)
		Me.imgWizard.ImageStream = CType(resources.GetObject("imgWizard.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imgWizard.Images.SetKeyName(0, "PIN")
		Me.lvwFunc.Size = New System.Drawing.Size(241, 129)
		Me.lvwFunc.Location = New System.Drawing.Point(8, 120)
		Me.lvwFunc.TabIndex = 5
		Me.lvwFunc.View = System.Windows.Forms.View.List
		Me.lvwFunc.LabelEdit = False
		Me.lvwFunc.LabelWrap = True
		Me.lvwFunc.HideSelection = True
		Me.lvwFunc.FullRowSelect = True
		Me.lvwFunc.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lvwFunc.BackColor = System.Drawing.SystemColors.Window
		Me.lvwFunc.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lvwFunc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lvwFunc.Name = "lvwFunc"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
		Me.cmdCancel.Location = New System.Drawing.Point(416, 256)
		Me.cmdCancel.TabIndex = 7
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
		Me.cmdOk.Location = New System.Drawing.Point(352, 256)
		Me.cmdOk.TabIndex = 6
		Me.cmdOk.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.CausesValidation = True
		Me.cmdOk.Enabled = True
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.TabStop = True
		Me.cmdOk.Name = "cmdOk"
		Me.cboDLL.Size = New System.Drawing.Size(233, 21)
		Me.cboDLL.Location = New System.Drawing.Point(8, 24)
		Me.cboDLL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDLL.TabIndex = 1
		Me.cboDLL.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboDLL.BackColor = System.Drawing.SystemColors.Window
		Me.cboDLL.CausesValidation = True
		Me.cboDLL.Enabled = True
		Me.cboDLL.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboDLL.IntegralHeight = True
		Me.cboDLL.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboDLL.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboDLL.Sorted = False
		Me.cboDLL.TabStop = True
		Me.cboDLL.Visible = True
		Me.cboDLL.Name = "cboDLL"
		Me.cboModule.Size = New System.Drawing.Size(233, 21)
		Me.cboModule.Location = New System.Drawing.Point(8, 72)
		Me.cboModule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboModule.TabIndex = 3
		Me.cboModule.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboModule.BackColor = System.Drawing.SystemColors.Window
		Me.cboModule.CausesValidation = True
		Me.cboModule.Enabled = True
		Me.cboModule.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboModule.IntegralHeight = True
		Me.cboModule.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboModule.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboModule.Sorted = False
		Me.cboModule.TabStop = True
		Me.cboModule.Visible = True
		Me.cboModule.Name = "cboModule"
		Me.Label3.Text = "Function Description:"
		Me.Label3.Size = New System.Drawing.Size(100, 13)
		Me.Label3.Location = New System.Drawing.Point(256, 8)
		Me.Label3.TabIndex = 10
		Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Enabled = True
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.UseMnemonic = True
		Me.Label3.Visible = True
		Me.Label3.AutoSize = True
		Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label3.Name = "Label3"
		Me.Label2.Text = "Select Add-In &Function:"
		Me.Label2.Size = New System.Drawing.Size(111, 13)
		Me.Label2.Location = New System.Drawing.Point(8, 104)
		Me.Label2.TabIndex = 4
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Enabled = True
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.UseMnemonic = True
		Me.Label2.Visible = True
		Me.Label2.AutoSize = True
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label2.Name = "Label2"
		Me.Label1.Text = "Select Add-In Library &Module:"
		Me.Label1.Size = New System.Drawing.Size(139, 13)
		Me.Label1.Location = New System.Drawing.Point(8, 56)
		Me.Label1.TabIndex = 2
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
		Me.lblDLL.Text = "Select Add-In &Library:"
		Me.lblDLL.Size = New System.Drawing.Size(101, 13)
		Me.lblDLL.Location = New System.Drawing.Point(8, 8)
		Me.lblDLL.TabIndex = 0
		Me.lblDLL.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDLL.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblDLL.BackColor = System.Drawing.SystemColors.Control
		Me.lblDLL.Enabled = True
		Me.lblDLL.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDLL.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDLL.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDLL.UseMnemonic = True
		Me.lblDLL.Visible = True
		Me.lblDLL.AutoSize = True
		Me.lblDLL.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblDLL.Name = "lblDLL"
        Me.Controls.Add(txtDescription)
        Me.Controls.Add(cmdChangeListStyle)
        Me.Controls.Add(lvwFunc)
        Me.Controls.Add(cmdCancel)
        Me.Controls.Add(cmdOk)
        Me.Controls.Add(cboDLL)
        Me.Controls.Add(cboModule)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(lblDLL)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
