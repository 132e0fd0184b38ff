' Launches external data-warehouse tools with a connection string, moves the software-update
' repository and the cube folder to shared locations, and supplies UI helpers for progress, splash
' control, message boxes and error display. Each tool launcher starts with
' GetConnectionStringForTool, which seeks the given connection or prompts the user to pick one,
' checks the SeeSolutionConnections permission and returns the string. An empty string stops the
' launch. Locations are shared through GSesh session items and persisted with GAPP.SaveSetting.
' Before a message box appears, any splash or report-initialisation screen held by GIntegrator is
' closed or hidden so it cannot cover the dialog.
Imports ADODB
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Reflection
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Linq
Imports PLLIB
Imports PLSERIAL

Partial Module modMain
#Region "DATES"

#End Region

    ''' <summary>
    ''' Reports progress to two independent targets: the late-bound GUI object when one is supplied,
    ''' and the simple progress screen when ShowProgressScreenWhenWorking is set. Either, both or
    ''' neither may run.
    ''' </summary>
    Public Sub SetProgress(value As Integer, Max As Integer, Min As Integer, Title As String, YieldEvents As Boolean, ByRef oGUI As Object, ShowProgressScreenWhenWorking As Boolean)

        If Not oGUI Is Nothing Then
            oGUI.Progress(value, Max, Min, Title)
        End If

        If ShowProgressScreenWhenWorking Then
            ShowSimpleProgress(value, Max, Min, Title, False)
        End If

    End Sub

    Private Function GetDateDimEXEPath() As String

        ' The executable is located in a DD subfolder of the running application's folder.
        GetDateDimEXEPath = WrapPath(My.Application.Info.DirectoryPath) & "DD\DateDim.exe"

    End Function

    Public Sub LaunchDateDimTool(Optional ConnectionID As Integer = -1, Optional DateDimTableName As String = "")

        ' The command-line exe is used when it exists, and always for AllarixBI and BICore;
        ' otherwise the registered COM component is tried.
        If DoesFileExist(GetDateDimEXEPath, False) Or IsAllarixBI() Or IsBICore() Then

            LaunchDateDimToolCommandLine(ConnectionID, DateDimTableName)

        Else

            AssertDotNet2OrGreaterInstalled()

            Dim sCon As String = GetConnectionStringForTool(ConnectionID)

            If sCon > "" Then

                If IsComponentRegistered("DateDimensionBuilder.ALDateDimensionModeller", "") Then

                    Dim oDateDim As Object = CreateObject("DateDimensionBuilder.ALDateDimensionModeller")

                    ' A failed Version read comes back as "0", so the table name and Pervasive
                    ' mode are only set on components that report a version. The comparison is
                    ' between strings, so "1.2" > "0" is true. Show runs whether or not the
                    ' version check passes.
                    If GetDateDimToolVersion(oDateDim) > "0" Then

                        If DateDimTableName = "" Then
                            ' Pervasive connections always use the fixed table ixmerix_date_dim;
                            ' others use the session's required name.
                            If InStr(sCon, "Pervasive") > 0 Then
                                DateDimTableName = "ixmerix_date_dim"
                            Else
                                DateDimTableName = GSesh.Item("DateDimTableRequiredName")
                            End If
                        End If

                        oDateDim.DateDimTableName = DateDimTableName
                        ' Pervasive mode is chosen by whether the connection string contains the
                        ' text "Pervasive", the same test used to pick the table name.
                        oDateDim.PervasiveMode = IIf(InStr(sCon, "Pervasive") > 0, True, False)

                    End If

                    oDateDim.Show(sCon)
                    oDateDim = Nothing
                Else

                    ' Raised with a description of the missing library when the ProgID is not
                    ' registered, so nothing is created.
                    GLOB.AXLentAdmin.Errors.Item("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe(New Object() {"DateDimensionBuilder.dll (Date Dimension Creation Tool)"})

                End If
            End If
        End If

    End Sub

    Public Sub LaunchDateDimToolCommandLine(Optional ConnectionID As Integer = -1, Optional DateDimTableName As String = "")

        AssertDotNet2OrGreaterInstalled()

        Dim sPath As String = GetDateDimEXEPath()

        If DoesFileExist(sPath, True) Then

            Dim sConnectionString As String = GetConnectionStringForTool(ConnectionID)

            ' Returns quietly when no connection string came back, for example when the user
            ' cancelled the selection.
            If Len(sConnectionString) = 0 Then Exit Sub

            Dim sDateDimTableName As String
            If DateDimTableName = "" Then
                If InStr(sConnectionString, "Pervasive") > 0 Then
                    sDateDimTableName = "ixmerix_date_dim"
                Else
                    sDateDimTableName = GSesh.Item("DateDimTableRequiredName")
                End If
            Else
                sDateDimTableName = DateDimTableName
            End If

            ' The Pervasive flag is passed on the command line as 1 or 0 rather than as a Boolean.
            Dim iUsePervasive As Integer = IIf(InStr(sConnectionString, "Pervasive") > 0, 1, 0)

            ' Each argument is a -1, -2 or -3 prefix joined directly to its value and wrapped in
            ' quotes. For a Pervasive connection with no table name given, the second and third
            ' arguments are "-21" and "-3" followed by the fixed Pervasive table name.
            ShellAndWait(WrapCommandArg(sPath, """") & " " & WrapCommandArg("-1" & sConnectionString, """") & " " & WrapCommandArg("-2" & iUsePervasive, """") & " " & WrapCommandArg("-3" & sDateDimTableName, """"), AppWinStyle.NormalFocus)

        End If

    End Sub

    Private Function GetDateDimToolVersion(ByRef DateDimTool As Object) As String

        ' Errors are swallowed so that a component without a Version member yields "0" instead of
        ' failing the launch.
        On Error Resume Next

        GetDateDimToolVersion = DateDimTool.Version

        If Err.Number <> 0 Then

            GetDateDimToolVersion = "0"
            Err.Clear()

        End If
    End Function

    Public Sub LaunchWarehouseMappingTool(Optional ConnectionID As Integer = -1)

        AssertDotNet2OrGreaterInstalled()

        Dim sCon As String = GetConnectionStringForTool(ConnectionID)

        If sCon > "" Then

            If IsComponentRegistered("AlWareHouse.MappingTool", "") Then

                Dim oMap As Object = CreateObject("AlWareHouse.MappingTool")
                oMap.Show(sCon, "Warehouse")
                oMap = Nothing

            Else

                GLOB.AXLentAdmin.Errors.Item("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe(New Object() {"AlWareHouse.dll (Evdavia Warehouse Account Mapping Tool)"})

            End If
        End If

    End Sub

    Public Sub LaunchWarehouseToolBox(Optional ConnectionID As Integer = -1)

        AssertDotNet2OrGreaterInstalled()

        Dim sCon As String = GetConnectionStringForTool(ConnectionID)

        If sCon > "" Then

            If IsComponentRegistered("AlWareHouse.Toolbox", "") Then
                Dim oToolbox As Object = CreateObject("AlWareHouse.Toolbox")

                ' The toolbox is told this executable's assembly name and folder before Launch is
                ' called.
                oToolbox.CoreEngineEXE = My.Application.Info.AssemblyName
                oToolbox.CoreAppPath = WrapPath(My.Application.Info.DirectoryPath)


                ' Two connection strings are passed: the one the user selected and the one
                ' returned by SVDConn("").
                oToolbox.Launch(sCon, SVDConn(""), 1)
                oToolbox = Nothing
            Else
                GLOB.AXLentAdmin.Errors.Item("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe(New Object() {"AlWareHouse.dll (Evdavia Warehouse Toolbox)"})
            End If
        End If

    End Sub

    ''' <summary>
    ''' Produces the connection string for a tool. A positive ConnectionID is used directly;
    ''' otherwise the user chooses from the supported connection types. The permission check runs in
    ''' both paths before the string is returned.
    ''' </summary>
    Private Function GetConnectionStringForTool(Optional ConnectionID As Integer = -1) As String

        Dim oCon As IBrowsable = New CXLentCon

        oCon.Refresh()

        ' Only positive IDs are treated as given, so both 0 and the default -1 lead to the
        ' selection prompt.
        If ConnectionID > 0 Then

            oCon.SSeek(ConnectionID)
            XCast.CastIPermissionCheck(oCon).AssertPermissionCheck(New Object() {eSecuredActions.SeeSolutionConnections}, -1)

        Else

            ' Restricts the browsable rows to four SQL Server, ODBC/Pervasive and SqlClient
            ' connection types, so only connections these tools can use are offered.
            oCon.RawData.Filter = " connection_type_id = " & eConnectionTypes.Lookup_ixsaNix_SQLSERVER_OLEDB_10_0 & " OR connection_type_id = " & eConnectionTypes.Lookup_ixsaNix_ODBC_Declared_SQL_and_Pervasive_connections & " OR connection_type_id = " & eConnectionTypes.Lookup_ixsaNix_SQLSERVER_9_OLEDB_Declared_SQL_Connections & " OR connection_type_id = " & eConnectionTypes.Lookup_ixsaNix_SQLSERVER_NET_SqlClient & ""

            ' Raised before the prompt when the filter leaves no rows, so the user never sees an
            ' empty list.
            If oCon.RawData.RecordCount = 0 Then GLOB.AXLentAdmin.Errors.Item("NO_SQL_SERVER_OR_PERVASIVE_CONNECTIONS_DEFINED_FOR_DATE_DIM_TOOL").RaiseMe()

            Dim res = UserSelectMultiple(oCon, True, modPLGUI.enumSelectMode.eSelect, "Select Connection", , , , , , , "[Null]", , , , , "Name")

            If IsArray(res) Then

                ' Only the first element of the returned array is used, even if several rows were
                ' chosen.
                res = res(LBound(res))

                oCon.SSeek(res)
                XCast.CastIPermissionCheck(oCon).AssertPermissionCheck(New Object() {eSecuredActions.SeeSolutionConnections}, -1)
                ' When the selection is not an array, ConnectionID keeps its original non-positive
                ' value and is still passed to GetConnectionString below.
                ConnectionID = res

            End If
        End If
        oCon = Nothing

        GetConnectionStringForTool = GetConnectionString(ConnectionID)

    End Function

    ''' <summary>
    ''' Copies the current update repository into a new folder and makes that folder the update
    ''' source. The folder comes from UpdatePath, or from a prompt when UpdatePath is empty.
    ''' </summary>
    Public Sub CentraliseSoftUpdates(Optional ByVal UpdatePath As String = "", Optional ByVal IgnoreErrors As Boolean = False)


        ' With IgnoreErrors set, any error jumps to trap and the sub simply ends, leaving earlier
        ' steps applied.
        If IgnoreErrors Then On Error GoTo trap

        Dim sAns As Object
        Dim ConstupdateDirectory As String = GSesh.Item("UpdateRepositoryPath")
        Dim updateDirectory As String

        If UpdatePath = "" Then
            ' user must define where to install updates.  An update is usually too large to download from the web so most users will probably set it to a shared network path.
            sAns = UserSelectMultiple(Nothing, False, modPLGUI.enumSelectMode.eSaveAs, GLOB.AXLentAdmin.GetLabel("SEL_SOFT_UPDATE_PATH", Nothing), , , , , ConstupdateDirectory, , "[Null]", GLOB.AXLentAdmin.GetLabel("PROMPT_SEL_SOFT_UPDATE_PATH", Nothing))

            If IsArray(sAns) Then
                updateDirectory = sAns(0)
            Else
                updateDirectory = ""
            End If

        Else

            updateDirectory = WrapPath(UpdatePath)

        End If

        ' Both paths go through PathToUNC and are upper-cased, so a difference in letter case
        ' alone does not count as a new location. In that case nothing is copied or saved.
        If UCase(PathToUNC(ConstupdateDirectory)) = UCase(PathToUNC(updateDirectory)) Then Exit Sub

        If Not Dir(updateDirectory, FileAttribute.Directory) > "" Then CreateFolder(updateDirectory)

        If updateDirectory > "" Then
            If Dir(updateDirectory, FileAttribute.Directory) > "" Then

                updateDirectory = WrapPath(updateDirectory)

                ' Files are copied before the settings change, so the new location already holds
                ' the repository contents when it becomes the update source.
                CopyFilesToFolder(ConstupdateDirectory, "*.*", updateDirectory, True, -1)

                ' LibPath points to the new folder and Config to the PLUPDATE.INI inside it. The
                ' session item is updated afterwards, so later calls compare against the new
                ' location.
                GAPP.SaveSetting("LibPath", updateDirectory, "Update")
                GAPP.SaveSetting("Config", updateDirectory & "PLUPDATE.INI", "Update")

                'Set update location as the repository
                GSesh.Item("UpdateRepositoryPath") = updateDirectory
            Else
                ' Reached when the folder still does not exist after the attempt to create it.
                GLOB.AXLentAdmin.Errors.Item("FOLDER_DOES_NOT_EXIST").RaiseMe()
            End If
        End If
        Exit Sub

trap:

    End Sub

    Public Sub CentraliseSoftwareUpdatesToServerPathIfNetworkLocation()

        ' Runs only when ServerPath is a network folder and the product uses the update system.
        ' Updates go to a fixed subfolder of the server path, and errors are ignored.
        If IsNetworkFolder(GSesh.Item("ServerPath")) Then
            If ProductUsesEvdaviaUpdateSystem() Then
                CentraliseSoftUpdates(WrapPath(GSesh.Item("ServerPath")) & "IxmerixUpdates", True)
            End If
        End If

    End Sub
    Public Sub CentraliseCubeFileFolder()

        ' The cube folder is the Cubes subfolder of ServerPath. It is set for the current session
        ' and also saved, so the change persists beyond this session.
        Dim sCubeFilesFolder As String = WrapPath(GSesh.Item("ServerPath")) & "Cubes"

        GSesh.Item("DefaultCubeFilePath") = sCubeFilesFolder
        GAPP.SaveSetting("DefaultCubeFilePath", sCubeFilesFolder, "Cube")

    End Sub

    Public Function IsNetworkFolder(ByVal Path As String) As Boolean

        ' The test is whether the UNC form of the path starts with two backslashes. Any other
        ' result leaves the default False.
        If Left(UCase(PathToUNC(Path)), 2) = "\\" Then
            IsNetworkFolder = True
        End If

    End Function

    Public Sub SetWorkstationLicenseType(LicenseType As Integer, Optional WorkstationName As String = "")

        If WorkstationName = "" Then WorkstationName = GetWorkstationName()

        Dim b As IBrowsable = New PLCompany
        ' When the company browser supports snapshot details, it is pointed at the application's
        ' INI file and connection before Refresh, so the refresh reads from those.
        If TypeOf b Is PLLIB.ISnapDetails Then
            Dim s As PLLIB.ISnapDetails = UpgradeSupport.PLLIBICast_definst.CastXSnapDetails(b)
            s.INIFile = GAPP.ININame
            s.ConnectionString = SVDConn("")
            s = Nothing
        End If
        b.Refresh()

        Dim bchild As IBrowsable = b.Children

        bchild.Refresh()

        bchild.MoveFirst()

        ' Walks every child record, so each workstation whose name matches exactly is updated, not
        ' just the first one.
        Do Until bchild.EOF

            If bchild.Name = WorkstationName Then

                Dim bf As PLLIB.IEditable = bchild
                Dim Colf As Collection = bf.EditFields
                Dim myField As PLLIB.Cfield = Colf("lic_type")

                myField.Value = LicenseType

                ' A fresh collection holding only lic_type is passed to Update, so only that field
                ' is written back.
                Colf = New Collection
                Colf.Add(myField, "lic_type")
                bf.Update(Colf)

            End If

            bchild.MoveNext()

        Loop

        bchild = Nothing

    End Sub
    Public Function SolutionBuildID() As Integer

        If IsEvdaviaSIM() Then
            SolutionBuildID = 28
        Else
            SolutionBuildID = GSesh.Item("SolutionID")
        End If

    End Function

    Public Sub SplashClose()
        If IsBICore() Then
            If GIntegrator IsNot Nothing Then
                GIntegrator.CloseSplash()
            End If
        End If
    End Sub
    Public Sub SplashStatus(ByVal status As String)
        If IsBICore() Then GIntegrator.SplashStatus(status)

    End Sub

    ''' <summary>
    ''' Shadows the standard MsgBox within this module. Any splash or report-initialisation screen
    ''' is closed first, with errors ignored, and SystemModal is added so the box stays above other
    ''' windows.
    ''' </summary>
    Public Function MsgBox(ByRef Prompt As String, Optional ByRef Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByRef Title As String = "", Optional ByRef HelpFile As String = "", Optional ByRef Context As Integer = 0) As Object

        If Not GIntegrator Is Nothing Then
            If GIntegrator.SplashLoaded Then
                On Error Resume Next
                GIntegrator.CloseSplash()
                On Error GoTo 0
            End If

            If GIntegrator.ReportInitialiseScreenLoaded Then
                On Error Resume Next
                GIntegrator.HideReportInitialisationScreen()
                On Error GoTo 0
            End If
        End If

        Return Interaction.MsgBox(Prompt, Buttons Or MsgBoxStyle.SystemModal, Title)

    End Function

    Private Sub SetSerialisationAliases(ByRef oLaunch As Object)
        ' Errors are suppressed so that each property the launch object lacks is skipped and the
        ' remaining assignments still run. Err is cleared at the end so no error leaks to the
        ' caller.
        On Error Resume Next

        With oLaunch
            .SeialisationPastTenseVerbAlias = GetSeialisationPastTenseVerbAlias()
            .SeialisationPresentTenseVerbAlias = GetSeialisationPresentTenseVerbAlias()
            .SeialisationProcessAlias = GetSeialisationProcessAlias()
            .RegisteredCompanyNameAlias = GetRegisteredCompanyNameAlias()

            ' Module aliases are copied from the integrator only in BICore mode and only when an
            ' integrator exists.
            If IsBICore() Then
                If Not GIntegrator Is Nothing Then
                    .AdminModuleAlias = GIntegrator.AdministratorAlias
                    .ReportManagerAlias = GIntegrator.ReportManagerAlias
                    .OLAPModuleAlias = GIntegrator.OLAPManagerAlias
                    .ReportViewerAlias = GIntegrator.ViewerAlias
                    .GenieAlias = GIntegrator.GeneratorAlias
                    .ETLModuleAlias = GIntegrator.ETLManagerAlias
                End If
            End If
        End With

        Err.Clear()
    End Sub

    Private Function UseReportMaintenanceLevels() As Boolean

        ' False unless BICore mode is active and the integrator's feature support enables report
        ' maintenance levels.
        UseReportMaintenanceLevels = False

        If IsBICore() Then
            If GIntegrator.FeatureSupport.UseReportMaintenanceLevels Then UseReportMaintenanceLevels = True
        End If

    End Function

    ''' <summary>
    ''' Loads theme from embedded resource.
    ''' </summary>
    Private Sub LoadTheme()

        ' The resource name must match the embedded resource's full manifest name, namespace
        ' included, or the package will not load.
        Dim embeddedThemeName As String = "BICore.FluentSageGreen.tssp"
        Telerik.WinControls.ThemeResolutionService.LoadPackageResource(embeddedThemeName)
        ' The application theme name must match the theme defined inside the loaded package.
        Telerik.WinControls.ThemeResolutionService.ApplicationThemeName = "FluentSageGreen"

    End Sub

    Private Sub DisplaySimpleErrorMessage()

        Dim ex As Exception = Err.GetException

        ' A temporary TopMost form is used as owner so the message appears in front of other
        ' windows. Using disposes the form once the box is closed.
        Using parentForm As New Form() With {.TopMost = True}
            MessageBox.Show(parentForm, $"({Err.Number}) {Err.Description}", "Auto Import Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Using

    End Sub

    Private Sub DisplayDetailedErrorMessage()

        Dim ex As Exception = Err.GetException

        Dim errorMessage As New StringBuilder()
        errorMessage.AppendLine("An error occurred:")
        errorMessage.AppendLine("Number: " & Err.Number.ToString())
        errorMessage.AppendLine("Description: " & Err.Description)

        If ex IsNot Nothing Then
            errorMessage.AppendLine("Exception Message: " & ex.Message)
            If ex.InnerException IsNot Nothing Then
                errorMessage.AppendLine("Inner Exception: " & ex.InnerException.Message)
            End If

            If Not String.IsNullOrEmpty(ex.StackTrace) Then
                errorMessage.AppendLine("Condensed Stack Trace:")
                ' The stack trace is split on either CRLF or LF, and empty entries are dropped.
                Dim stackLines() As String = ex.StackTrace.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                For Each line As String In stackLines
                    Dim match As Match = Regex.Match(line, " in (.*):line (\d+)")
                    If match.Success Then
                        Dim filePath As String = match.Groups(1).Value
                        Dim lineNumber As String = match.Groups(2).Value
                        Dim fileName As String = IO.Path.GetFileName(filePath)
                        errorMessage.AppendLine(fileName & ": line " & lineNumber)
                    End If
                Next
            End If
        End If

        Using parentForm As New Form() With {.TopMost = True}
            MessageBox.Show(parentForm, errorMessage.ToString(), "Error Details", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Using

    End Sub

End Module
