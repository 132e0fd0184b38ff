Option Explicit On
Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class IxmerixRangeSelector
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		UserControl_Initialize()
	End Sub
	'UserControl overrides dispose to clean up the component list.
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
	Friend WithEvents cmdActive As System.Windows.Forms.Button
	Friend WithEvents txtRange As System.Windows.Forms.TextBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(IxmerixRangeSelector))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdActive = New System.Windows.Forms.Button
		Me.txtRange = New System.Windows.Forms.TextBox
		SuspendLayout()
		'
		'ToolTip1
		'
		ToolTip1.Active = True
		'
		'IxmerixRangeSelector
		'
		BackColor = System.Drawing.Color.White
		ClientSize = New System.Drawing.Size(253, 20)
		Location = New System.Drawing.Point(0, 0)
		Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Name = "IxmerixRangeSelector"
		'
		'cmdActive
		'
		cmdActive.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		cmdActive.Size = New System.Drawing.Size(24, 18)
		cmdActive.Location = New System.Drawing.Point(226, 0)
		cmdActive.TabIndex = 1
		cmdActive.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		cmdActive.BackColor = System.Drawing.SystemColors.Control
		cmdActive.CausesValidation = True
		cmdActive.Enabled = True
		cmdActive.ForeColor = System.Drawing.SystemColors.ControlText
		cmdActive.Cursor = System.Windows.Forms.Cursors.Default
		cmdActive.RightToLeft = System.Windows.Forms.RightToLeft.No
		cmdActive.TabStop = True
		cmdActive.Name = "cmdActive"
		'
		'txtRange
		'
		txtRange.AutoSize = False
		txtRange.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		txtRange.Size = New System.Drawing.Size(228, 19)
		txtRange.Location = New System.Drawing.Point(0, 0)
		txtRange.TabIndex = 0
		txtRange.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		txtRange.AcceptsReturn = True
		txtRange.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		txtRange.CausesValidation = True
		txtRange.Enabled = True
		txtRange.ForeColor = System.Drawing.SystemColors.WindowText
		txtRange.HideSelection = True
		txtRange.ReadOnly = False
		txtRange.MaxLength = 0
		txtRange.Cursor = System.Windows.Forms.Cursors.IBeam
		txtRange.Multiline = False
		txtRange.RightToLeft = System.Windows.Forms.RightToLeft.No
		txtRange.ScrollBars = System.Windows.Forms.ScrollBars.None
		txtRange.TabStop = True
		txtRange.Visible = True
		txtRange.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		txtRange.Name = "txtRange"
		Me.Controls.Add(cmdActive)
		Me.Controls.Add(txtRange)
		ResumeLayout(False)
		PerformLayout()
	End Sub
#End Region
End Class
