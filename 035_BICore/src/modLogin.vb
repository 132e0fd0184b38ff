' Shows the login dialog and supplies the login mode choices with their labels. Login fills a
' frmLogin with the mode, caption and default credentials, waits for it to close, and returns a
' udtLoginCreds. IxmerixWSLoginModeIDs and IxmerixWSLoginModeDescs build two parallel arrays, mode
' IDs and their display labels, which a caller pairs by index.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ADODB

Friend Module modLogin
	
	Public Structure udtLoginCreds
		Dim User As String
		Dim Pswd As String
		Dim Cancelled As Boolean
	End Structure
    ''' <summary>
    ''' ShowDialog blocks until the form closes. User and Pswd are copied only when not cancelled,
    ''' so a cancelled login returns them as Nothing with Cancelled True. The form is closed only
    ''' after its values have been read.
    ''' </summary>
    Public Function Login(ByVal Mode As frmLogin.eLoginModes, Optional ByVal Caption As String = "", Optional ByVal DefaultUser As String = "", Optional ByVal DefaultPswd As String = "") As modLogin.udtLoginCreds
        Dim F As frmLogin
        F = New frmLogin()
        Dim U As udtLoginCreds
        With F
            .Mode = Mode
            ' An empty Caption leaves the form's own title in place.
            If Caption <> "" Then .Text = Caption
            .txtUserName.Text = DefaultUser
            .txtPassword.Text = DefaultPswd
            .ShowDialog()
            U.Cancelled = .Cancelled
            If Not .Cancelled Then
                U.User = F.UserName
                U.Pswd = F.Pswd
            End If
        End With
        Login = U
        F.Close()
        F = Nothing
    End Function

    ''' <summary>
    ''' Index-aligned with IxmerixWSLoginModeDescs: the same OmitPromptMode flag gives the same order.
    ''' When the prompt mode is included, it is always element 0.
    ''' </summary>
    Public Function IxmerixWSLoginModeIDs(Optional ByVal OmitPromptMode As Boolean = False) As Integer()
        ' Enum values are stored as Integer, which Option Strict Off allows without a cast; the
        ' same OmitPromptMode gives three entries when True and four when False.
        If OmitPromptMode Then
            IxmerixWSLoginModeIDs = New Integer() {frmLogin.eLoginModes.elmStandardGaldevio, _
                                                frmLogin.eLoginModes.elmIntegratedGaldevio, _
                                                frmLogin.eLoginModes.elmWorkstationGaldevio}
        Else
            IxmerixWSLoginModeIDs = New Integer() {frmLogin.eLoginModes.elmPromptSelect, _
                                                frmLogin.eLoginModes.elmStandardGaldevio, _
                                                frmLogin.eLoginModes.elmIntegratedGaldevio, _
                                                frmLogin.eLoginModes.elmWorkstationGaldevio}
        End If
    End Function
    ''' <summary>
    ''' Labels come in the same order as IxmerixWSLoginModeIDs, so entry i describes mode ID i.
    ''' </summary>
    Public Function IxmerixWSLoginModeDescs(Optional ByVal OmitPromptMode As Boolean = False) As String()
        ' Labels are fetched from GetLabel by key on every call, not cached.
        With GLOB.AXLentAdmin
            If OmitPromptMode Then
                IxmerixWSLoginModeDescs = New String() {.GetLabel("LOGIN_STANDARD"), _
                                                     .GetLabel("LOGIN_INTEGRATED"), _
                                                     .GetLabel("LOGIN_WORKSTATION")}
            Else
                IxmerixWSLoginModeDescs = New String() {.GetLabel("LOGIN_PROMPT_SELECT"), _
                                                     .GetLabel("LOGIN_STANDARD"), _
                                                     .GetLabel("LOGIN_INTEGRATED"), _
                                                     .GetLabel("LOGIN_WORKSTATION")}
            End If
        End With
    End Function
End Module
