#Region "Imports"

Imports Microsoft.VisualBasic.Compatibility
Imports CXLentReport.IxsaNixReportNS
Imports PLLIB.PLSecureLib
Imports PLLIB.IxsaNixAllaRixBI
Imports PLLIB.IxsaNixSolution

#End Region

''   GSECURER = GENERIC security assert interface
''   FOR MOST GENERIC SECURITY CHECKS - EG - Connection, Field, Table
''   USE THIS SECURER
''
''
Module modSecure
#Region "Module-level Declarations"
   '*****************************************************************************
   '*************************  GLOBAL DECLARATIONS  *****************************
   '*****************************************************************************

#Region "security assertion interfaces"

   ''' <summary>
   ''' Holds the report-access securer, which SecurityChecks assigns in Client, shortcut and PipFile
   ''' modes when security is on. Otherwise it keeps whatever value it already had, which is Nothing
   ''' if it was never set. SecurityAssertionACE and SecurityAssertionFCE skip a Nothing enforcer,
   ''' so an unset securer turns checks into no-ops.
   ''' </summary>
   Public GSECURER_REP As PLLIB.ISecurityAssert
   ''' <summary>
   ''' Holds the field-access securer, assigned in the same launch modes as GSECURER_REP.
   ''' </summary>
   Public GSECURER_FLD As PLLIB.ISecurityAssert
   ''' <summary>
   ''' SecurityChecks fills this from eAdminAccessMode in Admin mode and from eConfigAccessMode in
   ''' the Client, shortcut and PipFile modes, so its meaning depends on the launch mode.
   ''' </summary>
   Public GSECURER_CON As PLLIB.ISecurityAssert
   ''' <summary>
   ''' SecurityChecks fills this from eAdminMode in Admin mode and from eCategoryAccessMode in the
   ''' client-style modes.
   ''' </summary>
   Public GSECURER_CNT As PLLIB.ISecurityAssert
   ''' <summary>
   ''' SecurityChecks fills this from the admin or the access variant of the report-output-type
   ''' securer, depending on the launch mode.
   ''' </summary>
   Public GSECURER_ROT As PLLIB.ISecurityAssert
   ''' <summary>
   ''' SecurityChecks assigns this only in Admin mode, from the chart manager securer.
   ''' </summary>
   Public GSECURER_CTP As PLLIB.ISecurityAssert
   Private Const LOGIN_SEED_EXPIRY As Int32 = 500
#End Region


#Region "Constants"
   ''' <summary>
   ''' AssertCanDirectLaunch uses this as the middle part of the expected direct-launch password,
   ''' placed between two values derived from the session SolutionID.
   ''' </summary>
   Private Const DIRECT_LAUNCH_PASSWORD As String = "<DIRECT_LAUNCH_SECRET>"
#End Region

   Private Enum eIxmerixLoginModes As Integer
      eUserPswd = 1
      ePasswordOnly = 2
      eUserLocked = 3
   End Enum
   ''' <summary>
   ''' Licence levels that WSAccessLevel resolves and that the Assert routines test.
   ''' AuthLevelDescription has text only for PR1, Std, Web and RMNG.
   ''' </summary>
   Public Enum eLicenseType As Integer
      eStdLicense = 0
      ePR1License = 1
      eWebLicense = 2
      eDisabledLicense = 3
      eRMNGLicense = 4
      ' no licence at all: no workstation level equals it, so the mode check always runs
      eNone = -1
   End Enum


#Region "Globals"
#End Region

   '*****************************************************************************
   '*************************  PROCEDURES/FUNCTIONS  ****************************
   '*****************************************************************************

#End Region

   '*****************************************************************
   '* Procedure: IsSecurityOn
   '* Type: Function
   '* Module: modSecure
   '* Description: Check if Security has been enabled derectly on  master table
   '*****************************************************************
   Public Function IsSecurityOn(Optional ByVal ReportRequestMode As Boolean = False) As Boolean

      ' Starts False and becomes True only inside the guarded block, so any early failure reports
      ' security as off.
      Dim blnReturn As Boolean
      Dim intIsOn As Integer
      Dim strMasterPswd As String

      ' Any failure in the query or the session write jumps to ErrLabel, where one specific error
      ' number is swallowed and every other error is re-raised.
      On Error GoTo ErrLabel

      Dim rsMaster As ADODB.Recordset

      blnReturn = False
      ' LOCALERR is fixed at 1, so the block below always executes.
      Dim LOCALERR As Integer = 1

      If LOCALERR > 0 Then

         ' The MAX aggregates collapse the master table into a single row. On an empty table that
         ' row holds NULLs, which MapNull turns into 0 and "".
         rsMaster = GData.GetDataRecordset("SELECT MAX(security_on) AS ison, MAX(pswd) AS master_password FROM master")
         With rsMaster
            ' EOF and BOF are both true only for an empty recordset. In that case intIsOn keeps
            ' its default of 0 and security stays off.
            If Not (.EOF And .BOF) Then
               intIsOn = MapNull(.Fields("ison").Value, 0)
               strMasterPswd = MapNull(.Fields("master_password").Value, "")
            End If
            ' Closes the recordset only if it is still open, so a recordset the provider has
            ' already closed raises no error here.
            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
         End With
         rsMaster = Nothing

         'BICORE 9.2+ SECURITY IS OFF BY DEFAULT.
         If intIsOn <> 0 And GetSecurityParadigm() <> CXLentReport.eSecurityModel.eWebReportingSecurity _
         Or intIsOn <> 0 And GetSecurityParadigm() = CXLentReport.eSecurityModel.eWebReportingSecurity And ReportRequestMode Then

            ' Reached when security_on is non-zero and either the paradigm is not web-reporting,
            ' or it is and the caller passed ReportRequestMode. For example, security_on=1 with
            ' the web paradigm and ReportRequestMode False leaves security off. The master
            ' password is cached so that LogOnMaster can authenticate against it later.
            GSesh.Item("MasterPswd") = strMasterPswd
            blnReturn = True

         End If

      End If

      ' Returns the flag on the normal path. The error path below sets the result separately.
      IsSecurityOn = blnReturn

      Exit Function
ErrLabel:
      ' Records the error details before deciding whether to swallow or re-raise them. Both
      ' branches then pop the entry so the error stack stays balanced.
      PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))

      ' This one error number is treated as "security not configured": it is cleared and the
      ' function returns False instead of raising.
      If Err.Number = -2147217865 Then
         blnReturn = False
         PopError(CError.RaiseActions.eClearNoRaise)
      Else
         PopError(CError.RaiseActions.eRaiseAndClear)
      End If

      IsSecurityOn = blnReturn

   End Function

   ''' <summary>
   ''' Chooses the security model. If the SecurityUserLevels feature is unsupported, the result is
   ''' always advanced security. Under BICore the integrator's UseUserLevelSecurityMode flag decides
   ''' between the two models. Otherwise the value stored in the master table is used. IsSecurityOn
   ''' calls this inside its condition, and SecurityChecks stores its result in the session.
   ''' </summary>
   Public Function GetSecurityParadigm() As CXLentReport.eSecurityModel
      '-- determines which security checking mechanism to use
      '-- the security mechanism is a function of the integration and version and( in the case of standalone BICORE) the security mode
      '-- the security mode is stored in the MASTER table

      If FeatureSupported(BFF.jalleLixFeature.SecurityUserLevels) Then

         If IsBICore() Then

            If GIntegrator.FeatureSupport.UseUserLevelSecurityMode Then
               Return CXLentReport.eSecurityModel.eUserLevelSecurity
            Else
               Return CXLentReport.eSecurityModel.eAdvancedSecurity
            End If

         Else

            ' MAX returns a single value. A NULL, from an empty table or an unset column, falls
            ' back to advanced security.
            Return MapNull(GData.GetDataValue("SELECT MAX([security_paradigm]) FROM [master]"), CXLentReport.eSecurityModel.eAdvancedSecurity)

         End If

      Else

         Return CXLentReport.eSecurityModel.eAdvancedSecurity

      End If

   End Function

   ''' <summary>
   ''' Prompts only for the master password, checked against the MasterPswd value that IsSecurityOn
   ''' caches. IsSecurityOn must therefore have run with security on before this call, and
   ''' SecurityChecks ensures that for eSecurityManager mode. When the session flag is off, the
   ''' function returns True without prompting.
   ''' </summary>
   Public Function LogOnMaster() As Boolean
      '*****************************************************************
      '* Procedure: LogonMaster
      '* Type: Function
      '* Module: modSecure
      '* Description: Logon to the security master
      '*****************************************************************

      If GSesh.Item("IsSecurityOn") Then

         Dim oLogin As New PLPLUGD.cLogin()
         ' Password-only mode with an empty user name. The dialog label comes from the
         ' MASTER_LOGON resource.
         Dim blnLoggedOn As Boolean = oLogin.Authenticate(PLPLUGD.cLogin.eIxmerixLoginModes.ePasswordOnly, _
             GLOB.AXLentAdmin.GetLabel("MASTER_LOGON", Nothing), "", CStr(GSesh.Item("MasterPswd")), False)

         LogOnMaster = blnLoggedOn
         If Not blnLoggedOn Then
            ' The return value is set to False before the error is raised, so a caller that
            ' handles the error still sees the failure.
            GLOB.AXLentAdmin.Errors("LOGON_FAILED").RaiseMe()
         End If

      Else

         LogOnMaster = True

      End If

   End Function
   ''' <summary>
   ''' Logs on through cLogin and returns its login ID. A positive ID means success and fills the
   ''' session login details and credentials. 0 raises a failure error whose wording depends on
   ''' whether a user name was given and on AutoGetPasswordMode. -1 raises LOGON_CANCELLED. Any
   ''' other value is returned without an error. When the IsSecurityOn session flag is off, the
   ''' function returns 0 and no login takes place.
   ''' </summary>
   Public Function LogOnUser(Optional ByVal User As String = "", _
                             Optional ByVal Password As String = "", _
                             Optional ByVal Unattended As Boolean = False, _
                             Optional ByVal LaunchModeChecks As Integer = -1, _
                             Optional ByVal AutoGetPasswordMode As Boolean = False) As Integer
      '*****************************************************************
      '* Procedure: LogonUser
      '* Type: Function
      '* Module: modSecure
      '* Description: Logon as a user
      '*****************************************************************

      If GSesh.Item("IsSecurityOn") Then
         Dim lngLoginID As Integer
         Dim oLogin As PLPLUGD.cLogin
         Dim IxsaNixDetails As PLLIB.ISnapDetails
         Dim vntLoginState As Object
         ' GetTenantID returning -1 means no tenant. The login object's TenantID is assigned only
         ' for a real tenant.
         Dim intTenantID As Integer = GetTenantID()
         ' The security master is configured through its ISnapDetails interface with the
         ' connection string and, under BICore, the session culture code. plSec is then released,
         ' while IxsaNixDetails keeps its own reference until a result branch clears it.
         Dim plSec As New PLPLUGD.PLSecMaster
         IxsaNixDetails = plSec
         IxsaNixDetails.ConnectionString = SVDConn()
         If IsBICore() Then
            plSec.Culturecode = CStr(GSesh.Item("@LANGCODE@"))
         End If
         plSec = Nothing

         oLogin = New PLPLUGD.cLogin()
         If intTenantID <> -1 Then oLogin.TenantID = intTenantID

         'BICORE 9.5+
         TrySetLogonObjectProperties(oLogin)

         ' Three call shapes are used. An explicit Unattended passes True along with the given
         ' credentials. A non-empty User passes the global unattended flag with the credentials.
         ' Otherwise empty credentials are passed. For example, User="" and Unattended=False take
         ' the last branch.
         If Unattended Then
            lngLoginID = oLogin.EvdaviaLogin(GetWorkstationName(), GetOSUserName(), Unattended, User, Password)
         ElseIf User > "" Then
            lngLoginID = oLogin.EvdaviaLogin(GetWorkstationName(), GetOSUserName(), gblnUnattendedExec, User, Password)
         Else
            lngLoginID = oLogin.EvdaviaLogin(GetWorkstationName(), GetOSUserName(), gblnUnattendedExec, "", "")
         End If

         LogOnUser = lngLoginID
         ' On success, the login description and the resolved user and password are kept in the
         ' session. LogOnUserRetrieveSeed later reuses @LOGON_USER@ and @LOGON_PASSWORD@ for its
         ' manual fallback.
         If lngLoginID > 0 Then
            GSesh.Item("LoginDetails") = oLogin.GetLoginDescription(lngLoginID)
            ' GetLoginDetails is expected to return a two-element array of user and password. When
            ' it does not return an array, the session credentials are left unchanged.
            vntLoginState = GetLoginDetails(lngLoginID)
            If IsArray(vntLoginState) Then
               GSesh.Item("@LOGON_USER@") = vntLoginState(0)
               GSesh.Item("@LOGON_PASSWORD@") = vntLoginState(1)
            End If
            oLogin = Nothing
            IxsaNixDetails = Nothing

         ElseIf lngLoginID = 0 Then
            ' ID 0 means authentication failed.
            oLogin = Nothing
            IxsaNixDetails = Nothing
            If User > "" Then
               ' Auto-get mode uses its own error text, because the password came from the accesor
               ' table rather than from the user.
               If AutoGetPasswordMode Then
                  GLOB.AXLentAdmin.Errors("LOGON_FAILED_FOR_USER_WITH_AUTO_GET").RaiseMe(User)
               Else
                  GLOB.AXLentAdmin.Errors("LOGON_FAILED_FOR_USER").RaiseMe(User)
               End If
            Else
               GLOB.AXLentAdmin.Errors("LOGON_FAILED").RaiseMe()
            End If
         ElseIf lngLoginID = -1 Then
            ' ID -1 means the user cancelled the login dialog.
            oLogin = Nothing
            IxsaNixDetails = Nothing
            GLOB.AXLentAdmin.Errors("LOGON_CANCELLED").RaiseMe()

         End If

      Else
         ' Callers store this 0 as the session LoginID when security is off.
         LogOnUser = 0
      End If
   End Function

   ''' <summary>
   ''' Handles shortcut launches. Attended runs authenticate with a login seed keyed on workstation,
   ''' parent task ID and report ID, and expire it after the session LOGIN_SEED_EXPIRY value.
   ''' CreateShellLoginSeed writes lseed rows holding that same workstation, parent process and
   ''' report data. Unattended runs go through EvdaviaLogin with empty credentials. Only a result of
   ''' 0 triggers the fallback or an error. Any other ID, including negatives, is returned as it is.
   ''' </summary>
   Public Function LogOnUserRetrieveSeed(ByVal ReportID As Integer, Optional AttemptManualLogonIfFail As Boolean = False) As Integer
      '*****************************************************************
      '* Procedure: LogonUserRetrieveSeed
      '* Type: Function
      '* Module: modSecure
      '* Description: Logon as a user
      '*****************************************************************
      Dim lngLoginID As Integer
      ' The security master is configured before the security-on test, so this setup happens even
      ' when security is off.
      Dim IxsaNixDetails As PLLIB.ISnapDetails
      Dim plSec As New PLPLUGD.PLSecMaster
      IxsaNixDetails = plSec
      IxsaNixDetails.ConnectionString = SVDConn()

      If IsBICore() Then
         plSec.Culturecode = CStr(GSesh.Item("@LANGCODE@"))
      End If
      plSec = Nothing
      If GSesh.Item("IsSecurityOn") Then

         Dim oLogin As PLPLUGD.cLogin
         oLogin = New PLPLUGD.cLogin()

         'BICORE 9.5+
         TrySetLogonObjectProperties(oLogin)
         ' In unattended execution there is no parent process to seed from, so a plain login with
         ' empty credentials is used instead.
         If gblnUnattendedExec Then
            lngLoginID = oLogin.EvdaviaLogin(GetWorkstationName(), GetOSUserName(), gblnUnattendedExec, "", "")
         Else
            lngLoginID = oLogin.AuthenticateIxmerixLoginSeed(GetWorkstationName(), _
                                                          glngParentAppTaskID, _
                                                          ReportID, _
                                                          CInt(GSesh.Item("LOGIN_SEED_EXPIRY")), False)
         End If


         LogOnUserRetrieveSeed = lngLoginID

         If lngLoginID = 0 Then

            ' The fallback runs LogOnUser with the credentials already in the session, not an
            ' empty prompt.
            If AttemptManualLogonIfFail Then
               ' so try logging in via password prompt
               lngLoginID = LogOnUser(GSesh.Item("@LOGON_USER@"), GSesh.Item("@LOGON_PASSWORD@"), False, -1, False)
               ' A non-zero result from the fallback replaces the failed seed result as the return
               ' value.
               If lngLoginID <> 0 Then
                  LogOnUserRetrieveSeed = lngLoginID
               Else
                  GLOB.AXLentAdmin.Errors("LOGON_FAILED").RaiseMe()
               End If

            Else
               GLOB.AXLentAdmin.Errors("LOGON_FAILED").RaiseMe()
            End If

         End If

      Else

         ' Returns 0 when security is off, matching LogOnUser.
         LogOnUserRetrieveSeed = 0

      End If

      ' Releases the reference that has kept the security master configured throughout the login.
      IxsaNixDetails = Nothing

   End Function
   ''' <summary>
   ''' Resolves the licence level for this workstation or user. When the SecurityOn feature is
   ''' unsupported, the result is always Std. In free-licence mode during the trial, the workstation
   ''' in the earliest licence row gets RMNG and every other workstation gets Disabled. Outside the
   ''' trial, free mode reads this workstation's lic_type row, defaulting to RMNG. Under
   ''' core-integrated licensing the user is auto-licensed first and then read back. Otherwise this
   ''' workstation's lic_type row is read, defaulting to Std.
   ''' </summary>
   Public Function WSAccessLevel() As Integer
      Dim strWSName As String
      Dim blnSecurityOn As Boolean = FeatureSupported(BFF.jalleLixFeature.SecurityOn)
      Dim lngAccessLevel As eLicenseType
      Dim oRaltazaLicence As New CAllaRixBILicence

      'if nothing afterwards... assign standard licence
      'NOTE - used to enforce standard/readonly permissions

      If blnSecurityOn Then

         strWSName = GetWorkstationName()

         'Just go ahead with what is already licensed
         If IsRaltazaBIProduct() And GSesh.Item("RaltazaFreeLicenseMode") Then

            If gblnInFreeLicenseTrialMode Then

               'limited trial is a RMNG license

               '-- if we are in free mode, it is the first workstation that can launch a report
               'manager license

               If MapNull(GData.GetDataValue("SELECT TOP 1 name FROM licence ORDER BY id"), "") = GetWorkstationName() Then
                  lngAccessLevel = eLicenseType.eRMNGLicense
               Else
                  lngAccessLevel = eLicenseType.eDisabledLicense
               End If

            Else
               ' Single quotes in the workstation name are doubled so the string literal stays
               ' intact. A missing row defaults to RMNG in this branch.
               lngAccessLevel = MapNull(GData.GetDataValue("SELECT TOP 1 lic_type FROM licence WHERE name = '" & Replace(strWSName, "'", "''") & "';"), eLicenseType.eRMNGLicense)
            End If

         Else

            If UsingCoreIntegratedLicensing() Then

               ' AUTO-LICENCING (NEW WAY / BICORE)

               oRaltazaLicence.TryAutoLicenceUserForLaunchMode(GetCurrentRaltazaUser(), CType(GSesh.Item("LaunchMode"), eRunMode))
               lngAccessLevel = oRaltazaLicence.GetUserLicence(GetCurrentRaltazaUser())
               oRaltazaLicence = Nothing

            Else

               ' AUTO-LICENCING (OLD WAY / BICORE / BX30->BX42)

               lngAccessLevel = MapNull(GData.GetDataValue("SELECT TOP 1 lic_type FROM licence WHERE name = '" & Replace(strWSName, "'", "''") & "';"), eLicenseType.eStdLicense)

            End If

         End If

      Else

         lngAccessLevel = eLicenseType.eStdLicense

      End If

      Return lngAccessLevel

   End Function
   ''' <summary>
   ''' Raises an error when the resolved licence level does not permit the launch mode. AuthLevel is
   ''' ByVal, so the trial override below changes only this call's copy. Core-integrated licensing
   ''' hands the decision to AssertRALTAZAModeAuthorisation. Otherwise a local mode matrix runs,
   ''' followed by feature licence checks, a free-mode check and the free-mode expiry check.
   ''' </summary>
   Public Sub AssertModeAuthorisation(ByVal LaunchMode As eRunMode, ByVal AuthLevel As eLicenseType)

      '*****************************************************************
      '* Procedure: AssertModeAuthorisation
      '* Type: Sub
      '* Module: modSecure
      '* Description: Assert that the resolved licence level is appropriate
      '*              for the mode being run.
      '**********************************************************************************************************
      '* Notes...
      '**********************************************************************************************************
      '* Security and Licencing can be... ON/OFF (GSecurityOn)
      '*                                  WS Licence Check  (AutoLicenceWorkstations)
      '*
      '**********************************************************************************************************

      Dim strWSName As String
      Dim intDaysRemain As Integer
      Dim blnInFreeModeReRun As Boolean

      If IsBICore() Then

         ' The trial path applies only to BICore when the level is Disabled and the mode is
         ' interactive: Client, Admin, ActiveX or ShortCut.
         If AuthLevel = eLicenseType.eDisabledLicense And (LaunchMode = eRunMode.eClient _
            Or LaunchMode = eRunMode.eAdmin Or LaunchMode = eRunMode.eActiveX _
            Or LaunchMode = eRunMode.eShortCut) Then

            ' Evaluation use is considered only when no report manager licences and no
            ' administrator tool licence exist, and a trial period is configured.
            If GIntegrator.Licensing.ReportManagerLicenses = 0 And Not GIntegrator.Licensing.AdministratorToolLicensed Then
               'Check for Evaluation Use first....
               If GIntegrator.Licensing.TrialMechanismDays > 0 Then

                  intDaysRemain = Timebomb(eLicenseLevel.eTrial, False, "", False, -1)
                  ' While trial days remain, the level is raised to Std and the integrated
                  ' assertion is skipped. Zero or negative days raise the expiry error. For
                  ' example, 5 days left stores 5 in TimeBombDaysLeft and lets the launch
                  ' continue.
                  If intDaysRemain > 0 Then
                     AuthLevel = eLicenseType.eStdLicense
                     blnInFreeModeReRun = True
                     GSesh.Item("TimeBombDaysLeft") = intDaysRemain
                  Else
                     GLOB.AXLentAdmin.Errors("INTEGRATED_EVAL_LICENSE_EXPIRED").RaiseMe()

                  End If

               End If

            End If

         End If

      End If

      ' UsingCoreIntegratedLicensing chooses between the integrated licence assertion and the
      ' local mode matrix below.
      If UsingCoreIntegratedLicensing() Then

         'BICORE 8.3+ (Integrated)
         'BICORE 9.0+ (Standalone)

         ' BICORE 8.3 - 8.4a now will attempt to licence the user if there is no licence
         ' assigned. A level based on the mode of launch and the number of
         ' licences of each kind available
         ' This test acts like a transaction - in that, a failure in acquiring a
         ' licence will prevent the report running, as intended

         'ensure the user is licensed
         If Not blnInFreeModeReRun Then
            AssertRALTAZAModeAuthorisation(LaunchMode, AuthLevel)
         End If

      Else

         ' RUNS IF... (1)integrated with RALTAZA prior to 55A 
         '         OR (2)Sage Raltaza BI >= 55A  (which will permit 55A - 60A installations to run)
         '         OR (3)BICORE

         '-- OLD FASHION LICENSING (AUTO-LICENSING, LAUNCH MODE DEPENDANT)

         strWSName = GetWorkstationName()
         ' A web-server launch with IsEvolutionBICProduct and a registered request server bypasses
         ' the mode matrix entirely. The feature and free-mode checks after it still run.
         If LaunchMode = eRunMode.eWebServer And IsEvolutionBICProduct() And GSesh.Item("RequestServerRegistered") Then

         Else

            ' Rejected combinations are PR1 in Client or WebServer, PR1 or Std in WebServer, and
            ' PR1 or RMNG in Admin, WebServer or OLAP. For example, RMNG launching Admin is
            ' rejected, while RMNG launching Client passes.
            If (AuthLevel = eLicenseType.ePR1License And IsIn(New Object() {eRunMode.eClient, eRunMode.eWebServer}, LaunchMode)) Or _
               (IsIn(New Object() {eLicenseType.ePR1License, eLicenseType.eStdLicense}, AuthLevel) And IsIn(New Object() {eRunMode.eWebServer}, LaunchMode)) Or _
               (IsIn(New Object() {eLicenseType.ePR1License, eLicenseType.eRMNGLicense}, AuthLevel) And IsIn(New Object() {eRunMode.eAdmin, eRunMode.eWebServer, eRunMode.eOLAP}, LaunchMode)) Then

               GLOB.AXLentAdmin.Errors("UNAUTHORISED_MODE").RaiseMe(LaunchModeDescription(LaunchMode), strWSName, AuthLevelDescription(AuthLevel))

            ElseIf LaunchMode = eRunMode.eETL Then

               ' Outside IsEvolutionBICProduct, ETL requires a Std or Web level.
               If Not IsEvolutionBICProduct() Then
                  If Not IsIn(New Object() {eLicenseType.eStdLicense, eLicenseType.eWebLicense}, AuthLevel) Then
                     GLOB.AXLentAdmin.Errors("UNAUTHORISED_MODE").RaiseMe(LaunchModeDescription(LaunchMode), strWSName, AuthLevelDescription(AuthLevel))
                  End If
               End If

            ElseIf LaunchMode = eRunMode.eOLAP Then
               ' olap can be dual
               If Not IsEvolutionBICProduct() Then
                  ' OLAP follows the same Std-or-Web rule. PR1 and RMNG were already rejected for
                  ' OLAP by the matrix above.
                  If Not IsIn(New Object() {eLicenseType.eStdLicense, eLicenseType.eWebLicense}, AuthLevel) Then
                     GLOB.AXLentAdmin.Errors("UNAUTHORISED_MODE").RaiseMe(LaunchModeDescription(LaunchMode), strWSName, AuthLevelDescription(AuthLevel))
                  End If
               End If
            End If
         End If

         'Reporting services license in Sage Raltaza
         If FeatureSupported(BFF.jalleLixFeature.OLAP) Then
            ' These feature checks are independent of the licence level. Each one raises only when
            ' the feature is supported, the mode matches and the session flag for it is False.
            If LaunchMode = eRunMode.eOLAP Then
               If GSesh.Item("IsOLAPOn") = False Then
                  GLOB.AXLentAdmin.Errors("NO_OLAP_LIC").RaiseMe()
               End If
            End If
         End If

         'ETL Studio feature licence in Sage Raltaza.
         If FeatureSupported(BFF.jalleLixFeature.ETLStudio) Then
            If LaunchMode = eRunMode.eETL Then
               If GSesh.Item("IsETLOn") = False Then
                  GLOB.AXLentAdmin.Errors("NO_ETL_LIC").RaiseMe()
               End If
            End If
         End If

         'HRIS integration AKA SAAS
         If FeatureSupported(BFF.jalleLixFeature.SaaSTool) Then
            If LaunchMode = eRunMode.eSAAS Then
               If GSesh.Item("IsSAASOn") = False Then
                  GLOB.AXLentAdmin.Errors("NO_SAAS_LIC").RaiseMe()
               End If
            End If
         End If

         ' if its raltaza and its a free license then workstations are dynamically licensed to their highest status
         If AuthLevel = eLicenseType.eDisabledLicense Then
            ' A Disabled level in free-licence trial mode means another workstation already holds
            ' the free licence, so the error names this workstation.
            If (IsRaltazaBIProduct() Or IsAllarixBI()) And GSesh.Item("RaltazaFreeLicenseMode") And gblnInFreeLicenseTrialMode Then
               GLOB.AXLentAdmin.Errors("FREE_LICENSED_ASSIGNED").RaiseMe(strWSName)
            End If
         End If

         ' *****************************************************************************
         AssertRaltazaBIFreeModeNotExpired()

      End If

   End Sub
   ''' <summary>
   ''' Runs the licence checks used with core-integrated licensing, in a fixed order. First come
   ''' licence count discrepancies and the request-server short-cut. Then admin-tool and OLAP
   ''' licences are checked, followed by the minimum levels for Client and ShortCut. Next the user
   ''' licence record is checked and linked to a workstation, and an expired licence is detected.
   ''' Finally the mode matrix, the ETL rules, the ETL feature and free-mode checks run. Each
   ''' failing check raises its own error.
   ''' </summary>
   Public Sub AssertRALTAZAModeAuthorisation(ByVal LaunchMode As eRunMode, _
                                             ByVal AuthLevel As eLicenseType)

      '*********************************************************************************************
      ' * Procedure: AssertRALTAZAModeAuthorisation
      ' * Type: Function
      ' * Module: modSecure
      ' *
      ' * BICORE 8.3+
      '**********************************************************************************************************
      '* Notes...
      '**********************************************************************************************************
      '* Security and Licencing can be... ON/OFF (IsSecurityOn)
      '*                                  WS Licence Check  (AutoLicenceWorkstations)
      '*
      '**********************************************************************************************************

      Dim strCurrUser, strCurrWS As String
      ' A single licence object serves every check, so any state it caches, such as IsADMINON or
      ' NotLicensed, is shared between the checks.
      Dim olicence As New CAllaRixBILicence

      '38793
      If gblnTracing Then TraceLogMsg("in: AssertRALTAZAModeAuthorisation", "CALL ROUTINE")

      ' Runs before any user licence state is read, so the later checks see a reconciled count.
      olicence.CheckForCountVSAssignedLicenseDiscrepancies()

      strCurrUser = GetCurrentRaltazaUser()
      strCurrWS = GetWorkstationName()

      'IF BITHREE LICENCED THEN CAN ALWAYS RUN DRILLDOWN REQUEST SERVer command regardless of user / workstation licence rights
      If gblnTracing Then TraceLogMsg("If LaunchMode = eRunReportRequestCmd And IsBICore Then", "CALL ROUTINE")
      ' Under BICore, a licensed request-server command exits immediately, skipping every user and
      ' workstation check below. An unlicensed one raises an error.
      If LaunchMode = eRunMode.eRunReportRequestCmd And IsBICore() Then
         If gblnTracing Then TraceLogMsg("GIntegrator.Licensing.RequestServerLicensed = " & GIntegrator.Licensing.RequestServerLicensed, "CALL ROUTINE")
         If Not GIntegrator.Licensing.RequestServerLicensed Then
            GLOB.AXLentAdmin.Errors("REQUEST_SERVER_NOT_LICENSED").RaiseMe()
         Else
            Exit Sub
         End If
      End If

      ' Admin mode needs either a Web level or the admin tool licence. The non-BICore branch
      ' passes a fixed product name into the message.
      If (LaunchMode = eRunMode.eAdmin) And (AuthLevel <> eLicenseType.eWebLicense) And Not olicence.IsADMINON Then

         If IsBICore() Then

            GLOB.AXLentAdmin.Errors("RALTAZA_ADMINTOOL_NOT_LICENSED").RaiseMe(GIntegrator.IntegratedProductName)
         Else
            ' not possible
            GLOB.AXLentAdmin.Errors("RALTAZA_ADMINTOOL_NOT_LICENSED").RaiseMe("Sage Raltaza")
         End If

      End If

      ' OLAP launches require the OLAP licence flag, whatever the level.
      If LaunchMode = eRunMode.eOLAP And Not olicence.IsOLAPON Then
         GLOB.AXLentAdmin.Errors("RALTAZA_OLAP_NOT_LICENSED").RaiseMe(LaunchModeDescription(LaunchMode), GetIntegratedProductName())
      End If

      ' only applies to allarix BI
      If (GetRaltazaAlphaNumericVersion() = "55A" Or IsBICore()) Then

         'reportmanager
         If (LaunchMode = eRunMode.eClient) And Not IsIn(New Object() {eLicenseType.eRMNGLicense, eLicenseType.eStdLicense}, AuthLevel) Then
            ' Report manager (Client) requires RMNG or Std. For example, a PR1 user launching
            ' Client is rejected here.
            GLOB.AXLentAdmin.Errors("RALTAZA_REPORTMANAGER_NOT_LICENSED").RaiseMe(LaunchModeDescription(LaunchMode), GetIntegratedProductName())
         End If

         ''reportQbe
         If (LaunchMode = eRunMode.eShortCut) And Not IsIn(New Object() {eLicenseType.ePR1License, eLicenseType.eRMNGLicense, eLicenseType.eStdLicense}, AuthLevel) Then

            ' ShortCut (viewer) accepts PR1, RMNG or Std, so only Web and Disabled are rejected.
            GLOB.AXLentAdmin.Errors("RALTAZA_REPORTVIEWER_NOT_LICENSED").RaiseMe(LaunchModeDescription(LaunchMode), GetIntegratedProductName())
         End If

      End If

      ' not licensed at all always fail
      If Not olicence.DoesUserLicenceRecordExist(strCurrUser) Then

         ' A user without any licence record always fails. The message varies only between BICore
         ' and other integrations.
         If IsBICore() Then

            GLOB.AXLentAdmin.Errors("BICORE_ALL_LICENCES_ASSIGNED").RaiseMe(gstrSystemName, LaunchModeDescription(LaunchMode), strCurrUser)

         Else
            'not possible
            GLOB.AXLentAdmin.Errors("RALTAZA_ALL_LICENCES_ASSIGNED").RaiseMe(GetIntegratedBIName(), LaunchModeDescription(LaunchMode), strCurrUser)

         End If

      Else

         ' A user not yet linked to any workstation is linked to the current one on first use. A
         ' user linked elsewhere is re-linked only when AllowAutomaticReLinkingOfUsersWorkstation
         ' permits it. Otherwise the mismatch error names the permitted workstation.
         If olicence.IsUserUnlinkedToAnyWorkstation(strCurrUser) Then
            olicence.LinkUserToWorkstation(strCurrUser, strCurrWS)
         Else

            If Not olicence.IsCurrentUserPermittedOnCurrentWorkstation() Then

               If AllowAutomaticReLinkingOfUsersWorkstation() Then
                  olicence.LinkUserToWorkstation(strCurrUser, strCurrWS)
               Else
                  GLOB.AXLentAdmin.Errors("RALTAZA_USER_WORKSTATION_MISMATCH").RaiseMe(GetIntegratedBIName(), olicence.GetWorkstationPermittedforUser(GetCurrentRaltazaUser()))
               End If


            End If

         End If

      End If

      ' user has a licence record and the licence has a total licence count = 0 (ie: they have a licence that is expired) "not licensed is ==> NotLicensed= True"
      If olicence.DoesUserLicenceRecordExist(strCurrUser) And olicence.NotLicensed And Not olicence.IsCurrentUserLimitedFreeLicenceMode() Then
         ' failed
         GLOB.AXLentAdmin.Errors("RALTAZA_LICENCE_EXPIRED_CURRUSER_NOT_FREEMODE_USER").RaiseMe()
      End If

      ' Rejected combinations are PR1 in Admin, OLAP, Client or WebServer, and PR1, RMNG or Std in
      ' WebServer. Only a Web level can launch WebServer. For example, a Std user on WebServer
      ' gets RALTAZA_UNAUTHORISED_MODE.
      If (AuthLevel = eLicenseType.ePR1License _
              And IsIn(New Object() {eRunMode.eAdmin, eRunMode.eOLAP, eRunMode.eClient, eRunMode.eWebServer}, LaunchMode)) Or _
              (IsIn(New Object() {eLicenseType.ePR1License, eLicenseType.eRMNGLicense, eLicenseType.eStdLicense}, AuthLevel) _
              And IsIn(New Object() {eRunMode.eWebServer}, LaunchMode)) Then

         GLOB.AXLentAdmin.Errors("RALTAZA_UNAUTHORISED_MODE").RaiseMe(LaunchModeDescription(LaunchMode), AuthLevelDescription(AuthLevel), GetIntegratedBIName())

      ElseIf (LaunchMode = eRunMode.eETL) Then

         'etl is a different story
         If IsBICore() Then

            'bicore no longer auto licences to get a pr1 for launch but still can launch in etl
            If (AuthLevel = eLicenseType.ePR1License) Then
               ' Under BICore, ETL rejects only PR1. Std, Web, RMNG and Disabled may all launch
               ' it.
               GLOB.AXLentAdmin.Errors("RALTAZA_UNAUTHORISED_MODE").RaiseMe(LaunchModeDescription(LaunchMode), AuthLevelDescription(AuthLevel), GetIntegratedBIName())
            End If

         Else
            ' for sage acc - previous behaviour is...

            'can run etl studio with std or vew licence
            If Not IsIn(New Object() {eLicenseType.eStdLicense, eLicenseType.eWebLicense}, AuthLevel) Then
               ' Outside BICore, ETL keeps the stricter rule of Std or Web only.
               GLOB.AXLentAdmin.Errors("RALTAZA_UNAUTHORISED_MODE").RaiseMe(LaunchModeDescription(LaunchMode), AuthLevelDescription(AuthLevel), GetIntegratedBIName())
            End If

         End If

      Else

         'license is fine

      End If

      ' ===========================================================================================
      ' NON-LICENCE FEATURE RESTRICTIONS.

      ''REPORTING SERVICES LICENCE IN AllaRix BI
      If FeatureSupported(BFF.jalleLixFeature.ETLStudio) Then
         ' Outside BICore, an ETL launch raises NO_ETL_LIC whenever the ETLStudio feature is
         ' supported, regardless of the level checks above.
         If Not IsBICore() Then
            If (LaunchMode = eRunMode.eETL) Then
               GLOB.AXLentAdmin.Errors("NO_ETL_LIC").RaiseMe()
            End If
         End If
      End If
      ' if its raltaza and its a free license then workstations are dynamically licensed to their highest status
      If AuthLevel = eLicenseType.eDisabledLicense Then
         ' Same free-licence rule as in AssertModeAuthorisation, but the error names the user
         ' instead of the workstation.
         If (IsRaltazaBIProduct() Or IsAllarixBI()) And GSesh.Item("RaltazaFreeLicenseMode") And gblnInFreeLicenseTrialMode Then
            GLOB.AXLentAdmin.Errors("FREE_LICENSED_ASSIGNED").RaiseMe(strCurrUser)
         End If
      End If

   End Sub

   ''' <summary>
   ''' Applies only to IsRaltazaBIProduct in free-licence trial mode. It raises when the fixed
   ''' licence-generation date is already in the past, or when the running executable's modification
   ''' time lies in the future relative to now.
   ''' </summary>
   Public Sub AssertRaltazaBIFreeModeNotExpired()
      ' THIS CHECKS FOR A WEAK SPOT THAT PEOPLE CAME ACROSS IF FREE SAGE RALTAZA BI - 
      ' WHERE A SAGE ACC BI EXE WAS BLOCKED - BUT THEY UPGRADE BICORE AND RUN THAT VERSION - WHICH DOESNT SUPPORT THE LICENCING SCHEMA - SO UNEXPIRING THE 'FREE' LICENSES VIA BICORE
      ' PLEASE NOTE: THERE CAN *NEVER* BE A LIMITED FREE MODE FOR BICORE 
      If IsRaltazaBIProduct() And GSesh.Item("RaltazaFreeLicenseMode") And gblnInFreeLicenseTrialMode Then
         ' Tick count passed to the Date(Long) constructor.
         Const LIC_GEN_DATE As Long = 634424832000000000
         ' DateDiff(Day, Now, x) is negative when x lies before now and positive when it lies
         ' after. The first test trips once the fixed date has passed. The second trips when the
         ' executable's file time is ahead of the clock.
         If DateDiff(DateInterval.Day, Now(), New Date(LIC_GEN_DATE)) < 0 _
         Or DateDiff(DateInterval.Day, Now(), modFilePropertiesExtensions.GetFileModTime(WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".exe")) > 0 Then
            GLOB.AXLentAdmin.Errors("FREE_LICENSED_REQUIRES_NEW_EXE").RaiseMe()
         End If
      End If
   End Sub

   ''' <summary>
   ''' Switch returns the text for the first matching mode. Modes not listed, such as
   ''' eSecurityManager, eMetabaseUpdate and eSAAS, yield Nothing. All arguments are evaluated
   ''' before Switch runs, so every GIntegrator alias is read on each call and GIntegrator must be
   ''' set.
   ''' </summary>
   Private Function LaunchModeDescription(ByVal LaunchMode As eRunMode) As String

      With GIntegrator

         LaunchModeDescription = Switch(LaunchMode = eRunMode.eAdmin, .AdministratorAlias, _
                                  LaunchMode = eRunMode.eClient, .ReportManagerAlias, _
                                  LaunchMode = eRunMode.eClientSnapIn, "Snap In", _
                                  LaunchMode = eRunMode.ePipFile, "Report Viewer (PR1)", _
                                  LaunchMode = eRunMode.eSerialise, "License Manager", _
                                  LaunchMode = eRunMode.eSetDefaultPaths, "Set Default Paths", _
                                  LaunchMode = eRunMode.eShortCut, .ViewerAlias, _
                                  LaunchMode = eRunMode.eShortCutGroup, "Short Cut Group", _
                                  LaunchMode = eRunMode.eShortCutGroupNoAbort, "Short Cut Group (Continue if No Data)", _
                                  LaunchMode = eRunMode.eWebServer, "Request Server (WEB)", _
                                  LaunchMode = eRunMode.eOLAP, .OLAPManagerAlias, _
                                  LaunchMode = eRunMode.eETL, .ETLManagerAlias, _
                                  LaunchMode = eRunMode.eRunReportRequestCmd, "Run Request")
      End With

   End Function
   ''' <summary>
   ''' Returns Nothing for Disabled and eNone. IIf evaluates both branches, but both are constants,
   ''' so only the single IsAllarixBI call has any cost.
   ''' </summary>
   Private Function AuthLevelDescription(ByVal AuthLevel As eLicenseType)
      Dim strAuthDescr As String
      strAuthDescr = Switch(AuthLevel = eLicenseType.ePR1License, IIf(IsAllarixBI(), "Report Viewer", "Report Viewer (PR1)"), _
                            AuthLevel = eLicenseType.eStdLicense, "Administrator (ADM)", _
                            AuthLevel = eLicenseType.eWebLicense, "Request Server (WEB)", _
                            AuthLevel = eLicenseType.eRMNGLicense, "Report Manager (RMG)")

      Return strAuthDescr
   End Function
   '******************************************************************************************
   Public Function GetSecurer(ByVal SecurerType As Integer, ByVal LoginID As Integer) As PLLIB.ISecurityAssert
      '*****************************************************************
      '* Procedure: GetSecurer
      '* Type: Function
      '* Module: modSecure
      '* Description: Get the securer object
      '*****************************************************************
      Dim oSecurer As PLPLUGD.PLSecurerFactory

      ' The security master is configured with the connection string and, under BICore, the
      ' culture code before the factory builds a securer. Its ISnapDetails reference is held until
      ' the securer has been obtained.
      Dim plSec As New PLPLUGD.PLSecMaster
      Dim IxsaNixDetails As PLLIB.ISnapDetails
      IxsaNixDetails = plSec
      IxsaNixDetails.ConnectionString = SVDConn()

      If IsBICore() Then
         plSec.Culturecode = CStr(GSesh.Item("@LANGCODE@"))
      End If

      plSec = Nothing

      oSecurer = New PLPLUGD.PLSecurerFactory

      ' Under BICore the factory receives the executable name, the integration key, the new
      ' security manager flag, the system name and a localised access-denied message. Other
      ' integrations use the factory defaults.
      If IsBICore() Then

         With oSecurer

            .CoreEXEName = My.Application.Info.AssemblyName
            .IntegratorKey = GIntegrator.Licensing.IntegrationKey
            .UsingNewSecurityManager = True
            .IntegratedAppName = gstrSystemName
            .ReportAccessDeniedMessage = GLL("SECURITY_CUSTOM_ACCESS_DENIED_MESSAGE", gstrSystemName)

         End With

      End If

      ' SecurerType is one of the eSecurerManagers values chosen by SecurityChecks. LoginID is the
      ' session login from LogOnUser or LogOnUserRetrieveSeed.
      GetSecurer = oSecurer.GetSecurer(SecurerType, LoginID)

      oSecurer = Nothing
      IxsaNixDetails = Nothing

   End Function
   ''' <summary>
   ''' A Nothing enforcer, which is the case when security is off, makes this assertion a silent
   ''' pass. The enforcer is passed ByRef but is not reassigned here.
   ''' </summary>
   Public Sub SecurityAssertionACE(ByRef EnForcer As PLLIB.ISecurityAssert, ByVal ObjectID As Integer, ByVal AccTypeID As Object, ByVal ObjectName As String)
      '*****************************************************************
      '* Procedure: SecurityAssertionACE
      '* Type: Sub
      '* Module: modSecure
      '* Description: Assert viewer object access
      '*****************************************************************
      If Not EnForcer Is Nothing Then

         EnForcer.AssertPermittedOCE(ObjectID, AccTypeID, ObjectName)

      End If
   End Sub
   ''' <summary>
   ''' Same Nothing guard as SecurityAssertionACE, for the FCE assertion.
   ''' </summary>
   Public Sub SecurityAssertionFCE(ByRef EnForcer As PLLIB.ISecurityAssert, ByVal AccTypeID As Object)
      '*****************************************************************
      '* Procedure: SecurityAssertionFCE
      '* Type: Sub
      '* Module: modSecure
      '* Description: Assert viewer object access
      '*****************************************************************
      If Not EnForcer Is Nothing Then
         EnForcer.AssertPermittedFCE(AccTypeID)
      End If
   End Sub
   ''' <summary>
   ''' Start-up sequence. It refreshes the security flag and model in the session, optionally fills
   ''' the logon password from the accesor table, and then, per launch mode, logs on and creates the
   ''' securers or checks OLAP and ETL usage permission. With ReLogin False the existing session
   ''' LoginID is reused.
   ''' </summary>
   Public Sub SecurityChecks(ByVal Mode As eRunMode, Optional ByVal ReportID As Integer = -1, Optional ByVal ReLogin As Boolean = True)
      '*****************************************************************
      '* Procedure: SecurytChecks
      '* Type: Sub
      '* Module: modSecure - modSecure
      '* Description: Start up security checks
      '*****************************************************************
      '56255
      GSesh.Item("IsSecurityOn") = IsSecurityOn(False)
      ' Stores the model in the session. IsSecurityOn has already evaluated it on the line before.
      GSesh.Item("@SECURITY_MODEL_ID@") = GetSecurityParadigm()
      Dim blnGoAutoGetPswdMode As Boolean

      ' When auto-get is 1 and a user name is known but no password is, the password is read from
      ' the accesor table for the current tenant. For example, user "admin" with an empty password
      ' gets admin's stored pswd.
      If GSesh.Item("@PSWDAUTOGET@") = 1 Then
         blnGoAutoGetPswdMode = True

         If GSesh.Item("@LOGON_USER@") > "" _
         And GSesh.Item("@LOGON_PASSWORD@") <= "" Then
            GSesh.Item("@LOGON_PASSWORD@") = GetLogonPassword(GSesh.Item("@LOGON_USER@"), GetTenantID())
         End If

      End If
      '------------

      Select Case Mode
         ' Admin mode builds the chart, admin-access, admin and output-type admin securers.
         ' GSECURER_REP and GSECURER_FLD are not assigned in this mode.
         Case eRunMode.eAdmin
            If GSesh.Item("IsSecurityOn") Then
               If ReLogin Then
                  GSesh.Item("LoginID") = LogOnUser(GSesh.Item("@LOGON_USER@"), GSesh.Item("@LOGON_PASSWORD@"), False, -1, blnGoAutoGetPswdMode)
               End If

               'BICORE

               GSECURER_CTP = GetSecurer(eSecurerManagers.eChartManager, GSesh.Item("LoginID"))

               GSECURER_CON = GetSecurer(eSecurerManagers.eAdminAccessMode, GSesh.Item("LoginID"))
               GSECURER_CNT = GetSecurer(eSecurerManagers.eAdminMode, GSesh.Item("LoginID"))
               GSECURER_ROT = GetSecurer(eSecurerManagers.eReportOutputTypeAdminMode, GSesh.Item("LoginID"))

            End If

         ' LogOnMaster checks the security flag itself, so this case does not test it first.
         Case eRunMode.eSecurityManager
            If ReLogin Then
               LogOnMaster()
            End If

         Case eRunMode.eClient
            If GSesh.Item("IsSecurityOn") Then
               If ReLogin Then

                  GSesh.Item("LoginID") = LogOnUser(GSesh.Item("@LOGON_USER@"), GSesh.Item("@LOGON_PASSWORD@"), False, -1, blnGoAutoGetPswdMode)

               End If

               'BICORE
               GSECURER_REP = GetSecurer(eSecurerManagers.eReportAccessMode, GSesh.Item("LoginID"))
               GSECURER_FLD = GetSecurer(eSecurerManagers.eFieldAccessMode, GSesh.Item("LoginID"))

               GSECURER_CON = GetSecurer(eSecurerManagers.eConfigAccessMode, GSesh.Item("LoginID"))
               GSECURER_CNT = GetSecurer(eSecurerManagers.eCategoryAccessMode, GSesh.Item("LoginID"))
               GSECURER_ROT = GetSecurer(eSecurerManagers.eReportOutputTypeAccessMode, GSesh.Item("LoginID"))

            End If

         ' OLAP and ETL modes create no securers. They only check the usage permission of the
         ' logged-in ID.
         Case eRunMode.eOLAP
            If GSesh.Item("IsSecurityOn") Then
               If ReLogin Then
                  GSesh.Item("LoginID") = LogOnUser(GSesh.Item("@LOGON_USER@"), GSesh.Item("@LOGON_PASSWORD@"), False, -1, blnGoAutoGetPswdMode)
               End If

               If Not IsOLAPUsagePermitted(GSesh.Item("LoginID")) Then
                  GLOB.AXLentAdmin.Errors("OLAP_MANAGER_PERMISSION_DENIED").RaiseMe()
               End If
            End If
         Case eRunMode.eETL
            If GSesh.Item("IsSecurityOn") Then
               If ReLogin Then
                  GSesh.Item("LoginID") = LogOnUser(GSesh.Item("@LOGON_USER@"), GSesh.Item("@LOGON_PASSWORD@"), False, -1, blnGoAutoGetPswdMode)
               End If

               'BICORE

               If Not IsETLUsagePermitted(GSesh.Item("LoginID")) Then
                  GLOB.AXLentAdmin.Errors("ETL_MANAGER_PERMISSION_DENIED").RaiseMe()
               End If
            End If
         ' On a seed failure, unattended runs fall back to a manual logon only when a user name is
         ' in the session, while attended runs always fall back. For example, an unattended run
         ' with an empty @LOGON_USER@ passes False, so a failed seed raises an error.
         Case eRunMode.eShortCut, eRunMode.eShortCutGroup, eRunMode.eShortCutGroupNoAbort
            If GSesh.Item("IsSecurityOn") Then
               If ReLogin Then
                  GSesh.Item("LoginID") = LogOnUserRetrieveSeed(ReportID, CBool(IIf(gblnUnattendedExec, GSesh.Item("@LOGON_USER@") > "", True)))
               End If

               'BICORE
               GSECURER_REP = GetSecurer(eSecurerManagers.eReportAccessMode, GSesh.Item("LoginID"))
               GSECURER_FLD = GetSecurer(eSecurerManagers.eFieldAccessMode, GSesh.Item("LoginID"))

               GSECURER_CON = GetSecurer(eSecurerManagers.eConfigAccessMode, GSesh.Item("LoginID"))
               GSECURER_CNT = GetSecurer(eSecurerManagers.eCategoryAccessMode, GSesh.Item("LoginID"))
               GSECURER_ROT = GetSecurer(eSecurerManagers.eReportOutputTypeAccessMode, GSesh.Item("LoginID"))

            End If

         Case eRunMode.ePipFile
            If GSesh.Item("IsSecurityOn") Then
               If ReLogin Then
                  GSesh.Item("LoginID") = LogOnUser(GSesh.Item("@LOGON_USER@"), GSesh.Item("@LOGON_PASSWORD@"), False, -1, blnGoAutoGetPswdMode)
               End If

               'BICORE
               GSECURER_REP = GetSecurer(eSecurerManagers.eReportAccessMode, GSesh.Item("LoginID"))
               GSECURER_FLD = GetSecurer(eSecurerManagers.eFieldAccessMode, GSesh.Item("LoginID"))

               GSECURER_CON = GetSecurer(eSecurerManagers.eConfigAccessMode, GSesh.Item("LoginID"))
               GSECURER_CNT = GetSecurer(eSecurerManagers.eCategoryAccessMode, GSesh.Item("LoginID"))
               GSECURER_ROT = GetSecurer(eSecurerManagers.eReportOutputTypeAccessMode, GSesh.Item("LoginID"))
            End If

         ' Snap-in, serialise, web-server and metabase-update modes perform no security checks
         ' here.
         Case eRunMode.eClientSnapIn

         Case eRunMode.eSerialise

         Case eRunMode.eWebServer

         Case eRunMode.eMetabaseUpdate

      End Select

   End Sub
   ''' <summary>
   ''' Records a login seed for a child process launched from this session. The row holds the
   ''' current LoginID, the report, the parent process ID, the workstation and the current time. The
   ''' time uses the invariant culture, so the month abbreviation is in English whatever the machine
   ''' locale. Nothing is written when security is off.
   ''' </summary>
   Public Sub CreateShellLoginSeed(ByVal WorkstationName As String, ByVal ParentProcID As Integer, ByVal ReportID As Integer)

      If GSesh.Item("IsSecurityOn") Then
         Dim strSQLCmd As String
         Dim lngLoginID As Integer = GSesh.Item("LoginID")
         Dim dtmNow As String = Now.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)

         strSQLCmd = "INSERT INTO lseed (accesor_id, run_obj_id, parent_proc_id, ws_name, ws_time)" & vbCrLf & _
                   "VALUES (" & lngLoginID & ", " & ReportID & ", " & ParentProcID & ", '" & Replace(WorkstationName, "'", "''") & "', '" & dtmNow & "')"

         ' The insert runs through ExecTransaction rather than the recordset call used by the
         ' delete and insert helpers below.
         GData.ExecTransaction(strSQLCmd)

      End If
   End Sub

   Public Sub AssertCanLaunchReportManager()
      Dim vntProducts As Object
      If IsIn(vntProducts, UCase(My.Application.Info.ProductName)) Then
         GLOB.AXLentAdmin.Errors("DIRECT_MODULE_LAUNCH_NOT_ALLOWED").RaiseMe("Report Manager")
      End If
   End Sub

   Public Sub AssertCanLaunchAdministrator()
      Dim vntProducts As Object
      If IsIn(vntProducts, UCase(My.Application.Info.ProductName)) Then
         GLOB.AXLentAdmin.Errors("DIRECT_MODULE_LAUNCH_NOT_ALLOWED").RaiseMe(GetSolutionAdminToolDesc())
      End If
   End Sub

   ''' <summary>
   ''' The direct-launch check applies only when no catalog, company path or data path is in the
   ''' session and the upper-cased product name is in the fixed list. A list product then needs
   ''' AllowEXEDirectLaunch, which lets the IDE through without a prompt and asks for a password
   ''' everywhere else.
   ''' </summary>
   Public Sub AssertCanDirectLaunch()
      'just for now
      Dim vntProducts As Object = New Object() {UCase("BIC Partner 2007"), UCase("BIC Partner 2009"), UCase("BIC Xpress 2007"), UCase("BIC Xpress 2009"), UCase("BIC Payroll 2007")}
      If GSesh.Item("@AUTO_CONN_CATALOG@") <= "" And GSesh.Item("PastelCompanyPath") <= "" And GSesh.Item("@VIP_DATA_PATH@") <= "" Then
         If IsIn(vntProducts, UCase(My.Application.Info.ProductName)) Then
            'AllowEXEDirectLaunch allows the application to be run for designers.
            If Not GSesh.Item("AllowEXEDirectLaunch") Then
               GLOB.AXLentAdmin.Errors("DIRECT_LAUNCH_NOT_ALLOWED").RaiseMe()
            Else
               If RunningInIDE() Then
                  Exit Sub
               Else
                  ' Because + binds tighter than &, the expected text is (SolutionID + 3) &
                  ' constant & SolutionID. For example, a SolutionID of 7 gives "10" before the
                  ' constant and "7" after it.
                  If Login(frmLogin.eLoginModes.ePasswordOnly, "Please Supply Direct Launch Password", "", "").Pswd <> GSesh.Item("SolutionID") + 3 & DIRECT_LAUNCH_PASSWORD & GSesh.Item("SolutionID") Then
                     GLOB.AXLentAdmin.Errors("DIRECT_LAUNCH_NOT_ALLOWED").RaiseMe()
                  End If
               End If
            End If
         End If
      End If
   End Sub
   ''' <summary>
   ''' Index-aligned with GetSecurityModelDescs: element 0 is advanced security and element 1 is
   ''' user-level security.
   ''' </summary>
   Public Function GetSecurityModelIDs() As Object
      '-- function not error trapped as the values are forced

      GetSecurityModelIDs = New Object() {CXLentReport.eSecurityModel.eAdvancedSecurity, CXLentReport.eSecurityModel.eUserLevelSecurity}

   End Function
   ''' <summary>
   ''' Descriptions in the same order as GetSecurityModelIDs.
   ''' </summary>
   Public Function GetSecurityModelDescs() As Object
      '-- function not error trapped as the values are forced

      GetSecurityModelDescs = New Object() {"Advanced Security", "User Level Security"}

   End Function
   ''' <summary>
   ''' The Static array caches the IDs after the first call that produces an array, so user_level
   ''' rows added later are not seen in this process. If the query does not yield an array, it is
   ''' retried on the next call.
   ''' </summary>
   Public Function GetSecurityLevelIDs() As Object
      Static lSecurityLevels As Object
      If Not IsArray(lSecurityLevels) Then
         lSecurityLevels = GData.GetDataArray("SELECT ID FROM user_level ORDER BY ID")
         lSecurityLevels = Array2DTo1D(lSecurityLevels, -1)
      End If
      GetSecurityLevelIDs = lSecurityLevels
   End Function

   ''' <summary>
   ''' Uses the same ORDER BY ID and caching as GetSecurityLevelIDs, so the two arrays stay
   ''' index-aligned.
   ''' </summary>
   Public Function GetSecurityLevelDescs() As Object
      Static lSecurityLevels As Object

      If Not IsArray(lSecurityLevels) Then
         lSecurityLevels = GData.GetDataArray("SELECT name FROM user_level ORDER BY ID")
         lSecurityLevels = Array2DTo1D(lSecurityLevels, -1)
      End If
      GetSecurityLevelDescs = lSecurityLevels
   End Function
   ''' <summary>
   ''' Creates an accesor for each user not already a login, with the Administrators role for names
   ''' in vntAdminNames and a users role otherwise. Under IsAllarixBI, it also deletes existing
   ''' logins absent from vntUsers. An empty vntUsers does nothing, including no deletions.
   ''' </summary>
   Public Sub SyncLogins(ByVal vntUsers As Object, _
                         ByVal vntAdminNames As Object, _
                         Optional ByVal LoginPasswordDefault As String = "", _
                         Optional ByVal TenantID As Integer = -1)
      If Count1DArrayElements(vntUsers) > 0 Then

         'BICORE 8.1
         Dim vntCurrLogins As Object = GetLoginNames(TenantID)    '=    GetAccesorNames

         Dim i, x As Integer

         ' For example, with users A and B and current logins B and C, A is created here and,
         ' under IsAllarixBI, C is deleted below.
         For i = LBound(vntUsers, 1) To UBound(vntUsers, 1)
            If Not IsIn(vntCurrLogins, vntUsers(i)) Then

               ' Only the name of the non-admin role differs between the two branches: "Users"
               ' under IsAllarixBI and "Report Users" otherwise.
               If IsAllarixBI() Then
                  'AllaRix BI 40B
                  x = CreateLogin(CStr(vntUsers(i)), CStr(IIf(IsIn(vntAdminNames, vntUsers(i)), "Administrators", "Users")), LoginPasswordDefault, TenantID)                                              'BX4200A
               Else
                  'SAGE ACC + BICORE
                  x = CreateLogin(CStr(vntUsers(i)), CStr(IIf(IsIn(vntAdminNames, vntUsers(i)), "Administrators", "Report Users")), LoginPasswordDefault, TenantID)                                           'OLD FASHION
               End If

            End If
         Next i

         ' vntCurrLogins was read before the creations, so logins just created are not revisited.
         ' They are in vntUsers in any case.
         If IsAllarixBI() Then

            'allarix bi 40b
            'delete any BIC user that is not an raltaza user any longer
            If Count1DArrayElements(vntCurrLogins) > 0 Then
               For i = LBound(vntCurrLogins, 1) To UBound(vntCurrLogins, 1)
                  If Not IsIn(vntUsers, vntCurrLogins(i)) Then
                     'DELETE EXISTING blogin
                     DeleteUser(CStr(vntCurrLogins(i)), TenantID)
                  End If
               Next i
            End If

         End If

      End If
   End Sub

   ''' <summary>
   ''' Finds the accesor ID first, because every later delete is keyed on it. It then removes the
   ''' accesor, its tenant link, its role assignments and, under IsAllarixBI, its licence. Without a
   ''' tenant, MAX(id) picks the newest of duplicate names. With a tenant, the join restricts the
   ''' match to that tenant's accesor.
   ''' </summary>
   Public Sub DeleteUser(ByVal Name As String, Optional ByVal TenantID As Integer = -1)

      Dim strCmd As String
      'get the accesor id
      If TenantID = -1 Then
         strCmd = "SELECT MAX(id) FROM accesor WHERE name = '" & Replace(Name, "'", "''") & "'"
      Else
         strCmd = "SELECT accesor.id " _
             & "FROM tenant_accesors INNER JOIN accesor ON tenant_accesors.accesor_id = accesor.id " _
             & "WHERE (((accesor.Name) = '" & Replace(Name, "'", "''") & "') AND ((tenant_accesors.tenant_id) = " & TenantID & "))"
      End If

      Dim RaID As Integer = GData.GetDataValue(strCmd)

      'delete the login and the tenant login assignment
      strCmd = "DELETE " _
          & "FROM accesor " _
          & "WHERE id = " & RaID

      GData.GetDataRecordset(strCmd)


      ' The tenant link exists only for tenant logins, so it is removed only when a tenant is
      ' given.
      If TenantID <> -1 Then

         strCmd = "DELETE " _
             & "FROM tenant_accesors " _
             & "WHERE accesor_id = " & RaID & _
             " AND tenant_id = " & TenantID

         GData.GetDataRecordset(strCmd)

      End If

      'delete any role assignments
      strCmd = "DELETE " _
          & "FROM role_assign " _
          & "WHERE accesor_id = " & RaID

      GData.GetDataRecordset(strCmd)


      ' if raltaza - remove any licences for any deleted raltaza users in BICORE - immediate
      ' counterpart is already in the licence manager tool
      If IsAllarixBI() Then
         ' The licence row is removed only when no accesor with that name remains, for example in
         ' another tenant, so a shared name keeps its licence.
         strCmd = "DELETE " _
             & "FROM licence " _
             & "WHERE (select count(*)        from accesor        where accesor.name = '" & Replace(Name, "'", "''") & "') = 0 AND name = '" & Replace(Name, "'", "''") & "'"
         GData.GetDataRecordset(strCmd)
      End If
   End Sub
   ''' <summary>
   ''' Links an accesor to a tenant. Both IDs are concatenated into the SQL as numeric literals.
   ''' </summary>
   Public Function CreateTenantAccesor(ByVal TenantID As String, _
                                       ByVal AccesorId As String)
      Dim SQLstmnt As String = "INSERT INTO tenant_accesors (tenant_id, accesor_id) " _
       & "VALUES (" & TenantID & "," & AccesorId & ")"
      GData.GetDataRecordset(SQLstmnt)
   End Function
   Public Sub SynchroniseIntegratedLogins()
      Dim vntLogins, vntIntegratedLogins, vntAdminNames As Object

   End Sub

   ''' <summary>
   ''' Inserts an unbarred user accesor and then reads its ID back as the highest ID with that name,
   ''' which assumes the new row received the largest ID. It then assigns the role if GetRole finds
   ''' one (-1 means not found) and links the tenant if one is given. Returns the new ID.
   ''' </summary>
   Public Function CreateLogin(ByVal Name As String, _
                               Optional ByVal Role As String = "", _
                               Optional ByVal Password As String = "", _
                               Optional ByVal TenantID As Integer = -1) As Integer
      Dim strCmd As String

      'create login
      strCmd = "INSERT INTO accesor (name, type_id, pswd, barred) " _
          & "VALUES ('" & Replace(Name, "'", "''") & "'," & CStr(GSecurityEnums.eAccesType.eUSER) _
          & ", '" & Replace(Password, "'", "''") & "', 0)"

      GData.GetDataRecordset(strCmd)

      Dim RaID As Integer = GData.GetDataValue("SELECT MAX(id) FROM accesor WHERE name = '" & Replace(Name, "'", "''") & "'")

      If Role > "" Then
         ' assign role
         'BICORE 8.1

         Dim lngRole As Integer
         lngRole = GetRole(Role, TenantID)
         If lngRole <> -1 Then
            strCmd = "INSERT INTO role_assign (name, role_id, accesor_id) " _
            & "VALUES ('" & Replace(Role, "'", "''") & "'," & lngRole & ", " & RaID & ")"

            GData.GetDataRecordset(strCmd)
         End If
      End If


      If TenantID <> -1 Then
         'assign login to tenant

         strCmd = "INSERT INTO tenant_accesors (accesor_id, tenant_id) " _
             & "VALUES (" & RaID & "," & TenantID & ")"

         GData.GetDataRecordset(strCmd)
      End If


      Return RaID

   End Function
   ''' <summary>
   ''' Codes are matched case-sensitively. Any other code, including "v", returns Nothing.
   ''' </summary>
   Public Function GetMaintLevelDesc(ByVal code As String) As String

      Select Case code
         Case "V"
            GetMaintLevelDesc = "V - View Access"
         Case "N"
            GetMaintLevelDesc = "N - No Access"
         Case "F"
            GetMaintLevelDesc = "F - Full Access"
      End Select

   End Function
   '*****************************************************************
   '* Procedure: AssertReportLicensed
   '* Type: Sub
   '* Module: modSecure
   '* Description: Is report application licensed?
   '*****************************************************************

   Public Sub AssertReportLicensed(ByVal ReportID As Integer)

   End Sub
   '**********************************************************************************************************
   '* Notes...
   '**********************************************************************************************************
   '* Security and Licencing can be... ON/OFF (GSecurityOn)
   '*                                  WS Licence Check  (AutoLicenceWorkstations)
   '*
   '**********************************************************************************************************
   '*****************************************************************
   '* Procedure: GetLogonPassword
   '* Type: Function
   '* Module: modSecure - modSecure
   '* Description: Get the logon password for unattended LogOn
   '*****************************************************************
   Private Function GetLogonPassword(ByVal LogonName As String, Optional ByVal TenantID As Integer = -1) As String

      ' Reads the stored password for unattended logon, scoped to the tenant when one is given. A
      ' missing user returns "". SecurityChecks uses this in auto-get password mode.
      Dim strSQL As String

      If TenantID <> -1 Then
         strSQL = "SELECT TOP 1 pswd " _
            & "FROM accesor AS ac INNER JOIN tenant_accesors AS ta ON ac.id = ta.accesor_id " _
            & "WHERE ac.name = '" & CleanSQLParam(LogonName) & "' " _
            & "AND ta.tenant_id = " & TenantID
         Return MapNull(GData.GetDataValue(strSQL), "")
      Else
         strSQL = "SELECT TOP 1 pswd " _
            & "FROM accesor " _
            & "WHERE name = '" & CleanSQLParam(LogonName) & "'"
         Return MapNull(GData.GetDataValue(strSQL), "")
      End If

   End Function

   ''' <summary>
   ''' IsAllarixBI gets fixed text, and BICore gets the integrator's product name. Any other case,
   ''' or BICore without an integrator, returns Nothing.
   ''' </summary>
   Public Function GetIntegratedProductName() As String

      If IsAllarixBI() Then

         GetIntegratedProductName = "Sage Raltaza"
      ElseIf IsBICore() Then
         If Not GIntegrator Is Nothing Then

            GetIntegratedProductName = GIntegrator.IntegratedProductName

         End If
      End If

   End Function

   ''' <summary>
   ''' Same branching as GetIntegratedProductName, with a different fixed text.
   ''' </summary>
   Public Function GetIntegratedBIName() As String

      If IsAllarixBI() Then
         GetIntegratedBIName = "Sage Raltaza Intelligence"
      ElseIf IsBICore() Then
         If Not GIntegrator Is Nothing Then

            GetIntegratedBIName = GIntegrator.IntegratedProductName

         End If
      End If

   End Function
   ''' <summary>
   ''' Decides whether WSAccessLevel and AssertModeAuthorisation use integrated licensing.
   ''' IsAllarixBI always does. BICore does when it has no integrator, and otherwise when the
   ''' integrator does not use Evdavia licensing. Everything else uses the local workstation
   ''' licensing.
   ''' </summary>
   Public Function UsingCoreIntegratedLicensing() As Boolean

      '--------------------------------------------------------------------------------------
      '   USES NEW LICENSING ARCHITECTURE IF INTEGRATED WITH SAGE RALTAZA BICORE 8.3+
      '--------------------------------------------------------------------------------------
      If IsAllarixBI() Then
         Return True
      ElseIf IsBICore() Then
         If GIntegrator Is Nothing Then
            Return True
         End If
         Return Not GIntegrator.Licensing.UsesEvdaviaLicensing
      Else

         Return False
      End If
      '---------------------------------------------------------------------------------------

   End Function

   '----------------------------------------------'
   '\/\/\/\/\/\/ BICORE 9.5 SPECIFIC /\/\/\/\/\/\/\
   '----------------------------------------------'
   Private Sub TrySetLogonObjectProperties(ByRef oLogin As Object)

      ' oLogin is late-bound, so assigning properties a given login object lacks would raise.
      ' Resume Next ignores those errors, and Err.Clear leaves no error behind for the caller.
      On Error Resume Next

      If IsBICore() Then
         If Not GIntegrator Is Nothing Then
            oLogin.IntegratedProductName = GIntegrator.ProductName
            oLogin.IntegrationPartnerKey = GIntegrator.Licensing.IntegrationKey
         End If

      End If

      Err.Clear()

   End Sub

   ''' <summary>
   ''' Terminal servers always allow re-linking, because users move between sessions. Under BICore
   ''' the integrator's migration flag decides, so GIntegrator must be set on that path. Every other
   ''' case refuses.
   ''' </summary>
   Private Function AllowAutomaticReLinkingOfUsersWorkstation() As Boolean
      If IsThisTerminalServer() Then
         Return True
      End If
      If IsBICore() Then
         ' BX42
         If GIntegrator.AutomaticallyMigrateWorkstationLicenses() Then
            Return True
         Else
            Return False
         End If
      Else
         Return False
      End If
   End Function

   '----------------------------------------------'
   '/\/\/\/\/\/\ BICORE 9.5 SPECIFIC \/\/\/\/\/\/\'
   '----------------------------------------------'

End Module
