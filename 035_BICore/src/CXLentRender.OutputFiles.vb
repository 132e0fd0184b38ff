' Saves the rendered workbook held in moBook to its retained-instance and audit folders, and
' writes it to a requested output file as a workbook, a PDF or a compressed archive.
' GenerateOutputFile resolves placeholders in the target name and picks the format from the
' extension when none is passed. For compressed formats it saves through a temporary workbook
' file, and it appends each successful path to SavedAs before raising OutputFileGenerated. When
' not rendering through XML, Excel's DisplayAlerts is switched off around each save and restored
' afterwards, also on the error path. CancelIfNeeded is polled as generation starts, and other
' helpers strip control symbols from macro names, invoke a post-render hook by name and expose the
' output-range cursor.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class CXLentRender

#Region "Output File Generation"

    ''' <summary>
    ''' Uses SaveAs, so moBook is rebound to the saved file, and SavedAs is overwritten with that
    ''' single path. An empty path setting raises. A missing folder is created only if the user
    ''' agrees; otherwise it raises.
    ''' </summary>
    Private Sub SaveReport()

        Dim strFullPath As String
        strFullPath = GSesh("DefaultRetainInstancePath")

        ' A string compares <= "" only when it is empty, so this tests for an unset setting; Dir
        ' likewise returns an empty string when the folder is absent.
        If strFullPath <= "" Then
            GLOB.AXLentAdmin.Errors("INSTANCE_PATH_NOT_EXISTS").RaiseMe(New Object() {strFullPath})
        ElseIf Dir(strFullPath, vbDirectory) <= "" Then

            If GLOB.AXLentAdmin.AskYesNoQuestion("CREATE_INSTANCES_FOLDER", {strFullPath}) = MsgBoxResult.Yes Then
                CreateFolder(strFullPath)
            Else
                GLOB.AXLentAdmin.Errors("INSTANCE_PATH_NOT_EXISTS").RaiseMe(New Object() {strFullPath})
            End If

        End If

        ' The folder and instance name are joined with no separator, so the setting must already
        ' end with one.
        moBook.SaveAs(strFullPath & ReportInstanceName)

        SavedAs = strFullPath & ReportInstanceName

    End Sub

    ''' <summary>
    ''' Follows the same folder checks as SaveReport but uses SaveCopyAs, so moBook keeps its
    ''' current file and SavedAs is left untouched.
    ''' </summary>
    Private Sub AuditReport()

        Dim strFullPath As String
        strFullPath = GSesh("DefaultInstanceAuditPath")

        If strFullPath <= "" Then
            GLOB.AXLentAdmin.Errors("AUDIT_PATH_NOT_EXISTS").RaiseMe(New Object() {strFullPath})
        ElseIf Dir(strFullPath, vbDirectory) <= "" Then

            If GLOB.AXLentAdmin.AskYesNoQuestion("CREATE_AUDIT_FOLDER", {strFullPath}) = MsgBoxResult.Yes Then
                CreateFolder(strFullPath)
            Else
                GLOB.AXLentAdmin.Errors("AUDIT_PATH_NOT_EXISTS").RaiseMe(New Object() {strFullPath})
            End If

        End If

        moBook.SaveCopyAs(strFullPath & ReportInstanceName)

    End Sub

    ''' <summary>
    ''' A FileFormat of -1 means the format is derived from the target file's extension. Errors are
    ''' collected under Resume Next and checked once at the end, where they are re-raised as
    ''' ERROR_GENERATING_OUTPUT.
    ''' </summary>
    Private Sub GenerateOutputFile(ByVal FileName As String, Optional ByVal FileFormat As eSupportedOutputFormats = -1)

        On Error Resume Next

        YieldUserControl(True)
        ' Handling is switched off around CancelIfNeeded so that its cancel error propagates to
        ' the caller instead of being swallowed.
        On Error GoTo 0
        CancelIfNeeded()
        On Error Resume Next

        Dim strMsg As String
        Dim blnDisableAlerts, blnSetDisableAlerts, blnOpenBookFull As Boolean
        Dim objObtaNor As Object

        ' Raised before placeholders are substituted, so handlers receive the name as configured.
        RaiseEvent GeneratingOutputFile(FileName)

        YieldUserControl(False)
        FileName = SubstituteSysVars(FileName)

        Dim lngPCount As Integer
        Dim strParamTag, strParamValue As String
        ' UserParams is two-dimensional; column i supplies tag %PARAMi+1% and its value from row
        ' 2, with Null giving an empty string. With a lower bound of 0 and UserParams(2,0) =
        ' "North", "Sales_%param1%.xlsx" becomes "Sales_North.xlsx", because the match ignores
        ' case.
        If IsArray(UserParams) Then
            For lngPCount = LBound(UserParams, 2) To UBound(UserParams, 2)
                strParamTag = "%PARAM" & (lngPCount + 1) & "%"
                strParamValue = MapNull(UserParams(2, lngPCount), "")
                FileName = Replace(FileName, strParamTag, strParamValue, , , vbTextCompare)
            Next
        End If

        ' Any existing target is deleted first, so a failed save leaves no stale output behind.
        If DoesFileExist(FileName) Then Kill(FileName)

        If FileFormat = -1 Then
            If Not FileFormat > 0 Then
                FileFormat = GetOutputFileFormatFromExtension(GetFileExtension(FileName))
            End If
        End If

        If UseXMLRendering Then
            ' XML rendering can write only these five formats; any other format raises at once,
            ' with handling off so the error is not deferred.
            If IsIn(New Object() {eSupportedOutputFormats.eCAB, eSupportedOutputFormats.eGZIP, eSupportedOutputFormats.eXLSM, _
                                  eSupportedOutputFormats.eXLSX, eSupportedOutputFormats.eXLSOnlyCAB}, FileFormat) = False Then
                On Error GoTo 0
                Err.Raise(vbObjectError, Description:=GLOB.AXLentAdmin.GetLabel("ERR_CANNOT_SAVE_TO_FORMAT", {GetFileExtensionFromFormat(FileFormat)}))
            End If
        End If

        If Not UseXMLRendering Then
            ' objObtaNor is set only for Excel-based rendering, and every alert-state call below
            ' is guarded by the same flag.
            objObtaNor = moBook.Application
        End If

        If IsCompressedFormat(FileFormat) Then

            Dim strFileName As String
            Dim strCompFileName As String
            Dim lngUnzippedFormat As String

            strCompFileName = StripPathFromFile(FileName)
            lngUnzippedFormat = GetFileExtension(FileName)

            ' The temporary name is ReportName, a timestamp and a random number joined by
            ' underscores, plus the target's extension. If that extension equals the compressed
            ' format's own extension, it is swapped for .xls or for moBook's current Excel
            ' extension below, so the temporary file is a workbook.
            strFileName = ReportName & "_" & VB6.Format(Now, "YYYYMMDD_hh_mm_ss_nnn") & "_" & CShort(Rnd(1000) * 1000)
            If lngUnzippedFormat <> "" Then
                strFileName = strFileName & "." & lngUnzippedFormat
            End If

            If FileFormat = eSupportedOutputFormats.eXLSOnlyCAB Then
                strFileName = Replace(strFileName, "." & GetCompressedFormatExtension(FileFormat), ".xls")
            Else
                strFileName = Replace(strFileName, "." & GetCompressedFormatExtension(FileFormat), "." & GetExcelFileExtensionFromFormat(moBook.FileFormat))
            End If

            strFileName = WrapPath(strCompFileName) & strFileName

            If DoesFileExist(strFileName) Then Kill(strFileName)

            ' Here a copy is saved, reopened through Workbooks.Add and resaved in XLS format, so
            ' moBook stays open on its own file. In the other branch moBook itself is saved under
            ' the temporary name and closed.
            If FileFormat = eSupportedOutputFormats.eXLSOnlyCAB Then
                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, False, blnDisableAlerts)
                    ' blnSetDisableAlerts records that alerts are currently suppressed, so the
                    ' final error path knows it must restore them.
                    blnSetDisableAlerts = True
                End If

                moBook.SaveCopyAs(strFileName)

                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, blnDisableAlerts)
                    blnSetDisableAlerts = False
                End If

                Dim objBook As Object
                objBook = goIxsaNixFactory.Workbooks.Add(strFileName)

                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, False, blnDisableAlerts)
                    blnSetDisableAlerts = True
                End If

                objBook.SaveAs(FileName:=strFileName, FileFormat:=MapFormatToXLFormat(eSupportedOutputFormats.eXLS))
                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, blnDisableAlerts)
                    blnSetDisableAlerts = False
                End If

                objBook.Close()
                objBook = Nothing

            Else
                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, False, blnDisableAlerts)
                    blnSetDisableAlerts = True
                End If

                moBook.SaveAs(FileName:=strFileName, FileFormat:=MapFormatToXLFormat(GetOutputFileFormatFromExtension(GetFileExtension(strFileName))))
                moBook.Close()

                ' Outside these run modes the closed book is reopened from the temporary file
                ' further on, before that file is deleted.
                If IsIn(New Object() {eRunMode.eSAAS, eRunMode.eRunReportRequestCmd, eRunMode.eRunReportRequest}, eLaunchMode) = False Then
                    blnOpenBookFull = True
                End If

                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, blnDisableAlerts)
                    blnSetDisableAlerts = False
                End If

            End If

            If FileFormat = eSupportedOutputFormats.eCAB Or FileFormat = eSupportedOutputFormats.eXLSOnlyCAB Then
                ' CAB output depends on makecab.exe in the update repository folder; if it is
                ' missing, this raises immediately rather than at the end.
                If DoesFileExist(WrapPath(GSesh("UpdateRepositoryPath")) & "makecab.exe") = False Then
                    On Error GoTo 0
                    GLOB.AXLentAdmin.Errors("FILE_NOT_EXIST").RaiseMe(WrapPath(GSesh("UpdateRepositoryPath")) & "makecab.exe")
                End If
                If Compress(WrapPath(GSesh("UpdateRepositoryPath")) & "makecab.exe", strFileName, FileName) = True Then
                    'ok....
                Else
                    'fail.....
                End If
                ' Compress raises when it fails, and under Resume Next that error would be cleared
                ' by the next call that sets its own error handling, so it is raised here, before
                ' the temp file is removed and the output is reported.
                If Err.Number Then
                    ' The description is captured first because On Error GoTo 0 clears Err.
                    strMsg = Err.Description
                    On Error GoTo 0
                    GLOB.AXLentAdmin.Errors("ERROR_GENERATING_OUTPUT").RaiseMe(FileName, strMsg)
                End If

            ElseIf FileFormat = eSupportedOutputFormats.eGZIP Then

                ' The GZIP path compresses with a key taken from the session settings, and its
                ' temporary file is kept rather than deleted below.
                CompressFileToGZip(strFileName, GSesh("CompressEncrypKey"))

            End If

            If blnOpenBookFull Then
                ' Rebinding moBook to a new book from the temporary file keeps an open workbook
                ' for the rest of the run once the file itself is removed.
                moBook = goIxsaNixFactory.Workbooks.Add(strFileName)
            End If

            If FileFormat <> eSupportedOutputFormats.eGZIP Then
                Kill(strFileName)
            End If

        Else
            ' PDF export covers only the active sheet, opens the result only in interactive runs,
            ' and does not touch alert state.
            If FileFormat = eSupportedOutputFormats.ePDF Then
                If goIxsaNixFactory.ExcelVersion >= 12 Then
                    ' PDF support only available in Excel 2007+
                    moBook.ActiveSheet.ExportAsFixedFormat(Type:=0, FileName:=FileName, Quality:=0, IncludeDocProperties:=True, _
                                                       IgnorePrintAreas:=False, _
                                                       OpenAfterPublish:=IIf(gblnUnattendedExec Or eLaunchMode = eRunMode.eRunReportRequest Or eLaunchMode = eRunMode.eRunReportRequestCmd, False, True))
                    If Err.Number = 5 Then
                        ' The Microsoft PDF - addim not installed
                        On Error GoTo 0
                        GLOB.AXLentAdmin.Errors("EXCEL_PDF_ADDIN_NOT_INSTALLED").RaiseMe()
                    End If
                Else
                    On Error GoTo 0
                    GLOB.AXLentAdmin.Errors("FUNCTION_NOT_SUPPORTED_BY_EXCEL_VERSION").RaiseMe({GLOB.AXLentAdmin.GetLabel("ACT_FILE_CREATION", {"PDF"}), goIxsaNixFactory.ExcelVersion})
                End If
            Else
                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, False, blnDisableAlerts)
                    blnSetDisableAlerts = True
                End If

                ' moBook is rebound to the target file, because SaveAs is used rather than
                ' SaveCopyAs.
                moBook.SaveAs(FileName:=FileName, FileFormat:=MapFormatToXLFormat(FileFormat))

                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, blnDisableAlerts)
                    blnSetDisableAlerts = False
                End If

            End If
        End If

        ' Any error swallowed since the start surfaces here: alerts are restored if they are still
        ' suppressed, then the original description is raised under ERROR_GENERATING_OUTPUT.
        If Err.Number Then
            strMsg = Err.Description

            If blnSetDisableAlerts Then
                If Not UseXMLRendering Then
                    SetExcelDisplayAlertState(objObtaNor, blnDisableAlerts)
                    blnSetDisableAlerts = False
                End If
            End If

            On Error GoTo 0
            GLOB.AXLentAdmin.Errors("ERROR_GENERATING_OUTPUT").RaiseMe(FileName, strMsg)
        Else
            On Error GoTo 0
            ' Output file generated event to track logging
            If SavedAs > "" Then
                SavedAs = SavedAs & vbCrLf
            End If

            ' SavedAs accumulates paths one per line; after SaveReport stores an instance path,
            ' generating a PDF leaves both paths in it, separated by CRLF.
            SavedAs = SavedAs & FileName
            RaiseEvent OutputFileGenerated(FileName, True)
        End If

        objObtaNor = Nothing

    End Sub

    ''' <summary>
    ''' The old value is written to BeforeState before the new one is set. Callers pass
    ''' blnDisableAlerts when switching alerts off and pass it back as the value when restoring.
    ''' Under XML rendering nothing happens and BeforeState is left unchanged.
    ''' </summary>
    Private Sub SetExcelDisplayAlertState(ByRef ExcelAppObject As Object, ByVal DisplayAlerts As Boolean, Optional ByRef BeforeState As Boolean = False)
        If UseXMLRendering = False Then
            Dim blnTmpBookAlertState As Boolean
            blnTmpBookAlertState = ExcelAppObject.DisplayAlerts
            BeforeState = blnTmpBookAlertState
            ExcelAppObject.DisplayAlerts = DisplayAlerts
        End If
    End Sub

    Private Sub RefreshPivotTables(ByRef TheBook As Object)
        If GSesh("DataOutViaQueryTable") = True Then
            ' Same flow for both XLS and XLSX, since both will use a query table 
            modIxsaNixAdmin.RefreshPivotTables(TheBook)
        Else
            modIxsaNixAdmin.RefreshPivotTables(TheBook)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the hook object from the CLSID string and calls the named method with the book as
    ''' its only argument. On failure, interactive runs ask whether to abort; unattended runs only
    ''' log the error and continue.
    ''' </summary>
    Private Sub RunPostHook(ByRef TheBook As Object, ByVal PostRenderHookCLSID As String, ByVal PostRenderHookCallMethod As String)

        Dim objHook As Object

        On Error GoTo ErrHand

        objHook = TryGetObject(PostRenderHookCLSID)
        CallByName(objHook, PostRenderHookCallMethod, vbMethod, TheBook)


        Exit Sub
ErrHand:

        Dim strDesc As String
        Dim lngErrNumber As Integer

        strDesc = Err.Description
        lngErrNumber = Err.Number

        If Not gblnUnattendedExec Then
            Dim strMsg As String
            strMsg = GLOB.AXLentAdmin.GetLabel("PROMPT_ABORT_REPORT", {strDesc})
            Dim Style As MsgBoxStyle = vbCritical + vbYesNo + vbSystemModal + vbQuestion

            Dim Title, Help As String
            Dim lngCtx As Integer

            Title = gstrSystemName & " " & GLOB.AXLentAdmin.GetLabel("ERROR_HEAD")
            Help = ""

            ' Answering No continues the report, and the sub returns normally; Yes raises
            ' USER_ABORTED.
            If MsgBox(strMsg, Style, Title) = MsgBoxResult.No Then
                Exit Sub
            Else
                GLOB.AXLentAdmin.Errors("USER_ABORTED").RaiseMe(New Object() {GLOB.AXLentAdmin.GetLabel("HEAD_REPORT_EXECUTE")})
            End If
        Else
            GLOB.Logger.LogError(lngErrNumber, , strDesc, CLogging.eLogErrorStyles.eSimple)
        End If


    End Sub

    ''' <summary>
    ''' Gets and strips a leading * that brings the Excel Application to the front before running the macro
    ''' and a trailing * that sends the Excel Application to the back after running the macro.
    ''' </summary>
    ''' <param name="MacroName">The macro name, returned without the control symbols.</param>
    Private Sub GetAndStripOutExcelZOrderControlSymbols(ByRef MacroName As String, ByRef PreRunBringExcelToFront As Boolean, ByRef PostRunSendExcelToBack As Boolean)

        ' Trimming first stops surrounding spaces from hiding the symbols. A name made only of the
        ' symbol sets the front flag and becomes empty, so the trailing test then fails.
        MacroName = Trim(MacroName)

        ' Both flags are reset so that values passed in by the caller never leak through.
        PreRunBringExcelToFront = False
        PostRunSendExcelToBack = False

        If Left(MacroName, 1) = MACRO_EXCEL_WINDOW_ZORDER_CONTROL_SYMBOL Then
            PreRunBringExcelToFront = True
            MacroName = Mid(MacroName, 2)
        End If

        If Right(MacroName, 1) = MACRO_EXCEL_WINDOW_ZORDER_CONTROL_SYMBOL Then
            PostRunSendExcelToBack = True
            MacroName = Left(MacroName, Len(MacroName) - 1)
        End If

    End Sub

    ''' <summary>
    ''' Get a leading ~ that represents the post run Macro not to attempt to refresh or replace the excel links
    ''' </summary>
    Private Sub GetAndStripOutPostMacroControlSymbols(ByRef MacroName As String, ByRef PostRunSkipRefreshLinks As Boolean)

        MacroName = Trim(MacroName)

        ' Only a leading symbol is recognised; one in any other position stays in the name.
        PostRunSkipRefreshLinks = False

        If Left(MacroName, 1) = MACRO_EXCEL_NO_REFRESH_AFTER_RUN_SYMBOL Then
            PostRunSkipRefreshLinks = True
            MacroName = Mid(MacroName, 2)
        End If

    End Sub

#End Region

#Region "Cancellation Support"

    ''' <summary>
    ''' The optional delay gives a pending cancel request time to register before the flag is read.
    ''' On cancel, the Cancelling and Cancelled events and the forced close happen only when a book
    ''' exists. Error -1 is raised in every cancelled case to unwind the caller.
    ''' </summary>
    Private Sub CancelIfNeeded(Optional ByVal DelayForUserCancel As Boolean = True)

        If DelayForUserCancel Then
            DelaySleep(30, True)
        End If

        If mblnAttemptedCancel Then

            If moBook Is Nothing = False Then
                RaiseEvent Cancelling()
                If mblnBookIsOpen Then
                    ForceBookClose(moBook)
                End If
                RaiseEvent Cancelled()
            End If

            Err.Raise(-1)
        End If

    End Sub

#End Region

#Region "Error Handling"

    Public ReadOnly Property ErrorsOccurred() As Boolean
        Get
            ErrorsOccurred = mblnErrorsOccurred
        End Get
    End Property

#End Region

#Region "Outputs Support"
    ''' <summary>
    ''' A cursor of -1 is moved lazily to the array's lower bound on first read, and it is never
    ''' advanced here. When OutPutRanges is not an array, the result is 1.
    ''' </summary>
    Private ReadOnly Property CurrOutputSheet() As Object
        Get
            If mlngOutputSheetSetCursor = -1 Then
                If IsArray(OutPutRanges) Then mlngOutputSheetSetCursor = LBound(OutPutRanges, 1)
            End If

            If IsArray(OutPutRanges) Then
                CurrOutputSheet = OutPutRanges(mlngOutputSheetSetCursor)
            Else
                CurrOutputSheet = 1
            End If
        End Get
    End Property

    ''' <summary>
    ''' LBound and UBound raise if OutPutRanges is not an array, so these bounds assume ranges were
    ''' supplied.
    ''' </summary>
    Private ReadOnly Property OutputSheetLBound() As Integer
        Get
            OutputSheetLBound = LBound(OutPutRanges, 1)
        End Get
    End Property

    Private ReadOnly Property OutputSheetUBound() As Integer
        Get
            OutputSheetUBound = UBound(OutPutRanges, 1)
        End Get
    End Property

    Private ReadOnly Property OutputSheetRangeCount() As Integer
        Get
            ' Bounds 0 to 2 give 2 - 0 + 1 = 3 ranges.
            OutputSheetRangeCount = OutputSheetUBound() - OutputSheetLBound() + 1
        End Get
    End Property
#End Region


End Class
