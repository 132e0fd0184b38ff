''' <summary>
''' A two-step form collects a new password and its confirmation, then three security answers, and
''' saves both through the password control only after the answers validate. It then raises
''' PasswordCreated. Load, and each time the form becomes visible again, return it to the password
''' step with empty boxes, and moving to the answers step raises PasswordViewChanged. The accepted
''' password is held in a field between the two steps. Pressing Enter in a step's text boxes acts
''' like that step's button.
''' </summary>
Public Class BudgetingCreatePassword

    Public Event PasswordCreated As Action
    Public Event PasswordViewChanged As Action

    Dim _functions As GeneralHelperFunctions

    Dim _passwordControl As New SettingsPasswordControl
    ''' <summary>
    ''' Set only after ValidatePassword succeeds, and read when the answers are saved.
    ''' </summary>
    Dim _password As String

    Private Sub loaded() Handles Me.Load
        _functions = New GeneralHelperFunctions
        ' Under the designer, layout and text lookups are skipped, and the form opens on neither
        ' step.
        If _functions.isInDesignMode Then Return

        tblCreatePassword.Dock = DockStyle.Fill
        tblSecurityQuestions.Dock = DockStyle.Fill
        _functions.GetRealtext(lblHeading)
        _functions.GetRealtext(lblPassword)
        _functions.GetRealtext(lblConfirm)
        _functions.GetRealtext(btnNext)
        _functions.GetRealtext(btnSave)
        _functions.GetRealtext(lblSecurityQuestionsHeading)
        _functions.GetRealtext(lblQuestionOne)
        _functions.GetRealtext(lblQuestionTwo)
        _functions.GetRealtext(lblQuestionThree)
        ShowCreatePassword()
    End Sub

    Private Sub ShowCreatePassword()
        ThisAddIn.SlideOutError()
        ' Clearing both boxes means returning to this step never shows a previously typed
        ' password.
        txtPassword.Text = String.Empty
        txtConfirmPassword.Text = String.Empty
        tblCreatePassword.Show()
        tblSecurityQuestions.Hide()
        txtPassword.Focus()
    End Sub

    Private Sub ShowSecurityQuestions()
        ThisAddIn.SlideOutError()
        tblCreatePassword.Hide()
        tblSecurityQuestions.Show()
        txtAnswerOne.Focus()
        RaiseEvent PasswordViewChanged()
    End Sub

    Private Sub btnNext_clicked(sender As Object, e As EventArgs) Handles btnNext.Click
        CreatePassword()
    End Sub

    Private Sub CreatePassword()
        ' Both texts go to the control so it can compare them; on failure the form stays on this
        ' step unchanged.
        If _passwordControl.ValidatePassword(txtPassword.Text, txtConfirmPassword.Text) Then
            _password = txtPassword.Text
            ShowSecurityQuestions()
        End If
    End Sub

    Private Sub CreateSecurityQuestions()
        If _passwordControl.ValidateSecurityAnswers(txtAnswerOne.Text, txtAnswerTwo.Text, txtAnswerThree.Text) Then
            ' The password is written only here, after the answers pass, so a failed answer check
            ' stores nothing.
            _passwordControl.savePassword(_password)
            ' The keys ANS1, ANS2 and ANS3 map to the three answer boxes in order.
            Dim SecurityAnswers As New Dictionary(Of String, String)
            SecurityAnswers.Add("ANS1", txtAnswerOne.Text)
            SecurityAnswers.Add("ANS2", txtAnswerTwo.Text)
            SecurityAnswers.Add("ANS3", txtAnswerThree.Text)
            _passwordControl.SaveSecurityAnswers(SecurityAnswers)
            RaiseEvent PasswordCreated()
        End If
    End Sub

    Private Sub Button_MouseEnter(sender As Object, e As EventArgs) Handles btnNext.MouseEnter, btnSave.MouseEnter
        ' The hover colour is white, and MouseLeave restores black.
        CType(sender, Button).ForeColor = Color.White
    End Sub

    Private Sub Button_MouseLeave(sender As Object, e As EventArgs) Handles btnNext.MouseLeave, btnSave.MouseLeave
        CType(sender, Button).ForeColor = Color.Black
    End Sub

    Private Sub createControl_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPassword.KeyDown, txtConfirmPassword.KeyDown
        ' Enter is ignored while the form is hidden.
        If Me.Visible Then
            If e.KeyCode = Keys.Enter Then
                CreatePassword()
            End If
        End If
    End Sub

    Private Sub questionsControl_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAnswerOne.KeyDown, txtAnswerTwo.KeyDown, txtAnswerThree.KeyDown
        If Me.Visible Then
            If e.KeyCode = Keys.Enter Then
                CreateSecurityQuestions()
            End If
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        CreateSecurityQuestions()
    End Sub

    Private Sub BudgetingCreatePassword_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Each time the form is shown, it goes back to the password step and the password boxes
        ' are cleared.
        If Not _functions.isInDesignMode And Me.Visible Then
            ShowCreatePassword()
        End If
    End Sub


End Class
