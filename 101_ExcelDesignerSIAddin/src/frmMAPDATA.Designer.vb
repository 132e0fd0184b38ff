<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMAPDATA
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lvwUnmapped = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.lvwMapFROM = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.lvwMapTO = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblMapTO = New System.Windows.Forms.Label
        Me.lblMapFROM = New System.Windows.Forms.Label
        Me.lblUnmapped = New System.Windows.Forms.Label
        Me.cmdAddCat = New System.Windows.Forms.Button
        Me.cmdDeleteCat = New System.Windows.Forms.Button
        Me.cmdEditBigDesc = New System.Windows.Forms.Button
        Me.cmdEditTitle = New System.Windows.Forms.Button
        Me.cmdEditMapToListDesc = New System.Windows.Forms.Button
        Me.cmdEditMapFromListDesc = New System.Windows.Forms.Button
        Me.cmdEditUnmappedListDesc = New System.Windows.Forms.Button
        Me.cmdEditOKAYButton = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblMapColumnName = New System.Windows.Forms.Label
        Me.lblNewColumnMappedName = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.picTipMapped = New System.Windows.Forms.PictureBox
        Me.picTipReportingGroup = New System.Windows.Forms.PictureBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.picTipUnmapped = New System.Windows.Forms.PictureBox
        Me.m_wndToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button1 = New System.Windows.Forms.Button
        Me.picTipInstructions = New System.Windows.Forms.PictureBox
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.txtGroupFrom = New System.Windows.Forms.TextBox
        Me.lblGroupFrom = New System.Windows.Forms.Label
        Me.lblGroupInto = New System.Windows.Forms.Label
        Me.txtGroupInto = New System.Windows.Forms.TextBox
        Me.Panel1.SuspendLayout()
        CType(Me.picTipMapped, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTipReportingGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.picTipUnmapped, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTipInstructions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(12, 38)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(870, 101)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Some description of the mapping operation GOES HERE"
        '
        'lvwUnmapped
        '
        Me.lvwUnmapped.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5})
        Me.lvwUnmapped.FullRowSelect = True
        Me.lvwUnmapped.HideSelection = False
        Me.lvwUnmapped.Location = New System.Drawing.Point(22, 36)
        Me.lvwUnmapped.Name = "lvwUnmapped"
        Me.lvwUnmapped.Size = New System.Drawing.Size(206, 237)
        Me.lvwUnmapped.TabIndex = 1
        Me.lvwUnmapped.UseCompatibleStateImageBehavior = False
        Me.lvwUnmapped.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = ""
        Me.ColumnHeader5.Width = 320
        '
        'lvwMapFROM
        '
        Me.lvwMapFROM.BackColor = System.Drawing.SystemColors.Window
        Me.lvwMapFROM.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvwMapFROM.FullRowSelect = True
        Me.lvwMapFROM.HideSelection = False
        Me.lvwMapFROM.Location = New System.Drawing.Point(16, 36)
        Me.lvwMapFROM.Name = "lvwMapFROM"
        Me.lvwMapFROM.Size = New System.Drawing.Size(206, 237)
        Me.lvwMapFROM.TabIndex = 2
        Me.lvwMapFROM.UseCompatibleStateImageBehavior = False
        Me.lvwMapFROM.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = ""
        Me.ColumnHeader3.Width = 0
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = ""
        Me.ColumnHeader4.Width = 320
        '
        'lvwMapTO
        '
        Me.lvwMapTO.BackColor = System.Drawing.SystemColors.Window
        Me.lvwMapTO.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvwMapTO.FullRowSelect = True
        Me.lvwMapTO.HideSelection = False
        Me.lvwMapTO.Location = New System.Drawing.Point(228, 36)
        Me.lvwMapTO.MultiSelect = False
        Me.lvwMapTO.Name = "lvwMapTO"
        Me.lvwMapTO.Size = New System.Drawing.Size(206, 237)
        Me.lvwMapTO.TabIndex = 3
        Me.lvwMapTO.UseCompatibleStateImageBehavior = False
        Me.lvwMapTO.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 20
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = ""
        Me.ColumnHeader2.Width = 144
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(708, 425)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(84, 27)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblMapTO
        '
        Me.lblMapTO.AutoSize = True
        Me.lblMapTO.Location = New System.Drawing.Point(225, 16)
        Me.lblMapTO.Name = "lblMapTO"
        Me.lblMapTO.Size = New System.Drawing.Size(150, 13)
        Me.lblMapTO.TabIndex = 7
        Me.lblMapTO.Text = "Map To Description goes here"
        '
        'lblMapFROM
        '
        Me.lblMapFROM.AutoSize = True
        Me.lblMapFROM.Location = New System.Drawing.Point(13, 17)
        Me.lblMapFROM.Name = "lblMapFROM"
        Me.lblMapFROM.Size = New System.Drawing.Size(152, 13)
        Me.lblMapFROM.TabIndex = 8
        Me.lblMapFROM.Text = "Mapped Description goes here"
        '
        'lblUnmapped
        '
        Me.lblUnmapped.AutoSize = True
        Me.lblUnmapped.Location = New System.Drawing.Point(19, 17)
        Me.lblUnmapped.Name = "lblUnmapped"
        Me.lblUnmapped.Size = New System.Drawing.Size(163, 13)
        Me.lblUnmapped.TabIndex = 9
        Me.lblUnmapped.Text = "Unmapped description goes here"
        '
        'cmdAddCat
        '
        Me.cmdAddCat.Location = New System.Drawing.Point(15, 425)
        Me.cmdAddCat.Name = "cmdAddCat"
        Me.cmdAddCat.Size = New System.Drawing.Size(27, 23)
        Me.cmdAddCat.TabIndex = 10
        Me.cmdAddCat.Text = "+"
        Me.cmdAddCat.UseVisualStyleBackColor = True
        '
        'cmdDeleteCat
        '
        Me.cmdDeleteCat.Location = New System.Drawing.Point(45, 425)
        Me.cmdDeleteCat.Name = "cmdDeleteCat"
        Me.cmdDeleteCat.Size = New System.Drawing.Size(25, 23)
        Me.cmdDeleteCat.TabIndex = 11
        Me.cmdDeleteCat.Text = "-"
        Me.cmdDeleteCat.UseVisualStyleBackColor = True
        '
        'cmdEditBigDesc
        '
        Me.cmdEditBigDesc.Location = New System.Drawing.Point(855, 68)
        Me.cmdEditBigDesc.Name = "cmdEditBigDesc"
        Me.cmdEditBigDesc.Size = New System.Drawing.Size(27, 23)
        Me.cmdEditBigDesc.TabIndex = 12
        Me.cmdEditBigDesc.Text = "<e"
        Me.cmdEditBigDesc.UseVisualStyleBackColor = True
        '
        'cmdEditTitle
        '
        Me.cmdEditTitle.Location = New System.Drawing.Point(635, 6)
        Me.cmdEditTitle.Name = "cmdEditTitle"
        Me.cmdEditTitle.Size = New System.Drawing.Size(24, 23)
        Me.cmdEditTitle.TabIndex = 13
        Me.cmdEditTitle.Text = "ê"
        Me.cmdEditTitle.UseVisualStyleBackColor = True
        '
        'cmdEditMapToListDesc
        '
        Me.cmdEditMapToListDesc.Location = New System.Drawing.Point(342, 270)
        Me.cmdEditMapToListDesc.Name = "cmdEditMapToListDesc"
        Me.cmdEditMapToListDesc.Size = New System.Drawing.Size(27, 23)
        Me.cmdEditMapToListDesc.TabIndex = 14
        Me.cmdEditMapToListDesc.Text = "<e"
        Me.cmdEditMapToListDesc.UseVisualStyleBackColor = True
        '
        'cmdEditMapFromListDesc
        '
        Me.cmdEditMapFromListDesc.Location = New System.Drawing.Point(165, 270)
        Me.cmdEditMapFromListDesc.Name = "cmdEditMapFromListDesc"
        Me.cmdEditMapFromListDesc.Size = New System.Drawing.Size(27, 23)
        Me.cmdEditMapFromListDesc.TabIndex = 15
        Me.cmdEditMapFromListDesc.Text = "<e"
        Me.cmdEditMapFromListDesc.UseVisualStyleBackColor = True
        '
        'cmdEditUnmappedListDesc
        '
        Me.cmdEditUnmappedListDesc.Location = New System.Drawing.Point(171, 17)
        Me.cmdEditUnmappedListDesc.Name = "cmdEditUnmappedListDesc"
        Me.cmdEditUnmappedListDesc.Size = New System.Drawing.Size(27, 23)
        Me.cmdEditUnmappedListDesc.TabIndex = 16
        Me.cmdEditUnmappedListDesc.Text = "<e"
        Me.cmdEditUnmappedListDesc.UseVisualStyleBackColor = True
        '
        'cmdEditOKAYButton
        '
        Me.cmdEditOKAYButton.Location = New System.Drawing.Point(512, 425)
        Me.cmdEditOKAYButton.Name = "cmdEditOKAYButton"
        Me.cmdEditOKAYButton.Size = New System.Drawing.Size(27, 23)
        Me.cmdEditOKAYButton.TabIndex = 17
        Me.cmdEditOKAYButton.Text = "<e"
        Me.cmdEditOKAYButton.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(798, 425)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(84, 27)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblMapColumnName
        '
        Me.lblMapColumnName.AutoSize = True
        Me.lblMapColumnName.Location = New System.Drawing.Point(15, 451)
        Me.lblMapColumnName.Name = "lblMapColumnName"
        Me.lblMapColumnName.Size = New System.Drawing.Size(91, 13)
        Me.lblMapColumnName.TabIndex = 19
        Me.lblMapColumnName.Text = "MapColumnName"
        '
        'lblNewColumnMappedName
        '
        Me.lblNewColumnMappedName.AutoSize = True
        Me.lblNewColumnMappedName.Location = New System.Drawing.Point(12, 484)
        Me.lblNewColumnMappedName.Name = "lblNewColumnMappedName"
        Me.lblNewColumnMappedName.Size = New System.Drawing.Size(131, 13)
        Me.lblNewColumnMappedName.TabIndex = 20
        Me.lblNewColumnMappedName.Text = "NewColumnMappedName"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnDelete)
        Me.Panel1.Controls.Add(Me.btnAdd)
        Me.Panel1.Controls.Add(Me.picTipMapped)
        Me.Panel1.Controls.Add(Me.picTipReportingGroup)
        Me.Panel1.Controls.Add(Me.lvwMapFROM)
        Me.Panel1.Controls.Add(Me.lvwMapTO)
        Me.Panel1.Controls.Add(Me.lblMapTO)
        Me.Panel1.Controls.Add(Me.lblMapFROM)
        Me.Panel1.Controls.Add(Me.cmdEditMapToListDesc)
        Me.Panel1.Controls.Add(Me.cmdEditMapFromListDesc)
        Me.Panel1.Location = New System.Drawing.Point(348, 118)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(534, 298)
        Me.Panel1.TabIndex = 21
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.SystemColors.Control
        Me.btnDelete.Location = New System.Drawing.Point(440, 69)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(84, 27)
        Me.btnDelete.TabIndex = 26
        Me.btnDelete.Text = "D&elete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.SystemColors.Control
        Me.btnAdd.Location = New System.Drawing.Point(440, 36)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(84, 27)
        Me.btnAdd.TabIndex = 27
        Me.btnAdd.Text = "A&dd..."
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'picTipMapped
        '
        Me.picTipMapped.Image = My.Resources.Resources.Help
        Me.picTipMapped.Location = New System.Drawing.Point(201, 17)
        Me.picTipMapped.Name = "picTipMapped"
        Me.picTipMapped.Size = New System.Drawing.Size(18, 16)
        Me.picTipMapped.TabIndex = 24
        Me.picTipMapped.TabStop = False
        '
        'picTipReportingGroup
        '
        Me.picTipReportingGroup.Image = My.Resources.Resources.Help
        Me.picTipReportingGroup.Location = New System.Drawing.Point(411, 16)
        Me.picTipReportingGroup.Name = "picTipReportingGroup"
        Me.picTipReportingGroup.Size = New System.Drawing.Size(18, 16)
        Me.picTipReportingGroup.TabIndex = 23
        Me.picTipReportingGroup.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.lvwUnmapped)
        Me.Panel2.Controls.Add(Me.lblUnmapped)
        Me.Panel2.Controls.Add(Me.picTipUnmapped)
        Me.Panel2.Controls.Add(Me.cmdEditUnmappedListDesc)
        Me.Panel2.Location = New System.Drawing.Point(13, 120)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(255, 298)
        Me.Panel2.TabIndex = 24
        '
        'picTipUnmapped
        '
        Me.picTipUnmapped.Image = My.Resources.Resources.Help
        Me.picTipUnmapped.Location = New System.Drawing.Point(210, 15)
        Me.picTipUnmapped.Name = "picTipUnmapped"
        Me.picTipUnmapped.Size = New System.Drawing.Size(18, 16)
        Me.picTipUnmapped.TabIndex = 22
        Me.picTipUnmapped.TabStop = False
        '
        'm_wndToolTip
        '
        Me.m_wndToolTip.IsBalloon = True
        Me.m_wndToolTip.ToolTipTitle = "System Categories are presented as you have created them in your Source System"
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.GoToPrevious
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.Location = New System.Drawing.Point(274, 321)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 38)
        Me.Button1.TabIndex = 25
        Me.Button1.Text = "Unmap All"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'picTipInstructions
        '
        Me.picTipInstructions.Image = My.Resources.Resources.Help1
        Me.picTipInstructions.Location = New System.Drawing.Point(833, 6)
        Me.picTipInstructions.Name = "picTipInstructions"
        Me.picTipInstructions.Size = New System.Drawing.Size(49, 45)
        Me.picTipInstructions.TabIndex = 23
        Me.picTipInstructions.TabStop = False
        '
        'cmdRemove
        '
        Me.cmdRemove.Image = My.Resources.Resources.GoToPrevious
        Me.cmdRemove.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRemove.Location = New System.Drawing.Point(274, 260)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(68, 38)
        Me.cmdRemove.TabIndex = 5
        Me.cmdRemove.Text = "&Remove"
        Me.cmdRemove.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Image = My.Resources.Resources.GoToNextHS
        Me.cmdAdd.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdAdd.Location = New System.Drawing.Point(274, 204)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(68, 38)
        Me.cmdAdd.TabIndex = 4
        Me.cmdAdd.Text = "&Add"
        Me.cmdAdd.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'txtGroupFrom
        '
        Me.txtGroupFrom.BackColor = System.Drawing.SystemColors.Control
        Me.txtGroupFrom.Location = New System.Drawing.Point(74, 6)
        Me.txtGroupFrom.Name = "txtGroupFrom"
        Me.txtGroupFrom.ReadOnly = True
        Me.txtGroupFrom.Size = New System.Drawing.Size(212, 20)
        Me.txtGroupFrom.TabIndex = 26
        '
        'lblGroupFrom
        '
        Me.lblGroupFrom.AutoSize = True
        Me.lblGroupFrom.Location = New System.Drawing.Point(2, 9)
        Me.lblGroupFrom.Name = "lblGroupFrom"
        Me.lblGroupFrom.Size = New System.Drawing.Size(62, 13)
        Me.lblGroupFrom.TabIndex = 27
        Me.lblGroupFrom.Text = "Group from:"
        '
        'lblGroupInto
        '
        Me.lblGroupInto.AutoSize = True
        Me.lblGroupInto.Location = New System.Drawing.Point(304, 9)
        Me.lblGroupInto.Name = "lblGroupInto"
        Me.lblGroupInto.Size = New System.Drawing.Size(59, 13)
        Me.lblGroupInto.TabIndex = 29
        Me.lblGroupInto.Text = "Group into:"
        '
        'txtGroupInto
        '
        Me.txtGroupInto.BackColor = System.Drawing.SystemColors.Control
        Me.txtGroupInto.Location = New System.Drawing.Point(378, 6)
        Me.txtGroupInto.Name = "txtGroupInto"
        Me.txtGroupInto.ReadOnly = True
        Me.txtGroupInto.Size = New System.Drawing.Size(212, 20)
        Me.txtGroupInto.TabIndex = 28
        '
        'frmMAPDATA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(894, 457)
        Me.Controls.Add(Me.lblGroupInto)
        Me.Controls.Add(Me.txtGroupInto)
        Me.Controls.Add(Me.lblGroupFrom)
        Me.Controls.Add(Me.txtGroupFrom)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.picTipInstructions)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblNewColumnMappedName)
        Me.Controls.Add(Me.lblMapColumnName)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdEditOKAYButton)
        Me.Controls.Add(Me.cmdEditTitle)
        Me.Controls.Add(Me.cmdEditBigDesc)
        Me.Controls.Add(Me.cmdDeleteCat)
        Me.Controls.Add(Me.cmdAddCat)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMAPDATA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mapping Title goes here"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picTipMapped, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTipReportingGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.picTipUnmapped, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTipInstructions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lvwUnmapped As System.Windows.Forms.ListView
    Friend WithEvents lvwMapFROM As System.Windows.Forms.ListView
    Friend WithEvents lvwMapTO As System.Windows.Forms.ListView
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblMapTO As System.Windows.Forms.Label
    Friend WithEvents lblMapFROM As System.Windows.Forms.Label
    Friend WithEvents lblUnmapped As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdAddCat As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteCat As System.Windows.Forms.Button
    Friend WithEvents cmdEditBigDesc As System.Windows.Forms.Button
    Friend WithEvents cmdEditTitle As System.Windows.Forms.Button
    Friend WithEvents cmdEditMapToListDesc As System.Windows.Forms.Button
    Friend WithEvents cmdEditMapFromListDesc As System.Windows.Forms.Button
    Friend WithEvents cmdEditUnmappedListDesc As System.Windows.Forms.Button
    Friend WithEvents cmdEditOKAYButton As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblMapColumnName As System.Windows.Forms.Label
    Friend WithEvents lblNewColumnMappedName As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents picTipUnmapped As System.Windows.Forms.PictureBox
    Friend WithEvents picTipMapped As System.Windows.Forms.PictureBox
    Friend WithEvents picTipReportingGroup As System.Windows.Forms.PictureBox
    Friend WithEvents picTipInstructions As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents m_wndToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtGroupFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblGroupFrom As System.Windows.Forms.Label
    Friend WithEvents lblGroupInto As System.Windows.Forms.Label
    Friend WithEvents txtGroupInto As System.Windows.Forms.TextBox
End Class
