<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DropDownListSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DropDownListSelection))
        Me.txtSelected = New System.Windows.Forms.TextBox()
        Me.DropDownImage = New System.Windows.Forms.PictureBox()
        Me.tblTop = New System.Windows.Forms.TableLayoutPanel()
        Me.lstItems = New System.Windows.Forms.ListBox()
        Me.chkListItems = New System.Windows.Forms.CheckedListBox()
        Me.lnkOK = New System.Windows.Forms.LinkLabel()
        Me.pnlLists = New System.Windows.Forms.Panel()
        Me.pnlMulitSelect = New System.Windows.Forms.Panel()
        CType(Me.DropDownImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblTop.SuspendLayout()
        Me.pnlLists.SuspendLayout()
        Me.pnlMulitSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSelected
        '
        Me.txtSelected.BackColor = System.Drawing.Color.White
        Me.txtSelected.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSelected.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSelected.Location = New System.Drawing.Point(0, 0)
        Me.txtSelected.Margin = New System.Windows.Forms.Padding(0)
        Me.txtSelected.Name = "txtSelected"
        Me.txtSelected.ReadOnly = True
        Me.txtSelected.Size = New System.Drawing.Size(489, 25)
        Me.txtSelected.TabIndex = 2
        '
        'DropDownImage
        '
        Me.DropDownImage.BackColor = System.Drawing.Color.White
        Me.DropDownImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DropDownImage.Image = CType(resources.GetObject("DropDownImage.Image"), System.Drawing.Image)
        Me.DropDownImage.Location = New System.Drawing.Point(489, 0)
        Me.DropDownImage.Margin = New System.Windows.Forms.Padding(0)
        Me.DropDownImage.Name = "DropDownImage"
        Me.DropDownImage.Padding = New System.Windows.Forms.Padding(2, 3, 2, 2)
        Me.DropDownImage.Size = New System.Drawing.Size(22, 23)
        Me.DropDownImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.DropDownImage.TabIndex = 4
        Me.DropDownImage.TabStop = False
        '
        'tblTop
        '
        Me.tblTop.ColumnCount = 2
        Me.tblTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tblTop.Controls.Add(Me.txtSelected, 0, 0)
        Me.tblTop.Controls.Add(Me.DropDownImage, 1, 0)
        Me.tblTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.tblTop.Location = New System.Drawing.Point(0, 0)
        Me.tblTop.Margin = New System.Windows.Forms.Padding(0)
        Me.tblTop.Name = "tblTop"
        Me.tblTop.RowCount = 1
        Me.tblTop.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblTop.Size = New System.Drawing.Size(511, 32)
        Me.tblTop.TabIndex = 5
        '
        'lstItems
        '
        Me.lstItems.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstItems.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.lstItems.FormattingEnabled = True
        Me.lstItems.ItemHeight = 17
        Me.lstItems.Location = New System.Drawing.Point(12, 12)
        Me.lstItems.Margin = New System.Windows.Forms.Padding(0)
        Me.lstItems.Name = "lstItems"
        Me.lstItems.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstItems.Size = New System.Drawing.Size(62, 53)
        Me.lstItems.TabIndex = 4
        Me.lstItems.Visible = False
        '
        'chkListItems
        '
        Me.chkListItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkListItems.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chkListItems.CheckOnClick = True
        Me.chkListItems.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.chkListItems.FormattingEnabled = True
        Me.chkListItems.Location = New System.Drawing.Point(0, 0)
        Me.chkListItems.Margin = New System.Windows.Forms.Padding(0)
        Me.chkListItems.Name = "chkListItems"
        Me.chkListItems.Size = New System.Drawing.Size(200, 62)
        Me.chkListItems.TabIndex = 5
        '
        'lnkOK
        '
        Me.lnkOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkOK.AutoSize = True
        Me.lnkOK.Location = New System.Drawing.Point(178, 52)
        Me.lnkOK.Margin = New System.Windows.Forms.Padding(0)
        Me.lnkOK.Name = "lnkOK"
        Me.lnkOK.Size = New System.Drawing.Size(22, 13)
        Me.lnkOK.TabIndex = 0
        Me.lnkOK.TabStop = True
        Me.lnkOK.Text = "OK"
        '
        'pnlLists
        '
        Me.pnlLists.BackColor = System.Drawing.Color.White
        Me.pnlLists.Controls.Add(Me.pnlMulitSelect)
        Me.pnlLists.Controls.Add(Me.lstItems)
        Me.pnlLists.Location = New System.Drawing.Point(0, 37)
        Me.pnlLists.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLists.Name = "pnlLists"
        Me.pnlLists.Size = New System.Drawing.Size(507, 291)
        Me.pnlLists.TabIndex = 3
        '
        'pnlMulitSelect
        '
        Me.pnlMulitSelect.Controls.Add(Me.lnkOK)
        Me.pnlMulitSelect.Controls.Add(Me.chkListItems)
        Me.pnlMulitSelect.Location = New System.Drawing.Point(147, 27)
        Me.pnlMulitSelect.Name = "pnlMulitSelect"
        Me.pnlMulitSelect.Size = New System.Drawing.Size(200, 80)
        Me.pnlMulitSelect.TabIndex = 8
        '
        'DropDownListSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pnlLists)
        Me.Controls.Add(Me.tblTop)
        Me.Name = "DropDownListSelection"
        Me.Size = New System.Drawing.Size(511, 331)
        CType(Me.DropDownImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblTop.ResumeLayout(False)
        Me.tblTop.PerformLayout()
        Me.pnlLists.ResumeLayout(False)
        Me.pnlMulitSelect.ResumeLayout(False)
        Me.pnlMulitSelect.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txtSelected As System.Windows.Forms.TextBox
    Friend WithEvents DropDownImage As System.Windows.Forms.PictureBox
    Friend WithEvents tblTop As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents chkListItems As System.Windows.Forms.CheckedListBox
    Friend WithEvents lnkOK As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlLists As System.Windows.Forms.Panel
    Friend WithEvents pnlMulitSelect As System.Windows.Forms.Panel
End Class
