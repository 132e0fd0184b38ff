<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucExplorer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucExplorer))
        Me.tvwExplore = New System.Windows.Forms.TreeView
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuCustomMethods = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CustomMethod1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.stExplorer = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.mnuCustomMethods.SuspendLayout()
        Me.stExplorer.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvwExplore
        '
        Me.tvwExplore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwExplore.ImageIndex = 0
        Me.tvwExplore.ImageList = Me.imgList
        Me.tvwExplore.Location = New System.Drawing.Point(0, 0)
        Me.tvwExplore.Name = "tvwExplore"
        Me.tvwExplore.SelectedImageIndex = 0
        Me.tvwExplore.ShowNodeToolTips = True
        Me.tvwExplore.Size = New System.Drawing.Size(416, 502)
        Me.tvwExplore.TabIndex = 1
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "Unknown")
        '
        'mnuCustomMethods
        '
        Me.mnuCustomMethods.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CustomMethod1ToolStripMenuItem})
        Me.mnuCustomMethods.Name = "mnuCustomMethods"
        Me.mnuCustomMethods.Size = New System.Drawing.Size(153, 26)
        '
        'CustomMethod1ToolStripMenuItem
        '
        Me.CustomMethod1ToolStripMenuItem.Name = "CustomMethod1ToolStripMenuItem"
        Me.CustomMethod1ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.CustomMethod1ToolStripMenuItem.Text = "CustomMethod1"
        '
        'stExplorer
        '
        Me.stExplorer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.stExplorer.Location = New System.Drawing.Point(0, 480)
        Me.stExplorer.Name = "stExplorer"
        Me.stExplorer.Size = New System.Drawing.Size(416, 22)
        Me.stExplorer.TabIndex = 2
        Me.stExplorer.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(29, 17)
        Me.ToolStripStatusLabel1.Text = "Time"
        '
        'ucExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.stExplorer)
        Me.Controls.Add(Me.tvwExplore)
        Me.Name = "ucExplorer"
        Me.Size = New System.Drawing.Size(416, 502)
        Me.mnuCustomMethods.ResumeLayout(False)
        Me.stExplorer.ResumeLayout(False)
        Me.stExplorer.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvwExplore As System.Windows.Forms.TreeView
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents mnuCustomMethods As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CustomMethod1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents stExplorer As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
End Class
