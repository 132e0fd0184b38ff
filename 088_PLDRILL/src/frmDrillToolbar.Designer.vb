<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDrillToolbar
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
	Public WithEvents mnuDrill As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuDrill2 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuClose As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnufile As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDrillToolbar))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
		Me.mnufile = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuDrill = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuDrill2 = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
		Me.MainMenu1.SuspendLayout()
		Me.SuspendLayout()
		ToolTip1.Active = True
		Me.ControlBox = False
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.ClientSize = New System.Drawing.Size(100, 18)
		Me.Location = New System.Drawing.Point(8, 46)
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
		Me.Name = "frmDrillToolbar"
		Me.mnufile.Name = "mnufile"
		Me.mnufile.Text = "Execute Drill Down"
		Me.mnufile.Checked = False
		Me.mnufile.Enabled = True
		Me.mnufile.Visible = True
		Me.mnuDrill.Name = "mnuDrill"
		Me.mnuDrill.Text = "Drill Down"
		Me.mnuDrill.Checked = False
		Me.mnuDrill.Enabled = True
		Me.mnuDrill.Visible = True
		Me.mnuDrill2.Name = "mnuDrill2"
		Me.mnuDrill2.Text = "Drill Down 2"
		Me.mnuDrill2.Checked = False
		Me.mnuDrill2.Enabled = True
		Me.mnuDrill2.Visible = True
		Me.mnuClose.Name = "mnuClose"
		Me.mnuClose.Text = "Close"
		Me.mnuClose.Checked = False
		Me.mnuClose.Enabled = True
		Me.mnuClose.Visible = True
		MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem(){Me.mnufile})
		mnufile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem(){Me.mnuDrill, Me.mnuDrill2, Me.mnuClose})
		Me.Controls.Add(MainMenu1)
		Me.MainMenu1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
