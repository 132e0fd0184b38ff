<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetroStyleListItem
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
        Me.pnlTopBorder = New System.Windows.Forms.Panel()
        Me.pnlBottomBorder = New System.Windows.Forms.Panel()
        Me.pnlLeftBorder = New System.Windows.Forms.Panel()
        Me.pnlRightBorder = New System.Windows.Forms.Panel()
        Me.lblItemText = New System.Windows.Forms.Label()
        Me.pbArrow = New System.Windows.Forms.PictureBox()
        CType(Me.pbArrow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTopBorder
        '
        Me.pnlTopBorder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTopBorder.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlTopBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopBorder.Name = "pnlTopBorder"
        Me.pnlTopBorder.Size = New System.Drawing.Size(133, 1)
        Me.pnlTopBorder.TabIndex = 0
        '
        'pnlBottomBorder
        '
        Me.pnlBottomBorder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBottomBorder.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlBottomBorder.Location = New System.Drawing.Point(0, 35)
        Me.pnlBottomBorder.Name = "pnlBottomBorder"
        Me.pnlBottomBorder.Size = New System.Drawing.Size(133, 1)
        Me.pnlBottomBorder.TabIndex = 1
        '
        'pnlLeftBorder
        '
        Me.pnlLeftBorder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlLeftBorder.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlLeftBorder.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftBorder.Name = "pnlLeftBorder"
        Me.pnlLeftBorder.Size = New System.Drawing.Size(1, 36)
        Me.pnlLeftBorder.TabIndex = 2
        '
        'pnlRightBorder
        '
        Me.pnlRightBorder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlRightBorder.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlRightBorder.Location = New System.Drawing.Point(132, 0)
        Me.pnlRightBorder.Name = "pnlRightBorder"
        Me.pnlRightBorder.Size = New System.Drawing.Size(1, 36)
        Me.pnlRightBorder.TabIndex = 3
        '
        'lblItemText
        '
        Me.lblItemText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblItemText.AutoEllipsis = True
        Me.lblItemText.AutoSize = True
        Me.lblItemText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblItemText.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItemText.ForeColor = System.Drawing.Color.Green
        Me.lblItemText.Location = New System.Drawing.Point(26, 3)
        Me.lblItemText.Name = "lblItemText"
        Me.lblItemText.Size = New System.Drawing.Size(101, 17)
        Me.lblItemText.TabIndex = 4
        Me.lblItemText.Text = "Text goes here.."
        Me.lblItemText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbArrow
        '
        Me.pbArrow.Image = My.Resources.Resources.ForwardArrow
        Me.pbArrow.Location = New System.Drawing.Point(4, 5)
        Me.pbArrow.Name = "pbArrow"
        Me.pbArrow.Size = New System.Drawing.Size(17, 17)
        Me.pbArrow.TabIndex = 5
        Me.pbArrow.TabStop = False
        Me.pbArrow.Visible = False
        '
        'MetroStyleListItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pbArrow)
        Me.Controls.Add(Me.pnlRightBorder)
        Me.Controls.Add(Me.pnlLeftBorder)
        Me.Controls.Add(Me.pnlBottomBorder)
        Me.Controls.Add(Me.pnlTopBorder)
        Me.Controls.Add(Me.lblItemText)
        Me.Name = "MetroStyleListItem"
        Me.Size = New System.Drawing.Size(133, 37)
        CType(Me.pbArrow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlTopBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlLeftBorder As System.Windows.Forms.Panel
    Friend WithEvents pnlRightBorder As System.Windows.Forms.Panel
    Friend WithEvents lblItemText As System.Windows.Forms.Label
    Friend WithEvents pbArrow As System.Windows.Forms.PictureBox

End Class
