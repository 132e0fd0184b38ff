' Serves the root node of the browse tree: it builds the one-row recordset that the browser shows
' and edits for the root, moves through it, and dispatches the root's menu commands. Refresh
' rebuilds rstData, the recordset that the Move methods, SSeek and Delete all work on, so Refresh
' must run before any of them. Which columns Refresh builds depends on the INIFileEdit and
' ProxyEdit flags and on the branding session setting. ExecMethod maps each command name to a
' handler in this class or elsewhere, and raises an error for any name it does not know.
Option Explicit On

Imports System.Runtime.CompilerServices
Imports System.Security
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Public Class CXLentRoot
    Implements PLLIB.IBrowsable, PLLIB.IAddChildren, PLLIB.IEditable, PLLIB.IDisplay, PLLIB.ICustomMethods, PLLIB.IPasteInto, PLLIB.IMessageBoard, PLLIB.IPermissionCheck, PLLIB.ISnapChooseIcon, PLLIB.ISignalUI

#Region "Recordset Management Vars"
#End Region

    Public ReadOnly Property TenantCode() As String
        Get
            Return CStr(GSesh("@TENANT_CODE@"))
        End Get
    End Property

    Private Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub

    Private Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub

    Private Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub

    Private Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
    End Sub

    ''' <summary>
    ''' Closes any open recordset and starts a new one, so a second Refresh never reuses old rows.
    ''' rst is only another name for that new recordset, used while its fields are built.
    ''' </summary>
    Private Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If
        rstData = New ADODB.Recordset

        Dim strAdvice As String
        Dim lngAccessType As eIntAccessTypes
        Dim strProxyServer As String
        Dim lngAuthenticate As Integer
        Dim strSQL As String
        Dim vFields As Object = Nothing, vValues As Object = Nothing
        Dim rst As ADODB.Recordset = rstData

        ' Fills the placeholders of the backup advice resource text with paths, writing each
        ' backslash twice: a template path "C:\Tpl" goes in as "C:\\Tpl".
        strAdvice = Trim(My.Resources.str101)
        strAdvice = Replace(strAdvice, "[Server]", Replace(My.Application.Info.DirectoryPath, "\", "\\"))
        strAdvice = Replace(strAdvice, "[Templates]", Replace(CStr(GSesh("DefaultTemplatePath")), "\", "\\"))
        strAdvice = Replace(strAdvice, "[Instances]", Replace(CStr(GSesh("DefaultRetainInstancePath")), "\", "\\"))
        strAdvice = Replace(strAdvice, "[Audit]", Replace(CStr(GSesh("DefaultInstanceAuditPath")), "\", "\\"))
        strAdvice = Replace(strAdvice, "[UpdateRepository]", Replace(CStr(GSesh("UpdateRepositoryPath")), "\", "\\"))

        ' ADO lets fields be appended only while a recordset is closed, so every column is defined
        ' before Open. vFields and vValues are parallel arrays, so each name must be added in the
        ' same order as its value. With only INIFileEdit set they hold id, name, INIFile and
        ' backup_advice.
        rst.Fields.Append("id", ADODB.DataTypeEnum.adInteger)
        rst.Fields.Append("name", ADODB.DataTypeEnum.adVarChar, 100)
        vFields = AddToArray(vFields, "id")
        vValues = AddToArray(vValues, 1)
        vFields = AddToArray(vFields, "name")
        vValues = AddToArray(vValues, RootTypeName)

        If INIFileEdit Then
            rst.Fields.Append("INIFile", ADODB.DataTypeEnum.adVarChar, 1000)
            rst.Fields.Append("backup_advice", ADODB.DataTypeEnum.adVarChar, 1000)
            vFields = AddToArray(vFields, "INIFile")
            vValues = AddToArray(vValues, GetFileAsString(INIFile))
            vFields = AddToArray(vFields, "backup_advice")
            vValues = AddToArray(vValues, strAdvice)
        End If

        If ProxyEdit Then
            rst.Fields.Append("AccessType", ADODB.DataTypeEnum.adInteger, 30)
            rst.Fields.Append("ProxyServer", ADODB.DataTypeEnum.adVarChar, 1000)
            rst.Fields.Append("AccessAuthenticate", ADODB.DataTypeEnum.adInteger, 10)
            ' FindFirst gives the index of the stored description in the description list. A
            ' result of -1 is treated as no match and falls back to the index of "DIRECT", or of
            ' the localized "no" text for authentication. The index is then used to read the
            ' matching entry of the ID arrays.
            lngAccessType = CType(FindFirst(AccessTypeDescs, GAPP("AccessType", "Update")), eIntAccessTypes)
            lngAuthenticate = CInt(FindFirst(AccessAuthOptionsDescs, GAPP("AccessAuthenticate", "Update")))
            If lngAccessType = -1 Then lngAccessType = CType(FindFirst(AccessTypeDescs, "DIRECT"), eIntAccessTypes)
            If lngAuthenticate = -1 Then lngAuthenticate = CInt(FindFirst(AccessAuthOptionsDescs, GLL("STATE_NO", Nothing)))
            strProxyServer = GAPP("ProxyServer", "Update")
            vFields = AddToArray(vFields, "AccessType")
            vValues = AddToArray(vValues, AccessTypeIDs(lngAccessType))
            vFields = AddToArray(vFields, "ProxyServer")
            vValues = AddToArray(vValues, strProxyServer)
            vFields = AddToArray(vFields, "AccessAuthenticate")
            vValues = AddToArray(vValues, AccessAuthOptionsIDs(lngAuthenticate))
        End If

        ' The editable cases write one fabricated row from the parallel arrays, commit it with
        ' UpdateBatch and move to it, so the root record is current.
        If INIFileEdit Or ProxyEdit Then
            rst.Open()
            rst.AddNew(vFields, vValues)
            rst.UpdateBatch(ADODB.AffectEnum.adAffectAll)
            rst.MoveFirst()
        Else
            rst.Open()
            ' With branding on, rstData is replaced by an updatable query on brand_config that
            ' reports the root's name in its name column. The in-memory recordset opened just
            ' above is then no longer the one being browsed. The second query adds the splash_logo
            ' and about_logo columns; it is used when none of the product checks is true.
            If GSesh("BrandingEnabled") = True Then
                If gblnPastelLowVer Or gblnPastelHighVer Or IsSybizVisionBIProduct() Or IsVIPBIProduct() Or IsPastelAuditorBIProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
                    strSQL = "SELECT id, '" & Replace(RootTypeName, "'", "''") & "' as name, active, pswd, company_name, app_soultion_name, tel, fax, website, email, support_url, document_link, language_id FROM brand_config"
                Else
                    strSQL = "SELECT id, '" & Replace(RootTypeName, "'", "''") & "' as name, active, pswd, company_name, app_soultion_name, tel, fax, website, email, support_url, document_link, language_id, splash_logo, about_logo FROM brand_config"
                End If
                rstData = GData.GetUpdateableRecordset(strSQL, "")
            Else
                ' Without branding, the root is a single row with id 1 and the root type name.
                rst.AddNew(New Object() {"id", "name"}, New Object() {1, RootTypeName})
                rst.UpdateBatch(ADODB.AffectEnum.adAffectAll)
                rst.MoveFirst()
            End If
        End If
        rst = Nothing
    End Sub

    ''' <summary>
    ''' Sets Level one deeper than the parent, or 0 for a root with no parent. It then clears any
    ''' filter so Find sees every row and searches forward from the first row. It returns False when
    ''' no row's ID matches, because Find then leaves the recordset at EOF.
    ''' </summary>
    Private Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        If Not moParent Is Nothing Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()
        rstData.Find(" ID = " & CStr(ID), 0, ADODB.SearchDirectionEnum.adSearchForward)
        Return Not rstData.EOF
    End Function

    Private Sub Delete()
        rstData.Delete(ADODB.AffectEnum.adAffectCurrent)
    End Sub

    ''' <summary>
    ''' Dispatches a command by its name. Any name not listed raises an error with vbObjectError
    ''' that names the command.
    ''' </summary>
    Private Sub ExecMethod(ByVal Name As Object) Implements PLLIB.ICustomMethods.ExecMethod
        Dim strMsg As String
        Dim vSysVars As Object

        Select Case Name
            Case "SecurityManager"
                LaunchSecurityManager()
            Case "UpdateLibs"
                UpdateLibraries()
            Case "Serialise"
                Serialise()
            Case "UpdateMetabase"
                UpdateMetabase("", True, True, False, Nothing)
            Case "CommunityDownloadCentre"
                DownloadCentre()
            Case "UnlockExcel"
                ' GetObject with no path attaches to a running Excel instance. Resume Next makes a
                ' failure, for example when Excel is not running, pass silently.
                On Error Resume Next
                GetObject(, "Excel.Application").Interactive = True
            Case "OpenLogFile"
                OpenLogFile()
            Case "KillLogFile"
                KillLogFile()
            Case "ConfigRenderer"
                ConfigRenderer()
            Case "SwitchOutputMode"
                SwitchOutputMode()
            Case "LoggedInUser"
                ' Feature 24 with the user-level security model shows the user's access level and
                ' report maintenance level. Every other case shows the stored LoginDetails text.
                ' An empty message falls through to the no-credentials notice.
                If FeatureSupported(24) Then
                    If GSesh("@SECURITY_MODEL_ID@") = CXLentReport.eSecurityModel.eUserLevelSecurity Then
                        strMsg = GLL("OBJ_REP_USER_LEVEL", GSesh("@USER_ACCESS_LEVEL_ID@")) & vbCrLf & vbCrLf & GLL("OBJ_REP_MAINT_LEVEL", GetMaintLevelDesc(CStr(GSesh("@REPORT_MAINT_LEVEL@"))))
                    Else
                        strMsg = CStr(GSesh("LoginDetails"))
                    End If
                Else
                    strMsg = CStr(GSesh("LoginDetails"))
                End If
                If strMsg > "" Then
                    modMain.MsgBox(strMsg, MsgBoxStyle.Information, GLL("HEAD_LOGON_CREDENTIALS", Nothing), "", 0)
                Else
                    modMain.MsgBox(GLL("HEAD_NO_LOGIN_CRED", Nothing), MsgBoxStyle.Information, gstrSystemName, "", 0)
                End If
            Case "RefreshCredentials"
                RefreshCredentials()
            Case "ChangePassword"
                ChangePassword()
            Case "CompressXLFile"
                CompressOrExpandXLFile(False)
            Case "UnCompressXLFile"
                CompressOrExpandXLFile(True)
            Case "CheckClientLibs"
                ShowTextReport(CheckClientLibs(True), GLL("HEAD_DLL_DETAILS", Nothing))
            Case "ImportReport"
                ImportReport()
            Case "SetProxy"
                SetProxy()
            Case "ToggleShowHiddenReports"
                ' Flips the global flag and raises ProcessItemsEvent so that listeners can rebuild
                ' their item lists with the new setting.
                gblnShowHiddenReports = Not gblnShowHiddenReports
                RaiseEvent ProcessItemsEvent()
            Case "AuthoriseRemoteReportImport"
                AuthoriseRemoteReportImport()
            Case "GenerateContainerTransform"
                GenerateContainerTransform(False)
            Case "GenerateContainerTransformEncrypt"
                GenerateContainerTransform(True)
            Case "MetabaseQuery"
                MetabaseQuery()
            Case "ShowSysVars"
                vSysVars = GetSysVarAndIntegratedVarConsolidatedList()
                vSysVars = RemoveRequestedAutoConnectSysvars(vSysVars)
                ShowArrayData(vSysVars, GLL("OBJ_PLURAL_SYS_VAR", Nothing), New Object() {GLL("CAP_ID", Nothing), GLL("CAP_NAME", Nothing), GLL("CAP_CURR_VALUE", Nothing), GLL("CAP_TYPE_ID", Nothing), GLL("CAP_TYPE", Nothing)}, False, -1, -1, 0)
            Case "ShowApplicationVars"
                ShowArrayData(ApplcationVarsList(0), GLL("OBJ_PLURAL_APP_VAR", Nothing), New Object() {GLL("CAP_ID", Nothing), GLL("CAP_NAME", Nothing), GLL("CAP_VALUE", Nothing)}, False, -1, -1, 0)
            Case "PVSCONNMGR"
                ' Uses the configured server name when UseRemotePervasiveServer is true, and this
                ' workstation's name otherwise.
                LaunchPVSConnMngr(CStr(IIf(CBool(GSesh("UseRemotePervasiveServer")), GSesh("PervasiveServer"), GetWorkstationName())))
            Case "DateDimTool"
                DateDimTool()
            Case "SchedulerTool"
                SchedulerTool()
            Case "WarehouseToolBox"
                WarehouseToolBox()
            Case "ETLManager"
                LaunchETLManager()
            Case "OLAPManager"
                LaunchOLAPManager()
            Case "ConfigureDCSAddress"
                ConfigureDCSAddress()
            Case "ManageReportScope"
                ManageReportScope()
            Case "LaunchTenantViewer"
                LaunchTenantViewer()
            Case "ClearTenantConnectionCache"
                ClearTenantConnectionCache()
            Case "LaunchDirectQuery"
                LaunchDirectQuery()
            Case "LaunchRQManager"
                LaunchRQManager()
            Case "BulkImportOrUpdateReports"
                ' Bulk import runs only when one of the two product checks is true; otherwise it
                ' raises a localized error.
                If IsAllarixBI() Or IsBICore() Then
                    Raltaza_BulkImportUpdateReports()
                Else
                    Err.Raise(vbObjectError, , GLL("ERR_BULK_IMP_NOT_SUPPORTED", Nothing))
                End If
            Case "SwitchToEnglish"
                SwitchToEnglish()
            Case Else
                Err.Raise(vbObjectError, "", "Unsupported method " & Name & " was called.")
        End Select
    End Sub

    Public Sub WarehouseToolBox()
        ' Always launches the toolbox with -1 as its ID argument.
        Dim lngUowID As Integer = -1
        LaunchWarehouseToolBox(lngUowID)
    End Sub
    ''' <summary>
    ''' Writes the repository's data container definitions to a transform file in the folder the
    ''' user picks; Encrypt scrambles the file's text keyed on the user, as request files are.
    ''' </summary>
    Private Sub GenerateContainerTransform(ByVal Encrypt As Boolean)
        Dim dlg As New FolderBrowserDialog With {.Description = GLL("TRANSFORM_FILES", Nothing)}
        ' A cancelled folder dialog ends the command before anything is written.
        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim strFolder As String = dlg.SelectedPath
        Dim rs As ADODB.Recordset = GData.GetDataRecordset("SELECT * FROM [container] ORDER BY id")
        Dim strFile As String = WrapPath(strFolder) & "containers.xml"
        ' ADO's Recordset.Save fails if the target file already exists, so any earlier
        ' containers.xml is deleted first.
        If DoesFileExist(strFile, False) Then Kill(strFile)
        rs.Save(strFile, ADODB.PersistFormatEnum.adPersistXML)
        rs.Close()
        If Encrypt Then
            ' Reads the saved XML back, scrambles it with the logon user's name, and writes the
            ' result beside it with ".lz" in place of ".xml", for example "C:\Out\containers.lz".
            ' The plain XML file is then deleted.
            SaveStringAsFile(Scramble(CStr(GetFileAsString(strFile)), CStr(GSesh("@LOGON_USER@"))), Replace(strFile, ".xml", ".lz"))
            Kill(strFile)
        End If
    End Sub

    ''' <summary>Runs a query of the user's against the repository itself.</summary>
    Private Sub MetabaseQuery()
        ' Hands DebugSQL a fixed query on the master table together with the connection string of
        ' the current data connection.
        DebugSQL("SELECT * FROM [master]", GData.Connection().ConnectionString)
    End Sub

End Class
