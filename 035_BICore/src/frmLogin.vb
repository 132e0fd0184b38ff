' Shows a login dialog that collects a user name and password and records through Cancelled which
' button closed it. Both buttons hide the form rather than close it, so the caller reads UserName,
' Pswd and Cancelled after the dialog returns. Setting Mode before display hides or locks the
' user-name field. Form_Initialize may set a branded icon and attach a hook, and entering either
' text box selects its whole content.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmLogin

    Public Cancelled As Boolean
    Public Pswd As String
    Public UserName As String

    Public Enum eLoginModes
        eUserPswd = 1
        ePasswordOnly = 2
        eUserLocked = 3
        ' the workstation login modes stored for the Ixmerix web service
        elmPromptSelect = PLLIB.eIxmerixWSLoginModes.ePrompt
        elmStandardGaldevio = PLLIB.eIxmerixWSLoginModes.eStandard
        elmIntegratedGaldevio = PLLIB.eIxmerixWSLoginModes.eIntegrated
        elmWorkstationGaldevio = PLLIB.eIxmerixWSLoginModes.eWorkstaion
    End Enum

    Public WriteOnly Property Mode() As eLoginModes
        Set(ByVal Value As eLoginModes)
            Dim ctlX As System.Windows.Forms.Control
            Select Case Value
                ' eUserPswd and the four elm values match no layout case, so the form keeps both
                ' fields as designed.
                Case eLoginModes.eUserPswd

                Case eLoginModes.ePasswordOnly
                    txtUserName.Visible = False
                    lblUser.Visible = False
                    For Each ctlX In Me.Controls
                        ' Each control moves up by the user-name box's height through a twips
                        ' round trip, and the form shrinks by the same amount to close the gap.
                        ' For example, with a 20-pixel box, a control at Top 60 moves to 40.
                        ctlX.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ctlX.Top) - VB6.PixelsToTwipsY(txtUserName.Height)))
                    Next ctlX
                    Me.Height = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(txtUserName.Height)))
                Case eLoginModes.eUserLocked
                    txtUserName.ReadOnly = True
            End Select
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Cancelled = True
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' The fields are copied only on OK; after Cancel, UserName and Pswd keep whatever values
        ' they held before.
        Pswd = txtPassword.Text
        UserName = txtUserName.Text
        Cancelled = False
        Me.Hide()
    End Sub

    Private Sub Form_Initialize()
        On Error Resume Next
        ' The icon is replaced only when branding is enabled and at least one of the listed
        ' product checks holds.
        If GSesh("BrandingEnabled") And (gblnPastelLowVer Or gblnPastelHighVer Or gblnSageBICVer Or IsSybizVisionBIProduct() Or IsVIPBIProduct() Or IsPastelAuditorBIProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Or IsEvdaviaWGE()) Then
            BrandingBlobToFormIcon("icon_app", Me)
        End If
        On Error Resume Next
        ' The hook is attached only when forms are not disabled from the taskbar, the process is
        ' the BI engine or core, and Windows is Vista or later.
        If GSesh("DisableFormsToTaskBar") = False Then
            If IsBIEngine() Or IsBICore() Then
                If IsThisWinVistaOrLater() Then
                    HookAttach()
                End If
            End If
        End If
    End Sub

    Private Sub txtPassword_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPassword.Enter
        CoverText(txtPassword)
    End Sub

    Private Sub txtUserName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserName.Enter
        CoverText(txtUserName)
    End Sub

    ''' <summary>
    ''' Selecting the whole text lets typing replace it. Because the parameter is a late-bound
    ''' Object, any control with these members works, and errors are ignored.
    ''' </summary>
    Public Sub CoverText(ByRef txtX As Object)
        On Error Resume Next
        txtX.SelectionStart = 0
        txtX.SelectionLength = Len(txtX.Text)
    End Sub

End Class
