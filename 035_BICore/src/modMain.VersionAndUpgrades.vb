' Sets up session-wide license, product and branding values and keeps an installation's data files
' and metabase current. SetVersionGlobals reads the license level into GSesh once, derives product
' flags and the system name from it, and records which optional modules are licensed.
' SetBrandingGlobals fills the branding keys either from fixed values or from a recordset.
' MigrateServer and UpdateRKLMDBPath copy or repoint data files and persist the new values through
' GAPP.SaveSetting. UpgradeMetabase runs the solution, .NET and resource-based metabase upgrades
' in a fixed order, and each step compares GetMetabaseVersion with a target before applying a
' script.
Option Strict Off
Option Explicit On

Imports BICore.Logging
Imports BICore.GuidHelper
Imports System.IO
Imports System.Reflection
Imports ADODB
Imports System.Data.SqlClient
Imports PLLIB

Partial Module modMain


    ''' <summary>
    ''' Fills the license-derived flags and names in the session and module globals, so code reading
    ''' gblnExpressVer and the similar flags depends on this having run. When ThrowLicErrors is
    ''' False, a failure while fetching the license type is swallowed and LicenseLevel keeps its
    ''' prior value.
    ''' </summary>
    Sub SetVersionGlobals(Optional ByVal ThrowLicErrors As Boolean = True)
        If gblnTracing Then TraceLogMsg("Setting Version Globals", "CALL ROUTINE")
        'Moved from InitialiseSystemGlobals - causing issues when duplicate pastel version
        If ThrowLicErrors Then On Error GoTo 0 Else On Error Resume Next
        ' -1 marks the level as not yet read, so the license type is fetched at most once unless
        ' something resets it to -1.
        If GSesh("LicenseLevel") = -1 Then GSesh("LicenseLevel") = GetLicenseType(ThrowLicErrors)
        ' Restores normal error handling so that errors after the license lookup are raised even
        ' when ThrowLicErrors is False.
        On Error GoTo 0
        'Updated these because they will break!
        gblnExpressVer = IsIn(GSesh("LicenseLevel"), eLicenseLevel.eExpressUnRegistered, eLicenseLevel.eExpressRegistered)
        gblnPastelLowVer = IsIn(New Object() {eLicenseLevel.ePastelLowEnd}, GSesh("LicenseLevel"))
        gblnPastelHighVer = IsIn(New Object() {eLicenseLevel.ePastelHighEnd}, GSesh("LicenseLevel"))
        ' The flag is True only when SolutionID equals 3.
        gblnSageBICVer = IIf(GSesh("SolutionID") = 3, True, False)

        ' The checks run top to bottom and the first match decides the name, so the order matters
        ' when more than one product check is true.
        If IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
            gstrSystemName = "Pastel Business Intelligence Centre"
        ElseIf gblnExpressVer Then
            gstrSystemName = "Evdavia Express"
        ElseIf gblnPastelLowVer Then
            gstrSystemName = "Pastel Business Intelligence Centre"
        ElseIf gblnPastelHighVer Then
            gstrSystemName = "Pastel Business Intelligence Centre"
        ElseIf gblnSageBICVer Then
            gstrSystemName = "Evdavia for Sage 50"
        ElseIf IsPastelAuditorBIProduct() Then
            gstrSystemName = "Pastel Business Intelligence Centre"
        ElseIf IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Then
            gstrSystemName = "Pastel Business Intelligence Centre"
        ElseIf IsSybizVisionBIProduct() Then
            gstrSystemName = "Sybiz Business Intelligence Centre"
        ElseIf IsVIPBIProduct() Then
            gstrSystemName = "VIP Business Intelligence Manager"
        ElseIf IsBIEngine() Then
            gstrSystemName = "Pastel Business Intelligence Centre"
        ElseIf IsEvdaviaWGE() Then
            gstrSystemName = "Easy Business Analyser"
        ElseIf IsAllarixBI() Then
            gstrSystemName = "Sage Raltaza Intelligence"
        ElseIf IsBICore() Then
            gstrSystemName = "BI Core"
        Else
            'v8 add to setup
            gstrSystemName = "Evdavia"
        End If

        ' The global and the session end up with GIntegrator.ProductName, which replaces the name
        ' picked by the chain above.
        gstrSystemName = GIntegrator.ProductName
        GSesh("SystemName") = gstrSystemName
        ' Module licensing flags are evaluated again on each call and cached in the session for
        ' later lookups.
        GSesh("IsOLAPOn") = IsOLAPModuleLicensed()
        GSesh("IsETLOn") = IsETLModuleLicensed()
        GSesh("IsSAASOn") = IsSAASModuleLicensed()
        GSesh("IsWebOn") = IsWebModuleLicensed()


    End Sub

    ''' <summary>
    ''' Copies branding settings into GSesh. Under IsAllarixBI the values are fixed and the fetched
    ''' recordset is not read.
    ''' </summary>
    Sub SetBrandingGlobals()

        If gblnTracing Then TraceLogMsg("Setting Branding Globals", "CALL ROUTINE")

        Dim rs As ADODB.Recordset

        ' Fields are read without any MoveNext, so only the row the recordset is positioned on
        ' supplies the branding values.
        rs = GetBrandInfoType()

        If IsAllarixBI() Then
            GSesh("BrandingEnabled") = True
            GSesh("BrandingContactEnabled") = False
            GSesh("BrandingSplashEnabled") = True
            GSesh("BrandingRmngEnabled") = False

            GSesh("BrandingCompanyName") = "Sage Software"
            GSesh("BrandingWebsite") = "www.allarixpac.com"
            GSesh("BrandingSolutionName") = "Sage Raltaza Intelligence"
        Else
            ' A null active column counts as branding off.
            GSesh("BrandingEnabled") = MapNull(rs.Fields("active").Value, False)
            ' Each include flag falls back to the overall enabled value when its column is null;
            ' for example, active = True with include_splash null gives BrandingSplashEnabled =
            ' True.
            GSesh("BrandingContactEnabled") = MapNull(rs.Fields("include_contact").Value, GSesh("BrandingEnabled"))
            GSesh("BrandingSplashEnabled") = MapNull(rs.Fields("include_splash").Value, GSesh("BrandingEnabled"))
            GSesh("BrandingRmngEnabled") = MapNull(rs.Fields("include_rmng_brand").Value, GSesh("BrandingEnabled"))

            ' Text values become empty strings when their column is null.
            GSesh("BrandingCompanyName") = MapNull(rs.Fields("company_name").Value, "")
            GSesh("BrandingWebsite") = MapNull(rs.Fields("website").Value, "")
            ' The field name must match the recordset column exactly, spelling included.
            GSesh("BrandingSolutionName") = MapNull(rs.Fields("app_soultion_name").Value, "")
        End If


        rs = Nothing

    End Sub

    ''' <summary>
    ''' Copies the connection database, and its .xlt templates when needed, into the area held in
    ''' PastelServerID, then points Conn and ServerPath at the copy. Any error becomes
    ''' ERROR_MIGRATING_SERVER, carrying the target path and the original message.
    ''' </summary>
    Sub MigrateServer()
        On Error GoTo ExpectedError

        Dim ServerPath As String
        Dim PastelServerPath_ID As String
        Dim OldConn As String
        Dim NewConn As String
        Dim newTemplatePath As String
        Dim oldTemplatePath As String

        ServerPath = GSesh("ServerPath")
        PastelServerPath_ID = GSesh("PastelServerID")

        OldConn = GSesh("Conn")
        ' No separator is inserted between the area path and what StripFileFromPath returns, so
        ' PastelServerID needs its trailing separator.
        NewConn = PastelServerPath_ID & StripFileFromPath(OldConn)
        newTemplatePath = PastelServerPath_ID & "Templates"
        oldTemplatePath = ServerPath & "Templates"

        ' Dir returns an empty string when nothing matches, so this is an existence test; a
        ' missing area raises a named error before anything is copied.
        If Not Dir(WrapPath(PastelServerPath_ID), vbDirectory) > "" Then GLOB.AXLentAdmin.Errors("PASTEL_REGISTERED_AREA_NOT_EXIST").RaiseMe(PastelServerPath_ID)
        ' An existing file at the target is reused rather than overwritten, and in that case no
        ' templates are copied.
        If Not DoesFileExist(NewConn) Then
            FileCopy(OldConn, NewConn)
            If Not Dir(newTemplatePath, vbDirectory) > "" Then 'Might be missing if they have a newer database
                MkDir(newTemplatePath)

                Dim TemplatePath As String

                ' Dir with a pattern returns the first match and each bare Dir() call returns the
                ' next, so no other Dir call with arguments may run inside this loop.
                TemplatePath = Dir(WrapPath(oldTemplatePath) & "*.xlt")
                ' StrComp with 1 is a text compare; any non-empty name sorts after "" and keeps
                ' the loop going.
                Do While StrComp(TemplatePath, "", 1) > 0
                    FileCopy(WrapPath(oldTemplatePath) & TemplatePath, WrapPath(newTemplatePath) & TemplatePath)
                    TemplatePath = Dir()
                Loop

            End If
        End If
        ' The setting is saved before the session changes; if saving fails, the handler runs and
        ' the session still holds the old path.
        GAPP.SaveSetting("Conn", NewConn, "Publisher")

        GSesh("Conn") = NewConn

        ' ServerPath is rebuilt from the new Conn, so it follows the folder of the copied file.
        GSesh("ServerPath") = WrapPath(StripPathFromFile(GSesh("Conn")))

        Exit Sub

ExpectedError:
        Dim strEr As String
        Dim lngEr As Integer
        ' The message is captured first because On Error GoTo 0 clears Err.
        strEr = Err.Description
        lngEr = Err.Number
        On Error GoTo 0
        GLOB.AXLentAdmin.Errors("ERROR_MIGRATING_SERVER").RaiseMe(PastelServerPath_ID, strEr)

    End Sub

    ''' <summary>
    ''' Points the demo connection record at the .mdb beside the executable. Without ForceUpdate it
    ''' runs only while the FirstRunUpdates setting reads YES, then clears that trigger and checks
    ''' the Excel add-in registration.
    ''' </summary>
    Public Sub UpdateRKLMDBPath(Optional ByVal ForceUpdate As Boolean = False)
        Dim strSQL As String
        Dim strPath As String
        Dim strFRU As String

        ' With ForceUpdate, strFRU stays empty, so the test below passes on ForceUpdate alone and
        ' the trigger setting is neither read nor written.
        If Not ForceUpdate Then
            GSesh("FirstRunUpdates") = GAPP("FirstRunUpdates", "Trigger")
            ' A missing or empty setting counts as "NO", and UCase lets "yes" match.
            strFRU = UCase(MapEmpty(GSesh("FirstRunUpdates"), "NO"))
        End If

        If strFRU = "YES" Or ForceUpdate Then
            strPath = WrapPath(My.Application.Info.DirectoryPath) & "RKL Trading.mdb"

            If DoesFileExist(strPath) Then
                ' Single quotes in the path are doubled to keep the SQL literal intact; the WHERE
                ' clause matches only a row still holding the bare file name, so a repeat run
                ' changes nothing.
                strSQL = "UPDATE [connection_info] SET [catalog] = '" & Replace(strPath, "'", "''") & "' WHERE [name] = 'RKL Trading Demo' AND [catalog] = 'RKL Trading.mdb'"
                GData.ExecTransaction(strSQL)

                ' The trigger is cleared only when the file exists, so a missing file leaves YES
                ' saved and the update is tried again on a later run.
                If Not ForceUpdate Then GSesh("FirstRunUpdates") = "NO"
            End If

            If Not ForceUpdate Then GAPP.SaveSetting("FirstRunUpdates", GSesh("FirstRunUpdates"), "Trigger")

            ' From here on, errors are ignored, so a failed registry read or launch does not stop
            ' the caller.
            On Error Resume Next
            If Not ForceUpdate Then
                ' strPath is reused as the output buffer; when GetKeyValue returns False, the
                ' maintenance program is started to register the add-in.
                If Not GetKeyValue(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Office\Excel\Addins\PLDRILL.Connect", "Description", strPath) Then
                    ' Shell starts the process and does not wait for it; the embedded quotes keep
                    ' a path with spaces as a single argument.
                    Call Shell("""" & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE"" REGADDIN")
                End If
            End If
        End If

    End Sub

#Region "Query Tool Stuff"
    ''' <summary>
    ''' Returns the text before the first space, or the whole string when there is none; for
    ''' example, "Lib.Class extra" gives "Lib.Class".
    ''' </summary>
    Private Function ExtractProgID(ByVal strBrowsableClassID As String) As String
        Dim lngPos As Integer

        lngPos = InStr(strBrowsableClassID, " ")
        If lngPos > 0 Then
            strBrowsableClassID = Left(strBrowsableClassID, lngPos - 1)
        End If
        ExtractProgID = strBrowsableClassID

        Exit Function
    End Function


    ''' <summary>
    ''' Opens the query tool for one connection. A ConnectionID other than -1 is sought directly;
    ''' with -1 the user picks one, and a result that is not an array leads to nothing further.
    ''' </summary>
    Public Sub LaunchQueryTool(Optional ByVal ConnectionID As Integer = -1)
        Dim iberCon As IBrowsable
        Dim vntConn As Object 'Might return Array

        iberCon = New CXLentCon
        ' Refresh loads the connection list so that SSeek has records to position on.
        iberCon.Refresh()
        If ConnectionID <> -1 Then
            iberCon.SSeek(ConnectionID)
            ' The permission assertion runs after seeking, so it checks the chosen connection, and
            ' it runs before DirectQuery.
            XCast.CastIPermissionCheck(iberCon).AssertPermissionCheck(New Object() {eSecuredActions.eQueryTool}, -1)
            'Now set all the globals according to this connection
            With XCast.CastXCon(iberCon)
                .DirectQuery(Nothing, False, False, "", -1, -1, "", True, False, False, False)
            End With
        Else

            ' The splash screen is closed before the selection dialog unless IsSageMAS90 or
            ' IsSimplyAccounting is true.
            If Not IsSageMAS90() And Not IsSimplyAccounting() Then Call SplashClose()
            vntConn = UserSelectMultiple(iberCon, True, enumSelectMode.eSimpleSelect, "Select Connection", Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", True, True, Nothing, Nothing, False, -1, Nothing)

            If IsArray(vntConn) Then
                ' Only the first selected id is used, even if several are returned.
                vntConn = vntConn(LBound(vntConn))
                iberCon.SSeek(CInt(vntConn))
                XCast.CastIPermissionCheck(iberCon).AssertPermissionCheck(New Object() {eSecuredActions.eQueryTool}, -1)
                'Now set all the globals according to this connection
                With XCast.CastXCon(iberCon)
                    .DirectQuery(Nothing, False, False, "", -1, -1, "", True, False, False, False)
                End With
            End If
        End If

        iberCon = Nothing

    End Sub


#End Region

    ''' <summary>
    ''' Starts RegisterAssemblies.exe from the application folder, or shows a message if the file is
    ''' absent.
    ''' </summary>
    Public Sub LaunchRegisterAssemblies()
        Dim App As String
        App = WrapPath(My.Application.Info.DirectoryPath) & "RegisterAssemblies.exe"
        If DoesFileExist(App) Then
            SellExecuteLaunch(App, "", CStr(4))
        Else
            MsgBox(App & " does not exist.", vbExclamation, "Missing File", "", 0)
        End If
    End Sub

    ''' <summary>
    ''' Solution scripts run both before and after UpgradeMetabaseForEXE, so steps whose starting
    ''' version is reached only by the EXE upgrades still run. The .NET list applies only under
    ''' IsBICore, and the v8 resource updates always run last.
    ''' </summary>
    Public Sub UpgradeMetabase()
        UpgradeMetaBaseSolution()
        UpgradeMetabaseForEXE()
        UpgradeMetaBaseSolution()

        If IsBICore() Then
            UpgradeMetabaseDotNET()
        End If

        UpgradeMetabasev8()
    End Sub

    ''' <summary>
    ''' Chooses a chain of script upgrades by SolutionID, and only case 2 applies any. Ids 10, 13,
    ''' 18 and 19 appear in two Case lists; Select Case takes the first match.
    ''' </summary>
    Public Sub UpgradeMetaBaseSolution()
        Dim strVersion As String

        Select Case GSesh("SolutionID")
            Case 1, 10, 18, 13, 19
                'Nothing to upgrade

            Case 2 'Pastel

                ' The version is read again before every step, so each call sees the result of the
                ' previous one and a single run can chain several upgrades.
                strVersion = GetMetabaseVersion()
                AutoUpgradeEvolutionMetaBase(strVersion, "5.0.0", "5.2.5", "UPGRADE311B.ALR") 'Pastel V11
                strVersion = GetMetabaseVersion()
                AutoUpgradeEvolutionMetaBase(strVersion, "5.2.5", "5.5.0", "UPGRADE411.ALR") 'Pastel V12
                strVersion = GetMetabaseVersion()
                AutoUpgradeEvolutionMetaBase(strVersion, "6.0.2", "6.0.2", "UPGRADE411P.ALR") 'Pastel V13
                strVersion = GetMetabaseVersion()
                AutoUpgradeEvolutionMetaBase(strVersion, "6.0.2.EP", "6.0.2.EP.b", "UPGRADE602_T2-7MP.ALR") 'Pastel V-EndOfLIFE (T27)
                strVersion = GetMetabaseVersion()
                AutoUpgradeEvolutionMetaBase(strVersion, "6.0.2.T27M", "6.0.2.T27M", "UPGRADE602_T2-8.ALR") 'Pastel T28 - Change permissions for Reports Adp Loader
                'PastelV3 upgrade in PLEnt Admin CP Phase 1.9
            Case 3 'Sage Bic - v7.3.4 is the last version - We dont add any new upgrades.

            Case 4, 5, 28, 6, 7, 14, 15, 8, 10, 18, 34, 13, 19, 35, 17, 11, 12
                'Nothing to upgrade
        End Select


    End Sub


    ''' <summary>
    ''' Applies the upgrade scripts from GIntegrator.MetabaseUpdates in collection order.
    ''' </summary>
    Private Sub UpgradeMetabaseDotNET()
        Dim clnUpdates As Collection

        If gblnTracing Then TraceLogMsg("UpgradeMetabaseDotNET", "CALL ROUTINE")

        If gblnTracing Then TraceLogMsg("Loading DotNet MetabaseUpdates", "CALL ROUTINE")
        clnUpdates = GIntegrator.MetabaseUpdates()
        If Not IsNothing(clnUpdates) Then
            Dim updUpdate As CIntMetabaseUpdate
            If gblnTracing Then TraceLogMsg("For Each updUpdate In clnUpdates", "CALL ROUTINE")
            For Each updUpdate In clnUpdates
                'Check the OEMKey and that the version is before then upgrade the metabase
                If updUpdate.RelevantOEMKey = GIntegrator.Licensing.IntegrationKey Or updUpdate.RelevantOEMKey = "" Then
                    ' The version is read again for each entry, so an update applied earlier in
                    ' the loop changes which later entries qualify.
                    If GetMetabaseVersion() < updUpdate.Version Then
                        If gblnTracing Then TraceLogMsg("Apllying MBUPDATE: " & updUpdate.Version, "CALL ROUTINE")
                        ' The "RESX:" prefix is added here, whereas entries from
                        ' GetV8MetabaseUpdates already carry it.
                        UpdateMetabase("RESX:" & updUpdate.UpdateScript, False, True, Nothing)
                    End If

                End If

            Next

        End If

        If gblnTracing Then TraceLogMsg("UpgradeMetabaseDotNET Complete", "CALL ROUTINE")
    End Sub

    ''' <summary>
    ''' Works like the .NET pass but takes its list from GetV8MetabaseUpdates and does not filter by
    ''' OEM key.
    ''' </summary>
    Private Sub UpgradeMetabasev8()
        Dim clnUpdates As Collection

        If gblnTracing Then TraceLogMsg("UpgradeMetabasev8", "CALL ROUTINE")

        clnUpdates = GetV8MetabaseUpdates()
        If Not IsNothing(clnUpdates) Then
            Dim updUpdate As CIntMetabaseUpdate
            If gblnTracing Then TraceLogMsg("For Each updUpdate In clnUpdates", "CALL ROUTINE")
            For Each updUpdate In clnUpdates
                'Check that the version is before then upgrade the metabase
                If GetMetabaseVersion() < updUpdate.Version Then
                    If gblnTracing Then TraceLogMsg("Applying MBUPDATE: " & updUpdate.Version, "CALL ROUTINE")
                    UpdateMetabase(updUpdate.UpdateScript, False, True, Nothing)
                End If
            Next
        End If

        If gblnTracing Then TraceLogMsg("UpgradeMetabasev8 Complete", "CALL ROUTINE")
    End Sub


    ''' <summary>
    ''' Builds a collection of embedded-resource update scripts keyed by version, and skips a
    ''' resource that is empty. On error it raises METABASE_UPDATE_LOAD_ERROR, but only outside the
    ''' IDE, and returns Nothing, which both callers test for.
    ''' </summary>
    Public Function GetV8MetabaseUpdates() As Collection
        On Error GoTo SafeOut
        If gblnTracing Then TraceLogMsg("Loading V8 MetabaseUpdates", "CALL ROUTINE")

        GetV8MetabaseUpdates = New Collection


        Dim updMetabaseUpdate As CIntMetabaseUpdate
        Dim strMSG As String
        Dim strError As String

        'MB8.0.0 update
        strError = "MB8.0.0"
        strMSG = My.Resources.MB8_0_0
        If Not String.IsNullOrEmpty(strMSG) Then
            updMetabaseUpdate = New CIntMetabaseUpdate

            With updMetabaseUpdate
                ' Mid from position 3 for 5 characters drops the label prefix: "MB8.0.0" gives
                ' "8.0.0".
                .Version = Mid(strError, 3, 5)
                .UpdateScript = "RESX:" & strMSG
                .RelevantOEMKey = ""
            End With

            ' A second entry with the same version key would make Add raise an error, sending
            ' control to SafeOut.
            GetV8MetabaseUpdates.Add(updMetabaseUpdate, updMetabaseUpdate.Version)
        End If

        Exit Function
SafeOut:
        Dim strEr As String
        strEr = Err.Description
        ' Inside the IDE no error is raised and the function simply returns Nothing.
        If Not RunningInIDE Then
            GLOB.AXLentAdmin.Errors("METABASE_UPDATE_LOAD_ERROR").RaiseMe(strEr)
        End If
        GetV8MetabaseUpdates = Nothing

    End Function


End Module
