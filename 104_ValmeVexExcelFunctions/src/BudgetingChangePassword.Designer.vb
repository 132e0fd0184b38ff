<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetingChangePassword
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
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox()
        Me.btnChange = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblConfirm = New System.Windows.Forms.Label()
        Me.lblNew = New System.Windows.Forms.Label()
        Me.lblExisting = New System.Windows.Forms.Label()
        Me.lnkForgotYourPassword = New System.Windows.Forms.LinkLabel()
        Me.txtNewPassword = New System.Windows.Forms.TextBox()
        Me.txtExistingPassword = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeading.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Location = New System.Drawing.Point(0, 0)
        Me.lblHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(378, 15)
        Me.lblHeading.TabIndex = 0
        Me.lblHeading.Text = "{BUDGETING_CHANGE_PASSWORD_TEXT}"
        '
        'txtConfirmPassword
        '
        Me.txtConfirmPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConfirmPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConfirmPassword.Location = New System.Drawing.Point(4, 317)
        Me.txtConfirmPassword.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirmPassword.Size = New System.Drawing.Size(374, 25)
        Me.txtConfirmPassword.TabIndex = 42
        '
        'btnChange
        '
        Me.btnChange.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.btnChange.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChange.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChange.Location = New System.Drawing.Point(4, 357)
        Me.btnChange.Margin = New System.Windows.Forms.Padding(4, 15, 0, 0)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(134, 32)
        Me.btnChange.TabIndex = 43
        Me.btnChange.Text = "{BUDGETING_CHANGE_PASSWORD_BUTTON}"
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblConfirm, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblNew, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblExisting, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblHeading, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lnkForgotYourPassword, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.btnChange, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.txtNewPassword, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtExistingPassword, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtConfirmPassword, 0, 6)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(378, 698)
        Me.TableLayoutPanel1.TabIndex = 31
        '
        'lblConfirm
        '
        Me.lblConfirm.AutoSize = True
        Me.lblConfirm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblConfirm.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblConfirm.Location = New System.Drawing.Point(0, 248)
        Me.lblConfirm.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
        Me.lblConfirm.MaximumSize = New System.Drawing.Size(205, 0)
        Me.lblConfirm.Name = "lblConfirm"
        Me.lblConfirm.Size = New System.Drawing.Size(205, 69)
        Me.lblConfirm.TabIndex = 36
        Me.lblConfirm.Text = "{BUDGETING_CHANGE_PASSWORD_CONFIRM_BUTTON}"
        '
        'lblNew
        '
        Me.lblNew.AutoSize = True
        Me.lblNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNew.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblNew.Location = New System.Drawing.Point(0, 139)
        Me.lblNew.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
        Me.lblNew.MaximumSize = New System.Drawing.Size(205, 0)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(205, 69)
        Me.lblNew.TabIndex = 35
        Me.lblNew.Text = "{BUDGETING_CHANGE_PASSWORD_NEW_BUTTON}"
        '
        'lblExisting
        '
        Me.lblExisting.AutoSize = True
        Me.lblExisting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblExisting.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblExisting.Location = New System.Drawing.Point(0, 30)
        Me.lblExisting.Margin = New System.Windows.Forms.Padding(0, 15, 0, 0)
        Me.lblExisting.MaximumSize = New System.Drawing.Size(205, 0)
        Me.lblExisting.Name = "lblExisting"
        Me.lblExisting.Size = New System.Drawing.Size(205, 69)
        Me.lblExisting.TabIndex = 34
        Me.lblExisting.Text = "{BUDGETING_CHANGE_PASSWORD_EXISTING_BUTTON}"
        '
        'lnkForgotYourPassword
        '
        Me.lnkForgotYourPassword.AutoSize = True
        Me.lnkForgotYourPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkForgotYourPassword.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkForgotYourPassword.Location = New System.Drawing.Point(4, 399)
        Me.lnkForgotYourPassword.Margin = New System.Windows.Forms.Padding(4, 10, 0, 0)
        Me.lnkForgotYourPassword.Name = "lnkForgotYourPassword"
        Me.lnkForgotYourPassword.Size = New System.Drawing.Size(220, 17)
        Me.lnkForgotYourPassword.TabIndex = 31
        Me.lnkForgotYourPassword.TabStop = True
        Me.lnkForgotYourPassword.Text = "{BUDGETING_LOGIN_FYP_LINK_TEXT}"
        '
        'txtNewPassword
        '
        Me.txtNewPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNewPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNewPassword.Location = New System.Drawing.Point(4, 208)
        Me.txtNewPassword.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtNewPassword.Name = "txtNewPassword"
        Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword.Size = New System.Drawing.Size(374, 25)
        Me.txtNewPassword.TabIndex = 41
        '
        'txtExistingPassword
        '
        Me.txtExistingPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtExistingPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExistingPassword.Location = New System.Drawing.Point(4, 99)
        Me.txtExistingPassword.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtExistingPassword.Name = "txtExistingPassword"
        Me.txtExistingPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtExistingPassword.Size = New System.Drawing.Size(374, 25)
        Me.txtExistingPassword.TabIndex = 40
        '
        'BudgetingChangePassword
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "BudgetingChangePassword"
        Me.Size = New System.Drawing.Size(378, 698)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblHeading As Label
    Friend WithEvents txtConfirmPassword As TextBox
    Friend WithEvents btnChange As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lnkForgotYourPassword As LinkLabel
    Friend WithEvents txtNewPassword As TextBox
    Friend WithEvents txtExistingPassword As TextBox
    Friend WithEvents lblConfirm As Label
    Friend WithEvents lblNew As Label
    Friend WithEvents lblExisting As Label
End Class
