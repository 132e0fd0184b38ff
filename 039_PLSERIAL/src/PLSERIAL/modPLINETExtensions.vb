' Sends HTTP requests for update checks and turns empty replies into messages the user can act on.
' HTTPExec builds a new PLINETExtensions each call, which makes a fresh PLCOMMS, applies the
' shared gudtProxy settings when UseSettings is set, runs the request and returns the response
' buffer. SetProxy fills a proxy structure from the UPDATE section of an INI file, asking for
' credentials when authentication is on and none are stored. HTTPExec applies proxy settings only
' if SetProxy was first called with gudtProxy itself.
Imports PLINET

Namespace PLSERIAL
Module modPLINETExtensions


  Private Const NO_SERVER_ERROR_AVALIABLE As String = "No error information available. It is most likely that the Evdavia Update server could not be reached." & vbCrLf & _
                                                       vbCrLf & _
                                                       "Make sure that you are connected to the internet and that the server is reachable.  " & vbCrLf & _
                                                       vbCrLf & _
                                                       "If you are connected to the Internet through a Proxy Server then please make sure that Evdavia has been configured for Internet Access via the Proxy Server." & vbCrLf & vbCrLf & _
                                                       "Please see the topic 'Proxy Server Settings' in the Help File for more information."

    Private Const NO_CLIENT_ERROR_AVALIABLE As String = "The Evdavia Update Server could not be reached. Make sure that you are connected to the internet and that the server is reachable.  " & vbCrLf & _
                                                       vbCrLf & _
                                                       "If you are connected to the Internet through a Proxy Server then please make sure that Evdavia has been configured for Internet Access via the Proxy Server." & vbCrLf & vbCrLf & _
                                                       "Please see the topic 'Proxy Server Settings' in the Help File for more information."


    ''' <summary>
    ''' Access type values handed to PLCOMMS.AccessType: 0 default, 1 direct, 2 named proxy.
    ''' </summary>
    Const icUseDefault As Short = 0
    Const icDirect As Short = 1
    Const icNamedProxy As Short = 2

    Public Structure udtProxySettings
        Dim AccestType As Integer
        Dim ProxyName As String
        Dim User As String
        Dim Pswd As String
        Dim UseSettings As Boolean
    End Structure
    ''' <summary>
    ''' Shared proxy state read by every PLINETExtensions.HTTPExec call.
    ''' </summary>
    Public gudtProxy As udtProxySettings

    Public Function HTTPExec(ByVal HTTPRequest As String, Optional ByVal Timeout As Integer = 300, Optional ByVal PostString As String = "", Optional ByRef FetchMode As InetCtlsObjects.DataTypeConstants = InetCtlsObjects.DataTypeConstants.icString) As Object

        Dim oPLINET As New PLINETExtensions

        HTTPExec = oPLINET.HTTPExec(HTTPRequest, Timeout, PostString, FetchMode)
        oPLINET = Nothing

    End Function

    Public Function SetProxy(ByRef udtProxy As udtProxySettings, ByVal strINIFile As String)

        ' Set before parsing, so it stays True even when a bad access type raises below.
        udtProxy.UseSettings = True

        Dim eProxyAccess As String
        Dim eProxyAuth As String
        Dim eProxy As String
        Dim eUser As String
        Dim ePswd As String

        ' A missing key maps to "DEFAULT", which selects icUseDefault; any value besides DEFAULT,
        ' DIRECT, PROXY or empty raises.
        eProxyAccess = UCase(MapNull(GetINIString("UPDATE", "AccessType", strINIFile), "DEFAULT"))
        eProxyAuth = UCase(MapNull(GetINIString("UPDATE", "AccessAuthenticate", strINIFile), "NO"))
        eProxy = UCase(MapNull(GetINIString("UPDATE", "ProxyServer", strINIFile), "NONE"))
        eUser = MapNull(GetINIString("UPDATE", "ProxyUser", strINIFile), "")
        ePswd = MapNull(GetINIString("UPDATE", "ProxyPswd", strINIFile), "")

        Select Case eProxyAccess

            Case "DEFAULT", ""

                udtProxy.AccestType = icUseDefault

            Case "DIRECT"

                udtProxy.AccestType = icDirect

            Case "PROXY"

                udtProxy.AccestType = icNamedProxy

            Case Else

                Err.Raise(vbObjectError, , "Invalid internet access type specified. The access type was [" & eProxyAccess & "]")

        End Select

        ' The proxy name is stored in upper case and only when it is neither NONE nor empty.
        If (eProxy <> "NONE" And eProxy <> "") Then udtProxy.ProxyName = eProxy


        Select Case eProxyAuth

            Case "YES"

                ' The credentials are read again here and trimmed, so padding in the INI does not
                ' reach the proxy.
                eUser = Trim$(MapNull(GetINIString("UPDATE", "ProxyUser", strINIFile), "")) 'Makes sure that the user Is always trimmed.
                ePswd = Trim$(MapNull(GetINIString("UPDATE", "ProxyPswd", strINIFile), "")) 'Makes sure the the password is always trime.

                Dim oLoginCreds As udtLoginCreds

                ' A string can only be <= "" when it is empty, so the login prompt appears when
                ' either value is blank.
                If (eUser <= "" Or ePswd <= "") Then
                    oLoginCreds = Login(frmLogin.eLoginModes.eUserPswd, "Enter Proxy Login", "", "")
                Else
                    oLoginCreds.Cancelled = False
                    oLoginCreds.User = eUser
                    oLoginCreds.Pswd = ePswd
                End If

                If Not oLoginCreds.Cancelled Then

                    udtProxy.User = oLoginCreds.User
                    udtProxy.Pswd = oLoginCreds.Pswd

                Else

                    GLOB.AxLentAdmin.Errors.Item("PROXY_AUTHENTICATION_CANCELLED").RaiseMe()

                End If

            ' With NO, or any other value, the user and password in the structure are left as they
            ' were.
            Case "NO"

        End Select


    End Function

    ''' <summary>
    ''' Data is trimmed first, so whitespace alone counts as empty, e.g. "  " yields the server
    ''' message; only Code "CLIENT" selects the client message.
    ''' </summary>
    Public Function MapToUnknownError(ByVal Data As String, Optional ByVal Code As String = "") As String

        On Error Resume Next

        Data = Trim(Data)

        If Len(Data) <= 0 Then

            If (Code = "CLIENT") Then
                Return NO_CLIENT_ERROR_AVALIABLE
            Else
                Return NO_SERVER_ERROR_AVALIABLE
            End If

        Else
            Return Data
        End If

    End Function

End Module


Class PLINETExtensions
  ''' <summary>
  ''' Held WithEvents so its Cancelled and Complete events can shut it down.
  ''' </summary>
  Private WithEvents moISFTP As PLCOMMS

  Private Sub ForceFTPShutdown()

    moISFTP.ShutDown()
    moISFTP = Nothing

  End Sub

  Private Sub moISFTP_Cancelled() Handles moISFTP.Cancelled

    ForceFTPShutdown()

  End Sub

  ''' <summary>
  ''' A failed transfer is not shut down here; the next HTTPExec call disposes of it instead.
  ''' </summary>
  Private Sub moISFTP_Complete(ByVal Success As Boolean) Handles moISFTP.Complete

    If Success Then
      ForceFTPShutdown()
    End If

  End Sub

  Public Function HTTPExec(ByVal HTTPRequest As String, Optional ByVal Timeout As Integer = 300, Optional ByVal PostString As String = "", Optional ByVal FetchMode As InetCtlsObjects.DataTypeConstants = InetCtlsObjects.DataTypeConstants.icString) As Object

    ' Any earlier transfer is shut down first so one instance never runs two requests.
    If moISFTP IsNot Nothing Then
      moISFTP.ShutDown()
      moISFTP = Nothing
    End If

    moISFTP = New PLINET.PLCOMMS

    With moISFTP

      .FetchMode = FetchMode

      If gudtProxy.UseSettings Then

        ' Authentication is switched on only when a proxy user name is set.
        .AccessAuthenticate = IIf(gudtProxy.User > "", True, False)
        .AccessType = gudtProxy.AccestType
        .ProxyUserName = gudtProxy.User
        .ProxyPassword = gudtProxy.Pswd
        .SolutionID = 1

        If (gudtProxy.ProxyName > "") Then .NamedProxy = gudtProxy.ProxyName

      End If

      .Timeout = Timeout
      .Delays = 1
      .Interactive = True
      .FTPScript = HTTPRequest
      ' The response buffer is read right after Execute returns and becomes the function result.
      .Execute(False, PostString)
      HTTPExec = .HTTPResponseBuffer

    End With

  End Function

End Class
End Namespace
