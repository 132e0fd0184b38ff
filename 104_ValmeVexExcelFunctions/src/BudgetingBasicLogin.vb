''' <summary>
''' A password prompt control that checks the typed text and tells its host through events instead
''' of acting itself. On load it passes each caption control to GetRealtext and focuses the password
''' box. The button and the Enter key share one check, which raises PasswordCorrect only on a match.
''' The two links raise ChangePassword and ForgotPassword.
''' </summary>
Public Class BudgetingBasicLogin
    Private _functions As GeneralHelperFunctions

    Public Event PasswordCorrect As Action
    Public Event ChangePassword()
    Public Event ForgotPassword()

    ''' <summary>
    ''' _functions is created here, so Login depends on Load having run before any click or key
    ''' press.
    ''' </summary>
    Public Sub laoded() Handles Me.Load
        _functions = New GeneralHelperFunctions
        _functions.GetRealtext(lblHeading)
        _functions.GetRealtext(btnLogin)
        _functions.GetRealtext(lnkChangePassword)
        _functions.GetRealtext(lnkForgotYourPassword)
        txtPassword.Focus()
    End Sub
    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Login()
    End Sub

    Private Sub Login()
        ' Nothing is checked or raised while the helper reports design mode.
        If _functions.isInDesignMode Then
            Return
        End If
        ' A wrong password raises nothing and leaves the typed text as it is.
        If New SettingsPasswordControl().isCorrectPassword(txtPassword.Text) Then
            RaiseEvent PasswordCorrect()
        End If
    End Sub

    ''' <summary>
    ''' Sender can be typed as Button because only btnLogin is wired to these hover handlers.
    ''' </summary>
    Private Sub cmdManageTrees_MouseEnter(sender As Button, e As EventArgs) Handles btnLogin.MouseEnter
        sender.ForeColor = Color.White
    End Sub

    Private Sub cmdManageTrees_MouseLeave(sender As Button, e As EventArgs) Handles btnLogin.MouseLeave
        sender.ForeColor = Color.Black
    End Sub

    Private Sub txtPassword_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPassword.KeyDown
        ' A hidden control ignores Enter, so it cannot raise PasswordCorrect.
        If Not Me.Visible Then Return
        If e.KeyCode <> Keys.Enter Then Return
        Login()
    End Sub

    Private Sub lnkForgotYourPassword_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkForgotYourPassword.LinkClicked
        RaiseEvent ForgotPassword()
    End Sub

    Private Sub lnkChangePassword_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkChangePassword.LinkClicked
        RaiseEvent ChangePassword()
    End Sub
End Class
