<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAboutReportTools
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
	Public WithEvents cmdDetails As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblNoReportLoaded As System.Windows.Forms.Label
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents lblVersion As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAboutReportTools))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdDetails = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblNoReportLoaded = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "About MyApp"
        Me.ClientSize = New System.Drawing.Size(284, 136)
        Me.Location = New System.Drawing.Point(156, 129)
        Me.Icon = CType(resources.GetObject("frmAboutReportTools.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmAboutReportTools"
        Me.cmdDetails.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdDetails.Text = "Details"
        Me.cmdDetails.Size = New System.Drawing.Size(81, 23)
        Me.cmdDetails.Location = New System.Drawing.Point(104, 104)
        Me.cmdDetails.TabIndex = 3
        Me.cmdDetails.Visible = False
        Me.cmdDetails.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDetails.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDetails.CausesValidation = True
        Me.cmdDetails.Enabled = True
        Me.cmdDetails.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDetails.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDetails.TabStop = True
        Me.cmdDetails.Name = "cmdDetails"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdOK
        Me.cmdOK.Text = "OK"
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Size = New System.Drawing.Size(84, 23)
        Me.cmdOK.Location = New System.Drawing.Point(192, 104)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Enabled = True
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.TabStop = True
        Me.cmdOK.Name = "cmdOK"
        Me.lblNoReportLoaded.Text = "There are no Reports currently loaded and therefore there are no further detail" & _
        "s available"
        Me.lblNoReportLoaded.Size = New System.Drawing.Size(225, 33)
        Me.lblNoReportLoaded.Location = New System.Drawing.Point(8, 64)
        Me.lblNoReportLoaded.TabIndex = 4
        Me.lblNoReportLoaded.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoReportLoaded.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblNoReportLoaded.BackColor = System.Drawing.SystemColors.Control
        Me.lblNoReportLoaded.Enabled = True
        Me.lblNoReportLoaded.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNoReportLoaded.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNoReportLoaded.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNoReportLoaded.UseMnemonic = True
        Me.lblNoReportLoaded.Visible = True
        Me.lblNoReportLoaded.AutoSize = False
        Me.lblNoReportLoaded.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblNoReportLoaded.Name = "lblNoReportLoaded"
        Me.lblTitle.Text = "Application Title"
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Size = New System.Drawing.Size(259, 23)
        Me.lblTitle.Location = New System.Drawing.Point(6, 16)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblTitle.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Enabled = True
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle.UseMnemonic = True
        Me.lblTitle.Visible = True
        Me.lblTitle.AutoSize = False
        Me.lblTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblTitle.Name = "lblTitle"
        Me.lblVersion.Text = "Version"
        Me.lblVersion.Size = New System.Drawing.Size(259, 15)
        Me.lblVersion.Location = New System.Drawing.Point(8, 40)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Enabled = True
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.UseMnemonic = True
        Me.lblVersion.Visible = True
        Me.lblVersion.AutoSize = False
        Me.lblVersion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblVersion.Name = "lblVersion"
        Me.Controls.Add(cmdDetails)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(lblNoReportLoaded)
        Me.Controls.Add(lblTitle)
        Me.Controls.Add(lblVersion)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
