<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPicker
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Form_Initialize()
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
    Public WithEvents cmdChange As System.Windows.Forms.Button
    Public WithEvents txtLockedInput As System.Windows.Forms.TextBox
    Public WithEvents cmdSelectSysVar As System.Windows.Forms.Button
    Public WithEvents txtHour As System.Windows.Forms.TextBox
    Public WithEvents scrHour As System.Windows.Forms.VScrollBar
    Public WithEvents txtMin As System.Windows.Forms.TextBox
    Public WithEvents scrMin As System.Windows.Forms.VScrollBar
    Public WithEvents txtSec As System.Windows.Forms.TextBox
    Public WithEvents scrSec As System.Windows.Forms.VScrollBar
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblHour As System.Windows.Forms.Label
    Public WithEvents lblMin As System.Windows.Forms.Label
    Public WithEvents lblSec As System.Windows.Forms.Label
    Public WithEvents picTime As System.Windows.Forms.Panel
    Public WithEvents cboMonth As System.Windows.Forms.ComboBox
    Public WithEvents cboYear As System.Windows.Forms.ComboBox
    Public WithEvents _lblDay_0 As System.Windows.Forms.Label
    Public WithEvents _lblDayName_0 As System.Windows.Forms.Label
    Public WithEvents lblSelector As System.Windows.Forms.Label
    Public WithEvents calSelect As System.Windows.Forms.Panel
    Public WithEvents cmdSelect As System.Windows.Forms.Button
    Public WithEvents cboSelect As System.Windows.Forms.ComboBox
    Public WithEvents lvwSelect As System.Windows.Forms.ListView
    Public WithEvents cmdUnselectAll As System.Windows.Forms.Button
    Public WithEvents txtInput As System.Windows.Forms.TextBox
    Public WithEvents lstSelectSingle As System.Windows.Forms.ListBox
    Public WithEvents cmdSelectAll As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents lstSelect As System.Windows.Forms.CheckedListBox
    Public WithEvents lblLongPrompt As System.Windows.Forms.Label
    Public WithEvents lblDay As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblDayName As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.cmdSelectSysVar = New System.Windows.Forms.Button()
        Me.cmdSelect = New System.Windows.Forms.Button()
        Me.txtLockedInput = New System.Windows.Forms.TextBox()
        Me.calSelect = New System.Windows.Forms.Panel()
        Me.picTime = New System.Windows.Forms.Panel()
        Me.txtHour = New System.Windows.Forms.TextBox()
        Me.scrHour = New System.Windows.Forms.VScrollBar()
        Me.txtMin = New System.Windows.Forms.TextBox()
        Me.scrMin = New System.Windows.Forms.VScrollBar()
        Me.txtSec = New System.Windows.Forms.TextBox()
        Me.scrSec = New System.Windows.Forms.VScrollBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblHour = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.lblSec = New System.Windows.Forms.Label()
        Me.cboMonth = New System.Windows.Forms.ComboBox()
        Me.cboYear = New System.Windows.Forms.ComboBox()
        Me._lblDay_0 = New System.Windows.Forms.Label()
        Me._lblDayName_0 = New System.Windows.Forms.Label()
        Me.lblSelector = New System.Windows.Forms.Label()
        Me.cboSelect = New System.Windows.Forms.ComboBox()
        Me.lvwSelect = New System.Windows.Forms.ListView()
        Me.cmdUnselectAll = New System.Windows.Forms.Button()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.lstSelectSingle = New System.Windows.Forms.ListBox()
        Me.cmdSelectAll = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lstSelect = New System.Windows.Forms.CheckedListBox()
        Me.lblLongPrompt = New System.Windows.Forms.Label()
        Me.lblDay = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.lblDayName = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.calSelect.SuspendLayout()
        Me.picTime.SuspendLayout()
        CType(Me.lblDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblDayName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdChange
        '
        Me.cmdChange.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChange.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChange.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChange.Location = New System.Drawing.Point(352, 232)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChange.Size = New System.Drawing.Size(25, 19)
        Me.cmdChange.TabIndex = 30
        Me.cmdChange.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdChange, "Select Path")
        Me.cmdChange.UseVisualStyleBackColor = False
        '
        'cmdSelectSysVar
        '
        Me.cmdSelectSysVar.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectSysVar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectSysVar.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectSysVar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectSysVar.Location = New System.Drawing.Point(616, 384)
        Me.cmdSelectSysVar.Name = "cmdSelectSysVar"
        Me.cmdSelectSysVar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectSysVar.Size = New System.Drawing.Size(25, 19)
        Me.cmdSelectSysVar.TabIndex = 17
        Me.cmdSelectSysVar.Text = "@"
        Me.ToolTip1.SetToolTip(Me.cmdSelectSysVar, "Select System Variable")
        Me.cmdSelectSysVar.UseVisualStyleBackColor = False
        '
        'cmdSelect
        '
        Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelect.Location = New System.Drawing.Point(592, 384)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelect.Size = New System.Drawing.Size(25, 19)
        Me.cmdSelect.TabIndex = 9
        Me.cmdSelect.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdSelect, "Lookup Value")
        Me.cmdSelect.UseVisualStyleBackColor = False
        '
        'txtLockedInput
        '
        Me.txtLockedInput.AcceptsReturn = True
        Me.txtLockedInput.BackColor = System.Drawing.SystemColors.Window
        Me.txtLockedInput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLockedInput.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLockedInput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLockedInput.Location = New System.Drawing.Point(8, 232)
        Me.txtLockedInput.MaxLength = 0
        Me.txtLockedInput.Name = "txtLockedInput"
        Me.txtLockedInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLockedInput.Size = New System.Drawing.Size(345, 20)
        Me.txtLockedInput.TabIndex = 29
        '
        'calSelect
        '
        Me.calSelect.BackColor = System.Drawing.SystemColors.Control
        Me.calSelect.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.calSelect.Controls.Add(Me.picTime)
        Me.calSelect.Controls.Add(Me.cboMonth)
        Me.calSelect.Controls.Add(Me.cboYear)
        Me.calSelect.Controls.Add(Me._lblDay_0)
        Me.calSelect.Controls.Add(Me._lblDayName_0)
        Me.calSelect.Controls.Add(Me.lblSelector)
        Me.calSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.calSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.calSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.calSelect.Location = New System.Drawing.Point(16, 288)
        Me.calSelect.Name = "calSelect"
        Me.calSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.calSelect.Size = New System.Drawing.Size(201, 201)
        Me.calSelect.TabIndex = 10
        Me.calSelect.TabStop = True
        '
        'picTime
        '
        Me.picTime.BackColor = System.Drawing.SystemColors.Control
        Me.picTime.Controls.Add(Me.txtHour)
        Me.picTime.Controls.Add(Me.scrHour)
        Me.picTime.Controls.Add(Me.txtMin)
        Me.picTime.Controls.Add(Me.scrMin)
        Me.picTime.Controls.Add(Me.txtSec)
        Me.picTime.Controls.Add(Me.scrSec)
        Me.picTime.Controls.Add(Me.Label1)
        Me.picTime.Controls.Add(Me.lblHour)
        Me.picTime.Controls.Add(Me.lblMin)
        Me.picTime.Controls.Add(Me.lblSec)
        Me.picTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.picTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picTime.Location = New System.Drawing.Point(8, 152)
        Me.picTime.Name = "picTime"
        Me.picTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picTime.Size = New System.Drawing.Size(169, 41)
        Me.picTime.TabIndex = 18
        Me.picTime.TabStop = True
        Me.picTime.Visible = False
        '
        'txtHour
        '
        Me.txtHour.AcceptsReturn = True
        Me.txtHour.BackColor = System.Drawing.SystemColors.Window
        Me.txtHour.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHour.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHour.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHour.Location = New System.Drawing.Point(0, 16)
        Me.txtHour.MaxLength = 2
        Me.txtHour.Name = "txtHour"
        Me.txtHour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHour.Size = New System.Drawing.Size(25, 20)
        Me.txtHour.TabIndex = 24
        Me.txtHour.Text = "00"
        '
        'scrHour
        '
        Me.scrHour.Cursor = System.Windows.Forms.Cursors.Default
        Me.scrHour.LargeChange = 1
        Me.scrHour.Location = New System.Drawing.Point(32, 0)
        Me.scrHour.Maximum = 24
        Me.scrHour.Name = "scrHour"
        Me.scrHour.Size = New System.Drawing.Size(17, 33)
        Me.scrHour.TabIndex = 23
        Me.scrHour.TabStop = True
        Me.scrHour.Value = 24
        '
        'txtMin
        '
        Me.txtMin.AcceptsReturn = True
        Me.txtMin.BackColor = System.Drawing.SystemColors.Window
        Me.txtMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMin.Location = New System.Drawing.Point(56, 16)
        Me.txtMin.MaxLength = 2
        Me.txtMin.Name = "txtMin"
        Me.txtMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMin.Size = New System.Drawing.Size(25, 20)
        Me.txtMin.TabIndex = 22
        Me.txtMin.Text = "00"
        '
        'scrMin
        '
        Me.scrMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.scrMin.LargeChange = 1
        Me.scrMin.Location = New System.Drawing.Point(88, 0)
        Me.scrMin.Maximum = 60
        Me.scrMin.Name = "scrMin"
        Me.scrMin.Size = New System.Drawing.Size(17, 33)
        Me.scrMin.TabIndex = 21
        Me.scrMin.TabStop = True
        Me.scrMin.Value = 60
        '
        'txtSec
        '
        Me.txtSec.AcceptsReturn = True
        Me.txtSec.BackColor = System.Drawing.SystemColors.Window
        Me.txtSec.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSec.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSec.Location = New System.Drawing.Point(112, 16)
        Me.txtSec.MaxLength = 2
        Me.txtSec.Name = "txtSec"
        Me.txtSec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSec.Size = New System.Drawing.Size(25, 20)
        Me.txtSec.TabIndex = 20
        Me.txtSec.Text = "00"
        '
        'scrSec
        '
        Me.scrSec.Cursor = System.Windows.Forms.Cursors.Default
        Me.scrSec.LargeChange = 1
        Me.scrSec.Location = New System.Drawing.Point(144, 0)
        Me.scrSec.Maximum = 60
        Me.scrSec.Name = "scrSec"
        Me.scrSec.Size = New System.Drawing.Size(17, 33)
        Me.scrSec.TabIndex = 19
        Me.scrSec.TabStop = True
        Me.scrSec.Value = 60
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(224, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(33, 25)
        Me.Label1.TabIndex = 28
        Me.Label1.Visible = False
        '
        'lblHour
        '
        Me.lblHour.AutoSize = True
        Me.lblHour.BackColor = System.Drawing.SystemColors.Control
        Me.lblHour.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHour.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHour.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblHour.Location = New System.Drawing.Point(0, 0)
        Me.lblHour.Name = "lblHour"
        Me.lblHour.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHour.Size = New System.Drawing.Size(30, 14)
        Me.lblHour.TabIndex = 27
        Me.lblHour.Text = "Hour"
        Me.lblHour.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.BackColor = System.Drawing.SystemColors.Control
        Me.lblMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMin.Location = New System.Drawing.Point(59, 0)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMin.Size = New System.Drawing.Size(23, 14)
        Me.lblMin.TabIndex = 26
        Me.lblMin.Text = "Min"
        Me.lblMin.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSec
        '
        Me.lblSec.AutoSize = True
        Me.lblSec.BackColor = System.Drawing.SystemColors.Control
        Me.lblSec.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSec.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblSec.Location = New System.Drawing.Point(114, 0)
        Me.lblSec.Name = "lblSec"
        Me.lblSec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSec.Size = New System.Drawing.Size(26, 14)
        Me.lblSec.TabIndex = 25
        Me.lblSec.Text = "Sec"
        Me.lblSec.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cboMonth
        '
        Me.cboMonth.BackColor = System.Drawing.SystemColors.Window
        Me.cboMonth.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMonth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMonth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMonth.Location = New System.Drawing.Point(80, 0)
        Me.cboMonth.Name = "cboMonth"
        Me.cboMonth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboMonth.Size = New System.Drawing.Size(97, 22)
        Me.cboMonth.TabIndex = 12
        '
        'cboYear
        '
        Me.cboYear.BackColor = System.Drawing.SystemColors.Window
        Me.cboYear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboYear.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboYear.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboYear.Location = New System.Drawing.Point(0, 0)
        Me.cboYear.Name = "cboYear"
        Me.cboYear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboYear.Size = New System.Drawing.Size(81, 22)
        Me.cboYear.TabIndex = 11
        '
        '_lblDay_0
        '
        Me._lblDay_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._lblDay_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDay_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDay_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDay.SetIndex(Me._lblDay_0, CType(0, Short))
        Me._lblDay_0.Location = New System.Drawing.Point(0, 40)
        Me._lblDay_0.Name = "_lblDay_0"
        Me._lblDay_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDay_0.Size = New System.Drawing.Size(25, 17)
        Me._lblDay_0.TabIndex = 15
        Me._lblDay_0.Text = "0"
        Me._lblDay_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._lblDay_0.Visible = False
        '
        '_lblDayName_0
        '
        Me._lblDayName_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblDayName_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDayName_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDayName_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDayName.SetIndex(Me._lblDayName_0, CType(0, Short))
        Me._lblDayName_0.Location = New System.Drawing.Point(0, 24)
        Me._lblDayName_0.Name = "_lblDayName_0"
        Me._lblDayName_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblDayName_0.Size = New System.Drawing.Size(25, 16)
        Me._lblDayName_0.TabIndex = 14
        Me._lblDayName_0.Text = "Mon"
        Me._lblDayName_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me._lblDayName_0.Visible = False
        '
        'lblSelector
        '
        Me.lblSelector.BackColor = System.Drawing.Color.Transparent
        Me.lblSelector.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelector.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelector.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelector.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblSelector.Location = New System.Drawing.Point(224, 16)
        Me.lblSelector.Name = "lblSelector"
        Me.lblSelector.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelector.Size = New System.Drawing.Size(33, 25)
        Me.lblSelector.TabIndex = 13
        Me.lblSelector.Visible = False
        '
        'cboSelect
        '
        Me.cboSelect.BackColor = System.Drawing.SystemColors.Window
        Me.cboSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSelect.Location = New System.Drawing.Point(336, 384)
        Me.cboSelect.Name = "cboSelect"
        Me.cboSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSelect.Size = New System.Drawing.Size(257, 22)
        Me.cboSelect.TabIndex = 8
        '
        'lvwSelect
        '
        Me.lvwSelect.BackColor = System.Drawing.SystemColors.Window
        Me.lvwSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvwSelect.FullRowSelect = True
        Me.lvwSelect.HideSelection = False
        Me.lvwSelect.LabelEdit = True
        Me.lvwSelect.Location = New System.Drawing.Point(392, 184)
        Me.lvwSelect.Name = "lvwSelect"
        Me.lvwSelect.Size = New System.Drawing.Size(273, 137)
        Me.lvwSelect.TabIndex = 7
        Me.lvwSelect.UseCompatibleStateImageBehavior = False
        Me.lvwSelect.View = System.Windows.Forms.View.Details
        '
        'cmdUnselectAll
        '
        Me.cmdUnselectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUnselectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUnselectAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUnselectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUnselectAll.Location = New System.Drawing.Point(160, 160)
        Me.cmdUnselectAll.Name = "cmdUnselectAll"
        Me.cmdUnselectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUnselectAll.Size = New System.Drawing.Size(73, 25)
        Me.cmdUnselectAll.TabIndex = 6
        Me.cmdUnselectAll.Text = "&UnSelect All"
        Me.cmdUnselectAll.UseVisualStyleBackColor = False
        '
        'txtInput
        '
        Me.txtInput.AcceptsReturn = True
        Me.txtInput.BackColor = System.Drawing.SystemColors.Window
        Me.txtInput.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInput.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInput.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInput.Location = New System.Drawing.Point(392, 152)
        Me.txtInput.MaxLength = 0
        Me.txtInput.Name = "txtInput"
        Me.txtInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInput.Size = New System.Drawing.Size(233, 20)
        Me.txtInput.TabIndex = 5
        '
        'lstSelectSingle
        '
        Me.lstSelectSingle.BackColor = System.Drawing.SystemColors.Window
        Me.lstSelectSingle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSelectSingle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSelectSingle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSelectSingle.ItemHeight = 14
        Me.lstSelectSingle.Location = New System.Drawing.Point(392, 0)
        Me.lstSelectSingle.Name = "lstSelectSingle"
        Me.lstSelectSingle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSelectSingle.Size = New System.Drawing.Size(273, 144)
        Me.lstSelectSingle.TabIndex = 4
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectAll.Location = New System.Drawing.Point(80, 160)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectAll.Size = New System.Drawing.Size(73, 25)
        Me.cmdSelectAll.TabIndex = 3
        Me.cmdSelectAll.Text = "&Select All"
        Me.cmdSelectAll.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(240, 160)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(57, 25)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(304, 160)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(57, 25)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'lstSelect
        '
        Me.lstSelect.BackColor = System.Drawing.SystemColors.Window
        Me.lstSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstSelect.Location = New System.Drawing.Point(0, 0)
        Me.lstSelect.Name = "lstSelect"
        Me.lstSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstSelect.Size = New System.Drawing.Size(369, 139)
        Me.lstSelect.TabIndex = 0
        '
        'lblLongPrompt
        '
        Me.lblLongPrompt.BackColor = System.Drawing.SystemColors.Control
        Me.lblLongPrompt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLongPrompt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLongPrompt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLongPrompt.Location = New System.Drawing.Point(16, 496)
        Me.lblLongPrompt.Name = "lblLongPrompt"
        Me.lblLongPrompt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLongPrompt.Size = New System.Drawing.Size(233, 41)
        Me.lblLongPrompt.TabIndex = 16
        Me.lblLongPrompt.Text = "xxx x xxx x x x x xxxxxxxxx x x x xxxxxxxxxxxxxx x x x  X X X X X X X X X X XXXXXX" &
    "XXXX X X XX X X X X XXXXXXXXXXXXX X Xxxxxxxxxxx"
        Me.lblLongPrompt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLongPrompt.Visible = False
        '
        'frmPicker
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(702, 549)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdChange)
        Me.Controls.Add(Me.txtLockedInput)
        Me.Controls.Add(Me.cmdSelectSysVar)
        Me.Controls.Add(Me.calSelect)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.cboSelect)
        Me.Controls.Add(Me.lvwSelect)
        Me.Controls.Add(Me.cmdUnselectAll)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.lstSelectSingle)
        Me.Controls.Add(Me.cmdSelectAll)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lstSelect)
        Me.Controls.Add(Me.lblLongPrompt)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 20)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPicker"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pick Values"
        Me.calSelect.ResumeLayout(False)
        Me.picTime.ResumeLayout(False)
        Me.picTime.PerformLayout()
        CType(Me.lblDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblDayName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
