Option Strict Off
Option Explicit On

''' <summary>
''' The login dialog and the login-mode lists offered by cLogin.EvdaviaLogin.
''' </summary>
Friend Module modLogin
    Public Structure udtLoginCreds
        Dim User As String
        Dim Pswd As String
        Dim Cancelled As Boolean
    End Structure

    ''' <summary>
    ''' Shows frmLogin modally; User and Pswd are filled only when the user did not cancel.
    ''' </summary>
    Public Function Login(ByVal Mode As frmLogin.eLoginModes, Optional ByVal Caption As String = "", Optional ByVal DefaultUser As String = "", Optional ByVal DefaultPswd As String = "") As udtLoginCreds
        Dim U As udtLoginCreds
        Using F As New frmLogin()
            F.Mode = Mode
            If Caption <> "" Then F.Text = Caption
            F.txtUserName.Text = DefaultUser
            F.txtPassword.Text = DefaultPswd
            F.ShowDialog()
            U.Cancelled = F.Cancelled
            If Not F.Cancelled Then
                U.User = F.UserName
                U.Pswd = F.Pswd
            End If
        End Using
        Login = U
    End Function

    Public Function IxmerixWSLoginModeIDs(Optional ByVal OmitPromptMode As Boolean = False) As Integer()
        IxmerixWSLoginModeIDs = New Integer() {eIxmerixWSLoginModes.WSLM_USERPSWD, eIxmerixWSLoginModes.WSLM_INTEGRATED_OS, eIxmerixWSLoginModes.WSLM_WORKSTATION}
        If Not OmitPromptMode Then IxmerixWSLoginModeIDs = New Integer() {0}.Concat(IxmerixWSLoginModeIDs).ToArray()
    End Function

    Public Function IxmerixWSLoginModeDescs(Optional ByVal OmitPromptMode As Boolean = False) As String()
        With GLOB.AXLentAdmin
            IxmerixWSLoginModeDescs = New String() {.GetLabel("LOGIN_STANDARD"), .GetLabel("LOGIN_INTEGRATED"), .GetLabel("LOGIN_WORKSTATION")}
            If Not OmitPromptMode Then IxmerixWSLoginModeDescs = New String() {.GetLabel("LOGIN_PROMPT_SELECT")}.Concat(IxmerixWSLoginModeDescs).ToArray()
        End With
    End Function
End Module
