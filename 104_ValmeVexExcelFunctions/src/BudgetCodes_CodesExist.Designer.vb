<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BudgetCodes_CodesExist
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
        Me.tblBudgetCodesExist = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCurrentBudget = New System.Windows.Forms.Label()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.DDBudgetCodes = New Global.ValmeVex.ExcelFunctions.DropDownListSelection()
        Me.CodesList = New Global.ValmeVex.ExcelFunctions.MetroStyleList()
        Me.tblBudgetCodesExist.SuspendLayout()
        Me.SuspendLayout()
        '
        'tblBudgetCodesExist
        '
        Me.tblBudgetCodesExist.ColumnCount = 1
        Me.tblBudgetCodesExist.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetCodesExist.Controls.Add(Me.lblCurrentBudget, 0, 0)
        Me.tblBudgetCodesExist.Controls.Add(Me.lblHeading, 0, 2)
        Me.tblBudgetCodesExist.Controls.Add(Me.DDBudgetCodes, 0, 1)
        Me.tblBudgetCodesExist.Controls.Add(Me.CodesList, 0, 3)
        Me.tblBudgetCodesExist.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblBudgetCodesExist.Location = New System.Drawing.Point(0, 0)
        Me.tblBudgetCodesExist.Name = "tblBudgetCodesExist"
        Me.tblBudgetCodesExist.RowCount = 4
        Me.tblBudgetCodesExist.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetCodesExist.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetCodesExist.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblBudgetCodesExist.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblBudgetCodesExist.Size = New System.Drawing.Size(497, 513)
        Me.tblBudgetCodesExist.TabIndex = 40
        '
        'lblCurrentBudget
        '
        Me.lblCurrentBudget.AutoSize = True
        Me.lblCurrentBudget.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCurrentBudget.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblCurrentBudget.Location = New System.Drawing.Point(0, 0)
        Me.lblCurrentBudget.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCurrentBudget.Name = "lblCurrentBudget"
        Me.lblCurrentBudget.Size = New System.Drawing.Size(497, 23)
        Me.lblCurrentBudget.TabIndex = 38
        Me.lblCurrentBudget.Text = "{BUDGETING_SETTINGS_BUDGET_CODES_SELECT_CURRENT}"
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeading.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblHeading.Location = New System.Drawing.Point(0, 49)
        Me.lblHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Padding = New System.Windows.Forms.Padding(0, 20, 0, 0)
        Me.lblHeading.Size = New System.Drawing.Size(497, 43)
        Me.lblHeading.TabIndex = 0
        Me.lblHeading.Text = "{BUDGETING_SETTINGS_BUDGET_CODES_SELECT}"
        '
        'DDBudgetCodes
        '
        Me.DDBudgetCodes.BackColor = System.Drawing.Color.Transparent
        Me.DDBudgetCodes.DataColumn = Nothing
        Me.DDBudgetCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DDBudgetCodes.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DDBudgetCodes.Location = New System.Drawing.Point(4, 23)
        Me.DDBudgetCodes.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.DDBudgetCodes.MaxDropDownHeight = 100
        Me.DDBudgetCodes.MinimumSize = New System.Drawing.Size(0, 26)
        Me.DDBudgetCodes.MultiSelections = False
        Me.DDBudgetCodes.Name = "DDBudgetCodes"
        Me.DDBudgetCodes.Selection = ""
        Me.DDBudgetCodes.Size = New System.Drawing.Size(493, 26)
        Me.DDBudgetCodes.TabIndex = 37
        '
        'CodesList
        '
        Me.CodesList.AutoScroll = True
        Me.CodesList.BackColor = System.Drawing.Color.White
        Me.CodesList.BorderColor = System.Drawing.Color.Empty
        Me.CodesList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CodesList.GridLines = False
        Me.CodesList.Location = New System.Drawing.Point(0, 92)
        Me.CodesList.Margin = New System.Windows.Forms.Padding(0)
        Me.CodesList.Name = "CodesList"
        Me.CodesList.NoBorder = False
        Me.CodesList.RowBackgroundColor = System.Drawing.Color.White
        Me.CodesList.RowBorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CodesList.RowCount = 0
        Me.CodesList.RowCursor = Nothing
        Me.CodesList.RowHeight = 30
        Me.CodesList.RowMouseHoverColor = System.Drawing.Color.White
        Me.CodesList.RowTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CodesList.ScrollBarColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CodesList.Size = New System.Drawing.Size(497, 421)
        Me.CodesList.TabIndex = 39
        Me.CodesList.UseScrollBar = True
        '
        'BudgetCodes_CodesExist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tblBudgetCodesExist)
        Me.Name = "BudgetCodes_CodesExist"
        Me.Size = New System.Drawing.Size(497, 513)
        Me.tblBudgetCodesExist.ResumeLayout(False)
        Me.tblBudgetCodesExist.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DDBudgetCodes As DropDownListSelection
    Friend WithEvents CodesList As MetroStyleList
    Friend WithEvents tblBudgetCodesExist As TableLayoutPanel
    Friend WithEvents lblHeading As Label
    Friend WithEvents lblCurrentBudget As Label
End Class
