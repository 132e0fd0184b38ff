' Imports one or more report definitions from an export file into the metadata database, first
' expanding a compressed file into a temp copy when needed. The file holds a sequence of reports.
' Each report starts with a fixed header structure, followed by Unicode segments, each ended by a
' separator: XML recordsets for the definition, columns, filters, groupings and, in OLAP files,
' OLAP columns, then the template bytes. For each report the user may confirm the name, target
' folder and connection in a dialog, and the rows are then written in one transaction per report.
' After the last report, the map from old to new report IDs is used to relink union and subquery
' references, and each new report is stamped with the import file's date.
Option Strict Off
Option Explicit On

Imports PLLIB

Imports ADODB
Imports ADOX

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.PowerPacks
Imports System.IO
Imports Microsoft.Office.Interop


Partial Public Class PLRepOut

    ''' <summary>
    ''' ImportFile empty means a file dialog is shown, and ConnectionID -1 means the target
    ''' connection is picked in the import dialog. StartFileReadByteLoc is a zero-based byte offset
    ''' to start reading at; 0 also marks the bundle's first header, which enables the version
    ''' check. RunUnAttended skips the version check, the import dialog and the success message.
    ''' </summary>
    Public Function ImportReport(ByVal ConnectionID As Integer, ByVal TemplatePath As String, ByVal ConnectionName As String, ByVal ConnectionType As String, Optional ByVal ImportFile As String = "", Optional ByVal TargetFolder As String = "", Optional ByVal RunUnAttended As Boolean = False, Optional ByVal ExpandPath As String = "", Optional ByVal StartFileReadByteLoc As Integer = 0, Optional ByVal CompanyName As String = "", Optional ByVal blnUseAbsolutePathing As Boolean = False)
        '-------------------------------------------------------------------------------
        'Name: Importreports
        'PreCon: None
        'PostCon: None
        'Desc: This function will import report definition(s) chosen from an export
        'file
        '-------------------------------------------------------------------------------
        Dim udtReportInfo As udtRepInfo
        Dim blnGetNewFile As Boolean
        Dim intReportsImported As Integer
        Dim frmImpRep As frmImportRep
        Dim intImportFileNum As Integer
        Dim intTemplateFileNum As Integer
        Dim strLine(100) As String
        Dim bytReadByte As Byte
        Dim arrLine() As Byte
        Dim LineIndex As Integer
        Dim Separator As Byte()
        Dim ItemCount As Integer

        Dim ntfsReportDef As ADOR.Recordset
        Dim ntfsReportFilters As ADOR.Recordset
        Dim ntfsGroupings As ADOR.Recordset
        Dim ntfsReportColumns As ADOR.Recordset
        Dim ntfsOLAPCols As ADOR.Recordset

        Dim NoRecsFilters As Integer
        Dim NoRecsGrps As Integer
        Dim NoRecsRepCol As Integer
        Dim NoRecsOLAPCols As Boolean

        Dim NewExpressionIDs As Object
        Dim NewEntityIDs As Object
        Dim NewConnectionID As Integer

        Dim intLastProgressMark As Integer
        Dim intBytesRead As Integer

        Dim NewReportID As Integer
        Dim strTemplateFileToTempLocation As String
        Dim strTempUnprotectedFileName As String

        Dim clReportFileInfo As Collection

        Dim intSeparatorMatch As Integer
        Dim ReportsPastedIndex As Integer
        Dim strImportFileName As String
        Dim intImportFileLength As Integer

        Dim intReportIDs As Object
        Dim intReportDateTimeStampes As Object
        Dim strSourceImportFileName As String
        Dim strReportName As String
        Dim strVersionOfReportBeingImported As String

        Dim blnDefaultViewSame As Boolean
        Dim intDestIndex As Integer
        Dim intNextReportStart As Integer
        Dim bool_BeginTransSuccess As Boolean

        Dim GroupType As String
        Dim bool_CubeDefMode As Boolean
        Dim blnETLMode As Boolean


        On Error GoTo Import_Report_Error

        ' Keyed by "R" plus the report ID stored in the file, holding the new report ID. It stops
        ' the same source report being imported twice and is passed to the link updates at the
        ' end.
        clReportFileInfo = New Collection
        ' -1 means no report has been created yet; the first new report ID replaces it and starts
        ' the ID and timestamp arrays.
        ReportsPastedIndex = -1
        ' The separator is kept as its UTF-16 bytes because the file is scanned one byte at a
        ' time.
        Separator = System.Text.Encoding.Unicode.GetBytes(SPLITTER)
        ' Stays True for non-OLAP files, so the OLAP column step below runs only when a fifth
        ' recordset was actually parsed.
        NoRecsOLAPCols = True

        ' With no file passed in, the dialog offers the compressed extensions (ending in "_") when
        ' an expander path is given, otherwise the plain ones (ending in "x"); OLAPMode and
        ' ETLMode pick the family.
        If ImportFile = "" Then

            If ExpandPath > "" Then
                If OLAPMode Then
                    strImportFileName = GetFileName("OPEN", GRES.ARG_GETFILE_IMPORTREPORT_OLAPCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_IMPORTREPORT_SELECTIMPORTFILE, "ol_", "", False)
                Else
                    If ETLMode Then
                        strImportFileName = GetFileName("OPEN", GRES.ARG_GETFILE_IMPORTREPORT_ETLCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_IMPORTREPORT_SELECTIMPORTFILE, "el_", "", False)
                    Else
                        strImportFileName = GetFileName("OPEN", GRES.ARG_GETFILE_IMPORTREPORT_OTHERCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_IMPORTREPORT_SELECTIMPORTFILE, "al_", "", False)
                    End If
                End If

            Else
                If OLAPMode Then
                    strImportFileName = GetFileName("OPEN", GRES.ARG_GETFILE_IMPORTREPORT_OLAPNONCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_IMPORTREPORT_SELECTIMPORTFILE, "olx", "", False)
                Else
                    If ETLMode Then
                        strImportFileName = GetFileName("OPEN", GRES.ARG_GETFILE_IMPORTREPORT_ETLNONCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_IMPORTREPORT_SELECTIMPORTFILE, "elx", "", False)
                    Else
                        strImportFileName = GetFileName("OPEN", GRES.ARG_GETFILE_IMPORTREPORT_OTHERNONCOMPRESSEDSAVEASTYPE, "", GRES.ARG_GETFILE_IMPORTREPORT_SELECTIMPORTFILE, "alx", "", False)
                    End If
                End If
            End If

        Else
            strImportFileName = ImportFile
        End If

        ' A blank file name ends the function before any file is opened.
        If Len(Trim(strImportFileName)) = 0 Then
            Exit Function
        End If

        ' The extension, not the mode flags, decides the group type and whether OLAP columns are
        ' expected. Example: "Sales.OLX" gives GroupType "OLAP" with cube mode on, so five
        ' recordsets are read before the template instead of four. Any other extension is handled
        ' as a plain report group.
        Select Case UCase(Microsoft.VisualBasic.Right(Trim(strImportFileName), 4))
            Case ".AL_", ".ALX"
                GroupType = "GROUP"
                bool_CubeDefMode = False

            Case ".OL_", ".OLX"
                GroupType = "OLAP"
                bool_CubeDefMode = True

            Case ".EL_", ".ELX"
                GroupType = "ETL"
                blnETLMode = True
                bool_CubeDefMode = False

            Case Else
                GroupType = "GROUP"
                bool_CubeDefMode = False
        End Select

        ' strImportFileName may be swapped for a temp path below, so the source name is kept for
        ' the date stamped on each imported report.
        strSourceImportFileName = strImportFileName

        ' Compressed files are expanded by the program at ExpandPath into a new temp file, which
        ' is read instead of the source. A missing expander raises an error that the handler
        ' reports.
        If UCase(Microsoft.VisualBasic.Right(Trim(strImportFileName), 4)) = ".AL_" Or UCase(Microsoft.VisualBasic.Right(Trim(strImportFileName), 4)) = ".OL_" Or UCase(Microsoft.VisualBasic.Right(Trim(strImportFileName), 4)) = ".EL_" Then
            If Not DoesFileExist(ExpandPath, False) Then
                Err.Raise(vbObjectError, "", GRES.ERROR_IMPORTREPORT_EXPANDFILENOTEXIST(ExpandPath))
            Else
                '------------------------------------------------------------------------
                ' the file is compressed, ExpandPath tells us the file path of
                ' the EXE to run to expand the file
                ' strImportFileName tells us the file path to the file that needs to be expanded
                '------------------------------------------------------------------------
                strTempUnprotectedFileName = CreateTempFile("PIMP")
                Uncompress(ExpandPath, strImportFileName, strTempUnprotectedFileName, False, "")
                strImportFileName = strTempUnprotectedFileName
            End If
        End If

        ' One handle serves every report in the bundle. It is closed at end of file, on cancel, or
        ' in the error handler.
        intImportFileNum = FreeFile()
        FileOpen(intImportFileNum, strImportFileName, OpenMode.Binary)

        ' Each pass reads and stores one report; the loop ends when no further report start is
        ' known.
        Do While True

            strTemplateFileToTempLocation = ""
            intImportFileLength = FileLen(strImportFileName)
            LineIndex = 0
            ItemCount = 1
            intSeparatorMatch = 1
            ' Seek positions are one-based, while Loc gave the last byte read, so adding 1 resumes
            ' right after the previous report.
            If StartFileReadByteLoc <> 0 Then Seek(intImportFileNum, StartFileReadByteLoc + 1)

            ' Reads this report's fixed-layout header, with name, source, company, template
            ' details, checksum and export library version, from the current position.
            FileGet(intImportFileNum, udtReportInfo)


            ' Compatibility is checked only for the first header and only in attended runs; a
            ' failed check closes the file and ends the import.
            If StartFileReadByteLoc = 0 Then
                If Not RunUnAttended Then
                    If Not Me.AssertVersionCompatability(udtReportInfo.ExportLibVersion) Then
                        FileClose(intImportFileNum)
                        Exit Function
                    End If
                End If
            End If

            '-- bring up a window here to show all properties of the report BEFORE bringing it into the system
            '-- eg. desc, source, created, templates, connections, etc...

            frmImpRep = New frmImportRep
            ' Reads until end of file or until the template segment has been reached. The dialog
            ' block runs only when blnGetNewFile is False, so later reports can reuse the first
            ' report's choices.
            Do Until EOF(intImportFileNum)

                If Not blnGetNewFile Then

                    ' A forced name is used unless the dialog is shown and supplies one.
                    If ForceImportName > "" Then
                        strReportName = ForceImportName
                    End If
                    blnGetNewFile = True
                    With frmImpRep
                        .Text = GRES.LAB_IMPORT_REPORT_BOX_HEADER
                        .CubeDefMode = bool_CubeDefMode
                        .GroupType = GroupType
                        ' The header name carries both report name and revision; they are split,
                        ' and the revision only appears as a tooltip.
                        .txtName.Text = StripOutName(udtReportInfo.Name)

                        strVersionOfReportBeingImported = StripOutVersion(udtReportInfo.Name)

                        .ToolTip1.SetToolTip(.txtName, "Report Revison --> " & "(" & strVersionOfReportBeingImported & ")")

                        .txtSource.Text = udtReportInfo.Source
                        .txtCreaedBy.Text = udtReportInfo.Company
                        .txtCreateAt.Text = udtReportInfo.CreatedAt
                        .txtTemplate.Text = udtReportInfo.TemplateName
                        .txtTemplateSize.Text = udtReportInfo.TemplateSize

                        .txtSourceConn.Text = udtReportInfo.OriginalConnection
                        .txtSourceConType.Text = udtReportInfo.OriginalConnectionType


                        ' With ConnectionID -1 a combo of all connections replaces the target text
                        ' box, taking its position.
                        If ConnectionID = -1 Then
                            .txtTargConn.Visible = False
                            .cboTargConn.Visible = True
                            .cboTargConn.Top = .txtTargConn.Top
                            .cboTargConn.Left = .txtTargConn.Left
                            PopulateComboBox(.cboTargConn, GData.GetDataRecordset("SELECT id, name FROM [connection_info] ORDER BY name;"), True)
                        Else
                            .txtTargConn.Visible = True
                            .cboTargConn.Visible = False
                            .txtTargConn.Text = ConnectionName
                            .txtTargConTyp.Text = ConnectionType
                        End If


                        ' Without a target folder the user picks among all groups of the matching
                        ' type; plain report groups also include groups that have no type.
                        If TargetFolder <= "" Then
                            If GroupType = "GROUP" Then
                                ''get list of groups = groupt type is group or null type
                                PopulateComboBox(.cboDestination, GData.GetDataRecordset("SELECT id, name FROM [groups] WHERE [Type] = '" & GroupType & "' OR [Type] is null ORDER BY name"), True)
                            Else
                                PopulateComboBox(.cboDestination, GData.GetDataRecordset("SELECT id, name FROM [groups] WHERE [Type] = '" & GroupType & "' ORDER BY name"), True)
                            End If
                        Else
                            'Use passed target folder
                            CreateGroupIfNotExists(TargetFolder, GroupType)
                            ' With a target folder, the group is created if missing and the list
                            ' is narrowed to that one folder, with single quotes doubled for the
                            ' SQL literal.
                            If GroupType = "GROUP" Then
                                ''get list of groups = groupt type is group or null type
                                PopulateComboBox(.cboDestination, GData.GetDataRecordset("SELECT id, name FROM [groups] WHERE name ='" & Replace(TargetFolder, "'", "''") & "' AND ([type] = '" & GroupType & "' OR [type] is null)"), True)
                            Else
                                PopulateComboBox(.cboDestination, GData.GetDataRecordset("SELECT id, name FROM [groups] WHERE name ='" & Replace(TargetFolder, "'", "''") & "' AND [type] = '" & GroupType & "'"), True)
                            End If

                            ' if data found, select the 1st item
                            If .cboDestination.Items.Count > 0 Then
                                ' Preselecting here sets intDestIndex even when no dialog is
                                ' shown, which is how unattended runs get a destination; hiding
                                ' cmdAdd keeps the user on that folder.
                                .cboDestination.SelectedIndex = 0
                                .cboDestination.Enabled = True
                                .cmdAdd.Visible = False
                                intDestIndex = GetItemData(frmImpRep.cboDestination, (frmImpRep.cboDestination).SelectedIndex)
                            End If

                        End If

                    End With

                    ' Without the dialog, the form is closed unseen and the values set above
                    ' stand.
                    If RunUnAttended = False And PromptImportWindow = True Then

                        CentreFormOnScreen(frmImpRep)
                        frmImpRep.ShowDialog()

                        ' A cancel happens before any database write for this report; reports of
                        ' the bundle already committed stay in the database.
                        If frmImpRep.Cancelled Then
                            frmImpRep.Close()
                            FileClose(intImportFileNum)
                            SafeKillTempFile(strTempUnprotectedFileName, True)
                            'we have to genenerate this event because we raised the start progress bar
                            ' so we must shut it off because we turning on then
                            ShowSimpleProgress(-1, 0, 0, "")
                            Exit Function
                        End If

                        ''--- override name IF it has been changed ONLY FOR OLAP
                        If bool_CubeDefMode = True Then
                            ' OLAP reports keep strReportName, empty or forced, unless the user
                            ' edited the name; other reports always take the dialog text.
                            If StripOutName(udtReportInfo.Name) <> frmImpRep.txtName.Text Then
                                strReportName = frmImpRep.txtName.Text
                            End If
                        Else
                            strReportName = frmImpRep.txtName.Text
                        End If

                        ''--- override folder only if one was selected
                        If frmImpRep.cboDestination.SelectedIndex >= 0 Then
                            ' The item data of the chosen entry becomes the destination passed to
                            ' CreateReport. When ConnectionID is -1 the form stays open so the
                            ' connection combo can still be read below.
                            intDestIndex = GetItemData(frmImpRep.cboDestination, (frmImpRep.cboDestination).SelectedIndex)

                            If ConnectionID = -1 Then  ''forced connection id
                                ''do nothing
                            Else
                                frmImpRep.Close()
                            End If

                            System.Windows.Forms.Application.DoEvents()

                        Else
                            ' Having no destination selected is handled like a cancel.
                            frmImpRep.Close()
                            FileClose(intImportFileNum)
                            SafeKillTempFile(strTempUnprotectedFileName, True)
                            'we have to genenerate this event because we raised the start progress bar
                            ' so we must shut it off because we turning on then
                            ShowSimpleProgress(-1, 0, 0, "")
                            Exit Function
                        End If

                        '-- CONNECTION --------------
                        If ConnectionID = -1 Then  ''forced connection id
                            ' The chosen connection replaces ConnectionID for this and every later
                            ' report of the bundle, since the parameter is not reset. With none
                            ' chosen the import ends as on cancel.
                            If Not frmImpRep.cboTargConn.SelectedIndex < 0 Then
                                ConnectionID = GetItemData(frmImpRep.cboTargConn, (frmImpRep.cboTargConn).SelectedIndex)
                                frmImpRep.Close()

                                '-- this is a dirty but effective way to keep from 
                                '-- working BACK into the retired frm
                                System.Windows.Forms.Application.DoEvents()

                            Else
                                frmImpRep.Close()
                                FileClose(intImportFileNum)
                                SafeKillTempFile(strTempUnprotectedFileName, True)
                                ' we have to genenerate this event because we raised the start progress bar
                                ' so we must shut it off because we turning on then
                                ShowSimpleProgress(-1, 0, 0, "")
                                Exit Function
                            End If
                        End If

                    Else '--don't prompt the user at all
                        frmImpRep.Close()
                    End If

                End If

                ' arrLine grows by one element per byte read, and each byte counts toward the
                ' progress display.
                FileGet(intImportFileNum, bytReadByte)

                ReDim Preserve arrLine(LineIndex)
                arrLine(LineIndex) = bytReadByte
                LineIndex = LineIndex + 1
                intBytesRead = intBytesRead + 1


                ' Bytes are compared with Separator from index 1 onward, and any mismatch restarts
                ' at index 1. When indexes 1 through the last have matched in a row,
                ' intSeparatorMatch reaches UBound(Separator) + 1 and the segment is complete.
                If Separator(intSeparatorMatch) = bytReadByte Then
                    intSeparatorMatch = intSeparatorMatch + 1
                Else
                    intSeparatorMatch = 1
                End If

                If intSeparatorMatch = UBound(Separator) + 1 Then
                    ' Drops the last Separator.Length bytes, the separator, before decoding.
                    ' Example: 10 bytes read with a 4-byte separator gives UBound 9, cut to 5,
                    ' keeping six bytes.
                    ReDim Preserve arrLine(UBound(arrLine) - Separator.Length)

                    strLine(ItemCount) = System.Text.Encoding.Unicode.GetString(arrLine)
                    strLine(ItemCount) = Trim(strLine(ItemCount))


                    ' Segment order is fixed: 1 definition, 2 columns, 3 filters, 4 groupings, and
                    ' in OLAP files 5 OLAP columns. The next segment is the template, and the loop
                    ' is left with its bytes still in arrLine.
                    Select Case ItemCount    '-- used as a GOTO Line!!!

                        Case 1
                            ntfsReportDef = GData.GetRecordsetFromXMLString(strLine(ItemCount), Nothing)

                        Case 2
                            ntfsReportColumns = GData.GetRecordsetFromXMLString(strLine(ItemCount), Nothing)
                            ' EOF and BOF both True means an empty recordset. In an Integer, True
                            ' becomes -1 and False 0, so the Not tests below still invert them
                            ' correctly.
                            NoRecsRepCol = (ntfsReportColumns.EOF And ntfsReportColumns.BOF)

                        Case 3
                            ntfsReportFilters = GData.GetRecordsetFromXMLString(strLine(ItemCount), Nothing)
                            NoRecsFilters = (ntfsReportFilters.EOF And ntfsReportFilters.BOF)

                        Case 4
                            ntfsGroupings = GData.GetRecordsetFromXMLString(strLine(ItemCount), Nothing)
                            NoRecsGrps = (ntfsGroupings.EOF And ntfsGroupings.BOF)

                        Case 5
                            If bool_CubeDefMode Then
                                ntfsOLAPCols = GData.GetRecordsetFromXMLString(strLine(ItemCount), Nothing)
                                NoRecsOLAPCols = (ntfsOLAPCols.EOF And ntfsOLAPCols.BOF)
                            Else
                                ' In non-OLAP files segment 5 is the template, so reading stops
                                ' with ItemCount at 5 and the bytes kept in arrLine.
                                Exit Do
                            End If

                        Case 6
                            Exit Do

                        Case 7
                            Exit Do

                    End Select  'case itemcount


                    ' Erase leaves arrLine with no array, which the IsArray test before writing
                    ' the template depends on.
                    strLine(ItemCount) = ""
                    intSeparatorMatch = 1
                    ItemCount = ItemCount + 1
                    LineIndex = 0
                    Erase arrLine

                End If

                ' The progress display is refreshed about every 5000 bytes. intLastProgressMark holds
                ' the count at the last refresh.
                If intBytesRead - intLastProgressMark > UPDATE_SCREEN_INCREMENT Then
                    Call ShowSimpleProgress(intBytesRead, intImportFileLength + 5, 1, GRES.ARG_SIMPLEPROGRESS_IMPORTREPORT_READINGIMPORTFILE)
                    intLastProgressMark = intBytesRead
                End If

            Loop


            ' Bytes remain, so another report follows; Loc marks where this one ended for the next
            ' pass.
            If Not EOF(intImportFileNum) Then
                intNextReportStart = Loc(intImportFileNum)
            Else
                ' intImportFileNum = 0 marks the import file as closed. The temp cleanup and the
                ' error handler both test for it.
                FileClose(intImportFileNum)
                intImportFileNum = 0

                ' Reading is finished, so the reading progress bar is cleared before the database
                ' work.
                Call ShowSimpleProgress(-1, 0, 0, "")
                ' -1 ends the outer loop once this report has been stored.
                intNextReportStart = -1
            End If

            ' intLastProgressMark is reused as the progress mark while the template is written.
            intLastProgressMark = 1    'reset to 1

            ' The report is stored only when ItemCount reached 4 for plain files or 5 for OLAP
            ' files, meaning the recordset segments were read.
            If ItemCount >= IIf(bool_CubeDefMode = True, 5, 4) Then

                ' A template is written only when the header names one and the last segment left
                ' bytes in arrLine; the temp copy goes to CreateReport and is deleted after the
                ' report is stored.
                If Len(Trim(udtReportInfo.TemplateName)) > 0 And IsArray(arrLine) Then
                    '--Generate a template if NEEDED

                    strTemplateFileToTempLocation = CreateTempFile("POUT")
                    intTemplateFileNum = FreeFile()
                    intTemplateFileNum = FreeFile()
                    FileOpen(intTemplateFileNum, strTemplateFileToTempLocation, OpenMode.Binary)

                    ' Writes the template one byte at a time, refreshing progress after each
                    ' UPDATE_SCREEN_INCREMENT bytes.
                    For LineIndex = LBound(arrLine) To UBound(arrLine)
                        FilePut(intTemplateFileNum, arrLine(LineIndex))

                        If LineIndex - intLastProgressMark > UPDATE_SCREEN_INCREMENT Then
                            ShowSimpleProgress(LineIndex, UBound(arrLine) + 1, LBound(arrLine), GRES.ARG_SIMPLEPROGRESS_IMPORTREPORT_GENERATINGTEMPLATEFILE)
                            intLastProgressMark = LineIndex
                        End If
                    Next LineIndex

                    Call ShowSimpleProgress(-1, 1, 1, "")

                    FileClose(intTemplateFileNum)
                    intTemplateFileNum = 0

                End If


                ' A source ID already in the collection was imported earlier in this bundle, so it
                ' is skipped; its template temp file is still removed below.
                If Not IsInCollection(clReportFileInfo, "R" & CStr(ntfsReportDef.Fields("ID").Value)) Then   'just make sure the report doesn't exists

                    ' Each report gets its own transaction; the flag tells the error handler a
                    ' rollback is due.
                    GData.Connection().BeginTrans()
                    bool_BeginTransSuccess = True


                    '--Start with the containers.  Assert containers
                    Call AssertContainerProtected(CompanyName, ntfsReportColumns, udtReportInfo.CheckSum, udtReportInfo.Company)

                    ' With columns, LocateContainer gives the connection they map to. The
                    ' module-level mblnNewContainerCreated, read next, decides whether filter
                    ' expressions are created anew or mapped to existing IDs.
                    If Not NoRecsRepCol Then    'we have columns
                        NewConnectionID = LocateContainer(ntfsReportColumns, ConnectionID, RunUnAttended, CompanyName)
                    End If

                    ' Without filters NewExpressionIDs is left unset, and the creation steps below
                    ' then pass no expression map.
                    If Not NoRecsFilters Then   'we have filters
                        If mblnNewContainerCreated Then
                            NewExpressionIDs = CreateExpressions(ntfsReportFilters, NewConnectionID)
                        Else
                            NewExpressionIDs = GenerateContainerMapIDs(ntfsReportFilters, NewConnectionID)
                        End If
                    End If

                    '--Create the report definition row
                    NewReportID = CreateReport(ntfsReportDef, TemplatePath, strTemplateFileToTempLocation, intDestIndex, strReportName, blnUseAbsolutePathing, RunUnAttended, DefaultCubeFilePath)

                    ' The first report starts the ID and timestamp arrays and each later one grows
                    ' both by one, keeping them index-aligned for the final loops.
                    If ReportsPastedIndex = -1 Then     'first time
                        ReportsPastedIndex = NewReportID
                        ReDim intReportIDs(0)
                        ReDim intReportDateTimeStampes(0)
                        intReportsImported = 1
                    Else
                        intReportsImported = intReportsImported + 1
                        ReDim Preserve intReportIDs(UBound(intReportIDs) + 1)
                        ReDim Preserve intReportDateTimeStampes(UBound(intReportDateTimeStampes) + 1)
                    End If

                    intReportIDs(UBound(intReportIDs)) = NewReportID
                    ' The date comes from the source file, not from the expanded temp copy.
                    intReportDateTimeStampes(UBound(intReportDateTimeStampes)) = FileDateTime(strSourceImportFileName)

                    ' The mapping is added before the abort test, but the abort error rolls back
                    ' the transaction.
                    clReportFileInfo.Add(NewReportID, "R" & CStr(ntfsReportDef.Fields("ID").Value))

                    ' A CreateReport result of -1 becomes an error, so the handler rolls back this
                    ' report's rows.
                    If NewReportID = -1 Then
                        Err.Raise(vbObjectError, , "User aborted import.")
                    End If

                    If Not NoRecsRepCol Then    'we have columns, now copy them

                        If Not NoRecsFilters Then   'we have filters
                            GenerateExpressionMap(NewExpressionIDs)
                            ' Groupings are created with the filter expression map. In OLAP files
                            ' the OLAP columns then get both that map and the new entity map, so
                            ' they can refer to the new grouping entities.
                            NewEntityIDs = CreateRptEntities(ntfsGroupings, NewReportID, GenerateExpressionMap(NewExpressionIDs), NewConnectionID, Nothing)

                            'Per PCS-40
                            If bool_CubeDefMode Then
                                '-- copy the OLAP columns IF they exist
                                If Not NoRecsOLAPCols Then
                                    CreateRptEntities(ntfsOLAPCols, NewReportID, GenerateExpressionMap(NewExpressionIDs), NewConnectionID, GenerateExpressionMap(NewEntityIDs))
                                End If
                            End If
                        Else
                            ' No filters, so groupings are created with no expression map.
                            CreateRptEntities(ntfsGroupings, NewReportID, Nothing, NewConnectionID, Nothing)
                        End If

                    Else

                        If Not NoRecsGrps Then
                            ' Without columns no connection was located, so groupings are created
                            ' with connection -1.
                            CreateRptEntities(ntfsGroupings, NewReportID, Nothing, -1, Nothing)
                        End If

                    End If  'not waRepColumns

                    ' Clearing the flag after commit keeps a later error from rolling back a
                    ' committed report.
                    GData.Connection().CommitTrans()
                    bool_BeginTransSuccess = False

                End If  'is in collection


                ' The template temp file is removed per report, once the report has been written
                ' or skipped.
                If Len(Trim(strTemplateFileToTempLocation)) > 0 Then
                    SafeKillTempFile(strTemplateFileToTempLocation, False)
                End If


                ' The expanded copy is still read while more reports follow, so it is deleted only
                ' after the import file was closed at end of file.
                If Len(Trim(strTempUnprotectedFileName)) > 0 Then
                    If intImportFileNum = 0 Then
                        SafeKillTempFile(strTempUnprotectedFileName, False)
                    End If
                End If

            End If

            ' intNextReportStart is -1 once the end of file was reached, which ends the bundle.
            If intNextReportStart <= 0 Then
                Exit Do
            Else
                ' A next start of 1 or less also ends the bundle.
                If intNextReportStart <= 1 Then
                    Exit Do
                End If

                ' The next pass seeks to this offset and reads the following header.
                StartFileReadByteLoc = intNextReportStart

                ' intReportsImported is 1 only right after the first report. The user is asked once
                ' whether the rest of the bundle goes to the same folder.
                If intReportsImported = 1 Then
                    ' Asked once, after the first report. A yes makes later reports skip the
                    ' dialog and reuse intDestIndex and ConnectionID. The name is cleared so later
                    ' reports do not take the first one's name, except in an unattended run
                    ' without a forced name.
                    blnDefaultViewSame = SameFolderForAllReportsInBundle

                    If ForceImportName > "" Then
                        strReportName = ""
                    Else
                        If RunUnAttended Then

                        Else
                            strReportName = ""
                        End If
                    End If

                End If

                ' blnGetNewFile True skips the dialog block for the next report.
                If blnDefaultViewSame Then
                    blnGetNewFile = True
                Else
                    blnGetNewFile = False
                End If

            End If

        Loop


        ' Runs only now, when the collection holds new IDs for every report of the bundle, so
        ' links between them can be rewritten.
        For LineIndex = LBound(intReportIDs) To UBound(intReportIDs)
            UpdateUnionLinks(intReportIDs(LineIndex), clReportFileInfo)
            UpdateSubQueryLinks(intReportIDs(LineIndex), clReportFileInfo)
        Next LineIndex

        '-- lastly update the dateim diff
        For LineIndex = LBound(intReportIDs) To UBound(intReportIDs)
            ' Each report gets the source file date captured when it was created, matched by
            ' index.
            UpdateReportWithImportFileStamp(intReportIDs(LineIndex), intReportDateTimeStampes(LineIndex))
        Next LineIndex


        '-- notify the finish
        If Not RunUnAttended Then
            If PromptImportSucceed Then
                Call MsgBox(GRES.MSG_IMPORTSUCCEEDED, MsgBoxStyle.Information, GRES.MSG_TITLE_IMPORTSUCCEEDED_FILEEXISTS)
            End If
        End If

        clReportFileInfo = Nothing

        Exit Function

' Cleans up before reporting: rolls back an open transaction, closes the import file if it is
' still open, and deletes both temp files.
Import_Report_Error:

        Dim strError As String
        Dim intErrNumber As Integer

        strError = Err.Description
        intErrNumber = Err.Number

        If bool_BeginTransSuccess Then   'we Began a transaction but failed at something
            GData.Connection().RollbackTrans()
        End If

        ' A zero handle means the file was already closed at end of file.
        If intImportFileNum > 0 Then
            FileClose(intImportFileNum)
        End If

        SafeKillTempFile(strTemplateFileToTempLocation, True)
        SafeKillTempFile(strTempUnprotectedFileName, True)

        ' 3265 is ADO's code for an item not found in a collection, such as a field name missing
        ' from the database; it is shown as an outdated metabase.
        If intErrNumber = 3265 Then
            Call MsgBox(GRES.MSG_ERROR_METABASEOUTDATED(strError), MsgBoxStyle.Exclamation, GRES.MSG_ERROR_TITLE_METABASEOUTDATED)
        Else
            ' A cancel is passed on to the caller after clearing the progress bar. Other errors
            ' are shown and not raised again.
            If intErrNumber = GLOB.ObvoLor.Errors("IMPORT_CANCELLED").Number Then
                Call ShowSimpleProgress(-1, 0, 0, "")
                GLOB.ObvoLor.Errors("IMPORT_CANCELLED").RaiseMe()
            Else
                Call MsgBox(strError, MsgBoxStyle.Exclamation, GRES.MSG_ERROR_TITLE_GENERALIMPORTFAILURE)
            End If
        End If

        'removes the current simple progress bar
        Call ShowSimpleProgress(-1, 0, 0, "")

    End Function

End Class
