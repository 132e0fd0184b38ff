<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetroStyleNotificationPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lblErrorHeading = New System.Windows.Forms.Label()
        Me.txtErrorText = New System.Windows.Forms.TextBox()
        Me.pbX = New System.Windows.Forms.PictureBox()
        CType(Me.pbX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.Color.White
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cmdClose.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.cmdClose.Location = New System.Drawing.Point(186, 0)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(21, 22)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "x"
        Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdClose.UseVisualStyleBackColor = False
        Me.cmdClose.Visible = False
        '
        'lblErrorHeading
        '
        Me.lblErrorHeading.AutoSize = True
        Me.lblErrorHeading.Font = New System.Drawing.Font("Segoe UI", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorHeading.ForeColor = System.Drawing.Color.Black
        Me.lblErrorHeading.Location = New System.Drawing.Point(3, 5)
        Me.lblErrorHeading.Name = "lblNotificationHeading"
        Me.lblErrorHeading.Size = New System.Drawing.Size(128, 23)
        Me.lblErrorHeading.TabIndex = 1
        Me.lblErrorHeading.Text = "Notification Heading..."
        '
        'txtErrorText
        '
        Me.txtErrorText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtErrorText.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.txtErrorText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtErrorText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtErrorText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.txtErrorText.Location = New System.Drawing.Point(3, 36)
        Me.txtErrorText.Multiline = True
        Me.txtErrorText.Name = "txtNotificationText"
        Me.txtErrorText.ReadOnly = True
        Me.txtErrorText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErrorText.Size = New System.Drawing.Size(263, 95)
        Me.txtErrorText.TabIndex = 2
        Me.txtErrorText.Text = "Notification Text" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Goes here" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "quick" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "brown" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "fox"
        '
        'pbX
        '
        Me.pbX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbX.Image = My.Resources.Resources.lightGreyX
        Me.pbX.Location = New System.Drawing.Point(250, 5)
        Me.pbX.Name = "pbX"
        Me.pbX.Size = New System.Drawing.Size(10, 10)
        Me.pbX.TabIndex = 3
        Me.pbX.TabStop = False
        '
        'MetroStyleErrorPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.Controls.Add(Me.pbX)
        Me.Controls.Add(Me.txtErrorText)
        Me.Controls.Add(Me.lblErrorHeading)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "MetroStyleErrorPanel"
        Me.Size = New System.Drawing.Size(266, 132)
        CType(Me.pbX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblErrorHeading As System.Windows.Forms.Label
    Friend WithEvents txtErrorText As System.Windows.Forms.TextBox
    Friend WithEvents pbX As System.Windows.Forms.PictureBox

End Class
