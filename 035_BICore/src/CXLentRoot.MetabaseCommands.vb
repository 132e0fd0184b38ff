' Applies metabase update scripts and runs a set of admin and client menu commands, each guarded
' by a permission assertion or a company check. UpdateMetabase takes a script from a file, an
' embedded resource or inline text. It strips the encryption and version prefixes, patches known
' scripts for SQL back ends and splits the text into statements on ">>". It then hands the
' statements to a CData batch executor. AssertPermissionCheck is the gate that most commands call
' first, and PermissionCheck turns its raised error into a Boolean.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports PLLIB.CConversion
Imports PLLIB.CBufferTransfer

Partial Public Class CXLentRoot

  Implements PLLIB.IBrowsable 'BROWSABLES INTERFACE
  Implements PLLIB.IAddChildren 'BROWSABLES INTERFACE
  Implements PLLIB.IEditable 'BROWSABLES INTERFACE
  Implements PLLIB.IDisplay 'BROWSABLES INTERFACEs
  Implements PLLIB.ICustomMethods 'BROWSABLES INTERFACEs
  Implements PLLIB.IPasteInto 'BROWSABLES INTERFACEs
  Implements PLLIB.IMessageBoard

  Implements PLLIB.IPermissionCheck
  Implements PLLIB.ISnapChooseIcon
  Implements PLLIB.ISignalUI




  ''''''''''''''''''''''''START BROWSABLES INTERFACE'''''''''''''''''''''''''''''''''''''''''''''

  Public Sub UpdateMetabase(Optional filename As String = "", Optional ByRef PostMessages As Boolean = True, Optional ByRef Interactive As Boolean = True, Optional ShowProgress As Boolean = False, Optional ByRef SVDDataConnection As CData = Nothing)
    Dim strScript As String
    Dim strFileName As String
    Dim bEncrypt As Boolean
    Dim bOldStyleUpdate As Object
    Dim bFCE As Boolean
    Dim bDebug As Boolean
    Dim lngOption As Integer
    Dim lngIndex As Short
    Dim strLabel As String
    Dim txTranslator As CAccesstoSQLTranslator


    ' Either listed permission failing raises here, before any file dialog or script work, so the
    ' caller sees the security error directly.
    AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.eAdminToolsAccess, PLLIB.eSecuredActions.eScriptImportAccess})

    If filename > "" Then
      strFileName = filename
    Else
      Dim lstrFilter As String
      lstrFilter = GLL("METABASE_UPD_FILES") & " (*.pup)|*.pup|" & GLL("METABASE_SCRIPT_FILES") & " (*.alr)|*.alr"
      strFileName = GetFileName("OPEN", lstrFilter, , "Open " & gstrSystemName & " MetaBase Update File", "pup")
      ' Only master-licence sessions that picked a file through the dialog get a progress display,
      ' and only when running interactively.
      If GSesh!LicenseLevel = eLicenseLevel.eMaster Then ShowProgress = Interactive

    End If

    txTranslator = New CAccesstoSQLTranslator

    If strFileName > "" Then

      If PostMessages Then PostMessage("Getting Update")

      ' Double quotes are removed so that a quoted path from a command line still matches the
      ' "RES:" and "RESX:" prefixes and the file lookups below.
      strFileName = Replace(strFileName, ChrW(34), "")

      If Left(strFileName, 4) = "RES:" Then
        ' "RES:10656" loads the resource string named "str10656"; "RESX:" instead treats the rest
        ' of the argument as the script text itself.
        strScript = My.Resources.ResourceManager.GetString("str" & Mid(strFileName, 5))
      ElseIf Left(strFileName, 5) = "RESX:" Then
        strScript = Mid(strFileName, 6)
      Else
        strScript = GetFileAsString(strFileName)

      End If

      ' With Option Strict Off the string "8" is converted to the number 8, so this compares the
      ' first eight characters with the marker.
      If Left(strScript, "8") = "ENCRYPT:" Then
        bEncrypt = True
        strScript = Mid(strScript, 9)  'now get rid of the "ENCRYPT:"
        ' After the eight-character marker is removed, the final two characters are dropped before
        ' the remaining text is unscrambled.
        strScript = Left(strScript, Len(strScript) - 2)
        strScript = Unscramble(strScript)
      Else
        bEncrypt = False
        Dim strOldStyleUpdates As Object
        strOldStyleUpdates = Split("MB2.5.0.PUP;MB2.7.0.PUP;MB3.0.0.PUP;MB3.1.0.PUP;MB3.4.0.PUP;MB3.5.0.PUP;MB3.6.0.PUP", ";")
        ' Unencrypted scripts are accepted as old style only for the listed file names, for
        ' resource or inline sources, or when running in the IDE.
        If (IsIn(strOldStyleUpdates, StripFileFromPath(strFileName))) Or RunningInIDE() Or Left(strFileName, 4) = "RES:" Or Left(strFileName, 5) = "RESX:" Then
          bOldStyleUpdate = True
        Else
          bOldStyleUpdate = False
        End If
      End If


      ' Removing everything up to the first colon handles both the plain and the debug version
      ' prefix with one Mid call.
      If Left(strScript, "13") = "SCRIPT_VER_5:" Or strScript Like "SCRIPT_VER_5_DEBUG:*" Then
        bFCE = True
        If strScript Like "SCRIPT_VER_5_DEBUG:*" Then bDebug = True
        strScript = Mid(strScript, InStr(strScript, ":") + 1)  'now get rid of the script version prefix
      End If


      ' An unencrypted, unversioned script that is not on the old-style list is rejected before
      ' the user is asked anything.
      If (Not bEncrypt) And (bOldStyleUpdate = False) And Not bFCE Then
        GLOB.AXLentAdmin.Errors("UNSUPPORTED_OLD_METABASE_FORMAT").RaiseMe
      End If

      If Interactive Then
        ' CInt(True) is -1, so Yes gives -1 and No gives 0; the later If treats any non-zero
        ' value, including vbYes when not interactive, as consent.
        lngOption = CInt(GLOB.AXLentAdmin.AskYesNoQuestion("APPLY_UPDATE", strFileName) = MsgBoxResult.Yes)
      Else
        lngOption = vbYes
      End If

      If strFileName = "RES:10656" And (GSesh!SQLSVD Or GSesh!SQLCESVD) Then
        ' These text replacements run on the raw script before session variables are substituted
        ' and before statement translation.
        strScript = Replace(strScript, "fk_customertype_id Integer", "fk_customertype_id long", , , CompareMethod.Text)
        strScript = Replace(strScript, "fk_language_id Integer", "fk_language_id long", , , CompareMethod.Text)
        strScript = Replace(strScript, "fk_country_id Integer", "fk_country_id long", , , CompareMethod.Text)
      End If

      If strFileName = "RES:10685" And GSesh!SQLCESVD Then
        ' For the CE back end, the first five NULL values in this connection_type insert become
        ' empty strings; the last five stay NULL.
        strScript = Replace(strScript, "  NULL,"  & vbCrLf &    "  NULL," & vbCrLf &  "  NULL," & vbCrLf &  "  NULL," & vbCrLf &  "  NULL," & vbCrLf &  "  NULL," & vbCrLf &  "  NULL," & vbCrLf _
                            & "  NULL," & vbCrLf &   "  NULL," & vbCrLf &  "  NULL" & vbCrLf &          "FROM connection_type" & vbCrLf & "WHERE NOT EXISTS (SELECT * FROM connection_type WHERE (Name = 'Microsoft.SQLSERVER.CE.OLEDB.3.5') OR (id = 113))", "  '',"  & vbCrLf &    "  ''," & vbCrLf &  "  ''," & vbCrLf &  "  ''," & vbCrLf &  "  ''," & vbCrLf &  "  NULL," & vbCrLf &  "  NULL," & vbCrLf _
                            & "  NULL," & vbCrLf &   "  NULL," & vbCrLf &  "  NULL" & vbCrLf &          "FROM connection_type" & vbCrLf & "WHERE NOT EXISTS (SELECT * FROM connection_type WHERE (Name = 'Microsoft.SQLSERVER.CE.OLEDB.3.5') OR (id = 113))")
      End If

      '..apply script lngOption ...0 = cancel, non-zero = YES

      If lngOption Then

        strScript = SubstituteSessionVariables(strScript)

        Dim parsers2run
        ' Each ">>"-separated piece becomes one statement for the batch, so an empty piece at
        ' either end is passed through as an element too.
        parsers2run = Split(strScript, ">>")
        ' From here on any error is routed to ErrorHandler; errors raised earlier, such as the
        ' unsupported-format error, reach the caller unchanged.
        On Error GoTo ErrorHandler

        If GSesh!SQLSVD Or GSesh!SQLCESVD Then
          For lngIndex = LBound(parsers2run) To UBound(parsers2run)
            ' Each statement is translated separately, so a statement that spans a ">>" separator
            ' cannot be translated as a whole.
            parsers2run(lngIndex) = txTranslator.GetTranslatedStatement(parsers2run(lngIndex))
            If strFileName = "RES:10682" And (GSesh!SQLSVD Or GSesh!SQLCESVD) Then
              ' In that one resource script, a statement that drops the UQ_accesor constraint is
              ' replaced by a DROP INDEX statement after translation.
              If UCase(parsers2run(lngIndex)) Like "*ALTER*TABLE*DROP*CONSTRAINT*UQ_ACCESOR*" Then
                parsers2run(lngIndex) = "DROP INDEX accesor.UQ_accesor"
              End If
            End If
          Next lngIndex
          txTranslator = Nothing
        End If

        ' SVDDataConnection is ByRef, so defaulting it to GData here and clearing it below also
        ' changes the caller's variable.
        If SVDDataConnection Is Nothing Then SVDDataConnection = GData

        If filename > "" Then
          ' The label comes from the filename argument, not the dialog result, so a file picked
          ' through the dialog runs with an empty label.
          strLabel = Replace$(filename, "RES:", "Update ")
        Else
          strLabel = ""
        End If

        If GSesh!SQLSVD Or GSesh!SQLCESVD Then
          ' The sixth argument is True only when the path contains ".PUP"; the SQL back ends also
          ' pass 544 as an extra trailing argument.
          SVDDataConnection.ExecConditionalTransactionBatch(parsers2run, ShowProgress, strLabel, bDebug, filename, (InStr(UCase(strFileName), ".PUP") > 0), , 544)
        Else
          SVDDataConnection.ExecConditionalTransactionBatch(parsers2run, ShowProgress, strLabel, bDebug, filename, (InStr(UCase(strFileName), ".PUP") > 0))
        End If

        SVDDataConnection = Nothing

        ' The outcome is already decided, so a failure while showing the success box is ignored
        ' rather than reported as an update error.
        On Error Resume Next
        If lngOption Then
          If Interactive Then
            MsgBox(GLOB.AXLentAdmin.Labels("METABASE_UPDATE_SUCCESSFUL"), vbInformation, GLL("HEAD_SUCCESSFUL"))
          End If
        End If

      End If
    End If
    ' Posts an empty message once the work ends; this line is also reached when the user declined
    ' or no file was chosen.
    If PostMessages Then PostMessage()

    Exit Sub

' ALR_DEFINED_ERROR is re-raised with only its description, while any other error is wrapped
' together with the file name.
ErrorHandler:
    SVDDataConnection = Nothing
    If Err.Number = GLOB.AXLentAdmin.Errors("ALR_DEFINED_ERROR").Number Then
      GLOB.AXLentAdmin.Errors("ALR_DEFINED_ERROR").RaiseMe(New Object() {Err.Description})
    Else
      GLOB.AXLentAdmin.Errors("METABASE_UPDATE_ERROR").RaiseMe(New Object() {strFileName, Err.Description})
    End If
  End Sub

  ''' <summary>
  ''' Messages are dropped silently when no message board is attached.
  ''' </summary>
  Private Sub PostMessage(Optional ByVal message As String = "")
    If Not moMessageBoard Is Nothing Then
      moMessageBoard.PostMessage(message, Me)
    End If
  End Sub


  Public Sub OpenLogFile()
    AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.eAdminToolsAccess, PLLIB.eSecuredActions.eImportRolesAccess})

    Dim strMsgDesc As String

    If DoesFileExist(gstrUnattendedLogFile) Then
      ' The log path is quoted so that paths with spaces open correctly in Notepad.
      Call Shell("""NOTEPAD.EXE"" """ & gstrUnattendedLogFile & """", AppWinStyle.NormalFocus)
    Else
      strMsgDesc = GLL("ERR_LOG_FILE_NOT_EXIST", gstrUnattendedLogFile)
      MsgBox(strMsgDesc, vbInformation, GLL("OBJ_LOG_FILE"))
    End If

  End Sub

  Public Sub KillLogFile()
    'Log File per Validation session
    Dim strMsgDesc As String

    AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.eAdminToolsAccess, PLLIB.eSecuredActions.eImportRolesAccess})


    If DoesFileExist(gstrUnattendedLogFile) Then

      ' The file is deleted only after an explicit Yes; if it is missing, the user is told
      ' instead.
      If GLOB.AXLentAdmin.AskYesNoQuestion("KILL_LOG_FILE", gstrUnattendedLogFile) = MsgBoxResult.Yes Then
        Kill(gstrUnattendedLogFile)
      End If
    Else
      strMsgDesc = GLL("ERR_LOG_FILE_NOT_EXIST", gstrUnattendedLogFile)
      MsgBox(strMsgDesc, vbInformation, GLL("OBJ_LOG_FILE"))
    End If

  End Sub

  Public Sub ConfigRenderer()
    Dim lclRenderCfg As CXLentRenderConfig
    Dim lobjTempResults

    'SECURITY
    AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.eAdminToolsAccess, PLLIB.eSecuredActions.eOptionsAccess})

    lclRenderCfg = New CXLentRenderConfig

    ' The descriptions are projected to a String array for the prompt, and the current settings
    ' preselect the choices.
    lobjTempResults = UserSelectOptionMulti(lclRenderCfg.OptionsArrayIDs, System.Linq.Enumerable.ToArray(Of String)(System.Linq.Enumerable.Select(Of Object, String)(lclRenderCfg.OptionsArrayDescs, Function(desc As Object) desc)), GLL("PROMPT_SET_RENDER_CONFIG"), GLL("PROMPT_SET_RENDER_CONFIG_DETAIL"), lclRenderCfg.OptionsArrayCurrSettings)

    ' A cancelled prompt returns Nothing and nothing is saved; otherwise each result index is
    ' matched to the same index in OptionsArrayCodes.
    If IsNothing(lobjTempResults) = False Then
      Dim lobjTempA
      Dim lngTemp As Integer
      'update preferences.
      lobjTempA = lclRenderCfg.OptionsArrayCodes
      For lngTemp = LBound(lobjTempA) To UBound(lobjTempA)
        ' Each option is stored as "YES" or "NO" under the "RenderConfig" section.
        GAPP.SaveSetting(lobjTempA(lngTemp), IIf(lobjTempResults(lngTemp) = True, "YES", "NO"), "RenderConfig")
      Next
    End If

    lclRenderCfg = New CXLentRenderConfig

  End Sub


  Public Sub SwitchOutputMode()
    Dim lngResult As eOutputMode

    'SECURITY
    AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.eClientToolsAccess, PLLIB.eSecuredActions.eETLAccess})

    If eLaunchMode = eRunMode.eETL Then

      ' ETL launches show the execution-mode prompt with default buttons; other modes show the
      ' report-output prompt with OK and Cancel.
      lngResult = UserSelectOption(AvalableOutPutModeIDs, AvalableOutPutModeDescs, GLL("PROMPT_SELECT_EXEC_MODE"))

    Else

      lngResult = UserSelectOption(AvalableOutPutModeIDs, AvalableOutPutModeDescs, GLL("PROMPT_SELECT_REP_OUT_MODE"), , , "OK", "Cancel")

    End If

    ' -1 means the prompt was cancelled, so the current output mode is kept.
    If lngResult <> -1 Then
      menumOutputMode = lngResult
    End If
  End Sub


  Public Sub RefreshCredentials()
    ' Launch modes other than admin and client leave the credentials unchanged.
    If eLaunchMode = eRunMode.eAdmin Then
      SecurityChecks(eRunMode.eAdmin)
    ElseIf eLaunchMode = eRunMode.eClient Then
      SecurityChecks(eRunMode.eClient)
    End If
  End Sub

#Region "Permissions Management"

  Sub AssertPermissionCheck(ByVal Action As Object, Optional OverrideID As Integer = -1) Implements PLLIB.IPermissionCheck.AssertPermissionCheck
    ' A single action is wrapped in a one-element array, so the securer always receives an array
    ' of actions.
    If Not IsArray(Action) Then Action = {Action}
    If OverrideID = -1 Then
      SecurityAssertionFCE(GSECURER_ROT, Action)
    Else
      SecurityAssertionFCE(GSECURER_ROT, Action)
    End If
  End Sub

  Function PermissionCheck(ByVal Action As Object, Optional OverrideID As Integer = -1) As Boolean Implements PLLIB.IPermissionCheck.PermissionCheck
    ' Any error raised by the assertion becomes False instead of propagating; Err.Number is 0 only
    ' when every action passed.
    On Error Resume Next
    AssertPermissionCheck(Action, OverrideID)
    PermissionCheck = Err.Number = 0
  End Function


#End Region

#Region "Updater Tool Commands"
  Public Sub UpdateLibraries()
    Dim iAnswer As MsgBoxResult

    iAnswer = GLOB.AXLentAdmin.AskYesNoQuestion("ASK_SHUT_CLIENT_4_UPDATE")

    If iAnswer = MsgBoxResult.Yes Then
      ' The update tool is launched before the main window closes, so the client shuts down only
      ' after the user agrees.
      LaunchUpdateTool(False)
      mdiMain.Close()
    End If
  End Sub

  Public Sub LaunchETLManager()
    LaunchETLModule()
  End Sub

  Public Sub LaunchOLAPManager()
    LaunchOLAPModule()
  End Sub
#End Region

#Region "XL FILE compressor"


  Public Sub CompressOrExpandXLFile(ByVal Expand As Boolean)
    Dim pobjRep As ObvoLor.PLRepOut

    Dim strMyText As String
    Dim lngMyNumber As Integer
    Dim strMySource As String

    Dim strCompressionPath As String

    If Expand Then
      ' Both tools are expected in the update repository folder from the session, and the Expand
      ' flag chooses between them.
      strCompressionPath = GSesh!UpdateRepositoryPath & "EXPAND.EXE"
    Else
      strCompressionPath = GSesh!UpdateRepositoryPath & "MAKECAB.EXE"
    End If

    pobjRep = New ObvoLor.PLRepOut
    With pobjRep
      ' Resources are set on the report object before the compress or expand call, which runs
      ' under Resume Next so its error can be inspected.
      TrySetResourceCollection(pobjRep, CStringResfactory.jalleLixCoreDLLModule.ePLINOOUT)

      On Error Resume Next

      If Expand Then

        .UnCompressBook(strCompressionPath)

      Else
        .CompressBook(strCompressionPath)
      End If

      If Err.Number Then
        With Err()
          strMyText = Err.Description
          lngMyNumber = Err.Number
          strMySource = .Source

          ' The error is pushed before handling, because the raise calls below replace the
          ' contents of Err.
          PushError(lngMyNumber, strMySource, strMyText)

          ' VB runtime errors 438 and 450 mean a missing member or a wrong argument count, which
          ' is reported as an outdated output module.
          If lngMyNumber = 450 Or lngMyNumber = 438 Then
            On Error GoTo 0
            GLOB.AXLentAdmin.Errors("IMP_OUT_MODULE_OUTDATED").RaiseMe
          Else
            On Error GoTo 0
            ' Other errors are re-raised from the pushed copy, and the stack entry is cleared.
            PopError(CError.RaiseActions.eRaiseAndClear)
          End If
          On Error GoTo 0
        End With
      Else
        On Error GoTo 0
      End If
    End With

    pobjRep = Nothing

  End Sub

#End Region

#Region "Importing Reports Commands"
  Public Sub ImportReport()

    ' The company check runs only when a company exists, but the trial-feature assertion applies
    ' in every case.
    If IsCompanyCreated() Then
      ElgnodChk()
    End If

    AssertFeatureExpired(eTrialableFeautures.eImportReport)

    ImportEvdaviaReport(, , , , , False)

  End Sub

  Public Sub Raltaza_BulkImportUpdateReports()
    If IsCompanyCreated() Then
      ElgnodChk()
    End If

    BulkImportUpdateReports_Raltaza()

  End Sub

#End Region

#Region "Secure Remote Import Authorisation Operations"

  Private Sub SetProxy()
    SetInternetProxySettings(moUI)
  End Sub

  Public Sub AuthoriseRemoteReportImport()
    Dim strOriginatorCompany As String
    Dim strForeignCompany As String
    Dim strTrustedCompany As String

    Dim strPinCode As String
    Dim strMessage As String

    If IsCompanyCreated() Then
      ElgnodChk()
      strOriginatorCompany = CStr(GSesh!CompanyName)
      strForeignCompany = Trim(InputBox(GLOB.AXLentAdmin.GetLabel("ENTER_LICENSED_COMPANY"), "Enter Licensed Company"))

      ' An empty or cancelled entry ends the command silently; the same holds for the
      ' trusted-company prompt.
      If Not strForeignCompany > "" Then Exit Sub

      strTrustedCompany = Trim(InputBox(GLOB.AXLentAdmin.GetLabel("ENTER_TRUSTED_COMPANY"), "Enter Trusted Company"))

      If Not strTrustedCompany > "" Then Exit Sub

      If strOriginatorCompany > "" And strForeignCompany > "" And strTrustedCompany > "" Then
        ' Each of the three names must pass AssertRealCompany before any PIN is derived.
        AssertRealCompany(strOriginatorCompany)
        AssertRealCompany(strForeignCompany)
        AssertRealCompany(strTrustedCompany)

        ' Arguments map by position: originator to VendorName, trusted company to ReceiverName,
        ' foreign company to LicensedToName.
        strPinCode = GetPinCode(strOriginatorCompany, strTrustedCompany, strForeignCompany)
        strMessage = GLOB.AXLentAdmin.GetLabel("SUPPL_HAND_SHAKE_PIN_CODE", strForeignCompany, strTrustedCompany, strPinCode)

        MsgBox(strMessage, vbInformation, "OBJ_HANDSHAKE_PIN_CODE")
      End If
    Else
      MsgBox(GLL("MSG_SERIALISE_BEFORE_FUNCTION", gstrSystemName), vbInformation, gstrSystemName)
    End If
  End Sub

  Private Function GetPinCode(ByVal VendorName As String, ByVal ReceiverName As String, ByVal LicensedToName As String) As String
    Dim lstrPinCodePlainText As String
    Dim lngPinCode As Integer
    Dim t As Integer

    ' Only the vendor is separated by "<|<"; the other two names are joined directly, so the names
    ' "AB"+"C" and "A"+"BC" give the same text.
    lstrPinCodePlainText = VendorName & "<|<" & ReceiverName & LicensedToName
    For t = 1 To Len(lstrPinCodePlainText)
      ' Each character adds its character code times its 1-based position, plus 94 times that
      ' position; for example "A" in position 1 adds 65 + 94 = 159. The Integer total raises an
      ' overflow error if it ever exceeds Integer.MaxValue.
      lngPinCode = lngPinCode + Asc(Mid(lstrPinCodePlainText, t, 1)) * t + (t * 94)
    Next

    GetPinCode = CStr(lngPinCode)
  End Function

#End Region

End Class
