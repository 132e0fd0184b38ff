<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPreviewFilteredData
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grdPreview = New System.Windows.Forms.DataGridView()
        Me.colAccountCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAccountName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.grdPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdPreview
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdPreview.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdPreview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdPreview.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colAccountCode, Me.colAccountName})
        Me.grdPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdPreview.Location = New System.Drawing.Point(0, 0)
        Me.grdPreview.Name = "grdPreview"
        Me.grdPreview.ReadOnly = True
        Me.grdPreview.Size = New System.Drawing.Size(587, 301)
        Me.grdPreview.TabIndex = 2
        '
        'colAccountCode
        '
        Me.colAccountCode.HeaderText = "Account Number"
        Me.colAccountCode.Name = "colAccountCode"
        Me.colAccountCode.ReadOnly = True
        Me.colAccountCode.Width = 200
        '
        'colAccountName
        '
        Me.colAccountName.HeaderText = "Account Description"
        Me.colAccountName.Name = "colAccountName"
        Me.colAccountName.ReadOnly = True
        Me.colAccountName.Width = 800
        '
        'ucPreviewFilteredData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grdPreview)
        Me.Name = "ucPreviewFilteredData"
        Me.Size = New System.Drawing.Size(587, 301)
        CType(Me.grdPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdPreview As System.Windows.Forms.DataGridView
    Friend WithEvents colAccountCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAccountName As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
