<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEasterEgg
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
	Public WithEvents timScroll As System.Windows.Forms.Timer
	Public WithEvents lblClose As System.Windows.Forms.Label
	Public WithEvents lblCredits As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmEasterEgg))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.timScroll = New System.Windows.Forms.Timer(components)
        Me.lblClose = New System.Windows.Forms.Label()
        Me.lblCredits = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'timScroll
        '
        Me.timScroll.Interval = 500
        Me.timScroll.Enabled = True
        '
        'lblClose
        '
        Me.lblClose.Text = "Close"
        Me.lblClose.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClose.ForeColor = System.Drawing.Color.Blue
        Me.lblClose.Size = New System.Drawing.Size(26, 13)
        Me.lblClose.Location = New System.Drawing.Point(220, 169)
        Me.lblClose.TabIndex = 1
        Me.lblClose.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblClose.BackColor = System.Drawing.Color.Transparent
        Me.lblClose.Enabled = True
        Me.lblClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClose.UseMnemonic = True
        Me.lblClose.Visible = True
        Me.lblClose.AutoSize = True
        Me.lblClose.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblClose.Name = "lblClose"
        '
        'lblCredits
        '
        Me.lblCredits.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCredits.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblCredits.Size = New System.Drawing.Size(229, 153)
        Me.lblCredits.Location = New System.Drawing.Point(13, 14)
        Me.lblCredits.TabIndex = 0
        Me.lblCredits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCredits.Enabled = True
        Me.lblCredits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCredits.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCredits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCredits.UseMnemonic = True
        Me.lblCredits.Visible = True
        Me.lblCredits.AutoSize = False
        Me.lblCredits.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCredits.Name = "lblCredits"
        '
        'frmEasterEgg
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ClientSize = New System.Drawing.Size(260, 188)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmEasterEgg"
        Me.Controls.Add(lblClose)
        Me.Controls.Add(lblCredits)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
