<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntelligenceReportingTrees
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
        Me.lblNoTrees = New System.Windows.Forms.Label()
        Me.metlstReportingTrees = New Global.ValmeVex.ExcelFunctions.MetroStyleList()
        Me.SuspendLayout()
        '
        'lblNoTrees
        '
        Me.lblNoTrees.AutoSize = True
        Me.lblNoTrees.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoTrees.ForeColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer))
        Me.lblNoTrees.Location = New System.Drawing.Point(7, 4)
        Me.lblNoTrees.Name = "lblNoTrees"
        Me.lblNoTrees.Size = New System.Drawing.Size(192, 20)
        Me.lblNoTrees.TabIndex = 9
        Me.lblNoTrees.Text = "no reporting trees created"
        '
        'metlstReportingTrees
        '
        Me.metlstReportingTrees.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.metlstReportingTrees.AutoScroll = True
        Me.metlstReportingTrees.BackColor = System.Drawing.Color.White
        Me.metlstReportingTrees.BorderColor = System.Drawing.Color.Empty
        Me.metlstReportingTrees.GridLines = False
        Me.metlstReportingTrees.Location = New System.Drawing.Point(3, 0)
        Me.metlstReportingTrees.Name = "metlstReportingTrees"
        Me.metlstReportingTrees.NoBorder = False
        Me.metlstReportingTrees.RowBackgroundColor = System.Drawing.Color.White
        Me.metlstReportingTrees.RowBorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstReportingTrees.RowCount = 0
        Me.metlstReportingTrees.RowCursor = Nothing
        Me.metlstReportingTrees.RowHeight = 30
        Me.metlstReportingTrees.RowMouseHoverColor = System.Drawing.Color.White
        Me.metlstReportingTrees.RowTextColor = System.Drawing.Color.Black
        Me.metlstReportingTrees.ScrollBarColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.metlstReportingTrees.Size = New System.Drawing.Size(226, 455)
        Me.metlstReportingTrees.TabIndex = 8
        Me.metlstReportingTrees.UseScrollBar = True
        '
        'IntelligenceReportingTrees
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblNoTrees)
        Me.Controls.Add(Me.metlstReportingTrees)
        Me.Name = "IntelligenceReportingTrees"
        Me.Size = New System.Drawing.Size(234, 457)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents metlstReportingTrees As MetroStyleList
    Friend WithEvents lblNoTrees As Label
End Class
