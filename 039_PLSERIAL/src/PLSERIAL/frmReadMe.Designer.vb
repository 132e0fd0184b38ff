Namespace PLSERIAL
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmReadMe
	Inherits System.Windows.Forms.Form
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
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents txtReadme As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReadMe))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.txtReadme = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmReadMe
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Readme.txt"
        Me.ClientSize = New System.Drawing.Size(554, 433)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Icon = CType(resources.GetObject("frmReadMe.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmReadMe"
        '
        'cmdClose
        '
        Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdClose
        Me.cmdClose.Text = "&Close"
        Me.AcceptButton = Me.cmdClose
        Me.cmdClose.Size = New System.Drawing.Size(73, 22)
        Me.cmdClose.Location = New System.Drawing.Point(472, 408)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.CausesValidation = True
        Me.cmdClose.Enabled = True
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.TabStop = True
        Me.cmdClose.Name = "cmdClose"
        '
        'txtReadme
        '
        Me.txtReadme.AutoSize = False
        Me.txtReadme.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReadme.Size = New System.Drawing.Size(553, 401)
        Me.txtReadme.Location = New System.Drawing.Point(0, 0)
        Me.txtReadme.ReadOnly = True
        Me.txtReadme.Multiline = True
        Me.txtReadme.TabIndex = 0
        Me.txtReadme.AcceptsReturn = True
        Me.txtReadme.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtReadme.BackColor = System.Drawing.SystemColors.Window
        Me.txtReadme.CausesValidation = True
        Me.txtReadme.Enabled = True
        Me.txtReadme.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReadme.HideSelection = True
        Me.txtReadme.MaxLength = 0
        Me.txtReadme.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReadme.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReadme.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtReadme.TabStop = True
        Me.txtReadme.Visible = True
        Me.txtReadme.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtReadme.Name = "txtReadme"
        Me.Controls.Add(cmdClose)
        Me.Controls.Add(txtReadme)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
End Namespace
