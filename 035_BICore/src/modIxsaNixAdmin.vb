Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' The core's globals (catalogue, data, settings, factory, launch mode and edition flags) and the
''' administrator's shared helpers.
''' </summary>
Friend Module modIxsaNixAdmin

    ''' <summary>
    ''' What the command line asked this run to do. The values the integration events see are the
    ''' integration's eCoreRunMode values; the last three are the core's own.
    ''' </summary>
    Public Enum eRunMode
        Unknown = 0
        eAdmin = 1
        eClient = 2
        eShortCut = 3
        ePipFile = 4
        eClientSnapIn = 5
        eSerialise = 6
        eShortCutGroup = 7
        eWebServer = 8
        eMetabaseUpdate = 9
        eSecurityManager = 10
        eShortCutGroupNoAbort = 11
        eActiveX = 12
        eRunReportRequest = 13
        eSetConnection = 14
        eSetDefaultPaths = 15
        ePastelPartnerConfig = 16
        eKillTimeBomb = 17
        eKillTimeBombprompt = 18
        eRunBatchScript = 19
        eQueryTool = 20
        eGenerateCube = 21
        eOLAP = 22
        eRepListFile = 23
        eDemoDaysFile = 24
        eTestVIPODBCInstall = 25
        eVIPODBCInstall = 26
        eKillTimeBombPastelPayrollOnceOff = 27
        eExpireTimeBomb = 28
        eETL = 29
        eUpdateMetabase = 30
        eSAAS = 31
        eNoAction = 32
        eUpdateConfigMetabase = 33
        eRaltazaLicenceManager = 34
        eRaltazaStandaloneLaunch = 35
        eRunReportRequestCmd = 36
        eDumpResources = 37
        eShowHelpAbout = 38
        eShowHelpAboutIntegration = 39
    End Enum

    Public Const cstrCALLROUTINE As String = "CALL ROUTINE"

    ' The message, error and label catalogue, the metadata connection, the INI settings and the
    ' browser factory.
    Public GLOB As CGlobals
    Public GData As CData
    Public GAPP As CControl
    ' The lookup lists handed to the libraries the core hosts, with the session and the data.
    Public GLists As New Collection
    Public goIxsaNixFactory As CXLentFactory
    ''' <summary>
    ''' The picker's captions (frmPicker): empty until a language's collection is set.
    ''' </summary>
    Public GRES As New CResxPLPLUGD With {.ResourcesCollection = New Collection()}

    Public eLaunchMode As eRunMode
    Public goShellInfo As CShellUIInfo
    Public gstrBrowsableClassID As String
    Public gstrSystemName As String = "Evdavia"
    Public gstrUnattendedLogFile As String
    Public gstrRowMasks As String
    Public gstrParameters As String
    Public glngParentAppTaskID As Integer
    Public glngConcurrentRun As Integer
    Public glngLicences As Integer

    Public gblnTracing As Boolean
    Public gblnTraceSession As Boolean
    Public gblnUnattendedExec As Boolean
    Public gblnRunningInIDE As Boolean
    Public gblnInfoLoggingOff As Boolean
    Public gblnShowHiddenReports As Boolean
    Public gblnUSeInvertedCommas As Boolean
    Public gblnBackofficeToolsMode As Boolean

    ' Edition and licence state, set by the dongle, licence and timebomb checks.
    Public gblnTrialVer As Boolean
    Public gblnDemoVer As Boolean
    Public gblnExpressVer As Boolean
    Public gblnTrialPeriodActive As Boolean
    Public gblnInFreeLicenseTrialMode As Boolean
    Public gblnUnregisteredOEMVer As Boolean
    Public gblnSageBICVer As Boolean
    Public gblnPastelLowVer As Boolean
    Public gblnPastelHighVer As Boolean

    ''' <summary>
    ''' The metadata (SVD) connection string: a full connection string in the session's Conn as it
    ''' stands; else the file or catalogue in Conn (or in the argument) for the store the settings
    ''' name: SQL Server (SQLSVD), SQL Server Compact (SQLCESVD) or Jet.
    ''' </summary>
    Public Function SVDConn(Optional ByRef strSVDConn As String = "") As String
        Dim sconn As String
        If strSVDConn = "" Then
            sconn = Trim(CStr(MapNull(GSesh("Conn"), "")))
        Else
            sconn = Trim(strSVDConn)
        End If

        If InStr(sconn, "=") > 0 Then
            SVDConn = sconn
        ElseIf GSesh("SQLSVD") Then
            SVDConn = "Driver={SQL Server};Server=" & GAPP("SQLServer", "Publisher") & ";Database=" & GAPP("SQLConn", "Publisher") & ";Trusted_Connection=Yes;"
        ElseIf GSesh("SQLCESVD") Then
            SVDConn = "Provider=Microsoft.SQLSERVER.CE.OLEDB.3.5;Data Source=" & sconn & ";"
        Else
            SVDConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sconn & ";"
        End If
    End Function

    ''' <summary>
    ''' The open administrator window in the given mode, or Nothing.
    ''' </summary>
    Public Function FindIxsaNixAdminForm(ByVal Mode As frmIxsaNixAdmin.enumModes) As frmIxsaNixAdmin
        For Each frm As Form In My.Application.OpenForms
            If TypeOf frm Is frmIxsaNixAdmin Then
                If CType(frm, frmIxsaNixAdmin).Mode = Mode Then Return frm
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A window setting of the user, kept under the system's name (Nothing when never saved).
    ''' </summary>
    Public Function GetScreenSetting(ByVal Name As String) As Object
        Dim strValue As String = GetSetting(My.Application.Info.AssemblyName, "Screen", Name, "")
        If strValue = "" Then Return Nothing
        Return strValue
    End Function

    Public Sub SetScreenSetting(ByVal Name As String, ByVal Value As Object)
        SaveSetting(My.Application.Info.AssemblyName, "Screen", Name, CStr(Value))
    End Sub

    Public Function GetSolutionAdminToolDesc() As String
        Return GLL("OBJ_ADMIN_TOOL", Nothing)
    End Function

    Public Function GetSolutionAdminToolTHEDesc() As String
        Return "the " & gstrSystemName & " Administrator"
    End Function

    Public Function GetSolutionOLAPDesc() As String
        Return GLL("OBJ_OLAP_MANAGER", Nothing)
    End Function

    Public Function GetSolutionOLAPTHEDesc() As String
        Return "the " & gstrSystemName & " OLAP Manager"
    End Function

    ''' <summary>
    ''' Raises the admin module's error Key with its substitutions.
    ''' </summary>
    Public Sub Throw_Renamed(ByVal Key As String, ByVal Substitutions As Object)
        GLOB.AXLentAdmin.Errors(Key).RaiseMe(Substitutions)
    End Sub

    ''' <summary>
    ''' Always False: the core never runs inside the VB6 IDE.
    ''' </summary>
    Public Function RunningInIDE() As Boolean
        Return gblnRunningInIDE
    End Function

    ''' <summary>
    ''' Ends the process with the exit code, after the integration is told.
    ''' </summary>
    Public Sub ExitApp(Optional ByVal ExitCode As Integer = 0)
        On Error Resume Next
        If GIntegrator IsNot Nothing Then GIntegrator.EventHandling.RaiseAfterShutDown(eLaunchMode)
        On Error GoTo 0
        Environment.Exit(ExitCode)
    End Sub

    ''' <summary>
    ''' Shows the system variables of the session (name and value), one row each.
    ''' </summary>
    Public Sub ShowSystemVariables()
        Dim astrKeys() As String = GSesh.GetKeyListArray
        If Not IsArray(astrKeys) Then Exit Sub
        Dim astrNames() As String = DistinctArray(astrKeys)
        Dim vntRows(1, UBound(astrNames)) As Object
        For i As Integer = 0 To UBound(astrNames)
            vntRows(0, i) = astrNames(i)
            vntRows(1, i) = IIf(IsArray(GSesh(astrNames(i))), "<<ARRAY DATA>>", GSesh(astrNames(i)))
        Next
        ShowSampleData(ArrayToIBrowsable(vntRows, New Object() {"name", "value"}).RawData, GLL("OBJ_PLURAL_SYS_VAR", Nothing), 0, False)
    End Sub

    ''' <summary>
    ''' Refreshes every pivot table of every sheet of the workbook.
    ''' </summary>
    Public Sub RefreshPivotTables(ByVal TheBook As Object)
        Dim oSheet As Object, oPivot As Object
        For Each oSheet In TheBook.Worksheets
            For Each oPivot In oSheet.PivotTables
                oPivot.RefreshTable()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Opens the help file at the topic, or at the topic of the selected object's type.
    ''' </summary>
    Public Sub OpenHelpTopic(ByVal Topic As String, ByVal RootNode As Object, ByVal ObjectType As String, ByVal SelectedObject As Object)
        Dim strHelpFile As String = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".chm"
        If Topic = "" Then Topic = ObjectType
        If DoesFileExist(strHelpFile, False) Then
            Help.ShowHelp(Nothing, strHelpFile, HelpNavigator.KeywordIndex, Topic)
        Else
            GLOB.AXLentAdmin.Errors("NO_FILE").RaiseMe(strHelpFile)
        End If
    End Sub

    ''' <summary>
    ''' Adds a folder named Name under the browsable group (or the root) and returns its ID.
    ''' </summary>
    Public Function CreateGroup(ByVal oParent As PLLIB.IBrowsable, ByVal Name As String) As Integer
        Dim lngParentID As Integer = 0
        If TypeOf oParent Is CXLentGroup Then lngParentID = CType(oParent, CXLentGroup).ID
        Dim rst As Recordset = GData.GetUpdateableRecordset("SELECT * FROM groups WHERE 1 = 0", "groups")
        rst.AddNew()
        rst.Fields("name").Value = Name
        rst.Fields("parent_id").Value = lngParentID
        rst.Update()
        CreateGroup = CInt(GData.GetDataValue("SELECT MAX(id) FROM groups"))
    End Function

    ''' <summary>
    ''' Checks that the client libraries the core loads are present beside it; Interactive shows
    ''' what is missing, otherwise it is logged. Returns each library with whether it was found.
    ''' </summary>
    Public Function CheckClientLibs(Optional ByVal Interactive As Boolean = True) As String
        Dim strMissing As String = ""
        For Each strLib As String In New String() {"PLLIB.dll", "ObvoLor.dll", "PLSERIAL.dll", "GALVALIO.dll", "PLPLUGD.dll", "PLPLUGC.dll"}
            Dim blnFound As Boolean = DoesFileExist(WrapPath(My.Application.Info.DirectoryPath) & strLib, False)
            If Not blnFound Then strMissing = strMissing & strLib & vbCrLf
            CheckClientLibs = CheckClientLibs & strLib & vbTab & IIf(blnFound, "OK", "MISSING") & vbCrLf
        Next
        If strMissing = "" Then Exit Function
        If Interactive And Not gblnUnattendedExec Then
            MsgBox(GLL("MISSING_OR_OUTDATE_LIBS", strMissing), MsgBoxStyle.Exclamation, gstrSystemName)
        Else
            GLOB.Logger.LogError(0, "CheckClientLibs", strMissing, CLogging.eLogErrorStyles.eSimple)
        End If
    End Function

    ''' <summary>
    ''' Raises MANDATORY_FIELD_NOT_SPECIFIED for the first field named by the object's MandatoryFields that its
    ''' current data leaves empty.
    ''' </summary>
    Public Sub AssertMandatoryFields(ByVal oBrowse As Object, ByVal IsExport As Boolean)
        Dim vntFields As Object = CType(oBrowse, _IExposeMandatoryFields).MandatoryFields
        If Not IsArray(vntFields) Then Exit Sub
        For Each vntField As Object In vntFields
            If CStr(MapNull(oBrowse.RawData.Fields(CStr(vntField)).Value, "")) = "" Then
                GLOB.AXLentAdmin.Errors("MANDATORY_FIELD_NOT_SPECIFIED").RaiseMe(New Object() {vntField})
            End If
        Next
    End Sub

End Module
