<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSimpleStatus
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents prgX As System.Windows.Forms.ProgressBar
    Public WithEvents lblPrgFront As System.Windows.Forms.Label
    Public WithEvents lblPrgBack As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSimpleStatus))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.prgX = New System.Windows.Forms.ProgressBar
        Me.lblPrgFront = New System.Windows.Forms.Label
        Me.lblPrgBack = New System.Windows.Forms.Label
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(27, 81)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(16, 16)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture1.TabIndex = 1
        Me.Picture1.TabStop = False
        '
        'prgX
        '
        Me.prgX.Location = New System.Drawing.Point(48, 80)
        Me.prgX.Name = "prgX"
        Me.prgX.Size = New System.Drawing.Size(313, 17)
        Me.prgX.TabIndex = 0
        '
        'lblPrgFront
        '
        Me.lblPrgFront.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblPrgFront.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrgFront.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrgFront.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrgFront.Location = New System.Drawing.Point(8, 8)
        Me.lblPrgFront.Name = "lblPrgFront"
        Me.lblPrgFront.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrgFront.Size = New System.Drawing.Size(81, 13)
        Me.lblPrgFront.TabIndex = 2
        '
        'lblPrgBack
        '
        Me.lblPrgBack.BackColor = System.Drawing.Color.White
        Me.lblPrgBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPrgBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPrgBack.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrgBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrgBack.Location = New System.Drawing.Point(8, 8)
        Me.lblPrgBack.Name = "lblPrgBack"
        Me.lblPrgBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrgBack.Size = New System.Drawing.Size(257, 13)
        Me.lblPrgBack.TabIndex = 3
        '
        'frmSimpleStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(271, 31)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.prgX)
        Me.Controls.Add(Me.lblPrgFront)
        Me.Controls.Add(Me.lblPrgBack)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.Name = "frmSimpleStatus"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Progress"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
