Option Strict Off

''' <summary>
''' Collects helpers that connect this application to the external Raltaza system: locating folders
''' (repository default, shared BXDATA, registry programs root, BX install folder, report import
''' folders), deriving version strings from the assembly name, and answering licence and security
''' questions. Several licence checks and the shared-folder lookup keep their answer in Static
''' locals on first call, so every later call in the same process returns that first result. The BX
''' install folder is built from the registry programs root plus the alphanumeric version. The
''' module-access check creates a late-bound session object by ProgID, signs on, and asks its
''' database link. Bulk import resolves its folder, asks the user to confirm, hands the work to
''' modImport, and reports the outcome only under IsBICore.
''' </summary>
Module modRaltaza

    ''' <summary>
    ''' Builds a repository manager from the per-code definition file in the application folder and
    ''' returns its DefaultFolder. For example, ReposCode "ABC" points DefinitionFile at the
    ''' WrapPath'd application folder followed by "config_set_ABC.xml".
    ''' </summary>
    Public Function GetAllaRixBIRepository(ByVal ReposCode As String) As String
        '----- Assumes IsAllaRixIntelligence.  Not to be used otherwise. -----

        Dim BIConfig As _IRepositoryManager
        BIConfig = New CRaltazaRepositoryManager
        BIConfig.DefinitionFile = WrapPath(My.Application.Info.DirectoryPath) & "config_set_" & ReposCode & ".xml"
        BIConfig.RepositoryCode = ReposCode  'The Raltaza Company ID.
        ' DefaultFolder is read only after both DefinitionFile and RepositoryCode have been
        ' assigned.
        GetAllaRixBIRepository = BIConfig.DefaultFolder

        BIConfig = Nothing

    End Function
    Public Function GetCurrentRaltazaUser() As String
        If IsAllarixBI() Then
            Dim AllaRixBIDataFolder As String
            AllaRixBIDataFolder = GetBICRaltazaRepositoryFolder(False, False)

            Dim FakeUserTextFilePath As String
            FakeUserTextFilePath = WrapPath(AllaRixBIDataFolder) & "fakeuser.txt"

            If DoesFileExist(FakeUserTextFilePath, False) Then
                GetCurrentRaltazaUser = GetINIString("CURRENTUSER", "Name", FakeUserTextFilePath)
            Else
                'Hmmm - user hasn't launched the Products yet. Determine the Raltaza user from the mainform.
                GetCurrentRaltazaUser = GSesh.Item("@LOGON_USER@")
            End If
        ElseIf IsBICore() Then
            GetCurrentRaltazaUser = GSesh.Item("@LOGON_USER@")
        Else
            GetCurrentRaltazaUser = GSesh.Item("@LOGON_USER@")
        End If
    End Function

    ''' <summary>
    ''' True only when the process was started with an empty command line; any argument at all makes
    ''' this False.
    ''' </summary>
    Public Function IsStandaloneAllaRixBILaunch() As Boolean
        IsStandaloneAllaRixBILaunch = (Command() = "")
    End Function
    ''' <summary>
    ''' The first call decides the answer and IsChecked freezes it, so a licence change later in the
    ''' session is not seen. Outside AllaRix BI no licence object is created and the answer is
    ''' False.
    ''' </summary>
    Public Function IsAllaRixBIANDLimitedFreeLicenceMode() As Boolean
        Static b As Boolean
        Static IsChecked As Boolean

        If Not IsChecked Then
            If Not IsAllarixBI() Then
                b = False
            Else
                Dim AllaRixBILic As CAllaRixBILicence
                AllaRixBILic = New CAllaRixBILicence
                b = AllaRixBILic.IsCurrentUserLimitedFreeLicenceMode()
                AllaRixBILic = Nothing
            End If
            IsChecked = True
        End If
        IsAllaRixBIANDLimitedFreeLicenceMode = b
    End Function
    ''' <summary>
    ''' True only when at least one report viewer licence exists, RealReportManagerLicCount is zero
    ''' and IsADMINON is off. The answer is cached after the first call, in the same way as the
    ''' limited-licence check above.
    ''' </summary>
    Public Function IsAllaRixBIAndOnlyReportViewerWithNoConnecorOrRMNGLicensed() As Boolean
        Static BIAndOnlyReportViewerLicensedButNoConnectorOrRMNG As Boolean
        Static IsChecked As Boolean

        If Not IsChecked Then
            If Not IsAllarixBI() Then
                BIAndOnlyReportViewerLicensedButNoConnectorOrRMNG = False
            Else
                Dim AllaRixBILic As CAllaRixBILicence
                AllaRixBILic = New CAllaRixBILicence
                ' Plain And evaluates all three licence properties even when an earlier one is
                ' already False.
                BIAndOnlyReportViewerLicensedButNoConnectorOrRMNG = AllaRixBILic.ReportViewerLicCount > 0 And AllaRixBILic.RealReportManagerLicCount = 0 And Not AllaRixBILic.IsADMINON
                AllaRixBILic = Nothing
            End If

            IsChecked = True
        End If
        IsAllaRixBIAndOnlyReportViewerWithNoConnecorOrRMNGLicensed = BIAndOnlyReportViewerLicensedButNoConnectorOrRMNG
    End Function
    ''' <summary>
    ''' Worked example: assembly name "AllaRixBI71" becomes "ALLARIXBI71", then "71", then "71A".
    ''' UCase means the result is always upper case.
    ''' </summary>
    Public Function GetRaltazaAlphaNumericVersion() As String
        GetRaltazaAlphaNumericVersion = Replace(UCase(My.Application.Info.AssemblyName), "ALLARIXBI", "")
        GetRaltazaAlphaNumericVersion = Replace(UCase(GetRaltazaAlphaNumericVersion), ".EXE", "")
        GetRaltazaAlphaNumericVersion = GetRaltazaAlphaNumericVersion & "A"
    End Function
    Public Function GetRaltazaNumericDotVersion() As String
        GetRaltazaNumericDotVersion = Replace(UCase(My.Application.Info.AssemblyName), "ALLARIXBI", "")
        GetRaltazaNumericDotVersion = Replace(UCase(GetRaltazaNumericDotVersion), ".EXE", "")
        ' Only the first and last characters survive: "71" gives "7.1", "710" gives "7.0", a
        ' single "7" gives "7.7", and an empty remainder gives ".".
        GetRaltazaNumericDotVersion = Left(GetRaltazaNumericDotVersion, 1) & "." & Right(GetRaltazaNumericDotVersion, 1)
    End Function
    ''' <summary>
    ''' Same steps as GetRaltazaNumericDotVersion, so both always return the same string.
    ''' </summary>
    Public Function GetRaltazaNumericVersion() As String
        GetRaltazaNumericVersion = Replace(UCase(My.Application.Info.AssemblyName), "ALLARIXBI", "")
        GetRaltazaNumericVersion = Replace(UCase(GetRaltazaNumericVersion), ".EXE", "")
        GetRaltazaNumericVersion = Left(GetRaltazaNumericVersion, 1) & "." & Right(GetRaltazaNumericVersion, 1)
    End Function
    Public Function GetRaltazaReportImportFolder() As String
        GetRaltazaReportImportFolder = (WrapPath(My.Application.Info.DirectoryPath) & "ReportUpdate")

        If GSesh.Item("@DBTYPE@") = "5" Then
            GetRaltazaReportImportFolder = GetRaltazaReportImportFolder & "\SQL"
        ElseIf GSesh.Item("@DBTYPE@") = "19" Then
            GetRaltazaReportImportFolder = GetRaltazaReportImportFolder & "\PVS"
        End If
    End Function
    Public Function GetBICOREReportImportFolder() As String
        ' A non-null, non-empty custom bulk-import folder from FeatureSupport wins. One trailing
        ' backslash is stripped, so "C:\Imp\" returns "C:\Imp".
        If MapNull(GIntegrator.FeatureSupport.CustomFolderToUseForBulkImport, "") <> "" Then

            GetBICOREReportImportFolder = GIntegrator.FeatureSupport.CustomFolderToUseForBulkImport
            If Right(GetBICOREReportImportFolder, 1) = "\" Then GetBICOREReportImportFolder = Left(GetBICOREReportImportFolder, Len(GetBICOREReportImportFolder) - 1)

        Else : GetBICOREReportImportFolder = (WrapPath(My.Application.Info.DirectoryPath) & "\ReportUpdate")

            ' A non-empty language code adds a subfolder, e.g. "...\ReportUpdate\EN".
            If GSesh.Item("@LANGCODE@") > "" Then
                GetBICOREReportImportFolder = GetBICOREReportImportFolder & "\" & GSesh.Item("@LANGCODE@")
            End If
            ' Collapses doubled backslashes, such as those produced when WrapPath already ends the
            ' folder with "\" and "\ReportUpdate" adds another.
            GetBICOREReportImportFolder = Replace(GetBICOREReportImportFolder, "\\", "\")

        End If
    End Function
    Public Sub BulkImportUpdateReports_Raltaza()
        Dim BIFolder As String
        BIFolder = GetBICOREReportImportFolder()

        Dim UserMsg As String
        ' The folder fills four placeholders in the explanation text, twice as given and twice
        ' WrapPath'd.
        UserMsg = GLL("BULK_IMPORT_EXPLANATION_PART1", New Object() {BIFolder, WrapPath(BIFolder), WrapPath(BIFolder), BIFolder})
        UserMsg = UserMsg & GLL("BULK_IMPORT_EXPLANATION_PART2")
        ' Any answer other than Yes leaves before the folder is checked or anything is imported.
        If Msgbox2(UserMsg, frmMsgbox2.Msgbox2Style.eYesNo, GLL("BULK_IMPORT_MSG_HEAD")) <> frmMsgbox2.Msgbox2Result.eYes Then Exit Sub

        Dim FolderExists As Boolean

        ' Dir with the Directory attribute returns a non-empty name only when the folder is found.
        FolderExists = (Dir(BIFolder, FileAttribute.Directory) > "")
        If Not FolderExists Then
            MsgBox("[" & BIFolder & "]" & GLL("FOLDER_DOES_NOT_EXIST"), MsgBoxStyle.OkOnly, GLL("BULK_IMPORT_MSG_HEAD"))
        Else
            ' Result messages appear only under IsBICore, so in other modes the import runs
            ' without a completion message; any result not listed here is ignored.
            Select Case modImport.BulkImportUpdateReports(BIFolder)
                Case modImport.eBulkImportAction.eImportedReports
                    If IsBICore() Then MsgBox(GLL("BULK_IMPORT_SUCEEDED"), MsgBoxStyle.Information, GLL("BULK_IMPORT_MSG_HEAD"))
                Case modImport.eBulkImportAction.eNoImportReportsExist
                    If IsBICore() Then MsgBox(GLL("BULK_IMPORT_NO_IMPORT_REPORT_FILES", BIFolder), MsgBoxStyle.Information, GLL("BULK_IMPORT_MSG_HEAD"))
                Case modImport.eBulkImportAction.eNoNewImportReportsExist
                    If IsBICore() Then MsgBox(GLL("BULK_IMPORT_NO_NEW_IMPORT_REPORT_FILES", BIFolder), MsgBoxStyle.Information, GLL("BULK_IMPORT_MSG_HEAD"))
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Walks every repository of product 2 and keeps those whose TemplatesPath contains
    ''' \BXDATA\SQL\ or \BXDATA\PVS\. Each match adds a database-type entry to the form's combo and
    ''' a column to a two-row array. The array is handed to the form before it is shown; any error
    ''' displays its number and description instead.
    ''' </summary>
    Public Sub LaunchRaltazaIntelligenceStandAlone()
        Dim DBTypeConnStrings As Object

        On Error GoTo Cleanup
        Dim BICoreObject As Object
        BICoreObject = GetBICoreObject()

        Dim RaltazaIntelligenceRepositoryCollection As Object    'RepositoriesCollection object from AIOAXIOM.DLL
        RaltazaIntelligenceRepositoryCollection = BICoreObject.Product(2).RepositoryManager

        Dim Index As Int16
        Dim CurrentRepositoryInfo As Object     'RepositoryInfo object from AIOAXIOM.DLL

        With frmRaltazaStandaloneLaunch
            ' The repositories collection is walked with 1-based indexes.
            For Index = 1 To RaltazaIntelligenceRepositoryCollection.RepositoriesCollection.count
                CurrentRepositoryInfo = RaltazaIntelligenceRepositoryCollection.RepositoriesCollection.Item(Index)

                If CurrentRepositoryInfo.TemplatesPath Like "*\BXDATA\SQL\*" Then
                    .cboDBType.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("SQL Server", 5))      'Failsafe if DBTYPE is determined by ConnString before cboDBTYPE.

                    ' DBTypeConnStrings starts as an uninitialised Object, so the first match
                    ' creates a 2x1 array. Later matches add one column, because ReDim Preserve
                    ' can only grow the last dimension. Row 0 holds the type code and row 1 the
                    ' connection string: one SQL and then one PVS repository give (0,0)=5 and
                    ' (0,1)=19.
                    If Not IsArray(DBTypeConnStrings) Then
                        ReDim DBTypeConnStrings(1, 0)                                           'Array of all SQL ConnStrings
                    Else
                        ReDim Preserve DBTypeConnStrings(1, UBound(DBTypeConnStrings, 2) + 1)
                    End If

                    DBTypeConnStrings(0, UBound(DBTypeConnStrings, 2)) = 5
                    DBTypeConnStrings(1, UBound(DBTypeConnStrings, 2)) = GetManagedRepositorySVDConnString(CurrentRepositoryInfo)
                End If
                ' This is a separate If rather than ElseIf, so a path matching both patterns
                ' produces two entries.
                If CurrentRepositoryInfo.TemplatesPath Like "*\BXDATA\PVS\*" Then
                    .cboDBType.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("Pervasive", 19))      'Failsafe if DBTYPE is determined by ConnString before cboDBTYPE.

                    If Not IsArray(DBTypeConnStrings) Then
                        ReDim DBTypeConnStrings(1, 0)                                           'Array of all PVS ConnStrings
                    Else
                        ReDim Preserve DBTypeConnStrings(1, UBound(DBTypeConnStrings, 2) + 1)
                    End If

                    DBTypeConnStrings(0, UBound(DBTypeConnStrings, 2)) = 19
                    DBTypeConnStrings(1, UBound(DBTypeConnStrings, 2)) = GetManagedRepositorySVDConnString(CurrentRepositoryInfo)
                End If

                CurrentRepositoryInfo = Nothing
            Next Index

            ' When no repository matched, the form receives an uninitialised value rather than an
            ' array.
            .DBTypeConnStrings = DBTypeConnStrings

            ' Show is modeless, so this routine returns while the form stays open.
            .Show()
        End With

        Exit Sub

Cleanup:
        MsgBox(Err.Number & " - " & Err.Description)
    End Sub
    ''' <summary>
    ''' The BXDATA path under the shared data location is worked out once and then reused for the
    ''' rest of the process.
    ''' </summary>
    Public Function GetRaltazaBXSharedFolder() As String
        Static BXSharedFolder As String
        Static IsChecked As Boolean

        If Not IsChecked Then
            Dim RALTAZAShareDataFolder As String
            RALTAZAShareDataFolder = WrapPath(GetRaltazaSharedDataLocation(True))

            BXSharedFolder = RALTAZAShareDataFolder & "BXDATA"

            IsChecked = True
        End If

        GetRaltazaBXSharedFolder = BXSharedFolder
    End Function
    ''' <summary>
    ''' Being Connect-licensed here means nothing more than IsADMINON under AllaRix BI, cached after
    ''' the first call.
    ''' </summary>
    Public Function IsAllaRixBIANDConnectLicensed() As Boolean
        Static IsConnectLicensed As Boolean
        Static IsChecked As Boolean

        If Not IsChecked Then
            If Not IsAllarixBI() Then
                IsConnectLicensed = False
            Else
                Dim AllaRixBILic As CAllaRixBILicence
                AllaRixBILic = New CAllaRixBILicence
                IsConnectLicensed = AllaRixBILic.IsADMINON
                AllaRixBILic = Nothing
            End If
            IsChecked = True
        End If
        IsAllaRixBIANDConnectLicensed = IsConnectLicensed
    End Function
    ''' <summary>
    ''' Reads the Programs value from the HKLM configuration key. If the value is missing, the
    ''' result is "" unless ThrowErrorIfNotFound raises. If the folder is missing, the path is still
    ''' returned unless ThrowErrorIfNotFound raises.
    ''' </summary>
    Public Function GetRaltazaProgramsRootFolder(Optional ByVal ThrowErrorIfNotFound As Boolean = False) As String
        Dim RaltazaProgramsFolder As String

        Dim HKLM As Integer
        HKLM = &H80000002
        Const sRegKeyRaltazaConfiguration = "SOFTWARE\RALTAZA International, Inc.\RALTAZA\Configuration"
        Const sRegValueRaltazaPrograms = "Programs"

        If GetKeyValue(HKLM, sRegKeyRaltazaConfiguration, sRegValueRaltazaPrograms, RaltazaProgramsFolder, False) Then
            If Trim(RaltazaProgramsFolder) > "" Then
                RaltazaProgramsFolder = WrapPath(RaltazaProgramsFolder)
            End If

            ' The handler covers only the Dir call. Each branch resets it with On Error GoTo 0 so
            ' that the not-found RaiseMe reaches the caller unchanged instead of being rewrapped
            ' as an unexpected error.
            On Error GoTo BubbleUp

            If Not Dir(RaltazaProgramsFolder, vbDirectory) > "" Then
                On Error GoTo 0
                If ThrowErrorIfNotFound Then
                    GLOB.AXLentAdmin.Errors("RALTAZA_PROGRAMS_FOLDER_NOT_EXISTS").RaiseMe(New Object() {RaltazaProgramsFolder})
                End If
            Else
                On Error GoTo 0
            End If

        Else
            If ThrowErrorIfNotFound Then GLOB.AXLentAdmin.Errors("RALTAZA_PROGRAMS_REG_NOT_EXISTS").RaiseMe()
        End If

        ' A blank value stays ""; anything else is trimmed and WrapPath'd again.
        GetRaltazaProgramsRootFolder = Trim(RaltazaProgramsFolder)
        If GetRaltazaProgramsRootFolder > "" Then GetRaltazaProgramsRootFolder = WrapPath(GetRaltazaProgramsRootFolder)

        Exit Function

BubbleUp:

        GLOB.AXLentAdmin.Errors("UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_PROGRAMS_FOLDER").RaiseMe(New Object() {RaltazaProgramsFolder, Err.Description})

    End Function
    ''' <summary>
    ''' Example: a root of "C:\Programs\" and version "71A" give "C:\Programs\BX71A". Because the
    ''' handler is active during the root lookup, any error raised there reaches the caller as
    ''' UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_BX_FOLDER, along with the folder built so far.
    ''' </summary>
    Public Function GetRaltazaBXInstallFolder(Optional ByVal ThrowErrorIfNotFound As Boolean = False) As String
        Dim RaltazaProgramsFolder As String

        On Error GoTo BubbleUp

        RaltazaProgramsFolder = WrapPath(GetRaltazaProgramsRootFolder(ThrowErrorIfNotFound))

        RaltazaProgramsFolder = RaltazaProgramsFolder & "BX" & GetRaltazaAlphaNumericVersion()
        GetRaltazaBXInstallFolder = RaltazaProgramsFolder

        Exit Function

BubbleUp:

        GLOB.AXLentAdmin.Errors("UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_BX_FOLDER").RaiseMe(New Object() {RaltazaProgramsFolder, Err.Description})

    End Function
    Public Function GetAllaRixpacSystemName() As String
        GetAllaRixpacSystemName = "Sage Raltaza Intelligence"
    End Function
    ''' <summary>
    ''' ShowDialog blocks until the licence manager closes. On any error the description is shown
    ''' and the form is closed with further errors ignored.
    ''' </summary>
    Public Sub LaunchRaltazaIntelligenceLicenceManager()
        On Error GoTo Cleanup

        Dim frmRaltazaLicenceManager As New frmRaltazaLicenceManager
        frmRaltazaLicenceManager.InitialiseScreen()

        ' Under BI Core the title is localised; otherwise the tenant code is prefixed to a fixed
        ' caption.
        If IsBICore() Then
            frmRaltazaLicenceManager.Text = GLL("LICENSE_MANAGER")
        Else
            frmRaltazaLicenceManager.Text = GSesh.Item("@TENANT_CODE@") & " - B/X " & "License Manager"
        End If
        ' The BI Core icon is applied only when not running as Simply Accounting; otherwise the
        ' icon is copied from frmLicenseManager.
        If IsBICore() And Not IsSimplyAccounting() Then   'Retain SAI's icon.
            SetAppIconBICore(frmRaltazaLicenceManager)
        Else
            frmRaltazaLicenceManager.Icon = frmLicenseManager.Icon
        End If
        frmRaltazaLicenceManager.ShowInTaskbar = True
        frmRaltazaLicenceManager.ShowDialog()

        Exit Sub
Cleanup:
        MsgBox(Err.Description)
        On Error Resume Next
        frmRaltazaLicenceManager.Close()
    End Sub

    Public Function IsRaltazaUserRaltazaAuthorisedForModule(ByVal RaltazaUserID As String, RaltazaSecurityResourceID As String, Optional ByVal ThrowErrors As Boolean = False, Optional ByVal MsgBoxErrors As Boolean = False) As Boolean
        '================================================================================================
        'Determines whether the Raltaza user has access to the given Raltaza security resource.
        'The ADMIN user always has access.  Otherwise an Raltaza session is signed on and the
        'security resource is checked against the company database link.
        '
        Dim Obj As Object, ErrService As Object
        Dim SessionMgr As Object, EventMgr As Object
        Dim SvcInterface As Object, SecurityCheckResponse As Boolean
        Dim RaltazaUsername As String, RaltazaStatus As Integer

        ' The ADMIN comparison ignores case, so "admin" also passes without any session being
        ' created.
        If UCase(RaltazaUserID) = "ADMIN" Then
            IsRaltazaUserRaltazaAuthorisedForModule = True
            Exit Function
        End If

        ' Only MsgBoxErrors installs a handler. With it, even the RaiseMe calls below are caught,
        ' shown in a message box, and the function returns False. With ThrowErrors alone, those
        ' errors reach the caller instead of a return value.
        If MsgBoxErrors Then On Error GoTo Cleanup


        ' Late-bound creation by ProgID, so any member mistakes surface only at run time.
        Obj = CreateObject("Raltaza.SessionMgr")

        With Obj
            .AppID = "BX"
            .AppVersion = GetRaltazaAlphaNumericVersion()
            .ProgramName = "BX5000"
            .ServerName = ""
        End With

        'Sign on.
        Call Obj.CreateSession(RaltazaUsername, RaltazaStatus, ErrService)


        ' A non-Nothing ErrService is taken as a successful sign-on; otherwise
        ' SecurityCheckResponse keeps its default of False.
        If Not ErrService Is Nothing Then

            EventMgr = ErrService.OpenDBLink(1S, 1S)
            SecurityCheckResponse = EventMgr.SecCheck(RaltazaSecurityResourceID)

            SvcInterface = Nothing
            SessionMgr = Nothing
            EventMgr = Nothing
        Else
            If ThrowErrors Or MsgBoxErrors Then GLOB.AXLentAdmin.Errors("RALTAZA_SIGNON_CANCELLED_OR_FAILED").RaiseMe()
        End If

        IsRaltazaUserRaltazaAuthorisedForModule = SecurityCheckResponse

        ErrService = Nothing
        Obj = Nothing
        ' The return value is assigned before this raise, but a caller that receives the raised
        ' error never sees it.
        If Not SecurityCheckResponse And (ThrowErrors Or MsgBoxErrors) Then GLOB.AXLentAdmin.Errors("RALTAZA_SECURITY_RESOURCE_NOT_AUTHORISED").RaiseMe()

        Exit Function

Cleanup:

        MsgBox(Err.Description)

    End Function
    ''' <summary>
    ''' The input is trimmed and upper-cased, so " rmng " maps to "BXRMNG". An unmatched type leaves
    ''' the result as Nothing, which compares equal to "".
    ''' </summary>
    Public Function GetRaltazaSecResourceIDFromEvdaviaLaunchCommandType(ByVal EvdaviaLaunchCommandType As String) As String
        'NOTE that there may not be a resource ID for each and EVERY Evdavia Launch Command Type.  

        Select Case Trim(UCase(EvdaviaLaunchCommandType))
            Case "ADMIN" : GetRaltazaSecResourceIDFromEvdaviaLaunchCommandType = "BXADMIN"
            Case "RMNG" : GetRaltazaSecResourceIDFromEvdaviaLaunchCommandType = "BXRMNG"
            Case "OLAP" : GetRaltazaSecResourceIDFromEvdaviaLaunchCommandType = "BXOLAP"
            Case "ACCPACLICM" : GetRaltazaSecResourceIDFromEvdaviaLaunchCommandType = "BXLICMNGR"
        End Select
    End Function
End Module
