<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAboutIntegration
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
	Public WithEvents txtIntegrationDetails As System.Windows.Forms.TextBox
    Public WithEvents tabDetails As Telerik.WinControls.UI.RadPageView
    Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdSysInfo As System.Windows.Forms.Button
	Public WithEvents _Line1_1 As System.Windows.Forms.Label
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents _Line1_0 As Microsoft.VisualBasic.PowerPacks.LineShape
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents lblDisclaimer As System.Windows.Forms.Label
	Public WithEvents Line1 As LineShapeArray
    Public WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAboutIntegration))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me._Line1_0 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.txtIntegrationDetails = New System.Windows.Forms.TextBox()
        Me.tabDetails = New Telerik.WinControls.UI.RadPageView()
        Me.PARTNER = New Telerik.WinControls.UI.RadPageViewPage()
        Me.REPOSITORY = New Telerik.WinControls.UI.RadPageViewPage()
        Me.FEATURES = New Telerik.WinControls.UI.RadPageViewPage()
        Me.LICENSE = New Telerik.WinControls.UI.RadPageViewPage()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdSysInfo = New System.Windows.Forms.Button()
        Me._Line1_1 = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblDisclaimer = New System.Windows.Forms.Label()
        Me.Line1 = New LineShapeArray(Me.components)
        CType(Me.tabDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDetails.SuspendLayout()
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me._Line1_0})
        Me.ShapeContainer1.Size = New System.Drawing.Size(455, 349)
        Me.ShapeContainer1.TabIndex = 7
        Me.ShapeContainer1.TabStop = False
        '
        '_Line1_0
        '
        Me._Line1_0.BorderColor = System.Drawing.Color.White
        Me._Line1_0.BorderWidth = 2
        Me.Line1.SetIndex(Me._Line1_0, CType(0, Short))
        Me._Line1_0.Name = "_Line1_0"
        Me._Line1_0.Visible = False
        Me._Line1_0.X1 = -52
        Me._Line1_0.X2 = 295
        Me._Line1_0.Y1 = 232
        Me._Line1_0.Y2 = 232
        '
        'txtIntegrationDetails
        '
        Me.txtIntegrationDetails.AcceptsReturn = True
        Me.txtIntegrationDetails.BackColor = System.Drawing.Color.White
        Me.txtIntegrationDetails.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIntegrationDetails.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIntegrationDetails.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIntegrationDetails.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIntegrationDetails.Location = New System.Drawing.Point(24, 104)
        Me.txtIntegrationDetails.MaxLength = 0
        Me.txtIntegrationDetails.Multiline = True
        Me.txtIntegrationDetails.Name = "txtIntegrationDetails"
        Me.txtIntegrationDetails.ReadOnly = True
        Me.txtIntegrationDetails.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIntegrationDetails.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtIntegrationDetails.Size = New System.Drawing.Size(337, 169)
        Me.txtIntegrationDetails.TabIndex = 5
        Me.txtIntegrationDetails.WordWrap = False
        '
        'tabDetails
        '
        Me.tabDetails.Controls.Add(Me.PARTNER)
        Me.tabDetails.Controls.Add(Me.REPOSITORY)
        Me.tabDetails.Controls.Add(Me.FEATURES)
        Me.tabDetails.Controls.Add(Me.LICENSE)
        Me.tabDetails.Location = New System.Drawing.Point(19, 77)
        Me.tabDetails.Name = "tabDetails"
        Me.tabDetails.SelectedPage = Me.PARTNER
        Me.tabDetails.Size = New System.Drawing.Size(420, 212)
        Me.tabDetails.TabIndex = 6
        DirectCast(Me.tabDetails.GetChildAt(0), Telerik.WinControls.UI.RadPageViewStripElement).StripButtons = CType(-1, Telerik.WinControls.UI.StripViewButtons)
        '
        'PARTNER
        '
        Me.PARTNER.ItemSize = New System.Drawing.SizeF(144.0!, 24.0!)
        Me.PARTNER.Location = New System.Drawing.Point(10, 33)
        Me.PARTNER.Name = "PARTNER"
        Me.PARTNER.Size = New System.Drawing.Size(399, 168)
        Me.PARTNER.Text = "Integration Partner Details"
        '
        'REPOSITORY
        '
        Me.REPOSITORY.ItemSize = New System.Drawing.SizeF(66.0!, 24.0!)
        Me.REPOSITORY.Location = New System.Drawing.Point(0, 0)
        Me.REPOSITORY.Name = "REPOSITORY"
        Me.REPOSITORY.Size = New System.Drawing.Size(200, 100)
        Me.REPOSITORY.Text = "Repository"
        '
        'FEATURES
        '
        Me.FEATURES.ItemSize = New System.Drawing.SizeF(54.0!, 24.0!)
        Me.FEATURES.Location = New System.Drawing.Point(0, 0)
        Me.FEATURES.Name = "FEATURES"
        Me.FEATURES.Size = New System.Drawing.Size(200, 100)
        Me.FEATURES.Text = "Features"
        '
        'LICENSE
        '
        Me.LICENSE.ItemSize = New System.Drawing.SizeF(58.0!, 24.0!)
        Me.LICENSE.Location = New System.Drawing.Point(0, 0)
        Me.LICENSE.Name = "LICENSE"
        Me.LICENSE.Size = New System.Drawing.Size(200, 100)
        Me.LICENSE.Text = "Licensing"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(355, 306)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(84, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdSysInfo
        '
        Me.cmdSysInfo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSysInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSysInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSysInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSysInfo.Location = New System.Drawing.Point(56, 357)
        Me.cmdSysInfo.Name = "cmdSysInfo"
        Me.cmdSysInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSysInfo.Size = New System.Drawing.Size(83, 23)
        Me.cmdSysInfo.TabIndex = 1
        Me.cmdSysInfo.Text = "&System Info..."
        Me.cmdSysInfo.UseVisualStyleBackColor = False
        Me.cmdSysInfo.Visible = False
        '
        '_Line1_1
        '
        Me._Line1_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._Line1_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me._Line1_1.Location = New System.Drawing.Point(-52, 238)
        Me._Line1_1.Name = "_Line1_1"
        Me._Line1_1.Size = New System.Drawing.Size(348, 1)
        Me._Line1_1.TabIndex = 0
        Me._Line1_1.Visible = False
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Location = New System.Drawing.Point(16, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitle.Size = New System.Drawing.Size(259, 24)
        Me.lblTitle.TabIndex = 3
        Me.lblTitle.Text = "Application Title"
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVersion.Location = New System.Drawing.Point(16, 40)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVersion.Size = New System.Drawing.Size(259, 31)
        Me.lblVersion.TabIndex = 4
        Me.lblVersion.Text = "Version"
        '
        'lblDisclaimer
        '
        Me.lblDisclaimer.BackColor = System.Drawing.SystemColors.Control
        Me.lblDisclaimer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDisclaimer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisclaimer.ForeColor = System.Drawing.Color.Black
        Me.lblDisclaimer.Location = New System.Drawing.Point(-72, 336)
        Me.lblDisclaimer.Name = "lblDisclaimer"
        Me.lblDisclaimer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDisclaimer.Size = New System.Drawing.Size(258, 55)
        Me.lblDisclaimer.TabIndex = 2
        Me.lblDisclaimer.Text = "Warning: ..."
        Me.lblDisclaimer.Visible = False
        '
        'frmAboutIntegration
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(455, 349)
        Me.Controls.Add(Me.txtIntegrationDetails)
        Me.Controls.Add(Me.tabDetails)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdSysInfo)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblDisclaimer)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(156, 129)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAboutIntegration"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "About MyApp"
        CType(Me.tabDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabDetails.ResumeLayout(False)
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PARTNER As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents REPOSITORY As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents FEATURES As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents LICENSE As Telerik.WinControls.UI.RadPageViewPage
#End Region
End Class
