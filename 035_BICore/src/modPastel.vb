Module modPastel
    ''' <summary>
    ''' Prefix for the derived database name in most branches of PVSNameDerivedFromPath, including
    ''' its final fallback.
    ''' </summary>
    Private Const PIC_DBNAME_PREFIX As String = "PAS"
    ''' <summary>
    ''' Used by the SolutionID 4 branch of PVSNameDerivedFromPath, and also compared against
    ''' sys_module in AppendEvolutionModuleLicensingScreen, so changing it affects both.
    ''' </summary>
    Private Const PIC_DBNAME_PREFIX_PAYROLL As String = "PAY"
    ''' <summary>
    ''' Prefix for SolutionIDs 13 and 19 and for two of the product checks in
    ''' PVSNameDerivedFromPath.
    ''' </summary>
    Private Const PIC_EXPRESS_DBNAME_PREFIX As String = "PASEX"
    ''' <summary>
    ''' Prefix used only when IsPastelAuditorBIProduct is true.
    ''' </summary>
    Private Const PIC_AUDITOR_DBNAME_PREFIX As String = "PASAU"

    ''' <summary>
    ''' These four image paths are relative and carry no drive letter, so whoever loads them must
    ''' combine them with a base folder.
    ''' </summary>
    Public Const PASTEL_PAYROLL_SPLASH_IMAGE As String = "Custom\Images\Wizlogo.bmp"
    Public Const PASTEL_PAYROLL_ICO As String = "Custom\Images\Start.ico"

    Public Const PASTEL_PARTNER_SPLASH_IMAGE As String = "Custom\Images\XP Images\Wizlogo.bmp"
    Public Const PASTEL_PARTNER_ICO As String = "Custom\Images\XP Images\Start.ico"

    ''' <summary>
    ''' Shows the default frmPastelConfig instance as a modal dialog; unlike PastelConnectWizard it
    ''' neither centres nor disposes the form.
    ''' </summary>
    Public Sub ConfigureForPastelPartner()

        Load(frmPastelConfig)

        frmPastelConfig.ShowDialog()
    End Sub

    ''' <summary>
    ''' Builds a database name from a company folder in four steps. The path goes through PathToUNC,
    ''' one trailing backslash is dropped and StripFileFromPath is applied. A prefix and GSesh
    ''' PastelVersion are then placed before the uppercased result, and LegitimisePVDBName removes
    ''' everything but letters and digits. For example, with PastelVersion 11, a PAS branch and a
    ''' remaining segment of "Demo Co-1", the name becomes "PAS11DEMO CO-1" and finally
    ''' "PAS11DEMOCO1".
    ''' </summary>
    Public Function PVSNameDerivedFromPath(Path As String) As String

        Dim PVSName As String = Path
        PVSName = PathToUNC(PVSName)
        ' Only one trailing backslash is removed, and StripFileFromPath sees the path without it.
        If Right(PVSName, 1) = "\" Then PVSName = Left(PVSName, Len(PVSName) - 1)

        PVSName = StripFileFromPath(PVSName)

        ' The product checks come before the SolutionID tests, so a product check wins when both
        ' would match. The prefix is PAS, PASEX, PASAU or PAY, and any unmatched case falls back
        ' to PAS.
        If IsPastelV11BIProduct() Then
            PVSName = PIC_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        ElseIf IsPastelXpressV11BIProduct() Then
            PVSName = PIC_EXPRESS_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        ElseIf IsPastelAuditorBIProduct() Then
            PVSName = PIC_AUDITOR_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        ElseIf GSesh.Item("SolutionID") = 1 Then
            PVSName = PIC_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        ElseIf GSesh.Item("SolutionID") = 10 Then
            PVSName = PIC_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        ElseIf GSesh.Item("SolutionID") = 18 Or IsPastel2009BIProduct() Then
            PVSName = PIC_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        ElseIf GSesh.Item("SolutionID") = 13 Then
            PVSName = PIC_EXPRESS_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        ElseIf GSesh.Item("SolutionID") = 19 Or IsPastelXpress2009BIProduct() Then
            PVSName = PIC_EXPRESS_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        ElseIf GSesh.Item("SolutionID") = 4 Then
            PVSName = PIC_DBNAME_PREFIX_PAYROLL & GSesh.Item("PastelVersion") & UCase(PVSName)
        Else
            PVSName = PIC_DBNAME_PREFIX & GSesh.Item("PastelVersion") & UCase(PVSName)
        End If

        ' Runs last, so spaces and punctuation in both the version text and the folder part are
        ' filtered out.
        PVSName = LegitimisePVDBName(PVSName)

        Return PVSName
    End Function

    ''' <summary>
    ''' Opens a new frmPastelConfig instance, centred on screen, as a modal dialog and disposes it
    ''' once the dialog closes.
    ''' </summary>
    Public Sub PastelConnectWizard(msg As String)

        Dim ConfigForm As New frmPastelConfig

        Load(ConfigForm)
        CentreFormOnScreen(ConfigForm)

        If goShellInfo.HWND_Parent <> 0 Then

            ' -1 is HWND_TOPMOST, which keeps the dialog above other windows when the app is
            ' hosted in a parent window. Flags 3 are SWP_NOSIZE Or SWP_NOMOVE.
            SetWindowPos(ConfigForm.Handle.ToInt32, -1, 0, 0, 0, 0, 3)

        End If

        ConfigForm.ShowDialog()
        ' Dispose is needed after ShowDialog because closing a modal form only hides it and does
        ' not dispose it.
        ConfigForm.Dispose()

    End Sub

    ''' <summary>
    ''' Fills GSesh with the settings that later connect steps use: the PVS auto-connect flag,
    ''' PastelVersion, and the remote-server and DDF settings. When a qualifying product runs
    ''' outside ActiveX mode, it also derives PastelDatabase from a company folder that the user may
    ''' be asked to pick.
    ''' </summary>
    Public Sub SetPastelGlobals()

        ' True when at least one connection_info row has is_pvs_auto_connect set; CBool turns any
        ' non-zero count into True, so a count of 2 gives True and 0 gives False.
        GSesh.Item("UsePVSAutoConnection") = CBool(GData.GetDataValue("SELECT Count(*) FROM connection_info WHERE is_pvs_auto_connect <> 0;"))

        ' V11 products force the version to "11"; all others read PastelVersion from GAPP, with 0
        ' given to MapBlank as the fallback and the result trimmed.
        If IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
            GSesh.Item("PastelVersion") = "11"
        Else
            GSesh.Item("PastelVersion") = Trim(MapBlank(GAPP("PastelVersion", "Pastel"), 0))
        End If

        Dim conn_show_dlg As frmConnectionInfo
        Dim returnConnection As Boolean = True

        ' Manual configuration reads the remote flag, server name and DDF path from GAPP;
        ' otherwise they are copied from the ...Reg and PastelDDFPath session keys.
        If GSesh("ManualPervasiveConfig") Then
            GSesh.Item("UseRemotePervasiveServer") = MapBlank(GAPP("UseRemotePervasiveServer", "Pastel"), 0)
            GSesh.Item("PervasiveServer") = Trim(GAPP("PervasiveServer", "Pastel"))
            ' The DDF path falls back to the application folder and is passed through WrapPath.
            GSesh.Item("DefaultDDFPath") = WrapPath(MapBlank(GAPP("DefaultDDFPath", "Pastel"), My.Application.Info.DirectoryPath))
        Else
            ' Remote is 1 only when PervasiveModeReg is one of 1, 3, 5, 7 or 9, with a blank first
            ' mapped to 0; for example 3 gives 1, while 2 or a blank gives 0.
            GSesh.Item("UseRemotePervasiveServer") = IIf(IsIn(New Object() {1, 3, 5, 7, 9}, MapBlank(GSesh("PervasiveModeReg"), 0)), 1, 0)
            GSesh.Item("PervasiveServer") = GSesh("PervasiveServerReg")
            ' In automatic mode DefaultDDFPath may still be empty here; the block at the end of
            ' this method fills it from the company path.
            GSesh.Item("DefaultDDFPath") = GSesh.Item("PastelDDFPath")
        End If

        ' The prompt chain runs only for the listed version flags or product checks, and never
        ' when eLaunchMode is eActiveX.
        If (gblnPastelHighVer Or gblnPastelLowVer Or IsPastelAuditorBIProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct()) And eLaunchMode <> eRunMode.eActiveX Then

            ' An unattended run takes this empty branch, so it never sees the folder picker and
            ' PastelDatabase stays as it was.
            If gblnUnattendedExec Then

            ElseIf GSesh.Item("SolutionID") = 1 Or GSesh.Item("SolutionID") = 10 Or GSesh.Item("SolutionID") = 18 Or GSesh.Item("SolutionID") = 17 Or GSesh.Item("SolutionID") = 13 Or GSesh.Item("SolutionID") = 19 Or GSesh.Item("SolutionID") = 4 _
                Or IsPastelV11BIProduct() _
                Or IsPastelXpressV11BIProduct() Then

                ' A comparison with <= "" is true only for an empty value, so each test here means
                ' "not set yet"; an existing PastelDatabase skips the whole derivation.
                If GSesh.Item("PastelDatabase") <= "" Then
                    If GSesh.Item("PastelDatabase") <= "" Then
                        If GSesh.Item("PastelCompanyPath") <= "" Then
                            ' The folder picker appears only when PVS auto-connection is on. Every
                            ' branch asks for a file-system folder, and only SolutionID 4 uses a
                            ' different prompt text.
                            If GSesh.Item("UsePVSAutoConnection") Then
                                If IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                ElseIf GSesh.Item("SolutionID") = 1 Then
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                ElseIf GSesh.Item("SolutionID") = 10 Then
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                ElseIf GSesh.Item("SolutionID") = 18 Then
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                ElseIf GSesh.Item("SolutionID") = 17 Then
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                ElseIf GSesh.Item("SolutionID") = 13 Then
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                ElseIf GSesh.Item("SolutionID") = 19 Then
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                ElseIf GSesh.Item("SolutionID") = 4 Then
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Payroll Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                Else
                                    GSesh.Item("PastelCompanyPath") = GetUserSelectPath("Select your Pastel Company", 0, eBIF.BIF_RETURNONLYFSDIRS, False)
                                End If
                                ' An empty result means the picker was dismissed, which is turned
                                ' into the USER_CANCELLED error.
                                If GSesh.Item("PastelCompanyPath") <= "" Then
                                    GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
                                End If
                            End If
                        End If
                        ' Runs whenever PastelDatabase was empty, whether the company path came
                        ' from the picker or was already in the session.
                        GSesh.Item("PastelDatabase") = PVSNameDerivedFromPath(GSesh.Item("PastelCompanyPath"))
                    End If
                End If
            ElseIf GSesh.Item("SolutionID") = 2 Then
                'VBA Will handle connect for sales

            End If
        End If

        ' In automatic mode a known company path becomes the DDF path when none was supplied. For
        ' example, an empty PastelDDFPath with a company path set leaves DefaultDDFPath equal to
        ' that company path.
        If Not (GSesh.Item("ManualPervasiveConfig")) Then
            If GSesh.Item("PastelCompanyPath") > "" Then
                If GSesh.Item("DefaultDDFPath") <= "" Then
                    GSesh.Item("DefaultDDFPath") = GSesh("PastelCompanyPath")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the late-bound registration-check object, whose ProgID depends on PastelVersion,
    ''' then sets IsAuditor, Version and IsXpress as the product needs. Each property is set under
    ''' On Error Resume Next. Error 438 marks a library without that property, which raises
    ''' OLD_ISACTREG_VERSION only when ThrowIncompatVerErrors is True; otherwise the object is
    ''' returned as it is.
    ''' </summary>
    Public Function GetPastelRegCheckObject(Optional ByVal ThrowIncompatVerErrors As Boolean = True) As Object
        Dim PervVersion As Integer
        Dim RegLibNm As String
        Dim pr As Object

        ' A blank PastelVersion is treated as 8.
        PervVersion = MapBlank(GSesh.Item("PastelVersion"), 8)

        ' Only version 8 maps to the name without a suffix; every other version appends its
        ' number, so 9 gives IsActReg9 and 11 gives IsActReg11.
        If PervVersion = 8 Then
            RegLibNm = "IsActReg"
        Else
            If PervVersion = 9 Then
                RegLibNm = "IsActReg9"
            Else
                If PervVersion = 10 Then
                    RegLibNm = "IsActReg10"
                Else
                    RegLibNm = "IsActReg" & CStr(PervVersion)
                End If
            End If
        End If

        pr = TryGetObject(RegLibNm & ".clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
        If IsPastelAuditorBIProduct() Then
            'V9 Register Check DLL does have an Auditor property and has no properties for V10
            '-----------------------------------------------------------------------------------
            On Error Resume Next
            pr.IsAuditor = True
            ' 438 is the runtime error for a property or method the object does not support; any
            ' other error number is not acted on here.
            If Err.Number = 438 Then
                ' Trapping is restored before raising, so the raised error is not swallowed by
                ' Resume Next.
                On Error GoTo 0
                If ThrowIncompatVerErrors Then
                    GLOB.AXLentAdmin.Errors.Item("OLD_ISACTREG_VERSION").RaiseMe(New Object() {RegLibNm & ".dll"})
                End If
            Else
                On Error GoTo 0
            End If
        End If
        On Error Resume Next
        pr.Version = PervVersion
        If Err.Number = 438 Then
            On Error GoTo 0
            'V8,9 Register Check DLL does have a Version property and has no properties for V10
            '-----------------------------------------------------------------------------------
            If PervVersion > 8 Then
                If ThrowIncompatVerErrors Then
                    GLOB.AXLentAdmin.Errors.Item("OLD_ISACTREG_VERSION").RaiseMe(New Object() {RegLibNm & ".dll"})
                End If
            End If
        Else
            On Error GoTo 0
        End If

        If IsPastelExpressBICProduct() Then
            'V9 Register Check DLL does have an Xpress property and has no properties for V10
            '-----------------------------------------------------------------------------------
            On Error Resume Next
            pr.IsXpress = True
            If Err.Number = 438 Then
                On Error GoTo 0
                If ThrowIncompatVerErrors Then
                    GLOB.AXLentAdmin.Errors.Item("OLD_ISACTREG_VERSION").RaiseMe(New Object() {RegLibNm & ".dll"})
                End If
            Else
                On Error GoTo 0
            End If
        End If

        ' The caller receives the object; clearing the local variable only drops this method's own
        ' reference.
        GetPastelRegCheckObject = pr
        pr = Nothing

    End Function

    ''' <summary>
    ''' Creates the payroll registration-check object; unlike GetPastelRegCheckObject it ignores
    ''' PastelVersion and sets no properties.
    ''' </summary>
    Public Function GetPayrollRegCheckObject() As Object

        Dim pr As Object

        pr = TryGetObject("IsActPayrollReg.clsIsActPayrollReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
        GetPayrollRegCheckObject = pr
        pr = Nothing

    End Function

    ''' <summary>
    ''' Copies the server ID (through WrapPath) and the server name from the registration object
    ''' into GSesh. False is passed so that a library lacking IsAuditor, Version or IsXpress does
    ''' not raise here.
    ''' </summary>
    Public Sub SetPastelRegistrationSettings()
        Dim pr As Object

        pr = GetPastelRegCheckObject(False)

        With pr
            GSesh.Item("PastelServerID") = WrapPath(.ServerID)
            GSesh.Item("PastelServerName") = .ServerName
        End With
        pr = Nothing

    End Sub

    ''' <summary>
    ''' Same as SetPastelRegistrationSettings but reads the payroll object; both write
    ''' PastelServerID and PastelServerName, so whichever runs last wins.
    ''' </summary>
    Public Sub SetPayrollRegistrationSettings()
        Dim pr As Object

        pr = GetPayrollRegCheckObject()

        With pr
            GSesh.Item("PastelServerID") = WrapPath(.ServerID)
            GSesh.Item("PastelServerName") = .ServerName
        End With
        pr = Nothing

    End Sub

    ''' <summary>
    ''' Keeps only ASCII letters and digits by testing each Asc code against 65-90, 97-122 and
    ''' 48-57; every other character is dropped. For example "PAS11MY_CO-2" becomes "PAS11MYCO2". An
    ''' empty name skips the loop and returns Nothing.
    ''' </summary>
    Public Function LegitimisePVDBName(Name As String) As String
        Dim i As Integer, v As String, a As Integer, l As Integer
        l = Len(Name)
        For i = 1 To l
            v = Mid(Name, i, 1)
            a = Asc(v)
            If (a >= 65 And a <= 90) Or (a >= 97 And a <= 122) Or (a >= 48 And a <= 57) Then
                LegitimisePVDBName = LegitimisePVDBName + v
            Else
                LegitimisePVDBName = LegitimisePVDBName & ""
            End If
        Next i
    End Function

    ' DONE EXISTS TO HELP MIGRATION OF DLL BASED VERSIONS AND CONNECT WIZZARD
    Public Sub CreateEvoServer(Path As String, Optional ByVal ForEvolution As Boolean = False, Optional ByVal CreatePathIfNotExists As Boolean = False, _
                               Optional ByVal MetaDataCABName As String = "metadata.cab", _
                               Optional ByVal TemplatesCABName As String = "templates.cab")
        ' Makes sure the .svd metadata file exists under Path and points the session at it. If the
        ' file is missing, the folder is created or an error is raised, and the metadata CAB is
        ' expanded into the file. The templates CAB is expanded only when the Templates folder is
        ' new, then GData is rebuilt and UpdateRKLMDBPath(True) runs. If the file already exists,
        ' only the session keys and the saved Conn setting are updated.
        Dim SvdName As String
        Dim ExpandObj As ObvoLor.PLExpand
        Dim UpdatePath As String
        Dim TemplatesPath As String

        'Remove trailing backslash from path
        '-----------------------------------
        If Right(Path, 1) = "\" Then Path = Left(Path, Len(Path) - 1)

        SvdName = WrapPath(Path) & "evdavia.svd"
        If gblnTracing Then TraceLogMsg("Expected Metadata : " & SvdName, "CALL ROUTINE")

        ' DoesFileExist gets False here, where a missing file selects the build branch, and True
        ' for the three required inputs below.
        If Not DoesFileExist(SvdName, False) Then
            ' A missing folder is created only when CreatePathIfNotExists is set; otherwise
            ' ForEvolution chooses which of two errors names the path.
            If Dir(Path, vbDirectory) <= "" Then
                If CreatePathIfNotExists Then
                    If gblnTracing Then TraceLogMsg("Creating Folder : " & Path, "CALL ROUTINE")
                    CreateFolder(Path)
                    If gblnTracing Then TraceLogMsg("Created Folder : " & Path, "CALL ROUTINE")
                Else
                    If ForEvolution Then
                        GLOB.AXLentAdmin.Errors.Item("EVO_META_PATH_NOT_EXISTS").RaiseMe(New Object() {Path})
                    Else
                        GLOB.AXLentAdmin.Errors.Item("SPECIFIED_DATA_PATH_DOES_NOT_EXIST").RaiseMe(New Object() {Path})
                    End If
                End If
            End If

            ' expand.exe is taken from UpdateRepositoryPath, while both CAB files come from the
            ' application folder.
            UpdatePath = GSesh.Item("UpdateRepositoryPath") & "expand.exe"
            TemplatesPath = WrapPath(Path) & "Templates"

            Dim MetaDataFileName As String = WrapPath(My.Application.Info.DirectoryPath) & MetaDataCABName
            Dim TemplatesDataFileName As String = WrapPath(My.Application.Info.DirectoryPath) & TemplatesCABName

            If gblnTracing Then TraceLogMsg("Check Exists : " & MetaDataFileName, "CALL ROUTINE")
            DoesFileExist(MetaDataFileName, True)
            If gblnTracing Then TraceLogMsg("Check Exists : " & TemplatesDataFileName, "CALL ROUTINE")
            DoesFileExist(TemplatesDataFileName, True)
            If gblnTracing Then TraceLogMsg("Check Exists : " & UpdatePath, "CALL ROUTINE")
            DoesFileExist(UpdatePath, True)

            ExpandObj = New ObvoLor.PLExpand

            ' The metadata CAB is always expanded into the .svd file. The Templates folder is
            ' filled only when it did not exist, so templates already on disk are left as they
            ' are.
            ExpandObj.ExpandCAB(UpdatePath, MetaDataFileName, SvdName, False)
            If Dir(TemplatesPath, vbDirectory) <= "" Then
                If gblnTracing Then TraceLogMsg("Creating Folder : " & TemplatesPath, "CALL ROUTINE")
                CreateFolder(TemplatesPath)
                If gblnTracing Then TraceLogMsg("Expanding CAB : " & TemplatesDataFileName & " to [" & TemplatesPath & "]", "CALL ROUTINE")
                ExpandObj.ExpandCAB(UpdatePath, TemplatesDataFileName, TemplatesPath, True)
            End If

            ' ServerPath is the folder of Conn with a separator added, and Conn is also saved
            ' through GAPP under Publisher.
            GSesh.Item("Conn") = SvdName
            GSesh.Item("DefaultTemplatePath") = WrapPath(TemplatesPath)
            GSesh.Item("ServerPath") = WrapPath(StripPathFromFile(GSesh.Item("Conn")))
            GAPP.SaveSetting("Conn", GSesh.Item("Conn"), "Publisher")

            ' GData is replaced before the connection string is set and replaced again after
            ' UpdateRKLMDBPath, so later callers start from a new CData rather than the one used
            ' for this setup.
            GData = New CData
            If gblnTracing Then TraceLogMsg("Setting Connection String", "CALL ROUTINE")
            GData.ConnectionString = SVDConn("")
            If gblnTracing Then TraceLogMsg("UpdateRKLMDBPath (True)", "CALL ROUTINE")
            UpdateRKLMDBPath(True)
            GData = New CData
        Else
            If gblnTracing Then TraceLogMsg("MetaData Exists : " & SvdName, "CALL ROUTINE")
            If gblnTracing Then TraceLogMsg("Setting Connection String", "CALL ROUTINE")

            GSesh.Item("Conn") = SvdName
            ' TemplatesPath is rebuilt here because only the other branch assigned it.
            TemplatesPath = WrapPath(Path) & "Templates"
            GSesh.Item("DefaultTemplatePath") = WrapPath(TemplatesPath)
            GSesh.Item("ServerPath") = WrapPath(StripPathFromFile(GSesh.Item("Conn")))
            GAPP.SaveSetting("Conn", GSesh.Item("Conn"), "Publisher")
        End If
    End Sub

    ''' <summary>
    ''' Returns 7 when the advanced check passes or the code runs in the IDE, 6 when the standard
    ''' check passes, and 6 during a trial with days left. An expired trial calls RaiseMe on one of
    ''' three errors instead. The registered and trial flags in GSesh are reset to False first, so
    ''' each call reflects only this check.
    ''' </summary>
    Public Function GetEvolutionLicenseLevel() As Integer
        If gblnTracing Then TraceLogMsg("GetEvolutionLicenseLevel", "CALL ROUTINE")
        GSesh.Item("EvoAccountingRegistered") = False
        GSesh.Item("EvoPayrollRegistered") = False
        GSesh.Item("EvoInTrial") = False
        Dim attachAdvanced As Boolean
        Dim attachAccounts As Boolean
        ' Every registration check uses the four @EVOCOMMON_* session keys, which
        ' EvolutionLogonManual fills when they are empty.
        If IsAdvBICRegistered(GSesh.Item("@EVOCOMMON_SERVER@"), GSesh.Item("@EVOCOMMON_USER@"), GSesh.Item("@EVOCOMMON_PASSWORD@"), GSesh.Item("@EVOCOMMON_CATALOG@")) Or RunningInIDE() Then
            GetEvolutionLicenseLevel = 7
            ' Registered paths store -1 in TimeBombDaysLeft, the same value that
            ' GetBIEngineLicenseLevel and GetSybizLicenseLevel use.
            GSesh.Item("TimeBombDaysLeft") = -1
            attachAdvanced = True
            GSesh.Item("EvoOLAPRegistered") = IsOLAPBICRegistered(GSesh.Item("@EVOCOMMON_SERVER@"), GSesh.Item("@EVOCOMMON_USER@"), GSesh.Item("@EVOCOMMON_PASSWORD@"), GSesh.Item("@EVOCOMMON_CATALOG@"))
            GSesh.Item("RequestServerRegistered") = IsWEBBICRegistered(GSesh.Item("@EVOCOMMON_SERVER@"), GSesh.Item("@EVOCOMMON_USER@"), GSesh.Item("@EVOCOMMON_PASSWORD@"), GSesh.Item("@EVOCOMMON_CATALOG@"))
        Else
            If IsBICRegistered(GSesh.Item("@EVOCOMMON_SERVER@"), GSesh.Item("@EVOCOMMON_USER@"), GSesh.Item("@EVOCOMMON_PASSWORD@"), GSesh.Item("@EVOCOMMON_CATALOG@")) Then
                GetEvolutionLicenseLevel = 6
                GSesh.Item("TimeBombDaysLeft") = -1
                attachAccounts = True
            End If

            ' Reached only inside the outer Else, so it runs when the standard check also failed.
            If Not attachAccounts And Not attachAdvanced Then
                GSesh.Item("EvoInTrial") = True
                ' Timebomb gives the days left at the ePastelLowEnd level; zero or less means the
                ' trial is over.
                GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.ePastelLowEnd, False, "", False, -1)

                If GSesh.Item("TimeBombDaysLeft") <= 0 Then
                    ' The error is chosen by case: BypassTrial gives TRIAL_PERIOD_BYPASSED, a
                    ' terminal server gives TRIAL_PERIOD_INVALID_ON_TERMINAL_SERVER, and anything
                    ' else gives the not-licensed error.
                    If GSesh("BypassTrial") Then
                        GLOB.AXLentAdmin.Errors.Item("TRIAL_PERIOD_BYPASSED").RaiseMe()
                    Else
                        If IsThisTerminalServer() Then
                            GLOB.AXLentAdmin.Errors.Item("TRIAL_PERIOD_INVALID_ON_TERMINAL_SERVER").RaiseMe()
                        Else
                            GLOB.AXLentAdmin.Errors.Item("PRODUCT_NOT_LICENSED_FOR_PASTEL_PARTNER").RaiseMe()
                        End If
                    End If
                Else
                    ' A trial with days left gets the standard level 6 and sets
                    ' EvoGenieRegistered.
                    GetEvolutionLicenseLevel = 6
                    GSesh.Item("EvoGenieRegistered") = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns level 1 with no trial countdown and stores a fixed CompanyName, without any
    ''' registration check.
    ''' </summary>
    Public Function GetBIEngineLicenseLevel() As Integer
        Dim LicenseLevel As Integer

        GSesh.Item("CompanyName") = "Evdavia (Pty) Ltd"
        LicenseLevel = 1
        GSesh.Item("TimeBombDaysLeft") = -1
        GetBIEngineLicenseLevel = LicenseLevel
    End Function

    ''' <summary>
    ''' Copies identity and period values from the registration object into GSesh and
    ''' GIntegrationSesh. It then returns 1 for the advanced licence, or 2 for the standard licence
    ''' or a trial with days left, and raises an error once the trial has run out.
    ''' </summary>
    Public Function GetSybizLicenseLevel() As Integer

        Dim LicenseLevel As Integer
        Dim rg As Object

        rg = GetSybizRegCheckObject()

        ' Resume Next covers the whole copy block, so a property the object lacks is skipped and
        ' the rest are still copied. DataHomePath is set on the object from the catalog before the
        ' period values are read.
        On Error Resume Next
        GSesh.Item("CompanyName") = rg.SerialNumber
        rg.DataHomePath = GSesh.Item("@AUTO_CONN_CATALOG@")
        GIntegrationSesh.Item("@DATAHOMEPATH@") = GSesh.Item("@AUTO_CONN_CATALOG@")
        ' Each key is marked public right after it is set, which makes GetIntegrationVariablesCmd
        ' emit it with the _public prefix instead of _private.
        GIntegrationSesh.SetPublic("@DATAHOMEPATH@")

        GIntegrationSesh.Item("@FINYEARSTARTDATE@") = rg.FinYearStartDate
        GIntegrationSesh.SetPublic("@FINYEARSTARTDATE@")
        GIntegrationSesh.Item("@FINYEARENDDATE@") = rg.FinYearEndDate
        GIntegrationSesh.SetPublic("@FINYEARENDDATE@")
        GIntegrationSesh.Item("@CURRPERIODSTARTDATE@") = rg.CurrPeriodStartDate
        GIntegrationSesh.SetPublic("@CURRPERIODSTARTDATE@")
        GIntegrationSesh.Item("@CURRPERIODENDDATE@") = rg.CurrPeriodEndDate
        GIntegrationSesh.SetPublic("@CURRPERIODENDDATE@")
        GIntegrationSesh.Item("@FINYEARSTARTPERIOD@") = rg.FinYearStartPeriod
        GIntegrationSesh.SetPublic("@FINYEARSTARTPERIOD@")
        GIntegrationSesh.Item("@FINYEARENDPERIOD@") = rg.FinYearEndPeriod
        GIntegrationSesh.SetPublic("@FINYEARENDPERIOD@")
        GIntegrationSesh.Item("@CURRPERIOD@") = rg.CurrPeriod
        GIntegrationSesh.SetPublic("@CURRPERIOD@")
        ' Trapping is turned back on before the licence properties are read, so a failure there is
        ' not hidden.
        On Error GoTo 0

        ' The advanced licence gives level 1 and the standard licence gives level 2.
        If rg.IsSybizBIAdvancedLicensed Then
            LicenseLevel = 1
            GSesh.Item("TimeBombDaysLeft") = -1
            rg = Nothing
        Else
            If rg.IsSybizBIStandardLicensed Then
                LicenseLevel = 2
                GSesh.Item("TimeBombDaysLeft") = -1
                rg = Nothing
            Else
                ' The object is released before Timebomb is called, as in the two licensed
                ' branches.
                rg = Nothing
                GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eLowEnd, False, "", False, -1)
                If GSesh.Item("TimeBombDaysLeft") <= 0 Then
                    If GSesh("BypassTrial") Then
                        GLOB.AXLentAdmin.Errors.Item("TRIAL_PERIOD_BYPASSED").RaiseMe()
                    Else
                        If IsThisTerminalServer() Then
                            GLOB.AXLentAdmin.Errors.Item("TRIAL_PERIOD_INVALID_ON_TERMINAL_SERVER").RaiseMe()
                        Else
                            GLOB.AXLentAdmin.Errors.Item("PRODUCT_NOT_LICENSED_FOR_SYSTEM").RaiseMe()
                        End If
                    End If
                Else
                    ' A trial with days left gets the standard level 2.
                    LicenseLevel = 2
                End If
            End If
        End If

        GetSybizLicenseLevel = LicenseLevel
    End Function

    ''' <summary>
    ''' Always returns 1, with no check.
    ''' </summary>
    Public Function GetVIPLicenseLevel() As Integer
        Dim LicenseLevel As Integer

        LicenseLevel = 1

        GetVIPLicenseLevel = LicenseLevel
    End Function

    ''' <summary>
    ''' Chooses between eTrialPeriod and ePastelHighEnd. A trial requires IsBICore, no demo mode and
    ''' a positive TrialMechanismDays. It also requires either a trial company record or NoLicense,
    ''' depending on the licensing mode GIntegrator reports.
    ''' </summary>
    Public Function GetSageLicenseLevel(ThrowErrors As Boolean) As Integer
        Dim IsTrial As Boolean
        If IsBICore() Then
            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                If TrialCompanySVDRecord() And Not GIntegrator.RunInDemoMode And GIntegrator.Licensing.TrialMechanismDays > 0 Then
                    IsTrial = True
                Else
                    IsTrial = False
                End If
            Else
                If GIntegrator.NoLicense And Not GIntegrator.RunInDemoMode And GIntegrator.Licensing.TrialMechanismDays > 0 Then
                    IsTrial = True
                Else
                    IsTrial = False
                End If
            End If
        Else
            IsTrial = False
        End If

        If IsTrial Then
            ' The global trial flag is set only on the trial path and nothing here clears it, so
            ' an earlier True stays set.
            gblnTrialPeriodActive = True
            Return eLicenseLevel.eTrialPeriod
        Else
            Return eLicenseLevel.ePastelHighEnd
        End If

    End Function

    ''' <summary>
    ''' Builds the -V database, -W company path and -U DDF path switches from GSesh, each with a
    ''' leading space. The -W switch is gated on PastelDatabase, not on PastelCompanyPath.
    ''' PastelDatabase is not passed through Replace; when it comes from PVSNameDerivedFromPath it
    ''' holds only letters and digits.
    ''' </summary>
    Public Function GetPastelPartnerCmd() As String
        Dim cmd As String
        If GSesh.Item("PastelDatabase") > "" Then cmd = cmd & " -V" & GSesh.Item("PastelDatabase")
        ' As in the builders below, hyphens inside a value are replaced with [__], so a hyphen in
        ' a path does not appear in the output.
        If GSesh.Item("PastelDatabase") > "" Then cmd = cmd & " -W" & _
                                                        Replace(GSesh.Item("PastelCompanyPath"), "-", "[__]")
        If GSesh.Item("PastelDDFPath") > "" Then cmd = cmd & " -U" & _
                                                        Replace(GSesh.Item("PastelDDFPath"), "-", "[__]")
        GetPastelPartnerCmd = cmd

    End Function

    Public Function GetAutoConnectCmd() As String
        Dim cmd As String

        If GSesh.Item("@WORKINGSET@") > "" Then
            cmd = cmd & " -1WS" & _
                        IIf(GSesh.Item("@WORKINGSET_ETL@"), "E", "") & _
                        IIf(GSesh.Item("@WORKINGSET_USE_PRIOR_DB@"), "P", "") & _
                  "=" & _
                  Replace(GSesh.Item("@WORKINGSET@"), "-", "[__]")
        Else
            ' The -1, -2, -3 and -5 switches (server, catalog, user, password) are emitted only
            ' outside BICore, and each only when its value is set.
            If Not IsBICore() Then
                If GSesh.Item("@AUTO_CONN_SERVER@") > "" Then _
                    cmd = cmd & " -1" & _
                          Replace(GSesh.Item("@AUTO_CONN_SERVER@"), "-", "[__]")
                If GSesh.Item("@AUTO_CONN_CATALOG@") > "" Then _
                    cmd = cmd & " -2" & _
                          Replace(GSesh.Item("@AUTO_CONN_CATALOG@"), "-", "[__]")
                If GSesh.Item("@AUTO_CONN_USER@") > "" Then _
                    cmd = cmd & " -3" & _
                          Replace(GSesh.Item("@AUTO_CONN_USER@"), "-", "[__]")
                ' The password has its hyphens replaced first and is then passed through Scramble
                ' with a fixed key, so the value on the command line is not the plain text.
                If GSesh.Item("@AUTO_CONN_PASSWORD@") > "" Then _
                    cmd = cmd & " -5" & _
                          Scramble(Replace(GSesh.Item("@AUTO_CONN_PASSWORD@"), "-", "[__]"), "~@p$a*s", False)
            End If
        End If

        GetAutoConnectCmd = cmd

    End Function

    ''' <summary>
    ''' Emits switches for the access level, the logon user and password, and the report maintenance
    ''' level.
    ''' </summary>
    Public Function GetSecurityCmd() As String
        Dim cmd As String

        ' The access level is used only when it is numeric and above 0, and the switch letter
        ' depends on IsVIPBIProduct: -J when it is true, -7 otherwise.
        If IsNumeric(GSesh.Item("@USER_ACCESS_LEVEL_ID@")) Then
            If GSesh.Item("@USER_ACCESS_LEVEL_ID@") > 0 Then
                If IsVIPBIProduct() Then
                    cmd = cmd & " -J" & GSesh.Item("@USER_ACCESS_LEVEL_ID@")
                Else
                    cmd = cmd & " -7" & GSesh.Item("@USER_ACCESS_LEVEL_ID@")
                End If
            End If
        End If

        If GSesh.Item("@LOGON_USER@") > "" Then _
            cmd = cmd & " -I" & _
                        Replace(GSesh.Item("@LOGON_USER@"), "-", "[__]")
        ' The password switch is gated on @LOGON_USER@, not on the password, so a set user with an
        ' empty password still yields an -E switch.
        If GSesh.Item("@LOGON_USER@") > "" Then _
            cmd = cmd & " -E" & _
                        Scramble(Replace(GSesh.Item("@LOGON_PASSWORD@"), "-", "[__]"), "~@p$a*s", False)

        If GSesh.Item("@REPORT_MAINT_LEVEL@") > "" Then _
            cmd = cmd & " -8" & _
                        Replace(GSesh.Item("@REPORT_MAINT_LEVEL@"), "-", "[__]")

        GetSecurityCmd = cmd

    End Function
    ''' <summary>
    ''' Emits switches only when IsVIPBIProduct is true: -7 for the launch password, -W for the data
    ''' path and -6 for the company number.
    ''' </summary>
    Public Function GetVIPPayrollCmd() As String
        Dim cmd As String

        If IsVIPBIProduct() Then
            If GSesh.Item("@LAUNCH_PASSWORD@") > "" Then
                cmd = cmd & " -7" & _
                            Replace(GSesh.Item("@LAUNCH_PASSWORD@"), "-", "[__]")
            End If
            If GSesh.Item("@VIP_DATA_PATH@") > "" Then
                cmd = cmd & " -W" & _
                            Replace(GSesh.Item("@VIP_DATA_PATH@"), "-", "[__]")
            End If
            If GSesh.Item("@VIP_COMPANY_NUMBER@") > "" Then
                cmd = cmd & " -6" & _
                            Replace(GSesh.Item("@VIP_COMPANY_NUMBER@"), "-", "[__]")
            End If
        End If

        GetVIPPayrollCmd = cmd
    End Function

    ''' <summary>
    ''' The row mask switch is -M for the two IsEvolution... product checks and -9 otherwise.
    ''' </summary>
    Public Function GetRowMaskCmd() As String
        Dim cmd As String

        If GSesh.Item("@ROWMASK@") > "" Then _
                cmd = cmd & IIf(ISEvolutionBICProduct() Or IsEvolutionPayrollBICProduct(), " -M", " -9") & _
                          Replace(GSesh.Item("@ROWMASK@"), "-", "[__]")
        GetRowMaskCmd = cmd
    End Function

    ''' <summary>
    ''' Collects {NAME=value} blocks for the tenant code, repository code and DB type, plus the
    ''' integration variables under BICore. The whole run is prefixed with " -J" only when something
    ''' was added. For example, a tenant code of "T-1" with everything else empty gives "
    ''' -J{TENANT_CODE=T[__]1}".
    ''' </summary>
    Public Function GetTenantCmd(Optional ByVal AppendOrderedParametersVariableForDrillDowns As Boolean = False) As String
        Dim cmd As String

        If GSesh.Item("@TENANT_CODE@") > "" Then
            cmd = cmd & "{TENANT_CODE=" & Replace(GSesh.Item("@TENANT_CODE@"), "-", "[__]") & "}"
        End If
        If GSesh.Item("@REPOSCODE@") > "" Then
            cmd = cmd & "{REPOSCODE=" & Replace(GSesh.Item("@REPOSCODE@"), "-", "[__]") & "}"
        End If
        If GSesh.Item("@DBTYPE@") > "" Then
            cmd = cmd & "{DBTYPE=" & Replace(GSesh.Item("@DBTYPE@"), "-", "[__]") & "}"
        End If
        ' GetIntegrationVariablesCmd skips the three keys above, so they are not emitted twice.
        If IsBICore() Then
            cmd = cmd & GetIntegrationVariablesCmd()
        End If

        If AppendOrderedParametersVariableForDrillDowns Then
            ' InStr finds ORDEREDPARAMS anywhere, including inside an integration variable block
            ' such as _publicORDEREDPARAMS, and in that case no second block is added.
            If InStr(cmd, "ORDEREDPARAMS") <= 0 Then
                cmd = cmd & "{ORDEREDPARAMS=1}"
            End If
        End If


        ' With nothing collected the result is an empty string, not a bare -J.
        If cmd > "" Then cmd = " -J" & cmd

        GetTenantCmd = cmd

    End Function

    Public Function GetIntegrationVariablesCmd() As String
        Dim cmd As String
        Dim iKeys As Object
        Dim PublicScopedKeys As Object
        Dim j As Integer
        Dim prefix As String

        iKeys = GIntegrationSesh.GetKeyListArray
        PublicScopedKeys = GIntegrationSesh.GetPublicScopedList

        For j = LBound(iKeys) To UBound(iKeys)
            ' The skip list holds the three keys that GetTenantCmd emits itself, plus four others
            ' that are never forwarded.
            If Not IsIn(New Object() {"LastActiveConnectionUsesPVSAutoConnect", "LastActiveConnectionID", "@TENANT_CODE@", "@DBTYPE@", "@PSWDAUTOGET@", "@REPOSCODE@", "@USINGRESOURCEFILES@"}, iKeys(j)) Then
                If GIntegrationSesh.Item(iKeys(j)) > "" Then
                    ' Scope comes from GetPublicScopedList, which reflects SetPublic calls such as
                    ' those in GetSybizLicenseLevel.
                    If IsIn(PublicScopedKeys, iKeys(j)) Then
                        prefix = "_public"
                    Else
                        prefix = "_private"
                    End If

                    cmd = cmd & "{" & prefix & Replace(iKeys(j), "@", "") & "=" & Replace(GIntegrationSesh.Item(iKeys(j)), "-", "[__]") & "}"
                End If
            End If
        Next j

        Return cmd
    End Function

    Public Function GetEvolutionCmd() As String
        Dim cmd As String

        If GSesh.Item("@EVOCOMMON_SERVER@") > "" Then _
            cmd = cmd & " -6" & _
                        Replace(GSesh.Item("@EVOCOMMON_SERVER@"), "-", "[__]")
        If GSesh.Item("@EVOCOMMON_CATALOG@") > "" Then _
            cmd = cmd & " -7" & _
                        Replace(GSesh.Item("@EVOCOMMON_CATALOG@"), "-", "[__]")
        If GSesh.Item("@EVOCOMMON_USER@") > "" Then _
            cmd = cmd & " -8" & _
                        Replace(GSesh.Item("@EVOCOMMON_USER@"), "-", "[__]")
        If GSesh.Item("@EVOCOMMON_PASSWORD@") > "" Then _
            cmd = cmd & " -0" & _
                        Scramble(Replace(GSesh.Item("@EVOCOMMON_PASSWORD@"), "-", "[__]"), "~@p$a*s", False)

        GetEvolutionCmd = cmd

    End Function

    Public Sub EvolutionLogonManual()
        Dim CommServer As String
        Dim CommDatabase As String
        Dim CommUserName As String
        Dim CommPassword As String
        Dim conn_show_dlg As frmConnectionInfo

        If GSesh.Item("@EVOCOMMON_CATALOG@") <= "" Then
            ' The direct-launch check comes before any dialog is built, so a launch that is not
            ' allowed never shows the prompt.
            If Not GSesh.Item("AllowEvolutionDirectLaunch") Then
                GLOB.AXLentAdmin.Errors.Item("EVO_DIRECT_LAUNCH_NOT_ALLOWED").RaiseMe()
            End If

            CommServer = GetKeyValueEncrypted("EVOCOMMON_SERVER", "")
            CommDatabase = GetKeyValueEncrypted("EVOCOMMON_CATALOG", "")
            CommUserName = GetKeyValueEncrypted("EVOCOMMON_USER", "")
            CommPassword = GetKeyValueEncrypted("EVOCOMMON_PASSWORD", "")


            conn_show_dlg = New frmConnectionInfo
            Load(conn_show_dlg)
            CentreFormOnScreen(conn_show_dlg)
            With conn_show_dlg


                .BuildForAutoConnectLogon("Enter Evolution Common Database Details", "", "Database", "User", "", CommServer, CommDatabase, CommUserName, CommPassword, True, -1, -1, True, True, True, True, "", False, False, False, True, False, False, False)
                .ShowDialog()
                ' Check if clicked cancel and act accordingly
                If .Cancelled Then
                    ' The dialog is closed before USER_CANCELLED is raised, so the error does not
                    ' leave it open.
                    conn_show_dlg.Close()
                    conn_show_dlg = Nothing
                    GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
                Else
                    ' Values are copied as typed; nothing here checks that the connection works.
                    GSesh.Item("@EVOCOMMON_SERVER@") = .txtServer.Text

                    GSesh.Item("@EVOCOMMON_CATALOG@") = .txtCat.Text

                    GSesh.Item("@EVOCOMMON_USER@") = .txtUID.Text

                    GSesh.Item("@EVOCOMMON_PASSWORD@") = .txtPWD.Text

                    conn_show_dlg.Close()
                    conn_show_dlg = Nothing

                End If
            End With
        End If

        ' This stage is independent of the first: an already set @EVOCOMMON_CATALOG@ does not skip
        ' it.
        If GSesh.Item("@AUTO_CONN_CATALOG@") <= "" Then
            If Not GSesh.Item("AllowEvolutionDirectLaunch") Then
                GLOB.AXLentAdmin.Errors.Item("EVO_DIRECT_LAUNCH_NOT_ALLOWED").RaiseMe()
            End If

            CommServer = GetKeyValueEncrypted("AUTO_CONN_SERVER", "")
            CommDatabase = GetKeyValueEncrypted("AUTO_CONN_CATALOG", "")
            CommUserName = GetKeyValueEncrypted("AUTO_CONN_USER", "")
            CommPassword = GetKeyValueEncrypted("AUTO_CONN_PASSWORD", "")


            conn_show_dlg = New frmConnectionInfo
            Load(conn_show_dlg)
            CentreFormOnScreen(conn_show_dlg)

            With conn_show_dlg

                .BuildForAutoConnectLogon(GLOB.AXLentAdmin.GetLabel("PROMPT_CO_CONNECT", Nothing), "", "Database", "User", "", CommServer, CommDatabase, CommUserName, CommPassword, True, -1, -1, True, True, True, True, "", False, False, False, True, False, False, False)
                .ShowDialog()
                ' Check if clicked cancel and act accordingly
                If .Cancelled Then
                    conn_show_dlg.Close()
                    conn_show_dlg = Nothing
                    GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
                Else
                    GSesh.Item("@AUTO_CONN_SERVER@") = .txtServer.Text
                    GSesh.Item("@AUTO_CONN_CATALOG@") = .txtCat.Text
                    GSesh.Item("@AUTO_CONN_USER@") = .txtUID.Text
                    GSesh.Item("@AUTO_CONN_PASSWORD@") = .txtPWD.Text

                    conn_show_dlg.Close()
                    conn_show_dlg = Nothing

                End If
            End With

        End If

    End Sub

    Public Sub CreateOrConnectEvoServer(Optional ByVal UseINIFilePathToSVD As Boolean = False)

        If gblnTracing Then
            TraceLogMsg("Evo Server : " & GSesh.Item("@AUTO_CONN_SERVER@"), "CALL ROUTINE")
            TraceLogMsg("Evo DB : " & GSesh.Item("@AUTO_CONN_CATALOG@"), "CALL ROUTINE")
            TraceLogMsg("Evo USer : " & GSesh.Item("@AUTO_CONN_USER@"), "CALL ROUTINE")
        End If

        Dim pv As String

        If Not UseINIFilePathToSVD Then
            pv = GetBICRepositoryPath(GSesh.Item("@AUTO_CONN_SERVER@"), GSesh.Item("@AUTO_CONN_USER@"), GSesh.Item("@AUTO_CONN_PASSWORD@"), GSesh.Item("@AUTO_CONN_CATALOG@"))
        Else
            pv = GSesh.Item("ServerPath")
        End If

        ' A result that starts with the ten characters "Exception:" carries a message, and Mid
        ' from position 11 passes only the text after that prefix to the error.
        If Left(pv, 10) = "Exception:" Then
            GLOB.AXLentAdmin.Errors.Item("EVO_DLL_EXCEPTION_GET_META_PATH").RaiseMe(New Object() {Mid(pv, 11)})
        End If

        ' The result is cut at the first null character, so "C:\Meta" followed by a null and
        ' padding becomes "C:\Meta".
        Dim i As Integer = InStr(pv, vbNullChar)
        If i > 0 Then pv = Left(pv, i - 1)

        pv = Trim(pv)
        If pv <> "" Then
            pv = WrapPath(pv)

            CreateEvoServer(pv, True, False)
        Else
            ' When no path came back, ServerPath is used if it is set and is not just "\".
            ' Otherwise the folder is EvoBICMetaData at the root of the Windows drive, so a
            ' Windows folder of C:\Windows gives C:\EvoBICMetaData\.
            If GSesh.Item("ServerPath") > "" And GSesh.Item("ServerPath") <> "\" Then
                pv = WrapPath(GSesh.Item("ServerPath"))
            Else
                pv = WrapPath(WrapPath(Left$(GetWindowsDir, 2)) & "EvoBICMetaData")
            End If

            CreateEvoServer(pv, True, False)
        End If
    End Sub

    Public Function GetEvoBICRegCoClean() As String
        Dim pv As String

        pv = GetBICRegisteredCompany(GSesh.Item("@EVOCOMMON_SERVER@"), GSesh.Item("@EVOCOMMON_USER@"), GSesh.Item("@EVOCOMMON_PASSWORD@"), GSesh.Item("@EVOCOMMON_CATALOG@"))
        Dim i As Integer = InStr(pv, vbNullChar)
        If i > 0 Then pv = Left(pv, i - 1)

        pv = Trim(pv)
        GetEvoBICRegCoClean = pv
    End Function

    ''' <summary>
    ''' Offers to run MetaBaseUpdateScript from UpdateRepositoryPath when CurrentMBVer lies between
    ''' the floor and the threshold, inclusive. The versions are compared as strings, so ordering
    ''' goes character by character; for example "6.9" counts as greater than "6.10".
    ''' </summary>
    Public Sub AutoUpgradeEvolutionMetaBase(CurrentMBVer As String, _
                                            MetaBaseVersionUpdateFloor As String, _
                                            MetaBaseVersionUpdateThreshold As String, _
                                            MetaBaseUpdateScript As String)

        ' These static flags last for the life of the process. Once the user accepts, later calls
        ' upgrade without asking; once they decline, later calls neither ask nor warn again.
        Static gblnUpdatedAccepted As Boolean
        Static gblnUpdatedCancelled As Boolean

        Dim optnsStyle As MsgBoxStyle

        Dim optnsDetailStyle As Integer
        Dim UpdatePath As String
        Dim AlertMsg As String

        Dim DoUpgrade As Boolean


        On Error GoTo Error_handler

        ' Auto-upgrade is skipped when it is switched off, or when running in metabase-update or
        ' batch-script mode.
        If GSesh.Item("EvoAutoUpgradeOff") Or eLaunchMode = eRunMode.eMetabaseUpdate Or eLaunchMode = eRunMode.eRunBatchScript Then
            GoTo Exit_Sub
        End If

        ' 4096 is the system-modal message box style, and it is added to both prompts.
        optnsDetailStyle = 4096

        If CurrentMBVer <= MetaBaseVersionUpdateThreshold And CurrentMBVer >= MetaBaseVersionUpdateFloor Then
            DoUpgrade = True
            ' Unattended runs force acceptance to False, so they never upgrade and, because the
            ' warning is skipped too, end without any message.
            If gblnUnattendedExec Then
                gblnUpdatedAccepted = False
            Else
                If Not gblnUpdatedCancelled Then
                    If Not gblnUpdatedAccepted Then
                        AlertMsg = "Evolution BIC MetaBase Repository needs to be upgraded. Would you like to upgrade now?"
                        optnsStyle = vbYesNo + vbQuestion + optnsDetailStyle

                        gblnUpdatedAccepted = MsgBox(AlertMsg, optnsStyle, "Confirm Upgrade " & MetaBaseUpdateScript, "", 0) = vbYes
                    End If
                End If
            End If

        Else
            DoUpgrade = False
        End If

        If DoUpgrade Then
            If gblnUpdatedAccepted Then
                If CurrentMBVer <= MetaBaseVersionUpdateThreshold Then
                    UpdatePath = GSesh.Item("UpdateRepositoryPath") & MetaBaseUpdateScript
                    If DoesFileExist(UpdatePath, False) Then
                        Call UpdateMetabase(GSesh.Item("UpdateRepositoryPath") & MetaBaseUpdateScript, False, True, Nothing)
                    Else
                        GLOB.AXLentAdmin.Errors.Item("ALR_FILE_MISSING").RaiseMe(New Object() {UpdatePath})
                    End If
                End If

            Else
                If Not gblnUnattendedExec Then
                    If Not gblnUpdatedCancelled Then
                        MsgBox("The Evolution BIC should not be used until it is upgraded.", vbExclamation + optnsDetailStyle, "Outdated Repository", "", 0)
                        gblnUpdatedCancelled = True
                    Else
                        gblnUpdatedCancelled = True
                    End If
                End If
            End If
        End If


Exit_Sub:
        Exit Sub
' Errors go to AppEventErrorHandler when a user is present and only to the log when unattended;
' both paths then leave through Exit_Sub.
Error_handler:

        If Not gblnUnattendedExec Then
            AppEventErrorHandler(Err.Number, "Error Upgrading Evolution BIC MetaBase", Err.Description, "", "", False)
        Else
            Call GLOB.Logger.LogError(Err.Number, Err.Source, Err.Description, CLogging.eLogErrorStyles.eSimple)

        End If
        Resume Exit_Sub
    End Sub

    ''' <summary>
    ''' True for SolutionIDs 1, 2 and 26, or when any of the listed product checks is true.
    ''' </summary>
    Public Function IsSoftlinePastelBICProduct() As Boolean
        If GSesh.Item("SolutionID") = 1 _
            Or GSesh.Item("SolutionID") = 2 _
            Or GSesh.Item("SolutionID") = 26 _
            Or IsPastelPayrollBIProduct() _
            Or ISEvolutionBICProduct() _
            Or IsPastel2007BIProduct() _
            Or IsPastelXpress2007BIProduct() _
            Or IsPastelAuditorBIProduct() _
            Or IsPastel2009BIProduct() _
            Or IsPastelXpress2009BIProduct() _
            Or IsPastelV11BIProduct() _
            Or IsPastelXpressV11BIProduct() _
            Then
            IsSoftlinePastelBICProduct = True
        Else
            IsSoftlinePastelBICProduct = False
        End If
    End Function

    ''' <summary>
    ''' Compares the application's product name against three strings; only the third comparison
    ''' uppercases both sides, so the first two need an exact case match.
    ''' </summary>
    Public Function IsPastelExpressBICProduct() As Boolean
        IsPastelExpressBICProduct = My.Application.Info.ProductName = "BIC Xpress 2007" _
                                    Or My.Application.Info.ProductName = "BIC Xpress 2009" _
                                    Or UCase(My.Application.Info.ProductName) = UCase("BIC Xpress V11")

    End Function

    ''' <summary>
    ''' Creates the late-bound object that GetSybizLicenseLevel reads, with its own error key if it
    ''' cannot be created.
    ''' </summary>
    Public Function GetSybizRegCheckObject() As Object

        Dim rg As Object

        rg = TryGetObject("sbBicLink.cBicLink", True, "CANT_INSTANTIATE_SYBIZ_REG_OBJECT")

        GetSybizRegCheckObject = rg
        rg = Nothing

    End Function

    ''' <summary>
    ''' Creates a late-bound object from its ProgID, with a separate instantiation error key.
    ''' </summary>
    Public Function GetWageEasyRegCheckObject() As Object

        Dim rg As Object

        rg = TryGetObject("WageEasy.WageEasyIntf", True, "CANT_INSTANTIATE_WAGEEASY_REG_OBJECT")

        GetWageEasyRegCheckObject = rg
        rg = Nothing

    End Function

    Private Function GetBICRepositoryPath(pServer As String, pUserName As String, pPassword As String, pDatabase As String) As String

    End Function

    Private Function GetBICRegisteredCompany(CommonDBServer As String, CommonLoginName As String, CommonPassword As String, CommonDBName As String) As String

    End Function

    Private Function IsBICRegistered(CommonDBServer As String, CommonLoginName As String, CommonPassword As String, CommonDBName As String) As Boolean

    End Function

    Private Function IsAdvBICRegistered(CommonDBServer As String, CommonLoginName As String, CommonPassword As String, CommonDBName As String) As Boolean

    End Function

    Private Function IsOLAPBICRegistered(CommonDBServer As String, CommonLoginName As String, CommonPassword As String, CommonDBName As String) As Boolean

    End Function

    Private Function IsWEBBICRegistered(CommonDBServer As String, CommonLoginName As String, CommonPassword As String, CommonDBName As String) As Boolean

    End Function

    Private Function IsEvoBICGenieRegistered(CommonDBServer As String, CommonLoginName As String, CommonPassword As String, CommonDBName As String) As Boolean

    End Function

    ''' <summary>
    ''' The static drun flag makes the test run at most once per process, even when called again
    ''' with other values. The ODBC string keeps %SERVER%, %CAT%, %UID% and %PWD% as placeholders,
    ''' and the values are passed to TestConnection separately.
    ''' </summary>
    Private Sub TestEvoConnection(Server As String, Catalog As String, UID As String, Password As String)
        Static drun As Boolean
        If drun Then Exit Sub
        drun = True

        TestConnection("Driver={SQL Server};Server=%SERVER%;Database=%CAT%;Uid=%UID%;Pwd=%PWD%;", Server, Catalog, UID, Password, "", "")

    End Sub

    ''' <summary>
    ''' Adds a sys_module filter to the SQL according to the flags GetEvolutionLicenseLevel sets.
    ''' With accounting registered or a trial running, the SQL is returned unchanged. With
    ''' accounting unregistered and payroll registered, only rows whose module is PAY, empty or NULL
    ''' are kept. The filter joins with AND when "WHERE " appears anywhere in the text, and starts a
    ''' WHERE otherwise.
    ''' </summary>
    Public Function AppendEvolutionModuleLicensingScreen(SQL As String, MetaDataEntityAlias As String) As String
        Dim sSQLSanitise As String
        sSQLSanitise = SQL

        If GSesh.Item("EvoAccountingRegistered") = True Or _
           GSesh.Item("EvoInTrial") = True Then


        ElseIf GSesh.Item("EvoAccountingRegistered") = True And _
               GSesh.Item("EvoPayrollRegistered") = False Then


            sSQLSanitise = sSQLSanitise & _
                       IIf(InStr(sSQLSanitise, "WHERE ") > 0, " AND ", " WHERE ") & _
                       " ((" & MetaDataEntityAlias & ".sys_module <> '" & PIC_DBNAME_PREFIX_PAYROLL & "') OR (" & MetaDataEntityAlias & ".sys_module IS NULL))"
        ElseIf GSesh.Item("EvoAccountingRegistered") = False And _
               GSesh.Item("EvoPayrollRegistered") = True Then

            sSQLSanitise = sSQLSanitise & _
                       IIf(InStr(sSQLSanitise, "WHERE ") > 0, " AND ", " WHERE ") & _
                       " ((" & MetaDataEntityAlias & ".sys_module = '" & PIC_DBNAME_PREFIX_PAYROLL & "') OR (" & MetaDataEntityAlias & ".sys_module = '') OR (" & MetaDataEntityAlias & ".sys_module IS NULL))"

        End If

        AppendEvolutionModuleLicensingScreen = sSQLSanitise

    End Function

    ''' <summary>
    ''' Asks the report-upgrade COM object whether a newer report set is waiting and, if the user
    ''' agrees, runs it. While RunUpgrade is running, the error handler is switched, so a failure
    ''' there offers to set DisableUpgrades and stop future prompts. Any other error just shows a
    ''' message box.
    ''' </summary>
    Public Sub UpgradeReportSet(UpgradeFolder As String, UpgradeINIFile As String)
        On Error GoTo ErrorHandler

        Dim upgrader As Object, optnsStyle As MsgBoxStyle, msg As String


        ' CreateObject is called directly, so a missing library goes to ErrorHandler and appears
        ' as a message box.
        upgrader = CreateObject("PLBIUpdateSDK.UpgradeBIReports")
        If gblnTracing Then
            TraceLogMsg("Instantiated Report Upgrade Object", "CALL ROUTINE")
        End If
        ' The four properties are set before DisableUpgrades and the two version values are read.
        upgrader.ProductName = My.Application.Info.Title
        upgrader.BIAppEXEName = My.Application.Info.AssemblyName
        upgrader.UpgradeFolder = UpgradeFolder
        upgrader.UpgradeFile = UpgradeINIFile
        If gblnTracing Then
            TraceLogMsg("Set properties of Report Upgrade Object", "CALL ROUTINE")
        End If

        If upgrader.DisableUpgrades = False Then
            ' An upgrade is offered only when the pending version is strictly greater than the
            ' installed one.
            If upgrader.UpgradeReportSetVersion > upgrader.ReportSetVersion Then
                If gblnTracing Then
                    TraceLogMsg("Upgrade required to report set", "CALL ROUTINE")
                End If
                optnsStyle = vbYesNo + vbInformation
                msg = "A BIC Report Set Update has been installed and should be applied. Would you like to allow the update now?"

                If MsgBox(msg, optnsStyle, "Apply Update", "", 0) = vbYes Then
                    On Error GoTo ErrorHandlerToDisableUpgrader
                    upgrader.RunUpgrade

                End If
            Else
                If gblnTracing Then
                    TraceLogMsg("Upgrade not required to report set", "CALL ROUTINE")
                End If
            End If
        End If

        upgrader = Nothing

Exit_Sub:
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description, vbExclamation, Err.Source & " : " & Err.Number, "", 0)
        Resume Exit_Sub

ErrorHandlerToDisableUpgrader:

        msg = "An error occurred trying to perform the Report Set Upgrade. The error was: " & vbNewLine & vbNewLine & Err.Description & vbNewLine & vbNewLine & "Would you like to disable the Report Set Update in future?"
        optnsStyle = vbYesNo + vbInformation

        If MsgBox(msg, optnsStyle, "", "", 0) = vbYes Then
            upgrader.DisableUpgrades = True
        End If
        upgrader = Nothing

        Resume Exit_Sub

    End Sub

    ''' <summary>
    ''' Runs the report-set upgrade only when the update SDK passes IsCompatableDLLVersion, the code
    ''' is not running in the IDE, the metabase version is at least "6.0.2." and
    ''' BICEvoRepUpgrade.ini exists in UpdateRepositoryPath.
    ''' </summary>
    Public Sub DoEvolutionReportUpgrades()
        Dim rv As String
        Dim upgrader As Object
        If gblnTracing Then TraceLogMsg("In DoEvolutionReportUpgrades", "CALL ROUTINE")

        upgrader = TryGetObject("PLBIUpdateSDK.UpgradeBIReports", True, "CANT_GET_OBJECT")
        If Not (IsCompatableDLLVersion(upgrader, "PLBIUPDATESDK.DLL", False)) Then
            If gblnTracing Then TraceLogMsg("PLBIUpdateSDK Compatability Check failed", "CALL ROUTINE")
        Else
            If gblnTracing Then TraceLogMsg("PLBIUpdateSDK Compatability Check passed", "CALL ROUTINE")
            If RunningInIDE() Then
                MsgBox("DEBUG: Evolution Upgrade cannot be performed in IDE", vbOKOnly, "", "", 0)
            Else

                rv = GetMetabaseVersion()

                If gblnTracing Then TraceLogMsg("Metabase Ver Check : " & rv, "CALL ROUTINE")

                ' This is a string comparison: "6.1.0" passes and "5.9.9" fails.
                If rv >= "6.0.2." Then
                    If DoesFileExist(GSesh.Item("UpdateRepositoryPath") & "BICEvoRepUpgrade.ini", False) Then
                        If gblnTracing Then TraceLogMsg("EXIST CHECK Passed: " & GSesh.Item("UpdateRepositoryPath") & "BICEvoRepUpgrade.ini", "CALL ROUTINE")
                        UpgradeReportSet(GSesh.Item("UpdateRepositoryPath"), "BICEvoRepUpgrade.ini")
                        If gblnTracing Then TraceLogMsg("Upgrade Report Call Set Complete", "CALL ROUTINE")
                    Else
                        If gblnTracing Then TraceLogMsg("EXIST CHECK FAIL: " & GSesh.Item("UpdateRepositoryPath") & "BICEvoRepUpgrade.ini", "CALL ROUTINE")
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Joins the seven builders in a fixed order; each piece is either empty or starts with a
    ''' space, so they concatenate without separators. Switch letters are not unique across
    ''' builders: -7, -6, -8, -W and -J each come from more than one of them.
    ''' </summary>
    Public Function GetAllCommandLineParameters(Optional ByVal AppendOrderedParametersVariableForDrillDowns As Boolean = False) As String
        Dim cmdline As String

        cmdline = cmdline & GetPastelPartnerCmd()

        cmdline = cmdline & GetAutoConnectCmd()

        cmdline = cmdline & GetEvolutionCmd()

        cmdline = cmdline & GetSecurityCmd()

        cmdline = cmdline & GetVIPPayrollCmd()

        cmdline = cmdline & GetRowMaskCmd()

        cmdline = cmdline & GetTenantCmd(AppendOrderedParametersVariableForDrillDowns)

        Return cmdline
    End Function

End Module
