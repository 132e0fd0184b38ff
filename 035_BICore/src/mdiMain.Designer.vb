<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class mdiMain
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
    Public WithEvents lblShowAdmin As System.Windows.Forms.Label
    Public WithEvents picShowAdmin As System.Windows.Forms.Panel
	Public WithEvents cmdMBClose As System.Windows.Forms.Button
	Public WithEvents txtMessageBoard As System.Windows.Forms.TextBox
	Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents picMessageBoard As System.Windows.Forms.Panel
    Public WithEvents picShellProcs As System.Windows.Forms.PictureBox
    Public WithEvents tmrRunning As System.Windows.Forms.Timer
	Public WithEvents tmrClock As System.Windows.Forms.Timer
    Public WithEvents lstExplore As System.Windows.Forms.ListView
	Public WithEvents imgAll As System.Windows.Forms.ImageList
	Public WithEvents tblMain As System.Windows.Forms.ToolStrip
    Public WithEvents picProcessMonitor As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdMBClose = New System.Windows.Forms.Button()
        Me.picShowAdmin = New System.Windows.Forms.Panel()
        Me.lblShowAdmin = New System.Windows.Forms.Label()
        Me.picMessageBoard = New System.Windows.Forms.Panel()
        Me.txtMessageBoard = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.picShellProcs = New System.Windows.Forms.PictureBox()
        Me.picProcessMonitor = New System.Windows.Forms.Panel()
        Me.lstExplore = New System.Windows.Forms.ListView()
        Me.tblMain = New System.Windows.Forms.ToolStrip()
        Me.tmrRunning = New System.Windows.Forms.Timer(Me.components)
        Me.tmrClock = New System.Windows.Forms.Timer(Me.components)
        Me.imgAll = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuProcess = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuKill = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuActivate = New System.Windows.Forms.ToolStripMenuItem()
        Me.picShowAdmin.SuspendLayout()
        Me.picMessageBoard.SuspendLayout()
        CType(Me.picShellProcs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picProcessMonitor.SuspendLayout()
        Me.mnuProcess.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdMBClose
        '
        Me.cmdMBClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMBClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMBClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMBClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMBClose.Location = New System.Drawing.Point(144, 48)
        Me.cmdMBClose.Name = "cmdMBClose"
        Me.cmdMBClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMBClose.Size = New System.Drawing.Size(67, 22)
        Me.cmdMBClose.TabIndex = 6
        Me.cmdMBClose.Text = "Close"
        Me.ToolTip1.SetToolTip(Me.cmdMBClose, "Add a Filter")
        Me.cmdMBClose.UseVisualStyleBackColor = False
        '
        'picShowAdmin
        '
        Me.picShowAdmin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.picShowAdmin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picShowAdmin.Controls.Add(Me.lblShowAdmin)
        Me.picShowAdmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.picShowAdmin.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picShowAdmin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picShowAdmin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picShowAdmin.Location = New System.Drawing.Point(0, 501)
        Me.picShowAdmin.Name = "picShowAdmin"
        Me.picShowAdmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picShowAdmin.Size = New System.Drawing.Size(329, 24)
        Me.picShowAdmin.TabIndex = 7
        Me.picShowAdmin.TabStop = True
        Me.picShowAdmin.Visible = False
        '
        'lblShowAdmin
        '
        Me.lblShowAdmin.AutoSize = True
        Me.lblShowAdmin.BackColor = System.Drawing.Color.Transparent
        Me.lblShowAdmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblShowAdmin.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblShowAdmin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblShowAdmin.Location = New System.Drawing.Point(8, 0)
        Me.lblShowAdmin.Name = "lblShowAdmin"
        Me.lblShowAdmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblShowAdmin.Size = New System.Drawing.Size(149, 19)
        Me.lblShowAdmin.TabIndex = 8
        Me.lblShowAdmin.Text = "Administrator Tool"
        '
        'picMessageBoard
        '
        Me.picMessageBoard.BackColor = System.Drawing.SystemColors.Control
        Me.picMessageBoard.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picMessageBoard.Controls.Add(Me.cmdMBClose)
        Me.picMessageBoard.Controls.Add(Me.txtMessageBoard)
        Me.picMessageBoard.Cursor = System.Windows.Forms.Cursors.Default
        Me.picMessageBoard.Dock = System.Windows.Forms.DockStyle.Right
        Me.picMessageBoard.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picMessageBoard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picMessageBoard.Location = New System.Drawing.Point(329, 0)
        Me.picMessageBoard.Name = "picMessageBoard"
        Me.picMessageBoard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picMessageBoard.Size = New System.Drawing.Size(307, 525)
        Me.picMessageBoard.TabIndex = 4
        Me.picMessageBoard.TabStop = True
        Me.picMessageBoard.Visible = False
        '
        'txtMessageBoard
        '
        Me.txtMessageBoard.AcceptsReturn = True
        Me.txtMessageBoard.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtMessageBoard.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMessageBoard.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMessageBoard.ForeColor = System.Drawing.Color.White
        Me.txtMessageBoard.Location = New System.Drawing.Point(0, 0)
        Me.txtMessageBoard.MaxLength = 0
        Me.txtMessageBoard.Multiline = True
        Me.txtMessageBoard.Name = "txtMessageBoard"
        Me.txtMessageBoard.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMessageBoard.Size = New System.Drawing.Size(217, 41)
        Me.txtMessageBoard.TabIndex = 5
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'picShellProcs
        '
        Me.picShellProcs.BackColor = System.Drawing.Color.White
        Me.picShellProcs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picShellProcs.Cursor = System.Windows.Forms.Cursors.Default
        Me.picShellProcs.Dock = System.Windows.Forms.DockStyle.Right
        Me.picShellProcs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picShellProcs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picShellProcs.Location = New System.Drawing.Point(636, 0)
        Me.picShellProcs.Name = "picShellProcs"
        Me.picShellProcs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picShellProcs.Size = New System.Drawing.Size(287, 525)
        Me.picShellProcs.TabIndex = 1
        Me.picShellProcs.TabStop = False
        Me.picShellProcs.Visible = False
        '
        'picProcessMonitor
        '
        Me.picProcessMonitor.BackColor = System.Drawing.SystemColors.Control
        Me.picProcessMonitor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picProcessMonitor.Controls.Add(Me.lstExplore)
        Me.picProcessMonitor.Controls.Add(Me.tblMain)
        Me.picProcessMonitor.Cursor = System.Windows.Forms.Cursors.Default
        Me.picProcessMonitor.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picProcessMonitor.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picProcessMonitor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picProcessMonitor.Location = New System.Drawing.Point(0, 525)
        Me.picProcessMonitor.Name = "picProcessMonitor"
        Me.picProcessMonitor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picProcessMonitor.Size = New System.Drawing.Size(923, 56)
        Me.picProcessMonitor.TabIndex = 0
        Me.picProcessMonitor.TabStop = True
        Me.picProcessMonitor.Visible = False
        '
        'lstExplore
        '
        Me.lstExplore.BackColor = System.Drawing.SystemColors.Window
        Me.lstExplore.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstExplore.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstExplore.HideSelection = False
        Me.lstExplore.Location = New System.Drawing.Point(64, 0)
        Me.lstExplore.Name = "lstExplore"
        Me.lstExplore.Size = New System.Drawing.Size(217, 105)
        Me.lstExplore.TabIndex = 2
        Me.lstExplore.UseCompatibleStateImageBehavior = False
        Me.lstExplore.View = System.Windows.Forms.View.Details
        '
        'tblMain
        '
        Me.tblMain.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tblMain.Location = New System.Drawing.Point(0, 0)
        Me.tblMain.Name = "tblMain"
        Me.tblMain.Size = New System.Drawing.Size(919, 25)
        Me.tblMain.TabIndex = 3
        Me.tblMain.Visible = False
        '
        'tmrRunning
        '
        Me.tmrRunning.Interval = 1
        '
        'tmrClock
        '
        Me.tmrClock.Interval = 1000
        '
        'imgAll
        '
        Me.imgAll.ImageStream = CType(resources.GetObject("imgAll.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgAll.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.imgAll.Images.SetKeyName(0, "Proc")
        Me.imgAll.Images.SetKeyName(1, "ProcA")
        Me.imgAll.Images.SetKeyName(2, "ProcB")
        Me.imgAll.Images.SetKeyName(3, "KILL")
        '
        'mnuProcess
        '
        Me.mnuProcess.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuProcess.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuKill, Me.mnuActivate})
        Me.mnuProcess.Name = "mnuProcess"
        Me.mnuProcess.Size = New System.Drawing.Size(167, 48)
        '
        'mnuKill
        '
        Me.mnuKill.Name = "mnuKill"
        Me.mnuKill.Size = New System.Drawing.Size(166, 22)
        Me.mnuKill.Text = "Cancel (End Task)"
        '
        'mnuActivate
        '
        Me.mnuActivate.Name = "mnuActivate"
        Me.mnuActivate.Size = New System.Drawing.Size(166, 22)
        Me.mnuActivate.Text = "Bring To Front"
        '
        'mdiMain
        '
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(923, 581)
        Me.Controls.Add(Me.picShowAdmin)
        Me.Controls.Add(Me.picMessageBoard)
        Me.Controls.Add(Me.picShellProcs)
        Me.Controls.Add(Me.picProcessMonitor)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "mdiMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Evdavia Reporting Solutions"
        Me.picShowAdmin.ResumeLayout(False)
        Me.picShowAdmin.PerformLayout()
        Me.picMessageBoard.ResumeLayout(False)
        Me.picMessageBoard.PerformLayout()
        CType(Me.picShellProcs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picProcessMonitor.ResumeLayout(False)
        Me.picProcessMonitor.PerformLayout()
        Me.mnuProcess.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuProcess As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuKill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuActivate As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
