Namespace PLSERIAL
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmUpdates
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
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents lstUpdates As System.Windows.Forms.ListView
    Public WithEvents imgAll As System.Windows.Forms.ImageList
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmUpdates))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.lstUpdates = New System.Windows.Forms.ListView
		Me.imgAll = New System.Windows.Forms.ImageList
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.Text = "Select Files To Download"
		Me.ClientSize = New System.Drawing.Size(535, 274)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.ControlBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.Enabled = True
		Me.KeyPreview = False
		Me.MaximizeBox = True
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmUpdates"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me.cmdCancel
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
		Me.cmdCancel.Location = New System.Drawing.Point(314, 160)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOK.Text = "OK"
		Me.AcceptButton = Me.cmdOK
		Me.cmdOK.Size = New System.Drawing.Size(73, 22)
		Me.cmdOK.Location = New System.Drawing.Point(232, 160)
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.CausesValidation = True
		Me.cmdOK.Enabled = True
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.TabStop = True
		Me.cmdOK.Name = "cmdOK"
		Me.lstUpdates.Size = New System.Drawing.Size(393, 153)
		Me.lstUpdates.Location = New System.Drawing.Point(0, 0)
		Me.lstUpdates.TabIndex = 0
		Me.lstUpdates.View = System.Windows.Forms.View.Details
		Me.lstUpdates.LabelWrap = True
		Me.lstUpdates.HideSelection = True
		Me.lstUpdates.CheckBoxes = True
		Me.lstUpdates.SmallImageList = Me.imgAll
		Me.lstUpdates.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstUpdates.BackColor = System.Drawing.SystemColors.Window
		Me.lstUpdates.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstUpdates.LabelEdit = True
		Me.lstUpdates.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstUpdates.Name = "lstUpdates"
		Me.imgAll.ImageSize = New System.Drawing.Size(16, 16)
		Me.imgAll.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.imgAll.ImageStream = CType(resources.GetObject("imgAll.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imgAll.Images.SetKeyName(0, "Broken")
		Me.imgAll.Images.SetKeyName(1, ".INI")
		Me.imgAll.Images.SetKeyName(2, "EVDAVIA.EXE")
		Me.imgAll.Images.SetKeyName(3, ".DLL")
		Me.imgAll.Images.SetKeyName(4, "")
		Me.imgAll.Images.SetKeyName(5, "")
		Me.imgAll.Images.SetKeyName(6, ".PUP")
		Me.imgAll.Images.SetKeyName(7, ".ALX")
		Me.imgAll.Images.SetKeyName(8, "Missing")
		Me.imgAll.Images.SetKeyName(9, "")
		Me.imgAll.Images.SetKeyName(10, ".EXE")
		Me.imgAll.Images.SetKeyName(11, ".TXT")
		Me.imgAll.Images.SetKeyName(12, ".CHM")
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(lstUpdates)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
End Namespace
