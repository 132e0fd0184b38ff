<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDriller
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdConfigure As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents imgDrill As System.Windows.Forms.ImageList
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lstDrill As System.Windows.Forms.ListView
    Public WithEvents lstParams As System.Windows.Forms.ListView
    Public WithEvents lblRow As System.Windows.Forms.Label
    Public WithEvents lblSelectedRow As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDriller))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdConfigure = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.imgDrill = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lstDrill = New System.Windows.Forms.ListView()
        Me.lstParams = New System.Windows.Forms.ListView()
        Me.lblRow = New System.Windows.Forms.Label()
        Me.lblSelectedRow = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(128, 144)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(57, 25)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = False
        '
        'cmdConfigure
        '
        Me.cmdConfigure.BackColor = System.Drawing.SystemColors.Control
        Me.cmdConfigure.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdConfigure.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdConfigure.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdConfigure.Location = New System.Drawing.Point(192, 144)
        Me.cmdConfigure.Name = "cmdConfigure"
        Me.cmdConfigure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdConfigure.Size = New System.Drawing.Size(57, 25)
        Me.cmdConfigure.TabIndex = 5
        Me.cmdConfigure.Text = "&Edit"
        Me.cmdConfigure.UseVisualStyleBackColor = False
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(256, 144)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(57, 25)
        Me.cmdAdd.TabIndex = 6
        Me.cmdAdd.Text = "&Add"
        Me.cmdAdd.UseVisualStyleBackColor = False
        '
        'imgDrill
        '
        Me.imgDrill.ImageStream = CType(resources.GetObject("imgDrill.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgDrill.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.imgDrill.Images.SetKeyName(0, "DRILL")
        Me.imgDrill.Images.SetKeyName(1, "MISSING")
        Me.imgDrill.Images.SetKeyName(2, "PARAM")
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(320, 144)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(57, 25)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "E&xecute"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(384, 144)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'lstDrill
        '
        Me.lstDrill.BackColor = System.Drawing.SystemColors.Window
        Me.lstDrill.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDrill.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDrill.FullRowSelect = True
        Me.lstDrill.HideSelection = False
        Me.lstDrill.Location = New System.Drawing.Point(0, 0)
        Me.lstDrill.MultiSelect = False
        Me.lstDrill.Name = "lstDrill"
        Me.lstDrill.Size = New System.Drawing.Size(281, 137)
        Me.lstDrill.TabIndex = 0
        Me.lstDrill.UseCompatibleStateImageBehavior = False
        Me.lstDrill.View = System.Windows.Forms.View.Details
        '
        'lstParams
        '
        Me.lstParams.BackColor = System.Drawing.SystemColors.Window
        Me.lstParams.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstParams.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstParams.FullRowSelect = True
        Me.lstParams.HideSelection = False
        Me.lstParams.Location = New System.Drawing.Point(280, 0)
        Me.lstParams.MultiSelect = False
        Me.lstParams.Name = "lstParams"
        Me.lstParams.Size = New System.Drawing.Size(169, 137)
        Me.lstParams.TabIndex = 1
        Me.lstParams.UseCompatibleStateImageBehavior = False
        Me.lstParams.View = System.Windows.Forms.View.Details
        '
        'lblRow
        '
        Me.lblRow.AutoSize = True
        Me.lblRow.BackColor = System.Drawing.SystemColors.Control
        Me.lblRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRow.Location = New System.Drawing.Point(40, 160)
        Me.lblRow.Name = "lblRow"
        Me.lblRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRow.Size = New System.Drawing.Size(13, 14)
        Me.lblRow.TabIndex = 8
        Me.lblRow.Text = "0"
        '
        'lblSelectedRow
        '
        Me.lblSelectedRow.AutoSize = True
        Me.lblSelectedRow.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectedRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelectedRow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelectedRow.Location = New System.Drawing.Point(8, 144)
        Me.lblSelectedRow.Name = "lblSelectedRow"
        Me.lblSelectedRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelectedRow.Size = New System.Drawing.Size(75, 14)
        Me.lblSelectedRow.TabIndex = 7
        Me.lblSelectedRow.Text = "Selected Row"
        '
        'frmDriller
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(450, 179)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdConfigure)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lstDrill)
        Me.Controls.Add(Me.lstParams)
        Me.Controls.Add(Me.lblRow)
        Me.Controls.Add(Me.lblSelectedRow)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDriller"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Select Drill Down"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
