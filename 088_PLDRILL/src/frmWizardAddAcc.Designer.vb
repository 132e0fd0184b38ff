<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWizardAddAcc
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Public WithEvents Picture3 As System.Windows.Forms.PictureBox
	Public WithEvents cboType As System.Windows.Forms.ComboBox
	Public WithEvents cmdSelectAll As System.Windows.Forms.Button
	Public WithEvents cmdClearAll As System.Windows.Forms.Button
	Public WithEvents _txtFilterAcc_0 As System.Windows.Forms.TextBox
	Public WithEvents chkHighlight As System.Windows.Forms.CheckBox
	Public WithEvents lstMissingAccts As System.Windows.Forms.ListView
	Public WithEvents arsInsertRow As IxmerixRangeSelector
	Public WithEvents lblInstruct As System.Windows.Forms.Label
	Public WithEvents lblInsertRow As System.Windows.Forms.Label
	Public WithEvents lblMissingAcc As System.Windows.Forms.Label
	Public WithEvents fraAddAcc As System.Windows.Forms.GroupBox
	Public WithEvents arsRange As IxmerixRangeSelector
	Public WithEvents Picture2 As System.Windows.Forms.PictureBox
	Public WithEvents cboSourceSheet As System.Windows.Forms.ComboBox
	Public WithEvents lblSelectTip As System.Windows.Forms.Label
	Public WithEvents lblStep As System.Windows.Forms.Label
	Public WithEvents lblSelectRange As System.Windows.Forms.Label
	Public WithEvents lblRange As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents fraSelectRange As System.Windows.Forms.GroupBox
	Public WithEvents cmdBack As System.Windows.Forms.Button
	Public WithEvents picQuestion As System.Windows.Forms.PictureBox
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOk As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents txtFilterAcc As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWizardAddAcc))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraAddAcc = New System.Windows.Forms.GroupBox()
        Me.Picture3 = New System.Windows.Forms.PictureBox()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.cmdSelectAll = New System.Windows.Forms.Button()
        Me.cmdClearAll = New System.Windows.Forms.Button()
        Me._txtFilterAcc_0 = New System.Windows.Forms.TextBox()
        Me.chkHighlight = New System.Windows.Forms.CheckBox()
        Me.lstMissingAccts = New System.Windows.Forms.ListView()
        Me.arsInsertRow = New IxmerixRangeSelector()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.lblInsertRow = New System.Windows.Forms.Label()
        Me.lblMissingAcc = New System.Windows.Forms.Label()
        Me.fraSelectRange = New System.Windows.Forms.GroupBox()
        Me.arsRange = New IxmerixRangeSelector()
        Me.Picture2 = New System.Windows.Forms.PictureBox()
        Me.cboSourceSheet = New System.Windows.Forms.ComboBox()
        Me.lblSelectTip = New System.Windows.Forms.Label()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.lblSelectRange = New System.Windows.Forms.Label()
        Me.lblRange = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.picQuestion = New System.Windows.Forms.PictureBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFilterAcc = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.fraAddAcc.SuspendLayout()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSelectRange.SuspendLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picQuestion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFilterAcc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraAddAcc
        '
        Me.fraAddAcc.BackColor = System.Drawing.SystemColors.Control
        Me.fraAddAcc.Controls.Add(Me.Picture3)
        Me.fraAddAcc.Controls.Add(Me.cboType)
        Me.fraAddAcc.Controls.Add(Me.cmdSelectAll)
        Me.fraAddAcc.Controls.Add(Me.cmdClearAll)
        Me.fraAddAcc.Controls.Add(Me._txtFilterAcc_0)
        Me.fraAddAcc.Controls.Add(Me.chkHighlight)
        Me.fraAddAcc.Controls.Add(Me.lstMissingAccts)
        Me.fraAddAcc.Controls.Add(Me.arsInsertRow)
        Me.fraAddAcc.Controls.Add(Me.lblInstruct)
        Me.fraAddAcc.Controls.Add(Me.lblInsertRow)
        Me.fraAddAcc.Controls.Add(Me.lblMissingAcc)
        Me.fraAddAcc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAddAcc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAddAcc.Location = New System.Drawing.Point(6, 315)
        Me.fraAddAcc.Name = "fraAddAcc"
        Me.fraAddAcc.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAddAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAddAcc.Size = New System.Drawing.Size(461, 265)
        Me.fraAddAcc.TabIndex = 11
        Me.fraAddAcc.TabStop = False
        Me.fraAddAcc.Text = "Insert Missing Accounts"
        Me.fraAddAcc.Visible = False
        '
        'Picture3
        '
        Me.Picture3.BackColor = System.Drawing.SystemColors.Control
        Me.Picture3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture3.Image = CType(resources.GetObject("Picture3.Image"), System.Drawing.Image)
        Me.Picture3.Location = New System.Drawing.Point(126, 208)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture3.Size = New System.Drawing.Size(32, 32)
        Me.Picture3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture3.TabIndex = 23
        Me.Picture3.TabStop = False
        '
        'cboType
        '
        Me.cboType.BackColor = System.Drawing.SystemColors.Window
        Me.cboType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboType.Location = New System.Drawing.Point(69, 50)
        Me.cboType.Name = "cboType"
        Me.cboType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboType.Size = New System.Drawing.Size(113, 22)
        Me.cboType.TabIndex = 18
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectAll.Location = New System.Drawing.Point(378, 106)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectAll.Size = New System.Drawing.Size(78, 25)
        Me.cmdSelectAll.TabIndex = 16
        Me.cmdSelectAll.Text = "Select All"
        Me.cmdSelectAll.UseVisualStyleBackColor = False
        '
        'cmdClearAll
        '
        Me.cmdClearAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClearAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearAll.Location = New System.Drawing.Point(378, 136)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClearAll.Size = New System.Drawing.Size(78, 25)
        Me.cmdClearAll.TabIndex = 15
        Me.cmdClearAll.Text = "Clear All"
        Me.cmdClearAll.UseVisualStyleBackColor = False
        '
        '_txtFilterAcc_0
        '
        Me._txtFilterAcc_0.AcceptsReturn = True
        Me._txtFilterAcc_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtFilterAcc_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtFilterAcc_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._txtFilterAcc_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFilterAcc.SetIndex(Me._txtFilterAcc_0, CType(0, Short))
        Me._txtFilterAcc_0.Location = New System.Drawing.Point(9, 51)
        Me._txtFilterAcc_0.MaxLength = 0
        Me._txtFilterAcc_0.Name = "_txtFilterAcc_0"
        Me._txtFilterAcc_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtFilterAcc_0.Size = New System.Drawing.Size(57, 20)
        Me._txtFilterAcc_0.TabIndex = 14
        '
        'chkHighlight
        '
        Me.chkHighlight.BackColor = System.Drawing.SystemColors.Control
        Me.chkHighlight.Checked = True
        Me.chkHighlight.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHighlight.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkHighlight.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHighlight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkHighlight.Location = New System.Drawing.Point(327, 206)
        Me.chkHighlight.Name = "chkHighlight"
        Me.chkHighlight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkHighlight.Size = New System.Drawing.Size(115, 17)
        Me.chkHighlight.TabIndex = 12
        Me.chkHighlight.Text = "Remove Highlight"
        Me.chkHighlight.UseVisualStyleBackColor = False
        Me.chkHighlight.Visible = False
        '
        'lstMissingAccts
        '
        Me.lstMissingAccts.BackColor = System.Drawing.SystemColors.Window
        Me.lstMissingAccts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstMissingAccts.CheckBoxes = True
        Me.lstMissingAccts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstMissingAccts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstMissingAccts.HideSelection = False
        Me.lstMissingAccts.Location = New System.Drawing.Point(8, 72)
        Me.lstMissingAccts.MultiSelect = False
        Me.lstMissingAccts.Name = "lstMissingAccts"
        Me.lstMissingAccts.Size = New System.Drawing.Size(365, 121)
        Me.lstMissingAccts.TabIndex = 13
        Me.lstMissingAccts.UseCompatibleStateImageBehavior = False
        Me.lstMissingAccts.View = System.Windows.Forms.View.Details
        '
        'arsInsertRow
        '
        Me.arsInsertRow.Active = True
        Me.arsInsertRow.BackColor = System.Drawing.Color.White
        Me.arsInsertRow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.arsInsertRow.Location = New System.Drawing.Point(7, 217)
        Me.arsInsertRow.Name = "arsInsertRow"
        Me.arsInsertRow.RangeAddress = Nothing
        Me.arsInsertRow.RangeAddressFriendly = ""
        Me.arsInsertRow.SelectRangeType = CRangeSelector.eRangeSelectType.eBlock
        Me.arsInsertRow.Size = New System.Drawing.Size(111, 20)
        Me.arsInsertRow.TabIndex = 26
        Me.arsInsertRow.TheWorkBook = Nothing
        Me.arsInsertRow.WorkSheetName = Nothing
        '
        'lblInstruct
        '
        Me.lblInstruct.BackColor = System.Drawing.SystemColors.Control
        Me.lblInstruct.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInstruct.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInstruct.Location = New System.Drawing.Point(160, 202)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInstruct.Size = New System.Drawing.Size(149, 46)
        Me.lblInstruct.TabIndex = 24
        Me.lblInstruct.Text = "Place your mouse over the desired [RANGE] in the Excel Sheet and select it"
        '
        'lblInsertRow
        '
        Me.lblInsertRow.BackColor = System.Drawing.SystemColors.Control
        Me.lblInsertRow.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInsertRow.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInsertRow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInsertRow.Location = New System.Drawing.Point(8, 199)
        Me.lblInsertRow.Name = "lblInsertRow"
        Me.lblInsertRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInsertRow.Size = New System.Drawing.Size(121, 17)
        Me.lblInsertRow.TabIndex = 19
        Me.lblInsertRow.Text = "Insert at Row:"
        '
        'lblMissingAcc
        '
        Me.lblMissingAcc.BackColor = System.Drawing.SystemColors.Control
        Me.lblMissingAcc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMissingAcc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMissingAcc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMissingAcc.Location = New System.Drawing.Point(7, 21)
        Me.lblMissingAcc.Name = "lblMissingAcc"
        Me.lblMissingAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMissingAcc.Size = New System.Drawing.Size(450, 27)
        Me.lblMissingAcc.TabIndex = 17
        Me.lblMissingAcc.Text = "Select Account Numbers To Insert In [TARGET]. Formulae will be copied from row [RO" & _
            "W]"
        '
        'fraSelectRange
        '
        Me.fraSelectRange.BackColor = System.Drawing.SystemColors.Control
        Me.fraSelectRange.Controls.Add(Me.arsRange)
        Me.fraSelectRange.Controls.Add(Me.Picture2)
        Me.fraSelectRange.Controls.Add(Me.cboSourceSheet)
        Me.fraSelectRange.Controls.Add(Me.lblSelectTip)
        Me.fraSelectRange.Controls.Add(Me.lblStep)
        Me.fraSelectRange.Controls.Add(Me.lblSelectRange)
        Me.fraSelectRange.Controls.Add(Me.lblRange)
        Me.fraSelectRange.Controls.Add(Me.Label7)
        Me.fraSelectRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSelectRange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSelectRange.Location = New System.Drawing.Point(10, 4)
        Me.fraSelectRange.Name = "fraSelectRange"
        Me.fraSelectRange.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSelectRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSelectRange.Size = New System.Drawing.Size(461, 250)
        Me.fraSelectRange.TabIndex = 6
        Me.fraSelectRange.TabStop = False
        Me.fraSelectRange.Text = "Select Range"
        '
        'arsRange
        '
        Me.arsRange.Active = True
        Me.arsRange.BackColor = System.Drawing.Color.White
        Me.arsRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.arsRange.Location = New System.Drawing.Point(149, 42)
        Me.arsRange.Name = "arsRange"
        Me.arsRange.RangeAddress = Nothing
        Me.arsRange.RangeAddressFriendly = ""
        Me.arsRange.SelectRangeType = CRangeSelector.eRangeSelectType.eBlock
        Me.arsRange.Size = New System.Drawing.Size(111, 20)
        Me.arsRange.TabIndex = 25
        Me.arsRange.TheWorkBook = Nothing
        Me.arsRange.WorkSheetName = Nothing
        '
        'Picture2
        '
        Me.Picture2.BackColor = System.Drawing.SystemColors.Control
        Me.Picture2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture2.Image = CType(resources.GetObject("Picture2.Image"), System.Drawing.Image)
        Me.Picture2.Location = New System.Drawing.Point(267, 33)
        Me.Picture2.Name = "Picture2"
        Me.Picture2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture2.Size = New System.Drawing.Size(32, 32)
        Me.Picture2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Picture2.TabIndex = 21
        Me.Picture2.TabStop = False
        '
        'cboSourceSheet
        '
        Me.cboSourceSheet.BackColor = System.Drawing.SystemColors.Window
        Me.cboSourceSheet.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSourceSheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSourceSheet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSourceSheet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSourceSheet.Location = New System.Drawing.Point(8, 40)
        Me.cboSourceSheet.Name = "cboSourceSheet"
        Me.cboSourceSheet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSourceSheet.Size = New System.Drawing.Size(129, 22)
        Me.cboSourceSheet.TabIndex = 7
        '
        'lblSelectTip
        '
        Me.lblSelectTip.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectTip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelectTip.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectTip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelectTip.Location = New System.Drawing.Point(300, 27)
        Me.lblSelectTip.Name = "lblSelectTip"
        Me.lblSelectTip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelectTip.Size = New System.Drawing.Size(153, 51)
        Me.lblSelectTip.TabIndex = 22
        Me.lblSelectTip.Text = "Place your mouse over the desired [RANGE] in the Excel Sheet and select it"
        '
        'lblStep
        '
        Me.lblStep.BackColor = System.Drawing.SystemColors.Control
        Me.lblStep.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStep.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStep.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblStep.Location = New System.Drawing.Point(7, 70)
        Me.lblStep.Name = "lblStep"
        Me.lblStep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStep.Size = New System.Drawing.Size(350, 22)
        Me.lblStep.TabIndex = 20
        Me.lblStep.Text = "1. Select Source Accounts"
        Me.lblStep.Visible = False
        '
        'lblSelectRange
        '
        Me.lblSelectRange.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectRange.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelectRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectRange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelectRange.Location = New System.Drawing.Point(20, 96)
        Me.lblSelectRange.Name = "lblSelectRange"
        Me.lblSelectRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelectRange.Size = New System.Drawing.Size(394, 139)
        Me.lblSelectRange.TabIndex = 10
        Me.lblSelectRange.Text = "Extra Message Info Here"
        Me.lblSelectRange.Visible = False
        '
        'lblRange
        '
        Me.lblRange.BackColor = System.Drawing.SystemColors.Control
        Me.lblRange.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRange.Location = New System.Drawing.Point(152, 24)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRange.Size = New System.Drawing.Size(121, 17)
        Me.lblRange.TabIndex = 9
        Me.lblRange.Text = "Column:"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(8, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(121, 17)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "WorkSheet:"
        '
        'cmdBack
        '
        Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBack.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdBack.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBack.Location = New System.Drawing.Point(232, 272)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBack.Size = New System.Drawing.Size(75, 25)
        Me.cmdBack.TabIndex = 5
        Me.cmdBack.Text = "&Back"
        Me.cmdBack.UseVisualStyleBackColor = False
        Me.cmdBack.Visible = False
        '
        'picQuestion
        '
        Me.picQuestion.BackColor = System.Drawing.SystemColors.Control
        Me.picQuestion.Cursor = System.Windows.Forms.Cursors.Default
        Me.picQuestion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picQuestion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picQuestion.Image = CType(resources.GetObject("picQuestion.Image"), System.Drawing.Image)
        Me.picQuestion.Location = New System.Drawing.Point(52, 634)
        Me.picQuestion.Name = "picQuestion"
        Me.picQuestion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picQuestion.Size = New System.Drawing.Size(32, 32)
        Me.picQuestion.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picQuestion.TabIndex = 0
        Me.picQuestion.TabStop = False
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(16, 255)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(49, 49)
        Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Picture1.TabIndex = 3
        Me.Picture1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(392, 272)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(312, 272)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(75, 25)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "&Next"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(72, 263)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(159, 37)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Extra Message Info Here"
        Me.Label2.Visible = False
        '
        'frmWizardAddAcc
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdBack
        Me.ClientSize = New System.Drawing.Size(477, 836)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraAddAcc)
        Me.Controls.Add(Me.fraSelectRange)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.picQuestion)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWizardAddAcc"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Wizard"
        Me.fraAddAcc.ResumeLayout(False)
        Me.fraAddAcc.PerformLayout()
        CType(Me.Picture3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSelectRange.ResumeLayout(False)
        Me.fraSelectRange.PerformLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picQuestion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFilterAcc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
