''' <summary>
''' The budgeting sign-in view of the task pane: creates the budgeting password when none is
''' stored yet, otherwise asks for it, and lets the user change it. PasswordAccepted is raised
''' once the user is signed in; the back link raises BackClicked.
''' </summary>
Public Class BudgetingSignInSettings
    Inherits UserControl

    Public Event PasswordAccepted As Action
    Public Event BackClicked As EventHandler

    Private WithEvents lnkBack As New LinkLabel()
    Private WithEvents login As New BudgetingBasicLogin()
    Private WithEvents createPassword As New BudgetingCreatePassword()
    Private WithEvents changePassword As New BudgetingChangePassword()
    Private _functions As New GeneralHelperFunctions()

    Public Sub New()
        lnkBack.Text = "back"
        lnkBack.Dock = DockStyle.Top
        For Each view As Control In New Control() {login, createPassword, changePassword}
            view.Dock = DockStyle.Fill
            Controls.Add(view)
        Next
        Controls.Add(lnkBack)
    End Sub

    Friend ReadOnly Property GoodViewHeight() As Integer
        Get
            For Each view As Control In New Control() {login, createPassword, changePassword}
                If view.Visible Then Return view.Height + lnkBack.Height
            Next
            Return lnkBack.Height
        End Get
    End Property

    Private Sub loaded() Handles Me.Load
        If _functions.isInDesignMode Then Return
        If New SettingsPasswordControl().PasswordExists() Then
            ShowView(login)
        Else
            ShowView(createPassword)
        End If
    End Sub

    Private Sub ShowView(view As Control)
        login.Visible = view Is login
        createPassword.Visible = view Is createPassword
        changePassword.Visible = view Is changePassword
    End Sub

    Private Sub Accepted() Handles login.PasswordCorrect, createPassword.PasswordCreated, changePassword.PasswordChanged
        ShowView(login)
        RaiseEvent PasswordAccepted()
    End Sub

    Private Sub login_ChangePassword() Handles login.ChangePassword
        ShowView(changePassword)
    End Sub

    Private Sub lnkBack_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkBack.LinkClicked
        RaiseEvent BackClicked(Me, EventArgs.Empty)
    End Sub
End Class
