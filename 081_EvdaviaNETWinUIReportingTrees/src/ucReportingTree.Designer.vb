<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucReportingTree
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucReportingTree))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tvReportingTree = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeView2 = New System.Windows.Forms.TreeView()
        Me.TreeView3 = New System.Windows.Forms.TreeView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgdEntities = New System.Windows.Forms.DataGridView()
        Me.colKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCompanyCode = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRule = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDistributionDirective = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMoreDistribution = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgdEntities, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tvReportingTree
        '
        Me.tvReportingTree.AllowDrop = True
        Me.tvReportingTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvReportingTree.FullRowSelect = True
        Me.tvReportingTree.ImageIndex = 0
        Me.tvReportingTree.ImageList = Me.ImageList1
        Me.tvReportingTree.Location = New System.Drawing.Point(0, 0)
        Me.tvReportingTree.Name = "tvReportingTree"
        Me.tvReportingTree.SelectedImageIndex = 0
        Me.tvReportingTree.ShowNodeToolTips = True
        Me.tvReportingTree.Size = New System.Drawing.Size(173, 532)
        Me.tvReportingTree.TabIndex = 1
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "32_filter.png")
        Me.ImageList1.Images.SetKeyName(1, "32_document.png")
        Me.ImageList1.Images.SetKeyName(2, "32_image.png")
        Me.ImageList1.Images.SetKeyName(3, "32_window.png")
        '
        'TreeView2
        '
        Me.TreeView2.AllowDrop = True
        Me.TreeView2.Location = New System.Drawing.Point(410, 382)
        Me.TreeView2.Name = "TreeView2"
        Me.TreeView2.Size = New System.Drawing.Size(170, 167)
        Me.TreeView2.TabIndex = 2
        Me.TreeView2.Visible = False
        '
        'TreeView3
        '
        Me.TreeView3.Location = New System.Drawing.Point(242, 382)
        Me.TreeView3.Name = "TreeView3"
        Me.TreeView3.Size = New System.Drawing.Size(186, 232)
        Me.TreeView3.TabIndex = 3
        Me.TreeView3.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvReportingTree)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgdEntities)
        Me.SplitContainer1.Size = New System.Drawing.Size(722, 532)
        Me.SplitContainer1.SplitterDistance = 173
        Me.SplitContainer1.TabIndex = 12
        '
        'dgdEntities
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgdEntities.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgdEntities.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgdEntities.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colKey, Me.colCompanyCode, Me.colCode, Me.colName, Me.colRule, Me.colDistributionDirective, Me.colMoreDistribution})
        Me.dgdEntities.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgdEntities.Location = New System.Drawing.Point(0, 0)
        Me.dgdEntities.MultiSelect = False
        Me.dgdEntities.Name = "dgdEntities"
        Me.dgdEntities.Size = New System.Drawing.Size(545, 532)
        Me.dgdEntities.TabIndex = 12
        '
        'colKey
        '
        Me.colKey.HeaderText = "Key"
        Me.colKey.MaxInputLength = 10
        Me.colKey.Name = "colKey"
        Me.colKey.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colKey.Visible = False
        Me.colKey.Width = 50
        '
        'colCompanyCode
        '
        Me.colCompanyCode.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.colCompanyCode.HeaderText = "Company Filter"
        Me.colCompanyCode.Name = "colCompanyCode"
        Me.colCompanyCode.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCompanyCode.Width = 120
        '
        'colCode
        '
        Me.colCode.HeaderText = "Code"
        Me.colCode.Name = "colCode"
        Me.colCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colCode.Visible = False
        '
        'colName
        '
        Me.colName.HeaderText = "Name"
        Me.colName.MaxInputLength = 100
        Me.colName.Name = "colName"
        Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colName.Width = 200
        '
        'colRule
        '
        Me.colRule.HeaderText = "Account Filter Rule"
        Me.colRule.Name = "colRule"
        Me.colRule.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colRule.Width = 200
        '
        'colDistributionDirective
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.colDistributionDirective.DefaultCellStyle = DataGridViewCellStyle2
        Me.colDistributionDirective.HeaderText = "Distribution"
        Me.colDistributionDirective.Name = "colDistributionDirective"
        Me.colDistributionDirective.ReadOnly = True
        Me.colDistributionDirective.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colMoreDistribution
        '
        Me.colMoreDistribution.HeaderText = ""
        Me.colMoreDistribution.Name = "colMoreDistribution"
        Me.colMoreDistribution.Text = "..."
        Me.colMoreDistribution.UseColumnTextForButtonValue = True
        Me.colMoreDistribution.Width = 30
        '
        'ucReportingTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.TreeView3)
        Me.Controls.Add(Me.TreeView2)
        Me.Name = "ucReportingTree"
        Me.Size = New System.Drawing.Size(722, 532)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgdEntities, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvReportingTree As System.Windows.Forms.TreeView
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents TreeView3 As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgdEntities As System.Windows.Forms.DataGridView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents colKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompanyCode As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRule As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDistributionDirective As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMoreDistribution As System.Windows.Forms.DataGridViewButtonColumn
End Class
