<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetingBasicLogin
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
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lnkForgotYourPassword = New System.Windows.Forms.LinkLabel()
        Me.lnkChangePassword = New System.Windows.Forms.LinkLabel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeading.Font = New System.Drawing.Font("Segoe UI", 12.75!)
        Me.lblHeading.Location = New System.Drawing.Point(0, 0)
        Me.lblHeading.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(225, 46)
        Me.lblHeading.TabIndex = 0
        Me.lblHeading.Text = "{BUDGETING_LOGIN_PASSWORDKNOWN_HEADING}"
        '
        'txtPassword
        '
        Me.txtPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(4, 46)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(221, 25)
        Me.txtPassword.TabIndex = 29
        '
        'btnLogin
        '
        Me.btnLogin.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.btnLogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogin.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogin.Location = New System.Drawing.Point(4, 86)
        Me.btnLogin.Margin = New System.Windows.Forms.Padding(4, 15, 0, 0)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(81, 32)
        Me.btnLogin.TabIndex = 30
        Me.btnLogin.Text = "{BUDGETING_LOGIN_PASSWORDKNOWN_BUTTON}"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblHeading, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnLogin, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPassword, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lnkForgotYourPassword, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lnkChangePassword, 0, 4)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(225, 349)
        Me.TableLayoutPanel1.TabIndex = 31
        '
        'lnkForgotYourPassword
        '
        Me.lnkForgotYourPassword.AutoSize = True
        Me.lnkForgotYourPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lnkForgotYourPassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkForgotYourPassword.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkForgotYourPassword.Location = New System.Drawing.Point(4, 128)
        Me.lnkForgotYourPassword.Margin = New System.Windows.Forms.Padding(4, 10, 0, 0)
        Me.lnkForgotYourPassword.Name = "lnkForgotYourPassword"
        Me.lnkForgotYourPassword.Size = New System.Drawing.Size(221, 17)
        Me.lnkForgotYourPassword.TabIndex = 31
        Me.lnkForgotYourPassword.TabStop = True
        Me.lnkForgotYourPassword.Text = "{BUDGETING_LOGIN_FYP_LINK_TEXT}"
        '
        'lnkChangePassword
        '
        Me.lnkChangePassword.AutoSize = True
        Me.lnkChangePassword.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkChangePassword.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnkChangePassword.Location = New System.Drawing.Point(4, 145)
        Me.lnkChangePassword.Margin = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.lnkChangePassword.Name = "lnkChangePassword"
        Me.lnkChangePassword.Size = New System.Drawing.Size(210, 34)
        Me.lnkChangePassword.TabIndex = 32
        Me.lnkChangePassword.TabStop = True
        Me.lnkChangePassword.Text = "{BUDGETING_LOGIN_CHANGEPASSWORD_LINK_TEXT}"
        '
        'BudgetingBasicLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "BudgetingBasicLogin"
        Me.Size = New System.Drawing.Size(225, 349)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblHeading As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents btnLogin As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lnkForgotYourPassword As LinkLabel
    Friend WithEvents lnkChangePassword As LinkLabel
End Class
