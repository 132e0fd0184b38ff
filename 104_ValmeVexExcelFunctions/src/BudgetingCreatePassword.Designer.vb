<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetingCreatePassword
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblConfirm = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.tblCreatePassword = New System.Windows.Forms.TableLayoutPanel()
        Me.tblSecurityQuestions = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSecurityQuestionsHeading = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblQuestionOne = New System.Windows.Forms.Label()
        Me.txtAnswerOne = New System.Windows.Forms.TextBox()
        Me.lblQuestionTwo = New System.Windows.Forms.Label()
        Me.lblQuestionThree = New System.Windows.Forms.Label()
        Me.txtAnswerTwo = New System.Windows.Forms.TextBox()
        Me.txtAnswerThree = New System.Windows.Forms.TextBox()
        Me.tblCreatePassword.SuspendLayout()
        Me.tblSecurityQuestions.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblConfirm
        '
        Me.lblConfirm.AutoSize = True
        Me.lblConfirm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblConfirm.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblConfirm.Location = New System.Drawing.Point(0, 154)
        Me.lblConfirm.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
        Me.lblConfirm.Name = "lblConfirm"
        Me.lblConfirm.Size = New System.Drawing.Size(225, 69)
        Me.lblConfirm.TabIndex = 31
        Me.lblConfirm.Text = "{BUDGETING_LOGIN_CREATEPASSWORD_BUTTON_CONFIRM}"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPassword.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblPassword.Location = New System.Drawing.Point(0, 45)
        Me.lblPassword.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(225, 69)
        Me.lblPassword.TabIndex = 30
        Me.lblPassword.Text = "{BUDGETING_LOGIN_CREATEPASSWORD_BUTTON_PASSWORD}"
        '
        'txtConfirmPassword
        '
        Me.txtConfirmPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConfirmPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtConfirmPassword.Location = New System.Drawing.Point(4, 223)
        Me.txtConfirmPassword.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirmPassword.Size = New System.Drawing.Size(221, 25)
        Me.txtConfirmPassword.TabIndex = 29
        '
        'txtPassword
        '
        Me.txtPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(4, 114)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(221, 25)
        Me.txtPassword.TabIndex = 28
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Location = New System.Drawing.Point(0, 0)
        Me.lblHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(225, 30)
        Me.lblHeading.TabIndex = 32
        Me.lblHeading.Text = "{BUDGETING_LOGIN_CREATEPASSWORD_HEADING}"
        '
        'btnNext
        '
        Me.btnNext.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNext.Location = New System.Drawing.Point(4, 263)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(4, 15, 0, 0)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(114, 33)
        Me.btnNext.TabIndex = 33
        Me.btnNext.Text = "{BUDGETING_LOGIN_CREATEPASSWORD_BUTTON}"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'tblCreatePassword
        '
        Me.tblCreatePassword.ColumnCount = 1
        Me.tblCreatePassword.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblCreatePassword.Controls.Add(Me.lblHeading, 0, 0)
        Me.tblCreatePassword.Controls.Add(Me.btnNext, 0, 5)
        Me.tblCreatePassword.Controls.Add(Me.lblPassword, 0, 1)
        Me.tblCreatePassword.Controls.Add(Me.txtConfirmPassword, 0, 4)
        Me.tblCreatePassword.Controls.Add(Me.lblConfirm, 0, 3)
        Me.tblCreatePassword.Controls.Add(Me.txtPassword, 0, 2)
        Me.tblCreatePassword.Location = New System.Drawing.Point(0, 0)
        Me.tblCreatePassword.Margin = New System.Windows.Forms.Padding(0)
        Me.tblCreatePassword.Name = "tblCreatePassword"
        Me.tblCreatePassword.RowCount = 6
        Me.tblCreatePassword.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblCreatePassword.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblCreatePassword.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblCreatePassword.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblCreatePassword.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblCreatePassword.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblCreatePassword.Size = New System.Drawing.Size(225, 311)
        Me.tblCreatePassword.TabIndex = 34
        '
        'tblSecurityQuestions
        '
        Me.tblSecurityQuestions.ColumnCount = 1
        Me.tblSecurityQuestions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblSecurityQuestions.Controls.Add(Me.lblSecurityQuestionsHeading, 0, 0)
        Me.tblSecurityQuestions.Controls.Add(Me.btnSave, 0, 7)
        Me.tblSecurityQuestions.Controls.Add(Me.lblQuestionOne, 0, 1)
        Me.tblSecurityQuestions.Controls.Add(Me.txtAnswerOne, 0, 2)
        Me.tblSecurityQuestions.Controls.Add(Me.lblQuestionTwo, 0, 3)
        Me.tblSecurityQuestions.Controls.Add(Me.lblQuestionThree, 0, 5)
        Me.tblSecurityQuestions.Controls.Add(Me.txtAnswerTwo, 0, 4)
        Me.tblSecurityQuestions.Controls.Add(Me.txtAnswerThree, 0, 6)
        Me.tblSecurityQuestions.Location = New System.Drawing.Point(3, 356)
        Me.tblSecurityQuestions.Margin = New System.Windows.Forms.Padding(0)
        Me.tblSecurityQuestions.Name = "tblSecurityQuestions"
        Me.tblSecurityQuestions.RowCount = 8
        Me.tblSecurityQuestions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblSecurityQuestions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblSecurityQuestions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblSecurityQuestions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblSecurityQuestions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblSecurityQuestions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblSecurityQuestions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblSecurityQuestions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblSecurityQuestions.Size = New System.Drawing.Size(225, 358)
        Me.tblSecurityQuestions.TabIndex = 35
        '
        'lblSecurityQuestionsHeading
        '
        Me.lblSecurityQuestionsHeading.AutoSize = True
        Me.lblSecurityQuestionsHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSecurityQuestionsHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecurityQuestionsHeading.Location = New System.Drawing.Point(0, 0)
        Me.lblSecurityQuestionsHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSecurityQuestionsHeading.Name = "lblSecurityQuestionsHeading"
        Me.lblSecurityQuestionsHeading.Size = New System.Drawing.Size(225, 30)
        Me.lblSecurityQuestionsHeading.TabIndex = 0
        Me.lblSecurityQuestionsHeading.Text = "{BUDGETING_SECURITY_QUESTIONS_TEXT}"
        '
        'btnSave
        '
        Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(4, 303)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4, 15, 0, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(122, 32)
        Me.btnSave.TabIndex = 43
        Me.btnSave.Text = "{BUDGETING_SECURITY_QUESTIONS_BUTTON_TEXT}"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblQuestionOne
        '
        Me.lblQuestionOne.AutoSize = True
        Me.lblQuestionOne.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblQuestionOne.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblQuestionOne.Location = New System.Drawing.Point(0, 45)
        Me.lblQuestionOne.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
        Me.lblQuestionOne.Name = "lblQuestionOne"
        Me.lblQuestionOne.Size = New System.Drawing.Size(225, 46)
        Me.lblQuestionOne.TabIndex = 31
        Me.lblQuestionOne.Text = "{BUDGETING_SECURITY_QUESTION_ONE}"
        '
        'txtAnswerOne
        '
        Me.txtAnswerOne.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAnswerOne.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtAnswerOne.Location = New System.Drawing.Point(4, 91)
        Me.txtAnswerOne.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtAnswerOne.Name = "txtAnswerOne"
        Me.txtAnswerOne.Size = New System.Drawing.Size(221, 25)
        Me.txtAnswerOne.TabIndex = 40
        '
        'lblQuestionTwo
        '
        Me.lblQuestionTwo.AutoSize = True
        Me.lblQuestionTwo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblQuestionTwo.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblQuestionTwo.Location = New System.Drawing.Point(0, 131)
        Me.lblQuestionTwo.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
        Me.lblQuestionTwo.Name = "lblQuestionTwo"
        Me.lblQuestionTwo.Size = New System.Drawing.Size(225, 46)
        Me.lblQuestionTwo.TabIndex = 33
        Me.lblQuestionTwo.Text = "{BUDGETING_SECURITY_QUESTION_TWO}"
        '
        'lblQuestionThree
        '
        Me.lblQuestionThree.AutoSize = True
        Me.lblQuestionThree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblQuestionThree.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblQuestionThree.Location = New System.Drawing.Point(0, 217)
        Me.lblQuestionThree.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
        Me.lblQuestionThree.Name = "lblQuestionThree"
        Me.lblQuestionThree.Size = New System.Drawing.Size(225, 46)
        Me.lblQuestionThree.TabIndex = 34
        Me.lblQuestionThree.Text = "{BUDGETING_SECURITY_QUESTION_THREE}"
        '
        'txtAnswerTwo
        '
        Me.txtAnswerTwo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAnswerTwo.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtAnswerTwo.Location = New System.Drawing.Point(4, 177)
        Me.txtAnswerTwo.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtAnswerTwo.Name = "txtAnswerTwo"
        Me.txtAnswerTwo.Size = New System.Drawing.Size(221, 25)
        Me.txtAnswerTwo.TabIndex = 41
        '
        'txtAnswerThree
        '
        Me.txtAnswerThree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAnswerThree.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.txtAnswerThree.Location = New System.Drawing.Point(4, 263)
        Me.txtAnswerThree.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtAnswerThree.Name = "txtAnswerThree"
        Me.txtAnswerThree.Size = New System.Drawing.Size(221, 25)
        Me.txtAnswerThree.TabIndex = 42
        '
        'BudgetingCreatePassword
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.tblSecurityQuestions)
        Me.Controls.Add(Me.tblCreatePassword)
        Me.Name = "BudgetingCreatePassword"
        Me.Size = New System.Drawing.Size(300, 875)
        Me.tblCreatePassword.ResumeLayout(False)
        Me.tblCreatePassword.PerformLayout()
        Me.tblSecurityQuestions.ResumeLayout(False)
        Me.tblSecurityQuestions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblConfirm As Label
    Friend WithEvents lblPassword As Label
    Friend WithEvents txtConfirmPassword As TextBox
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents lblHeading As Label
    Friend WithEvents btnNext As Button
    Friend WithEvents tblCreatePassword As TableLayoutPanel
    Friend WithEvents tblSecurityQuestions As TableLayoutPanel
    Friend WithEvents lblSecurityQuestionsHeading As Label
    Friend WithEvents btnSave As Button
    Friend WithEvents lblQuestionOne As Label
    Friend WithEvents txtAnswerOne As TextBox
    Friend WithEvents lblQuestionTwo As Label
    Friend WithEvents lblQuestionThree As Label
    Friend WithEvents txtAnswerTwo As TextBox
    Friend WithEvents txtAnswerThree As TextBox
End Class
