Option Explicit

Imports PLLIB

Partial Public Class cLogin
    Private mlngTenantID As Integer
    Private mstrIntegratedProductName As String
    Private mstrIntegrationPartnerKey As String

    ''' <summary>
    ''' Shows the login dialog through modLogin.Login, with empty strings for the two trailing
    ''' arguments. It flattens the returned structure into a three-element array: index 0 is the
    ''' user, 1 is the password and 2 is the cancelled flag. Login reads the array by these
    ''' positions. With no declared return type, the result is an Object.
    ''' </summary>
    Private Function WrappedLogin(ByVal Mode As Integer, Optional ByVal Caption As String = "")
        Dim udtLoginCreds As modLogin.udtLoginCreds
        udtLoginCreds = modLogin.Login(Mode, Caption, "", "")
        WrappedLogin = New Object() {udtLoginCreds.User, udtLoginCreds.Pswd, udtLoginCreds.Cancelled}
    End Function

    ''' <summary>
    ''' Copies the three array slots into a CSession under the keys "User", "Pswd" and "Cancelled".
    ''' Every Authenticate method reads the session through these exact keys, so renaming a key here
    ''' would break them.
    ''' </summary>
    Private Function Login(ByVal Mode As Integer, Optional ByVal Caption As String = "") As CSession
        Dim arrCreds As Object = WrappedLogin(Mode, Caption)
        Login = New CSession
        Login.Item("User") = arrCreds(0)
        Login.Item("Pswd") = arrCreds(1)
        Login.Item("Cancelled") = arrCreds(2)
    End Function

    Public Enum eIxmerixLoginModes
        eUserPswd = 1
        ePasswordOnly
        eUserLocked
    End Enum

    ''' <summary>
    ''' Checks the dialog entries against the expected pair the caller supplies, without any
    ''' database lookup. The cancelled flag is never read, so the result depends only on whether
    ''' both strings match.
    ''' </summary>
    Public Function Authenticate( _
                    ByVal Mode As eIxmerixLoginModes, _
                    ByVal Caption As String, _
                    Optional ByVal ValidUser As String = "", Optional ByVal ValidPassword As String = "", _
                    Optional ByVal ThrowFailError As Boolean = False) As Boolean
        Dim oSession As CSession

        oSession = Login(Mode, Caption)
        With oSession
            ' VB "And" does not short-circuit, so both comparisons always run. Success needs both
            ' values to equal the expected ones, and with the defaults that means both must be
            ' empty.
            If .Item("User") = ValidUser And .Item("Pswd") = ValidPassword Then
                ' gstrLoggedInUser is the shared record of who is logged in. Every Authenticate
                ' method sets it on success and leaves it unchanged on failure.
                gstrLoggedInUser = ValidUser
                Authenticate = True
            Else
                Authenticate = False
                If ThrowFailError Then
                    ' Authenticate has already been set to False, but once the error is raised
                    ' that value never reaches the caller.
                    Err.Raise(vbObjectError, "CLogin", "Authentication failed.")
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' The method has three outcomes, not two: -1 when the dialog is cancelled, 0 when the lookup
    ''' fails and the login ID on success.
    ''' </summary>
    Public Function AuthenticateIxmerixLogin( _
                        ByVal Caption As String, _
                        Optional ByVal ThrowFailError As Boolean = False) As Integer
        'This function returns 0 on authentication failure and LOGIN_ID on success.
        Dim oSession As CSession
        Dim lngLoginID As Integer

        oSession = Login(eIxmerixLoginModes.eUserPswd, Caption)
        With oSession
            ' Cancellation is checked first, so no lookup runs with whatever the closed dialog
            ' returned.
            If .Item("Cancelled") Then
                'user cancelled the login dialog
                AuthenticateIxmerixLogin = -1
                ' Jumps to the end, skipping the lookup and leaving gstrLoggedInUser unchanged.
                GoTo ExitProc
            End If
            ' TenantID is -1 unless a caller sets it beforehand, as Class_Init shows.
            lngLoginID = GetLoginID(.Item("User"), .Item("Pswd"), eIxmerixWSLoginModes.WSLM_USERPSWD, TenantID)
            ' Any nonzero integer counts as True here, so success is decided by zero versus
            ' nonzero, not by sign.
            If lngLoginID Then
                gstrLoggedInUser = .Item("User")
                AuthenticateIxmerixLogin = lngLoginID
            Else
                AuthenticateIxmerixLogin = 0
                If ThrowFailError Then
                    Err.Raise(vbObjectError, "CLogin", "Authentication failed.")
                End If
            End If
        End With
ExitProc:
    End Function


    ''' <summary>
    ''' Needs no dialog. EvdaviaLogin uses it whenever a UserName is supplied.
    ''' </summary>
    Public Function AuthenticateIxmerixLoginStandardUnattended( _
                        ByVal User As String, _
                        ByVal Password As String, _
                        Optional ByVal ThrowFailError As Boolean = False) As Integer
        'This function returns 0 on authentication failure and LOGIN_ID on success.
        Dim lngLoginID As Integer

        lngLoginID = GetLoginID(User, Password, eIxmerixWSLoginModes.WSLM_USERPSWD, TenantID)
        If lngLoginID Then
            'User: ** Unattended Logon **
            AuthenticateIxmerixLoginStandardUnattended = lngLoginID
            gstrLoggedInUser = User
        Else
            AuthenticateIxmerixLoginStandardUnattended = 0
            If ThrowFailError Then
                Err.Raise(vbObjectError, "CLogin", "Authentication failed.")
            End If
        End If
    End Function

    Public Function AuthenticateIxmerixLoginSeed( _
                        ByVal WorkstationName As String, _
                        ByVal ParentProcID As Integer, _
                        ByVal ReportID As Integer, _
                        ByVal SeedExpiryLimit As Integer, _
                        Optional ByVal ThrowFailError As Boolean = False) As Integer
        Dim lngLoginID As Integer
        'login will usually be the workstations originator
        lngLoginID = GetLoginIDSeed(WorkstationName, ParentProcID, ReportID, SeedExpiryLimit, True)
        If lngLoginID Then
            'User: ** Unattended Logon **
            AuthenticateIxmerixLoginSeed = lngLoginID
            ' The display name is read from accesor.name by the returned ID, because the caller
            ' supplied no user name.
            gstrLoggedInUser = GData.GetDataValue("SELECT name FROM accesor WHERE id = " & lngLoginID)

        Else
            AuthenticateIxmerixLoginSeed = 0
            If ThrowFailError Then
                Err.Raise(vbObjectError, "CLogin", "Seed Authentication failed.")
            End If
        End If
    End Function


    Public Function AuthenticateIxmerixLoginWorkstation( _
                        ByVal WorkstationName As String, _
                        Optional ByVal ThrowFailError As Boolean = False) As Integer
        'This function returns 0 on authentication failure and LOGIN_ID on success.
        Dim lngLoginID As Integer
        ' The mode is passed as the literal 3 rather than an enum member, with an empty password,
        ' so the workstation name alone identifies the login.
        lngLoginID = GetLoginID(WorkstationName, "", 3, TenantID)
        If lngLoginID Then
            AuthenticateIxmerixLoginWorkstation = lngLoginID
            gstrLoggedInUser = WorkstationName
        Else
            AuthenticateIxmerixLoginWorkstation = 0
            If ThrowFailError Then
                Err.Raise(vbObjectError, "CLogin", "Workstation Authentication failed.")
            End If
        End If
    End Function


    Public Function AuthenticateIxmerixLoginIntegrated( _
                        ByVal OSUserName As String, _
                        Optional ByVal ThrowFailError As Boolean = False) As Integer
        'This function returns 0 on authentication failure and LOGIN_ID on success.
        Dim lngLoginID As Integer
        ' Only the OS user name is passed. The password is always empty in this mode.
        lngLoginID = GetLoginID(OSUserName, "", eIxmerixWSLoginModes.WSLM_INTEGRATED_OS, TenantID)

        If lngLoginID Then
            AuthenticateIxmerixLoginIntegrated = lngLoginID
            gstrLoggedInUser = OSUserName
        Else
            AuthenticateIxmerixLoginIntegrated = 0
            If ThrowFailError Then
                Err.Raise(vbObjectError, "CLogin", "Integrated OS Authentication failed.")
            End If
        End If
    End Function

    ''' <summary>
    ''' On success the result is a two-element array of name and pswd. If no row has the ID, it
    ''' stays DBNull.Value.
    ''' </summary>
    Public Function GetLoginDetails( _
                ByVal LoginID As Integer) As Object
        'This function returns the login name and password for the provided login ID.
        'The function returns Null on failure.
        Dim strSQL As String
        Dim rsAccessor As ADOR.Recordset
        Dim varLoginDetails As Object
        varLoginDetails = DBNull.Value
        strSQL = "SELECT * FROM accesor " _
                    & "WHERE id = " & LoginID
        rsAccessor = GData.GetDataRecordset(strSQL)
        With rsAccessor
            ' EOF and BOF are both true only for an empty recordset, so this branch runs when the
            ' ID exists.
            If Not (.EOF And .BOF) Then
                varLoginDetails = New Object(1) {}
                varLoginDetails(0) = .Fields("name").Value
                varLoginDetails(1) = .Fields("pswd").Value
            End If
            ' The recordset is closed only if it is open, in both the found and not-found cases.
            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
        End With
        GetLoginDetails = varLoginDetails

    End Function


    ''' <summary>
    ''' The result is left unassigned when no row matches, so the caller gets Nothing. Each found
    ''' line is tab-aligned and followed by a blank line, for example "Login ID : &lt;tab&gt;42"
    ''' then two line breaks, then the Name line.
    ''' </summary>
    Public Function GetLoginDescription( _
                    ByVal LoginID As Integer) As Object
        'This function returns a description of the login for the provided login ID.
        'The function returns Nothing on failure.
        Dim strSQL As String
        Dim rsAccessor As ADOR.Recordset
        ' strRetDesc starts as Nothing. Concatenating onto it yields a string, so the first append
        ' needs no initialisation.
        Dim strRetDesc As String

        strSQL = "SELECT * FROM accesor " _
                    & "WHERE id = " & LoginID
        rsAccessor = GData.GetDataRecordset(strSQL)
        With rsAccessor
            If Not (.EOF And .BOF) Then
                strRetDesc = strRetDesc & "Login ID : " & vbTab & .Fields("ID").Value & vbCrLf & vbCrLf
                strRetDesc = strRetDesc & "Name : " & vbTab & vbTab & .Fields("name").Value & vbCrLf & vbCrLf

                strRetDesc = strRetDesc & "Login Type : " & vbTab _
                            & modSecurityEnums.IxmerixWSLoginModeDescription(.Fields("type_id").Value) _
                            & vbCrLf & vbCrLf

                GetLoginDescription = strRetDesc
            End If
            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
        End With
    End Function

    ''' <summary>
    ''' Reads the workstation's own login mode from licence, doubling single quotes in the name. It
    ''' falls back to the master default when no row or no value exists.
    ''' </summary>
    Public Function GetAlcWSLoginMode( _
                    ByVal WSName As String) As Integer
        Dim strSQL As String
        Dim varLoginMode As Object

        strSQL = "SELECT login_mode FROM licence " _
            & "WHERE name = '" & Replace(WSName, "'", "''") & "'"
        varLoginMode = GData.GetDataValue(strSQL)
        ' IsNothing covers a missing row and IsDBNull covers a null column. "Or" evaluates both.
        If IsNothing(varLoginMode) Or IsDBNull(varLoginMode) Then
            'default to master setting
            varLoginMode = GetAlcDefaultLoginMode()
            GetAlcWSLoginMode = varLoginMode
        Else
            GetAlcWSLoginMode = varLoginMode
        End If
    End Function

    ''' <summary>
    ''' 0 means no mode is configured. EvdaviaLogin treats 0 as "decide from the arguments or ask
    ''' the user".
    ''' </summary>
    Public Function GetAlcDefaultLoginMode() As Integer
        Dim strSQL As String
        Dim varLoginMode As Object
        strSQL = "SELECT def_login_mode  FROM master"
        varLoginMode = GData.GetDataValue(strSQL)
        If IsNothing(varLoginMode) Or IsDBNull(varLoginMode) Then
            GetAlcDefaultLoginMode = 0
        Else
            GetAlcDefaultLoginMode = varLoginMode
        End If
    End Function

    ''' <summary>
    ''' The mode is resolved in this order: the licence row, then the master default, then the
    ''' supplied UserName, then the unattended check, then a user choice. The result is -1 when no
    ''' mode is chosen or the dialog is cancelled, 0 on failure and the ID otherwise. A missing role
    ''' membership raises an error instead.
    ''' </summary>
    Public Function EvdaviaLogin( _
                        ByVal WSName As String, _
                        ByVal OSUserName As String, _
                        ByVal Unattended As Boolean, _
                        Optional ByVal UserName As String = "", _
                        Optional ByVal Password As String = "") As Integer
        'This one-stop function may be called to facilitate login to Evdavia.
        'It makes a decision whether to present the login dialog to the user
        'on the Workstation.
        'If the Login to Evdavia fails, then it throws an Error.
        'Returns Login ID (>0) on Success and (0) on Failure.
        Dim lngLoginID As Integer
        Dim eLoginMode As eIxmerixWSLoginModes
        Dim intOption As Integer
        Dim intLoginID As Integer
        Dim intRoleMembershipCount As Integer


        eLoginMode = GetAlcWSLoginMode(WSName)
        If eLoginMode = 0 Then
            If UserName > "" Then
                eLoginMode = eIxmerixWSLoginModes.WSLM_USERPSWD
            Else
                ' With no configured mode and no user name, an unattended call cannot prompt, so
                ' it returns 0.
                If Unattended Then
                    EvdaviaLogin = 0
                    Exit Function
                Else
                    intOption = UserSelectOption( _
                                    modLogin.IxmerixWSLoginModeIDs(True), _
                                    modLogin.IxmerixWSLoginModeDescs(True), _
                                    "Select Login Method", "", "", "OK", "Cancel")

                    ' Whatever the selection returns becomes the mode. A value of zero or below is
                    ' treated below as no choice and gives -1.
                    eLoginMode = intOption
                End If
            End If
        End If

        If eLoginMode <= 0 Then
            EvdaviaLogin = -1
            Exit Function
        Else
            ' A mode matching no Case leaves lngLoginID at 0, so the call ends up returning 0.
            Select Case eLoginMode
                Case eIxmerixWSLoginModes.WSLM_USERPSWD
                    If UserName > "" Then
                        lngLoginID = AuthenticateIxmerixLoginStandardUnattended(UserName, Password, _
                                                                False)
                    Else
                        If Unattended Then
                            lngLoginID = 0
                        Else
                            lngLoginID = AuthenticateIxmerixLogin("User Login", False)
                        End If
                    End If

                Case eIxmerixWSLoginModes.WSLM_INTEGRATED_OS
                    lngLoginID = AuthenticateIxmerixLoginIntegrated(OSUserName, _
                                                                                    False)
                Case eIxmerixWSLoginModes.WSLM_WORKSTATION
                    lngLoginID = AuthenticateIxmerixLoginWorkstation(WSName, False)
            End Select

            If lngLoginID > 0 Then
                'assume that login_id is OK
                intRoleMembershipCount = GetRoleMemberShipCount(lngLoginID)
                ' CBool converted back to Integer gives -1 for True and 0 for False. Only the
                ' nonzero test that follows matters.
                intLoginID = CBool(intRoleMembershipCount > 0)
                If intLoginID Then
                    EvdaviaLogin = lngLoginID
                Else
                    EvdaviaLogin = 0
                    ' The partner key only chooses which error text is raised. Both texts get
                    ' mstrIntegratedProductName, which is "Evdavia" unless set.
                    If IsSimplyAccounting() Then
                        GLOB.AXLentAdmin.Errors("NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING").RaiseMe(New Object() {mstrIntegratedProductName})
                    Else
                        GLOB.AXLentAdmin.Errors("NO_ROLE_MEMBERSHIP").RaiseMe(New Object() {mstrIntegratedProductName})
                    End If
                End If
            Else
                ' Passes 0 or -1 through. -1 comes from a cancelled dialog in
                ' AuthenticateIxmerixLogin.
                EvdaviaLogin = lngLoginID
            End If

        End If

    End Function

    ''' <summary>
    ''' Passed to GetLoginID by the user/password, workstation and integrated methods. The default
    ''' is -1.
    ''' </summary>
    Public Property TenantID() As Integer
        Get
            TenantID = mlngTenantID
        End Get
        Set(ByVal value As Integer)
            mlngTenantID = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only. It is read only inside the class, as the argument to the role-membership errors.
    ''' </summary>
    Public WriteOnly Property IntegratedProductName() As String
        Set(ByVal value As String)
            mstrIntegratedProductName = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only. It is read only by IsSimplyAccounting.
    ''' </summary>
    Public WriteOnly Property IntegrationPartnerKey() As String
        Set(ByVal value As String)
            mstrIntegrationPartnerKey = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the defaults. The constructor calls it, so every instance starts with TenantID -1, the
    ''' product name "Evdavia" and an empty partner key.
    ''' </summary>
    Private Sub Class_Init()
        mlngTenantID = -1 'indicate standalone environment by default
        mstrIntegratedProductName = "Evdavia"
        mstrIntegrationPartnerKey = ""
    End Sub

    Public Sub New()
        Class_Init()
    End Sub

    Private Function IsSimplyAccounting() As Boolean
        ' Only an exact match of the stored key with this fixed string gives True. The empty
        ' default gives False.
        IsSimplyAccounting = CBool(mstrIntegrationPartnerKey = "5c5db6ec-033c-493c-b9ae-ba6f69d68be8")
    End Function

End Class
