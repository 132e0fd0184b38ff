<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmQuickPivot
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Form_Initialize_Renamed()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Public WithEvents chkAutoSort As System.Windows.Forms.CheckBox
	Public WithEvents chkHideBlanks As System.Windows.Forms.CheckBox
	Public WithEvents txtZoom As System.Windows.Forms.TextBox
	Public WithEvents txtNumberFormat As System.Windows.Forms.TextBox
	Public WithEvents chkApplyNumberFormat As System.Windows.Forms.CheckBox
	Public WithEvents chkReusePivotCache As System.Windows.Forms.CheckBox
	Public WithEvents chkSum As System.Windows.Forms.CheckBox
	Public WithEvents chkSubtotals As System.Windows.Forms.CheckBox
	Public WithEvents chkTotalRows As System.Windows.Forms.CheckBox
	Public WithEvents chkTotalCols As System.Windows.Forms.CheckBox
	Public WithEvents chkNoGridlines As System.Windows.Forms.CheckBox
	Public WithEvents cmdResetDef As System.Windows.Forms.Button
    Public cdlgColorColor As System.Windows.Forms.ColorDialog
    Public WithEvents _chkBold_2 As System.Windows.Forms.CheckBox
    Public WithEvents _chkBold_1 As System.Windows.Forms.CheckBox
    Public WithEvents _chkBold_0 As System.Windows.Forms.CheckBox
    Public WithEvents chkHeading As System.Windows.Forms.CheckBox
    Public WithEvents txtHEading As System.Windows.Forms.TextBox
    Public WithEvents chkFreeze As System.Windows.Forms.CheckBox
    Public WithEvents chkZoom As System.Windows.Forms.CheckBox
    Public WithEvents _picRowColor_2 As System.Windows.Forms.PictureBox
    Public WithEvents _picRowColor_1 As System.Windows.Forms.PictureBox
    Public WithEvents _picRowColor_0 As System.Windows.Forms.PictureBox
    Public WithEvents _lblRowColor_2 As System.Windows.Forms.Label
    Public WithEvents _lblRowColor_1 As System.Windows.Forms.Label
    Public WithEvents _lblRowColor_0 As System.Windows.Forms.Label
    Public WithEvents fraFormat As System.Windows.Forms.GroupBox
    Public WithEvents _lstPivots_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lstPivots_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lstPivots_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstPivots As System.Windows.Forms.ListView
    Public WithEvents fraPivots As System.Windows.Forms.GroupBox
    Public WithEvents chkNewSheet As System.Windows.Forms.CheckBox
    Public WithEvents cboSourceSheet As System.Windows.Forms.ComboBox
    Public WithEvents lstColSource As System.Windows.Forms.ListBox
    Public WithEvents _cmdMoveCol_0 As System.Windows.Forms.Button
    Public WithEvents _cmdRemoveCol_0 As System.Windows.Forms.Button
    Public WithEvents _lstColTarget_0 As System.Windows.Forms.ListBox
    Public WithEvents cboRange As System.Windows.Forms.ComboBox
    Public WithEvents _lstColTarget_1 As System.Windows.Forms.ListBox
    Public WithEvents _cmdMoveCol_1 As System.Windows.Forms.Button
    Public WithEvents _lstColTarget_2 As System.Windows.Forms.ListBox
    Public WithEvents _cmdMoveCol_2 As System.Windows.Forms.Button
    Public WithEvents txtPivotTarget As System.Windows.Forms.TextBox
    Public WithEvents _cmdRemoveCol_1 As System.Windows.Forms.Button
    Public WithEvents _cmdRemoveCol_2 As System.Windows.Forms.Button
    Public WithEvents txtPivotName As System.Windows.Forms.TextBox
    Public WithEvents _cmdRemoveCol_3 As System.Windows.Forms.Button
    Public WithEvents _cmdMoveCol_3 As System.Windows.Forms.Button
    Public WithEvents _lstColTarget_3 As System.Windows.Forms.ListBox
    Public WithEvents lblRange As System.Windows.Forms.Label
    Public WithEvents lblSrcRange As System.Windows.Forms.Label
    Public WithEvents lblSouce As System.Windows.Forms.Label
    Public WithEvents _lblRowField_0 As System.Windows.Forms.Label
    Public WithEvents _lblRowField_1 As System.Windows.Forms.Label
    Public WithEvents _lblRowField_2 As System.Windows.Forms.Label
    Public WithEvents lblTarget As System.Windows.Forms.Label
    Public WithEvents lblPivotName As System.Windows.Forms.Label
    Public WithEvents _lblRowField_3 As System.Windows.Forms.Label
    Public WithEvents fraOptions As System.Windows.Forms.GroupBox
    Public WithEvents cmdQuickLayout As System.Windows.Forms.Button
    Public WithEvents _picLogo_0 As System.Windows.Forms.PictureBox
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents chkBold As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
    Public WithEvents cmdMoveCol As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents cmdRemoveCol As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents lblRowColor As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblRowField As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lstColTarget As Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray
    Public WithEvents picLogo As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents picRowColor As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuickPivot))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraFormat = New System.Windows.Forms.GroupBox
        Me.txtHEading = New System.Windows.Forms.TextBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.chkAutoSort = New System.Windows.Forms.CheckBox
        Me.chkHideBlanks = New System.Windows.Forms.CheckBox
        Me.txtZoom = New System.Windows.Forms.TextBox
        Me.txtNumberFormat = New System.Windows.Forms.TextBox
        Me.chkApplyNumberFormat = New System.Windows.Forms.CheckBox
        Me.chkReusePivotCache = New System.Windows.Forms.CheckBox
        Me.chkSum = New System.Windows.Forms.CheckBox
        Me.chkSubtotals = New System.Windows.Forms.CheckBox
        Me.chkTotalRows = New System.Windows.Forms.CheckBox
        Me.chkTotalCols = New System.Windows.Forms.CheckBox
        Me.chkNoGridlines = New System.Windows.Forms.CheckBox
        Me.cmdResetDef = New System.Windows.Forms.Button
        Me._chkBold_2 = New System.Windows.Forms.CheckBox
        Me._chkBold_1 = New System.Windows.Forms.CheckBox
        Me._chkBold_0 = New System.Windows.Forms.CheckBox
        Me.chkFreeze = New System.Windows.Forms.CheckBox
        Me.chkZoom = New System.Windows.Forms.CheckBox
        Me._picRowColor_2 = New System.Windows.Forms.PictureBox
        Me._picRowColor_1 = New System.Windows.Forms.PictureBox
        Me._picRowColor_0 = New System.Windows.Forms.PictureBox
        Me._lblRowColor_2 = New System.Windows.Forms.Label
        Me._lblRowColor_1 = New System.Windows.Forms.Label
        Me._lblRowColor_0 = New System.Windows.Forms.Label
        Me.chkHeading = New System.Windows.Forms.CheckBox
        Me.cdlgColorColor = New System.Windows.Forms.ColorDialog
        Me.fraPivots = New System.Windows.Forms.GroupBox
        Me.lstPivots = New System.Windows.Forms.ListView
        Me._lstPivots_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me._lstPivots_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
        Me._lstPivots_ColumnHeader_3 = New System.Windows.Forms.ColumnHeader
        Me.fraOptions = New System.Windows.Forms.GroupBox
        Me.chkNewSheet = New System.Windows.Forms.CheckBox
        Me.cboSourceSheet = New System.Windows.Forms.ComboBox
        Me.lstColSource = New System.Windows.Forms.ListBox
        Me._cmdMoveCol_0 = New System.Windows.Forms.Button
        Me._cmdRemoveCol_0 = New System.Windows.Forms.Button
        Me._lstColTarget_0 = New System.Windows.Forms.ListBox
        Me.cboRange = New System.Windows.Forms.ComboBox
        Me._lstColTarget_1 = New System.Windows.Forms.ListBox
        Me._cmdMoveCol_1 = New System.Windows.Forms.Button
        Me._lstColTarget_2 = New System.Windows.Forms.ListBox
        Me._cmdMoveCol_2 = New System.Windows.Forms.Button
        Me.txtPivotTarget = New System.Windows.Forms.TextBox
        Me._cmdRemoveCol_1 = New System.Windows.Forms.Button
        Me._cmdRemoveCol_2 = New System.Windows.Forms.Button
        Me.txtPivotName = New System.Windows.Forms.TextBox
        Me._cmdRemoveCol_3 = New System.Windows.Forms.Button
        Me._cmdMoveCol_3 = New System.Windows.Forms.Button
        Me._lstColTarget_3 = New System.Windows.Forms.ListBox
        Me.lblRange = New System.Windows.Forms.Label
        Me.lblSrcRange = New System.Windows.Forms.Label
        Me.lblSouce = New System.Windows.Forms.Label
        Me._lblRowField_0 = New System.Windows.Forms.Label
        Me._lblRowField_1 = New System.Windows.Forms.Label
        Me._lblRowField_2 = New System.Windows.Forms.Label
        Me.lblTarget = New System.Windows.Forms.Label
        Me.lblPivotName = New System.Windows.Forms.Label
        Me._lblRowField_3 = New System.Windows.Forms.Label
        Me.cmdQuickLayout = New System.Windows.Forms.Button
        Me._picLogo_0 = New System.Windows.Forms.PictureBox
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.chkBold = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.cmdMoveCol = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdRemoveCol = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.lblRowColor = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblRowField = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lstColTarget = New Microsoft.VisualBasic.Compatibility.VB6.ListBoxArray(Me.components)
        Me.picLogo = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.picRowColor = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.tcQuickPivot = New System.Windows.Forms.TabControl
        Me.tpOptions = New System.Windows.Forms.TabPage
        Me.tpFormat = New System.Windows.Forms.TabPage
        Me.fraFormat.SuspendLayout()
        CType(Me._picRowColor_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picRowColor_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._picRowColor_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraPivots.SuspendLayout()
        Me.fraOptions.SuspendLayout()
        CType(Me._picLogo_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkBold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdMoveCol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdRemoveCol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblRowColor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblRowField, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstColTarget, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRowColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcQuickPivot.SuspendLayout()
        Me.tpOptions.SuspendLayout()
        Me.tpFormat.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraFormat
        '
        Me.fraFormat.BackColor = System.Drawing.Color.Transparent
        Me.fraFormat.Controls.Add(Me.txtHEading)
        Me.fraFormat.Controls.Add(Me.cmdSave)
        Me.fraFormat.Controls.Add(Me.chkAutoSort)
        Me.fraFormat.Controls.Add(Me.chkHideBlanks)
        Me.fraFormat.Controls.Add(Me.txtZoom)
        Me.fraFormat.Controls.Add(Me.txtNumberFormat)
        Me.fraFormat.Controls.Add(Me.chkApplyNumberFormat)
        Me.fraFormat.Controls.Add(Me.chkReusePivotCache)
        Me.fraFormat.Controls.Add(Me.chkSum)
        Me.fraFormat.Controls.Add(Me.chkSubtotals)
        Me.fraFormat.Controls.Add(Me.chkTotalRows)
        Me.fraFormat.Controls.Add(Me.chkTotalCols)
        Me.fraFormat.Controls.Add(Me.chkNoGridlines)
        Me.fraFormat.Controls.Add(Me.cmdResetDef)
        Me.fraFormat.Controls.Add(Me._chkBold_2)
        Me.fraFormat.Controls.Add(Me._chkBold_1)
        Me.fraFormat.Controls.Add(Me._chkBold_0)
        Me.fraFormat.Controls.Add(Me.chkFreeze)
        Me.fraFormat.Controls.Add(Me.chkZoom)
        Me.fraFormat.Controls.Add(Me._picRowColor_2)
        Me.fraFormat.Controls.Add(Me._picRowColor_1)
        Me.fraFormat.Controls.Add(Me._picRowColor_0)
        Me.fraFormat.Controls.Add(Me._lblRowColor_2)
        Me.fraFormat.Controls.Add(Me._lblRowColor_1)
        Me.fraFormat.Controls.Add(Me._lblRowColor_0)
        Me.fraFormat.Controls.Add(Me.chkHeading)
        Me.fraFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraFormat.Location = New System.Drawing.Point(3, 3)
        Me.fraFormat.Name = "fraFormat"
        Me.fraFormat.Padding = New System.Windows.Forms.Padding(0)
        Me.fraFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraFormat.Size = New System.Drawing.Size(425, 430)
        Me.fraFormat.TabIndex = 28
        Me.fraFormat.TabStop = False
        '
        'txtHEading
        '
        Me.txtHEading.AcceptsReturn = True
        Me.txtHEading.BackColor = System.Drawing.SystemColors.Window
        Me.txtHEading.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHEading.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHEading.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHEading.Location = New System.Drawing.Point(120, 391)
        Me.txtHEading.MaxLength = 0
        Me.txtHEading.Name = "txtHEading"
        Me.txtHEading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHEading.Size = New System.Drawing.Size(172, 20)
        Me.txtHEading.TabIndex = 38
        Me.txtHEading.Visible = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(303, 386)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(108, 30)
        Me.cmdSave.TabIndex = 47
        Me.cmdSave.Text = "Save Settings"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'chkAutoSort
        '
        Me.chkAutoSort.BackColor = System.Drawing.Color.Transparent
        Me.chkAutoSort.Checked = True
        Me.chkAutoSort.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoSort.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoSort.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoSort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoSort.Location = New System.Drawing.Point(16, 327)
        Me.chkAutoSort.Name = "chkAutoSort"
        Me.chkAutoSort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutoSort.Size = New System.Drawing.Size(313, 18)
        Me.chkAutoSort.TabIndex = 60
        Me.chkAutoSort.Text = "Auto Sort Fields"
        Me.chkAutoSort.UseVisualStyleBackColor = False
        '
        'chkHideBlanks
        '
        Me.chkHideBlanks.BackColor = System.Drawing.Color.Transparent
        Me.chkHideBlanks.Checked = True
        Me.chkHideBlanks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHideBlanks.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHideBlanks.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHideBlanks.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHideBlanks.Location = New System.Drawing.Point(16, 227)
        Me.chkHideBlanks.Name = "chkHideBlanks"
        Me.chkHideBlanks.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHideBlanks.Size = New System.Drawing.Size(297, 18)
        Me.chkHideBlanks.TabIndex = 59
        Me.chkHideBlanks.Text = "Hide Blanks"
        Me.chkHideBlanks.UseVisualStyleBackColor = False
        '
        'txtZoom
        '
        Me.txtZoom.AcceptsReturn = True
        Me.txtZoom.BackColor = System.Drawing.SystemColors.Window
        Me.txtZoom.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtZoom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtZoom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtZoom.Location = New System.Drawing.Point(263, 174)
        Me.txtZoom.MaxLength = 0
        Me.txtZoom.Name = "txtZoom"
        Me.txtZoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtZoom.Size = New System.Drawing.Size(65, 20)
        Me.txtZoom.TabIndex = 35
        Me.txtZoom.Text = "75"
        '
        'txtNumberFormat
        '
        Me.txtNumberFormat.AcceptsReturn = True
        Me.txtNumberFormat.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumberFormat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNumberFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumberFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNumberFormat.Location = New System.Drawing.Point(263, 200)
        Me.txtNumberFormat.MaxLength = 0
        Me.txtNumberFormat.Name = "txtNumberFormat"
        Me.txtNumberFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNumberFormat.Size = New System.Drawing.Size(65, 20)
        Me.txtNumberFormat.TabIndex = 56
        '
        'chkApplyNumberFormat
        '
        Me.chkApplyNumberFormat.BackColor = System.Drawing.Color.Transparent
        Me.chkApplyNumberFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkApplyNumberFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkApplyNumberFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkApplyNumberFormat.Location = New System.Drawing.Point(16, 202)
        Me.chkApplyNumberFormat.Name = "chkApplyNumberFormat"
        Me.chkApplyNumberFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkApplyNumberFormat.Size = New System.Drawing.Size(201, 18)
        Me.chkApplyNumberFormat.TabIndex = 55
        Me.chkApplyNumberFormat.Text = "Apply Number Format:"
        Me.chkApplyNumberFormat.UseVisualStyleBackColor = False
        '
        'chkReusePivotCache
        '
        Me.chkReusePivotCache.BackColor = System.Drawing.Color.Transparent
        Me.chkReusePivotCache.Checked = True
        Me.chkReusePivotCache.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReusePivotCache.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkReusePivotCache.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReusePivotCache.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkReusePivotCache.Location = New System.Drawing.Point(16, 352)
        Me.chkReusePivotCache.Name = "chkReusePivotCache"
        Me.chkReusePivotCache.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkReusePivotCache.Size = New System.Drawing.Size(313, 18)
        Me.chkReusePivotCache.TabIndex = 54
        Me.chkReusePivotCache.Text = "Reuse Pivot Caches"
        Me.chkReusePivotCache.UseVisualStyleBackColor = False
        '
        'chkSum
        '
        Me.chkSum.BackColor = System.Drawing.Color.Transparent
        Me.chkSum.Checked = True
        Me.chkSum.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSum.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSum.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSum.Location = New System.Drawing.Point(16, 104)
        Me.chkSum.Name = "chkSum"
        Me.chkSum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSum.Size = New System.Drawing.Size(241, 18)
        Me.chkSum.TabIndex = 53
        Me.chkSum.Text = "Sum by Default"
        Me.chkSum.UseVisualStyleBackColor = False
        '
        'chkSubtotals
        '
        Me.chkSubtotals.BackColor = System.Drawing.Color.Transparent
        Me.chkSubtotals.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSubtotals.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSubtotals.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSubtotals.Location = New System.Drawing.Point(16, 302)
        Me.chkSubtotals.Name = "chkSubtotals"
        Me.chkSubtotals.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSubtotals.Size = New System.Drawing.Size(305, 18)
        Me.chkSubtotals.TabIndex = 52
        Me.chkSubtotals.Text = "Sub Total Row Fields"
        Me.chkSubtotals.UseVisualStyleBackColor = False
        '
        'chkTotalRows
        '
        Me.chkTotalRows.BackColor = System.Drawing.Color.Transparent
        Me.chkTotalRows.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTotalRows.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTotalRows.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTotalRows.Location = New System.Drawing.Point(16, 277)
        Me.chkTotalRows.Name = "chkTotalRows"
        Me.chkTotalRows.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTotalRows.Size = New System.Drawing.Size(313, 18)
        Me.chkTotalRows.TabIndex = 51
        Me.chkTotalRows.Text = "Grand Total Rows"
        Me.chkTotalRows.UseVisualStyleBackColor = False
        '
        'chkTotalCols
        '
        Me.chkTotalCols.BackColor = System.Drawing.Color.Transparent
        Me.chkTotalCols.Checked = True
        Me.chkTotalCols.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTotalCols.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTotalCols.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTotalCols.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTotalCols.Location = New System.Drawing.Point(16, 252)
        Me.chkTotalCols.Name = "chkTotalCols"
        Me.chkTotalCols.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTotalCols.Size = New System.Drawing.Size(305, 18)
        Me.chkTotalCols.TabIndex = 50
        Me.chkTotalCols.Text = "Grand Total Columns"
        Me.chkTotalCols.UseVisualStyleBackColor = False
        '
        'chkNoGridlines
        '
        Me.chkNoGridlines.BackColor = System.Drawing.Color.Transparent
        Me.chkNoGridlines.Checked = True
        Me.chkNoGridlines.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNoGridlines.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkNoGridlines.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoGridlines.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNoGridlines.Location = New System.Drawing.Point(16, 128)
        Me.chkNoGridlines.Name = "chkNoGridlines"
        Me.chkNoGridlines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkNoGridlines.Size = New System.Drawing.Size(241, 18)
        Me.chkNoGridlines.TabIndex = 45
        Me.chkNoGridlines.Text = "No Gridlines on Sheet"
        Me.chkNoGridlines.UseVisualStyleBackColor = False
        '
        'cmdResetDef
        '
        Me.cmdResetDef.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResetDef.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResetDef.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResetDef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResetDef.Location = New System.Drawing.Point(264, 96)
        Me.cmdResetDef.Name = "cmdResetDef"
        Me.cmdResetDef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResetDef.Size = New System.Drawing.Size(57, 23)
        Me.cmdResetDef.TabIndex = 44
        Me.cmdResetDef.Text = "Defaults"
        Me.cmdResetDef.UseVisualStyleBackColor = False
        '
        '_chkBold_2
        '
        Me._chkBold_2.BackColor = System.Drawing.Color.Transparent
        Me._chkBold_2.Checked = True
        Me._chkBold_2.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkBold_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBold_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkBold_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBold.SetIndex(Me._chkBold_2, CType(2, Short))
        Me._chkBold_2.Location = New System.Drawing.Point(264, 72)
        Me._chkBold_2.Name = "_chkBold_2"
        Me._chkBold_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBold_2.Size = New System.Drawing.Size(49, 18)
        Me._chkBold_2.TabIndex = 42
        Me._chkBold_2.Text = "Bold"
        Me._chkBold_2.UseVisualStyleBackColor = False
        '
        '_chkBold_1
        '
        Me._chkBold_1.BackColor = System.Drawing.Color.Transparent
        Me._chkBold_1.Checked = True
        Me._chkBold_1.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkBold_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBold_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkBold_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBold.SetIndex(Me._chkBold_1, CType(1, Short))
        Me._chkBold_1.Location = New System.Drawing.Point(264, 48)
        Me._chkBold_1.Name = "_chkBold_1"
        Me._chkBold_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBold_1.Size = New System.Drawing.Size(49, 18)
        Me._chkBold_1.TabIndex = 41
        Me._chkBold_1.Text = "Bold"
        Me._chkBold_1.UseVisualStyleBackColor = False
        '
        '_chkBold_0
        '
        Me._chkBold_0.BackColor = System.Drawing.Color.Transparent
        Me._chkBold_0.Checked = True
        Me._chkBold_0.CheckState = System.Windows.Forms.CheckState.Checked
        Me._chkBold_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkBold_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._chkBold_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBold.SetIndex(Me._chkBold_0, CType(0, Short))
        Me._chkBold_0.Location = New System.Drawing.Point(264, 24)
        Me._chkBold_0.Name = "_chkBold_0"
        Me._chkBold_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkBold_0.Size = New System.Drawing.Size(49, 18)
        Me._chkBold_0.TabIndex = 40
        Me._chkBold_0.Text = "Bold"
        Me._chkBold_0.UseVisualStyleBackColor = False
        '
        'chkFreeze
        '
        Me.chkFreeze.BackColor = System.Drawing.Color.Transparent
        Me.chkFreeze.Checked = True
        Me.chkFreeze.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFreeze.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFreeze.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFreeze.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFreeze.Location = New System.Drawing.Point(16, 153)
        Me.chkFreeze.Name = "chkFreeze"
        Me.chkFreeze.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFreeze.Size = New System.Drawing.Size(241, 18)
        Me.chkFreeze.TabIndex = 37
        Me.chkFreeze.Text = "Freeze Window Pane for Data"
        Me.chkFreeze.UseVisualStyleBackColor = False
        '
        'chkZoom
        '
        Me.chkZoom.BackColor = System.Drawing.Color.Transparent
        Me.chkZoom.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkZoom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkZoom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkZoom.Location = New System.Drawing.Point(16, 178)
        Me.chkZoom.Name = "chkZoom"
        Me.chkZoom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkZoom.Size = New System.Drawing.Size(209, 18)
        Me.chkZoom.TabIndex = 36
        Me.chkZoom.Text = "Zoom Sheet To %:"
        Me.chkZoom.UseVisualStyleBackColor = False
        '
        '_picRowColor_2
        '
        Me._picRowColor_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me._picRowColor_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._picRowColor_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._picRowColor_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picRowColor_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picRowColor.SetIndex(Me._picRowColor_2, CType(2, Short))
        Me._picRowColor_2.Location = New System.Drawing.Point(16, 72)
        Me._picRowColor_2.Name = "_picRowColor_2"
        Me._picRowColor_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picRowColor_2.Size = New System.Drawing.Size(17, 17)
        Me._picRowColor_2.TabIndex = 33
        Me._picRowColor_2.TabStop = False
        '
        '_picRowColor_1
        '
        Me._picRowColor_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer))
        Me._picRowColor_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._picRowColor_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._picRowColor_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picRowColor_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picRowColor.SetIndex(Me._picRowColor_1, CType(1, Short))
        Me._picRowColor_1.Location = New System.Drawing.Point(16, 48)
        Me._picRowColor_1.Name = "_picRowColor_1"
        Me._picRowColor_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picRowColor_1.Size = New System.Drawing.Size(17, 17)
        Me._picRowColor_1.TabIndex = 31
        Me._picRowColor_1.TabStop = False
        '
        '_picRowColor_0
        '
        Me._picRowColor_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._picRowColor_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._picRowColor_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picRowColor_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picRowColor_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picRowColor.SetIndex(Me._picRowColor_0, CType(0, Short))
        Me._picRowColor_0.Location = New System.Drawing.Point(16, 24)
        Me._picRowColor_0.Name = "_picRowColor_0"
        Me._picRowColor_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picRowColor_0.Size = New System.Drawing.Size(17, 17)
        Me._picRowColor_0.TabIndex = 29
        Me._picRowColor_0.TabStop = False
        '
        '_lblRowColor_2
        '
        Me._lblRowColor_2.AutoSize = True
        Me._lblRowColor_2.BackColor = System.Drawing.Color.Transparent
        Me._lblRowColor_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRowColor_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblRowColor_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRowColor.SetIndex(Me._lblRowColor_2, CType(2, Short))
        Me._lblRowColor_2.Location = New System.Drawing.Point(40, 73)
        Me._lblRowColor_2.Name = "_lblRowColor_2"
        Me._lblRowColor_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblRowColor_2.Size = New System.Drawing.Size(126, 14)
        Me._lblRowColor_2.TabIndex = 34
        Me._lblRowColor_2.Text = "Page Field Heading Color"
        '
        '_lblRowColor_1
        '
        Me._lblRowColor_1.AutoSize = True
        Me._lblRowColor_1.BackColor = System.Drawing.Color.Transparent
        Me._lblRowColor_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRowColor_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblRowColor_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRowColor.SetIndex(Me._lblRowColor_1, CType(1, Short))
        Me._lblRowColor_1.Location = New System.Drawing.Point(40, 49)
        Me._lblRowColor_1.Name = "_lblRowColor_1"
        Me._lblRowColor_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblRowColor_1.Size = New System.Drawing.Size(137, 14)
        Me._lblRowColor_1.TabIndex = 32
        Me._lblRowColor_1.Text = "Column Field Heading Color"
        '
        '_lblRowColor_0
        '
        Me._lblRowColor_0.AutoSize = True
        Me._lblRowColor_0.BackColor = System.Drawing.Color.Transparent
        Me._lblRowColor_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRowColor_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblRowColor_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRowColor.SetIndex(Me._lblRowColor_0, CType(0, Short))
        Me._lblRowColor_0.Location = New System.Drawing.Point(40, 25)
        Me._lblRowColor_0.Name = "_lblRowColor_0"
        Me._lblRowColor_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblRowColor_0.Size = New System.Drawing.Size(125, 14)
        Me._lblRowColor_0.TabIndex = 30
        Me._lblRowColor_0.Text = "Row Field Heading Color"
        '
        'chkHeading
        '
        Me.chkHeading.BackColor = System.Drawing.Color.Transparent
        Me.chkHeading.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHeading.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHeading.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHeading.Location = New System.Drawing.Point(16, 392)
        Me.chkHeading.Name = "chkHeading"
        Me.chkHeading.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHeading.Size = New System.Drawing.Size(305, 18)
        Me.chkHeading.TabIndex = 39
        Me.chkHeading.Text = "Report Heading:"
        Me.chkHeading.UseVisualStyleBackColor = False
        Me.chkHeading.Visible = False
        '
        'fraPivots
        '
        Me.fraPivots.BackColor = System.Drawing.SystemColors.Control
        Me.fraPivots.Controls.Add(Me.lstPivots)
        Me.fraPivots.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraPivots.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraPivots.Location = New System.Drawing.Point(3, 3)
        Me.fraPivots.Name = "fraPivots"
        Me.fraPivots.Padding = New System.Windows.Forms.Padding(0)
        Me.fraPivots.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraPivots.Size = New System.Drawing.Size(409, 409)
        Me.fraPivots.TabIndex = 57
        Me.fraPivots.TabStop = False
        Me.fraPivots.Text = "Pivots"
        '
        'lstPivots
        '
        Me.lstPivots.BackColor = System.Drawing.SystemColors.Window
        Me.lstPivots.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lstPivots_ColumnHeader_1, Me._lstPivots_ColumnHeader_2, Me._lstPivots_ColumnHeader_3})
        Me.lstPivots.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstPivots.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstPivots.HideSelection = False
        Me.lstPivots.Location = New System.Drawing.Point(8, 16)
        Me.lstPivots.Name = "lstPivots"
        Me.lstPivots.Size = New System.Drawing.Size(369, 385)
        Me.lstPivots.TabIndex = 58
        Me.lstPivots.UseCompatibleStateImageBehavior = False
        Me.lstPivots.View = System.Windows.Forms.View.Details
        '
        '_lstPivots_ColumnHeader_1
        '
        Me._lstPivots_ColumnHeader_1.Text = "Pivot Table"
        Me._lstPivots_ColumnHeader_1.Width = 170
        '
        '_lstPivots_ColumnHeader_2
        '
        Me._lstPivots_ColumnHeader_2.Text = "Worksheet"
        Me._lstPivots_ColumnHeader_2.Width = 170
        '
        '_lstPivots_ColumnHeader_3
        '
        Me._lstPivots_ColumnHeader_3.Text = "Workbook"
        Me._lstPivots_ColumnHeader_3.Width = 170
        '
        'fraOptions
        '
        Me.fraOptions.BackColor = System.Drawing.Color.Transparent
        Me.fraOptions.Controls.Add(Me.chkNewSheet)
        Me.fraOptions.Controls.Add(Me.cboSourceSheet)
        Me.fraOptions.Controls.Add(Me.lstColSource)
        Me.fraOptions.Controls.Add(Me._cmdMoveCol_0)
        Me.fraOptions.Controls.Add(Me._cmdRemoveCol_0)
        Me.fraOptions.Controls.Add(Me._lstColTarget_0)
        Me.fraOptions.Controls.Add(Me.cboRange)
        Me.fraOptions.Controls.Add(Me._lstColTarget_1)
        Me.fraOptions.Controls.Add(Me._cmdMoveCol_1)
        Me.fraOptions.Controls.Add(Me._lstColTarget_2)
        Me.fraOptions.Controls.Add(Me._cmdMoveCol_2)
        Me.fraOptions.Controls.Add(Me.txtPivotTarget)
        Me.fraOptions.Controls.Add(Me._cmdRemoveCol_1)
        Me.fraOptions.Controls.Add(Me._cmdRemoveCol_2)
        Me.fraOptions.Controls.Add(Me.txtPivotName)
        Me.fraOptions.Controls.Add(Me._cmdRemoveCol_3)
        Me.fraOptions.Controls.Add(Me._cmdMoveCol_3)
        Me.fraOptions.Controls.Add(Me._lstColTarget_3)
        Me.fraOptions.Controls.Add(Me.lblRange)
        Me.fraOptions.Controls.Add(Me.lblSrcRange)
        Me.fraOptions.Controls.Add(Me.lblSouce)
        Me.fraOptions.Controls.Add(Me._lblRowField_0)
        Me.fraOptions.Controls.Add(Me._lblRowField_1)
        Me.fraOptions.Controls.Add(Me._lblRowField_2)
        Me.fraOptions.Controls.Add(Me.lblTarget)
        Me.fraOptions.Controls.Add(Me.lblPivotName)
        Me.fraOptions.Controls.Add(Me._lblRowField_3)
        Me.fraOptions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOptions.Location = New System.Drawing.Point(3, 3)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Padding = New System.Windows.Forms.Padding(0)
        Me.fraOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOptions.Size = New System.Drawing.Size(425, 430)
        Me.fraOptions.TabIndex = 3
        Me.fraOptions.TabStop = False
        '
        'chkNewSheet
        '
        Me.chkNewSheet.BackColor = System.Drawing.Color.Transparent
        Me.chkNewSheet.Checked = True
        Me.chkNewSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNewSheet.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkNewSheet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNewSheet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNewSheet.Location = New System.Drawing.Point(296, 32)
        Me.chkNewSheet.Name = "chkNewSheet"
        Me.chkNewSheet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkNewSheet.Size = New System.Drawing.Size(114, 18)
        Me.chkNewSheet.TabIndex = 48
        Me.chkNewSheet.Text = "New Sheet"
        Me.chkNewSheet.UseVisualStyleBackColor = False
        '
        'cboSourceSheet
        '
        Me.cboSourceSheet.BackColor = System.Drawing.SystemColors.Window
        Me.cboSourceSheet.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSourceSheet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSourceSheet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSourceSheet.Location = New System.Drawing.Point(8, 32)
        Me.cboSourceSheet.Name = "cboSourceSheet"
        Me.cboSourceSheet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSourceSheet.Size = New System.Drawing.Size(161, 22)
        Me.cboSourceSheet.TabIndex = 20
        Me.cboSourceSheet.Text = "cboSourceSheet"
        '
        'lstColSource
        '
        Me.lstColSource.BackColor = System.Drawing.SystemColors.Window
        Me.lstColSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstColSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstColSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstColSource.ItemHeight = 14
        Me.lstColSource.Location = New System.Drawing.Point(8, 104)
        Me.lstColSource.Name = "lstColSource"
        Me.lstColSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstColSource.Size = New System.Drawing.Size(161, 298)
        Me.lstColSource.TabIndex = 19
        '
        '_cmdMoveCol_0
        '
        Me._cmdMoveCol_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdMoveCol_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdMoveCol_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdMoveCol_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveCol.SetIndex(Me._cmdMoveCol_0, CType(0, Short))
        Me._cmdMoveCol_0.Location = New System.Drawing.Point(176, 112)
        Me._cmdMoveCol_0.Name = "_cmdMoveCol_0"
        Me._cmdMoveCol_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdMoveCol_0.Size = New System.Drawing.Size(33, 23)
        Me._cmdMoveCol_0.TabIndex = 18
        Me._cmdMoveCol_0.Text = ">>"
        Me._cmdMoveCol_0.UseVisualStyleBackColor = False
        '
        '_cmdRemoveCol_0
        '
        Me._cmdRemoveCol_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdRemoveCol_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdRemoveCol_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdRemoveCol_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemoveCol.SetIndex(Me._cmdRemoveCol_0, CType(0, Short))
        Me._cmdRemoveCol_0.Location = New System.Drawing.Point(176, 136)
        Me._cmdRemoveCol_0.Name = "_cmdRemoveCol_0"
        Me._cmdRemoveCol_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdRemoveCol_0.Size = New System.Drawing.Size(33, 23)
        Me._cmdRemoveCol_0.TabIndex = 17
        Me._cmdRemoveCol_0.Text = "<<"
        Me._cmdRemoveCol_0.UseVisualStyleBackColor = False
        '
        '_lstColTarget_0
        '
        Me._lstColTarget_0.BackColor = System.Drawing.SystemColors.Window
        Me._lstColTarget_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstColTarget_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstColTarget_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstColTarget.SetIndex(Me._lstColTarget_0, CType(0, Short))
        Me._lstColTarget_0.ItemHeight = 14
        Me._lstColTarget_0.Location = New System.Drawing.Point(216, 112)
        Me._lstColTarget_0.Name = "_lstColTarget_0"
        Me._lstColTarget_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstColTarget_0.Size = New System.Drawing.Size(201, 46)
        Me._lstColTarget_0.TabIndex = 16
        '
        'cboRange
        '
        Me.cboRange.BackColor = System.Drawing.SystemColors.Window
        Me.cboRange.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboRange.Location = New System.Drawing.Point(8, 72)
        Me.cboRange.Name = "cboRange"
        Me.cboRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboRange.Size = New System.Drawing.Size(161, 22)
        Me.cboRange.TabIndex = 15
        Me.cboRange.Text = "cboRange"
        '
        '_lstColTarget_1
        '
        Me._lstColTarget_1.BackColor = System.Drawing.SystemColors.Window
        Me._lstColTarget_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstColTarget_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstColTarget_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstColTarget.SetIndex(Me._lstColTarget_1, CType(1, Short))
        Me._lstColTarget_1.ItemHeight = 14
        Me._lstColTarget_1.Location = New System.Drawing.Point(216, 192)
        Me._lstColTarget_1.Name = "_lstColTarget_1"
        Me._lstColTarget_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstColTarget_1.Size = New System.Drawing.Size(201, 46)
        Me._lstColTarget_1.TabIndex = 14
        '
        '_cmdMoveCol_1
        '
        Me._cmdMoveCol_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdMoveCol_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdMoveCol_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdMoveCol_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveCol.SetIndex(Me._cmdMoveCol_1, CType(1, Short))
        Me._cmdMoveCol_1.Location = New System.Drawing.Point(176, 192)
        Me._cmdMoveCol_1.Name = "_cmdMoveCol_1"
        Me._cmdMoveCol_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdMoveCol_1.Size = New System.Drawing.Size(33, 23)
        Me._cmdMoveCol_1.TabIndex = 13
        Me._cmdMoveCol_1.Text = ">>"
        Me._cmdMoveCol_1.UseVisualStyleBackColor = False
        '
        '_lstColTarget_2
        '
        Me._lstColTarget_2.BackColor = System.Drawing.SystemColors.Window
        Me._lstColTarget_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstColTarget_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstColTarget_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstColTarget.SetIndex(Me._lstColTarget_2, CType(2, Short))
        Me._lstColTarget_2.ItemHeight = 14
        Me._lstColTarget_2.Location = New System.Drawing.Point(216, 272)
        Me._lstColTarget_2.Name = "_lstColTarget_2"
        Me._lstColTarget_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstColTarget_2.Size = New System.Drawing.Size(201, 46)
        Me._lstColTarget_2.TabIndex = 12
        '
        '_cmdMoveCol_2
        '
        Me._cmdMoveCol_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdMoveCol_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdMoveCol_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdMoveCol_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveCol.SetIndex(Me._cmdMoveCol_2, CType(2, Short))
        Me._cmdMoveCol_2.Location = New System.Drawing.Point(176, 272)
        Me._cmdMoveCol_2.Name = "_cmdMoveCol_2"
        Me._cmdMoveCol_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdMoveCol_2.Size = New System.Drawing.Size(33, 23)
        Me._cmdMoveCol_2.TabIndex = 11
        Me._cmdMoveCol_2.Text = ">>"
        Me._cmdMoveCol_2.UseVisualStyleBackColor = False
        '
        'txtPivotTarget
        '
        Me.txtPivotTarget.AcceptsReturn = True
        Me.txtPivotTarget.BackColor = System.Drawing.SystemColors.Window
        Me.txtPivotTarget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPivotTarget.Enabled = False
        Me.txtPivotTarget.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPivotTarget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPivotTarget.Location = New System.Drawing.Point(216, 32)
        Me.txtPivotTarget.MaxLength = 0
        Me.txtPivotTarget.Name = "txtPivotTarget"
        Me.txtPivotTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPivotTarget.Size = New System.Drawing.Size(73, 20)
        Me.txtPivotTarget.TabIndex = 10
        '
        '_cmdRemoveCol_1
        '
        Me._cmdRemoveCol_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdRemoveCol_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdRemoveCol_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdRemoveCol_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemoveCol.SetIndex(Me._cmdRemoveCol_1, CType(1, Short))
        Me._cmdRemoveCol_1.Location = New System.Drawing.Point(176, 216)
        Me._cmdRemoveCol_1.Name = "_cmdRemoveCol_1"
        Me._cmdRemoveCol_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdRemoveCol_1.Size = New System.Drawing.Size(33, 23)
        Me._cmdRemoveCol_1.TabIndex = 9
        Me._cmdRemoveCol_1.Text = "<<"
        Me._cmdRemoveCol_1.UseVisualStyleBackColor = False
        '
        '_cmdRemoveCol_2
        '
        Me._cmdRemoveCol_2.BackColor = System.Drawing.SystemColors.Control
        Me._cmdRemoveCol_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdRemoveCol_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdRemoveCol_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemoveCol.SetIndex(Me._cmdRemoveCol_2, CType(2, Short))
        Me._cmdRemoveCol_2.Location = New System.Drawing.Point(176, 296)
        Me._cmdRemoveCol_2.Name = "_cmdRemoveCol_2"
        Me._cmdRemoveCol_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdRemoveCol_2.Size = New System.Drawing.Size(33, 23)
        Me._cmdRemoveCol_2.TabIndex = 8
        Me._cmdRemoveCol_2.Text = "<<"
        Me._cmdRemoveCol_2.UseVisualStyleBackColor = False
        '
        'txtPivotName
        '
        Me.txtPivotName.AcceptsReturn = True
        Me.txtPivotName.BackColor = System.Drawing.SystemColors.Window
        Me.txtPivotName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPivotName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPivotName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPivotName.Location = New System.Drawing.Point(216, 72)
        Me.txtPivotName.MaxLength = 0
        Me.txtPivotName.Name = "txtPivotName"
        Me.txtPivotName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPivotName.Size = New System.Drawing.Size(201, 20)
        Me.txtPivotName.TabIndex = 7
        '
        '_cmdRemoveCol_3
        '
        Me._cmdRemoveCol_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdRemoveCol_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdRemoveCol_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdRemoveCol_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemoveCol.SetIndex(Me._cmdRemoveCol_3, CType(3, Short))
        Me._cmdRemoveCol_3.Location = New System.Drawing.Point(176, 376)
        Me._cmdRemoveCol_3.Name = "_cmdRemoveCol_3"
        Me._cmdRemoveCol_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdRemoveCol_3.Size = New System.Drawing.Size(33, 23)
        Me._cmdRemoveCol_3.TabIndex = 6
        Me._cmdRemoveCol_3.Text = "<<"
        Me._cmdRemoveCol_3.UseVisualStyleBackColor = False
        '
        '_cmdMoveCol_3
        '
        Me._cmdMoveCol_3.BackColor = System.Drawing.SystemColors.Control
        Me._cmdMoveCol_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdMoveCol_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cmdMoveCol_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMoveCol.SetIndex(Me._cmdMoveCol_3, CType(3, Short))
        Me._cmdMoveCol_3.Location = New System.Drawing.Point(176, 352)
        Me._cmdMoveCol_3.Name = "_cmdMoveCol_3"
        Me._cmdMoveCol_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdMoveCol_3.Size = New System.Drawing.Size(33, 23)
        Me._cmdMoveCol_3.TabIndex = 5
        Me._cmdMoveCol_3.Text = ">>"
        Me._cmdMoveCol_3.UseVisualStyleBackColor = False
        '
        '_lstColTarget_3
        '
        Me._lstColTarget_3.BackColor = System.Drawing.SystemColors.Window
        Me._lstColTarget_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lstColTarget_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lstColTarget_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstColTarget.SetIndex(Me._lstColTarget_3, CType(3, Short))
        Me._lstColTarget_3.ItemHeight = 14
        Me._lstColTarget_3.Location = New System.Drawing.Point(216, 352)
        Me._lstColTarget_3.Name = "_lstColTarget_3"
        Me._lstColTarget_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lstColTarget_3.Size = New System.Drawing.Size(201, 46)
        Me._lstColTarget_3.TabIndex = 4
        '
        'lblRange
        '
        Me.lblRange.BackColor = System.Drawing.Color.Transparent
        Me.lblRange.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRange.Location = New System.Drawing.Point(8, 56)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRange.Size = New System.Drawing.Size(97, 17)
        Me.lblRange.TabIndex = 49
        Me.lblRange.Text = "Source Data Range:"
        '
        'lblSrcRange
        '
        Me.lblSrcRange.BackColor = System.Drawing.SystemColors.Control
        Me.lblSrcRange.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSrcRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSrcRange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSrcRange.Location = New System.Drawing.Point(16, 72)
        Me.lblSrcRange.Name = "lblSrcRange"
        Me.lblSrcRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSrcRange.Size = New System.Drawing.Size(97, 17)
        Me.lblSrcRange.TabIndex = 43
        Me.lblSrcRange.Text = "Source Range:"
        '
        'lblSouce
        '
        Me.lblSouce.BackColor = System.Drawing.Color.Transparent
        Me.lblSouce.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSouce.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSouce.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSouce.Location = New System.Drawing.Point(8, 16)
        Me.lblSouce.Name = "lblSouce"
        Me.lblSouce.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSouce.Size = New System.Drawing.Size(97, 17)
        Me.lblSouce.TabIndex = 27
        Me.lblSouce.Text = "Source Sheet:"
        '
        '_lblRowField_0
        '
        Me._lblRowField_0.AutoSize = True
        Me._lblRowField_0.BackColor = System.Drawing.Color.Transparent
        Me._lblRowField_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRowField_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblRowField_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRowField.SetIndex(Me._lblRowField_0, CType(0, Short))
        Me._lblRowField_0.Location = New System.Drawing.Point(216, 96)
        Me._lblRowField_0.Name = "_lblRowField_0"
        Me._lblRowField_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblRowField_0.Size = New System.Drawing.Size(61, 14)
        Me._lblRowField_0.TabIndex = 26
        Me._lblRowField_0.Text = "Row Fields"
        '
        '_lblRowField_1
        '
        Me._lblRowField_1.AutoSize = True
        Me._lblRowField_1.BackColor = System.Drawing.Color.Transparent
        Me._lblRowField_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRowField_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblRowField_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRowField.SetIndex(Me._lblRowField_1, CType(1, Short))
        Me._lblRowField_1.Location = New System.Drawing.Point(216, 176)
        Me._lblRowField_1.Name = "_lblRowField_1"
        Me._lblRowField_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblRowField_1.Size = New System.Drawing.Size(73, 14)
        Me._lblRowField_1.TabIndex = 25
        Me._lblRowField_1.Text = "Column Fields"
        '
        '_lblRowField_2
        '
        Me._lblRowField_2.AutoSize = True
        Me._lblRowField_2.BackColor = System.Drawing.Color.Transparent
        Me._lblRowField_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRowField_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblRowField_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRowField.SetIndex(Me._lblRowField_2, CType(2, Short))
        Me._lblRowField_2.Location = New System.Drawing.Point(216, 256)
        Me._lblRowField_2.Name = "_lblRowField_2"
        Me._lblRowField_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblRowField_2.Size = New System.Drawing.Size(62, 14)
        Me._lblRowField_2.TabIndex = 24
        Me._lblRowField_2.Text = "Page Fields"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTarget.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTarget.Location = New System.Drawing.Point(216, 16)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTarget.Size = New System.Drawing.Size(155, 14)
        Me.lblTarget.TabIndex = 23
        Me.lblTarget.Text = "Target Location for Pivot Table:"
        '
        'lblPivotName
        '
        Me.lblPivotName.AutoSize = True
        Me.lblPivotName.BackColor = System.Drawing.Color.Transparent
        Me.lblPivotName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPivotName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPivotName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPivotName.Location = New System.Drawing.Point(216, 56)
        Me.lblPivotName.Name = "lblPivotName"
        Me.lblPivotName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPivotName.Size = New System.Drawing.Size(91, 14)
        Me.lblPivotName.TabIndex = 22
        Me.lblPivotName.Text = "Pivot Table Name:"
        '
        '_lblRowField_3
        '
        Me._lblRowField_3.AutoSize = True
        Me._lblRowField_3.BackColor = System.Drawing.Color.Transparent
        Me._lblRowField_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRowField_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblRowField_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRowField.SetIndex(Me._lblRowField_3, CType(3, Short))
        Me._lblRowField_3.Location = New System.Drawing.Point(216, 336)
        Me._lblRowField_3.Name = "_lblRowField_3"
        Me._lblRowField_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblRowField_3.Size = New System.Drawing.Size(60, 14)
        Me._lblRowField_3.TabIndex = 21
        Me._lblRowField_3.Text = "Data Fields"
        '
        'cmdQuickLayout
        '
        Me.cmdQuickLayout.BackColor = System.Drawing.SystemColors.Control
        Me.cmdQuickLayout.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdQuickLayout.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdQuickLayout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdQuickLayout.Location = New System.Drawing.Point(168, 488)
        Me.cmdQuickLayout.Name = "cmdQuickLayout"
        Me.cmdQuickLayout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdQuickLayout.Size = New System.Drawing.Size(73, 25)
        Me.cmdQuickLayout.TabIndex = 61
        Me.cmdQuickLayout.Text = "Qik Layout"
        Me.cmdQuickLayout.UseVisualStyleBackColor = False
        Me.cmdQuickLayout.Visible = False
        '
        '_picLogo_0
        '
        Me._picLogo_0.BackColor = System.Drawing.SystemColors.Window
        Me._picLogo_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._picLogo_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._picLogo_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._picLogo_0.Image = CType(resources.GetObject("_picLogo_0.Image"), System.Drawing.Image)
        Me.picLogo.SetIndex(Me._picLogo_0, CType(0, Short))
        Me._picLogo_0.Location = New System.Drawing.Point(16, 464)
        Me._picLogo_0.Name = "_picLogo_0"
        Me._picLogo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._picLogo_0.Size = New System.Drawing.Size(16, 16)
        Me._picLogo_0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me._picLogo_0.TabIndex = 46
        Me._picLogo_0.TabStop = False
        Me._picLogo_0.Visible = False
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(292, 490)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(73, 25)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(372, 490)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'tcQuickPivot
        '
        Me.tcQuickPivot.Controls.Add(Me.tpOptions)
        Me.tcQuickPivot.Controls.Add(Me.tpFormat)
        Me.tcQuickPivot.Location = New System.Drawing.Point(12, 12)
        Me.tcQuickPivot.Name = "tcQuickPivot"
        Me.tcQuickPivot.SelectedIndex = 0
        Me.tcQuickPivot.Size = New System.Drawing.Size(439, 462)
        Me.tcQuickPivot.TabIndex = 62
        '
        'tpOptions
        '
        Me.tpOptions.Controls.Add(Me.fraOptions)
        Me.tpOptions.Controls.Add(Me.fraPivots)
        Me.tpOptions.Location = New System.Drawing.Point(4, 23)
        Me.tpOptions.Name = "tpOptions"
        Me.tpOptions.Padding = New System.Windows.Forms.Padding(3)
        Me.tpOptions.Size = New System.Drawing.Size(431, 435)
        Me.tpOptions.TabIndex = 0
        Me.tpOptions.Text = "Options"
        Me.tpOptions.UseVisualStyleBackColor = True
        '
        'tpFormat
        '
        Me.tpFormat.Controls.Add(Me.fraFormat)
        Me.tpFormat.Location = New System.Drawing.Point(4, 23)
        Me.tpFormat.Name = "tpFormat"
        Me.tpFormat.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFormat.Size = New System.Drawing.Size(431, 435)
        Me.tpFormat.TabIndex = 1
        Me.tpFormat.Text = "Format"
        Me.tpFormat.UseVisualStyleBackColor = True
        '
        'frmQuickPivot
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(463, 532)
        Me.Controls.Add(Me.tcQuickPivot)
        Me.Controls.Add(Me.cmdQuickLayout)
        Me.Controls.Add(Me._picLogo_0)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmQuickPivot"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Quick Pivot Wizard"
        Me.fraFormat.ResumeLayout(False)
        Me.fraFormat.PerformLayout()
        CType(Me._picRowColor_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picRowColor_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._picRowColor_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraPivots.ResumeLayout(False)
        Me.fraOptions.ResumeLayout(False)
        Me.fraOptions.PerformLayout()
        CType(Me._picLogo_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkBold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdMoveCol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdRemoveCol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblRowColor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblRowField, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstColTarget, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRowColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcQuickPivot.ResumeLayout(False)
        Me.tpOptions.ResumeLayout(False)
        Me.tpFormat.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tcQuickPivot As System.Windows.Forms.TabControl
    Friend WithEvents tpOptions As System.Windows.Forms.TabPage
    Friend WithEvents tpFormat As System.Windows.Forms.TabPage
#End Region 
End Class
