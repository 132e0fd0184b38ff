' Lets a user change a password with three text boxes, a button and a forgot-password link.
' Pressing Enter in any box or clicking the button runs one shared check-and-update routine. A
' successful change raises PasswordChanged, and the link raises ForgotPassword. Load must run
' before any change attempt, because it creates the helper that routine reads.
Imports System.Windows.Forms

Public Class BudgetingChangePassword
    Event PasswordChanged As Action

    Event ForgotPassword()


    Private _functions As GeneralHelperFunctions

    Private _passwordChecking As New SettingsPasswordControl


    Public Sub laoded() Handles MyBase.Load
        _functions = New GeneralHelperFunctions

        _functions.GetRealtext(lblHeading)

        _functions.GetRealtext(lblExisting)
        _functions.GetRealtext(lblNew)
        _functions.GetRealtext(lblConfirm)
        _functions.GetRealtext(btnChange)
        _functions.GetRealtext(lnkForgotYourPassword)
    End Sub

    ''' <summary>
    ''' The existing password must match before the new pair is validated. Only after both pass is
    ''' the password updated and PasswordChanged raised. If either check fails, nothing is stored or
    ''' raised.
    ''' </summary>
    Private Sub ChangePassword()

        If Not _functions.isInDesignMode Then
            If (_passwordChecking.IsCorrectPasswordForChange(txtExistingPassword.Text)) Then

                If (_passwordChecking.ValidatePassword(txtNewPassword.Text, txtConfirmPassword.Text)) Then

                    _passwordChecking.UpdatePassword(txtNewPassword.Text)

                    RaiseEvent PasswordChanged()

                End If

            End If
        End If

    End Sub

    Private Sub ChangePassword(sender As Object, e As KeyEventArgs) Handles txtExistingPassword.KeyDown, txtNewPassword.KeyDown, txtConfirmPassword.KeyDown
        ' The visibility guard stops Enter from submitting while the control is hidden.
        If Me.Visible AndAlso (e.KeyCode = Keys.Enter) Then ChangePassword()
    End Sub

    Private Sub btnChange_Click(sender As Object, e As EventArgs) Handles btnChange.Click
        ChangePassword()
    End Sub

    Private Sub Button_MouseEnter(sender As Button, e As EventArgs) Handles btnChange.MouseEnter
        ' The hover colour is reset on MouseLeave below.
        sender.ForeColor = Color.White
    End Sub

    Private Sub BUton_MouseLeave(sender As Button, e As EventArgs) Handles btnChange.MouseLeave
        sender.ForeColor = Color.Black
    End Sub

    Private Sub lnkForgotYourPassword_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkForgotYourPassword.LinkClicked
        RaiseEvent ForgotPassword()
    End Sub

    Private Sub BudgetingChangePassword_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Each time the control is shown, typing starts in the existing-password box.
        If Me.Visible Then
            txtExistingPassword.Focus()
        End If
    End Sub
End Class
