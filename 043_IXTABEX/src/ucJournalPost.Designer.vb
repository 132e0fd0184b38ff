<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucJournalPost
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtDescription = New TextBox
        Me.lblDescription = New Label
        Me.cboAccount = New ComboBox
        Me.lblAccount = New Label
        Me.lblContraAccount = New Label
        Me.cboContraAccount = New ComboBox
        Me.lblDate = New Label
        Me.UcALDate1 = New RALVORIX.ucALDate
        Me.lblDebitAmount = New Label
        Me.txtDebitAmount = New TextBox
        Me.lblCreditAmount = New Label
        Me.txtCreditAmount = New TextBox
        Me.lblCostCode = New Label
        Me.cboCostCode = New ComboBox
        Me.lblReference = New Label
        Me.txtReference = New TextBox
        Me.SuspendLayout()
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(22, 29)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(307, 20)
        Me.txtDescription.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(19, 13)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(60, 13)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Description"
        '
        'cboAccount
        '
        Me.cboAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAccount.FormattingEnabled = True
        Me.cboAccount.Location = New System.Drawing.Point(22, 82)
        Me.cboAccount.Name = "cboAccount"
        Me.cboAccount.Size = New System.Drawing.Size(458, 21)
        Me.cboAccount.TabIndex = 5
        '
        'lblAccount
        '
        Me.lblAccount.AutoSize = True
        Me.lblAccount.Location = New System.Drawing.Point(20, 64)
        Me.lblAccount.Name = "lblAccount"
        Me.lblAccount.Size = New System.Drawing.Size(47, 13)
        Me.lblAccount.TabIndex = 4
        Me.lblAccount.Text = "Account"
        '
        'lblContraAccount
        '
        Me.lblContraAccount.AutoSize = True
        Me.lblContraAccount.Location = New System.Drawing.Point(20, 111)
        Me.lblContraAccount.Name = "lblContraAccount"
        Me.lblContraAccount.Size = New System.Drawing.Size(81, 13)
        Me.lblContraAccount.TabIndex = 6
        Me.lblContraAccount.Text = "Contra Account"
        '
        'cboContraAccount
        '
        Me.cboContraAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContraAccount.FormattingEnabled = True
        Me.cboContraAccount.Location = New System.Drawing.Point(22, 129)
        Me.cboContraAccount.Name = "cboContraAccount"
        Me.cboContraAccount.Size = New System.Drawing.Size(458, 21)
        Me.cboContraAccount.TabIndex = 7
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(334, 13)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(30, 13)
        Me.lblDate.TabIndex = 2
        Me.lblDate.Text = "Date"
        '
        'UcALDate1
        '
        Me.UcALDate1.Location = New System.Drawing.Point(337, 29)
        Me.UcALDate1.MyDataChanged = True
        Me.UcALDate1.MyValue = New Date(2007, 12, 12, 15, 58, 57, 128)
        Me.UcALDate1.Name = "UcALDate1"
        Me.UcALDate1.Size = New System.Drawing.Size(143, 24)
        Me.UcALDate1.TabIndex = 3
        '
        'lblDebitAmount
        '
        Me.lblDebitAmount.AutoSize = True
        Me.lblDebitAmount.Location = New System.Drawing.Point(21, 219)
        Me.lblDebitAmount.Name = "lblDebitAmount"
        Me.lblDebitAmount.Size = New System.Drawing.Size(71, 13)
        Me.lblDebitAmount.TabIndex = 10
        Me.lblDebitAmount.Text = "Debit Amount"
        '
        'txtDebitAmount
        '
        Me.txtDebitAmount.Location = New System.Drawing.Point(24, 235)
        Me.txtDebitAmount.Name = "txtDebitAmount"
        Me.txtDebitAmount.Size = New System.Drawing.Size(107, 20)
        Me.txtDebitAmount.TabIndex = 11
        '
        'lblCreditAmount
        '
        Me.lblCreditAmount.AutoSize = True
        Me.lblCreditAmount.Location = New System.Drawing.Point(146, 218)
        Me.lblCreditAmount.Name = "lblCreditAmount"
        Me.lblCreditAmount.Size = New System.Drawing.Size(73, 13)
        Me.lblCreditAmount.TabIndex = 12
        Me.lblCreditAmount.Text = "Credit Amount"
        '
        'txtCreditAmount
        '
        Me.txtCreditAmount.Location = New System.Drawing.Point(149, 234)
        Me.txtCreditAmount.Name = "txtCreditAmount"
        Me.txtCreditAmount.Size = New System.Drawing.Size(108, 20)
        Me.txtCreditAmount.TabIndex = 13
        '
        'lblCostCode
        '
        Me.lblCostCode.AutoSize = True
        Me.lblCostCode.Location = New System.Drawing.Point(21, 164)
        Me.lblCostCode.Name = "lblCostCode"
        Me.lblCostCode.Size = New System.Drawing.Size(56, 13)
        Me.lblCostCode.TabIndex = 8
        Me.lblCostCode.Text = "Cost Code"
        '
        'cboCostCode
        '
        Me.cboCostCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCostCode.FormattingEnabled = True
        Me.cboCostCode.Location = New System.Drawing.Point(23, 182)
        Me.cboCostCode.Name = "cboCostCode"
        Me.cboCostCode.Size = New System.Drawing.Size(457, 21)
        Me.cboCostCode.TabIndex = 9
        '
        'lblReference
        '
        Me.lblReference.AutoSize = True
        Me.lblReference.Location = New System.Drawing.Point(271, 218)
        Me.lblReference.Name = "lblReference"
        Me.lblReference.Size = New System.Drawing.Size(57, 13)
        Me.lblReference.TabIndex = 14
        Me.lblReference.Text = "Reference"
        '
        'txtReference
        '
        Me.txtReference.Location = New System.Drawing.Point(274, 234)
        Me.txtReference.Name = "txtReference"
        Me.txtReference.Size = New System.Drawing.Size(206, 20)
        Me.txtReference.TabIndex = 15
        '
        'ucJournalPost
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblReference)
        Me.Controls.Add(Me.txtReference)
        Me.Controls.Add(Me.lblCostCode)
        Me.Controls.Add(Me.cboCostCode)
        Me.Controls.Add(Me.lblCreditAmount)
        Me.Controls.Add(Me.txtCreditAmount)
        Me.Controls.Add(Me.lblDebitAmount)
        Me.Controls.Add(Me.txtDebitAmount)
        Me.Controls.Add(Me.UcALDate1)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.lblContraAccount)
        Me.Controls.Add(Me.cboContraAccount)
        Me.Controls.Add(Me.lblAccount)
        Me.Controls.Add(Me.cboAccount)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtDescription)
        Me.Name = "ucJournalPost"
        Me.Size = New System.Drawing.Size(498, 272)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cboAccount As System.Windows.Forms.ComboBox
    Friend WithEvents lblAccount As System.Windows.Forms.Label
    Friend WithEvents lblContraAccount As System.Windows.Forms.Label
    Friend WithEvents cboContraAccount As System.Windows.Forms.ComboBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents UcALDate1 As RALVORIX.ucALDate
    Friend WithEvents lblDebitAmount As System.Windows.Forms.Label
    Friend WithEvents txtDebitAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblCreditAmount As System.Windows.Forms.Label
    Friend WithEvents txtCreditAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblCostCode As System.Windows.Forms.Label
    Friend WithEvents cboCostCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblReference As System.Windows.Forms.Label
    Friend WithEvents txtReference As System.Windows.Forms.TextBox

End Class
