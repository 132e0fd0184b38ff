Option Strict Off
Option Explicit On

''' <summary>
''' User name and password dialog; the caller reads Cancelled, UserName and Pswd after ShowDialog.
''' </summary>
Friend Class frmLogin
    Inherits System.Windows.Forms.Form

    Public Cancelled As Boolean = True
    Public Pswd As String
    Public UserName As String

    Public WithEvents cmdOK As New Button With {.Text = "OK", .Location = New Point(88, 64), .Size = New Size(73, 23)}
    Public WithEvents cmdCancel As New Button With {.Text = "Cancel", .Location = New Point(168, 64), .Size = New Size(73, 23)}
    Public txtUserName As New TextBox With {.Location = New Point(88, 8), .Size = New Size(153, 20)}
    Public txtPassword As New TextBox With {.Location = New Point(88, 36), .Size = New Size(153, 20), .PasswordChar = "*"c}
    Public lblUser As New Label With {.Text = "User Name:", .Location = New Point(8, 11), .AutoSize = True}
    Public lblPassword As New Label With {.Text = "Password:", .Location = New Point(8, 39), .AutoSize = True}

    Public Enum eLoginModes
        eUserPswd = 1
        ePasswordOnly = 2
        eUserLocked = 3
    End Enum

    Public Sub New()
        Text = "Login"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(250, 93)
        Controls.AddRange(New Control() {lblUser, txtUserName, lblPassword, txtPassword, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Public WriteOnly Property Mode() As eLoginModes
        Set(ByVal Value As eLoginModes)
            Select Case Value
                Case eLoginModes.ePasswordOnly
                    txtUserName.Visible = False
                    lblUser.Visible = False
                    For Each ctlX As Control In Controls
                        ctlX.Top -= 28
                    Next
                    Height -= 28
                Case eLoginModes.eUserLocked
                    txtUserName.ReadOnly = True
            End Select
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Cancelled = True
        Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Pswd = txtPassword.Text
        UserName = txtUserName.Text
        Cancelled = False
        Hide()
    End Sub
End Class
