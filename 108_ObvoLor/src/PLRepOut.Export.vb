' Exports one report to a file. It joins the report, container and expression data, fetched as XML
' strings, into a text buffer separated by SPLITTER. That buffer goes into a temporary binary file
' after an info record, followed by the bytes of any spreadsheet template. The top-level call then
' copies or compresses the temporary file to a destination chosen by the user. Union and sub-query
' reports call ExportReport again for each child with AppendToFile set, which merges the children
' into the parent's file before it is saved. The chosen metabase version is kept in a field, so
' the parent and every child share it.
Option Strict Off
Option Explicit On
Imports ObvoLor.modCommonExtensions

Partial Public Class PLRepOut

	''' <summary>
	''' Separates the sections of the export buffer, and is passed to MergeFiles so that appended
	''' child exports are delimited the same way.
	''' </summary>
	Private Const SPLITTER As String = "<-!||!->"
	''' <summary>
	''' Progress is redrawn only after the position moves more than this many bytes past the last
	''' redraw; from zero, the first redraw is at byte 5001 and the next at 10002.
	''' </summary>
	Private Const UPDATE_SCREEN_INCREMENT As Integer = 5000

    ''' <summary>
    ''' Target metabase version for exports; empty means not yet chosen. It outlives the call, so
    ''' the user is asked once and recursive child exports reuse the parent's choice. Only a
    ''' cancelled choice resets it to empty.
    ''' </summary>
    Private mstrExportMetabaseVersion As String

    ''' <summary>
    ''' Builds the temporary file, then either appends it to ExportFileName (when AppendToFile) or
    ''' asks for a destination and writes it there. The temporary file is deleted on both the
    ''' success and the error path. Child exports pass their parent's output file in ExportFileName
    ''' with AppendToFile True.
    ''' </summary>
    Public Function ExportReport(ByVal ReportID As Integer, ByVal ContainerID As Integer, ByVal ReportName As String, ByVal OriginalConName As String, ByVal OriginalConType As String, Optional ByVal CompressPath As String = "", Optional ByVal ExportFileName As String = "", Optional ByVal AppendToFile As Boolean = False, Optional ByVal SystemLicenseLevel As Integer = 1, Optional ByVal AbsolutePathing As Boolean = False, Optional ByVal TemplatesFolder As String = "")
        Const ProcName As String = "ExportReport"
        Dim handleError As Object
        Dim intExpFH As Short
        Dim intTmpFH As Short
        Dim bytTmp As Byte
        Dim strExportBuffer As String
        Dim strNewTmpFile As String
        Dim blnStart As Boolean
        Dim lngNext As Integer
        Dim lngDiv As Integer
        Dim lngStart As Integer
        Dim lngCur As Integer
        Dim lngEnd As Integer
        Dim strRetVal As String
        Dim strClearRanges As String
        Dim blnHasAttributes As Boolean
        Dim bytBinaryAttributes() As Byte
        Dim lngNewLine As Integer
        Dim strNewLine As String
        Dim udtReportInfo As udtRepInfo
        Dim blnOKToExport As Boolean
        Dim blnIsUnion As Boolean
        Dim blnIsSQL As Boolean
        Dim blnFileWritten As Boolean
        Dim lngLastProgressMark As Integer
        Dim lngPathNum As Integer
        Dim strPath() As String
        Dim strTemplateFile As String
        Dim blnClearRanges As Boolean
        Dim blnRangesBeingCleared As Boolean

        Dim arrChildID As Object = Nothing
        Dim arrChildName As Object = Nothing
        Dim arrChildContID As Object = Nothing
        Dim arrSubQueryChildID As Object = Nothing
        Dim arrSubQueryChildName As Object = Nothing
        Dim arrSubQueryChildContID As Object = Nothing
        Dim blnIsCubeDefinition As Boolean
        Dim blnIsETLDefinition As Boolean


        ' Every failure, including cancellation, lands in the handler below, which closes open
        ' files, deletes the temporary file and re-raises.
        On Error GoTo ExportReport_Error

        ' Appending calls never ask. Answering Yes leaves the flag False, so the question comes
        ' back on the next top-level export; answering No sets it True and stops further prompts.
        If Not mblnExportInNewVersionedFormat Then
            If Not AppendToFile And (mblnIncrementVersionOnExport Or mblnRequireSystemType Or mblnRequirereportFunctionalType Or mblnRequireTargetConnectionSpecifier Or mblnRequireTargetFolderSpecifier) Then
                If MsgBox("Is this report being exported for an older version of Evdavia/Intelligence in the market where OBVOLOR.DLL may be older than version 6.8.0.382 (Built December 2010)?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                    mblnExportInNewVersionedFormat = False
                Else
                    mblnExportInNewVersionedFormat = True
                End If
            Else
                'leave as it is
            End If
        End If
        '------------------------------------------------------------

        If mblnRequestedExportWithReportProtection Or SystemLicenseLevel = eLicenseLevel.eDeveloper Or SystemLicenseLevel = eLicenseLevel.eMaster Then
            ' Child exports that are being appended switch off the export options before any
            ' dialog.
            If AppendToFile Then
                uExpOptions.UseExportOptions = False
            End If
            ' Only the creator check opens the options dialog; cancelling it raises
            ' EXPORT_CANCELLED, which the handler re-raises unchanged.
            If IsExporterCreator(ContainerID) Then
                If Not UserSelectExportOptions(ContainerID, ReportName) Then
                    GLOB.ObvoLor.Errors("EXPORT_CANCELLED").RaiseMe()
                    Exit Function
                End If
            Else
                ' Use the default values (do nothing)
            End If
        End If

        ' Without a connection nothing is read or written; the user is warned and the call
        ' returns.
        If Connection Is Nothing Then
            MsgBox(GRES.MSG_WARNING_EXPORTREPORT_CONNECTIONNOTSET)
            Exit Function
        End If

        ' The current metabase version. When the chosen export version equals it, the section
        ' readers get an empty version string instead of the chosen one.
        Dim strCompatableMBVersion As String = GetMetabaseVersion()

        'Prompt the user to select a metabase version to export report, before exporting
        If mstrExportMetabaseVersion = vbNullString Then
            Dim intIndex As Integer
            ' Only metabases above 5.0.1 offer a choice of target version.
            If strCompatableMBVersion > "5.0.1" Then
                Dim strVers() As String = GetMetabaseVerOptions() ' Get metabase versions less than the current one.
                ' A choice is shown only when more than one version is offered. UserSelectOption
                ' returns -1 on cancel, which is stored as "-1" and handled just below.
                If UBound(strVers) > LBound(strVers) Then ' There are some versions to choose from.
                    If PromptExportMetabaseVersion Then
                        intIndex = UserSelectOption(GetIndexArray(strVers.Length), strVers, GRES.TITLE_OBVOLOR_EXPORTREPORT_MBASEVER, GRES.LABEL_OBVOLOR_EXPORTREPORT_MBASEVER, "article.asp?CODE=REP_EXP_MB&SOLID=" & mlngSolutionID, "OK", GRES.LAB_BUTTON_CANCEL)
                        If intIndex = -1 Then mstrExportMetabaseVersion = "-1" Else mstrExportMetabaseVersion = strVers(intIndex)
                    Else
                        mstrExportMetabaseVersion = strCompatableMBVersion
                    End If
                Else
                    mstrExportMetabaseVersion = strCompatableMBVersion
                End If
                ' "-1" counts as cancelling the version choice; the next export asks again.
                If mstrExportMetabaseVersion = "-1" Then
                    mstrExportMetabaseVersion = vbNullString
                    GLOB.ObvoLor.Errors("EXPORT_CANCELLED").RaiseMe()
                End If
            Else
                '5.0.1 block version two cannot be imported in multiple 5.0.1 updates.  To avoid confusion this
                'wizard is not displayed to the user and the block is exported as it was in the database.
                mstrExportMetabaseVersion = strCompatableMBVersion
            End If
        End If

        ' The child IDs, names and container IDs are looked up as parallel arrays and read with
        ' the same index in the recursive export loop further down.
        blnIsUnion = IsUnionReportOrETLPackage(ReportID)
        If blnIsUnion Then
            arrChildID = GetUnionChildren(ReportID, "")
            arrChildName = GetReportNames(arrChildID)
            arrChildContID = GetContainerIDs(arrChildID)
        End If
        ' The sub-query children are gathered the same way as union children, into their own three
        ' parallel arrays.
        blnIsSQL = UsesSubQueryReport(ReportID)
        If blnIsSQL Then ' Include for SQL Expression Blocks as well
            arrSubQueryChildID = GetSubQueryChildren(ReportID)
            arrSubQueryChildName = GetReportNames(arrSubQueryChildID)
            arrSubQueryChildContID = GetContainerIDs(arrSubQueryChildID)
        End If
        ' These flags decide whether a second, cube-specific expression section is added, and
        ' which file type and prefix the save dialog offers.
        blnIsCubeDefinition = IsCubeDefinition(ReportID)
        blnIsETLDefinition = IsETLDefinition(ReportID)

        'Doesn't make sense to continue exporting a report that isn't in 
        'a known good state.
        ' This routine raises an error to report back to the caller.
        AssertCanExport(ReportID)


        ' Each of these prompts runs only when exporting in the new versioned format with its
        ' matching requirement flag set.
        If mblnRequireSystemType And mblnExportInNewVersionedFormat Then
            UserSetSystemType(ReportID)
        End If

        If mblnRequirereportFunctionalType And mblnExportInNewVersionedFormat Then
            UserSetReportType(ReportID)
        End If

        If mblnRequireTargetConnectionSpecifier And mblnExportInNewVersionedFormat Then
            UserSetTargetConnectionName(ReportID)
        End If

        If mblnRequireTargetFolderSpecifier And mblnExportInNewVersionedFormat Then
            UserSetTargetFolderName(ReportID)
        End If


        '+++ VERSION 7.1.6 +++
        If mblnIncrementVersionOnExport And mblnExportInNewVersionedFormat Then
            ' Runs only in the new format with increment requested; initialisation is called
            ' before the increment.
            InitialisReportInternalVersionIfRequired(ReportID)
            IncrementReportInternalVersion(ReportID)
        End If
        '++++++++++++++++++++

        strExportBuffer = GetRepInfo(ReportID, IIf(mstrExportMetabaseVersion = strCompatableMBVersion, "", mstrExportMetabaseVersion)) & SPLITTER & GetContainerInfo(ContainerID, IIf(mstrExportMetabaseVersion = strCompatableMBVersion, "", mstrExportMetabaseVersion)) & SPLITTER & GetContainerExpressionInfo(ContainerID, IIf(mstrExportMetabaseVersion = strCompatableMBVersion, "", mstrExportMetabaseVersion)) & SPLITTER & GetReportExpressionInfo(ReportID, IIf(mstrExportMetabaseVersion = strCompatableMBVersion, "", mstrExportMetabaseVersion), False) & SPLITTER
        ' Export cube defs
        strExportBuffer &= IIf(blnIsCubeDefinition, GetReportExpressionInfo(ReportID, IIf(mstrExportMetabaseVersion = strCompatableMBVersion, "", mstrExportMetabaseVersion), True) & SPLITTER, "")

        ' With AbsolutePathing, TemplatesFolder is joined to the template name with no separator
        ' added, so the folder value has to end with one.
        strTemplateFile = GetTemplateName(ReportID)
        If AbsolutePathing Then
            If Trim(strTemplateFile) > vbNullString Then
                strTemplateFile = TemplatesFolder & strTemplateFile
            End If
        End If

        ' The whole buffer is encoded as UTF-16, two bytes per character. For example, a
        ' 3000-character buffer gives 6000 bytes and one progress redraw at byte 5001.
        bytBinaryAttributes = System.Text.Encoding.Unicode.GetBytes(strExportBuffer)

        ' A temporary file is created with the "POUT" prefix. It is deleted after the save step or
        ' in the error handler.
        strNewTmpFile = CreateTempFile("POUT")

        If IsArray(bytBinaryAttributes) Then
            intTmpFH = FreeFile()
            FileOpen(intTmpFH, strNewTmpFile, OpenMode.Binary)
            ' Marks the temporary file as existing, so both the normal end and the error handler
            ' know to delete it.
            blnStart = True

            If strCompatableMBVersion >= "6.8.4" Then
                udtReportInfo = GetExportInfo(ReportName, ReportID, ContainerID, OriginalConName, OriginalConType, AbsolutePathing, TemplatesFolder) ' blnIsUnion Implicit in the call
            Else
                udtReportInfo = GetExportInfo(ReportName, ReportID, ContainerID, OriginalConName, OriginalConType, AbsolutePathing, TemplatesFolder)
            End If
            ' The file layout is the info record first, then the buffer bytes, then any template
            ' bytes, because each FilePut continues from the current position.
            FilePut(intTmpFH, udtReportInfo)

            ' Bytes are written one at a time so that progress can be shown during long buffers.
            For lngCur = LBound(bytBinaryAttributes) To UBound(bytBinaryAttributes)
                FilePut(intTmpFH, bytBinaryAttributes(lngCur)) ' Append Need Write File Spec

                If lngCur - lngLastProgressMark > UPDATE_SCREEN_INCREMENT Then
                    Call ShowSimpleProgress(lngCur, UBound(bytBinaryAttributes) + 1, LBound(bytBinaryAttributes), "Exporting Report Information [" & ReportName & "]...") ' 4965BLL Msgbox removed
                    lngLastProgressMark = lngCur
                End If
            Next lngCur
            ' Passes -1 once the attribute bytes are written, the same value the error handler
            ' uses when ending progress.
            Call ShowSimpleProgress(-1, 1, 1, "")  '4965BLL Msgbox removed
            ' A template name means the report carries a spreadsheet whose bytes are appended
            ' after the buffer.
            If Len(Trim(strTemplateFile)) > 0 Then '     Export could be from a spreadsheet report
                strClearRanges = GetExportClearRanges(ReportID)
                If strClearRanges > vbNullString Then '      There are ranges that should be cleared before the export
                    ' The check is case-insensitive, and Mid from 9 strips the eight-character
                    ' prefix; "confirm:A1:B5" leaves "A1:B5" and asks the user first. Without the
                    ' prefix, ranges are cleared without asking.
                    If UCase(strClearRanges) Like "CONFIRM:*" Then
                        strClearRanges = Mid(strClearRanges, 9)
                        blnClearRanges = MsgBox(GRES.PROMPT_EXPORTREPORT_CLEARRANGE(strClearRanges), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GRES.PROMPT_TITLE_EXPORTREPORT_CLEARRANGE) = MsgBoxResult.Yes
                    Else
                        blnClearRanges = True
                    End If
                    If blnClearRanges Then
                        blnRangesBeingCleared = True
                        Call ShowSimpleProgress(1, 2, 0, GRES.ARG_SIMPLEPROGRESS_EXPORTREPORT_CLEARINGRANGES(ReportName))
                        ' The path ClearBookRanges returns replaces the template path, and that
                        ' file is deleted once its bytes are copied.
                        strTemplateFile = ClearBookRanges(Trim(strTemplateFile), strClearRanges)
                        Call ShowSimpleProgress(2, 2, 0, GRES.ARG_SIMPLEPROGRESS_EXPORTREPORT_CLEAREDRANGES(ReportName))
                    End If
                End If

                ' The template is copied byte by byte after the buffer; lngNext is set here but
                ' not read later in this method.
                intExpFH = FreeFile()
                FileOpen(intExpFH, strTemplateFile, OpenMode.Binary)
                lngNext = 1

                ' The file length is used only as the progress total for the template copy.
                lngEnd = CInt(FileLen(strTemplateFile))

                For lngCur = 1 To LOF(intExpFH)
                    FileGet(intExpFH, bytTmp) ' Append Need Write File Spec
                    FilePut(intTmpFH, bytTmp) ' Append Need Write File Spec

                    ' lngLastProgressMark is not reset after the attribute loop, so the first
                    ' template refresh waits until the template position passes the last attribute
                    ' refresh position by more than 5000.
                    If lngCur - lngLastProgressMark > UPDATE_SCREEN_INCREMENT Then
                        Call ShowSimpleProgress(lngCur, lngEnd + 1, 1, GRES.ARG_SIMPLEPROGRESS_EXPORTREPORT_EXPORTINGTEMPLATE(ReportName))
                        lngLastProgressMark = lngCur
                    End If
                Next lngCur

                ' Zeroing the handle stops the error handler from closing it a second time.
                FileClose(intExpFH)
                intExpFH = 0
                If blnRangesBeingCleared Then
                    Kill(strTemplateFile)
                End If
                Call ShowSimpleProgress(-1, lngEnd + 1, 1, "")
            End If
            ' The temporary file must be closed before it is merged, copied or compressed; zeroing
            ' the handle has the same purpose as above.
            FileClose(intTmpFH)
            intTmpFH = 0
            ' When appending, the existing file named by ExportFileName is the target.
            If ExportFileName > vbNullString And AppendToFile Then
                strRetVal = ExportFileName
            End If
            ' For a top-level call, the given name is stored so the save dialog is skipped.
            ' Nothing in this method clears it, so later exports reuse it.
            If ExportFileName > vbNullString And Not AppendToFile Then
                mstrRequestedExportFileName = ExportFileName
            End If

            If AppendToFile Then
                ' Adds the freshly written temporary file to the end of the target file, separated
                ' by SPLITTER.
                MergeFiles(strRetVal, strNewTmpFile, SPLITTER)
            End If

            ' Each child is exported after this file is closed and before the save step. It
            ' appends into strRetVal if set, otherwise into this call's temporary file, so the
            ' saved file already holds the children. A child that is itself a union repeats this
            ' recursively.
            If blnIsUnion Then
                ' Need to split union into indivdual reports and export the is child reports
                For lngCur = LBound(arrChildID) To UBound(arrChildID)
                    ExportReport(arrChildID(lngCur), arrChildContID(lngCur), arrChildName(lngCur), "", "", "", IIf(strRetVal > vbNullString, strRetVal, strNewTmpFile), True, SystemLicenseLevel, AbsolutePathing, TemplatesFolder)
                Next lngCur
            End If

            ' Sub-query children are appended in the same way, after any union children.
            If blnIsSQL Then
                ' Need to split sub query reports into indivdual reports and export the child reports
                For lngCur = LBound(arrSubQueryChildID) To UBound(arrSubQueryChildID)
                    ExportReport(arrSubQueryChildID(lngCur), arrSubQueryChildContID(lngCur), arrSubQueryChildName(lngCur), "", "", "", IIf(strRetVal > vbNullString, strRetVal, strNewTmpFile), True, SystemLicenseLevel, AbsolutePathing, TemplatesFolder)
                Next lngCur
            End If

            ' Only a non-appending (top-level) call picks a destination and writes the final
            ' output.
            If AppendToFile = False Then
                If mstrRequestedExportFileName > vbNullString Then
                    strRetVal = mstrRequestedExportFileName
                Else
                    ' A non-empty CompressPath selects the compressed save types, whose names end
                    ' in "_"; otherwise the plain types are offered. Cube definitions are checked
                    ' before ETL definitions.
                    If CompressPath > vbNullString Then '             For compressed exports
                        If blnIsCubeDefinition Then  '             COMPRESSED CUBE DEFINITION Expected start with "ol_"
                            strRetVal = GetFileName("SAVE", GRES.ARG_GETFILE_EXPORTREPORT_CUBECOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_EXPORTREPORT_SAVEASTITLE, "ol_", ReportName, False)
                        Else
                            If blnIsETLDefinition Then  '             COMPRESSED ETL DEFINITION Expected start with "el_"
                                strRetVal = GetFileName("SAVE", GRES.ARG_GETFILE_EXPORTREPORT_ETLCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_EXPORTREPORT_SAVEASTITLE, "el_", ReportName, False)
                            Else '             COMPRESSED DEFINITION Expected start with "al_"
                                strRetVal = GetFileName("SAVE", GRES.ARG_GETFILE_EXPORTREPORT_OTHERCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_EXPORTREPORT_SAVEASTITLE, "al_", ReportName, False)
                            End If
                        End If
                    Else
                        If blnIsCubeDefinition Then  '             NON-COMPRESSED CUBE DEFINITION
                            strRetVal = GetFileName("SAVE", GRES.ARG_GETFILE_EXPORTREPORT_CUBENONCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_EXPORTREPORT_SAVEASTITLE, "olx", ReportName, False)
                        Else
                            If blnIsETLDefinition Then  '             NON-COMPRESSED ETL DEFINITION
                                strRetVal = GetFileName("SAVE", GRES.ARG_GETFILE_EXPORTREPORT_ETLNONCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_EXPORTREPORT_SAVEASTITLE, "elx", ReportName, False)
                            Else '             NON-COMPRESSED DEFINITION
                                strRetVal = GetFileName("SAVE", GRES.ARG_GETFILE_EXPORTREPORT_OTHERNONCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_EXPORTREPORT_SAVEASTITLE, "alx", ReportName, False)
                            End If
                        End If
                    End If
                End If

                ' A compressed file name needs the compression tool to be present
                If (UCase(Right(Trim(strRetVal), 4)) = ".AL_" Or UCase(Right(Trim(strRetVal), 4)) = ".OL_" Or UCase(Right(Trim(strRetVal), 4)) = ".EL_") And Not DoesFileExist(CompressPath, False) Then
                    ' The compressed format is chosen from the name's last four characters (.AL_,
                    ' .OL_ or .EL_, in any case), and the file at CompressPath must exist. This
                    ' error is wrapped as EXPORT_FAILED by the handler.
                    Err.Raise(vbObjectError, "", GRES.ERROR_GETREPIMPORTFILEDETAILS_FILENOTEXIST(CompressPath))
                End If

                ' An empty name writes nothing, but the temporary file is still deleted below.
                If Len(strRetVal) > 0 Then '         User specified a file.
                    If DoesFileExist(strRetVal, False) Then
                        ' An existing file is overwritten only after confirmation; when
                        ' mlngSolutionID is 20 the prompt is system-modal.
                        If MsgBox(GRES.PROMPT_EXPORTREPORT_SAVEASFILEEXISTS(strRetVal), IIf(mlngSolutionID = 20, MsgBoxStyle.SystemModal + MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle.Question + MsgBoxStyle.YesNo), GRES.PROMPT_TITLE_EXPORTREPORT_SAVEASFILEEXISTS) = MsgBoxResult.Yes Then ' DB File already exists
                            If UCase(Right(Trim(strRetVal), 4)) = ".AL_" Or UCase(Right(Trim(strRetVal), 4)) = ".OL_" Or UCase(Right(Trim(strRetVal), 4)) = ".EL_" Then '         Name the file like this and still do a compressed import?
                                ' The compressed output is made from the temporary file with the
                                ' tool at CompressPath; other names get a plain byte copy.
                                Compress(CompressPath, strNewTmpFile, strRetVal)
                            Else
                                FileCopy(strNewTmpFile, strRetVal)
                            End If
                            blnFileWritten = True
                        Else
                            blnFileWritten = False
                        End If
                    Else
                        If UCase(Right(Trim(strRetVal), 4)) = ".AL_" Or UCase(Right(Trim(strRetVal), 4)) = ".OL_" Or UCase(Right(Trim(strRetVal), 4)) = ".EL_" Then '     Name the file like this and still do a compressed import?
                            Compress(CompressPath, strNewTmpFile, strRetVal)
                        Else
                            FileCopy(strNewTmpFile, strRetVal)
                        End If
                        blnFileWritten = True
                    End If
                    ' The version-control text file holds only the buffer text, not the info
                    ' record or template bytes. It is named after the destination with ".txt"
                    ' added, and is written even when the overwrite was declined.
                    If mblnCreateTextFileForVersionControl Then
                        Call msubCreateTextFileForVersionControl(strExportBuffer, strRetVal & ".txt", True)
                    End If
                    ' The success message needs both the option and an actual write, so a declined
                    ' overwrite shows nothing.
                    If PromptExportSucceed And blnFileWritten Then
                        MsgBox(GRES.MSG_EXPORTSUCCEEDED(mstrAdminToolAlias, mstrReportManagerAlias), MsgBoxStyle.Information, GRES.MSG_TITLE_EXPORTSUCCEEDED_FILEEXISTS)
                    End If
                Else
                    'No export needed...
                End If
            End If

            ' The temporary file is deleted only once the save step has run; for appending calls
            ' that is after the merge.
            If blnStart Then
                If DoesFileExist(strNewTmpFile, False) Then
                    Kill(strNewTmpFile)
                End If
                blnStart = False
            End If
        Else
            'Empty file - Would only happen if error in print driver
        End If
        Exit Function


' The error details are captured first, because the file closing and deletion below could change
' Err.
ExportReport_Error:
        Dim strError As String
        Dim lngErr As Integer
        Dim strSource As String

        strError = Err.Description
        lngErr = Err.Number
        strSource = Err.Source

        ' A non-zero handle means the file is still open, since handles are zeroed right after
        ' each normal close.
        If intTmpFH > 0 Then
            FileClose(intTmpFH)
        End If
        If intExpFH > 0 Then
            FileClose(intExpFH)
        End If
        If blnStart Then
            If DoesFileExist(strNewTmpFile, False) Then
                Kill(strNewTmpFile)
            End If
            blnStart = False
        End If

        ' A cancellation is re-raised as is. An EXPORT_FAILED coming from a nested child export is
        ' passed on through PushError/PopError rather than wrapped again. Any other error becomes
        ' EXPORT_FAILED carrying the original description, number and source.
        Select Case lngErr
            Case GLOB.ObvoLor.Errors("EXPORT_CANCELLED").Number
                ShowSimpleProgress(-1, 0, 0, "") '4965BLL Msgbox removed
                GLOB.ObvoLor.Errors("EXPORT_CANCELLED").RaiseMe()
            Case GLOB.ObvoLor.Errors("EXPORT_FAILED").Number
                Call PushError(lngErr, strSource, strError, "", "")
                Call PopError(CError.RaiseActions.eRaiseAndClear)
            Case Else
                ShowSimpleProgress(-1, 0, 0, "") '4965BLL Msgbox removed
                GLOB.ObvoLor.Errors("EXPORT_FAILED").RaiseMe(New Object() {strError, lngErr, strSource})
        End Select
    End Function

    ''' <summary>
    ''' Reads the report row as an XML string for the target version. An empty version string means
    ''' the current metabase, and IncludeFieldsUpToForReport decides which columns the target
    ''' version gets.
    ''' </summary>
    Private Function GetRepInfo(ByVal ReportID As Integer, ByVal strCompatableMBVersion As String) As String 'MUST RETURN SELECT....
        Dim strSQL As String
        Dim vTerm As String
        Dim strConnectionVariable As String
        Dim blnReplaceConnectionVariable As Boolean

        ' The field list is comma-joined, with names in square brackets, which the Replace below
        ' depends on.
        strSQL = GetFieldListWithMBOmmisions("report", IncludeFieldsUpToForReport(strCompatableMBVersion))

        ' A numeric stored value is taken as a connection_info id and exported as that
        ' connection's name. For example, a stored "12" whose connection is named Sales becomes
        ' 'Sales' AS [pump_targ_conn_name]. Non-numeric values, or ids with no name, are left as
        ' they are.
        If InStr(strSQL, "pump_targ_conn_name") > 0 Then
            vTerm = MapNull(GData.GetDataValue("SELECT pump_targ_conn_name FROM [report] WHERE id = " & ReportID), "")
            If vTerm > vbNullString Then
                'Column name here pump_targ_conn_name is dodgy.
                'just a marker which is used by LI to direct from the pump the job to connect to the DMO and resolve the connection string from the connection variable name.
                'Rename to identify the source connection, but we still need to get the target db name.
                If IsNumeric(vTerm) Then
                    strConnectionVariable = MapNull(GData.GetDataValue("SELECT name FROM [connection_info] WHERE id = " & vTerm), "")
                    blnReplaceConnectionVariable = strConnectionVariable > vbNullString
                End If
                If blnReplaceConnectionVariable Then
                    strSQL = Replace(strSQL, "[pump_targ_conn_name]", "'" & strConnectionVariable & "' AS [pump_targ_conn_name]")
                End If
            End If
        End If

        ' The report ID is joined directly into the SQL as an integer, and the row comes back as
        ' one XML string that forms the first section of the export buffer.
        GetRepInfo = GData.GetDataXMLString("SELECT " & strSQL & " FROM [report] WHERE id = " & ReportID)

    End Function

End Class
