<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplash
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
	Public WithEvents lblExpressB As System.Windows.Forms.Label
	Public WithEvents lblExpressA As System.Windows.Forms.Label
	Public WithEvents picLogo As System.Windows.Forms.PictureBox
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSplash))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.picLogo = New System.Windows.Forms.PictureBox
		Me.lblExpressB = New System.Windows.Forms.Label
		Me.lblExpressA = New System.Windows.Forms.Label
		Me.Timer1 = New System.Windows.Forms.Timer(components)
		Me.picLogo.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.ControlBox = False
		Me.BackColor = System.Drawing.SystemColors.Window
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.ClientSize = New System.Drawing.Size(461, 317)
		Me.Location = New System.Drawing.Point(15, 92)
		Me.Icon = CType(resources.GetObject("frmSplash.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Enabled = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmSplash"
		Me.picLogo.BackColor = System.Drawing.Color.White
		Me.picLogo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picLogo.Size = New System.Drawing.Size(461, 370)
		Me.picLogo.Location = New System.Drawing.Point(0, 0)
		Me.picLogo.BackgroundImage = CType(resources.GetObject("picLogo.BackgroundImage"), System.Drawing.Image)
		Me.picLogo.TabIndex = 0
		Me.picLogo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.picLogo.Dock = System.Windows.Forms.DockStyle.None
		Me.picLogo.CausesValidation = True
		Me.picLogo.Enabled = True
		Me.picLogo.Cursor = System.Windows.Forms.Cursors.Default
		Me.picLogo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picLogo.TabStop = True
		Me.picLogo.Visible = True
		Me.picLogo.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.picLogo.Name = "picLogo"
		Me.lblExpressB.Text = "Express"
		Me.lblExpressB.Font = New System.Drawing.Font("Palatino Linotype", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExpressB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblExpressB.Size = New System.Drawing.Size(64, 25)
		Me.lblExpressB.Location = New System.Drawing.Point(128, 32)
		Me.lblExpressB.TabIndex = 2
		Me.lblExpressB.Visible = False
		Me.lblExpressB.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblExpressB.BackColor = System.Drawing.Color.Transparent
		Me.lblExpressB.Enabled = True
		Me.lblExpressB.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExpressB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExpressB.UseMnemonic = True
		Me.lblExpressB.AutoSize = True
		Me.lblExpressB.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblExpressB.Name = "lblExpressB"
		Me.lblExpressA.Text = "Express"
		Me.lblExpressA.Font = New System.Drawing.Font("Palatino Linotype", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblExpressA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblExpressA.Size = New System.Drawing.Size(64, 25)
		Me.lblExpressA.Location = New System.Drawing.Point(32, 32)
		Me.lblExpressA.TabIndex = 1
		Me.lblExpressA.Visible = False
		Me.lblExpressA.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblExpressA.BackColor = System.Drawing.Color.Transparent
		Me.lblExpressA.Enabled = True
		Me.lblExpressA.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblExpressA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblExpressA.UseMnemonic = True
		Me.lblExpressA.AutoSize = True
		Me.lblExpressA.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblExpressA.Name = "lblExpressA"
		Me.Timer1.Enabled = False
		Me.Timer1.Interval = 100
		Me.Controls.Add(picLogo)
		Me.picLogo.Controls.Add(lblExpressB)
		Me.picLogo.Controls.Add(lblExpressA)
		Me.picLogo.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
