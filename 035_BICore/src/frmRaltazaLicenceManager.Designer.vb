<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRaltazaLicenceManager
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
	Public WithEvents mnuFileClose As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuHelpContents As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents txtGENIELic As System.Windows.Forms.TextBox
	Public WithEvents cmdRegister As System.Windows.Forms.Button
	Public WithEvents txtRVWRLics As System.Windows.Forms.TextBox
	Public WithEvents txtRMNGLics As System.Windows.Forms.TextBox
	Public WithEvents txtIsOLAPLicensed As System.Windows.Forms.TextBox
	Public WithEvents txtIsAdminLicensed As System.Windows.Forms.TextBox
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cmdAddLicence As System.Windows.Forms.Button
	Public WithEvents _lvwLicences_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvwLicences_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvwLicences_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
	Public WithEvents lvwLicences As System.Windows.Forms.ListView
	Public WithEvents lblGENIELic As System.Windows.Forms.Label
	Public WithEvents lblLicenceHeader As System.Windows.Forms.Label
	Public WithEvents lblRVWRLics As System.Windows.Forms.Label
	Public WithEvents lblRMNGLics As System.Windows.Forms.Label
	Public WithEvents lblIsOLAPLicensed As System.Windows.Forms.Label
	Public WithEvents lblIsAdminLicensed As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRaltazaLicenceManager))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtGENIELic = New System.Windows.Forms.TextBox()
        Me.cmdRegister = New System.Windows.Forms.Button()
        Me.txtRVWRLics = New System.Windows.Forms.TextBox()
        Me.txtRMNGLics = New System.Windows.Forms.TextBox()
        Me.txtIsOLAPLicensed = New System.Windows.Forms.TextBox()
        Me.txtIsAdminLicensed = New System.Windows.Forms.TextBox()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.cmdAddLicence = New System.Windows.Forms.Button()
        Me.lvwLicences = New System.Windows.Forms.ListView()
        Me._lvwLicences_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvwLicences_ColumnHeader_2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvwLicences_ColumnHeader_3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblGENIELic = New System.Windows.Forms.Label()
        Me.lblLicenceHeader = New System.Windows.Forms.Label()
        Me.lblRVWRLics = New System.Windows.Forms.Label()
        Me.lblRMNGLics = New System.Windows.Forms.Label()
        Me.lblIsOLAPLicensed = New System.Windows.Forms.Label()
        Me.lblIsAdminLicensed = New System.Windows.Forms.Label()
        Me.MainMenu1.SuspendLayout()
        Me.lvwLicences.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = True
        '
        'frmRaltazaLicenceManager
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = " License Manager"
        Me.ClientSize = New System.Drawing.Size(460, 505)
        Me.Location = New System.Drawing.Point(3, 49)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ControlBox = True
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmRaltazaLicenceManager"
        '
        'mnuFile
        '
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "File"
        Me.mnuFile.Checked = False
        Me.mnuFile.Enabled = True
        Me.mnuFile.Visible = True
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.Text = "Close"
        Me.mnuFileClose.Checked = False
        Me.mnuFileClose.Enabled = True
        Me.mnuFileClose.Visible = True
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "Help"
        Me.mnuHelp.Checked = False
        Me.mnuHelp.Enabled = True
        Me.mnuHelp.Visible = True
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.Text = "Contents"
        Me.mnuHelpContents.Checked = False
        Me.mnuHelpContents.Enabled = True
        Me.mnuHelpContents.Visible = True
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Text = "About"
        Me.mnuHelpAbout.Checked = False
        Me.mnuHelpAbout.Enabled = True
        Me.mnuHelpAbout.Visible = True
        '
        'txtGENIELic
        '
        Me.txtGENIELic.AutoSize = False
        Me.txtGENIELic.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtGENIELic.Size = New System.Drawing.Size(51, 21)
        Me.txtGENIELic.Location = New System.Drawing.Point(370, 96)
        Me.txtGENIELic.ReadOnly = True
        Me.txtGENIELic.TabIndex = 14
        Me.txtGENIELic.Visible = False
        Me.txtGENIELic.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGENIELic.AcceptsReturn = True
        Me.txtGENIELic.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtGENIELic.CausesValidation = True
        Me.txtGENIELic.Enabled = True
        Me.txtGENIELic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGENIELic.HideSelection = True
        Me.txtGENIELic.MaxLength = 0
        Me.txtGENIELic.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGENIELic.MultiLine = False
        Me.txtGENIELic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGENIELic.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtGENIELic.TabStop = True
        Me.txtGENIELic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtGENIELic.Name = "txtGENIELic"
        '
        'cmdRegister
        '
        Me.cmdRegister.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdRegister.Text = "Register..."
        Me.cmdRegister.Size = New System.Drawing.Size(89, 27)
        Me.cmdRegister.Location = New System.Drawing.Point(336, 469)
        Me.cmdRegister.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.cmdRegister, "Register licenses")
        Me.cmdRegister.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRegister.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRegister.CausesValidation = True
        Me.cmdRegister.Enabled = True
        Me.cmdRegister.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRegister.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRegister.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRegister.TabStop = True
        Me.cmdRegister.Name = "cmdRegister"
        '
        'txtRVWRLics
        '
        Me.txtRVWRLics.AutoSize = False
        Me.txtRVWRLics.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtRVWRLics.Size = New System.Drawing.Size(51, 21)
        Me.txtRVWRLics.Location = New System.Drawing.Point(370, 69)
        Me.txtRVWRLics.ReadOnly = True
        Me.txtRVWRLics.TabIndex = 10
        Me.txtRVWRLics.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRVWRLics.AcceptsReturn = True
        Me.txtRVWRLics.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtRVWRLics.CausesValidation = True
        Me.txtRVWRLics.Enabled = True
        Me.txtRVWRLics.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRVWRLics.HideSelection = True
        Me.txtRVWRLics.MaxLength = 0
        Me.txtRVWRLics.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRVWRLics.MultiLine = False
        Me.txtRVWRLics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRVWRLics.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtRVWRLics.TabStop = True
        Me.txtRVWRLics.Visible = True
        Me.txtRVWRLics.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtRVWRLics.Name = "txtRVWRLics"
        '
        'txtRMNGLics
        '
        Me.txtRMNGLics.AutoSize = False
        Me.txtRMNGLics.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtRMNGLics.Size = New System.Drawing.Size(51, 21)
        Me.txtRMNGLics.Location = New System.Drawing.Point(168, 69)
        Me.txtRMNGLics.ReadOnly = True
        Me.txtRMNGLics.TabIndex = 9
        Me.txtRMNGLics.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRMNGLics.AcceptsReturn = True
        Me.txtRMNGLics.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtRMNGLics.CausesValidation = True
        Me.txtRMNGLics.Enabled = True
        Me.txtRMNGLics.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRMNGLics.HideSelection = True
        Me.txtRMNGLics.MaxLength = 0
        Me.txtRMNGLics.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRMNGLics.MultiLine = False
        Me.txtRMNGLics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRMNGLics.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtRMNGLics.TabStop = True
        Me.txtRMNGLics.Visible = True
        Me.txtRMNGLics.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtRMNGLics.Name = "txtRMNGLics"
        '
        'txtIsOLAPLicensed
        '
        Me.txtIsOLAPLicensed.AutoSize = False
        Me.txtIsOLAPLicensed.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtIsOLAPLicensed.Size = New System.Drawing.Size(51, 21)
        Me.txtIsOLAPLicensed.Location = New System.Drawing.Point(350, 39)
        Me.txtIsOLAPLicensed.ReadOnly = True
        Me.txtIsOLAPLicensed.TabIndex = 7
        Me.txtIsOLAPLicensed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIsOLAPLicensed.AcceptsReturn = True
        Me.txtIsOLAPLicensed.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtIsOLAPLicensed.CausesValidation = True
        Me.txtIsOLAPLicensed.Enabled = True
        Me.txtIsOLAPLicensed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIsOLAPLicensed.HideSelection = True
        Me.txtIsOLAPLicensed.MaxLength = 0
        Me.txtIsOLAPLicensed.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIsOLAPLicensed.MultiLine = False
        Me.txtIsOLAPLicensed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIsOLAPLicensed.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtIsOLAPLicensed.TabStop = True
        Me.txtIsOLAPLicensed.Visible = True
        Me.txtIsOLAPLicensed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtIsOLAPLicensed.Name = "txtIsOLAPLicensed"
        '
        'txtIsAdminLicensed
        '
        Me.txtIsAdminLicensed.AutoSize = False
        Me.txtIsAdminLicensed.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtIsAdminLicensed.Size = New System.Drawing.Size(51, 21)
        Me.txtIsAdminLicensed.Location = New System.Drawing.Point(168, 39)
        Me.txtIsAdminLicensed.ReadOnly = True
        Me.txtIsAdminLicensed.TabIndex = 5
        Me.txtIsAdminLicensed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIsAdminLicensed.AcceptsReturn = True
        Me.txtIsAdminLicensed.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtIsAdminLicensed.CausesValidation = True
        Me.txtIsAdminLicensed.Enabled = True
        Me.txtIsAdminLicensed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIsAdminLicensed.HideSelection = True
        Me.txtIsAdminLicensed.MaxLength = 0
        Me.txtIsAdminLicensed.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIsAdminLicensed.MultiLine = False
        Me.txtIsAdminLicensed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIsAdminLicensed.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtIsAdminLicensed.TabStop = True
        Me.txtIsAdminLicensed.Visible = True
        Me.txtIsAdminLicensed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtIsAdminLicensed.Name = "txtIsAdminLicensed"
        '
        'cmdDelete
        '
        Me.cmdDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdDelete.Text = "Delete"
        Me.cmdDelete.Size = New System.Drawing.Size(65, 27)
        Me.cmdDelete.Location = New System.Drawing.Point(165, 469)
        Me.cmdDelete.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmdDelete, "Delete license")
        Me.cmdDelete.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.CausesValidation = True
        Me.cmdDelete.Enabled = True
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.TabStop = True
        Me.cmdDelete.Name = "cmdDelete"
        '
        'cmdEdit
        '
        Me.cmdEdit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdEdit.Text = "Change"
        Me.cmdEdit.Size = New System.Drawing.Size(65, 27)
        Me.cmdEdit.Location = New System.Drawing.Point(85, 469)
        Me.cmdEdit.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cmdEdit, "Change license")
        Me.cmdEdit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.CausesValidation = True
        Me.cmdEdit.Enabled = True
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.TabStop = True
        Me.cmdEdit.Name = "cmdEdit"
        '
        'cmdAddLicence
        '
        Me.cmdAddLicence.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAddLicence.Text = "Add"
        Me.cmdAddLicence.Size = New System.Drawing.Size(65, 27)
        Me.cmdAddLicence.Location = New System.Drawing.Point(5, 469)
        Me.cmdAddLicence.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cmdAddLicence, "Add license")
        Me.cmdAddLicence.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddLicence.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddLicence.CausesValidation = True
        Me.cmdAddLicence.Enabled = True
        Me.cmdAddLicence.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddLicence.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddLicence.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddLicence.TabStop = True
        Me.cmdAddLicence.Name = "cmdAddLicence"
        '
        'lvwLicences
        '
        Me.lvwLicences.Size = New System.Drawing.Size(426, 341)
        Me.lvwLicences.Location = New System.Drawing.Point(5, 119)
        Me.lvwLicences.TabIndex = 0
        Me.lvwLicences.View = System.Windows.Forms.View.Details
        Me.lvwLicences.LabelEdit = False
        Me.lvwLicences.LabelWrap = True
        Me.lvwLicences.HideSelection = True
        Me.lvwLicences.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvwLicences.BackColor = System.Drawing.SystemColors.Window
        Me.lvwLicences.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwLicences.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lvwLicences.Name = "lvwLicences"
        Me._lvwLicences_ColumnHeader_1.Text = "User"
        Me._lvwLicences_ColumnHeader_1.Width = 150
        Me._lvwLicences_ColumnHeader_2.Text = "License Type"
        Me._lvwLicences_ColumnHeader_2.Width = 110
        Me._lvwLicences_ColumnHeader_3.Text = "Workstation"
        Me._lvwLicences_ColumnHeader_3.Width = 160
        '
        'lblGENIELic
        '
        Me.lblGENIELic.Text = "Genie Licensed"
        Me.lblGENIELic.Size = New System.Drawing.Size(94, 13)
        Me.lblGENIELic.Location = New System.Drawing.Point(224, 101)
        Me.lblGENIELic.TabIndex = 15
        Me.lblGENIELic.Visible = False
        Me.lblGENIELic.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGENIELic.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblGENIELic.BackColor = System.Drawing.SystemColors.Control
        Me.lblGENIELic.Enabled = True
        Me.lblGENIELic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGENIELic.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGENIELic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGENIELic.UseMnemonic = True
        Me.lblGENIELic.AutoSize = True
        Me.lblGENIELic.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblGENIELic.Name = "lblGENIELic"
        '
        'lblLicenceHeader
        '
        Me.lblLicenceHeader.Text = "Assigned Licenses"
        Me.lblLicenceHeader.Size = New System.Drawing.Size(91, 16)
        Me.lblLicenceHeader.Location = New System.Drawing.Point(6, 104)
        Me.lblLicenceHeader.TabIndex = 12
        Me.lblLicenceHeader.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenceHeader.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblLicenceHeader.BackColor = System.Drawing.SystemColors.Control
        Me.lblLicenceHeader.Enabled = True
        Me.lblLicenceHeader.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLicenceHeader.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLicenceHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLicenceHeader.UseMnemonic = True
        Me.lblLicenceHeader.Visible = True
        Me.lblLicenceHeader.AutoSize = False
        Me.lblLicenceHeader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblLicenceHeader.Name = "lblLicenceHeader"
        '
        'lblRVWRLics
        '
        Me.lblRVWRLics.Text = "Report Viewer Licenses"
        Me.lblRVWRLics.Size = New System.Drawing.Size(116, 16)
        Me.lblRVWRLics.Location = New System.Drawing.Point(225, 74)
        Me.lblRVWRLics.TabIndex = 11
        Me.lblRVWRLics.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRVWRLics.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblRVWRLics.BackColor = System.Drawing.SystemColors.Control
        Me.lblRVWRLics.Enabled = True
        Me.lblRVWRLics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRVWRLics.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRVWRLics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRVWRLics.UseMnemonic = True
        Me.lblRVWRLics.Visible = True
        Me.lblRVWRLics.AutoSize = False
        Me.lblRVWRLics.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblRVWRLics.Name = "lblRVWRLics"
        '
        'lblRMNGLics
        '
        Me.lblRMNGLics.Text = "Report Manager Licenses"
        Me.lblRMNGLics.Size = New System.Drawing.Size(122, 13)
        Me.lblRMNGLics.Location = New System.Drawing.Point(5, 74)
        Me.lblRMNGLics.TabIndex = 8
        Me.lblRMNGLics.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRMNGLics.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblRMNGLics.BackColor = System.Drawing.SystemColors.Control
        Me.lblRMNGLics.Enabled = True
        Me.lblRMNGLics.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRMNGLics.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRMNGLics.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRMNGLics.UseMnemonic = True
        Me.lblRMNGLics.Visible = True
        Me.lblRMNGLics.AutoSize = True
        Me.lblRMNGLics.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblRMNGLics.Name = "lblRMNGLics"
        '
        'lblIsOLAPLicensed
        '
        Me.lblIsOLAPLicensed.Text = "Analysis Licensed"
        Me.lblIsOLAPLicensed.Size = New System.Drawing.Size(126, 16)
        Me.lblIsOLAPLicensed.Location = New System.Drawing.Point(225, 44)
        Me.lblIsOLAPLicensed.TabIndex = 6
        Me.lblIsOLAPLicensed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsOLAPLicensed.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblIsOLAPLicensed.BackColor = System.Drawing.SystemColors.Control
        Me.lblIsOLAPLicensed.Enabled = True
        Me.lblIsOLAPLicensed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIsOLAPLicensed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIsOLAPLicensed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIsOLAPLicensed.UseMnemonic = True
        Me.lblIsOLAPLicensed.Visible = True
        Me.lblIsOLAPLicensed.AutoSize = False
        Me.lblIsOLAPLicensed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblIsOLAPLicensed.Name = "lblIsOLAPLicensed"
        '
        'lblIsAdminLicensed
        '
        Me.lblIsAdminLicensed.Text = "Connector Licensed "
        Me.lblIsAdminLicensed.Size = New System.Drawing.Size(98, 13)
        Me.lblIsAdminLicensed.Location = New System.Drawing.Point(5, 44)
        Me.lblIsAdminLicensed.TabIndex = 4
        Me.lblIsAdminLicensed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsAdminLicensed.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblIsAdminLicensed.BackColor = System.Drawing.SystemColors.Control
        Me.lblIsAdminLicensed.Enabled = True
        Me.lblIsAdminLicensed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIsAdminLicensed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIsAdminLicensed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIsAdminLicensed.UseMnemonic = True
        Me.lblIsAdminLicensed.Visible = True
        Me.lblIsAdminLicensed.AutoSize = True
        Me.lblIsAdminLicensed.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblIsAdminLicensed.Name = "lblIsAdminLicensed"
        '
        'frmRaltazaLicenceManager
        '
        Me.Controls.Add(txtGENIELic)
        Me.Controls.Add(cmdRegister)
        Me.Controls.Add(txtRVWRLics)
        Me.Controls.Add(txtRMNGLics)
        Me.Controls.Add(txtIsOLAPLicensed)
        Me.Controls.Add(txtIsAdminLicensed)
        Me.Controls.Add(cmdDelete)
        Me.Controls.Add(cmdEdit)
        Me.Controls.Add(cmdAddLicence)
        Me.Controls.Add(lvwLicences)
        Me.Controls.Add(lblGENIELic)
        Me.Controls.Add(lblLicenceHeader)
        Me.Controls.Add(lblRVWRLics)
        Me.Controls.Add(lblRMNGLics)
        Me.Controls.Add(lblIsOLAPLicensed)
        Me.Controls.Add(lblIsAdminLicensed)
        Me.lvwLicences.Columns.Add(_lvwLicences_ColumnHeader_1)
        Me.lvwLicences.Columns.Add(_lvwLicences_ColumnHeader_2)
        Me.lvwLicences.Columns.Add(_lvwLicences_ColumnHeader_3)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuFile, mnuHelp})
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuFileClose})
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {mnuHelpContents, mnuHelpAbout})
        Me.Controls.Add(MainMenu1)
        Me.MainMenu1.ResumeLayout(False)
        Me.lvwLicences.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
