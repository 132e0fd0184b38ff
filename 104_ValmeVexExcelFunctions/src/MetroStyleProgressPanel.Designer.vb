<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetroStyleProgressPanel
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
        Me.lblProgressHeading = New System.Windows.Forms.Label()
        Me.pgbProgress = New System.Windows.Forms.ProgressBar()
        Me.lblProgressStatus = New System.Windows.Forms.Label()
        Me.tblLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.tblLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProgressHeading
        '
        Me.lblProgressHeading.AutoSize = True
        Me.lblProgressHeading.Font = New System.Drawing.Font("Segoe UI", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgressHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(73, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblProgressHeading.Location = New System.Drawing.Point(3, 0)
        Me.lblProgressHeading.Name = "lblProgressHeading"
        Me.lblProgressHeading.Size = New System.Drawing.Size(83, 23)
        Me.lblProgressHeading.TabIndex = 0
        Me.lblProgressHeading.Text = "Loading..."
        '
        'pgbProgress
        '
        Me.pgbProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgbProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pgbProgress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.pgbProgress.Location = New System.Drawing.Point(3, 26)
        Me.pgbProgress.Name = "pgbProgress"
        Me.pgbProgress.Size = New System.Drawing.Size(156, 16)
        Me.pgbProgress.TabIndex = 1
        '
        'lblProgressStatus
        '
        Me.lblProgressStatus.AutoSize = True
        Me.lblProgressStatus.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgressStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(73, Byte), Integer), CType(CType(75, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblProgressStatus.Location = New System.Drawing.Point(3, 45)
        Me.lblProgressStatus.Name = "lblProgressStatus"
        Me.lblProgressStatus.Size = New System.Drawing.Size(59, 15)
        Me.lblProgressStatus.TabIndex = 2
        Me.lblProgressStatus.Text = "Loading..."
        '
        'tblLayout
        '
        Me.tblLayout.ColumnCount = 1
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblLayout.Controls.Add(Me.lblProgressHeading, 0, 0)
        Me.tblLayout.Controls.Add(Me.pgbProgress, 0, 1)
        Me.tblLayout.Controls.Add(Me.lblProgressStatus, 0, 2)
        Me.tblLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblLayout.Location = New System.Drawing.Point(0, 0)
        Me.tblLayout.Name = "tblLayout"
        Me.tblLayout.RowCount = 3
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblLayout.Size = New System.Drawing.Size(162, 109)
        Me.tblLayout.TabIndex = 3
        '
        'MetroStyleProgressPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.Controls.Add(Me.tblLayout)
        Me.Name = "MetroStyleProgressPanel"
        Me.Size = New System.Drawing.Size(162, 109)
        Me.tblLayout.ResumeLayout(False)
        Me.tblLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblProgressHeading As System.Windows.Forms.Label
    Friend WithEvents pgbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgressStatus As System.Windows.Forms.Label
    Friend WithEvents tblLayout As System.Windows.Forms.TableLayoutPanel

End Class
