<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BudgetTools
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.refreshItem = New ButtonItem()
        Me.save = New ButtonItem()
        Me.tblBudgetTools = New System.Windows.Forms.TableLayoutPanel()
        Me.tblBudgetTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'refreshItem
        '
        Me.refreshItem.AutoSize = True
        Me.refreshItem.BackColor = System.Drawing.Color.White
        Me.refreshItem.ButtonEnabled = True
        Me.refreshItem.ButtonText = "{BUDGETING_TOOLS_REFRESH_BUTTON}"
        Me.refreshItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.refreshItem.HeadingText = "{BUDGETING_TOOLS_REFRESH_HEADING}"
        Me.refreshItem.HintText = "{BUDGETING_TOOLS_REFRESH_TEXT}"
        Me.refreshItem.Location = New System.Drawing.Point(0, 83)
        Me.refreshItem.Margin = New System.Windows.Forms.Padding(0)
        Me.refreshItem.Name = "refreshItem"
        Me.refreshItem.Size = New System.Drawing.Size(286, 202)
        Me.refreshItem.TabIndex = 1
        '
        'save
        '
        Me.save.AutoSize = True
        Me.save.BackColor = System.Drawing.Color.White
        Me.save.ButtonEnabled = True
        Me.save.ButtonText = "{BUDGETING_TOOLS_SAVE_BUTTON}"
        Me.save.Dock = System.Windows.Forms.DockStyle.Fill
        Me.save.HeadingText = "{BUDGETING_TOOLS_SAVE_HEADING}"
        Me.save.HintText = "{BUDGETING_TOOLS_SAVE_TEXT}"
        Me.save.Location = New System.Drawing.Point(0, 0)
        Me.save.Margin = New System.Windows.Forms.Padding(0)
        Me.save.Name = "save"
        Me.save.Padding = New System.Windows.Forms.Padding(0, 0, 0, 15)
        Me.save.Size = New System.Drawing.Size(286, 83)
        Me.save.TabIndex = 0
        '
        'tblBudgetTools
        '
        Me.tblBudgetTools.ColumnCount = 1
        Me.tblBudgetTools.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetTools.Controls.Add(Me.save, 0, 0)
        Me.tblBudgetTools.Controls.Add(Me.refreshItem, 0, 1)
        Me.tblBudgetTools.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblBudgetTools.Location = New System.Drawing.Point(0, 0)
        Me.tblBudgetTools.Name = "tblBudgetTools"
        Me.tblBudgetTools.RowCount = 2
        Me.tblBudgetTools.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetTools.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetTools.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tblBudgetTools.Size = New System.Drawing.Size(286, 285)
        Me.tblBudgetTools.TabIndex = 3
        '
        'BudgetTools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tblBudgetTools)
        Me.Name = "BudgetTools"
        Me.Size = New System.Drawing.Size(286, 285)
        Me.tblBudgetTools.ResumeLayout(False)
        Me.tblBudgetTools.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents save As ButtonItem
    Friend WithEvents refreshItem As ButtonItem
    Friend WithEvents tblBudgetTools As System.Windows.Forms.TableLayoutPanel
End Class
