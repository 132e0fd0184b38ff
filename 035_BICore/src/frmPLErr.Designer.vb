<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmPLErr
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
    Public WithEvents txtNativeError As System.Windows.Forms.TextBox
    Public WithEvents txtSQLState As System.Windows.Forms.TextBox
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents txtHelpTopic As System.Windows.Forms.TextBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents txtSuggestion As System.Windows.Forms.TextBox
    Public WithEvents txtSource As System.Windows.Forms.TextBox
    Public WithEvents txtErrNum As System.Windows.Forms.TextBox
    Public WithEvents txtDesc As System.Windows.Forms.TextBox
    Public WithEvents lblNativeErr As System.Windows.Forms.Label
    Public WithEvents lblSQLState As System.Windows.Forms.Label
    Public WithEvents lblInfoBase As System.Windows.Forms.Label
    Public WithEvents imgInfoBAse As System.Windows.Forms.PictureBox
    Public WithEvents lblHElpTopic As System.Windows.Forms.Label
    Public WithEvents lblSuggestion As System.Windows.Forms.Label
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents lblDesc As System.Windows.Forms.Label
    Public WithEvents lblSource As System.Windows.Forms.Label
    Public WithEvents lblErrNum As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPLErr))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.txtNativeError = New System.Windows.Forms.TextBox
        Me.txtSQLState = New System.Windows.Forms.TextBox
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.txtHelpTopic = New System.Windows.Forms.TextBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtSuggestion = New System.Windows.Forms.TextBox
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.txtErrNum = New System.Windows.Forms.TextBox
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.lblNativeErr = New System.Windows.Forms.Label
        Me.lblSQLState = New System.Windows.Forms.Label
        Me.lblInfoBase = New System.Windows.Forms.Label
        Me.imgInfoBAse = New System.Windows.Forms.PictureBox
        Me.lblHElpTopic = New System.Windows.Forms.Label
        Me.lblSuggestion = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblSource = New System.Windows.Forms.Label
        Me.lblErrNum = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Text = "Report Execution Error"
        Me.ClientSize = New System.Drawing.Size(260, 335)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.ControlBox = False
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmPLErr"
        Me.txtNativeError.AutoSize = False
        Me.txtNativeError.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.txtNativeError.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNativeError.Size = New System.Drawing.Size(89, 19)
        Me.txtNativeError.Location = New System.Drawing.Point(0, 256)
        Me.txtNativeError.ReadOnly = True
        Me.txtNativeError.TabIndex = 15
        Me.txtNativeError.AcceptsReturn = True
        Me.txtNativeError.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtNativeError.CausesValidation = True
        Me.txtNativeError.Enabled = True
        Me.txtNativeError.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNativeError.HideSelection = True
        Me.txtNativeError.MaxLength = 0
        Me.txtNativeError.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNativeError.MultiLine = False
        Me.txtNativeError.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNativeError.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtNativeError.TabStop = True
        Me.txtNativeError.Visible = True
        Me.txtNativeError.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtNativeError.Name = "txtNativeError"
        Me.txtSQLState.AutoSize = False
        Me.txtSQLState.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.txtSQLState.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSQLState.Size = New System.Drawing.Size(161, 19)
        Me.txtSQLState.Location = New System.Drawing.Point(96, 256)
        Me.txtSQLState.ReadOnly = True
        Me.txtSQLState.TabIndex = 14
        Me.txtSQLState.AcceptsReturn = True
        Me.txtSQLState.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSQLState.CausesValidation = True
        Me.txtSQLState.Enabled = True
        Me.txtSQLState.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSQLState.HideSelection = True
        Me.txtSQLState.MaxLength = 0
        Me.txtSQLState.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSQLState.MultiLine = False
        Me.txtSQLState.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSQLState.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSQLState.TabStop = True
        Me.txtSQLState.Visible = True
        Me.txtSQLState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSQLState.Name = "txtSQLState"
        Me.cmdCopy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCopy.Text = "&Copy to Clipboard"
        Me.cmdCopy.Size = New System.Drawing.Size(108, 23)
        Me.cmdCopy.Location = New System.Drawing.Point(40, 304)
        Me.cmdCopy.TabIndex = 13
        Me.cmdCopy.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopy.CausesValidation = True
        Me.cmdCopy.Enabled = True
        Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopy.TabStop = True
        Me.cmdCopy.Name = "cmdCopy"
        Me.txtHelpTopic.AutoSize = False
        Me.txtHelpTopic.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.txtHelpTopic.Size = New System.Drawing.Size(233, 19)
        Me.txtHelpTopic.Location = New System.Drawing.Point(168, 328)
        Me.txtHelpTopic.ReadOnly = True
        Me.txtHelpTopic.TabIndex = 10
        Me.txtHelpTopic.Visible = False
        Me.txtHelpTopic.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHelpTopic.AcceptsReturn = True
        Me.txtHelpTopic.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtHelpTopic.CausesValidation = True
        Me.txtHelpTopic.Enabled = True
        Me.txtHelpTopic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHelpTopic.HideSelection = True
        Me.txtHelpTopic.MaxLength = 0
        Me.txtHelpTopic.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHelpTopic.MultiLine = False
        Me.txtHelpTopic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHelpTopic.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtHelpTopic.TabStop = True
        Me.txtHelpTopic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHelpTopic.Name = "txtHelpTopic"
        Me.cmdHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdHelp.Text = "..."
        Me.cmdHelp.Size = New System.Drawing.Size(28, 19)
        Me.cmdHelp.Location = New System.Drawing.Point(400, 328)
        Me.cmdHelp.TabIndex = 9
        Me.cmdHelp.Visible = False
        Me.cmdHelp.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.CausesValidation = True
        Me.cmdHelp.Enabled = True
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.TabStop = True
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOK.Text = "OK"
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Size = New System.Drawing.Size(52, 23)
        Me.cmdOK.Location = New System.Drawing.Point(200, 304)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Enabled = True
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.TabStop = True
        Me.cmdOK.Name = "cmdOK"
        Me.txtSuggestion.AutoSize = False
        Me.txtSuggestion.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.txtSuggestion.Size = New System.Drawing.Size(257, 57)
        Me.txtSuggestion.Location = New System.Drawing.Point(128, 336)
        Me.txtSuggestion.ReadOnly = True
        Me.txtSuggestion.Multiline = True
        Me.txtSuggestion.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSuggestion.TabIndex = 6
        Me.txtSuggestion.Visible = False
        Me.txtSuggestion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSuggestion.AcceptsReturn = True
        Me.txtSuggestion.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSuggestion.CausesValidation = True
        Me.txtSuggestion.Enabled = True
        Me.txtSuggestion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSuggestion.HideSelection = True
        Me.txtSuggestion.MaxLength = 0
        Me.txtSuggestion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSuggestion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSuggestion.TabStop = True
        Me.txtSuggestion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSuggestion.Name = "txtSuggestion"
        Me.txtSource.AutoSize = False
        Me.txtSource.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.txtSource.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSource.Size = New System.Drawing.Size(161, 19)
        Me.txtSource.Location = New System.Drawing.Point(96, 216)
        Me.txtSource.ReadOnly = True
        Me.txtSource.TabIndex = 3
        Me.txtSource.AcceptsReturn = True
        Me.txtSource.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtSource.CausesValidation = True
        Me.txtSource.Enabled = True
        Me.txtSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSource.HideSelection = True
        Me.txtSource.MaxLength = 0
        Me.txtSource.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSource.MultiLine = False
        Me.txtSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSource.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtSource.TabStop = True
        Me.txtSource.Visible = True
        Me.txtSource.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtSource.Name = "txtSource"
        Me.txtErrNum.AutoSize = False
        Me.txtErrNum.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.txtErrNum.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtErrNum.Size = New System.Drawing.Size(89, 19)
        Me.txtErrNum.Location = New System.Drawing.Point(0, 216)
        Me.txtErrNum.ReadOnly = True
        Me.txtErrNum.TabIndex = 1
        Me.txtErrNum.AcceptsReturn = True
        Me.txtErrNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtErrNum.CausesValidation = True
        Me.txtErrNum.Enabled = True
        Me.txtErrNum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtErrNum.HideSelection = True
        Me.txtErrNum.MaxLength = 0
        Me.txtErrNum.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtErrNum.MultiLine = False
        Me.txtErrNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtErrNum.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtErrNum.TabStop = True
        Me.txtErrNum.Visible = True
        Me.txtErrNum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtErrNum.Name = "txtErrNum"
        Me.txtDesc.AutoSize = False
        Me.txtDesc.BackColor = System.Drawing.Color.FromARGB(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.txtDesc.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDesc.Size = New System.Drawing.Size(257, 177)
        Me.txtDesc.Location = New System.Drawing.Point(0, 16)
        Me.txtDesc.ReadOnly = True
        Me.txtDesc.Multiline = True
        Me.txtDesc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDesc.TabIndex = 0
        Me.txtDesc.AcceptsReturn = True
        Me.txtDesc.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtDesc.CausesValidation = True
        Me.txtDesc.Enabled = True
        Me.txtDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDesc.HideSelection = True
        Me.txtDesc.MaxLength = 0
        Me.txtDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDesc.TabStop = True
        Me.txtDesc.Visible = True
        Me.txtDesc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtDesc.Name = "txtDesc"
        Me.lblNativeErr.Text = "Driver Error"
        Me.lblNativeErr.Size = New System.Drawing.Size(53, 13)
        Me.lblNativeErr.Location = New System.Drawing.Point(0, 240)
        Me.lblNativeErr.TabIndex = 17
        Me.lblNativeErr.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNativeErr.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblNativeErr.BackColor = System.Drawing.SystemColors.Control
        Me.lblNativeErr.Enabled = True
        Me.lblNativeErr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNativeErr.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNativeErr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNativeErr.UseMnemonic = True
        Me.lblNativeErr.Visible = True
        Me.lblNativeErr.AutoSize = True
        Me.lblNativeErr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblNativeErr.Name = "lblNativeErr"
        Me.lblSQLState.Text = "SQL State"
        Me.lblSQLState.Size = New System.Drawing.Size(49, 13)
        Me.lblSQLState.Location = New System.Drawing.Point(96, 240)
        Me.lblSQLState.TabIndex = 16
        Me.lblSQLState.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSQLState.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSQLState.BackColor = System.Drawing.SystemColors.Control
        Me.lblSQLState.Enabled = True
        Me.lblSQLState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSQLState.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSQLState.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSQLState.UseMnemonic = True
        Me.lblSQLState.Visible = True
        Me.lblSQLState.AutoSize = True
        Me.lblSQLState.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSQLState.Name = "lblSQLState"
        Me.lblInfoBase.Text = "Goto Knowledge Base"
        Me.lblInfoBase.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfoBase.ForeColor = System.Drawing.Color.FromARGB(CType(0, Byte), CType(0, Byte), CType(192, Byte))
        Me.lblInfoBase.Size = New System.Drawing.Size(106, 13)
        Me.lblInfoBase.Location = New System.Drawing.Point(6, 280)
        Me.lblInfoBase.Cursor = System.Windows.Forms.Cursors.UpArrow
        Me.lblInfoBase.TabIndex = 12
        Me.lblInfoBase.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblInfoBase.BackColor = System.Drawing.SystemColors.Control
        Me.lblInfoBase.Enabled = True
        Me.lblInfoBase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInfoBase.UseMnemonic = True
        Me.lblInfoBase.Visible = True
        Me.lblInfoBase.AutoSize = True
        Me.lblInfoBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblInfoBase.Name = "lblInfoBase"
        Me.imgInfoBAse.Size = New System.Drawing.Size(16, 16)
        Me.imgInfoBAse.Location = New System.Drawing.Point(8, 280)
        Me.imgInfoBAse.Cursor = System.Windows.Forms.Cursors.UpArrow
        Me.imgInfoBAse.Image = CType(resources.GetObject("imgInfoBAse.Image"), System.Drawing.Image)
        Me.imgInfoBAse.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgInfoBAse.Visible = False
        Me.imgInfoBAse.Enabled = True
        Me.imgInfoBAse.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.imgInfoBAse.Name = "imgInfoBAse"
        Me.lblHElpTopic.Text = "Linked Help Topic"
        Me.lblHElpTopic.Size = New System.Drawing.Size(87, 13)
        Me.lblHElpTopic.Location = New System.Drawing.Point(168, 312)
        Me.lblHElpTopic.TabIndex = 11
        Me.lblHElpTopic.Visible = False
        Me.lblHElpTopic.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHElpTopic.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblHElpTopic.BackColor = System.Drawing.SystemColors.Control
        Me.lblHElpTopic.Enabled = True
        Me.lblHElpTopic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHElpTopic.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHElpTopic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHElpTopic.UseMnemonic = True
        Me.lblHElpTopic.AutoSize = True
        Me.lblHElpTopic.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblHElpTopic.Name = "lblHElpTopic"
        Me.lblSuggestion.Text = "Suggestion"
        Me.lblSuggestion.Size = New System.Drawing.Size(53, 13)
        Me.lblSuggestion.Location = New System.Drawing.Point(136, 320)
        Me.lblSuggestion.TabIndex = 7
        Me.lblSuggestion.Visible = False
        Me.lblSuggestion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSuggestion.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSuggestion.BackColor = System.Drawing.SystemColors.Control
        Me.lblSuggestion.Enabled = True
        Me.lblSuggestion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSuggestion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSuggestion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSuggestion.UseMnemonic = True
        Me.lblSuggestion.AutoSize = True
        Me.lblSuggestion.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSuggestion.Name = "lblSuggestion"
        Me.Image1.Size = New System.Drawing.Size(32, 32)
        Me.Image1.Location = New System.Drawing.Point(2, 299)
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Enabled = True
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.Image1.Visible = True
        Me.Image1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Image1.Name = "Image1"
        Me.lblDesc.Text = "Description"
        Me.lblDesc.Size = New System.Drawing.Size(53, 13)
        Me.lblDesc.Location = New System.Drawing.Point(0, 0)
        Me.lblDesc.TabIndex = 5
        Me.lblDesc.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblDesc.BackColor = System.Drawing.SystemColors.Control
        Me.lblDesc.Enabled = True
        Me.lblDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDesc.UseMnemonic = True
        Me.lblDesc.Visible = True
        Me.lblDesc.AutoSize = True
        Me.lblDesc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblDesc.Name = "lblDesc"
        Me.lblSource.Text = "Source"
        Me.lblSource.Size = New System.Drawing.Size(34, 13)
        Me.lblSource.Location = New System.Drawing.Point(96, 200)
        Me.lblSource.TabIndex = 4
        Me.lblSource.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblSource.BackColor = System.Drawing.SystemColors.Control
        Me.lblSource.Enabled = True
        Me.lblSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSource.UseMnemonic = True
        Me.lblSource.Visible = True
        Me.lblSource.AutoSize = True
        Me.lblSource.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblSource.Name = "lblSource"
        Me.lblErrNum.Text = "Number"
        Me.lblErrNum.Size = New System.Drawing.Size(37, 13)
        Me.lblErrNum.Location = New System.Drawing.Point(0, 200)
        Me.lblErrNum.TabIndex = 2
        Me.lblErrNum.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrNum.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblErrNum.BackColor = System.Drawing.SystemColors.Control
        Me.lblErrNum.Enabled = True
        Me.lblErrNum.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblErrNum.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblErrNum.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblErrNum.UseMnemonic = True
        Me.lblErrNum.Visible = True
        Me.lblErrNum.AutoSize = True
        Me.lblErrNum.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblErrNum.Name = "lblErrNum"
        Me.Controls.Add(txtNativeError)
        Me.Controls.Add(txtSQLState)
        Me.Controls.Add(cmdCopy)
        Me.Controls.Add(txtHelpTopic)
        Me.Controls.Add(cmdHelp)
        Me.Controls.Add(cmdOK)
        Me.Controls.Add(txtSuggestion)
        Me.Controls.Add(txtSource)
        Me.Controls.Add(txtErrNum)
        Me.Controls.Add(txtDesc)
        Me.Controls.Add(lblNativeErr)
        Me.Controls.Add(lblSQLState)
        Me.Controls.Add(lblInfoBase)
        Me.Controls.Add(imgInfoBAse)
        Me.Controls.Add(lblHElpTopic)
        Me.Controls.Add(lblSuggestion)
        Me.Controls.Add(Image1)
        Me.Controls.Add(lblDesc)
        Me.Controls.Add(lblSource)
        Me.Controls.Add(lblErrNum)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
