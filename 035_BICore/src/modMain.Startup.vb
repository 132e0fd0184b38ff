' Main creates the global integrator, settings, session and data objects, seeds the shared GSesh
' dictionary with defaults read mostly through GAPP, and reduces the command line, or the text of
' a file named by -LNK[...], to one eLaunchMode value. Once GIntegrator is loaded and, for most
' modes, the metadata repository and an optional source database are connected, one Select Case
' does that mode's work: it either builds a root object and a window for Application.Run, or runs
' a report, cube, update or licensing task. Failures jump to ErrTrap, which may resume the failed
' statement, and ForceExit releases objects and calls ExitApp.
Option Strict Off
Option Explicit On

Imports System.Threading

Partial Module modMain

    ''' <summary>
    ''' The single-threaded apartment is needed by the WinForms windows and by the COM objects from
    ''' PLLIB and PLSERIAL created below. Main runs the whole startup and then the message loop on
    ''' this one thread.
    ''' </summary>
    <STAThread()>
    Public Sub Main()

        ' Holds the report or group ID from the R, G or B switch, or the report ID read from a pip
        ' file. RunReportByID, RunReportRequest and SecurityChecks receive it. It stays 0 in every
        ' other mode.
        Dim lngSolutionID As Integer

        ' Only the report-running branches assign this. ForceExit turns it into the exit code, 0
        ' when True and 1 when False, so a mode that never runs a report reaches ExitApp with 1.
        Dim blnReportRunOK As Boolean

        ' Report Root Object

        Dim oReportRoot As PLLIB.IBrowsable
        ' Late-bound PLSERIAL.PLCompany used by the serialise and set-paths modes. Because it is
        ' declared As Object, members such as HTTPServer and SetPathDefaults are resolved at run
        ' time, which Option Strict Off allows.
        Dim oSnapIn As Object
        Dim oLoggingSnapIn As PLLIB.IBrowsable
        ' Used only to assert snap-in permissions through XCast.CastIPermissionCheck before the
        ' downloader or company snap-ins open. It is released before the window runs.
        Dim eXRoot As CXLentRoot
        Dim o As Object
        ' Late-bound snap-in for eClientSnapIn mode. It is also assigned to oReportRoot, so
        ' setting this variable to Nothing after the browser is built leaves the object reachable
        ' through the root.
        Dim oClientSnapIn As Object

        ' Main browser window. Only the admin, serialise, client, ETL, snap-in and OLAP branches
        ' create it. A non-Nothing value enables the object seek step, and blnShowUI decides
        ' whether Application.Run shows it.
        Dim oIxsaNixAdminUI As frmIxsaNixAdmin = Nothing
        Dim strWSUsage As String
        Dim strLastuse As String

        ' First holds the two-dimensional array from ParseCommandLine, where row 1 has the switch
        ' letters and row 2 their values. It is later reused for the MsgBox result of the launch
        ' popup.
        Dim v As Object
        ' Warning threshold, in days before licence expiry, read from the DongleWarnDays setting.
        ' A non-numeric or negative value becomes 14: "abc" and -3 both give 14, while 7 stays 7.
        Dim vWarnDays As Object
        Dim I As Integer

        ' Cube number from the S switch. It is reset to -1 before launch mode detection, so any
        ' mode without an S switch passes -1 to RunReportByID.
        Dim lngCubeNumber As Integer

        ' Used to group short cuts together

        Dim strGroup As String
        ' Holds at most two characters that follow SECRET, EXPIRETRIAL or KILLTIMEBOMB,
        ' uppercased. It stays empty when nothing follows the keyword.
        Dim strTimebombPassword As String
        ' Pip file reader for ePipFile mode. DePersist fills ReportID, ConnectionString and
        ' CommandLineArgs from the file whose path is the command line.
        Dim ele As CPipFile
        ' Despite its name, this holds the uppercased SQLModeOption1 setting. Each branch that
        ' reads it turns gblnUSeInvertedCommas on only when the value is YES.
        Dim strTempFolder As String

        ' Folder for log files. It points at the per-user data folder first and is replaced by
        ' GIntegrator.SharedDataPath once the integrator has loaded.
        Dim strLogDir As String

        ' Result of AutoConnectRequired, computed after the base metadata connection. It opens the
        ' database logon block, and it decides whether a manual server logon is attempted when
        ' neither a password nor a cached tenant logon is available.
        Dim blnAutoConnRequired As Boolean

        ' Only the -U SNAPIN prefix sets this. In that case the snap-in branch sets the snap-in's
        ' ReviewSteps property to False.
        Dim blnPerformRootCreation As Boolean = False

        ' True only for modes whose browser window must be handed to Application.Run after startup
        ' finishes. The query tool, set-paths and all non-interactive modes leave it False.
        Dim blnShowUI As Boolean = False

        ' From here on, every run-time error jumps to ErrTrap. A Resume there re-runs the
        ' statement that failed, so any statement that can reach a retry must tolerate being
        ' repeated.
        On Error GoTo ErrTrap

        ' WinForms throws if this is called after the first window exists. It therefore has to
        ' come before the progress, splash and browser windows created further down.
        System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)
        System.Windows.Forms.Application.EnableVisualStyles()

        'show the placement of the app
        gblnAppTitleSet = False

        ' Appears as the system name in the NOT_SERIALISED error caption built in ErrTrap.
        gstrSystemName = "BI Core"

        ' Shell information object passed to every RunReportByID call in the shortcut and pip
        ' modes.
        goShellInfo = New CShellUIInfo

        'INITIALISE LOGGER OBJECT

        Dim oAppLogger As New CLogging

        ' gblnTracing is read from the settings only after GAPP exists, so these early trace calls
        ' log only if the flag was already True before Main started.
        If gblnTracing Then TraceLogMsg("Intantiating GResourceManager", "CALL ROUTINE")
        ' The resource factory starts with language code en. The code is replaced later from the
        ' @LANGCODE@ session item, after the integrator's BeforeInitialise event.
        GResourceManager = New CStringResfactory

        If gblnTracing Then TraceLogMsg("Intantiating GIntegrator ", "CALL ROUTINE")

        ' Created here, but its Load method is called only after the launch mode has been chosen.
        GIntegrator = New CIntegrator


        If gblnTracing Then TraceLogMsg("Set GResourceManager.LangaugeCode = en", "CALL ROUTINE")
        GResourceManager.LangaugeCode = "en"

        ' These globals must exist before the session defaults are read. GAPP, created below, is
        ' the settings source behind almost every default in this routine.
        GLOB = New CGlobals

        ' GSesh is the session dictionary read by the routines called from Main. GIntegrationSesh
        ' is a second, separate session object.
        GSesh = New CSession
        GIntegrationSesh = New CSession

        ' GAPP.Item(key, section) reads a stored setting. Throughout Main it is wrapped in
        ' MapBlank, whose second argument supplies the value used when the setting is blank.
        GAPP = New CControl

        GData = New CData

        ' Initial log file: the assembly name plus .log, in the per-user data folder. It is used
        ' until the integrator's shared data path is known.
        oAppLogger.SetLogFile(WrapPath(GetUserDataFolder()) & My.Application.Info.AssemblyName & ".log")
        GLOB.Logger = oAppLogger

        strLogDir = WrapPath(GetUserDataFolder())
        ' The unattended log path is worked out now so that an unattended shortcut run can switch
        ' to it before GIntegrator loads. It is recomputed from SharedDataPath afterwards.
        gstrUnattendedLogFile = strLogDir & My.Application.Info.AssemblyName & "Unattended.Log"

        GSesh.Item("HTTPServer") = MapBlank(GAPP.Item("HTTPServer", "Update"), "http://www.updates.example/serialisation")
        GSesh.Item("UpdateServerDomain") = MapBlank(GAPP.Item("Server", "Update"), "www.updates.example")
        ' Fixed solution number for this build. The solution ID lists tested later (metadata
        ' location, the two config-edit flags, and 24 for the domain check) all compare against
        ' this item.
        GSesh.Item("SolutionID") = 33

        ' Tracing is copied to the module flag, the session item and the session property, so
        ' every reader sees the same value. A blank setting yields 0, which means off.
        gblnTracing = MapBlank(GAPP.Item("Tracing", "Publisher"), 0)
        GSesh.Item("Tracing") = gblnTracing
        GSesh.Tracing = gblnTracing

        ' Session tracing follows the same pattern as tracing: module flag, session item and
        ' session property, with 0 when blank.
        gblnTraceSession = MapBlank(GAPP.Item("TraceSession", "Publisher"), 0)
        GSesh.Item("TraceSession") = gblnTraceSession
        GSesh.TraceSession = gblnTraceSession

        'SET GLOBAL APP MODE FALSE
        GSesh.Item("AppInitialised") = False

        'initialise license level - default to free
        GSesh.Item("LicenseLevel") = -1

        'Apply branding defaults 
        GSesh.Item("PastelRepsOnly") = "False"    ' BRANDING METHOD TO RESTRICT REPORTS VISIBLE IN REPMAN TO COMMA SEPERATED LIST OF REPORT IDs

        'When this property is true all sql queries built stripped of filter conditions - only the basic structure is included - 
        'it is used to speed up the reps man metadata update as repman does not need to run the sql analyse
        GSesh.Item("IntegratedRepsOnly") = False

        'Global used to localise multi-lang reps to different language - user only has the option of setting this through the command line (-DUMPRES lang)
        GSesh.Item("TranslateToLang") = ""

        ' The effective command line. Every later prefix test, SetCommandLineGlobals and
        ' ParseCommandLine work on it. It may be replaced by a shortcut file's text, and the U and
        ' F forms of the report switches rewrite it.
        Dim strCmdLineString As String

        'GET COMMANDLINE PARAM
        strCmdLineString = Command()

        ' Shortcut indirection. For example, -LNK[C:\x\run.txt] loses -LNK[ and the closing
        ' bracket, leaving C:\x\run.txt. That file's text, with line breaks removed and trimmed,
        ' becomes the command line for everything that follows.
        If Left(UCase(strCmdLineString), 5) = "-LNK[" Then
            'Copy Short Cut
            strCmdLineString = Replace(strCmdLineString, "-LNK[", "")
            strCmdLineString = Left(strCmdLineString, Len(strCmdLineString) - 1)
            If DoesFileExist(strCmdLineString) Then
                strCmdLineString = GetFileAsString(strCmdLineString)
                strCmdLineString = Replace(strCmdLineString, vbNewLine, "")
                strCmdLineString = Trim(strCmdLineString)
            Else
                ' End stops the process at once. No ErrTrap or ForceExit cleanup runs, and ExitApp
                ' is not called.
                MsgBox("The file [" & strCmdLineString & "] does not exist. This file is required for the Report Shortcut to run.", MsgBoxStyle.Exclamation, My.Application.Info.AssemblyName)
                End
            End If
        End If

        'Applies to Pastel Partner Only as we now do not toggle calc off during range naming by default - except where pastel has trial restrictions
        GSesh.Item("ToggleCalcOffDuringRangeNaming") = CBool(MapBlank(GAPP.Item("ToggleCalcOffDuringRangeNaming", "EXCEL Control"), Not (IsAllarixBI())))    ' False for Pastel 6.1

        'SQL Server VSD compatibility mode Flag
        GSesh.Item("SQLSVD") = CBool(MapBlank(GAPP.Item("SQLSVD", "Publisher"), 0))

        'SQL Server VSD compatibility mode Flag for Compact Edition

        GSesh.Item("SQLCESVD") = CBool(MapBlank(GAPP.Item("SQLCESVD", "Publisher"), 0))

        'BI Core version only - Flag used to configure watermand installation and run on startup. These operations should not be 
        'performed for each client (xbiui.exe) or Admin (xbibo.exe) run 
        GSesh.Item("IndexCreationAvailable") = (GetWorkstationName() = "devhost-rd6.example")

        'BI Core version only - Flag used to configure the issue of a free evolution-BI base license expiring 90 days after its issue.  Also used to set the solution option  to use the Raltaza repository containing \evdavia.ini\ and \evdavia.svd\
        GSesh.Item("RaltazaFreeLicenseMode") = CBool(MapBlank(GAPP.Item("RaltazaFreeLicenseMode", "Publisher"), 0))

        'BI Core version only - Flag IS set to true in CheckAndConfigureAllarixitBI() where the version found is Sage Line 100 Pastel Teir. 
        'It identifies instances where Peerless.mdn is to be used instead of sqlnonsql.mdn 
        'has bbeen and the version found on the workstation is PVSQL SQL Workgroup.
        GSesh.Item("IsRaltaza55") = False

        'BI Core version only - Flag IS set to true in CheckAndConfigureAllarixitBI() - Checked in the workgroup install SQL Workgroup.
        'It identifies instances where the test connection to Intell100 has been performed and determined that the sage prems service is not running
        'By this mechanism we can determine if the installed sagE prem db is version 5.5 to enforce upgrade of Pastel Tier to SQL teri in RaltazaSetup()
        GSesh.Item("IsRaltaza55TestPerformed") = False

        'BI Core version only - Flag set in CheckAndConfigureAllarixitBI()  by calling GetBICRaltazaRepositoryFolder()
        GSesh.Item("RALTAZA_LICENSE_FOLDER") = ""


        ' Conn and ServerPath are read from the settings only when the command line contains none
        ' of WS=, WSE= or WSEP=. When any of them is present, this step leaves both items unset.
        If InStr(strCmdLineString, "WS=") <= 0 And InStr(strCmdLineString, "WSE=") <= 0 And InStr(strCmdLineString, "WSEP=") <= 0 Then

            'CREATE VIPDSN if not there - register it too
            GSesh.Item("Conn") = GAPP.Item("Conn", "Publisher")
            ' ServerPath is the wrapped StripPathFromFile result for Conn. It later prefixes the
            ' default cube folder and the Requests folder, and, with AbsolutePathing on, the
            ' template, instance and audit folders.
            GSesh.Item("ServerPath") = WrapPath(StripPathFromFile(GSesh.Item("Conn")))
        End If

        ' In the IDE the SVD config always comes from a fixed development folder. An installed
        ' copy uses config.svd beside the executable only if that file exists; otherwise the item
        ' is an empty string.
        If RunningInIDE() Then
            GSesh.Item("ConnSVDConfig") = WrapPath("C:\Auditor2\") & "config.svd"
        Else
            If DoesFileExist(WrapPath(My.Application.Info.DirectoryPath) & "config.svd") Then
                GSesh.Item("ConnSVDConfig") = WrapPath(My.Application.Info.DirectoryPath) & "config.svd"
            Else
                GSesh.Item("ConnSVDConfig") = ""
            End If
        End If

        ' Integer switch read after the repository connection. Nonzero builds the default
        ' template, instance and audit folders under ServerPath; zero reads each folder from its
        ' own Publisher setting.
        GSesh.Item("AbsolutePathing") = CInt(MapBlank(GAPP.Item("AbsolutePathing", "Publisher"), 0))    ' Path defaults relative to the SVD file location

        ' Determines whether AUTOCONNECT MEchanism is enabled - previously only Pastel Partner
        GSesh.Item("AutoConnectAvailable") = CBool(MapBlank(GAPP.Item("AutoConnectAvailable", "Publisher"), 0))

        ' The scheduler feature defaults to off. Its fallback is the Boolean False rather than 0,
        ' and CBool gives the same result for either.
        GSesh.Item("SchedulerFeatureAvailable") = CBool(MapBlank(GAPP.Item("SchedulerFeatureAvailable", "Publisher"), False))
        ' By default files are shared between the integrations and the admin(s)
        GSesh.Item("CommonFiles") = "BIComponents"

        GSesh.Item("AutoMigrateMovedInstall") = CInt(MapBlank(GAPP.Item("AutoMigrateMovedInstall", "Pastel"), 0)) ' Design for the svd includes other reference to svd location like job location - this can be autoupdated to keep path integrity though the team must be sure that the svd is in the new location before trying to perform path

        'Allow setting of option to load one MetaDataset per Company/Pastel Dataset(PDB - PervasiveSQL)
        GSesh.Item("MetaDataSetPerCompanyEvolution") = CBool(MapBlank(GAPP.Item("MetaDataSetPerCompany", "Evolution"), False))

        ' Configures the possiblity of having client files serving the raltaza Free license - run mode offering
        GSesh.Item("UseDynamicSVDConn") = False

        ' When True SVD Upgrade if requried is done automaticaly on record load
        GSesh.Item("AutoUpgradeMetaBase") = CInt(MapBlank(GAPP.Item("AutoUpgradeMetaBase", "Update"), 1))

        ' Integration option to NOT Auto upgrade
        GSesh.Item("EvoAutoUpgradeOff") = CInt(MapBlank(GAPP.Item("AutoUpgradeOff", "Evolution"), 0))

        ' The trial flags use different fallbacks: 0 for BypassTrial and 1 for TrialWarned.
        GSesh.Item("BypassTrial") = CInt(MapBlank(GAPP.Item("BypassTrial", "Publisher"), 0))
        GSesh.Item("TrialWarned") = CInt(MapBlank(GAPP.Item("TrialWarned", "Publisher"), 1))

        ' Integration option to DISABLE PROCESS MONITOR  when RUNNING LOAD/EXPORT
        GSesh.Item("ProcessMonitorOff") = CInt(MapBlank(GAPP.Item("ProcessMonitorOff", "Publisher"), 0))

        ' Execution profiling settings. A nonzero ProfileExec later causes GProfiler to be
        ' created, and the profiled report name starts empty on each launch.
        GSesh.Item("ShowExecTimings") = CInt(MapBlank(GAPP.Item("ShowExecTimings", "Publisher"), 0))
        GSesh.Item("ProfileExec") = CInt(MapBlank(GAPP.Item("ProfileExec", "Publisher"), 0))
        GSesh.Item("ProfileProductName") = CStr(MapBlank(GAPP.Item("ProfileProductName", "Publisher"), ""))
        GSesh.Item("ProfileReportName") = ""

        GSesh.Item("CurrMetaDataName") = ""

        ' The working-set ETL markers start False on every launch, so no earlier run's state
        ' carries over through the session.
        GSesh.Item("@WORKINGSET_ETL@") = False
        GSesh.Item("@WORKINGSET_USE_PRIOR_DB@") = False

        GSesh.Item("RequestID") = ""

        'SID_SOFTWARE_SOLUTIONS SO WE DO NOT DISPLAY IN REPMAN
        If IsBICore() Then

            ' BI Core never carries the last-used connection over between runs; other products
            ' restore it from the Publisher setting. In free licence mode, an empty or non-empty
            ' LastConn chooses the -2 or -1 argument and whether metadata creation is forced.
            GSesh.Item("LastConn") = ""
        Else
            GSesh.Item("LastConn") = MapBlank(GAPP.Item("LastConn", "Publisher"), "")
        End If

        ' Unless the settings override them, the cursor defaults come from the ADODB enumerations:
        ' client-side location and static cursor type.
        GSesh.Item("ExecCursorLocation") = CInt(MapBlank(GAPP.Item("ExecCursorLocation", "Publisher"), ADODB.CursorLocationEnum.adUseClient))
        GSesh.Item("ExecCursorType") = CInt(MapBlank(GAPP.Item("ExecCursorType", "Publisher"), ADODB.CursorTypeEnum.adOpenStatic))

        'Option to disable - automation of containers update upon export of designbase(solution) - Issue 340 multi-company design - the export is a preparation stage
        'for a massive rebuild of solution and it is not necessary ot update reps containers untill design base is finalised
        GSesh.Item("DisableVIPContainerUpdates") = CBool(MapBlank(GAPP.Item("DisableVIPContainerUpdates", "Publisher"), False))

        'Option to disable - disables popup forms being displayed in 
        GSesh.Item("DisableFormsToTaskBar") = CBool(MapBlank(GAPP.Item("DisableFormsToTaskBar", "Publisher"), False))

        GSesh.Item("AllowEvoOLAP") = CBool(MapBlank(GAPP.Item("AllowOLAP", "Evolution"), False))

        GSesh.Item("GenerateContainerTransforms") = CBool(MapBlank(GAPP.Item("GenerateContainerTransforms", "Publisher"), False))

        '***************************************************************
        GSesh.Item("ROW_MASK_FILTER") = ""
        ' Tenant and database tokens are reset here. The autoconnect block later reads @DBTYPE@,
        ' @DBSERVER@, @DBCATALOG@, @DBUSER@, @DBPASSWORD@ and @TENANT_CODE@, so any value they
        ' hold by then was written after this reset.
        GSesh.Item("@TENANT_ID@") = ""
        GSesh.Item("@TENANT_CODE@") = ""
        GSesh.Item("@REPOSCODE@") = ""
        GSesh.Item("@PSWDAUTOGET@") = 0
        GSesh.Item("@DBSERVER@") = ""
        GSesh.Item("@DBCATALOG@") = ""
        GSesh.Item("@DBUSER@") = ""
        GSesh.Item("@DBPASSWORD@") = ""
        GSesh.Item("@CUBEPATH@") = ""
        GSesh.Item("@REPOSPATH@") = ""
        GSesh.Item("@REPOSFILE@") = ""

        ' Runs after the tokens are reset and before the Publisher flags that follow.
        SetEngineConfigOptionDefaults()


        GSesh.Item("DisableSQLParse") = CBool(MapBlank(GAPP.Item("DisableSQLParse", "Publisher"), False))

        GSesh.Item("AllowObjectTenanting") = CBool(MapBlank(GAPP.Item("AllowObjectTenanting", "Publisher"), False))


        ' The profiler object exists only when ProfileExec is nonzero. CBool turns any nonzero
        ' integer into True, so 2 enables profiling just as 1 does.
        If CBool(GSesh.Item("ProfileExec")) Then
            GProfiler = New CProfilerPrivate
        End If

        GSesh.Item("BrandingEnabled") = False

        ' The update repository defaults to the UR folder under the application folder. Snap-in
        ' mode may point these two items elsewhere, depending on the product check that holds.
        GSesh.Item("UpdateRepositoryPath") = WrapPath(My.Application.Info.DirectoryPath) & "UR\"
        GSesh.Item("UpdateRepositoryINI") = WrapPath(My.Application.Info.DirectoryPath) & "UR\" & "PLUPDATE.INI"


        GSesh.Item("BrandingEnabled") = False

        GSesh.Item("RenderScreen") = False

        GSesh.Item("IsSecurityOn") = False

        GSesh.Item("CreateVIPDSNEveryTime") = CInt(MapBlank(GAPP.Item("CreateVIPDSNEveryTime", "VIP"), 1))

        ' The launch password and security identity start empty or zero. An empty @LOGON_USER@ is
        ' rejected later for the client, admin, query, shortcut, cube and OLAP modes.
        GSesh.Item("@LAUNCH_PASSWORD@") = ""
        GSesh.Item("@USER_ACCESS_LEVEL_ID@") = 0
        GSesh.Item("@SECURITY_MODEL_ID@") = 0
        GSesh.Item("@LOGON_USER@") = ""
        GSesh.Item("@LOGON_PASSWORD@") = ""

        GSesh.Item("AutoChooseUserPassThroughs") = ""

        GSesh.Item("IsOLAPOn") = False
        GSesh.Item("IsETLOn") = False
        GSesh.Item("IsSAASOn") = False
        GSesh.Item("SQLDebugReadOnly") = False
        GSesh.Item("DataOutViaQueryTable") = False
        GSesh.Item("RenderActiveCell") = False
        GSesh.Item("OutputRangeName") = ""
        GSesh.Item("OutputBookName") = ""
        GSesh.Item("OutputRangeNameRef") = Nothing

        ' Stored after any shortcut-file substitution, but before the -RU, -RF, -GU, -BU, -RQU and
        ' -KU forms are rewritten to their shorter forms.
        GSesh.Item("CommandLine") = strCmdLineString

        GSesh.Item("RunningInIDE") = RunningInIDE()

        ' The login seed expiry falls back to LOGIN_SEED_EXPIRY_DEFAULT. The timeouts and limits
        ' below follow the same pattern, each with its own constant.
        GSesh.Item("LOGIN_SEED_EXPIRY") = CInt(MapBlank(GAPP.Item("LSeedExpiry", "Publisher"), LOGIN_SEED_EXPIRY_DEFAULT))

        ' Lock retry count and retry logging come from helper functions rather than direct GAPP
        ' reads.
        GSesh.Item("RequestUpdateLockRetries") = GetUpdateRequestLockRetries()
        GSesh.Item("RequestUpdateLockRetryLogging") = GetUpdateRequestLockRetryLogging()

        GSesh.Item("SQLConnectTimeoutGlobal") = MapBlank(GAPP.Item("SQLConnectTimeout", "Publisher"), SQL_CONNECT_TIMEOUT_DEFAULT)

        GSesh.Item("SQLExecTimeoutDefault") = MapBlank(GAPP.Item("SQLExecTimeoutDefault", "Publisher"), SQL_EXEC_TIMEOUT_DEFAULT)

        GSesh.Item("LookupLimit") = CInt(MapBlank(GAPP.Item("LookupLimit", "Publisher"), LOOKUP_LIMIT_DEFAULT))

        GSesh.Item("SQLLookupTimeout") = CInt(MapBlank(GAPP.Item("SQLLookupTimeout", "Publisher"), SQL_LOOKUP_EXEC_TIMEOUT_DEFAULT))

        GSesh.Item("SampleLimit") = CInt(MapBlank(GAPP.Item("SampleLimit", "Publisher"), SAMPLE_DATA_DEFAULT))

        GSesh.Item("ExcelBusyTimeout") = CInt(MapBlank(GAPP.Item("ExcelBusyTimeout", "Publisher"), LOOKUP_LIMIT_DEFAULT))

        ' When the setting is blank, both field renaming and the VIP feature display fall back to
        ' the IsVIPBIProduct() result.
        GSesh.Item("ApplyFieldRename") = CBool(MapBlank(GAPP.Item("ApplyFieldRename", "Publisher"), IsVIPBIProduct()))

        GSesh.Item("VIPConfigFields") = ""
        GSesh.Item("VIPConfigFieldsExtra") = MapBlank(GAPP.Item("VIPConfigFieldsExtra", "VIP"), "")


        GSesh.Item("ShowVIPFeatures") = CBool(MapBlank(GAPP.Item("ShowVIPFeatures", "Publisher"), IsVIPBIProduct()))

        GSesh.Item("ShowOptionalPostRunProperty") = CBool(MapBlank(GAPP.Item("ShowOptionalPostRunProperty", "Publisher"), False))

        'Thme Color Adjustment to Add shade
        GSesh.Item("ThemeColor") = CInt(MapBlank(GAPP.Item("ThemeColor", "Publisher"), RGB(141, 183, 217)))
        ' RGB packs red + green*256 + blue*65536. The white fallback is therefore 255 + 65280 +
        ' 16711680 = 16777215, and CInt stores that as an integer colour.
        GSesh.Item("ExplorerColor") = CInt(MapBlank(GAPP.Item("ExplorerColor", "Publisher"), RGB(255, 255, 255)))
        GSesh.Item("ProgressColor") = CInt(MapBlank(GAPP.Item("ExplorerColor", "Publisher"), RGB(255, 255, 255)))

        GSesh.Item("EvoAccountingRegistered") = False
        GSesh.Item("EvoPayrollRegistered") = False
        GSesh.Item("EvoOLAPRegistered") = False
        GSesh.Item("EvoInTrial") = False
        GSesh.Item("RequestServerRegistered") = False

        ' History logging is on unless the setting says otherwise, since 1 is the fallback.
        GSesh.Item("HistoryLogging") = MapBlank(GAPP.Item("HistoryLogging", "Publisher"), 1)

        'Allow setting of option to log and evaluate the instance tracked through Instance analysis Tokens 
        '0 = 	Option 1. 	Do not Retain instances. 	No Instnace Analysis possible.
        '   1 = 	Option 2. 	Retain instances for later Analysis.  Maintain only single copy of instance - single token @RUNTIME_INSTANCE_SEQ_NO@ maintained in repos (GSesh)
        '		Option 3. 	Retain instance audit trail for later analysis. 	Multiple instances produced with unique instance sequence number (AND retained in repos) and retained in seperate folder
        GSesh.Item("InstancesOption") = MapBlank(GAPP.Item("InstancesOption", "Publisher"), 1)


        ' PASTEL SPECIFIC - FEATURE FLAGS ADDED TO AVOID TREATING THE DIFFERENT TIERS OF PASTEL IN SImilar manner WHERE NOT JUSTIFIED
        ' SEE OPTION COMMENTS IN REMARKS COLUMN in setup.mdb - Control inserts

        GSesh.Item("AuditOption") = MapBlank(GAPP.Item("AuditOption", "Publisher"), 1)
        ' The last active connection starts as none: -1 for its ID and False for its autoconnect
        ' use.
        GSesh.Item("LastActiveConnectionUsesPVSAutoConnect") = False
        GSesh.Item("LastActiveConnectionID") = -1
        GSesh.Item("UseRemotePervasiveServer") = False
        GSesh.Item("ManualPervasiveConfig") = MapBlank(GAPP.Item("ManualPervasiveConfig", "Pastel"), 0)
        GSesh.Item("PastelServerID") = ""
        ' For the two V11 product checks the version is forced to the string 11. Otherwise it is
        ' the trimmed setting, and a blank setting gives the string 0.
        If IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
            GSesh.Item("PastelVersion") = "11"
        Else
            GSesh.Item("PastelVersion") = Trim(MapBlank(GAPP.Item("PastelVersion", "Pastel"), 0))
        End If

        'BI Core version only - Flag IS set in CheckAndConfigureAllarixitBI()  if the version found on the workstation is Pastel SQL
        GSesh.Item("IsPastelAuditSolutionEnabled") = False


        'BI Core version only - Flag NOT used to launch evolution. Default Evolution Directlunch to False initially as we are going to ask the user to provide product personalisation to launch bicore through evolution.
        GSesh.Item("AllowEvolutionDirectLaunch") = CBool(MapBlank(GAPP.Item("DirectLaunch", "Evolution"), 0))
        ' Executable direct launch reads DirectLaunch from the Publisher section; the flag above
        ' reads the same key name from a different section.
        GSesh.Item("AllowEXEDirectLaunch") = CBool(MapBlank(GAPP.Item("DirectLaunch", "Publisher"), 0))

        GSesh.Item("ShowHiddenReports") = CBool(MapBlank(GAPP.Item("ShowHiddenReports", "Publisher"), 0))    ' VIP SESSION GLOBAL - INTEGRATION OPTION - CAN EMBED IN IT ALL THE OPTIONS THAT CAN CHANGE BETWEEN DESIGN AND RUNTIME
        GSesh.Item("ShowReportCode") = CBool(MapBlank(GAPP.Item("ShowReportCode", "Publisher"), 0))
        GSesh.Item("ShowSystemCode") = CBool(MapBlank(GAPP.Item("ShowSystemCode", "Publisher"), 0))
        ' ShowModuleCode is the only code-visibility flag in this group that defaults to on.
        GSesh.Item("ShowModuleCode") = CBool(MapBlank(GAPP.Item("ShowModuleCode", "Publisher"), 1))
        GSesh.Item("ShowContainerModuleCode") = CBool(MapBlank(GAPP.Item("ShowContainerModuleCode", "Publisher"), 0))
        GSesh.Item("ShowContainerCode") = CBool(MapBlank(GAPP.Item("ShowContainerCode", "Publisher"), 0))


        ' default branding strings

        ' BI Core only
        GSesh.Item("BICommunityPage") = MapBlank(GAPP.Item("BICommPage", "Publisher"), "bicommunity.aspx")

        ' This page name becomes the WebServicePage of the company snap-in. The downloader snap-in
        ' gets the community page name instead.
        GSesh.Item("BISerialisationPage") = MapBlank(GAPP.Item("BISerialisationPage", "Publisher"), "bilicensing.aspx")

        ' The autoconnect field visibility flags are copied onto the root object in admin and
        ' client modes.
        GSesh.Item("ShowAutoConnectServer") = CBool(MapBlank(GAPP.Item("ShowAutoConnectServer", "Publisher"), 0))
        GSesh.Item("SkipAutoBulkImport") = CBool(MapBlank(GAPP.Item("SkipAutoBulkImport", "Publisher"), 0))
        GSesh.Item("ShowAutoConnectCatalog") = CBool(MapBlank(GAPP.Item("ShowAutoConnectCatalog", "Publisher"), 0))
        GSesh.Item("ShowAutoConnectUser") = CBool(MapBlank(GAPP.Item("ShowAutoConnectUser", "Publisher"), 0))

        ' Filled only when the command line ends in .SQL, with quotes removed.
        GSesh.Item("SQLQueryFile") = ""

        ' Set to True later only for snap-ins whose class ID contains PLCORE.
        GSesh.Item("IgnoreDerivedFieldErrors") = False

        GSesh.Item("XMLRecordsetFormat") = CInt(MapBlank(GAPP.Item("XMLRecordsetFormat", "Publisher"), 0))

        ' Filled only by the -RF form, from the text that follows -f.
        GSesh.Item("ExternalDataFile") = ""

        '==========================================================
        '***REG VAR LIST - REGARDLESS IF VARIABLE IS SET FROM MULT
        '==========================================================
        ' This is to change Session variables so that we can manipulate and determine reps that can be run concurrently
        GSesh.Item("@TENANT_CONSOLIDATION@") = ""
        ' The value this token holds when BeforeInitialise returns becomes
        ' GResourceManager.LangaugeCode.
        GSesh.Item("@LANGCODE@") = "en"
        ' -1 means no database type. The autoconnect block runs when this value is nonzero, so it
        ' runs with the initial -1 and is skipped only if something sets it to 0.
        GSesh.Item("@DBTYPE@") = -1

        ' A non-empty URL turns the launch popup into a Yes/No box whose Yes button opens that
        ' URL.
        GSesh.Item("LaunchPopupURLOpen") = ""    ' Maned popup after launch

        '==========================================================
        'OPTIONS - SET BI TOKENS + @LOGON_USER@,@LOGON_PASSWORD@
        '==========================================================
        GSesh.Item("DisablePopupMessages") = CBool(MapBlank(GAPP.Item("DisablePopupMessages", "Publisher"), 0))

        ' toggles use of cache for MYOB
        GSesh.Item("UseCacheForMYOB") = CBool(MapBlank(GAPP.Item("UseCacheForMYOB", "Publisher"), True))

        ' MAKE AUTOCONNECT PASSWORD VISIBLE AS THE WAY WE DETERMINE IF THE USER GOT THE PASSWORD WRONG
        ' BUT COULD CONNECT TO THE SERVER
        GSesh.Item("ShowAutoConnectPassword") = CBool(MapBlank(GAPP.Item("ShowAutoConnectPassword", "Publisher"), 0))

        ' The default cube folder is Cubes under ServerPath, so it relies on ServerPath having
        ' been derived from Conn earlier in this routine.
        GSesh.Item("DefaultCubeFilePath") = MapBlank(GAPP.Item("DefaultCubeFilePath", "Cube"), GSesh.Item("ServerPath") & "Cubes\")

        ' Script modifications default to on only where IsEvdaviaSTD() holds. An explicit setting
        ' overrides the default in either case.
        If IsEvdaviaSTD() Then
            GSesh.Item("EnableScriptMods") = CBool(MapBlank(GAPP.Item("EnableScriptMods", "Publisher"), True))
        Else
            GSesh.Item("EnableScriptMods") = CBool(MapBlank(GAPP.Item("EnableScriptMods", "Publisher"), False))
        End If

        GSesh.Item("ReplaceWhat") = ""
        GSesh.Item("ReplaceWith") = ""


        ' XML rendering falls back to FeatureSupportXMLRenderingDefault() rather than to a
        ' literal.
        GSesh.Item("XMLRenderingSupport") = CBool(MapBlank(GAPP.Item("XMLRenderingSupport", "Publisher"), FeatureSupportXMLRenderingDefault()))

        GSesh.Item("IncrementVersionOnExport") = CBool(MapBlank(GAPP.Item("IncrementVersionOnExport", "Publisher"), False))

        GSesh.Item("RequireSystemType") = CBool(MapBlank(GAPP.Item("RequireSystemType", "Publisher"), False))

        GSesh.Item("RequirereportFunctionalType") = CBool(MapBlank(GAPP.Item("RequirereportFunctionalType", "Publisher"), False))

        GSesh.Item("RequireTargetConnectionSpecifier") = CBool(MapBlank(GAPP.Item("RequireTargetConnectionSpecifier", "Publisher"), False))

        GSesh.Item("RequireTargetFolderSpecifier") = CBool(MapBlank(GAPP.Item("RequireTargetFolderSpecifier", "Publisher"), False))

        GSesh.Item("CreateTextFileForVersionControl") = CBool(MapBlank(GAPP.Item("CreateTextFileForVersionControl", "Publisher"), False))

        GSesh.Item("SystemTypeLookpFile") = Replace(MapBlank(GAPP.Item("SystemTypeLookpFile", "Publisher"), ""), "@APPPATH@", WrapPath(My.Application.Info.DirectoryPath))

        GSesh.Item("ReportFunctionalTypeLookupFile") = Replace(MapBlank(GAPP.Item("ReportFunctionalTypeLookupFile", "Publisher"), ""), "@APPPATH@", WrapPath(My.Application.Info.DirectoryPath))

        GSesh.Item("TargetConnectionSpecifierFile") = Replace(MapBlank(GAPP.Item("TargetConnectionSpecifierFile", "Publisher"), ""), "@APPPATH@", WrapPath(My.Application.Info.DirectoryPath))

        GSesh.Item("TargetFolderSpecifierFile") = Replace(MapBlank(GAPP.Item("TargetFolderSpecifierFile", "Publisher"), ""), "@APPPATH@", WrapPath(My.Application.Info.DirectoryPath))


        ' SaaS defaults. In the parameter string, %1 marks where the report ID goes.
        GSesh.Item("SAAS_SITE_URL") = MapBlank(GAPP.Item("SiteURL", "SAAS"), "http://localhost:100")
        GSesh.Item("SAAS_DCS_PAGE") = MapBlank(GAPP.Item("DCSPage", "SAAS"), "reportrunner.aspx")
        GSesh.Item("SAAS_DCS_PARAMS") = MapBlank(GAPP.Item("DCSParams", "SAAS"), "reportid=%1")

        ' GENERIC FLAG OPTION INTRODUCED TO APPLY SQL translate OPTION ONLY IN ETL MODE
        GSesh.Item("ETL_APPLY_SQL_TRANSLATE") = CBool(MapBlank(GAPP.Item("ApplySQLTranslate", "ETL"), 0))

        'Initialise the name of the internal date dimension
        If IsAllarixBI() Or IsBICore() Then
            ' BI Core and IsAllarixBI() use the shorter date dimension table name; every other
            ' product uses the longer one.
            GSesh.Item("DateDimTableRequiredName") = "ixmerix_date_dim"
        Else
            GSesh.Item("DateDimTableRequiredName") = "ixmerix_tbl_date_dimension"
        End If


        ' Initialises active time bomb to be destroyed - integration specific INI options
        If GSesh.Item("SolutionID") = 24 Then
            ' This flag is read only when the solution ID is 24.
            GSesh.Item("CHECKWAGEEASYDOMAIN") = CBool(MapBlank(GAPP.Item("CheckWAGEEASYDomain", "Publisher"), 0))
        End If

        ' Unattended mode is detected by prefix before full parsing, so SetCommandLineGlobals and
        ' the progress screen test already see it. For example, " -ru 12" is trimmed and
        ' uppercased to -RU. -RQU needs a four-character test because its first three characters,
        ' -RQ, are not in the list.
        If IsIn(New Object() {"-RU", "-BU", "-KU", "-GU"}, Left(UCase(Trim(strCmdLineString)), 3)) Then
            gblnUnattendedExec = True
        ElseIf IsIn(New Object() {"-RQU"}, Left(UCase(Trim(strCmdLineString)), 4)) Then
            gblnUnattendedExec = True
        End If

        If gblnTracing Then TraceLogMsg("Set CommandLine Options", "CALL ROUTINE")

        ' Runs after all defaults are seeded, so any session item it writes from the command line
        ' replaces the default above.
        SetCommandLineGlobals(strCmdLineString)

        ' Impact valid for calls made to ITAllOk of PLSERIAL
        If Not gblnUnattendedExec Then

            ' The report initialisation screen appears only for interactive -R, -B, -K and -G
            ' launches, and only when the integration's feature support requests it. Unattended
            ' runs never show it.
            If IsIn(New Object() {"-R", "-B", "-K", "-G"}, Left(UCase(Trim(strCmdLineString)), 2)) Then
                If GIntegrator.FeatureSupport.ShowProgressScreenOnReportStartUp Then
                    GIntegrator.ShowReportInitialisationScreen()
                End If
            End If
        End If

        If gblnTracing Then TraceLogMsg("Set Ole Pending Behaviour", "CALL ROUTINE")
        SetOlePendingBehaviour()

        ' Pastel Specific Code here
        If Not IsBICore() Then
            ' DO WE HAVE A VALID LICENSE
            If gblnTracing Then TraceLogMsg("Get Registry Values", "CALL ROUTINE")
            ' Client registry settings are read only for products other than BI Core.
            strWSUsage = GetClientSetting("WSUsage")
            strLastuse = GetClientSetting("LastUse")
        End If


        'INITIALISE SOLUTIONID
        If Not IsBICore() Then
            ' Without a LibPath client setting, products other than BI Core stop here. Exit Sub
            ' leaves Main without going through ForceExit, so ExitApp is not called.
            If GetClientSetting("LibPath") = "" Then
                MsgBox("Evdavia is shutting down", MsgBoxStyle.Information, "Evdavia")
                Exit Sub
            End If
        End If

        '
        ' DETECT LAUNCH MODE
        '
        lngCubeNumber = -1

        If gblnTracing Then TraceLogMsg("Instantiating Factory", "CALL ROUTINE")
        ' The factory must exist before any branch asks it for a window through GetIxsaNixBrowser.
        ' lngCubeNumber was set to -1 just above so that modes without an S switch pass -1.
        goIxsaNixFactory = New CXLentFactory

        '********************************************************************************************************************
        ' LAUNCH MODE - A launch mode occurs when the Launcher Applciation for the Solution - the GUI interface to run  and 
        'Administer or Query the Solution TOOL oportunity- XBIUI , XBIBO
        '********************************************************************************************************************

        If gblnTracing Then TraceLogMsg("Setting Launch Mode", "CALL ROUTINE")

        ' The metadata location step runs only for solution IDs outside this list, and only when
        ' none of the four product checks holds. With free licence mode off, metadata is created
        ' or selected only if no Conn was configured.
        If Not IsIn(New Object() {1, 10, 18, 13, 19, 17, 2, 4, 9, 7, 14, 15, 20, 24, 26}, GSesh.Item("SolutionID")) And Not IsAllarixBI() _
           And Not IsBICore() And Not IsPastelV11BIProduct() And Not IsPastelXpressV11BIProduct() Then
            '
            '   ROUTE - NON AUTOCONENCT SOLUTION  - OR FREE ALLARIX LIC MODE
            '
            If GSesh.Item("RaltazaFreeLicenseMode") = False Then
                '
                ' LOCATE SVD FOR BICORE FREE&OPEN SOURCE VERSION
                '
                If GSesh.Item("Conn") = "" Then
                    ' With no Conn, CreateOrSelectMetaData(-1) establishes the metadata file. The
                    ' cube and software update folders are then centralised to the resulting
                    ' server path.
                    CreateOrSelectMetaData(-1)
                    CentraliseCubeFileFolder()
                    CentraliseSoftwareUpdatesToServerPathIfNetworkLocation()
                End If
            Else
                '
                ' LOCATE SVD FOR ALLARIXBI FREE&OPEN SOURCE VERSION
                '

                GSesh.Item("RALTAZA_LICENSE_FOLDER") = GetBICRaltazaRepositoryFolder()
                If GSesh.Item("Conn") = "" Then
                    Dim strLicenseFolder As String = GetBICRaltazaRepositoryFolder(, True)
                    Dim blnForceCreate As Boolean

                    ' Creation is forced when the licence folder has no evdavia.svd or when a
                    ' last connection is recorded. The third argument is -1 with a last connection
                    ' and -2 without.
                    If Not DoesFileExist(strLicenseFolder & "evdavia.svd") Or GSesh.Item("LastConn") > "" Then
                        blnForceCreate = True
                    Else
                        blnForceCreate = False
                    End If
                    ' Example: with an empty LastConn and an existing evdavia.svd, the call is
                    ' CreateOrSelectMetaData(-1, folder, -2, False). Any non-empty LastConn gives
                    ' -1 and forces creation.
                    CreateOrSelectMetaData(-1, strLicenseFolder, IIf(GSesh.Item("LastConn") > "", -1, -2), blnForceCreate)

                End If

                ' In free licence mode, software updates are centralised whether or not Conn was
                ' already set.
                CentraliseSoftwareUpdatesToServerPathIfNetworkLocation()

            End If
        End If

        ' The launch mode is set by the first test that matches in this chain. Keywords that begin
        ' with another keyword must stay above it: SNAPINTRACE above SNAPIN, UPDATES_CONFIG above
        ' UPDATES, VIPODBCTEST above VIPODBC, ABOUTINTEG above ABOUT. Most tests uppercase the
        ' command line; the report shortcut family does not.
        If Left(UCase(strCmdLineString), 5) = "ADMIN" Or Left(UCase(strCmdLineString), 8) = "ADMIN -D" Then
            eLaunchMode = eRunMode.eAdmin
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 5) = "QUERY" Then
            eLaunchMode = eRunMode.eQueryTool
            SetTraceMode(strCmdLineString)

        ElseIf UCase(Right(Trim(strCmdLineString), 4)) = ".SQL" Or UCase(Right(Trim(strCmdLineString), 5)) = ".SQL""" Then
            eLaunchMode = eRunMode.eQueryTool
            SetTraceMode(strCmdLineString)
            ' Quoted paths are accepted. A quoted C:\q\a.sql ends with .SQL followed by a quote
            ' once uppercased, and SQLQueryFile becomes C:\q\a.sql with the quotes removed.
            GSesh.Item("SQLQueryFile") = Replace(strCmdLineString, """", "")

        ElseIf Left(UCase(strCmdLineString), 9) = "SERIALISE" Then
            eLaunchMode = eRunMode.eSerialise
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 8) = "SETPATHS" Then
            eLaunchMode = eRunMode.eSetDefaultPaths
            SetTraceMode(strCmdLineString)

            '********************************************************************************************************************
            ' LAUNCH MODE - A BIGroup of launch mode occurs when the Launcher Applciation for the Solution - the GUI interface to run  and 
            'Administer or Query the Solution library - XBIUI, XBIBO
            '********************************************************************************************************************

        ElseIf Left(UCase(strCmdLineString), 11) = "SNAPINTRACE" Then
            eLaunchMode = eRunMode.eClientSnapIn
            ' The class ID is the text after the eleven-character keyword. For example,
            ' SNAPINTRACE PLCORE.X gives PLCORE.X, which ExtractProgID maps to a ProgID when a
            ' CLSID was given.
            gstrBrowsableClassID = Trim(Mid(strCmdLineString, 12))

            gstrBrowsableClassID = ExtractProgID(gstrBrowsableClassID)    ' Get the Corresponding Prog ID if its a CLSID is provided

            Tracing = True    ' Force tracing

        ElseIf Left(UCase(strCmdLineString), 4) = "COMM" Then
            eLaunchMode = eRunMode.eClientSnapIn
            ' COMM always opens the PLSERIAL.PLDownloader snap-in.
            gstrBrowsableClassID = "PLSERIAL.PLDownloader"

        ElseIf Left(UCase(strCmdLineString), 6) = "SNAPIN" Then
            eLaunchMode = eRunMode.eClientSnapIn
            ' The text after the six-character keyword is the class ID, so SNAPIN PLUPDATE.MASTER
            ' yields PLUPDATE.MASTER.
            gstrBrowsableClassID = Trim(Mid(strCmdLineString, 7))

            gstrBrowsableClassID = ExtractProgID(gstrBrowsableClassID)    ' Get the Corresponding Prog ID if its a CLSID is provided


            ' Backoffice tools are to do with modwho we set user profile information
            If IsEvdaviaSTD() Then
                ' Back-office tools mode is on when the class ID starts with PLDEALER or PLCALLC.
                ' Like is case-sensitive under the default binary compare, and this test applies
                ' only where IsEvdaviaSTD() holds.
                gblnBackofficeToolsMode = (gstrBrowsableClassID Like "PLDEALER*" Or gstrBrowsableClassID Like "PLCALLC*")
            End If

        ElseIf Left(UCase(strCmdLineString), 9) = "-U SNAPIN" Then
            eLaunchMode = eRunMode.eClientSnapIn
            ' This prefix is nine characters long, so the class ID starts at position 10.
            gstrBrowsableClassID = Trim(Mid(strCmdLineString, 10))
            gstrBrowsableClassID = ExtractProgID(gstrBrowsableClassID)    ' Get the Corresponding Prog ID if its a CLSID is provided

            blnPerformRootCreation = True


        ElseIf Left(UCase(strCmdLineString), 13) = "PARTNERCONFIG" Then
            ' PARTNERCONFIG leads to the partner configuration routine in the mode switch; no
            ' repository connection is skipped for it.
            eLaunchMode = eRunMode.ePastelPartnerConfig

        ElseIf Left(UCase(strCmdLineString), 6) = "SECRET" Then
            eLaunchMode = eRunMode.eKillTimeBomb

            ' Mid returns an empty string when position 7 is past the end, so a password is taken
            ' only if something follows SECRET. With length 2, Mid takes one or two characters,
            ' depending on how many remain.
            If Mid(UCase(strCmdLineString), 7, 1) > "" Then
                strTimebombPassword = Mid(UCase(strCmdLineString), 7, 2)
            End If

        ElseIf Left(UCase(strCmdLineString), 11) = "EXPIRETRIAL" Then
            eLaunchMode = eRunMode.eExpireTimeBomb

            If Mid(UCase(strCmdLineString), 12, 1) > "" Then
                ' Same rule as SECRET, with the text starting at position 12.
                strTimebombPassword = Mid(UCase(strCmdLineString), 12, 2)
            End If

        ElseIf Left(UCase(strCmdLineString), 11) = "PLACEHOLDER" And IsPastelPayrollBIProduct() Then
            ' Accepted only when IsPastelPayrollBIProduct() holds. Otherwise PLACEHOLDER falls
            ' through to the remaining tests in this chain.
            eLaunchMode = eRunMode.eKillTimeBombPastelPayrollOnceOff

        ElseIf Left(UCase(strCmdLineString), 12) = "KILLTIMEBOMB" Then
            eLaunchMode = eRunMode.eKillTimeBombprompt

            If Mid(UCase(strCmdLineString), 13, 1) > "" Then
                ' Same rule as SECRET, with the text starting at position 13.
                strTimebombPassword = Mid(UCase(strCmdLineString), 13, 2)
            End If

        ElseIf Left(Trim(strCmdLineString), 2) = "-R" Or Left(Trim(strCmdLineString), 2) = "-G" Or Left(Trim(strCmdLineString), 2) = "-B" Or Left(Trim(strCmdLineString), 3) = "-RU" Or Left(Trim(strCmdLineString), 3) = "-RF" Or Left(Trim(strCmdLineString), 2) = "-GU" Or Left(Trim(strCmdLineString), 2) = "-BU" Or Left(Trim(strCmdLineString), 3) = "-RQ" Or Left(Trim(strCmdLineString), 4) = "-RQU" Then
            ' This family compares without uppercasing, so only capital switch letters match.
            ' Inside it, -RQ is tested before -R because -RQ also starts with -R.
            SetTraceMode(strCmdLineString)

            If Left(Trim(strCmdLineString), 3) = "-RQ" Then
                eLaunchMode = eRunMode.eRunReportRequestCmd
            ElseIf Left(Trim(strCmdLineString), 2) = "-R" Then
                eLaunchMode = eRunMode.eShortCut
            ElseIf Left(Trim(strCmdLineString), 2) = "-G" Then
                eLaunchMode = eRunMode.eShortCutGroup
            ElseIf Left(Trim(strCmdLineString), 2) = "-B" Then
                eLaunchMode = eRunMode.eShortCutGroupNoAbort
            End If

            ' Each U suffix means unattended: the flag is set and the switch is shortened so
            ' ParseCommandLine sees the plain form. For example, -RU12 becomes -R12.
            If Left(Trim(strCmdLineString), 3) = "-RU" Then
                gblnUnattendedExec = True
                strCmdLineString = Replace(strCmdLineString, "-RU", "-R")
            End If

            If Left(Trim(strCmdLineString), 3) = "-RF" Then
                gblnUnattendedExec = False
                strCmdLineString = Replace(strCmdLineString, "-RF", "-R")
                ' Example: -RF12 -fC:\d.csv first becomes -R12 -fC:\d.csv. The text from -f
                ' onward, minus -f, gives ExternalDataFile C:\d.csv, and removing -f and that path
                ' leaves -R12 for parsing. The F form always runs interactively.
                GSesh.Item("ExternalDataFile") = Replace(Mid(strCmdLineString, InStr(strCmdLineString, "-f")), "-f", "")
                strCmdLineString = Replace(strCmdLineString, "-f", "")
                strCmdLineString = Replace(strCmdLineString, GSesh.Item("ExternalDataFile"), "")
            End If

            If Left(Trim(strCmdLineString), 3) = "-GU" Then
                gblnUnattendedExec = True
                strCmdLineString = Replace(strCmdLineString, "-GU", "-G")
            End If

            If Left(Trim(strCmdLineString), 3) = "-BU" Then
                gblnUnattendedExec = True
                strCmdLineString = Replace(strCmdLineString, "-BU", "-B")
            End If

            If Left(Trim(strCmdLineString), 4) = "-RQU" Then
                gblnUnattendedExec = True
                strCmdLineString = Replace(strCmdLineString, "-RQU", "-RQ")
            End If


            If gblnUnattendedExec Then
                ' Dir with FileAttribute.Directory returns an empty string when the folder is
                ' missing. An existing folder sends GLOB's logger to the unattended log; a missing
                ' one raises LOG_DIR_MISSING with the folder name, which lands in ErrTrap.
                If Dir(strLogDir, FileAttribute.Directory) > "" Then
                    GLOB.Logger.SetLogFile(gstrUnattendedLogFile)
                Else
                    GLOB.AXLentAdmin.Errors("LOG_DIR_MISSING").RaiseMe(New Object() {strLogDir})
                End If
            End If

            If gblnTracing Then TraceLogMsg("Parsing Command Line", "CALL ROUTINE")

            ' Each column of the result is one switch. R, G or B sets the report or group ID, and
            ' S sets the cube number. A switch given twice ends with the later value, because the
            ' loop simply overwrites.
            v = ParseCommandLine(strCmdLineString)

            For I = LBound(v, 2) To UBound(v, 2)

                'JUMP CODES
                If v(1, I) = "R" Or v(1, I) = "G" Or v(1, I) = "B" Then

                    lngSolutionID = v(2, I)

                End If

                'Frequency
                If v(1, I) = "S" Then

                    lngCubeNumber = v(2, I)

                End If

            Next


        ElseIf UCase(Trim(strCmdLineString)) Like "*.PR#*" Then
            ' In a Like pattern, # matches exactly one digit, so REP.PR1 and REP.PR7 ARGS match
            ' while REP.PRX does not. The command line itself later becomes the pip file path.
            eLaunchMode = eRunMode.ePipFile

        ElseIf UCase(Right(Trim(strCmdLineString), 4)) = ".PUP" Or UCase(Right(Trim(strCmdLineString), 5)) = ".PUP""" Then
            ' Extension tests allow a closing quote, so a quoted path ending in .pup still
            ' matches. The whole command line is later passed to UpdateMetabase.
            eLaunchMode = eRunMode.eMetabaseUpdate

        ElseIf UCase(Right(Trim(strCmdLineString), 4)) = ".ALR" Or UCase(Right(Trim(strCmdLineString), 5)) = ".ALR""" Then
            eLaunchMode = eRunMode.eRunBatchScript

            'ADMIN OLAP MODE
        ElseIf Left(UCase(strCmdLineString), 4) = "RMNG" Or Left(UCase(strCmdLineString), 7) = "RMNG -D" Then
            ' RMNG opens the same client mode that an unrecognised command line falls back to.
            eLaunchMode = eRunMode.eClient
            SetTraceMode(strCmdLineString)

            'ELIGIBLE TO EXECUTE CUBEGENERATION

        ElseIf Left(UCase(Trim(strCmdLineString)), 2) = "-K" Or Left(UCase(Trim(strCmdLineString)), 3) = "-KU" Then
            ' Cube generation. -KU also sets unattended mode and is shortened to -K. The K switch
            ' value becomes strGroup, which is converted with CInt when the cube is generated.
            eLaunchMode = eRunMode.eGenerateCube

            If Left(UCase(Trim(strCmdLineString)), 3) = "-KU" Then
                gblnUnattendedExec = True
                strCmdLineString = Replace(strCmdLineString, "-KU", "-K")
            End If

            If gblnTracing Then TraceLogMsg("Parsing Command Line", "CALL ROUTINE")

            v = ParseCommandLine(strCmdLineString)

            For I = LBound(v, 2) To UBound(v, 2)
                If v(1, I) = "K" Then
                    strGroup = v(2, I)
                End If
            Next

        ElseIf Left(UCase(strCmdLineString), 4) = "OLAP" Then
            eLaunchMode = eRunMode.eOLAP
            SetTraceMode(strCmdLineString)

            'Delta Admin MODE

        ElseIf Left(UCase(strCmdLineString), 3) = "ETL" Then
            eLaunchMode = eRunMode.eETL
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 7) = "REPLIST" Then
            eLaunchMode = eRunMode.eRepListFile
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 8) = "NOACTION" Then
            eLaunchMode = eRunMode.eNoAction
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 7) = "DUMPRES" Then
            eLaunchMode = eRunMode.eDumpResources
            SetTraceMode(strCmdLineString)

            ' Example: DUMPRESfr followed by a space and more text gives FR, because the language
            ' is read uppercased from position 8 and cut at the first space. DUMPRES fr, with a
            ' space at position 8, leaves TranslateToLang empty.
            If Mid(UCase(strCmdLineString), 8, 1) <> " " Then
                Dim lngSpacePos As Integer
                GSesh.Item("TranslateToLang") = Mid(UCase(strCmdLineString), 8)
                lngSpacePos = InStr(GSesh.Item("TranslateToLang"), " ")
                If lngSpacePos > 0 Then
                    GSesh.Item("TranslateToLang") = Left(GSesh.Item("TranslateToLang"), lngSpacePos - 1)
                End If
            End If


        ElseIf Left(UCase(strCmdLineString), 14) = "UPDATES_CONFIG" Then
            ' UPDATES_CONFIG is tested before UPDATES because both share the UPDATES prefix.
            eLaunchMode = eRunMode.eUpdateConfigMetabase
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 7) = "UPDATES" Then
            eLaunchMode = eRunMode.eUpdateMetabase
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 8) = "DEMODAYS" Then
            ' DEMODAYS PASTEL PARTNER SOLUTION SPECIFIC LICENSING
            eLaunchMode = eRunMode.eDemoDaysFile
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 11) = "VIPODBCTEST" Then
            eLaunchMode = eRunMode.eTestVIPODBCInstall
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 7) = "VIPODBC" Then
            eLaunchMode = eRunMode.eVIPODBCInstall
            SetTraceMode(strCmdLineString)

            ' MANUAL DRIVER INSTALL

        ElseIf Left(UCase(strCmdLineString), 10) = "ACCPACLICM" Then
            ' This keyword and LICMAN both open the licence manager.
            eLaunchMode = eRunMode.eRaltazaLicenceManager
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 6) = "LICMAN" Then
            eLaunchMode = eRunMode.eRaltazaLicenceManager
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 10) = "ABOUTINTEG" Then
            eLaunchMode = eRunMode.eShowHelpAboutIntegration
            SetTraceMode(strCmdLineString)

        ElseIf Left(UCase(strCmdLineString), 5) = "ABOUT" Then
            eLaunchMode = eRunMode.eShowHelpAbout
            SetTraceMode(strCmdLineString)


            ' Check integration one by one!!!

        ElseIf IsSybizVisionBIProduct() Or IsVIPBIProduct() Or IsEvdaviaWGE() Then
            ' For these three product checks a launch keyword is mandatory. The raised error
            ' leaves eLaunchMode unchanged and is handled by ErrTrap.
            GLOB.AXLentAdmin.Errors("NO_LAUNCH_MODE_SPECIFIED").RaiseMe()

            ' all other solutions unspecified commandline = CLIENT MODE
        ElseIf IsAllarixBI() Then
            ' Launched from the start menu with no commandline
            eLaunchMode = eRunMode.eRaltazaStandaloneLaunch
            ' Under IsAllarixBI(), an unrecognised or empty command line starts the standalone
            ' launcher instead of client mode.
            SetTraceMode(strCmdLineString)

        Else

            ' For every other product, an unrecognised or empty command line opens the client.
            eLaunchMode = eRunMode.eClient
            SetTraceMode(strCmdLineString)

        End If

        'LOAD INTEGRATION SPECIFIC TO GLOBAL
        If gblnTracing Then TraceLogMsg("Loading GIntegrator", "CALL ROUTINE")
        ' Load runs only once the launch mode is fixed. SharedDataPath, the splash screen and the
        ' event hooks that follow are used only after this call.
        GIntegrator.Load()

        If IsIn(New Object() {eRunMode.eAdmin, eRunMode.eQueryTool, eRunMode.eClient, eRunMode.eETL}, eLaunchMode) Then
            ' The splash screen is shown only for the admin, query, client and ETL modes.
            ' SplashStatus calls made in other modes still run.
            GIntegrator.ShowSplashScreen()
        End If

        SplashStatus(GLL("STAT_INITIALISING"))

        'Logging code cntinued
        If gblnTracing Then TraceLogMsg("oAppLogger.SetLogFile", "CALL ROUTINE")

        ' Logs move from the user data folder to the integrator's shared data path, and the
        ' unattended log path is recomputed the same way.
        oAppLogger.SetLogFile(WrapPath(GIntegrator.SharedDataPath) & My.Application.Info.AssemblyName & ".log")
        strLogDir = WrapPath(GIntegrator.SharedDataPath)
        gstrUnattendedLogFile = strLogDir & My.Application.Info.AssemblyName & "Unattended.Log"


        ' GLOB's logger is pointed at the unattended log in every mode, not only in unattended
        ' runs.
        GLOB.Logger.SetLogFile(gstrUnattendedLogFile)

        '
        ' FEATURE SUPPORT DEFINED IN GIntegrator
        '
        '
        ' RUN SOLUTION SPECIFIC ROUTINES BEFORE RUN ENVIRONMENT IS LOADED
        '
        If gblnTracing Then TraceLogMsg("GIntegrator.EventHandling.RaiseBeforeInitialise", "CALL ROUTINE")
        ' This event runs before the language code is applied, so whatever @LANGCODE@ holds when
        ' it returns is the code GResourceManager uses.
        GIntegrator.EventHandling.RaiseBeforeInitialise()

        If gblnTracing Then TraceLogMsg("GResourceManager.LangaugeCode = " & GSesh.Item("@LANGCODE@"), "CALL ROUTINE")
        GResourceManager.LangaugeCode = CStr(GSesh.Item("@LANGCODE@"))


        ' Runs after the language code changes, so resources cached under the previous code are
        ' not reused.
        GLOB.ClearCachedResources()

        'RUNS VIP CHECKS + UPDATES CURRENT OBJECT PROPERTY TABLE BEFORE LOADING
        If IsBICore() Then
            ' BI Core raises AfterInitialise here and BeforeStartup next, passing the chosen
            ' launch mode to the latter. AfterStartup follows once the startup objects are
            ' released.
            GIntegrator.EventHandling.RaiseAfterInitialise()
        End If

        '****************************************************************************************************************
        ' TO LAUNCH SHORTCUTS AND CUBE GENERATION FROM WATCHMAN WE HAVE TO INJECT PIP FILES (SERVER should know path) 
        '****************************************************************************************************************
        If IsBICore() Then
            GIntegrator.EventHandling.RaiseBeforeStartup(eLaunchMode)
        End If

        'extract Object Seek string
        GSesh.Item("ObjectSeekString") = GetCommandParameterString(strCmdLineString, "F")
        ' The F parameter carries an object seek string for the browser window, and C carries a
        ' popup message shown at the end of startup.
        GSesh.Item("LaunchPopupMessage") = GetCommandParameterString(strCmdLineString, "C")

        ' In client, pip and shortcut modes, a FORCE trigger for this workstation offers a
        ' scheduled update. Yes launches the update tool and records LAUNCHED plus the current
        ' time, so the next start no longer sees FORCE. Both answers end the process with End,
        ' skipping ForceExit.
        If IsIn(New Object() {eRunMode.eClient, eRunMode.ePipFile, eRunMode.eShortCut, eRunMode.eShortCutGroup, eRunMode.eShortCutGroupNoAbort}, eLaunchMode) Then
            ' VIP SPECIFIC CODE
            If GAPP.Item(GetWorkstationName(), "Trigger") = "FORCE" Then
                If GLOB.AXLentAdmin.AskYesNoQuestion("RUN_SCHEDULED_UPDATE") = MsgBoxResult.Yes Then
                    If gblnTracing Then TraceLogMsg("Launching Update Tool", "CALL ROUTINE")
                    LaunchUpdateTool(True)
                    GAPP.SaveSetting(GetWorkstationName(), "LAUNCHED " & CStr(Now), "Trigger")
                    End
                Else
                    End
                End If
            End If
        End If

        SplashStatus(GLL("STAT_STARTING"))

        ' Stored so that AssertModeAuthorisation and other called code can read the mode from the
        ' session.
        GSesh.Item("LaunchMode") = eLaunchMode

        If IsIn(New Object() {eRunMode.eShortCutGroupNoAbort, eRunMode.eShortCutGroup, eRunMode.eActiveX, eRunMode.eClient}, eLaunchMode) Then
            gblnShowHiddenReports = False
        Else
            gblnShowHiddenReports = False
        End If


        '---------------------------------------------------------------------------
        ' FOR ALL DIRECT USE SPECIALIZED MODES 
        ' CHECK CAN RUN THEM
        '---------------------------------------------------------------------------


        SplashStatus(GLL("STAT_RUN_SYS_CHECKS"))

        If IsIn(New Object() {eRunMode.eClient, eRunMode.eAdmin, eRunMode.eQueryTool}, eLaunchMode) Then

            ' Direct launch checks apply to the client, admin and query modes; client and admin
            ' each add their own assertion below.
            AssertCanDirectLaunch()

        End If


        If eLaunchMode = eRunMode.eClient Then
            AssertCanLaunchReportManager()
        End If

        If eLaunchMode = eRunMode.eAdmin Then
            AssertCanLaunchAdministrator()
        End If


        If IsIn(New Object() {eRunMode.eClient, eRunMode.eAdmin, eRunMode.eQueryTool, eRunMode.eShortCut, eRunMode.eGenerateCube, eRunMode.eOLAP}, eLaunchMode) Then
            ' Any non-empty string compares greater than an empty one, so this raises only when
            ' @LOGON_USER@ is empty.
            If GSesh.Item("@LOGON_USER@") <= "" Then
                GLOB.AXLentAdmin.Errors("LOGON_USER_MISSING").RaiseMe()
            End If

            AssertRequiredSessionVariablesSupplied()
        End If

        gblnAppTitleSet = True


        ' The repository connection is skipped for the timebomb, pip, ODBC install, standalone and
        ' About modes. Pip files supply their own connection later.
        If Not IsIn(New Object() {eRunMode.eKillTimeBomb, eRunMode.eKillTimeBombprompt, eRunMode.eKillTimeBombPastelPayrollOnceOff, eRunMode.eExpireTimeBomb, eRunMode.ePipFile, eRunMode.eTestVIPODBCInstall, eRunMode.eVIPODBCInstall, eRunMode.eRaltazaStandaloneLaunch, eRunMode.eShowHelpAbout, eRunMode.eShowHelpAboutIntegration}, eLaunchMode) Then


            '*****************************************************************
            ' LOG INTO OUR BASE META DATA  - BICORE OR SOLUTIONS SVD
            '----------------------------------------------------------------
            ' If OUR MODEL DICTATES THAT THE APP DATA IS IPANELLED INTO 
            ' A REPSOITORY THAT WE HAVE CONTROL OVER THEN AS IS THE CASE FOR 
            ' THE BICORE OPTION AND SOLUTIONS(CLASSIC NOW) - WE ARE ABLE TO 
            ' CONNECT TO AND USE AN EXTERNAL METADATA REPOSITORY FOR 
            ' STORAGE OF THE REPOSITIORY DATA MODEL - (PASTEL DATABASE or BICORE SVD)
            '*****************************************************************
            If gblnTracing Then TraceLogMsg("Connecting/Creating BI MetData Set", "CALL ROUTINE")

            ' ********************************************************************************
            ' HAS TO BE DONE BEFORE POSSIBLE AUTO PERFORM AUTOCONN
            ' --------------------------------------------------------------------------------
            ' AUTOCONN requires that we connect to the REPOSITORY OBJECT 
            '********************************************************************************
            SplashStatus(GLL("STAT_CONNECT_REPOS"))

            CreateOrConnectBaseMetaData()

            blnAutoConnRequired = AutoConnectRequired()

            ' BI Core always enters this block; other products enter only when autoconnect is
            ' required. NoAction, DumpResources and Serialise never connect a source database.
            If (blnAutoConnRequired Or IsBICore()) And Not (eLaunchMode = eRunMode.eNoAction) And Not (eLaunchMode = eRunMode.eDumpResources) And Not (eLaunchMode = eRunMode.eSerialise) Then

                ' @DBTYPE@ starts at -1, so this block runs unless something has set it to 0.
                If CInt(GSesh.Item("@DBTYPE@")) <> 0 Then

                    'Server SOURCE DB CONNECT
                    'If CubePathSetting just launch admin for user/launch report manager other apps no GUI (autorun)

                    If GSesh.Item("@DBPASSWORD@") > "" Then

                        ' A supplied password means the connection details arrived with the
                        ' launch, so server, catalog and user are copied into the AUTO_CONN tokens
                        ' that the caching call reads.
                        GSesh.Item("@AUTO_CONN_SERVER@") = GSesh.Item("@DBSERVER@")
                        GSesh.Item("@AUTO_CONN_CATALOG@") = GSesh.Item("@DBCATALOG@")
                        GSesh.Item("@AUTO_CONN_USER@") = GSesh.Item("@DBUSER@")

                        ' A password equal to BLANK_PASSWFORD_DUMMY is stored as empty; any other
                        ' value goes through UnscrambleIfRequired first.
                        If GSesh.Item("@DBPASSWORD@") = BLANK_PASSWFORD_DUMMY Then
                            GSesh.Item("@AUTO_CONN_PASSWORD@") = ""
                        Else
                            GSesh.Item("@AUTO_CONN_PASSWORD@") = UnscrambleIfRequired(CStr(GSesh.Item("@DBPASSWORD@")))
                        End If

                        ' With a tenant code, the tenant is resolved (unless IsSimplyAccounting()
                        ' holds). If the tenant exists and the integration supports connection
                        ' caching, the AUTO_CONN values are cached against the tenant ID.
                        If GSesh.Item("@TENANT_CODE@") > "" Then
                            If Not IsSimplyAccounting() Then
                                If GSesh.Item("@TENANT_CODE@") > "" Then
                                    GetTenant()
                                End If
                            End If
                            If DoesTenantExist(GSesh.Item("@TENANT_CODE@")) Then
                                If GIntegrator.FeatureSupport.ConnectionCaching Then
                                    CreateIfNotExistORUpdateTenantConnectionCacheRecord(GetTenantID(), CInt(GSesh.Item("@DBTYPE@")), GSesh.Item("@AUTO_CONN_SERVER@"), GSesh.Item("@AUTO_CONN_CATALOG@"), GSesh.Item("@AUTO_CONN_USER@"), GSesh.Item("@AUTO_CONN_PASSWORD@"))
                                End If
                            End If
                        End If
                    Else
                        ' ***********************************************************************************************************************************************************************
                        'TENANT CONNECTION CACHE FETURE - this call can be made so tht sufficeint dn logon suerse should be able to autobrse ourselves  
                        '- where we have stored their password
                        '************************************************************************************************************************************************************************
                        If TryAutoLogonFromTenantConnectionCache(CInt(GSesh.Item("@DBTYPE@"))) Then
                            If gblnTracing Then TraceLogMsg("Logon from tenant connection cache", "CALL ROUTINE")
                        Else

                            ' Without a password, a cached tenant logon is tried first. Only when
                            ' that fails and autoconnect is required is a manual server logon
                            ' performed.
                            If blnAutoConnRequired Then

                                'AUTO CREATESERVER&CATALOG OR LOGIN IN TO SERVER/CATALOG
                                'AutoConnect
                                If gblnTracing Then TraceLogMsg("Database Logon", "CALL ROUTINE")

                                ' After the manual server logon below, a known tenant's connection
                                ' is cached exactly as in the password branch.
                                SplashStatus(GLL("STAT_CONNECT_DB"))

                                ' Setting Connection in modSolutionAutoconnect - function AutoconnectLogonManualRDBMServer() - fro reccord in MDB + Auto Create of Catalog instance creation of Metadata
                                ' IMPORTANT: This only sets the Enterprise instance of the connstr in globals - the current company connection is set and stored in the Company table (AUTO-CONN)
                                AutoconnectLogonManualRDBMServer(GIntegrator.ProductName, True, , , CInt(GSesh.Item("@DBTYPE@")), False)


                                If GSesh.Item("@TENANT_CODE@") > "" Then

                                    If DoesTenantExist(GSesh.Item("@TENANT_CODE@")) Then
                                        If GIntegrator.FeatureSupport.ConnectionCaching Then
                                            CreateIfNotExistORUpdateTenantConnectionCacheRecord(GetTenantID(), CInt(GSesh.Item("@DBTYPE@")), GSesh.Item("@AUTO_CONN_SERVER@"), GSesh.Item("@AUTO_CONN_CATALOG@"), GSesh.Item("@AUTO_CONN_USER@"), GSesh.Item("@AUTO_CONN_PASSWORD@"))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End If


        '**********************************************************************************************************************************************
        'ABSOLUTE PATHING - all paths related to the stettings server Svd are stored as realative to it.  ie \templates, \insatnve\, \cubes etc..
        'only needed where integration choose to use template path -= designed completely because of boblimited 64 limit on path lengths
        '**********************************************************************************************************************************************
        If GSesh.Item("AbsolutePathing") Then

            ' ---- Default Paths entered in setup dialogs will reflect absolute values
            GSesh.Item("DefaultTemplatePath") = GSesh.Item("ServerPath") & "Templates\"
            ' With absolute pathing on, templates, instances and audit files live under
            ' ServerPath; otherwise each folder comes from its own Publisher setting. In both
            ' cases the dynamic template token follows DefaultTemplatePath.
            GSesh.Item("DefaultRetainInstancePath") = GSesh.Item("ServerPath") & "Instances\"
            GSesh.Item("DefaultInstanceAuditPath") = GSesh.Item("ServerPath") & "Audit\"
            GSesh.Item("@DYN_TEMPLATE_FOLDER@") = GSesh.Item("DefaultTemplatePath")
        Else
            '---- Default Paths entered in setup dialogs will relative values
            GSesh.Item("DefaultTemplatePath") = WrapPath(GAPP.Item("DefaultTemplatePath", "Publisher"))
            GSesh.Item("DefaultRetainInstancePath") = WrapPath(GAPP.Item("InstancePath", "Publisher"))
            GSesh.Item("DefaultInstanceAuditPath") = WrapPath(GAPP.Item("InstanceAuditPath", "Publisher"))
            GSesh.Item("@DYN_TEMPLATE_FOLDER@") = GSesh.Item("DefaultTemplatePath")
        End If


        '********************************************************************
        '       TRANSFER MANAGER - REQUESTS SENT AND RECEIVED HERE
        '********************************************************************
        GSesh.Item("DefaultRequestsPath") = GSesh.Item("ServerPath") & "Requests\"

        'ADO.NET - GET METADATA CONNECTION INFORMATION

        'FOR PIP FILES THIS IS DONE IN THE PIN
        If Not eLaunchMode = eRunMode.ePipFile And Not eLaunchMode = eRunMode.eUpdateConfigMetabase Then

            'CONFIGURE GLOBAL DATA OBJECT UPON APP STARTUP 
            If gblnTracing Then TraceLogMsg("Setting MetaDataConnection Info", "CALL ROUTINE")
            ' Pip files set GData.ConnectionString from the file later, and config update mode
            ' skips this block. Every other mode connects GData with SVDConn() and may
            ' auto-upgrade the metabase from the update repository folder.
            GData.ConnectionString = SVDConn()

            If GSesh.Item("AutoUpgradeMetaBase") Then
                'Server SOURCE DB CONNECT
                If gblnTracing Then TraceLogMsg("Auto Upgrading Meta Base if Required", "CALL ROUTINE")
                ' AutoUpgradeMetaBase falls back to 1, so the upgrade check runs unless the Update
                ' setting is 0.
                AutoUpgradeMetaBase(GSesh.Item("UpdateRepositoryPath"))
            End If


            If Not IsBICore() Then
                'After changing Metadata check is RKL files path is up2date
                If gblnTracing Then TraceLogMsg("Auto RKL Trading Path if Required", "CALL ROUTINE")
                UpdateRKLMDBPath()
            End If


            'INSURES THAT OLD CLASSIC SVD IS CLOSED IN ANY OPEN METADATA REPOS UPGRADE TO .net EQUILVALENT
            UpgradeMetabase()


            SynchroniseIntegratedLogins()

        End If

        'DETERMINE IF IPANEL IS LICENSED
        gstrMessageBoxCaption = My.Application.Info.Title
        gblnAppTitleSet = True

        GSesh.Item("ApplicationTitle") = My.Application.Info.Title

        If GData.Connected Then
            ' The build check needs a live connection, so it is skipped when GData did not
            ' connect.
            AssertSolutionBuildCorrectForSVD()
        End If

        GSesh.Item("IsGENIEOn") = IsGENIEModuleLicensed()

        '********************************************************************************
        'Initialise Interactive Launch Mode VB Code
        '********************************************************************************

        Select Case eLaunchMode


            ' eUpdateMetabase does no further work here, and with no window the routine simply
            ' reaches its end.
            Case eRunMode.eUpdateMetabase

            Case eRunMode.eUpdateConfigMetabase
                UpgradeConfigMetabase()

            Case eRunMode.eAdmin, eRunMode.eQueryTool


                ' Admin and query tool share the licensing and security checks, and both pass
                ' eAdmin to SecurityChecks. Only admin gets a browser window; the query tool is
                ' started by LaunchQueryTool.
                LoadTheme()


                If gblnTracing Then TraceLogMsg("Admin Launch Mode", "BRANCH")

                strTempFolder = UCase(GAPP.Item("SQLModeOption1", "Publisher"))

                ' UCase makes yes, Yes and YES equivalent. Any other value, including blank, turns
                ' inverted commas off.
                If strTempFolder = "YES" Then
                    gblnUSeInvertedCommas = True
                Else
                    gblnUSeInvertedCommas = False
                End If

                'UPDATE GCOMPANY NAME
                GSesh.Item("CompanyName") = GetCompanyName()

                ' DETERMINE IF IPANELL HAS BEEN REBRANDED FOR ANY INTEGRATIONS  - INITIALISES THE DEFAULT BRANDING GLOBALS
                SetBrandingGlobals()

                If gblnTracing Then TraceLogMsg("Performing Security Checks", "CALL ROUTINE")


                SecurityChecks(eRunMode.eAdmin, -1, True)

                'VIP CHANGE
                GSesh.Item("ConTypDriverSupport") = GetConTypSupportMatrix()

                If gblnTracing Then TraceLogMsg("Getting License Type", "CALL ROUTINE")
                ' The licence level is stored before SetVersionGlobals and the feature assertions
                ' that follow, which come after it.
                GSesh.Item("LicenseLevel") = GetLicenseType(True)

                SetVersionGlobals(True)

                ' FEAT EXPRESS CB 27  50000 RECORD LIMITS REPORT MANAGER ETL ENGAGES the LCITRANS6.DLL
                If gblnTracing Then TraceLogMsg("Assert Express Feature", "CALL ROUTINE")
                AssertEvdaviaExpressFeature(eExpressDisabled.eDisAdminTool)

                If gblnTracing Then TraceLogMsg("Assert Pastel Feature", "CALL ROUTINE")
                AssertEvdaviaLowFeature(eExpressDisabled.eDisAdminTool)


                GSesh.Item("WSAuthLevel") = WSAccessLevel()

                ' Mode authorisation is checked only when the workstation has some access level;
                ' eNone skips it here. Client and OLAP modes always check.
                If GSesh.Item("WSAuthLevel") <> eLicenseType.eNone Then
                    AssertModeAuthorisation(GSesh.Item("LaunchMode"), GSesh.Item("WSAuthLevel"))
                End If

                ' When UsesEvdaviaLicensing is False, the integration must license the
                ' administrator tool. When it is True, an unlicensed admin tool is still allowed
                ' on a trial with days left: 3 days passes, while 0 or fewer raises
                ' TRIAL_PERIOD_EXPIRED. Non-trial levels pass.
                If IsBICore() Then
                    If Not GIntegrator.Licensing.UsesEvdaviaLicensing Then
                        If Not GIntegrator.Licensing.AdministratorToolLicensed Then
                            GLOB.AXLentAdmin.Errors("NOT_LICENSED_FOR_MODULE").RaiseMe()
                        End If
                    Else
                        If Not IsAdminToolLicensed() Then
                            If GetLicenseType(True) = eLicenseLevel.eTrial Then
                                If GSesh.Item("TimeBombDaysLeft") <= 0 Then
                                    GLOB.AXLentAdmin.Errors("TRIAL_PERIOD_EXPIRED").RaiseMe()
                                End If
                            Else
                                ' MIGHT BE A GOOD IDEA TO TIME BOMB AUTHORISED ENTIRE dONGLE DIRECTLy
                            End If
                        End If
                    End If
                End If

                ' SplashScreen(1.5) is skipped where IsAllarixBI() holds; the client and OLAP
                ' modes follow the same rule.
                If Not IsAllarixBI() Then SplashScreen(1.5)

                'Configure Server Settings and Account Information
                If gblnTracing Then TraceLogMsg("Setting Pastel Globals", "CALL ROUTINE")
                SetPastelGlobals()

                'INITIALISE  AN APPLICATION ROOT OBJECT
                SplashStatus(GLL("STAT_LOADING_OBJECTS"))

                If gblnTracing Then TraceLogMsg("Instantiating Root Object", "CALL ROUTINE")
                ' Root object for the admin tree. Its children are browsed as CXLentConTyp, and
                ' the INI edit and config-edit flags decide which property editors the tree
                ' offers.
                oReportRoot = New CXLentRoot()

                If TypeOf oReportRoot Is PLLIB.ITrace Then
                    ' Tracing is passed on only when the root implements PLLIB.ITrace.
                    UpgradeSupport.PLLIBICast_definst.CastXTrace(oReportRoot).TraceOn = Tracing
                End If

                With XCast.CastXRoot(oReportRoot)
                    .RootTypeKey = "Root"


                    If Not IsAllarixBI() Then
                        .RootTypeName = GLOB.AXLentAdmin.GetLabel("OBJ_ENTERPRISE")
                    Else
                        .RootTypeName = "Sage Raltaza"
                    End If

                    .ChildrenBrowseClassID = "CXLentConTyp"

                    ' DETERMINES THAT WE SHOW PROPERTY EDITOR FOR THA API CONFIGURATION
                    ' NOTED THAT CONNECTIVITY PROPERTIES THAT CAN BE ACESSED THROUGHT HT SNAPIN PROPERTY EDITOR
                    .INIFileEdit = True   ' Examines the claus EVO and PVS to determin if returned snapin is active
                    .INIFile = GAPP.ININame

                    .ProxyEdit = False   ' Examines the claus EVO and PVS to determin if returned snapin is active

                    ' Partner config editing is enabled for the listed solution IDs and for the
                    ' two V11 product checks.
                    If IsIn(New Object() {1, 10, 18, 13, 19, 17, 4}, GSesh.Item("SolutionID")) Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
                        .PastelConfigEdit = True

                    Else
                        .PastelConfigEdit = False
                    End If

                    ' Integration config editing is on only for solution IDs 2 and 26.
                    .EvolutionConfigEdit = CBool(IIf(GSesh.Item("SolutionID") = 2 Or GSesh.Item("SolutionID") = 26, True, False))

                    .ShowAutoConnectServer = GSesh.Item("ShowAutoConnectServer")
                    .ShowAutoConnectCatalog = GSesh.Item("ShowAutoConnectCatalog")
                    .ShowAutoConnectUser = GSesh.Item("ShowAutoConnectUser")
                End With


                If gblnTracing Then TraceLogMsg("Creating Application Window", "CALL ROUTINE")

                SplashStatus(GLL("STAT_LAUNCHING_GUI"))

                'CREATE AN INSTANCE OF XBIAdmin -   As an administrator
                If eLaunchMode = eRunMode.eAdmin Then

                    ' Admin mode gets the browser in administrator mode. The query tool branch
                    ' creates no browser here, so blnShowUI stays False and Application.Run is
                    ' skipped.
                    oIxsaNixAdminUI = goIxsaNixFactory.GetIxsaNixBrowser(oReportRoot, frmIxsaNixAdmin.enumModes.eAdministrator, 2, 11000, 8000)
                    blnShowUI = True
                Else

                    ' -- QUERY TOOL -
                    LaunchQueryTool()

                End If

            Case eRunMode.eSerialise, eRunMode.eSetDefaultPaths

                LoadTheme()
                'UPDATE GCOMPANY NAME
                GSesh.Item("CompanyName") = GetCompanyName()

                SetBrandingGlobals()
                SetVersionGlobals(False)

                ' Serialise and set-paths modes use a late-bound PLSERIAL.PLCompany as the root.
                oSnapIn = New PLSERIAL.PLCompany

                oSnapIn.AppVersionEXE = CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Revision)

                oReportRoot = oSnapIn

                ' The INI file and SVD connection are handed over only when the object implements
                ' PLLIB.ISnapDetails.
                If TypeOf oReportRoot Is PLLIB.ISnapDetails Then
                    With UpgradeSupport.PLLIBICast_definst.CastXSnapDetails(oReportRoot)
                        .INIFile = GAPP.ININame
                        .ConnectionString = SVDConn()
                    End With
                End If


                ' BI Core points the snap-in at the integration's community URL and server, the
                ' serialisation page and the update folder. The company name comes from the
                ' session when UsesEvdaviaLicensing is True, and from the integration's registered
                ' name otherwise.
                If IsBICore() Then
                    With oSnapIn
                        .HTTPServer = GIntegrator.FeatureSupport.CommunityPagesURL
                        .WebServicePage = GSesh.Item("BISerialisationPage")
                        .UpdateServer = GIntegrator.FeatureSupport.CommunityServer
                        .UpdateRepository = GSesh.Item("UpdateRepositoryPath")
                        If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                            .CompanyName = GSesh.Item("CompanyName")
                        Else
                            .CompanyName = GIntegrator.Licensing.RegisteredCompanyName
                        End If
                        SetSerialisationAliases(oSnapIn)
                    End With

                End If

                If TypeOf oReportRoot Is PLLIB.ITrace Then
                    UpgradeSupport.PLLIBICast_definst.CastXTrace(oReportRoot).TraceOn = Tracing
                End If

                ' Set-paths mode makes the application folder the server path and applies the
                ' defaults without opening a window; serialise mode opens the snap-in browser
                ' instead.
                If eLaunchMode = eRunMode.eSetDefaultPaths Then

                    'Set path defaults automatically - application directoy
                    oSnapIn.ServerPath = WrapPath(My.Application.Info.DirectoryPath)
                    oSnapIn.SetPathDefaults()

                Else
                    ' CREATE AN INSTANCE OF XBI Integration + User-owned snapin
                    oIxsaNixAdminUI = goIxsaNixFactory.GetIxsaNixBrowser(oReportRoot, frmIxsaNixAdmin.enumModes.eSnapIn, 2, 11000, 8000)
                    blnShowUI = True
                End If

            Case eRunMode.eClient, eRunMode.eETL

                LoadTheme()

                If gblnTracing Then TraceLogMsg(Switch(eLaunchMode = eRunMode.eClient, "Report Manager Launch Mode", eLaunchMode = eRunMode.eETL, "ETL Manager Launch Mode"), "BRANCH")

                ' ETL needs a metabase that supports ResponseITransformProcessType; otherwise
                ' METABASE_UPD_REQUIRED is raised with 6.5.0.
                If eLaunchMode = eRunMode.eETL And Not FeatureSupported(eFeatureControl.ResponseITransformProcessType) Then
                    GLOB.AXLentAdmin.Errors("METABASE_UPD_REQUIRED").RaiseMe("6.5.0")
                End If


                GSesh.Item("CompanyName") = GetCompanyName()

                ' An empty seek string becomes 1.0, and SeekObject later receives that value
                ' together with True.
                If GSesh.Item("ObjectSeekString") = "" Then
                    GSesh.Item("ObjectSeekString") = "1.0"
                End If

                ' DETERMINE IF IPANELL HAS BEEN REBRANDED FOR ANY INTEGRATIONS  - INITIALISES THE DEFAULT BRANDING GLOBALS
                SetBrandingGlobals()

                gblnShowHiddenReports = GSesh.Item("ShowHiddenReports")

                ' A MaxConcurrent of -1 becomes 65000 and 0 becomes 5; any other value is used as
                ' stored.
                glngConcurrentRun = GAPP.Item("MaxConcurrent", "Client")

                If glngConcurrentRun = -1 Then
                    glngConcurrentRun = 65000
                End If

                If glngConcurrentRun = 0 Then
                    glngConcurrentRun = 5
                End If

                strTempFolder = UCase(GAPP.Item("SQLModeOption1", "Publisher"))

                If strTempFolder = "YES" Then
                    gblnUSeInvertedCommas = True
                Else
                    gblnUSeInvertedCommas = False
                End If


                'WORKSTATION - DETERMINE IF ELIGIBLE TO RUN
                SplashStatus(GLL("STAT_LIC_CHECK"))

                'DETERMINE IF EVALUATION COPY IS ALLOWABLE
                If gblnTracing Then TraceLogMsg("Serialization Check", "CALL ROUTINE")
                ' The eligibility check runs before the licence type is read and before the
                ' timebomb logic.
                ElgnodChk()

                If gblnTracing Then TraceLogMsg("Getting License Type", "CALL ROUTINE")

                GSesh.Item("LicenseLevel") = GetLicenseType(True)

                SetVersionGlobals(True)

                If gblnTracing Then TraceLogMsg("Showing Splash Screen", "CALL ROUTINE")
                If Not IsAllarixBI() Then SplashScreen(1.5)

                'LOG REPORT MANAGER  ON
                If gblnTracing Then TraceLogMsg("Logging on Workstation", "CALL ROUTINE")


                WorkstationLogon()

                GSesh.Item("WSAuthLevel") = WSAccessLevel()

                AssertModeAuthorisation(GSesh.Item("LaunchMode"), GSesh.Item("WSAuthLevel"))

                If gblnTracing Then TraceLogMsg("Performing Security Checks", "CALL ROUTINE")

                If eLaunchMode = eRunMode.eETL Then
                    SecurityChecks(eRunMode.eETL, -1, True)
                Else
                    SecurityChecks(eRunMode.eClient, -1, True)
                End If

                'VIP CHANGE
                If gblnTracing Then TraceLogMsg("Building Driver Support Matrix", "CALL ROUTINE")
                GSesh.Item("ConTypDriverSupport") = GetConTypSupportMatrix()

                ' Express-unregistered and trial levels always run Timebomb. The result in
                ' TimeBombDaysLeft feeds the warning chain below.
                If GSesh.Item("LicenseLevel") = eLicenseLevel.eExpressUnRegistered Then

                    ' DISPLAY EVALUATION SCREEN
                    If gblnTracing Then TraceLogMsg("Timebombing Express", "CALL ROUTINE")

                    GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eExpressUnRegistered)

                ElseIf GSesh.Item("LicenseLevel") = eLicenseLevel.eTrial Then

                    ' DISPLAY EVALUATION SCREEN
                    If gblnTracing Then TraceLogMsg("Timebombing Trial", "CALL ROUTINE")

                    GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial)

                ElseIf IsBICore() Then

                    If gblnTracing Then TraceLogMsg("GIntegrator.RunInDemoMode = " & CStr(GIntegrator.RunInDemoMode), "CALL ROUTINE")
                    If gblnTracing Then TraceLogMsg("GIntegrator.NoLicense = " & CStr(GIntegrator.NoLicense), "CALL ROUTINE")
                    If gblnTracing Then TraceLogMsg("GIntegrator.Licensing.TrialMechanismDays = " & CStr(GIntegrator.Licensing.TrialMechanismDays), "CALL ROUTINE")

                    If Not GIntegrator.RunInDemoMode And GIntegrator.NoLicense And GIntegrator.Licensing.TrialMechanismDays > 0 Then

                        If GSesh.Item("LicenseLevel") = eLicenseLevel.eTrial Then
                            If gblnTracing Then TraceLogMsg("Timebombing Trial Report Manager", "CALL ROUTINE")
                            GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial)

                        End If
                    End If

                End If

                'Configure Server Settings and Account Information
                If gblnTracing Then TraceLogMsg("Setting Pastel Globals", "CALL ROUTINE")
                SetPastelGlobals()


                'INITIALISE  AN APPLICATION ROOT OBJECT
                SplashStatus(GLL("STAT_LOADING_OBJECTS"))
                If gblnTracing Then TraceLogMsg("Creating Root Object", "CALL ROUTINE")

                oReportRoot = New CXLentRoot()

                If TypeOf oReportRoot Is PLLIB.ITrace Then
                    UpgradeSupport.PLLIBICast_definst.CastXTrace(oReportRoot).TraceOn = Tracing
                End If

                With XCast.CastXRoot(oReportRoot)
                    .RootTypeKey = "Root"
                    .RootTypeName = Switch(eLaunchMode = eRunMode.eClient, GLOB.AXLentAdmin.GetLabel("OBJ_HOME"), eLaunchMode = eRunMode.eETL, GLOB.AXLentAdmin.GetLabel("OBJ_ETL_MANAGER"))
                    .ChildrenBrowseClassID = "CXLentGroup"

                    If IsIn(New Object() {1, 10, 18, 13, 19, 17, 4}, GSesh.Item("SolutionID")) Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
                        .PastelConfigEdit = True
                    Else
                        .PastelConfigEdit = False
                    End If

                    .EvolutionConfigEdit = CBool(IIf(GSesh.Item("SolutionID") = 2 Or GSesh.Item("SolutionID") = 26, True, False))


                    .ShowAutoConnectServer = GSesh.Item("ShowAutoConnectServer")
                    .ShowAutoConnectCatalog = GSesh.Item("ShowAutoConnectCatalog")
                    .ShowAutoConnectUser = GSesh.Item("ShowAutoConnectUser")
                End With

                SplashStatus(GLL("STAT_LOADING_GUI"))

                If gblnTracing Then TraceLogMsg("Creating Application Window", "CALL ROUTINE")
                ' Switch picks the browser mode from the launch mode: eRunRepots for client and
                ' eETLManager for ETL.
                oIxsaNixAdminUI = goIxsaNixFactory.GetIxsaNixBrowser(oReportRoot, Switch(eLaunchMode = eRunMode.eClient, frmIxsaNixAdmin.enumModes.eRunRepots, eLaunchMode = eRunMode.eETL, frmIxsaNixAdmin.enumModes.eETLManager), 2, 11000, 8000)

                vWarnDays = GAPP.Item("DongleWarnDays", "Update")
                If IsNumeric(vWarnDays) Then
                    vWarnDays = CInt(vWarnDays)
                    If vWarnDays < 0 Then
                        vWarnDays = 14
                    End If
                Else
                    vWarnDays = 14
                End If

                ' The warning chain stops at the first matching case: unregistered express, the
                ' two tiered levels, three product checks, IsVIPBIProduct() with no warning,
                ' IsAllarixBI(), BI Core, then everything else. A TimeBombDaysLeft of -1
                ' suppresses the timebomb warnings.
                If GSesh.Item("LicenseLevel") = eLicenseLevel.eExpressUnRegistered Then

                    oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_EXPIRY", {"Evdavia Express", GSesh.Item("TimeBombDaysLeft")})


                ElseIf GSesh.Item("LicenseLevel") = eLicenseLevel.ePastelLowEnd Or GSesh.Item("LicenseLevel") = eLicenseLevel.ePastelHighEnd Then
                    If GSesh.Item("TimeBombDaysLeft") <> -1 Then
                        oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_EVAL_EXPIRY", {GSesh.Item("TimeBombDaysLeft")})
                    End If

                ElseIf IsSybizVisionBIProduct() Then
                    If GSesh.Item("TimeBombDaysLeft") <> -1 Then
                        oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_TRIAL_EXPIRY", {GSesh.Item("TimeBombDaysLeft")})
                    End If

                ElseIf IsEvdaviaWGE() Then
                    If GSesh.Item("TimeBombDaysLeft") <> -1 Then
                        oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_TRIAL_EXPIRY", {GSesh.Item("TimeBombDaysLeft")})
                    End If

                ElseIf IsVIPBIProduct() Then
                    '************************************************************
                    ' VIP Makes a big deal about the trial
                    ' period so no warning is shown here

                ElseIf IsAllarixBI() Then

                    If IsAllaRixBIANDLimitedFreeLicenceMode() Then
                        oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("FREE_LIC_MODE")
                    End If

                ElseIf IsBICore() Then

                    ' IsNullOrEmpty on the CStr value screens out an unset or empty
                    ' TimeBombDaysLeft, and AndAlso then skips the -1 comparison entirely.
                    If Not String.IsNullOrEmpty(CStr(GSesh.Item("TimeBombDaysLeft"))) AndAlso GSesh.Item("TimeBombDaysLeft") <> -1 Then

                        oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_TRIAL_EXPIRY", {GSesh.Item("TimeBombDaysLeft")})

                    ElseIf GIntegrator.Licensing.UsesEvdaviaLicensing Then


                        ' DateDiff counts whole days from now to the licence expiry. With the
                        ' default threshold of 14, an expiry 10 days away shows a warning carrying
                        ' 10, while one 20 days away shows none.
                        If DateDiff(DateInterval.Day, Now(), DongleStub.ExpiresOn) < vWarnDays Then
                            oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_CLIENT_EXPIRY", New Object() {DateDiff(DateInterval.Day, Now(), DongleStub.ExpiresOn)})
                        End If

                    End If

                Else

                    If GSesh.Item("LicenseLevel") = eLicenseLevel.eTrial Then
                        oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_TRIAL_EXPIRY", {GSesh.Item("TimeBombDaysLeft")})

                    ElseIf DateDiff(DateInterval.Day, Now(), DongleStub.ExpiresOn) < vWarnDays Then
                        oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_CLIENT_EXPIRY", New Object() {DateDiff(DateInterval.Day, Now(), DongleStub.ExpiresOn)})
                    End If
                End If

                ' An unregistered OEM version shows its own message instead of the demo message,
                ' never both.
                If gblnUnregisteredOEMVer Then
                    MsgBox(GLOB.AXLentAdmin.GetLabel("OEM_VER_NO_KEY"), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("OEM_DEMO_MODE"))
                Else
                    If gblnDemoVer Then
                        MsgBox(GLOB.AXLentAdmin.GetLabel("EVAL_LIC_ONLY"), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("DEMO_MODE"))
                    End If
                End If

                If gblnTracing Then TraceLogMsg("Creating Application Window", "CALL ROUTINE")
                blnShowUI = True

                UpdateClientIfRequired(oReportRoot)

            Case eRunMode.eClientSnapIn

                ' Snap-in mode sets the update repository location by product and the security
                ' checks by class ID. It then creates PLSERIAL.PLCompany, configures it, validates
                ' it and wraps it in a snap-in browser.
                LoadTheme()

                'UPDATE GCOMPANY NAME
                GSesh.Item("CompanyName") = GetCompanyName()

                ' DETERMINE IF IPANELL HAS BEEN REBRANDED FOR ANY INTEGRATIONS  - INITIALISES THE DEFAULT BRANDING GLOBALS
                SetBrandingGlobals()

                ' Under IsVIPBIProduct() updates come from the application folder with no INI; BI
                ' Core and IsAllarixBI() keep the UR defaults; other products use the LibPath
                ' update setting.
                If IsVIPBIProduct() Then
                    GSesh.Item("UpdateRepositoryPath") = WrapPath(My.Application.Info.DirectoryPath)
                    GSesh.Item("UpdateRepositoryINI") = ""

                ElseIf IsAllarixBI() Or IsBICore() Then
                    GSesh.Item("UpdateRepositoryPath") = WrapPath(My.Application.Info.DirectoryPath) & "UR\"
                    GSesh.Item("UpdateRepositoryINI") = WrapPath(My.Application.Info.DirectoryPath) & "UR\" & "PLUPDATE.INI"
                Else
                    GSesh.Item("UpdateRepositoryPath") = WrapPath(GAPP.Item("LibPath", "Update"))
                    GSesh.Item("UpdateRepositoryINI") = ""


                End If


                ' Class ID tests use InStr on the trimmed, uppercased ID, so a match anywhere
                ' inside the string counts.
                If InStr(Trim(UCase(gstrBrowsableClassID)), "PLPLUGD.PLSECMASTER") > 0 Then

                    'INITIALISE VERSION GLOBALS
                    SetVersionGlobals(True)
                    SecurityChecks(eRunMode.eSecurityManager, -1, True)

                ElseIf InStr(Trim(UCase(gstrBrowsableClassID)), "PLPLUGD.PLMONITOR") > 0 Then    'ROLLED IN TO V2.4

                    SetVersionGlobals(True)
                    SecurityChecks(eRunMode.eSecurityManager, -1, True)
                ElseIf InStr(Trim(UCase(gstrBrowsableClassID)), "PLSERIAL.PLDOWNLOADER") > 0 Then

                    SetVersionGlobals(True)

                    SecurityChecks(eRunMode.eAdmin, -1, True)

                    'UPGRADE_NOTE: Object eXRoot may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                    eXRoot = New CXLentRoot()

                    ' A throwaway root asserts that the user may download, install and launch
                    ' snap-ins. The company snap-in asserts download, install and serialisation
                    ' instead.
                    With XCast.CastIPermissionCheck(eXRoot)
                        .AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.eSnapInDownloadandInstall, PLLIB.eSecuredActions.eSnapInLaunch}, -1)
                    End With

                ElseIf InStr(Trim(UCase(gstrBrowsableClassID)), "PLSERIAL.PLCOMPANY") > 0 Then

                    SetVersionGlobals(False)

                    SecurityChecks(eRunMode.eAdmin, -1, True)

                    eXRoot = New CXLentRoot()

                    With XCast.CastIPermissionCheck(eXRoot)
                        .AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.eSnapInDownloadandInstall, PLLIB.eSecuredActions.eSnapInSerialisation}, -1)
                    End With

                ElseIf InStr(Trim(UCase(gstrBrowsableClassID)), "PLUPDATE.MASTER") > 0 Then

                    SetVersionGlobals(False)

                ElseIf InStr(Trim(UCase(gstrBrowsableClassID)), "PLCORE.") > 0 Then

                    SetVersionGlobals(True)
                    ' Derived field errors are ignored only for PLCORE snap-ins.
                    GSesh.Item("IgnoreDerivedFieldErrors") = True
                Else
                    SetVersionGlobals(True)


                End If

                oClientSnapIn = New PLSERIAL.PLCompany

                oReportRoot = oClientSnapIn

                If InStr(Trim(UCase(gstrBrowsableClassID)), "PLPLUGD.PLSECMASTER") > 0 Then
                    ' Security master snap-ins must be compatible with the PLPLUGD.DLL version.
                    AssertIsCompatableDLLVersion(oClientSnapIn, "PLPLUGD.DLL")
                End If


                If InStr(Trim(UCase(gstrBrowsableClassID)), "PLSERIAL.PLCOMPANY") > 0 Then

                    If IsBICore() Then
                        TrySetResourceCollection(oClientSnapIn, CStringResfactory.jalleLixCoreDLLModule.ePLSERIAL)
                        'DEFAULT SERIALISATION POINT

                        With oClientSnapIn
                            .HTTPServer = GIntegrator.FeatureSupport.CommunityPagesURL
                            .WebServicePage = GSesh.Item("BISerialisationPage")
                            .UpdateServer = GIntegrator.FeatureSupport.CommunityServer
                            .UpdateRepository = GSesh.Item("UpdateRepositoryPath")
                            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                                .CompanyName = GSesh.Item("CompanyName")
                            Else
                                .CompanyName = GIntegrator.Licensing.RegisteredCompanyName
                            End If

                            SetSerialisationAliases(oClientSnapIn)

                        End With

                    ElseIf IsEvdaviaDCS() Then
                        With oClientSnapIn
                            .HTTPServer = "http://www.updates.example/BIBackOfficeService"
                            .WebServicePage = GSesh.Item("BISerialisationPage")

                            .UpdateServer = "www.updates.example"

                        End With
                    End If
                End If

                If InStr(Trim(UCase(gstrBrowsableClassID)), "PLSERIAL.PLDOWNLOADER") > 0 Then
                    ' The downloader receives the executable's version, the path mode and the
                    ' template folder. BI Core also supplies the integration key and sets
                    ' ByPassAuthenticate.
                    oClientSnapIn.AppVersionEXE = CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Revision)

                    ' OS debug constants for PLSERIAL
                    oClientSnapIn.AbsolutePathing = GSesh.Item("AbsolutePathing")
                    oClientSnapIn.TemplatePath = GSesh.Item("DefaultTemplatePath")


                    If IsBICore() Then
                        TrySetResourceCollection(oClientSnapIn, CStringResfactory.jalleLixCoreDLLModule.ePLSERIAL)
                        'DEFAULT SERIALISATION POINT

                        With oClientSnapIn
                            .OEMKey = GIntegrator.Licensing.IntegrationKey
                            .HTTPServer = GIntegrator.FeatureSupport.CommunityPagesURL
                            .WebServicePage = GSesh.Item("BICommunityPage")
                            .ByPassAuthenticate = True
                            .UpdateServer = GIntegrator.FeatureSupport.CommunityServer
                            .UpdateRepository = GSesh.Item("UpdateRepositoryPath")
                            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                                .CompanyName = GSesh.Item("CompanyName")
                            Else
                                .CompanyName = GIntegrator.Licensing.RegisteredCompanyName
                            End If
                        End With

                    ElseIf IsEvdaviaDCS() Then

                        With oClientSnapIn
                            .HTTPServer = "http://www.updates.example/BIBackOfficeService"
                            .UpdateServer = "www.updates.example"
                            .UpdateRepository = GSesh.Item("UpdateRepositoryPath")
                            .WebServicePage = GSesh.Item("BICommunityPage")
                            .ByPassAuthenticate = True

                        End With
                    End If
                End If

                If InStr(Trim(UCase(gstrBrowsableClassID)), "PLUPDATE.MASTER") > 0 Then

                    ' Set reg settings of PLUpdate Locatio for update snapin
                    If IsPropertyGetSupported(CastVariantToObject(oClientSnapIn), "RegistryArea") Then
                        ' RegistryArea is set only when IsPropertyGetSupported reports that the
                        ' snap-in exposes that property.
                        oClientSnapIn.RegistryArea = Get_APP_SETTING_LOC(GSesh.Item("SolutionID"))
                    End If

                    If IsBICore() Then
                        oClientSnapIn.UpdateReposFolder = GSesh.Item("UpdateRepositoryPath")
                        oClientSnapIn.UpdateReposINIFile = GSesh.Item("UpdateRepositoryINI")
                    End If

                    ' ClientLibArea comes from the LibPath client setting for every product.
                    oClientSnapIn.ClientLibArea = GetClientSetting("LibPath")

                End If

                If TypeOf oReportRoot Is PLLIB.ISnapOkToGo Then

                    'CONFIRM Validity
                    If TypeOf oReportRoot Is PLLIB.ISnapDetails Then
                        With UpgradeSupport.PLLIBICast_definst.CastXSnapDetails(oReportRoot)
                            .ConnectionString = SVDConn()
                        End With

                    End If

                    On Error Resume Next
                    ' EXEName is late-bound and set with errors ignored, so a snap-in without that
                    ' member still reaches Check. ErrTrap is re-armed before Check runs.
                    oClientSnapIn.EXEName = My.Application.Info.AssemblyName

                    On Error GoTo ErrTrap


                    With XCast.CastISnapOkToGo(oReportRoot)
                        ' Check validates the snap-in before its window is built; a failure raises
                        ' into ErrTrap.
                        .Check()
                    End With
                End If

                If blnPerformRootCreation Then
                    On Error Resume Next
                    ' Only the -U SNAPIN launch sets ReviewSteps to False. Errors are ignored
                    ' here, so a snap-in without that property is unaffected.
                    CallByName(oClientSnapIn, "ReviewSteps", CallType.Set, False)
                    On Error GoTo ErrTrap
                End If

                If TypeOf oReportRoot Is PLLIB.ITrace Then
                    UpgradeSupport.PLLIBICast_definst.CastXTrace(oReportRoot).TraceOn = Tracing
                End If

                If TypeOf oReportRoot Is PLLIB.ISnapDetails Then
                    With UpgradeSupport.PLLIBICast_definst.CastXSnapDetails(oReportRoot)
                        .INIFile = GAPP.ININame
                        .ConnectionString = SVDConn()
                    End With
                End If


                oIxsaNixAdminUI = goIxsaNixFactory.GetIxsaNixBrowser(oReportRoot, frmIxsaNixAdmin.enumModes.eSnapIn, 2, 11000, 8000)

                blnShowUI = True

                ' The root still references the snap-in, so clearing this variable does not
                ' release it.
                oClientSnapIn = Nothing


            Case eRunMode.eShortCut, eRunMode.eShortCutGroup, eRunMode.eShortCutGroupNoAbort, eRunMode.eRunReportRequestCmd


                'UPDATE GCOMPANY NAME
                GSesh.Item("CompanyName") = GetCompanyName()


                ' DETERMINE IF IPANELL HAS BEEN REBRANDED FOR ANY INTEGRATIONS  - INITIALISES THE DEFAULT BRANDING GLOBALS
                SetBrandingGlobals()


                ' Shortcut and request runs first work out the licence and timebomb state,
                ' workstation eligibility and logon, then authorisation and security, and only
                ' then run the report or request.
                GSesh.Item("LicenseLevel") = GetLicenseType(True)

                SetVersionGlobals(True)

                If GSesh.Item("LicenseLevel") = eLicenseLevel.eExpressUnRegistered Then

                    GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eExpressUnRegistered)

                ElseIf GSesh.Item("LicenseLevel") = eLicenseLevel.eTrial Then

                    GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial)

                ElseIf IsBICore() Then

                    If gblnTracing Then TraceLogMsg("GIntegrator.RunInDemoMode = " & CStr(GIntegrator.RunInDemoMode), "CALL ROUTINE")
                    If gblnTracing Then TraceLogMsg("GIntegrator.NoLicense = " & CStr(GIntegrator.NoLicense), "CALL ROUTINE")
                    If gblnTracing Then TraceLogMsg("GIntegrator.Licensing.TrialMechanismDays = " & CStr(GIntegrator.Licensing.TrialMechanismDays), "CALL ROUTINE")
                    If gblnTracing Then TraceLogMsg("GIntegrator.Licensing.UsesEvdaviaLicensing = " & CStr(GIntegrator.Licensing.UsesEvdaviaLicensing), "CALL ROUTINE")

                    If Not GIntegrator.Licensing.UsesEvdaviaLicensing Then
                        ' DETERMINE TRIAL MECHANISM DAYS 
                        If Not GIntegrator.RunInDemoMode And GIntegrator.NoLicense And GIntegrator.Licensing.TrialMechanismDays > 0 Then

                            If gblnTracing Then TraceLogMsg("Timebombing Trial on Report Run", "CALL ROUTINE")
                            GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial)

                        End If

                    End If
                End If

                'WORKSTATION - DETERMINE IF ELIGIBLE TO RUN
                ElgnodChk()

                'LOG REPORT MANAGER ON
                WorkstationLogon()

                ' The mode authorisation check applies only to single shortcut and request runs
                ' under BI Core or IsAllarixBI(); group runs skip it.
                If (IsAllarixBI() Or IsBICore()) And (eLaunchMode = eRunMode.eShortCut Or eLaunchMode = eRunMode.eRunReportRequestCmd) Then
                    AssertModeAuthorisation(GSesh.Item("LaunchMode"), WSAccessLevel)
                End If

                '---------------------------------------------------------------------------
                ' FOR ALL REPORT RUN ROUTINES AFTER inital ROOT run 
                ' CHECK THAT RUNUSER IS AUTHORISED TO PERFORM REPORT RUN
                '---------------------------------------------------------------------------
                SecurityChecks(eLaunchMode, lngSolutionID)

                'VIP CHANGE
                GSesh.Item("ConTypDriverSupport") = GetConTypSupportMatrix()

                ' AbortIfNoData is passed to RunReportByID for single and group runs, but not for
                ' no-abort group runs.
                GSesh.Item("AbortIfNoData") = GetAbortIfNoData()


                strTempFolder = UCase(GAPP.Item("SQLModeOption1", "Publisher"))

                If strTempFolder = "YES" Then
                    gblnUSeInvertedCommas = True
                Else
                    gblnUSeInvertedCommas = False
                End If

                If Not IsBICore() Then SetPastelGlobals()


                'UPGRADE_WARNING: App property App.DoEvents has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                Thread.Sleep(100)
                ' A short pause and DoEvents let pending window messages be processed before the
                ' report starts.
                System.Windows.Forms.Application.DoEvents()

                If gblnTracing Then TraceLogMsg("Report Execute started at " & CStr(Now), "TIME")

                If eLaunchMode = eRunMode.eRunReportRequestCmd Then
                    ' Requests are read from the Requests folder under ServerPath.
                    RunReportRequest(lngSolutionID, GSesh.Item("DefaultRequestsPath"))
                ElseIf eLaunchMode = eRunMode.eShortCutGroupNoAbort Then
                    ' For no-abort group runs the group flag argument evaluates to True; for
                    ' single shortcuts below it evaluates to False.
                    blnReportRunOK = RunReportByID(lngSolutionID, goShellInfo, lngCubeNumber, eLaunchMode = eRunMode.eShortCutGroup Or eLaunchMode = eRunMode.eShortCutGroupNoAbort)
                    On Error GoTo ErrTrap
                Else
                    blnReportRunOK = RunReportByID(lngSolutionID, goShellInfo, lngCubeNumber, eLaunchMode = eRunMode.eShortCutGroup Or eLaunchMode = eRunMode.eShortCutGroupNoAbort, , , , , , GSesh.Item("AbortIfNoData"))
                    On Error GoTo ErrTrap
                End If

                If gblnTracing Then TraceLogMsg("Report Execute Ended at " & CStr(Now), "TIME")

                ' Unattended runs always end through ForceExit, so the exit code reflects
                ' blnReportRunOK.
                If gblnUnattendedExec Then
                    GoTo ForceExit
                End If

                ' Interactive runs also end unless a form stays open. After success they stay only
                ' when RenderScreen is on and a form is open; after failure they stay whenever any
                ' form is open.
                If blnReportRunOK Then
                    If Not (GSesh.Item("RenderScreen") And My.Application.OpenForms.Count > 0) Then
                        GoTo ForceExit
                    End If
                ElseIf Not blnReportRunOK Then
                    If Not (My.Application.OpenForms.Count > 0) Then
                        GoTo ForceExit
                    End If
                End If

            Case eRunMode.ePipFile

                ele = New CPipFile
                ele.PipeFile = strCmdLineString
                ele.DePersist()

                If IsBICore() Then
                    ' BI Core does not run the pip file itself. It restarts this executable with
                    ' -R plus the report ID and the file's arguments (ID 42 with arguments X gives
                    ' -R42 X) and then exits.
                    Shell(WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & " -R" & ele.ReportID & " " & ele.CommandLineArgs, AppWinStyle.NormalFocus)
                    ele = Nothing
                    GoTo ForceExit
                Else

                    lngSolutionID = ele.ReportID
                    ' Other products use the pip file's connection for both GData and the session
                    ' Conn, replacing the repository connection.
                    GData.ConnectionString = ele.ConnectionString                    'INITIALSE VERSION GLOBALS

                    GSesh.Item("Conn") = ele.ConnectionString ' Pip file control global

                End If


                GSesh.Item("CompanyName") = GetCompanyName()
                SetBrandingGlobals()

                GSesh.Item("AbortIfNoData") = GetAbortIfNoData()

                GSesh.Item("LicenseLevel") = GetLicenseType(True)

                SetVersionGlobals(True)

                If GSesh.Item("LicenseLevel") = eLicenseLevel.eExpressUnRegistered Then

                    GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eExpressUnRegistered)

                ElseIf GSesh.Item("LicenseLevel") = eLicenseLevel.eTrial Then

                    GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial)

                ElseIf IsBICore() Then

                    If Not GIntegrator.Licensing.UsesEvdaviaLicensing Then
                        ' DETERMINE TRIAL MECHANISM DAYS 
                        If Not GIntegrator.RunInDemoMode And GIntegrator.NoLicense And GIntegrator.Licensing.TrialMechanismDays > 0 Then

                            If gblnTracing Then TraceLogMsg("Timebombing Trial", "CALL ROUTINE")
                            GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial)

                        End If
                    End If
                End If

                'WORKSTATION - DETERMINE IF ELIGIBLE TO RUN
                ElgnodChk()



                'LOG USER ON
                WorkstationLogon()

                'CHECK THAT RUNUSER IS AUTHORISED TO PERFORM REPORT RUN
                SecurityChecks(eLaunchMode, lngSolutionID)

                'VIP CHANGE
                GSesh.Item("ConTypDriverSupport") = GetConTypSupportMatrix()

                SetPastelGlobals()


                If IsAllarixBI() Then
                    CreateOrConnectRaltazaServer()
                    ' Templates are then expected in a Templates folder beside the Conn file.
                    GSesh.Item("DefaultTemplatePath") = WrapPath(StripPathFromFile(GSesh.Item("Conn")) & "Templates")
                ElseIf IsBICore() Then
                    CreateOrConnectBaseMetaData(False)
                    GSesh.Item("DefaultTemplatePath") = WrapPath(StripPathFromFile(GSesh.Item("Conn")) & "Templates")
                End If


                'Pause
                Delay(1, True)  '  OS debug substitute for sleep


                ' Pip runs pass False for the group flag.
                blnReportRunOK = RunReportByID(lngSolutionID, goShellInfo, lngCubeNumber, False, , , , , , GSesh.Item("AbortIfNoData"))
                On Error GoTo ErrTrap

                ele = Nothing

                ' Success always exits. A failure keeps the process alive only while a form is
                ' open.
                If blnReportRunOK Then
                    GoTo ForceExit
                ElseIf My.Application.OpenForms.Count > 0 Then
                    ' Dont forcibly exit but dont allow interaction with the application - principally there might be a modal form open or data waiting to be commited in the form - UI LAYER PROBLEM
                Else

                    GoTo ForceExit
                End If

            Case eRunMode.eMetabaseUpdate
                ' The command line, which is the .PUP path, is passed to UpdateMetabase.
                UpdateMetabase(strCmdLineString)


            Case eRunMode.eRunBatchScript

                ' Batch scripts reuse the same routine with two additional arguments.
                UpdateMetabase(strCmdLineString, False, True)

            Case eRunMode.ePastelPartnerConfig

                'CONFIGURE PASTEL PARTNER
                ConfigureForPastelPartner()

            Case eRunMode.eDumpResources
                DumpAllSystemResources(CStr(GSesh.Item("TranslateToLang")))

            Case eRunMode.eKillTimeBomb
                DestroyTimebomb(strTimebombPassword)

            Case eRunMode.eKillTimeBombprompt

                Dim strIn As String

                strIn = InputBox("Enter Authorisation Pin Code ", "Authorise")

                ' Empty or cancelled input does nothing. A pin equal to TimebombDestroyPin()
                ' destroys the timebomb, and the command line password is passed only for products
                ' other than BI Core.
                If strIn = "" Then
                ElseIf strIn = TimebombDestroyPin() Then

                    If IsBICore() Then
                        If gblnTracing Then TraceLogMsg("DestroyTimebomb", "CALL ROUTINE")
                        DestroyTimebomb()
                    Else

                        If gblnTracing Then TraceLogMsg("DestroyTimebomb: " & strTimebombPassword, "CALL ROUTINE")
                        DestroyTimebomb(strTimebombPassword)
                    End If

                Else
                    MsgBox("Invalid Authorisation Pin Code", MsgBoxStyle.Information, "Invalid Pin")
                End If


            Case eRunMode.eKillTimeBombPastelPayrollOnceOff
                DestroyTimebombOnceOff(GSesh.Item("SolutionID"), strTimebombPassword)     ' to handle a request to launch popup urlpage and kill timebomb until next update (extended expiries integration) with requirements to not display timebomb popup maddening to customer upon install

            Case eRunMode.eExpireTimeBomb

                ' Expiring a trial first destroys the current timebomb, then starts a new trial
                ' timebomb with the same password.
                DestroyTimebomb(strTimebombPassword)

                'TRIAL WILL require a change of password//Otherwise opening repsiratory could qauck
                Timebomb(eLicenseLevel.eTrial, False, strTimebombPassword, True)


            Case eRunMode.eActiveX

                strTempFolder = UCase(GAPP.Item("SQLModeOption1", "Publisher"))

                If strTempFolder = "YES" Then
                    gblnUSeInvertedCommas = True
                Else
                    gblnUSeInvertedCommas = False
                End If

            Case eRunMode.eGenerateCube


                ' Cube generation requires a metabase that supports CascadeCubeCellStatusFlag;
                ' otherwise METABASE_UPD_REQUIRED is raised with 6.0.0.
                If Not FeatureSupported(eFeatureControl.CascadeCubeCellStatusFlag) Then
                    GLOB.AXLentAdmin.Errors("METABASE_UPD_REQUIRED").RaiseMe("6.0.0")
                Else

                    GSesh.Item("CompanyName") = GetCompanyName()


                    ' DETERMINE IF IPANELL HAS BEEN REBRANDED FOR ANY INTEGRATIONS  - INITIALISES THE DEFAULT BRANDING GLOBALS
                    SetBrandingGlobals()


                    GSesh.Item("LicenseLevel") = GetLicenseType(True)

                    SetVersionGlobals(True)

                    If GSesh.Item("LicenseLevel") = eLicenseLevel.eExpressUnRegistered Then

                        GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eExpressUnRegistered)

                    ElseIf IsBICore() Then

                        If Not GIntegrator.Licensing.UsesEvdaviaLicensing Then
                            If Not GIntegrator.RunInDemoMode And GIntegrator.NoLicense And GIntegrator.Licensing.TrialMechanismDays > 0 Then

                                If gblnTracing Then TraceLogMsg("Timebombing Trial", "CALL ROUTINE")
                                GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial)

                            End If
                        End If
                    End If

                    'WORKSTATION - DETERMINE IF ELIGIBLE TO RUN
                    ElgnodChk()

                    'LOG REPORT MANAGER ON
                    WorkstationLogon()

                    'CHECK THAT RUNUSER IS AUTHORISED TO PERFORM REPORT RUN
                    SecurityChecks(eLaunchMode, lngSolutionID)

                    'VIP CHANGE
                    GSesh.Item("ConTypDriverSupport") = GetConTypSupportMatrix()

                    GSesh.Item("AbortIfNoData") = GetAbortIfNoData()

                    strTempFolder = UCase(GAPP.Item("SQLModeOption1", "Publisher"))

                    If strTempFolder = "YES" Then
                        gblnUSeInvertedCommas = True
                    Else
                        gblnUSeInvertedCommas = False
                    End If

                    SetPastelGlobals()

                    Delay(1, True)  '  OS debug substitute for sleep

                    If strGroup <> "" Then
                        ' strGroup must hold a numeric group from the K switch. CInt raises on
                        ' non-numeric text, and a missing K switch raises INVALID_CMDLINE_PARAM.
                        GenerateCubeFromCommand(CInt(strGroup))
                    Else
                        '***************************************************************************************
                        'We dont give the option of overwriting cubes based on the launchreport modules
                        '***************************************************************************************
                        GLOB.AXLentAdmin.Errors("INVALID_CMDLINE_PARAM").RaiseMe()
                    End If
                End If

            Case eRunMode.eOLAP
                ' OLAP manager mirrors the client branch with its own root name, browser mode and
                ' a shorter warning chain. SecurityChecks receives only eOLAP.
                If Not FeatureSupported(eFeatureControl.CascadeCubeCellStatusFlag) Then
                    GLOB.AXLentAdmin.Errors("METABASE_UPD_REQUIRED").RaiseMe("6.0.0")
                Else

                    If gblnTracing Then TraceLogMsg("OLAP Manager Launch Mode", "BRANCH")


                    LoadTheme()

                    'UPDATE GCOMPANY NAME
                    GSesh.Item("CompanyName") = GetCompanyName()

                    ' DETERMINE IF IPANELL HAS BEEN REBRANDED FOR ANY INTEGRATIONS  - INITIALISES THE DEFAULT BRANDING GLOBALS
                    SetBrandingGlobals()

                    If GSesh.Item("ObjectSeekString") = "" Then
                        GSesh.Item("ObjectSeekString") = "1.0"
                    End If

                    gblnShowHiddenReports = GSesh.Item("ShowHiddenReports")

                    glngConcurrentRun = GAPP.Item("MaxConcurrent", "Client")

                    If glngConcurrentRun = -1 Then
                        glngConcurrentRun = 65000
                    End If

                    If glngConcurrentRun = 0 Then
                        glngConcurrentRun = 5
                    End If


                    strTempFolder = UCase(GAPP.Item("SQLModeOption1", "Publisher"))

                    If strTempFolder = "YES" Then
                        gblnUSeInvertedCommas = True
                    Else
                        gblnUSeInvertedCommas = False
                    End If


                    'WORKSTATION - DETERMINE IF ELIGIBLE TO RUN
                    If gblnTracing Then TraceLogMsg("Serialization Check", "CALL ROUTINE")
                    ElgnodChk()

                    If gblnTracing Then TraceLogMsg("Getting License Type", "CALL ROUTINE")


                    GSesh.Item("LicenseLevel") = GetLicenseType(True)

                    SetVersionGlobals(True)

                    If gblnTracing Then TraceLogMsg("Showing Splash Screen", "CALL ROUTINE")
                    If Not IsAllarixBI() Then SplashScreen(1.5)

                    'LOG REPORT MANAGER  ON
                    If gblnTracing Then TraceLogMsg("Logging on Workstation", "CALL ROUTINE")


                    WorkstationLogon()

                    GSesh.Item("WSAuthLevel") = WSAccessLevel()

                    AssertModeAuthorisation(GSesh.Item("LaunchMode"), GSesh.Item("WSAuthLevel"))


                    If gblnTracing Then TraceLogMsg("Performing Security Checks", "CALL ROUTINE")

                    SecurityChecks(eRunMode.eOLAP)

                    'VIP CHANGE
                    If gblnTracing Then TraceLogMsg("Building Driver Support Matrix", "CALL ROUTINE")
                    GSesh.Item("ConTypDriverSupport") = GetConTypSupportMatrix()

                    If GSesh.Item("LicenseLevel") = eLicenseLevel.eExpressUnRegistered Then

                        ' DISPLAY EVALUATION SCREEN
                        If gblnTracing Then TraceLogMsg("Timebombing Express", "CALL ROUTINE")
                        GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eExpressUnRegistered)

                    ElseIf IsBICore() Then

                        If Not GIntegrator.Licensing.UsesEvdaviaLicensing Then

                            If Not GIntegrator.RunInDemoMode And GIntegrator.NoLicense And GIntegrator.Licensing.TrialMechanismDays > 0 Then

                                If gblnTracing Then TraceLogMsg("Timebombing Trial", "CALL ROUTINE")
                                GSesh.Item("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial)

                            End If
                        End If
                    End If

                    'Configure Server Settings and Account Information
                    If gblnTracing Then TraceLogMsg("Setting Pastel Globals", "CALL ROUTINE")
                    SetPastelGlobals()

                    'INITIALISE  AN APPLICATION ROOT OBJECT
                    If gblnTracing Then TraceLogMsg("Creating Root Object", "CALL ROUTINE")
                    oReportRoot = New CXLentRoot()

                    If TypeOf oReportRoot Is PLLIB.ITrace Then
                        UpgradeSupport.PLLIBICast_definst.CastXTrace(oReportRoot).TraceOn = Tracing
                    End If

                    With XCast.CastXRoot(oReportRoot)
                        .RootTypeKey = "Root"
                        .RootTypeName = "Home"
                        .ChildrenBrowseClassID = "CXLentGroup"

                        ' For this root, partner config editing depends only on solution ID 1.
                        .PastelConfigEdit = CBool(IIf(GSesh.Item("SolutionID") = 1, True, False))    ' VIP Integration Config Edit
                        .EvolutionConfigEdit = CBool(IIf(GSesh.Item("SolutionID") = 2 Or GSesh.Item("SolutionID") = 26, True, False))    ' VIP Integration Config Edit
                    End With

                    'CREATE AN INSTANCE OF XBIAdmin - Launching User
                    If gblnTracing Then TraceLogMsg("Creating Application Window", "CALL ROUTINE")
                    oIxsaNixAdminUI = goIxsaNixFactory.GetIxsaNixBrowser(oReportRoot, frmIxsaNixAdmin.enumModes.eOLAPManager, 2, 11000, 8000)

                    vWarnDays = GAPP.Item("DongleWarnDays", "Update")
                    If IsNumeric(vWarnDays) Then
                        vWarnDays = CInt(vWarnDays)
                        If vWarnDays < 0 Then
                            vWarnDays = 14
                        End If
                    Else
                        vWarnDays = 14
                    End If

                    If IsBICore() Then
                        If Not String.IsNullOrEmpty(CStr(GSesh.Item("TimeBombDaysLeft"))) AndAlso GSesh.Item("TimeBombDaysLeft") <> -1 Then
                            oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_TRIAL_EXPIRY", {GSesh.Item("TimeBombDaysLeft")})
                        ElseIf GIntegrator.Licensing.UsesEvdaviaLicensing Then
                            If DateDiff(DateInterval.Day, Now(), DongleStub.ExpiresOn) < vWarnDays Then
                                oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_CLIENT_EXPIRY", New Object() {DateDiff(DateInterval.Day, Now(), DongleStub.ExpiresOn)})
                            End If
                        End If
                    ElseIf IsAllarixBI() Then
                        If IsAllaRixBIANDLimitedFreeLicenceMode() Then
                            oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("FREE_LIC_MODE")
                        End If
                    Else
                        If GSesh.Item("LicenseLevel") = eLicenseLevel.eExpressUnRegistered Then
                            oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_EXPIRY", {"Evdavia Express", GSesh.Item("TimeBombDaysLeft")})
                        ElseIf GSesh.Item("LicenseLevel") = eLicenseLevel.ePastelLowEnd Or GSesh.Item("LicenseLevel") = eLicenseLevel.ePastelHighEnd Then

                            If GSesh.Item("TimeBombDaysLeft") <> -1 Then
                                oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_EVAL_EXPIRY", {GSesh.Item("TimeBombDaysLeft")})
                            End If

                        ElseIf DateDiff(DateInterval.Day, Now(), DongleStub.ExpiresOn) < vWarnDays Then
                            oIxsaNixAdminUI.Warning = GLOB.AXLentAdmin.GetLabel("WARN_CLIENT_EXPIRY", New Object() {DateDiff(DateInterval.Day, Now(), DongleStub.ExpiresOn)})
                        End If
                    End If

                    If gblnDemoVer Then
                        MsgBox(GLOB.AXLentAdmin.GetLabel("EVAL_LIC_ONLY"), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("DEMO_MODE"))
                    End If

                    blnShowUI = True

                    UpdateClientIfRequired(oReportRoot)
                End If

            Case eRunMode.eRepListFile

            Case eRunMode.eRaltazaLicenceManager

                LoadTheme()

                LaunchRaltazaIntelligenceLicenceManager()

            Case eRunMode.eRaltazaStandaloneLaunch

                LoadTheme()

                LaunchRaltazaIntelligenceStandAlone()

            Case eRunMode.eShowHelpAbout

                LoadTheme()

                If gblnTracing Then TraceLogMsg("AboutEvdavia", "CALL ROUTINE")
                AboutEvdavia()
                If gblnTracing Then TraceLogMsg("End AboutEvdavia", "CALL ROUTINE")

            Case eRunMode.eShowHelpAboutIntegration

                LoadTheme()

                If gblnTracing Then TraceLogMsg("AboutSolution", "CALL ROUTINE")

                AboutIntegration()
                If gblnTracing Then TraceLogMsg("End AboutSolution", "CALL ROUTINE")

            Case eRunMode.eNoAction


            Case eRunMode.eDemoDaysFile
                ' Writes the EVDAVIAVIP.000 demo days file into the application folder.
                WriteDemoDaysFile(WrapPath(My.Application.Info.DirectoryPath) & "EVDAVIAVIP.000")


        End Select

        If Not (oIxsaNixAdminUI Is Nothing) Then

            ' Seeking runs only when a window exists and a seek string is set. The 1.0 default
            ' from client and OLAP modes passes True as the second argument.
            If GSesh.Item("ObjectSeekString") > "" Then

                'Only seek if we did not have a system failure (An extremely rare circumstance but implemented for Q Assurance)
                oIxsaNixAdminUI.SeekObject(GSesh.Item("ObjectSeekString"), CBool(IIf(GSesh.Item("ObjectSeekString") = "1.0", True, False)))

            End If

        End If

        ' DisablePopupMessages holds a Boolean compared with 0, which matches False under Option
        ' Strict Off. When a popup URL is set, the message gets Yes and No buttons, and Yes opens
        ' that page.
        If GSesh.Item("LaunchPopupMessage") > "" And GSesh.Item("DisablePopupMessages") = 0 Then
            v = MsgBox(GSesh.Item("LaunchPopupMessage"), CInt(MsgBoxStyle.Information + IIf(GSesh.Item("LaunchPopupURLOpen") > "", MsgBoxStyle.YesNo, 0)), "Popup")
            If v = MsgBoxResult.Yes Then
                LaunchWebPage(CStr(GSesh.Item("LaunchPopupURLOpen")))
            End If

        End If

        'RELEASE ALL OBJECTS
        If gblnTracing Then TraceLogMsg("Releaing Startup Objects", "CALL ROUTINE")

        ' Startup references are dropped here. oIxsaNixAdminUI is kept because Application.Run
        ' still needs it.
        o = Nothing

        oReportRoot = Nothing
        oSnapIn = Nothing
        oAppLogger = Nothing
        oLoggingSnapIn = Nothing
        eXRoot = Nothing

        If gblnTracing Then TraceLogMsg("Startup Complete", "CALL ROUTINE")

        ' BI Core's after-startup hook receives the launch mode before the splash closes and
        ' before any window is shown.
        If IsBICore() Then
            GIntegrator.EventHandling.RaiseAfterStartup(eLaunchMode)
        End If

        '*****************************************************************
        ' Close Splash form if it is on the screen
        '*****************************************************************
        SplashClose()

        '================================================================
        'SHOW INTERACTIVE INTERFACE
        '================================================================
        If blnShowUI Then

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'NOTE SOLODVBA HAS AN AUTORUN ROUTINE WITH NO INTERFACE - THEREFORE LOGON MAY NOT BE CALLED I THAT INTEGRATION
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++


            If gblnTracing Then TraceLogMsg("Displaying Application Window", "CALL ROUTINE")

            ' --- Problamatic for older OSs
            SetAppUserModelID(eLaunchMode.ToString)

            'Remove temporary cover used to old taskbar item before main interface is rendere
            oIxsaNixAdminUI.CloseLoadingCover()


            'UPGRADE_WARNING: Application.Run has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            System.Windows.Forms.Application.Run(oIxsaNixAdminUI)

        End If


        ' Reached after Application.Run returns when the main window closes, or straight away in
        ' modes without a window. Only eNoAction goes through ForceExit; the other modes leave by
        ' Exit Sub without calling ExitApp.
        If eLaunchMode = eRunMode.eNoAction Then
            GoTo ForceExit
        End If


        Exit Sub

' PushError records the current error, and the newest entry, ErrorStack(ErrorStack.Count), decides
' which handling applies below.
ErrTrap:

        ' When PushError returns False, only a generic message is shown.
        If PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) Then

            Select Case ErrorStack(ErrorStack.Count).Number

                ' Number -1 is deliberately left without action, so control falls through to the
                ' exit logic below.
                Case -1

                    '-------------------------------------------------------------------------------------------------
                    '                       W A R N I N G   D O N G L E   E X P I R Y
                    'When the license validity period has expired, the user is still allowed to run the application.
                    '--------------------------------------------------------------------------------------------------

                Case GLOB.AXLentAdmin.Errors("DONGLE_EXPIRED").Number, GLOB.AXLentAdmin.Errors("NO_DONGLE_INSTALLED").Number, GLOB.AXLentAdmin.Errors("DECRYPT_FAIL").Number

                    ' Expired, missing or undecryptable licence: answering Yes opens the licence
                    ' manager.
                    If MsgBox(ErrorStack(ErrorStack.Count).Description, MsgBoxStyle.YesNo + MsgBoxStyle.Question, GLOB.AXLentAdmin.GetLabel("HEAD_LIC_EXPIRE")) = MsgBoxResult.Yes Then
                        LaunchLicenseManager()
                    End If

                Case GLOB.AXLentAdmin.Errors("DECRYPT_FAIL_BICORE").Number

                    MsgBox(ErrorStack(ErrorStack.Count).Description, MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("HEAD_LIC_EXPIRE"))

                Case GLOB.AXLentAdmin.Errors("PLLIB_NOT_REGISTERED").Number
                    ' Registration of PLLIB.DLL is attempted, using the error's description text.
                    AttemptDLLRegistration(CStr(GLOB.AXLentAdmin.Errors("PLLIB_NOT_REGISTERED").DDescription(Nothing)), "PLLIB.DLL")

                    '-------------------------------------------------------------------------------------------------
                    '                NO HARD DRIVE SERIAL FOUND - NOT SERIALISED -
                    '-------------------------------------------------------------------------------------------------
                Case GLOB.AXLentAdmin.Errors("NOT_SERIALISED").Number

                    If MsgBox(ErrorStack(ErrorStack.Count).Description, MsgBoxStyle.YesNo + MsgBoxStyle.Question, GLOB.AXLentAdmin.GetLabel("HEAD_NOT_SERIALISED", {gstrSystemName, GetSeialisationPastTenseVerbAlias})) = MsgBoxResult.Yes Then
                        LaunchLicenseManager()
                    End If


                Case GLOB.AXLentAdmin.Errors("CANT_GET_OBJECT").Number

                    ' A failing PLUPDATE.MASTER snap-in triggers registration of PLUPDATE.DLL; any
                    ' other object offers a client library check. The test reads Command() again
                    ' rather than the rewritten command line.
                    If InStr(UCase(Command()), "SNAPIN PLUPDATE.MASTER") > 0 Then
                        AttemptDLLRegistration(CStr(GLOB.AXLentAdmin.Errors("PLUPDATE_NOT_REGISTERED").DDescription(Nothing)), "PLUPDATE.DLL")
                    Else
                        If MsgBox("Error: " & ErrorStack(ErrorStack.Count).Description & vbNewLine & "Number: " & ErrorStack(ErrorStack.Count).Number & vbNewLine & GLOB.AXLentAdmin.GetLabel("MISSING_OR_OUTDATE_LIBS"), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Evdavia") = MsgBoxResult.Yes Then
                            CheckClientLibs()
                        End If
                    End If


                ' Unattended runs log the provider error while interactive runs show the details.
                ' Both then exit through ForceExit.
                Case PROVIDER_CANNOT_BE_FOUND_ERR

                    If gblnUnattendedExec Then

                        'LOG IN LOG FILE
                        GLOB.Logger.LogError(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description)

                    Else

                        MsgBox("Microsoft Jet 4.0 cannot be loaded. Please " & _
                            "make sure that Microsoft Jet 4.0 SP3 or greater is " & _
                            "installed." & vbNewLine & vbNewLine & _
                            "Error Details : " & vbNewLine & vbNewLine & _
                            "Number: " & ErrorStack(ErrorStack.Count).Number _
                            & vbNewLine & "Source: " & ErrorStack(ErrorStack.Count).Source & vbNewLine & _
                            "Description: " & ErrorStack(ErrorStack.Count).Description, MsgBoxStyle.Critical, "Missing Components Error")

                    End If

                    GoTo ForceExit

                Case -2147467259

                    ' For these two numbers AppEventErrorHandler decides: 4, the value of
                    ' MsgBoxResult.Retry, resumes the failed statement, and any other answer exits
                    ' through ForceExit.
                    Select Case AppEventErrorHandler(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description, ErrorStack(ErrorStack.Count).HelpFile, ErrorStack(ErrorStack.Count).HelpContext)

                        Case 4
                            Resume
                    End Select

                    GoTo ForceExit

                Case 3709
                    Select Case AppEventErrorHandler(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description, ErrorStack(ErrorStack.Count).HelpFile, ErrorStack(ErrorStack.Count).HelpContext)

                        Case 4
                            Resume
                    End Select

                    GoTo ForceExit

                Case Else
                    ' User errors are logged in unattended runs or passed to AppEventErrorHandler,
                    ' where 4 retries. Other errors are reported according to the launch mode.
                    If GLOB.IsUSerError(ErrorStack(ErrorStack.Count).Number) Then

                        If gblnUnattendedExec Then
                            GLOB.Logger.LogError(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description)

                        Else

                            Select Case AppEventErrorHandler(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description, ErrorStack(ErrorStack.Count).HelpFile, ErrorStack(ErrorStack.Count).HelpContext)

                                Case 4
                                    Resume

                            End Select
                        End If

                    Else
                        ' Interactive modes show the error details dialog. Report-running modes
                        ' log the error when unattended. All other modes use AppEventErrorHandler.
                        If eLaunchMode = eRunMode.eClientSnapIn Or eLaunchMode = eRunMode.eClient Or eLaunchMode = eRunMode.eAdmin Or eLaunchMode = eRunMode.eQueryTool Then

                            ShowErrorDetails(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Description)

                        ElseIf eLaunchMode = eRunMode.eShortCut Or eLaunchMode = eRunMode.eShortCutGroup Or eLaunchMode = eRunMode.eShortCutGroupNoAbort Or eLaunchMode = eRunMode.ePipFile Or eLaunchMode = eRunMode.eRunReportRequestCmd Then

                            If gblnUnattendedExec Then

                                'LOG IN LOG FILE
                                GLOB.Logger.LogError(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description)

                            Else

                                AppEventErrorHandler(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description, ErrorStack(ErrorStack.Count).HelpFile, ErrorStack(ErrorStack.Count).HelpContext)

                            End If

                        ElseIf eLaunchMode = eRunMode.Unknown Then

                            AppEventErrorHandler(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description, ErrorStack(ErrorStack.Count).HelpFile, ErrorStack(ErrorStack.Count).HelpContext)

                        Else

                            AppEventErrorHandler(ErrorStack(ErrorStack.Count).Number, ErrorStack(ErrorStack.Count).Source, ErrorStack(ErrorStack.Count).Description, ErrorStack(ErrorStack.Count).HelpFile, ErrorStack(ErrorStack.Count).HelpContext)

                        End If

                    End If

            End Select

        Else

            MsgBox("Unknown error occurred", MsgBoxStyle.Critical, "Error")

        End If


        ' Report, pip, batch and Unknown modes continue to ForceExit so an exit code is returned.
        ' Every other mode ends with End, which skips ExitApp.
        If eLaunchMode = eRunMode.eShortCut Or eLaunchMode = eRunMode.eShortCutGroup Or eLaunchMode = eRunMode.eShortCutGroupNoAbort Or eLaunchMode = eRunMode.ePipFile Or eLaunchMode = eRunMode.eRunBatchScript Or eLaunchMode = eRunMode.Unknown Then

        Else

            'NO MORE MAIN FORMS SO PREVENT MEMORY UNLOADING  ALTERNATIVELY WE COULD UNLOAD ALL GLoBALS
            End

        End If

' Errors are ignored during cleanup so that one failed release cannot stop the rest. The security
' objects are released here too.
ForceExit:

        ' Disconnect from repositories on exit

        On Error Resume Next
        oAppLogger = Nothing
        oLoggingSnapIn = Nothing
        eXRoot = Nothing
        oIxsaNixAdminUI = Nothing
        oReportRoot = Nothing
        oSnapIn = Nothing
        oClientSnapIn = Nothing
        GSECURER_REP = Nothing
        GSECURER_FLD = Nothing
        GSECURER_CTP = Nothing
        GSECURER_CON = Nothing
        GSECURER_CNT = Nothing
        GSECURER_ROT = Nothing
        o = Nothing

        ' The exit code is 0 only when blnReportRunOK is True, and 1 otherwise.
        ExitApp(IIf(blnReportRunOK, 0, 1))

    End Sub


End Module
