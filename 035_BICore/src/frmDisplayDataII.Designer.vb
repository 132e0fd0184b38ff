<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmDisplayDataII
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
        Form_Initialize()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents mnuToNewBook As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToNewSheet As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToCurrCell As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToCurrCellInsert As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuCopyA As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToNewBookB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToNewSheetB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToCurrCellB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToCurrCellInsertB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuCopyB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents txtMsg As System.Windows.Forms.TextBox
    Public WithEvents lstDisplayData As System.Windows.Forms.ListView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDisplayDataII))
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyA = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToNewBook = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToNewSheet = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToCurrCell = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToCurrCellInsert = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToNewBookB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToNewSheetB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToCurrCellB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToCurrCellInsertB = New System.Windows.Forms.ToolStripMenuItem
        Me.txtMsg = New System.Windows.Forms.TextBox
        Me.lstDisplayData = New System.Windows.Forms.ListView
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmDisplayDataII
        '
        Me.Text = "Data"
        Me.ClientSize = New System.Drawing.Size(312, 237)
        Me.Location = New System.Drawing.Point(11, 49)
        Me.Icon = CType(resources.GetObject("frmDisplayDataII.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.Enabled = True
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmDisplayDataII"
        '
        'mnuFile
        '
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&Data To Excel"
        Me.mnuFile.Checked = False
        Me.mnuFile.Enabled = True
        Me.mnuFile.Visible = True
        '
        'mnuCopyA
        '
        Me.mnuCopyA.Name = "mnuCopyA"
        Me.mnuCopyA.Text = "Copy To (no headings)"
        Me.mnuCopyA.Checked = False
        Me.mnuCopyA.Enabled = True
        Me.mnuCopyA.Visible = True
        '
        'mnuToNewBook
        '
        Me.mnuToNewBook.Name = "mnuToNewBook"
        Me.mnuToNewBook.Text = "New Excel Book"
        Me.mnuToNewBook.Checked = False
        Me.mnuToNewBook.Enabled = True
        Me.mnuToNewBook.Visible = True
        '
        'mnuToNewSheet
        '
        Me.mnuToNewSheet.Name = "mnuToNewSheet"
        Me.mnuToNewSheet.Text = "New Excel Sheet in Active Book"
        Me.mnuToNewSheet.Checked = False
        Me.mnuToNewSheet.Enabled = True
        Me.mnuToNewSheet.Visible = True
        '
        'mnuToCurrCell
        '
        Me.mnuToCurrCell.Name = "mnuToCurrCell"
        Me.mnuToCurrCell.Text = "Current Active Cell"
        Me.mnuToCurrCell.Checked = False
        Me.mnuToCurrCell.Enabled = True
        Me.mnuToCurrCell.Visible = True
        '
        'mnuToCurrCellInsert
        '
        Me.mnuToCurrCellInsert.Name = "mnuToCurrCellInsert"
        Me.mnuToCurrCellInsert.Text = "Current Cell (Insert Rows) "
        Me.mnuToCurrCellInsert.Checked = False
        Me.mnuToCurrCellInsert.Enabled = True
        Me.mnuToCurrCellInsert.Visible = True
        '
        'mnuCopyB
        '
        Me.mnuCopyB.Name = "mnuCopyB"
        Me.mnuCopyB.Text = "Copy To (with headings)"
        Me.mnuCopyB.Checked = False
        Me.mnuCopyB.Enabled = True
        Me.mnuCopyB.Visible = True
        '
        'mnuToNewBookB
        '
        Me.mnuToNewBookB.Name = "mnuToNewBookB"
        Me.mnuToNewBookB.Text = "New Excel Book"
        Me.mnuToNewBookB.Checked = False
        Me.mnuToNewBookB.Enabled = True
        Me.mnuToNewBookB.Visible = True
        '
        'mnuToNewSheetB
        '
        Me.mnuToNewSheetB.Name = "mnuToNewSheetB"
        Me.mnuToNewSheetB.Text = "New Excel Sheet in Active Book"
        Me.mnuToNewSheetB.Checked = False
        Me.mnuToNewSheetB.Enabled = True
        Me.mnuToNewSheetB.Visible = True
        '
        'mnuToCurrCellB
        '
        Me.mnuToCurrCellB.Name = "mnuToCurrCellB"
        Me.mnuToCurrCellB.Text = "Current Active Cell"
        Me.mnuToCurrCellB.Checked = False
        Me.mnuToCurrCellB.Enabled = True
        Me.mnuToCurrCellB.Visible = True
        '
        'mnuToCurrCellInsertB
        '
        Me.mnuToCurrCellInsertB.Name = "mnuToCurrCellInsertB"
        Me.mnuToCurrCellInsertB.Text = "Current Cell (Insert Rows)"
        Me.mnuToCurrCellInsertB.Checked = False
        Me.mnuToCurrCellInsertB.Enabled = True
        Me.mnuToCurrCellInsertB.Visible = True
        '
        'txtMsg
        '
        Me.txtMsg.AutoSize = False
        Me.txtMsg.BackColor = System.Drawing.SystemColors.Control
        Me.txtMsg.Font = New System.Drawing.Font("Arial", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMsg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMsg.Size = New System.Drawing.Size(273, 49)
        Me.txtMsg.Location = New System.Drawing.Point(8, 48)
        Me.txtMsg.TabIndex = 1
        Me.txtMsg.Text = "The query returned no data"
        Me.txtMsg.Visible = False
        Me.txtMsg.AcceptsReturn = True
        Me.txtMsg.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtMsg.CausesValidation = True
        Me.txtMsg.Enabled = True
        Me.txtMsg.HideSelection = True
        Me.txtMsg.ReadOnly = False
        Me.txtMsg.MaxLength = 0
        Me.txtMsg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMsg.Multiline = False
        Me.txtMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMsg.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtMsg.TabStop = True
        Me.txtMsg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMsg.Name = "txtMsg"
        '
        'lstDisplayData
        '
        Me.lstDisplayData.Size = New System.Drawing.Size(545, 209)
        Me.lstDisplayData.Location = New System.Drawing.Point(0, 24)
        Me.lstDisplayData.TabIndex = 0
        Me.lstDisplayData.View = System.Windows.Forms.View.Details
        Me.lstDisplayData.LabelEdit = False
        Me.lstDisplayData.LabelWrap = True
        Me.lstDisplayData.HideSelection = True
        Me.lstDisplayData.FullRowSelect = True
        Me.lstDisplayData.GridLines = True
        Me.lstDisplayData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstDisplayData.BackColor = System.Drawing.SystemColors.Window
        Me.lstDisplayData.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDisplayData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstDisplayData.Name = "lstDisplayData"
        Me.Controls.Add(txtMsg)
        Me.Controls.Add(lstDisplayData)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyA, Me.mnuCopyB})
        Me.mnuCopyA.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToNewBook, Me.mnuToNewSheet, Me.mnuToCurrCell, Me.mnuToCurrCellInsert})
        Me.mnuCopyB.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToNewBookB, Me.mnuToNewSheetB, Me.mnuToCurrCellB, Me.mnuToCurrCellInsertB})
        Me.Controls.Add(MainMenu1)
        Me.MainMenu1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
