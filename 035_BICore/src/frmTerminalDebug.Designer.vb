<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmTerminalDebug
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    Public WithEvents _lstVars_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lstVars_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Public WithEvents lstVars As System.Windows.Forms.ListView
    Public WithEvents txtDebug As System.Windows.Forms.RichTextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTerminalDebug))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.lstVars = New System.Windows.Forms.ListView()
        Me._lstVars_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader()
        Me._lstVars_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader()
        Me.txtDebug = New System.Windows.Forms.RichTextBox()
        Me.lstVars.SuspendLayout()
        Me.SuspendLayout()
        ToolTip1.Active = True
        Me.Text = "Script Debugger"
        Me.ClientSize = New System.Drawing.Size(562, 563)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Icon = CType(resources.GetObject("frmTerminalDebug.Icon"), System.Drawing.Icon)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.ControlBox = True
        Me.Enabled = True
        Me.KeyPreview = False
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = True
        Me.HelpButton = False
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Name = "frmTerminalDebug"
        Me.lstVars.Size = New System.Drawing.Size(561, 105)
        Me.lstVars.Location = New System.Drawing.Point(0, 456)
        Me.lstVars.TabIndex = 1
        Me.lstVars.View = System.Windows.Forms.View.Details
        Me.lstVars.LabelWrap = True
        Me.lstVars.HideSelection = True
        Me.lstVars.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstVars.BackColor = System.Drawing.SystemColors.Window
        Me.lstVars.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstVars.LabelEdit = True
        Me.lstVars.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lstVars.Name = "lstVars"
        Me._lstVars_ColumnHeader_1.Text = "Variable"
        Me._lstVars_ColumnHeader_1.Width = 170
        Me._lstVars_ColumnHeader_2.Text = "Value"
        Me._lstVars_ColumnHeader_2.Width = 170
        Me.txtDebug.Size = New System.Drawing.Size(561, 449)
        Me.txtDebug.Location = New System.Drawing.Point(0, 0)
        Me.txtDebug.TabIndex = 0
        Me.txtDebug.Enabled = True
        Me.txtDebug.ReadOnly = True
        Me.txtDebug.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtDebug.Rtf = resources.GetString("txtDebug.TextRTF")
        Me.txtDebug.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDebug.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtDebug.Name = "txtDebug"
        Me.Controls.Add(lstVars)
        Me.Controls.Add(txtDebug)
        Me.lstVars.Columns.Add(_lstVars_ColumnHeader_1)
        Me.lstVars.Columns.Add(_lstVars_ColumnHeader_2)
        Me.lstVars.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
