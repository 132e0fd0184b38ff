<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExecute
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
	Public WithEvents lnAlc As System.Windows.Forms.Panel
	Public WithEvents tmrClock As System.Windows.Forms.Timer
	Public WithEvents _cmdCancel_0 As System.Windows.Forms.Button
	Public WithEvents lstExplore As System.Windows.Forms.ListView
	Public WithEvents imgAll As System.Windows.Forms.ImageList
	Public WithEvents BelraTorGIF1 As AxprjBelraTorGIF.AxBelraTorGIF
	Public WithEvents imgAlc As System.Windows.Forms.PictureBox
	Public WithEvents cmdCancel As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmExecute))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.lnAlc = New System.Windows.Forms.Panel
		Me.tmrClock = New System.Windows.Forms.Timer(components)
		Me._cmdCancel_0 = New System.Windows.Forms.Button
		Me.lstExplore = New System.Windows.Forms.ListView
		Me.imgAll = New System.Windows.Forms.ImageList
		Me.BelraTorGIF1 = New AxprjBelraTorGIF.AxBelraTorGIF
		Me.imgAlc = New System.Windows.Forms.PictureBox
		Me.cmdCancel = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(components)
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		CType(Me.BelraTorGIF1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Text = "Data"
		Me.ClientSize = New System.Drawing.Size(254, 240)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.ControlBox = False
		Me.Icon = CType(resources.GetObject("frmExecute.Icon"), System.Drawing.Icon)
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
		Me.Name = "frmExecute"
		Me.lnAlc.BackColor = System.Drawing.Color.White
		Me.lnAlc.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lnAlc.Size = New System.Drawing.Size(73, 1)
		Me.lnAlc.Location = New System.Drawing.Point(34, 263)
		Me.lnAlc.TabIndex = 2
		Me.lnAlc.Visible = False
		Me.lnAlc.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lnAlc.Enabled = True
		Me.lnAlc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lnAlc.Cursor = System.Windows.Forms.Cursors.Default
		Me.lnAlc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lnAlc.Name = "lnAlc"
		Me.tmrClock.Interval = 300
		Me.tmrClock.Enabled = True
		Me._cmdCancel_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.CancelButton = Me._cmdCancel_0
		Me._cmdCancel_0.Text = "Cancel"
		Me.AcceptButton = Me._cmdCancel_0
		Me._cmdCancel_0.Size = New System.Drawing.Size(65, 27)
		Me._cmdCancel_0.Location = New System.Drawing.Point(184, 208)
		Me._cmdCancel_0.TabIndex = 1
		Me.ToolTip1.SetToolTip(Me._cmdCancel_0, "Attempt to Cancel Report (Use Process Monitor if Unsuccessful)")
		Me._cmdCancel_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._cmdCancel_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdCancel_0.CausesValidation = True
		Me._cmdCancel_0.Enabled = True
		Me._cmdCancel_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdCancel_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdCancel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdCancel_0.TabStop = True
		Me._cmdCancel_0.Name = "_cmdCancel_0"
		Me.lstExplore.Size = New System.Drawing.Size(257, 201)
		Me.lstExplore.Location = New System.Drawing.Point(0, 0)
		Me.lstExplore.TabIndex = 0
		Me.lstExplore.View = System.Windows.Forms.View.Details
		Me.lstExplore.LabelEdit = False
		Me.lstExplore.LabelWrap = True
		Me.lstExplore.HideSelection = True
		Me.lstExplore.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstExplore.BackColor = System.Drawing.SystemColors.Window
		Me.lstExplore.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstExplore.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lstExplore.Name = "lstExplore"
		Me.imgAll.ImageSize = New System.Drawing.Size(16, 16)
		Me.imgAll.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.imgAll.ImageStream = CType(resources.GetObject("imgAll.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imgAll.Images.SetKeyName(0, "")
		Me.imgAll.Images.SetKeyName(1, "Executing")
		Me.imgAll.Images.SetKeyName(2, "DONE")
		Me.imgAll.Images.SetKeyName(3, "RUN")
		Me.imgAll.Images.SetKeyName(4, "ERR")
		Me.imgAll.Images.SetKeyName(5, "")
		Me.BelraTorGIF1.OcxState = CType(resources.GetObject("BelraTorGIF1.OcxState"), System.Windows.Forms.AxHost.State)
		Me.BelraTorGIF1.Size = New System.Drawing.Size(174, 22)
		Me.BelraTorGIF1.Location = New System.Drawing.Point(0, 214)
		Me.BelraTorGIF1.TabIndex = 3
		Me.BelraTorGIF1.Name = "BelraTorGIF1"
		Me.imgAlc.Size = New System.Drawing.Size(16, 16)
		Me.imgAlc.Location = New System.Drawing.Point(2, 247)
		Me.imgAlc.Image = CType(resources.GetObject("imgAlc.Image"), System.Drawing.Image)
		Me.imgAlc.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.imgAlc.Enabled = True
		Me.imgAlc.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgAlc.Visible = True
		Me.imgAlc.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.imgAlc.Name = "imgAlc"
		Me.Controls.Add(lnAlc)
		Me.Controls.Add(_cmdCancel_0)
		Me.Controls.Add(lstExplore)
		Me.Controls.Add(BelraTorGIF1)
		Me.Controls.Add(imgAlc)
		Me.cmdCancel.SetIndex(_cmdCancel_0, CType(0, Short))
		CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BelraTorGIF1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
