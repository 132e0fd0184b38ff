<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmReplace
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call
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
	Public WithEvents chkContainer As System.Windows.Forms.CheckBox
	Public WithEvents chkExpressionSource As System.Windows.Forms.CheckBox
	Public WithEvents chLookups As System.Windows.Forms.CheckBox
	Public WithEvents chkNames As System.Windows.Forms.CheckBox
	Public WithEvents fraIncludes As System.Windows.Forms.GroupBox
	Public WithEvents chkDataFields As System.Windows.Forms.CheckBox
	Public WithEvents chkExpressions As System.Windows.Forms.CheckBox
	Public WithEvents chkExcelExpressions As System.Windows.Forms.CheckBox
	Public WithEvents chkPassThroughVars As System.Windows.Forms.CheckBox
	Public WithEvents fraTypes As System.Windows.Forms.GroupBox
	Public WithEvents txtReplaceWith As System.Windows.Forms.TextBox
	Public WithEvents txtFindWhat As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents lblReplaceWith As System.Windows.Forms.Label
	Public WithEvents lblFindWhat As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReplace))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraIncludes = New System.Windows.Forms.GroupBox()
        Me.chkContainer = New System.Windows.Forms.CheckBox()
        Me.chkExpressionSource = New System.Windows.Forms.CheckBox()
        Me.chLookups = New System.Windows.Forms.CheckBox()
        Me.chkNames = New System.Windows.Forms.CheckBox()
        Me.fraTypes = New System.Windows.Forms.GroupBox()
        Me.chkDataFields = New System.Windows.Forms.CheckBox()
        Me.chkExpressions = New System.Windows.Forms.CheckBox()
        Me.chkExcelExpressions = New System.Windows.Forms.CheckBox()
        Me.chkPassThroughVars = New System.Windows.Forms.CheckBox()
        Me.txtReplaceWith = New System.Windows.Forms.TextBox()
        Me.txtFindWhat = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblReplaceWith = New System.Windows.Forms.Label()
        Me.lblFindWhat = New System.Windows.Forms.Label()
        Me.fraIncludes.SuspendLayout()
        Me.fraTypes.SuspendLayout()
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "Replace"
        Me.ClientSize = New System.Drawing.Size(497, 272)
        Me.Location = New System.Drawing.Point(3, 23)
        Me.ControlBox = False
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmReplace"
        Me.fraIncludes.Text = "Include in Replace"
        Me.fraIncludes.Size = New System.Drawing.Size(225, 129)
        Me.fraIncludes.Location = New System.Drawing.Point(256, 88)
        Me.fraIncludes.TabIndex = 9
        Me.fraIncludes.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraIncludes.BackColor = System.Drawing.SystemColors.Control
        Me.fraIncludes.Enabled = True
        Me.fraIncludes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraIncludes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraIncludes.Visible = True
        Me.fraIncludes.Padding = New System.Windows.Forms.Padding(0)
        Me.fraIncludes.Name = "fraIncludes"
        Me.chkContainer.Text = "Container Source"
        Me.chkContainer.Size = New System.Drawing.Size(207, 17)
        Me.chkContainer.Location = New System.Drawing.Point(8, 96)
        Me.chkContainer.TabIndex = 13
        Me.chkContainer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkContainer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkContainer.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkContainer.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkContainer.BackColor = System.Drawing.SystemColors.Control
        Me.chkContainer.CausesValidation = True
        Me.chkContainer.Enabled = True
        Me.chkContainer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkContainer.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkContainer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkContainer.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkContainer.TabStop = True
        Me.chkContainer.Visible = True
        Me.chkContainer.Name = "chkContainer"
        Me.chkExpressionSource.Text = "Expression Sources"
        Me.chkExpressionSource.Size = New System.Drawing.Size(207, 17)
        Me.chkExpressionSource.Location = New System.Drawing.Point(8, 48)
        Me.chkExpressionSource.TabIndex = 11
        Me.chkExpressionSource.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpressionSource.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExpressionSource.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkExpressionSource.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkExpressionSource.BackColor = System.Drawing.SystemColors.Control
        Me.chkExpressionSource.CausesValidation = True
        Me.chkExpressionSource.Enabled = True
        Me.chkExpressionSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExpressionSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExpressionSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkExpressionSource.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkExpressionSource.TabStop = True
        Me.chkExpressionSource.Visible = True
        Me.chkExpressionSource.Name = "chkExpressionSource"
        Me.chLookups.Text = "Expression Lookups"
        Me.chLookups.Size = New System.Drawing.Size(207, 17)
        Me.chLookups.Location = New System.Drawing.Point(8, 72)
        Me.chLookups.TabIndex = 12
        Me.chLookups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chLookups.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chLookups.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chLookups.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chLookups.BackColor = System.Drawing.SystemColors.Control
        Me.chLookups.CausesValidation = True
        Me.chLookups.Enabled = True
        Me.chLookups.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chLookups.Cursor = System.Windows.Forms.Cursors.Default
        Me.chLookups.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chLookups.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chLookups.TabStop = True
        Me.chLookups.Visible = True
        Me.chLookups.Name = "chLookups"
        Me.chkNames.Text = "Expression Names"
        Me.chkNames.Size = New System.Drawing.Size(207, 17)
        Me.chkNames.Location = New System.Drawing.Point(8, 24)
        Me.chkNames.TabIndex = 10
        Me.chkNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNames.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNames.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkNames.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkNames.BackColor = System.Drawing.SystemColors.Control
        Me.chkNames.CausesValidation = True
        Me.chkNames.Enabled = True
        Me.chkNames.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkNames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkNames.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkNames.TabStop = True
        Me.chkNames.Visible = True
        Me.chkNames.Name = "chkNames"
        Me.fraTypes.Text = "Expressions to Effect"
        Me.fraTypes.Size = New System.Drawing.Size(225, 129)
        Me.fraTypes.Location = New System.Drawing.Point(16, 88)
        Me.fraTypes.TabIndex = 4
        Me.fraTypes.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraTypes.BackColor = System.Drawing.SystemColors.Control
        Me.fraTypes.Enabled = True
        Me.fraTypes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTypes.Visible = True
        Me.fraTypes.Padding = New System.Windows.Forms.Padding(0)
        Me.fraTypes.Name = "fraTypes"
        Me.chkDataFields.Text = "Data Field Sources"
        Me.chkDataFields.Size = New System.Drawing.Size(207, 17)
        Me.chkDataFields.Location = New System.Drawing.Point(8, 24)
        Me.chkDataFields.TabIndex = 5
        Me.chkDataFields.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDataFields.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDataFields.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkDataFields.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkDataFields.BackColor = System.Drawing.SystemColors.Control
        Me.chkDataFields.CausesValidation = True
        Me.chkDataFields.Enabled = True
        Me.chkDataFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDataFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDataFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDataFields.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkDataFields.TabStop = True
        Me.chkDataFields.Visible = True
        Me.chkDataFields.Name = "chkDataFields"
        Me.chkExpressions.Text = "Expressions"
        Me.chkExpressions.Size = New System.Drawing.Size(207, 17)
        Me.chkExpressions.Location = New System.Drawing.Point(8, 48)
        Me.chkExpressions.TabIndex = 6
        Me.chkExpressions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpressions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExpressions.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkExpressions.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkExpressions.BackColor = System.Drawing.SystemColors.Control
        Me.chkExpressions.CausesValidation = True
        Me.chkExpressions.Enabled = True
        Me.chkExpressions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExpressions.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExpressions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkExpressions.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkExpressions.TabStop = True
        Me.chkExpressions.Visible = True
        Me.chkExpressions.Name = "chkExpressions"
        Me.chkExcelExpressions.Text = "Excel Formulae"
        Me.chkExcelExpressions.Size = New System.Drawing.Size(207, 17)
        Me.chkExcelExpressions.Location = New System.Drawing.Point(8, 72)
        Me.chkExcelExpressions.TabIndex = 7
        Me.chkExcelExpressions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExcelExpressions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExcelExpressions.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkExcelExpressions.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkExcelExpressions.BackColor = System.Drawing.SystemColors.Control
        Me.chkExcelExpressions.CausesValidation = True
        Me.chkExcelExpressions.Enabled = True
        Me.chkExcelExpressions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkExcelExpressions.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkExcelExpressions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkExcelExpressions.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkExcelExpressions.TabStop = True
        Me.chkExcelExpressions.Visible = True
        Me.chkExcelExpressions.Name = "chkExcelExpressions"
        Me.chkPassThroughVars.Text = "Pass Through Variables"
        Me.chkPassThroughVars.Size = New System.Drawing.Size(207, 13)
        Me.chkPassThroughVars.Location = New System.Drawing.Point(8, 96)
        Me.chkPassThroughVars.TabIndex = 8
        Me.chkPassThroughVars.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPassThroughVars.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPassThroughVars.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.chkPassThroughVars.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.chkPassThroughVars.BackColor = System.Drawing.SystemColors.Control
        Me.chkPassThroughVars.CausesValidation = True
        Me.chkPassThroughVars.Enabled = True
        Me.chkPassThroughVars.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPassThroughVars.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPassThroughVars.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPassThroughVars.Appearance = System.Windows.Forms.Appearance.Normal
        Me.chkPassThroughVars.TabStop = True
        Me.chkPassThroughVars.Visible = True
        Me.chkPassThroughVars.Name = "chkPassThroughVars"
        Me.txtReplaceWith.AutoSize = False
        Me.txtReplaceWith.Size = New System.Drawing.Size(394, 19)
        Me.txtReplaceWith.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtReplaceWith.Location = New System.Drawing.Point(87, 35)
        Me.txtReplaceWith.TabIndex = 3
        Me.txtReplaceWith.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReplaceWith.AcceptsReturn = True
        Me.txtReplaceWith.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtReplaceWith.BackColor = System.Drawing.SystemColors.Window
        Me.txtReplaceWith.CausesValidation = True
        Me.txtReplaceWith.Enabled = True
        Me.txtReplaceWith.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReplaceWith.HideSelection = True
        Me.txtReplaceWith.ReadOnly = False
        Me.txtReplaceWith.MaxLength = 0
        Me.txtReplaceWith.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReplaceWith.Multiline = False
        Me.txtReplaceWith.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReplaceWith.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtReplaceWith.TabStop = True
        Me.txtReplaceWith.Visible = True
        Me.txtReplaceWith.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtReplaceWith.Name = "txtReplaceWith"
        Me.txtFindWhat.AutoSize = False
        Me.txtFindWhat.Size = New System.Drawing.Size(394, 18)
        Me.txtFindWhat.Location = New System.Drawing.Point(87, 8)
        Me.txtFindWhat.TabIndex = 1
        Me.txtFindWhat.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFindWhat.AcceptsReturn = True
        Me.txtFindWhat.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtFindWhat.BackColor = System.Drawing.SystemColors.Window
        Me.txtFindWhat.CausesValidation = True
        Me.txtFindWhat.Enabled = True
        Me.txtFindWhat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFindWhat.HideSelection = True
        Me.txtFindWhat.ReadOnly = False
        Me.txtFindWhat.MaxLength = 0
        Me.txtFindWhat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFindWhat.Multiline = False
        Me.txtFindWhat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFindWhat.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtFindWhat.TabStop = True
        Me.txtFindWhat.Visible = True
        Me.txtFindWhat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtFindWhat.Name = "txtFindWhat"
        Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CancelButton = Me.cmdCancel
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.Size = New System.Drawing.Size(73, 22)
        Me.cmdCancel.Location = New System.Drawing.Point(403, 232)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = True
        Me.cmdCancel.Enabled = True
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.TabStop = True
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOK.Text = "OK"
        Me.AcceptButton = Me.cmdOK
        Me.cmdOK.Size = New System.Drawing.Size(73, 22)
        Me.cmdOK.Location = New System.Drawing.Point(321, 232)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = True
        Me.cmdOK.Enabled = True
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.TabStop = True
        Me.cmdOK.Name = "cmdOK"
        Me.lblReplaceWith.Text = "Replace &With"
        Me.lblReplaceWith.Size = New System.Drawing.Size(72, 18)
        Me.lblReplaceWith.Location = New System.Drawing.Point(8, 36)
        Me.lblReplaceWith.TabIndex = 2
        Me.lblReplaceWith.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplaceWith.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblReplaceWith.BackColor = System.Drawing.SystemColors.Control
        Me.lblReplaceWith.Enabled = True
        Me.lblReplaceWith.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReplaceWith.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblReplaceWith.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblReplaceWith.UseMnemonic = True
        Me.lblReplaceWith.Visible = True
        Me.lblReplaceWith.AutoSize = False
        Me.lblReplaceWith.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblReplaceWith.Name = "lblReplaceWith"
        Me.lblFindWhat.Text = "&Find What:"
        Me.lblFindWhat.Size = New System.Drawing.Size(72, 18)
        Me.lblFindWhat.Location = New System.Drawing.Point(8, 10)
        Me.lblFindWhat.TabIndex = 0
        Me.lblFindWhat.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFindWhat.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblFindWhat.BackColor = System.Drawing.SystemColors.Control
        Me.lblFindWhat.Enabled = True
        Me.lblFindWhat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFindWhat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFindWhat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFindWhat.UseMnemonic = True
        Me.lblFindWhat.Visible = True
        Me.lblFindWhat.AutoSize = False
        Me.lblFindWhat.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblFindWhat.Name = "lblFindWhat"
        Me.Controls.Add(Me.fraIncludes)
        Me.Controls.Add(Me.fraTypes)
        Me.Controls.Add(Me.txtReplaceWith)
        Me.Controls.Add(Me.txtFindWhat)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblReplaceWith)
        Me.Controls.Add(Me.lblFindWhat)
        Me.fraIncludes.Controls.Add(Me.chkContainer)
        Me.fraIncludes.Controls.Add(Me.chkExpressionSource)
        Me.fraIncludes.Controls.Add(Me.chLookups)
        Me.fraIncludes.Controls.Add(Me.chkNames)
        Me.fraTypes.Controls.Add(Me.chkDataFields)
        Me.fraTypes.Controls.Add(Me.chkExpressions)
        Me.fraTypes.Controls.Add(Me.chkExcelExpressions)
        Me.fraTypes.Controls.Add(Me.chkPassThroughVars)
        Me.fraIncludes.ResumeLayout(False)
        Me.fraTypes.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
