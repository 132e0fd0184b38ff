<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IntelligenceReportingTreeView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IntelligenceReportingTreeView))
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.lblTreeName = New System.Windows.Forms.Label()
        Me.lblFinancialsHeading = New System.Windows.Forms.Label()
        Me.mettvwReportingTree = New Global.ValmeVex.ExcelFunctions.MetroStyleTreeView()
        Me.SuspendLayout()
        '
        'cmdBack
        '
        Me.cmdBack.FlatAppearance.BorderSize = 0
        Me.cmdBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBack.Image = CType(resources.GetObject("cmdBack.Image"), System.Drawing.Image)
        Me.cmdBack.Location = New System.Drawing.Point(6, 62)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(28, 31)
        Me.cmdBack.TabIndex = 0
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'lblTreeName
        '
        Me.lblTreeName.AutoSize = True
        Me.lblTreeName.Font = New System.Drawing.Font("Segoe UI", 21.75!)
        Me.lblTreeName.ForeColor = System.Drawing.Color.Black
        Me.lblTreeName.Location = New System.Drawing.Point(0, 19)
        Me.lblTreeName.Name = "lblTreeName"
        Me.lblTreeName.Size = New System.Drawing.Size(138, 40)
        Me.lblTreeName.TabIndex = 11
        Me.lblTreeName.Text = "treename"
        '
        'lblFinancialsHeading
        '
        Me.lblFinancialsHeading.AutoSize = True
        Me.lblFinancialsHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFinancialsHeading.ForeColor = System.Drawing.Color.Black
        Me.lblFinancialsHeading.Location = New System.Drawing.Point(6, 8)
        Me.lblFinancialsHeading.Name = "lblFinancialsHeading"
        Me.lblFinancialsHeading.Size = New System.Drawing.Size(99, 15)
        Me.lblFinancialsHeading.TabIndex = 20
        Me.lblFinancialsHeading.Text = "REPORTING TREE"
        '
        'mettvwReportingTree
        '
        Me.mettvwReportingTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mettvwReportingTree.BackColor = System.Drawing.Color.White
        Me.mettvwReportingTree.Location = New System.Drawing.Point(0, 115)
        Me.mettvwReportingTree.Name = "mettvwReportingTree"
        Me.mettvwReportingTree.RowBackgroundColor = System.Drawing.Color.Empty
        Me.mettvwReportingTree.RowMouseHoverColor = System.Drawing.Color.Empty
        Me.mettvwReportingTree.Size = New System.Drawing.Size(227, 340)
        Me.mettvwReportingTree.TabIndex = 12
        '
        'IntelligenceReportingTreeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblFinancialsHeading)
        Me.Controls.Add(Me.mettvwReportingTree)
        Me.Controls.Add(Me.lblTreeName)
        Me.Controls.Add(Me.cmdBack)
        Me.Name = "IntelligenceReportingTreeView"
        Me.Size = New System.Drawing.Size(232, 455)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents lblTreeName As System.Windows.Forms.Label
    Friend WithEvents mettvwReportingTree As MetroStyleTreeView
    Friend WithEvents lblFinancialsHeading As System.Windows.Forms.Label

End Class
