Imports System.IO
Imports System.Text
Imports FENVELIN
Imports Evdavia.NET.Integration.Interfaces
Imports System.ComponentModel

''' <summary>
''' Launches the reporting engine's executables and a few helper programs for a host application,
''' and builds the command lines and connection strings they need from the settings on the parent
''' Integrator. Most launch methods first ask the parent's AppEvents whether to continue, then go
''' through ShellBIModule, which makes sure the repository metadata and any required tables exist
''' before LaunchBICore builds the switches and starts the process. LaunchBICore assembles the user,
''' the security level, the row masks and a block of {name=value} session variables, then starts the
''' engine, optionally elevated and optionally waiting for it to exit. Row masks added through
''' AddRowMask are held in two parallel lists that are read when each command line is built. The
''' last command built is kept so it can be returned as text or encrypted without launching
''' anything.
''' </summary>
<Serializable> _
Public Class Launcher
    Inherits MarshalByRefObject
    Implements Interfaces.ILauncher

    ''' <summary>
    ''' Written in place of every dash inside the -J session-variable block, so that a value such as
    ''' "db-01" reaches the engine as "db[__]01".
    ''' </summary>
    Const CMD_LINE_DASH_SUBSTITUTION As String = "[__]"
    ''' <summary>
    ''' Every member reads its settings through this reference, so it must be assigned before any
    ''' launch, connection-string or security member is used.
    ''' </summary>
    Friend Property Parent() As Integrator
        Get
            Return moParent
        End Get
        Set(ByVal Value As Integrator)
            moParent = Value
        End Set
    End Property

    Public Function LaunchReportManager() As Integer Implements Interfaces.ILauncher.LaunchReportManager

        ' If the event does not answer Continue, the function ends without a Return and the caller
        ' gets 0, which is also the value of a process that failed to start.
        If Parent.Specifics.AppEvents.BeforeReportManagerLaunch(False, _ConnectionString(), IntegratedDatabaseConnectionString) = ContinuationAction.Continue Then Return ShellBIModule("RMNG", False, True)

    End Function

    Public Function LaunchAdministratorTool() As Integer Implements Interfaces.ILauncher.LaunchAdministratorTool

        If Parent.Specifics.AppEvents.BeforeAdministratorToolLaunch(False, _ConnectionString(), IntegratedDatabaseConnectionString) = ContinuationAction.Continue Then Return ShellBIModule("ADMIN", False, True)

    End Function

    ''' <summary>
    ''' Launches the BI Report Community (BRC)
    ''' </summary>
    ''' <returns>the process id of the launched application</returns>
    Public Function LaunchCommunity() As Integer Implements Interfaces.ILauncher.LaunchCommunity
        ' Community is gated only by feature support, with no AppEvents hook and no licence check,
        ' unlike the OLAP and ETL launches below.
        If Parent.Specifics.FeautrueSupport.Community Then
            Return ShellBIModule("COMM", False, True)
        Else
            Throw New Exception("Community module is not supported by " & Parent.Specifics.WhiteLabelling.ProductName)
        End If
    End Function

    ''' <summary>
    ''' Launches the Online Analytical Processing Manager (OLAPManager) Module
    ''' </summary>
    ''' <returns>the process id of the launched application</returns>
    Public Function LaunchOLAPManager() As Integer Implements Interfaces.ILauncher.LaunchOLAPManager
        If Parent.Specifics.FeautrueSupport.OLAP Then
            ' Any one of three things allows the launch: the parent's own OLAP licence, a trial
            ' period above zero days, or licensing being handled by the Licensing object.
            If Parent.OLAPLicense Or Parent.Specifics.Licensing.TrialMechanismDays > 0 Or Parent.Specifics.Licensing.UsesEvdaviaLicensing Then
                ' An unsupported feature and a missing licence throw, with messages that use the
                ' white-label alias; a declined event simply returns 0.
                If Parent.Specifics.AppEvents.BeforeOLAPManagerLaunch(False, _ConnectionString(), IntegratedDatabaseConnectionString) = ContinuationAction.Continue Then Return ShellBIModule("OLAP", False, True)
            Else
                Throw New Exception(Parent.Specifics.WhiteLabelling.OLAPManagerAlias & " not licensed")
            End If
        Else
            Throw New Exception(Parent.Specifics.WhiteLabelling.OLAPManagerAlias & " is not supported by " & Parent.Specifics.WhiteLabelling.ProductName)
        End If
    End Function

    ''' <summary>
    ''' Launches the Data Maintainer Module
    ''' </summary>
    ''' <returns>the process id of the launched application</returns>
    Public Function LaunchETLManager() As Integer Implements Interfaces.ILauncher.LaunchETLManager
        If Parent.Specifics.FeautrueSupport.ETL Then
            ' Same gate as the OLAP launch: the ETL licence, a trial period above zero days, or
            ' Licensing-driven licensing.
            If Parent.ETLLicensed Or Parent.Specifics.Licensing.TrialMechanismDays > 0 Or Parent.Specifics.Licensing.UsesEvdaviaLicensing Then
                If Parent.Specifics.AppEvents.BeforeETLManagerLaunch(False, _ConnectionString(), IntegratedDatabaseConnectionString) = ContinuationAction.Continue Then Return ShellBIModule("ETL", False, True)
            Else
                Throw New Exception(Parent.Specifics.WhiteLabelling.ETLManagerAlias & " not licensed")
            End If
        Else
            Throw New Exception(Parent.Specifics.WhiteLabelling.ETLManagerAlias & " is not supported by " & Parent.Specifics.WhiteLabelling.ProductName)
        End If
    End Function

    Public Function LaunchViewer() As Integer Implements Interfaces.ILauncher.LaunchViewer

        Dim lngProcessID As Long
        Dim frmViewer As Object

        ' Both steps run before the AppEvents hook is asked, so the repository file and the
        ' integrated tables exist even when the launch is then declined.
        EnsureMetaDataExists()
        CreateRequiredIntegratedEntities()

        If Parent.Specifics.AppEvents.BeforeReportViewerLaunch(False, _ConnectionString(), IntegratedDatabaseConnectionString) = ContinuationAction.Continue Then
            ' The viewer's assembly is reached late-bound, as it reaches back to this one.
            frmViewer = CreateObject("Evdavia.NET.WinUI.ReportViewer")
            ' The viewer's ReportSelected event is wired through reflection, because the object is
            ' only known at run time.
            Dim evtReportSelected As Reflection.EventInfo = frmViewer.GetType().GetEvent("ReportSelected")
            Dim dlgRunReport As Action(Of Long) = Sub(lngRepId As Long) RunReport(lngRepId)
            ' A delegate of the event's own handler type is built over the lambda's target and
            ' method, so each report the user picks runs RunReport and shells the engine with -R
            ' and its id.
            evtReportSelected.AddEventHandler(frmViewer, [Delegate].CreateDelegate(evtReportSelected.EventHandlerType, dlgRunReport.Target, dlgRunReport.Method))
            With frmViewer
                .CultureCode = Parent.LanguageCode
                .TenantCode = Parent.TenantCode
                .SystemUser = Parent.SystemUser.User

                ' True once at least one row mask has been added, since RowMaskString is empty
                ' only when the mask lists are empty.
                .RowMaskingApplied = RowMaskString > ""

                ' The viewer gets each session variable by name and value only; the public or
                ' private split used on the engine command line is not applied here.
                If Parent.SessionVariables IsNot Nothing Then
                    For Each sesvar As ISessionVariable In Parent.SessionVariables.Values
                        .AddSessionVariable(sesvar.Name, sesvar.Value)
                    Next
                End If
            End With
            frmViewer.Show()
            frmViewer = Nothing

            If lngProcessID > 0 Then Return -1
        End If
    End Function

    ''' <summary>
    ''' Handler for the viewer's ReportSelected event; it builds the same -R command as
    ''' LaunchReport, so report 42 becomes module code "-R42".
    ''' </summary>
    Private Function RunReport(ByVal lngRepId As Long) As Long

        'Shell a Window to run the report 
        Return ShellBIModule("-R" & lngRepId, False, True)

    End Function

    Public Function LaunchLicenseManager() As Integer Implements Interfaces.ILauncher.LaunchLicenseManager

        If Parent.Specifics.AppEvents.BeforeLicenseManagerLaunch(False, _ConnectionString(), IntegratedDatabaseConnectionString) = ContinuationAction.Continue Then
            ' With Licensing-driven licensing, the serialising module is started through the
            ' elevation helper; the helper's process id is returned, or 0 if no process came back.
            If Parent.Specifics.Licensing.UsesEvdaviaLicensing Then

                'Launch Evdavia Code Manager
                Return ShellBIModule("SERIALISE", WaitUntilComplete:=False, EnforceLaunchAssertions:=False, ElevateProcessToAdmin:=True)

            Else
                ' Assertions are off for both licence tools, so they can start before a system
                ' user or security levels are set.
                Return ShellBIModule("LICMAN", WaitUntilComplete:=False, EnforceLaunchAssertions:=False)

            End If

        End If

    End Function

    ''' <summary>
    ''' Report 42 gives module code "-R42", which becomes the first token of the command, as in "
    ''' -R42 -I...".
    ''' </summary>
    Public Function LaunchReport(ReportID As Long) As Integer Implements ILauncher.LaunchReport
        Return ShellBIModule("-R" & ReportID.ToString, False, True)
    End Function

    ''' <summary>
    ''' The "-RU" prefix selects the unattended run of the same report id, for example "-RU42".
    ''' </summary>
    Public Function LaunchReportUnattended(ReportID As Long) As Integer Implements ILauncher.LaunchReportUnattended
        Return ShellBIModule("-RU" & ReportID.ToString, False, True)
    End Function

    Private ReadOnly Property GetEngineEXE As String
        Get
            Return "BICore.exe"
        End Get
    End Property

    Private ReadOnly Property GetEngineEXEPath As String
        Get
            ' Trailing backslashes are trimmed and exactly one separator is added back, so both
            ' "C:\Core" and "C:\Core\\" give "C:\Core\".
            Return Parent.CorePath.TrimEnd("\"c) & IO.Path.DirectorySeparatorChar
        End Get
    End Property


    Private ReadOnly Property GetEngineEXEWithPath As String
        Get
            Return Me.GetEngineEXEPath & Me.GetEngineEXE
        End Get
    End Property
    ''' <summary>
    ''' The elevation helper has to sit in the same folder as the engine executable.
    ''' </summary>
    Private ReadOnly Property GetPLELEVATEEXEWithPath As String
        Get
            Return Me.GetEngineEXEPath & "sielevate.exe"
        End Get
    End Property


    Private Function BuildSessionVariableCommandLine() As String

        If Me.Parent.Specifics.FeautrueSupport.Tenanting Then
            Return "-J{@TENANTCODE@=" & Parent.TenantCode & "} "
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Key that GetCommandEncrypted_LaunchReportRequestUnattended passes to the Blowfish encryption
    ''' of the last launch command.
    ''' </summary>
    Private Const COMMAND_ENCRYPT_KEY As String = "<COMMAND_ENCRYPT_KEY>"

    ''' <summary>
    ''' Every public launch of the engine passes through here, so the integrated tables are checked
    ''' before each command is built; EnsureMetaDataExists calls LaunchBICore directly, because
    ''' going through this method would make the table check call itself again.
    ''' </summary>
    Private Function ShellBIModule(ModuleCode As String, WaitUntilComplete As Boolean, EnforceLaunchAssertions As Boolean, Optional ShowCommand As Boolean = False, Optional DontLaunchJustGetCommand As Boolean = False, Optional ElevateProcessToAdmin As Boolean = False, Optional OverRideCoreEXE As String = "") As Long
        CreateRequiredIntegratedEntities()
        Return LaunchBICore(ModuleCode, WaitUntilComplete, EnforceLaunchAssertions, ShowCommand, DontLaunchJustGetCommand, ElevateProcessToAdmin, OverRideCoreEXE)
    End Function

    Private Function LaunchBICore(ModuleCode As String, WaitUntilComplete As Boolean, EnforceLaunchAssertions As Boolean, Optional ShowCommand As Boolean = False, Optional DontLaunchJustGetCommand As Boolean = False, Optional ElevateProcessToAdmin As Boolean = False, Optional OverRideCoreEXE As String = "") As Long

        Dim strCmd As String = ""
        Dim strEXE As String
        Dim lngConnectionType As Long
        Dim strSessionVariableCommandLine As String
        Dim sess As SessionVariable
        Dim blnHadAnError As Boolean
        Dim intProcId As Integer
        Dim lngUserLevel As Long = -1

        Dim alngUserLevelOptions As Long() = {1, 2, 3, 4, 5}

        Dim strReportMaintLevels As String() = {"V", "F", "N"}
        Dim strEncRowMaskString As String

        ' The command always starts with a space and then the module code, for example " RMNG";
        ' the switches that follow are added in a fixed order: -I, -E, -7, -8, -9, then -J.
        strCmd = strCmd & " " & ModuleCode

        'Begin reading from Integrator Properties

        'User to logon to the core with
        If Parent.SystemUser.User > "" Then
            ' The user name follows -I with no space, so user "ann" gives " -Iann".
            strCmd = strCmd & " -I" & Parent.SystemUser.User

            'User password is used to logon with
            If Parent.SystemUser.Password > "" Then
                ' The password is scrambled before it is placed after -E, so it never appears in
                ' plain text on the command line.
                strCmd = strCmd & " -E" & StringScrambler.Scramble(Parent.SystemUser.Password, "<SCRAMBLE_KEY>", False)
            End If
        Else
            If EnforceLaunchAssertions Then
                Throw New Exception("Property [Integrator.SystemUser.User] must be set to before launching the application.")
            End If
        End If

        'User Level - use either User Level Security or Report Maintenance Levels
        If Parent.Specifics.FeautrueSupport.UseUserLevelSecurityMode Then
            ' In user-level mode, -1 means the level was not set; values outside 1 to 5 are
            ' rejected only when assertions are enforced, and otherwise they are passed through
            ' unchecked.
            lngUserLevel = Parent.UserLevel
            If lngUserLevel <> -1 Then
                If EnforceLaunchAssertions Then
                    If Not Me.IsIn(alngUserLevelOptions, lngUserLevel) Then
                        Throw New Exception("Property [Integrator.UserLevel] must be set to a value of either 1, 2, 3, 4 or 5.")
                    End If
                End If
                ' Level 3 is appended as " -73".
                strCmd = strCmd & " -7" & lngUserLevel
            Else
                ' Without assertions an unset level simply leaves out the -7 switch.
                If EnforceLaunchAssertions Then
                    Throw New Exception("[Integrator.UserLevel] property must be set to a value of either 1, 2, 3, 4 or 5 since the bridge component indicates that User Level Security model is to be used.")
                End If
            End If
        Else
            lngUserLevel = Parent.UserLevel
            ' This check ignores EnforceLaunchAssertions, so setting a user level while the mode
            ' is off always throws, even for launches that skip the other checks.
            If lngUserLevel <> -1 Then
                Throw New Exception("The bridge component's FeautrueSupport.UseUserLevelSecurityMode property indicates that User Level Security is not to be supported however the [Integrator.UserLevel] has been set.")
            End If
        End If

        'Test what Report Maintainer Levels
        If Parent.Specifics.FeautrueSupport.UseReportMaintenanceLevels Then
            ' Only V, F and N pass when assertions are enforced; an empty level fails too, because
            ' it is not in the list.
            If EnforceLaunchAssertions Then
                If Not Me.IsIn(strReportMaintLevels, Parent.ReportMaintenanceLevel) Then
                    Throw New Exception("Property [Integrator.ReportMaintenanceLevel] must be set to a value of either V, F or N since the bridge component indicates that Report Maintenance Levels must be used.")
                End If
            End If
            ' Level "F" is appended as " -8F".
            If Parent.ReportMaintenanceLevel <> "" Then
                strCmd = strCmd & " -8" & Parent.ReportMaintenanceLevel
            End If
        Else
            ' As with user levels, setting a maintenance level while the feature is off throws
            ' regardless of assertions.
            If Parent.ReportMaintenanceLevel <> "" Then
                Throw New Exception("The bridge component's FeautrueSupport.ReportMaintenanceLevel property indicates that Report Maintenance Level's are not to be supported however the [Integrator.ReportMaintenanceLevel ] property has been set.")
            End If
        End If

        'Row Filter/Masking
        strEncRowMaskString = RowMaskString
        ' The mask string goes after -9 exactly as built by RowMaskString, for example "
        ' -9{ROWMASK:GL.ACC}{=1}".
        If strEncRowMaskString > "" Then
            strCmd = strCmd & " -9" & strEncRowMaskString
        End If

        'Establish what type of repository to use.  
        lngConnectionType = Parent.DatabaseConnectionDetails.ConnectionType

        'build up session variable commandline
        strSessionVariableCommandLine = ""
        ' The tenant and repository codes are added only when they are non-empty, and the database
        ' type only when it is above zero, so unset values leave no empty entries.
        If Parent.TenantCode > "" Then strSessionVariableCommandLine = strSessionVariableCommandLine & "{TENANT_CODE=" & Parent.TenantCode & "}"
        If Parent.RepositoryCode > "" Then strSessionVariableCommandLine = strSessionVariableCommandLine & "{REPOSCODE=" & Parent.RepositoryCode & "}"
        If lngConnectionType > 0 Then
            strSessionVariableCommandLine = strSessionVariableCommandLine & "{DBTYPE=" & lngConnectionType & "}"
        End If

        'Indicate that no password is coming in on the commandline
        If Parent.SystemUser.Password <= "" And mblnNoPasswordAutoGet = False Then
            ' Added only when there is no password and NoPasswordAutoGet has not been set to True;
            ' it is the only hint the engine gets that no -E switch is coming.
            strSessionVariableCommandLine = strSessionVariableCommandLine & "{_privatePSWDAUTOGET=1}"
        End If

        ' The four connection entries are always added, even when empty, and the password sent is
        ' PasswordToPassToCore rather than the Password used in
        ' IntegratedDatabaseConnectionString.
        strSessionVariableCommandLine = strSessionVariableCommandLine & _
            "{_privateDBSERVER=" & Parent.DatabaseConnectionDetails.Server & "}" & _
            "{_privateDBCATALOG=" & Parent.DatabaseConnectionDetails.Catalog & "}" & _
            "{_privateDBUSER=" & Parent.DatabaseConnectionDetails.UserName & "}" & _
            "{_privateDBPASSWORD=" & Parent.DatabaseConnectionDetails.PasswordToPassToCore & "}"

        If Parent.LanguageCode > "" Then strSessionVariableCommandLine = strSessionVariableCommandLine & "{_publicLANGCODE=" & Parent.LanguageCode & "}"
        If Parent.SessionVariables IsNot Nothing Then
            For Each sess In (Parent.SessionVariables.Values)
                ' A variable marked visible as a system variable gets the _public prefix and any
                ' other variable gets _private, so "Region" with value "N" becomes
                ' "{_publicRegion=N}" or "{_privateRegion=N}".
                If sess.VisibleAsSystemVariable Then
                    strSessionVariableCommandLine = strSessionVariableCommandLine & "{_public" & sess.Name & "=" & sess.Value & "}"
                Else
                    strSessionVariableCommandLine = strSessionVariableCommandLine & "{_private" & sess.Name & "=" & sess.Value & "}"
                End If
            Next
        End If

        ' The replacement covers only this block, names and values included, so the dashes of the
        ' switches already in strCmd are left as they are.
        strSessionVariableCommandLine = Replace(strSessionVariableCommandLine, "-", CMD_LINE_DASH_SUBSTITUTION)

        ' The whole block becomes one argument with no spaces added between entries, for example "
        ' -J{TENANT_CODE=T1}{_privateDBSERVER=S1}...".
        strSessionVariableCommandLine = " -J" & strSessionVariableCommandLine
        strCmd = strCmd & strSessionVariableCommandLine

        'Establish what EXE to use.  BICore.exe is the main executable that does everything.
        'Reads from Parent.CorePath.
        If OverRideCoreEXE.Length > 0 Then
            ' An override executable is looked up in the same engine folder, so only a file name,
            ' not a full path, should be passed.
            strEXE = GetEngineEXEPath & OverRideCoreEXE
        Else

            strEXE = GetEngineEXEWithPath
        End If


        ' In shell debug mode, or when the caller asks for it, the command is shown in an input
        ' box; an empty answer, from Cancel or from clearing the text, stops the launch and the
        ' function returns 0.
        If Parent.DebugSettings.ShellDebugMode Or ShowCommand Then
            If InputBox(strCmd, strEXE & " " & strCmd, strCmd) = "" Then
                blnHadAnError = True
            End If
        End If

        If Not blnHadAnError Then

            ' The existence check also applies when the command is only being built, so
            ' LaunchCommand and the encrypted-command method throw if the engine is not installed.
            If IO.File.Exists(strEXE) Then

                'Record the Launch Command
                mstrLastLaunchCommand = strEXE & "<D3L!M!T3R>" & strCmd

                ' When only the command is wanted, nothing is started and the function returns 0.
                If Not DontLaunchJustGetCommand Then

                    Dim p As System.Diagnostics.Process

                    ' When elevated, the process returned is the helper's, so the id and the wait
                    ' below refer to the helper and not to the engine it starts.
                    If ElevateProcessToAdmin Then
                        p = Me.ShellProcessElevated(strEXE, strCmd)
                    Else
                        p = System.Diagnostics.Process.Start(strEXE, strCmd)
                    End If

                    If Not p Is Nothing Then
                        intProcId = p.Id
                        If WaitUntilComplete Then
                            ' The wait polls once a second until the process exits and blocks the
                            ' caller for the whole run; this is how EnsureMetaDataExists waits for
                            ' the repository file.
                            Do While Not p.HasExited
                                p.WaitForExit(1000)
                            Loop
                        End If
                    End If

                    p = Nothing

                End If

                ' The result is 0 when nothing was started or when the elevation helper returned
                ' no process.
                Return intProcId
            Else
                Throw New Exception(strEXE & " cannot be found. Please make sure it is installed on this workstation.")
            End If
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' The field name must contain a dot, as in "GL.ACCOUNT"; both lists grow together so that item
    ''' n of one always matches item n of the other.
    ''' </summary>
    Public Sub AddRowMask(FieldName As String, Condition As String) Implements Interfaces.IEnforceRowMasks.AddRowMask
        If FieldName.Contains(".") Then
            marrRowMaskField.Add(FieldName)
            marrRowMaskCondition.Add(Condition)
        Else
            Throw New Exception(String.Format("The FieldName {0} is not in in the Row Filter Condition : {1}", FieldName, Condition))
        End If
    End Sub

    ''' <summary>
    ''' Creates the string that will be passed into BiCore.exe.  Stuff like {ROWMASK:GL_TRANS.ACCOUNT} {CONTAINS 23502}
    ''' </summary>
    Private ReadOnly Property RowMaskString() As String
        Get
            ' With fields "GL.ACC" and "GL.DEPT" and conditions "=1" and "=2", the result is
            ' "{ROWMASK:GL.ACC}{=1}~~{ROWMASK:GL.DEPT}{=2}", so "~~" separates the masks and never
            ' appears before the first one.
            If marrRowMaskField.Count > 0 Then
                Dim stnFieldObj As Object
                Dim stnConditionobj As Object
                Dim strRowFilterCriteria As String = ""

                ' Both lists are read by the same index, which relies on AddRowMask being the only
                ' place that fills them.
                For dblCount As Long = 0 To marrRowMaskField.Count - 1
                    stnFieldObj = marrRowMaskField.Item(dblCount)
                    stnConditionobj = marrRowMaskCondition.Item(dblCount)
                    Dim strBool As String = ""
                    If Not dblCount = 0 Then
                        strBool = "~~"
                    End If
                    strRowFilterCriteria = strRowFilterCriteria & strBool & "{ROWMASK:" & stnFieldObj.ToString & "}{" & stnConditionobj.ToString & "}"
                Next

                Return strRowFilterCriteria
            Else
                Return ""
            End If

        End Get
    End Property

    ''' <summary>
    ''' Creates the repository file when it is missing by running the engine with NOACTION and
    ''' waiting for it to exit; this goes straight to LaunchBICore, since ShellBIModule would call
    ''' back into this method through CreateRequiredIntegratedEntities.
    ''' </summary>
    Public Sub EnsureMetaDataExists()

        ' The file is checked a second time after the run, so an engine that exits without
        ' creating it leads to the exception rather than a silent return.
        If Not IO.File.Exists(Parent.Specifics.Repository.Path & "\evdavia.svd") Then
            LaunchBICore(ModuleCode:="NOACTION", WaitUntilComplete:=True, EnforceLaunchAssertions:=False)
            If Not IO.File.Exists(Parent.Specifics.Repository.Path & "\evdavia.svd") Then
                Throw New Exception("Metadata " & Parent.Specifics.Repository.Path & "\evdavia.svd could not be created")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Launches the browser pointing to the data dictionary
    ''' </summary>
    Public Function LaunchDataDictionary() As Integer Implements Interfaces.ILauncher.LaunchDataDictionary
        ' The link is handed to the shell to open, and the function has no Return, so callers
        ' always get 0.
        If Parent.Specifics.WhiteLabelling.DataDictionaryLink > "" Then _
            Process.Start(Parent.Specifics.WhiteLabelling.DataDictionaryLink)

    End Function

    Public Function LaunchSecurityManager(ByVal BypassSecurityAdmiPassword As Boolean) As Integer Implements Interfaces.ILauncher.LaunchSecurityManager
        ' The overloads without the extra flags pass False for adding users and changing
        ' passwords.
        Return LaunchSecurityManager(BypassSecurityAdmiPassword, False, False)
    End Function

    Public Function LaunchSecurityManager() As Integer Implements Interfaces.ILauncher.LaunchSecurityManager
        Return LaunchSecurityManager(False, False, False)
    End Function

    ''' <summary>
    ''' The app code is changed only for this call and set back to "BICORE" in the Finally block, so
    ''' it is restored even when the launch throws.
    ''' </summary>
    Public Function LaunchSecurityManager(ByVal BypassSecurityAdmiPassword As Boolean, AllowAddUsers As Boolean, AllowChangePasswords As Boolean, AppCode As String) As Integer
        Me.AppCode = AppCode
        Try
            Return LaunchSecurityManager(BypassSecurityAdmiPassword, AllowAddUsers, AllowChangePasswords)
        Finally
            Me.AppCode = "BICORE"
        End Try
    End Function

    ''' <summary>
    ''' This overload does the work: it passes connection strings to Licensing, syncs the users,
    ''' asks AppEvents, makes sure the repository and tables exist, and then starts the security
    ''' manager with quoted "-NAME=value" arguments.
    ''' </summary>
    Public Function LaunchSecurityManager(ByVal BypassSecurityAdmiPassword As Boolean, AllowAddUsers As Boolean, AllowChangePasswords As Boolean) As Integer Implements Interfaces.ILauncher.LaunchSecurityManager

        If Parent.Specifics.FeautrueSupport.SecurityManager Then

            ' Any failure while handing the connection strings to Licensing is swallowed, so it
            ' never blocks the launch.
            Try
                If Parent.Specifics.Licensing IsNot Nothing AndAlso Parent.Specifics.Licensing.UsesEvdaviaLicensing Then
                    Parent.Specifics.Licensing.RepositoryConnectionString = RepositoryConnectionString
                    Parent.Specifics.Licensing.IntegratedDBConnectionString = IntegratedDatabaseConnectionString
                End If
            Catch ex As Exception
            End Try

            'Synchronise the system users with the repository
            If IO.File.Exists(Parent.Specifics.Repository.Path & "\evdavia.svd") Then
                ' The user sync runs only when the repository file already exists, which means it
                ' is skipped on the first run, before EnsureMetaDataExists has created that file.
                Dim strUsers As String() = Parent.Specifics.Licensing.SystemUserList()
                If strUsers IsNot Nothing Then
                    Parent.SyncUsers(strUsers, Nothing, "", Parent.TenantCode)
                End If
            End If

            ' A declined event returns 0, and in that case the user sync above has already run.
            If Parent.Specifics.AppEvents.BeforeSecurityManagerLaunch(False, _ConnectionString(), IntegratedDatabaseConnectionString) = ContinuationAction.Continue Then

                EnsureMetaDataExists()
                CreateRequiredIntegratedEntities()

                Dim strEXEFile As String
                ' With repository path "C:\R", app "BICORE" and tenant "T1", the arguments begin
                ' "\"-REPOS=C:\R\evdavia.svd\" \"-APP=BICORE\" \"-TENANTCODE=T1\"".
                Dim strArgs As String = """-REPOS=" & Parent.Specifics.Repository.Path & "\evdavia.svd"""

                strArgs = strArgs & " ""-APP=" & AppCode & """"
                If Parent.TenantCode > "" Then
                    strArgs = strArgs & " ""-TENANTCODE=" & Parent.TenantCode & """"
                End If
                If Parent.LanguageCode > "" Then
                    strArgs = strArgs & " ""-CULTURE=" & Parent.LanguageCode & """"
                End If
                If BypassSecurityAdmiPassword Then
                    strArgs &= " ""-BYPASSLOGON=1"""
                End If
                If AllowAddUsers Then
                    strArgs &= " ""-ADDUSERS=1"""
                End If
                If AllowChangePasswords Then
                    strArgs &= " ""-CHNGPSWD=1"""
                End If
                ' A title is added only when OverrideSecurityManagerTitle has been set to a
                ' non-empty value.
                If mstrOverrideSecurityManagerTitle.Length > 0 Then
                    strArgs = strArgs & " ""-TITLE=" & mstrOverrideSecurityManagerTitle & """"
                End If

                ' The security manager lives in an SM subfolder of the engine folder and is
                ' started directly, not through LaunchBICore, so none of the engine switches apply
                ' to it.
                strEXEFile = IO.Path.Combine(GetEngineEXEPath, "SM", "EldaTra.exe")

                If IO.File.Exists(strEXEFile) Then
                    Return Process.Start(strEXEFile, strArgs).Id
                Else
                    Throw New Exception(strEXEFile & " cannot be found. Please make sure it is installed.")
                End If
            End If
        Else
            Throw New Exception("Security Manager is not supported by " & Parent.Specifics.WhiteLabelling.ProductName)
        End If

    End Function

    Public Function LaunchSecurityManager(ByVal BypassSecurityAdmiPassword As Boolean, AllowAddUsers As Boolean) As Integer
        Return LaunchSecurityManager(BypassSecurityAdmiPassword, AllowAddUsers, False)
    End Function


    ''' <summary>
    ''' Starts the tenant viewer from the TV subfolder of the engine folder, with the full
    ''' repository file path as its only argument.
    ''' </summary>
    Public Function LaunchTenantViewer() As Integer Implements Interfaces.ILauncher.LaunchTenantViewer

        If Parent.Specifics.FeautrueSupport.Tenanting Then

            Dim strRepos As String
            Dim strEXEFile As String

            ' Path.Combine adds the separator, unlike the concatenation used elsewhere for the
            ' same file.
            strRepos = IO.Path.Combine(Parent.Specifics.Repository.Path, "evdavia.svd")

            strEXEFile = IO.Path.Combine(GetEngineEXEPath, "TV", "GarbeFen.exe")

            If IO.File.Exists(strEXEFile) Then
                'Launch the Tenant Viewer passing in the path to the metabase.
                Return Process.Start(strEXEFile, strRepos).Id
            Else
                Throw New Exception(strEXEFile & " cannot be found. Please make sure it is installed.")
            End If
        Else
            Throw New Exception("Tenanting is not supported by " & Parent.Specifics.WhiteLabelling.ProductName)
        End If
    End Function

    ''' <summary>
    ''' An ODBC connection string from AppPath wins whenever it is not Nothing; otherwise a Jet OLE
    ''' DB string pointing at the repository file is built, with its password filled in.
    ''' </summary>
    Private Function _ConnectionString() As String
        If AppPath.RepositoryODBCConnectionString(Parent.Specifics.Repository.Path) IsNot Nothing Then Return AppPath.RepositoryODBCConnectionString(Parent.Specifics.Repository.Path)
        Return ("Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "Data Source=" & Parent.Specifics.Repository.Path & "\evdavia.svd;" & _
            "Jet OLEDB:Database Password=@@SVD_PASSWORD@@;").Replace("@@SVD_PASSWORD@@", "<SVD_PASSWORD>")

    End Function

    ''' <summary>
    ''' Exposes the same repository connection string that is passed to every AppEvents hook.
    ''' </summary>
    Public ReadOnly Property RepositoryConnectionString() As String Implements Interfaces.ILauncher.RepositoryConnectionString
        Get
            Return _ConnectionString()
        End Get
    End Property

    ''' <summary>
    ''' Runs the resource dump with the language code joined straight onto the module code, for
    ''' example "DUMPRESEN", without assertions and without waiting.
    ''' </summary>
    Friend Sub DumpResources(LangCode As String)
        ShellBIModule("DUMPRES" & LangCode, False, False)
    End Sub

    ''' <summary>
    ''' Runs the trial-reset module without assertions, so it works before a user or security levels
    ''' are set.
    ''' </summary>
    Public Sub ResetTrial() Implements Interfaces.ILauncher.ResetTrial
        ShellBIModule("KILLTIMEBOMB", False, False)
    End Sub

    Public Function LaunchReportRequest(RequestID As Long) As Integer Implements ILauncher.LaunchReportRequest
        ' Both request launches check the Request Server licence and run the request assertions
        ' against the repository before building the command.
        If Parent.Specifics.Licensing.RequestServerLicensed Then
            Assertions.RequestAssertions(_ConnectionString(), RequestID)
            ' The fourth argument sets ShowCommand, so this attended launch always shows the
            ' command in an input box first, and clearing or cancelling it returns 0 with nothing
            ' started.
            Return ShellBIModule("-RQ" & RequestID.ToString, False, True, True)
        Else
            Throw New Exception("Request Server is not licensed")
        End If
    End Function

    Public Function LaunchReportRequestUnattended(RequestID As Long) As Integer Implements ILauncher.LaunchReportRequestUnattended
        If Parent.Specifics.Licensing.RequestServerLicensed Then
            Assertions.RequestAssertions(_ConnectionString(), RequestID)
            Return ShellBIModule("-RQU" & RequestID.ToString, False, True)
        Else
            Throw New Exception("Request Server is not licensed")
        End If
    End Function

    ''' <summary>
    ''' Builds the unattended request command without launching it and returns it encrypted; unlike
    ''' the two launch methods, it does not check the Request Server licence.
    ''' </summary>
    Public Function GetCommandEncrypted_LaunchReportRequestUnattended(RequestID As Long) As String Implements ILauncher.GetCommandEncrypted_LaunchReportRequestUnattended
        Dim Blow As clsBlowfish
        Dim Encrypted As String

        Assertions.RequestAssertions(_ConnectionString(), RequestID)

        ' The fifth argument means the command is only built; the result is read from
        ' mstrLastLaunchCommand, which holds the executable and the arguments joined by the
        ' delimiter.
        ShellBIModule("-RQU" & RequestID.ToString, False, True, False, True)
        Blow = New clsBlowfish
        ' The encryption runs on the stored launch command, executable path included.
        Encrypted = Blow.EncryptString(mstrLastLaunchCommand, COMMAND_ENCRYPT_KEY, False, 10)

        Return Encrypted
    End Function

    ''' <summary>
    ''' For each entity definition whose table is missing from the integrated database, runs that
    ''' entity's creation script; existing tables are left alone.
    ''' </summary>
    Private Sub CreateRequiredIntegratedEntities()
        Dim strEntityName As String = ""
        Dim strIntegratedConnectionString As String

        Try

            ' Nothing happens when no entity requirement is set or when Required is False.
            If Not Parent.Specifics.FeautrueSupport.RequireIntegratedEntities Is Nothing Then
                With Parent.Specifics.FeautrueSupport.RequireIntegratedEntities

                    ' The repository must exist first, because the integrated connection string is
                    ' built from a template stored in it.
                    If .Required Then

                        'Pre-Requisite Repository Must Exist In Advance
                        EnsureMetaDataExists()

                        strIntegratedConnectionString = IntegratedDatabaseConnectionString


                        If .EntityDefinitions IsNot Nothing Then
                            For Each entitySpecifier As IEntitySpecifier In .EntityDefinitions.Values
                                strEntityName = entitySpecifier.Name
                                ' Each table check opens and closes its own connection.
                                If Not DoesIntegratedDBTableExist(strEntityName, strIntegratedConnectionString) Then
                                    ExecuteScriptAgainstIntegratedDB(entitySpecifier.CreationScript, strIntegratedConnectionString)
                                End If
                            Next
                        End If
                    End If
                End With
            End If

        Catch ex As Exception
            ' Any failure is rethrown with the name of the entity being handled, which is still
            ' empty if the failure came before the loop started.
            Throw New Exception(String.Format(System.Text.RegularExpressions.Regex.Unescape(My.Resources.ExceptionCreatingDBEntities), strEntityName, ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the connection template for the current connection type in the repository's
    ''' connection_type table and fills in its placeholders; it returns an empty string when the
    ''' repository file is missing or the lookup gives nothing.
    ''' </summary>
    Public ReadOnly Property IntegratedDatabaseConnectionString() As String Implements Interfaces.ILauncher.IntegratedDatabaseConnectionString
        Get

            Dim strIntegratedConnectionString As String = ""
            Dim cd As CData

            ' The repository connection is closed in Finally, even when the query fails.
            If IO.File.Exists(Parent.Specifics.Repository.Path & "\evdavia.svd") Then
                cd = New CData(_ConnectionString())

                Try
                    'Derive the Integrated Connection String
                    strIntegratedConnectionString = CStr(cd.ExecuteScalar("SELECT format FROM connection_type WHERE id = " & CType(Parent.DatabaseConnectionDetails.ConnectionType, Integer).ToString))
                Finally
                    cd.DisConnect()
                End Try

                If strIntegratedConnectionString > "" Then
                    ' Template "Server=%SERVER%;Database=%CAT%" with server "S1" and catalog "C1"
                    ' gives "Server=S1;Database=C1".
                    strIntegratedConnectionString = strIntegratedConnectionString.Replace("%SERVER%", Parent.DatabaseConnectionDetails.Server)
                    strIntegratedConnectionString = strIntegratedConnectionString.Replace("%CAT%", Parent.DatabaseConnectionDetails.Catalog)
                    strIntegratedConnectionString = strIntegratedConnectionString.Replace("%UID%", Parent.DatabaseConnectionDetails.UserName)
                    strIntegratedConnectionString = strIntegratedConnectionString.Replace("%PWD%", Parent.DatabaseConnectionDetails.Password)
                End If
            End If

            Return strIntegratedConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Returns True after opening and closing a connection; on any failure it returns False and
    ''' puts the error text in ConnectErrorMessage.
    ''' </summary>
    Public Function TestIntegratedDatabaseConnect(ByRef ConnectErrorMessage As String) As Boolean Implements Interfaces.ILauncher.TestIntegratedDatabaseConnect
        EnsureMetaDataExists()
        Try
            ' EnsureMetaDataExists runs before the Try, so a failure to create the repository
            ' throws to the caller instead of being reported through ConnectErrorMessage.
            If Me.Parent.DatabaseConnectionDetails Is Nothing Then Throw New Exception("Integrator.DatabaseConnectionDetails not set")
            ' An empty connection string, as returned when the lookup finds nothing, fails here
            ' and is reported as a connection error.
            With New CData(Me.IntegratedDatabaseConnectionString).Connection
                .Open()
                If Not .State = ConnectionState.Closed Then .Close()
            End With
            Return True
        Catch ex As Exception
            ConnectErrorMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Checks whether a Company Code and User Code is valid.
    ''' </summary>
    Public Function ValidateConnectDetails(Server As String, Catalog As String, User As String, Password As String) As ContinuationAction Implements Interfaces.ILauncher.ValidateConnectDetails
        ' The repository is made sure to exist before the check is handed to the AppEvents hook,
        ' whose answer is returned unchanged.
        EnsureMetaDataExists()
        Return Parent.Specifics.AppEvents.ValidateConnectDetails(Server, Catalog, User, Password)
    End Function


    ''' <summary>
    ''' Opens a short-lived connection only to ask whether the named table exists.
    ''' </summary>
    Private Function DoesIntegratedDBTableExist(TableName As String, ConnectionString As String) As Boolean
        Dim blnExists As Boolean
        Dim cd As CData

        cd = New CData(ConnectionString)

        'Check whether the table exists
        blnExists = cd.TableExists(TableName)

        cd.DisConnect()

        Return blnExists

    End Function

    ''' <summary>
    ''' Checks whether user security is enabled/turn on in the master table of the repository
    ''' </summary>
    Friend ReadOnly Property IsSecurityOn() As Boolean
        Get
            ' Security counts as on when any row of the master table has a non-zero security_on,
            ' since the query takes MAX(ABS(security_on)); an empty result counts as off.
            Dim cd As CData
            Dim objSecurity As Object = Nothing
            Dim blnSecurityOn As Boolean

            cd = New CData(_ConnectionString())

            With cd
                objSecurity = cd.ExecuteScalar("SELECT MAX(ABS(security_on)) FROM master;")
            End With

            If objSecurity Is Nothing Then
                blnSecurityOn = False
            Else
                blnSecurityOn = objSecurity > 0
            End If

            cd.DisConnect()

            Return blnSecurityOn

        End Get
    End Property

    ''' <summary>
    ''' Runs the whole creation script as one transaction, and the connection is closed in Finally
    ''' even when the script fails.
    ''' </summary>
    Private Function ExecuteScriptAgainstIntegratedDB(ByVal SQL As String, ByVal ConnectionString As String) As Boolean
        Dim cd As CData

        'Create Connection
        cd = New CData(ConnectionString)

        Try
            'Execute The Create Script
            cd.ExecTransaction(SQL)
        Finally
            cd.DisConnect()
        End Try

    End Function

    ''' <summary>
    ''' Starts the elevation helper with the quoted target path followed by the same arguments, so
    ''' "C:\Core\x.exe" with " -Iann" becomes "\"C:\Core\x.exe\"  -Iann".
    ''' </summary>
    Public Function ShellProcessElevated(strEXEPath As String, strCmd As String) As Process
        '* Launch the PLELEVATE.EXE passing in the command line

        Dim strEXE As String
        Dim info As ProcessStartInfo
        Dim proc As Process
        strEXE = GetPLELEVATEEXEWithPath
        info = New ProcessStartInfo(strEXE, """" & strEXEPath & """ " & strCmd)

        ' A Win32 error with native code 1223 returns Nothing instead of throwing, which
        ' LaunchBICore then treats as no process, with a process id of 0; every other error is
        ' rethrown.
        Try
            proc = Process.Start(info)
        Catch ex As Win32Exception
            If Not ex.NativeErrorCode = 1223 Then
                Throw ex
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return proc

    End Function

    ''' <summary>
    ''' Backing field for Parent.
    ''' </summary>
    Private moParent As Integrator

    ''' <summary>
    ''' Parallel lists of row-mask fields and conditions, filled only by AddRowMask and read by
    ''' RowMaskString.
    ''' </summary>
    Private marrRowMaskField As New ArrayList
    Private marrRowMaskCondition As New ArrayList
    Private mstrLastLaunchCommand As String

    ''' <summary>
    ''' When set to True, stops the password auto-get flag from being added to the -J block when no
    ''' password is set.
    ''' </summary>
    Private mblnNoPasswordAutoGet As Boolean = False
    Public WriteOnly Property NoPasswordAutoGet() As Boolean
        Set(value As Boolean)
            mblnNoPasswordAutoGet = value
        End Set
    End Property


    ''' <summary>
    ''' Optional title passed to the security manager as -TITLE; the empty default leaves the switch
    ''' out.
    ''' </summary>
    Public Property OverrideSecurityManagerTitle() As String
        Get
            Return mstrOverrideSecurityManagerTitle
        End Get
        Set(ByVal Value As String)
            mstrOverrideSecurityManagerTitle = Value
        End Set
    End Property
    Private mstrOverrideSecurityManagerTitle As String = ""


    Const ENGINE_EXE As String = "BICore"


    ''' <summary>
    ''' Uses Array.IndexOf, which returns one less than the lower bound when nothing is found; so 6
    ''' in {1,2,3,4,5} gives -1, which equals 0 - 1, and the result is False, while a non-array
    ''' always gives False.
    ''' </summary>
    Private Function IsIn(ByRef ArrayObject As Object, ByRef ElementObject As Object) As Boolean
        If Not IsArray(ArrayObject) Then
            Return False
        Else
            If Array.IndexOf(ArrayObject, ElementObject) = LBound(ArrayObject) - 1 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' App code sent to the security manager as -APP; only the four-argument LaunchSecurityManager
    ''' changes it, and only for that one call.
    ''' </summary>
    Private AppCode As String = "BICORE"

    ''' <summary>
    ''' Returns the delimiter-joined executable and arguments for any module code without starting
    ''' it, with assertions off.
    ''' </summary>
    Public Function LaunchCommand(Modulecode As String) As String Implements ILauncher.LaunchCommand
        ShellBIModule(Modulecode, False, False, DontLaunchJustGetCommand:=True)
        Return mstrLastLaunchCommand
    End Function

    ''' <summary>
    ''' Public entry point for any module code; it goes through ShellBIModule, so the integrated
    ''' tables are checked first, and it never shows the command.
    ''' </summary>
    Public Function LaunchModule(ModuleCode As String, WaitUntilComplete As Boolean, EnforceLaunchAssertions As Boolean, Optional ElevateProcessToAdmin As Boolean = False, Optional OverrideCoreEXE As String = "") As Long Implements ILauncher.LaunchModule
        Return ShellBIModule(ModuleCode, WaitUntilComplete, EnforceLaunchAssertions, ElevateProcessToAdmin:=ElevateProcessToAdmin, OverRideCoreEXE:=OverrideCoreEXE)
    End Function

End Class
