<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BudgetCodesUC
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
        Me.budgetsMenu = New Global.ValmeVex.ExcelFunctions.BudgetCodesMenu()
        Me.BudgetsData = New Global.ValmeVex.ExcelFunctions.BudgetCodeData()
        Me.SuspendLayout()
        '
        'budgetsMenu
        '
        Me.budgetsMenu.BackColor = System.Drawing.Color.White
        Me.budgetsMenu.Location = New System.Drawing.Point(3, 12)
        Me.budgetsMenu.Name = "budgetsMenu"
        Me.budgetsMenu.Size = New System.Drawing.Size(173, 153)
        Me.budgetsMenu.TabIndex = 0
        '
        'BudgetsData
        '
        Me.BudgetsData.BackColor = System.Drawing.Color.White
        Me.BudgetsData.Code = "New Budget Code"
        Me.BudgetsData.Description = "A New Budget Code"
        Me.BudgetsData.Location = New System.Drawing.Point(21, 171)
        Me.BudgetsData.Name = "BudgetsData"
        Me.BudgetsData.Size = New System.Drawing.Size(155, 198)
        Me.BudgetsData.TabIndex = 1
        '
        'BudgetCodesUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.BudgetsData)
        Me.Controls.Add(Me.budgetsMenu)
        Me.Name = "BudgetCodesUC"
        Me.Size = New System.Drawing.Size(228, 435)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents budgetsMenu As BudgetCodesMenu
    Friend WithEvents BudgetsData As BudgetCodeData
End Class
