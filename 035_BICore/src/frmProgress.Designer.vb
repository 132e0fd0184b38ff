Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmProgress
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
	Public WithEvents timMarque As System.Windows.Forms.Timer
	Public WithEvents txtDebug As System.Windows.Forms.TextBox
	Public WithEvents lblMessage As System.Windows.Forms.Label
	Public WithEvents lblProgress As System.Windows.Forms.Label
	Public WithEvents lblPrgFront As System.Windows.Forms.Label
	Public WithEvents lblPrgBack As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProgress))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.timMarque = New System.Windows.Forms.Timer(components)
		Me.txtDebug = New System.Windows.Forms.TextBox()
		Me.lblMessage = New System.Windows.Forms.Label()
		Me.lblProgress = New System.Windows.Forms.Label()
		Me.lblPrgFront = New System.Windows.Forms.Label()
		Me.lblPrgBack = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Text = "Progress"
		Me.ClientSize = New System.Drawing.Size(271, 31)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.ControlBox = False
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmProgress"
		Me.timMarque.Enabled = False
		Me.timMarque.Interval = 100
		Me.txtDebug.AutoSize = False
		Me.txtDebug.BackColor = System.Drawing.SystemColors.WindowFrame
		Me.txtDebug.ForeColor = System.Drawing.SystemColors.Window
		Me.txtDebug.Size = New System.Drawing.Size(273, 225)
		Me.txtDebug.Location = New System.Drawing.Point(0, 112)
		Me.txtDebug.Multiline = True
		Me.txtDebug.TabIndex = 4
		Me.txtDebug.AcceptsReturn = True
		Me.txtDebug.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtDebug.CausesValidation = True
		Me.txtDebug.Enabled = True
		Me.txtDebug.HideSelection = True
		Me.txtDebug.ReadOnly = False
		Me.txtDebug.MaxLength = 0
		Me.txtDebug.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDebug.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDebug.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtDebug.TabStop = True
		Me.txtDebug.Visible = True
		Me.txtDebug.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtDebug.Name = "txtDebug"
		Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblMessage.Text = "Initialising"
		Me.lblMessage.Size = New System.Drawing.Size(46, 13)
		Me.lblMessage.Location = New System.Drawing.Point(120, 96)
		Me.lblMessage.TabIndex = 3
		Me.lblMessage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMessage.BackColor = System.Drawing.SystemColors.Control
		Me.lblMessage.Enabled = True
		Me.lblMessage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMessage.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMessage.UseMnemonic = True
		Me.lblMessage.Visible = True
		Me.lblMessage.AutoSize = True
		Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblMessage.Name = "lblMessage"
		Me.lblProgress.Text = "0%"
		Me.lblProgress.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProgress.Size = New System.Drawing.Size(14, 11)
		Me.lblProgress.Location = New System.Drawing.Point(128, 24)
		Me.lblProgress.TabIndex = 2
		Me.lblProgress.Visible = False
		Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblProgress.BackColor = System.Drawing.SystemColors.Control
		Me.lblProgress.Enabled = True
		Me.lblProgress.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblProgress.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProgress.UseMnemonic = True
		Me.lblProgress.AutoSize = True
		Me.lblProgress.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblProgress.Name = "lblProgress"
		Me.lblPrgFront.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblPrgFront.Size = New System.Drawing.Size(81, 14)
		Me.lblPrgFront.Location = New System.Drawing.Point(8, 8)
		Me.lblPrgFront.TabIndex = 0
		Me.lblPrgFront.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPrgFront.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblPrgFront.Enabled = True
		Me.lblPrgFront.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPrgFront.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPrgFront.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPrgFront.UseMnemonic = True
		Me.lblPrgFront.Visible = True
		Me.lblPrgFront.AutoSize = False
		Me.lblPrgFront.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblPrgFront.Name = "lblPrgFront"
		Me.lblPrgBack.Size = New System.Drawing.Size(257, 14)
		Me.lblPrgBack.Location = New System.Drawing.Point(8, 8)
		Me.lblPrgBack.TabIndex = 1
		Me.lblPrgBack.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPrgBack.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblPrgBack.BackColor = System.Drawing.SystemColors.Control
		Me.lblPrgBack.Enabled = True
		Me.lblPrgBack.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPrgBack.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPrgBack.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPrgBack.UseMnemonic = True
		Me.lblPrgBack.Visible = True
		Me.lblPrgBack.AutoSize = False
		Me.lblPrgBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.lblPrgBack.Name = "lblPrgBack"
		Me.Controls.Add(txtDebug)
		Me.Controls.Add(lblMessage)
		Me.Controls.Add(lblProgress)
		Me.Controls.Add(lblPrgFront)
		Me.Controls.Add(lblPrgBack)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
