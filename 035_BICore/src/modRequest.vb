' Records and runs report requests stored in the `request` table. CreateRequest inserts a row.
' RunReportRequest reads one back through GetRequest, logs on and checks its status, and prepares
' any external XML data file by converting, decrypting or decompressing it. It then marks the
' request running, renders the report to a GUID-named output file and writes back success or
' failure. Every status change in this module goes through UpdateRequestStatus, which writes only
' the columns whose arguments differ from their sentinel defaults. Errors raised after the status
' check are sent to HandleRequestError, which records the failure and logs rather than raising
' when the update itself fails.
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module modRequest
    ''' <summary>
    ''' Values stored as integers in request.Status; RunReportRequest only proceeds for rows at
    ''' eWaiting (0) or eShelled (7).
    ''' </summary>
    Public Enum eRequestStatus
        eWaiting = 0
        eRunning = 1
        eCompleteSuccess = 2
        eCompleteFail = 3
        eCancelled = 4
        eTerminated = 5
        eDelivered = 6
        eShelled = 7
    End Enum
    ''' <summary>
    ''' Each optional argument has a sentinel (-1, empty string, or the default midnight date) that
    ''' means "leave this column alone". Only supplied values add a column name to SelectClause and
    ''' a SQL value expression to UpdateClause at the same position. For example, passing
    ''' StatusID=eRunning, ProcessServer "HOST", ProcessID 1234 and ExcelProcessID 99 produces the
    ''' columns Status, ProcessServer, ProcessID and ExcelProcessID with the values 1, 'HOST', 1234
    ''' and 99.
    ''' </summary>
    Public Sub UpdateRequestStatus(ID As Integer, Optional AppendStatus As String = "",
                                   Optional ErrNumber As Integer = -1, Optional ErrDescription As String = "",
                                   Optional ByRef StatusID As eRequestStatus = -1, Optional ByRef CompletionTime As DateTime = #12:00:00 AM#,
                                   Optional ByRef InstanceID As Integer = -1, Optional ByRef OutputFile As String = "",
                                   Optional ByRef ProcessServer As String = "", Optional ByRef ProcessID As Integer = -1,
                                   Optional ByRef ExcelProcessID As Integer = -1)
        ' Each appended status entry is separated from the earlier text by a pipe and a CRLF.
        Const cdlm = "|" & vbCrLf
        ' Both arrays start as Nothing and grow through AddToArray; if no argument is supplied
        ' they stay Nothing and no statement is run.
        Dim SelectClause As Object, UpdateClause As Object, sql As String

        ' A string compares greater than "" whenever it is non-empty, so this means "some status
        ' text was given".
        If AppendStatus > "" Then
            If GSesh.Item("SQLSVD") Or GSesh.Item("SQLCESVD") Then 'this test can only be applied if the target db is SQLServer - it is not in any way portable
                ' Offline Function (create a locked recordset)
                Dim rs As ADODB.Recordset

                ' The recordset is filtered by id, so only this request's ExecutionStatus blob is
                ' read and rewritten.
                rs = GData.GetUpdateableRecordset("select id, ExecutionStatus from request where id = " & CStr(ID), "")
                ' A null blob maps to "", so the first append starts with the delimiter: null plus
                ' "Complete" gives "|" & vbCrLf & "Complete", while "Queued" gives "Queued|" &
                ' vbCrLf & "Complete".
                Dim ExecStatus As String = CStr(MapNull(BlobToString(rs.Fields("ExecutionStatus")), ""))
                ExecStatus = ExecStatus & cdlm & AppendStatus
                StringToBlob(rs.Fields("ExecutionStatus"), ExecStatus)
                ' The blob is written here, before and apart from the UPDATE statement built below
                ' for the other columns.
                rs.Update()
                rs.Close()
                rs = Nothing
            Else  'we are on a database other than SQLServer - the Execution status update must take place in-flight
                SelectClause = AddToArray(SelectClause, "ExecutionStatus")
                ' UpdateClause holds SQL expressions, so this sets the column to its current value
                ' concatenated with the delimiter and the new text; doubling single quotes keeps
                ' the literal intact.
                UpdateClause = AddToArray(UpdateClause, "ExecutionStatus & '" & cdlm & Replace(AppendStatus, "'", "''") & "'")
            End If
        End If

        If ErrDescription > "" Then
            SelectClause = AddToArray(SelectClause, "ErrDescription")
            ' Text values are wrapped in quotes with embedded quotes doubled, while numeric values
            ' such as ErrNumber are added bare.
            UpdateClause = AddToArray(UpdateClause, "'" & Replace(ErrDescription, "'", "''") & "'")
        End If

        If ErrNumber <> -1 Then
            SelectClause = AddToArray(SelectClause, "ErrNumber")
            UpdateClause = AddToArray(UpdateClause, ErrNumber)
        End If

        If StatusID <> -1 Then
            SelectClause = AddToArray(SelectClause, "Status")
            UpdateClause = AddToArray(UpdateClause, StatusID)
        End If

        ' Either value counts as "not supplied": the parameter's default is midnight on the
        ' DateTime minimum, and Date.FromOADate(0) is the OLE automation zero date.
        If CompletionTime <> Date.FromOADate(0) And CompletionTime <> #12:00:00 AM# Then
            SelectClause = AddToArray(SelectClause, "CompletionTime")
            ' The month is written as a name, so the literal does not depend on day/month
            ' ordering.
            UpdateClause = AddToArray(UpdateClause, "'" & VB6.Format(CompletionTime, "dd-mmm-yyyy hh:mm:ss") & "'")
        End If

        If InstanceID <> -1 Then
            SelectClause = AddToArray(SelectClause, "InstanceID")
            UpdateClause = AddToArray(UpdateClause, InstanceID)
        End If

        If OutputFile > "" Then
            SelectClause = AddToArray(SelectClause, "OutputFile")
            UpdateClause = AddToArray(UpdateClause, "'" & Replace(OutputFile, "'", "''") & "'")
        End If

        If ProcessServer <> "" Then
            SelectClause = AddToArray(SelectClause, "ProcessServer")
            UpdateClause = AddToArray(UpdateClause, "'" & Replace(ProcessServer, "'", "''") & "'")
        End If

        If ProcessID <> -1 Then
            SelectClause = AddToArray(SelectClause, "ProcessID")
            UpdateClause = AddToArray(UpdateClause, ProcessID)
        End If

        If ExcelProcessID <> -1 Then
            SelectClause = AddToArray(SelectClause, "ExcelProcessID")
            UpdateClause = AddToArray(UpdateClause, ExcelProcessID)
        End If

        ' Skips the database call when nothing beyond a possibly already written status blob was
        ' supplied.
        If Not IsNothing(SelectClause) Then
            ' GetUpdateSQL receives the paired column and value arrays; the id filter is appended
            ' on its own line.
            sql = GData.GetUpdateSQL("request", SelectClause, UpdateClause)
            sql = sql & vbCrLf & "WHERE id =" & CStr(ID)
            ' The retry count and logging flag come from session items; the 2 is passed through
            ' unchanged.
            GData.ExecTransactionWithLockRetries(sql, GSesh.Item("RequestUpdateLockRetries"), 2, CBool(GSesh.Item("RequestUpdateLockRetryLogging")))
        End If
    End Sub
    ''' <summary>
    ''' Return the number of lock retries for request updates
    ''' from the application settings
    ''' </summary>
    Public Function GetUpdateRequestLockRetries() As Integer

        Dim sRetries As String

        ' A blank setting maps to 20 before the numeric checks.
        sRetries = MapBlank(GAPP("RqUpdateLockRetry", "Publisher"), 20)

        ' Zero is accepted, but negative or non-numeric text falls back to 20: "5" gives 5, "-3"
        ' gives 20, "abc" gives 20.
        If IsNumeric(sRetries) Then
            If CInt(sRetries) >= 0 Then
                GetUpdateRequestLockRetries = CInt(sRetries)
            Else
                GetUpdateRequestLockRetries = 20
            End If
        Else
            GetUpdateRequestLockRetries = 20
        End If

    End Function
    ''' <summary>
    ''' Return whether lock retries for request updates are logged,
    ''' from the application settings
    ''' </summary>
    Public Function GetUpdateRequestLockRetryLogging() As Boolean

        Dim sRetries As String

        ' A blank setting maps to 0, which becomes False.
        sRetries = MapBlank(GAPP("RqUpdateLockRetryLogging", "Publisher"), 0)

        ' Any non-zero numeric text gives True through CBool, so "1" and "2" both enable logging;
        ' non-numeric text such as "yes" gives False.
        If IsNumeric(sRetries) Then
            GetUpdateRequestLockRetryLogging = CBool(sRetries)
        Else
            GetUpdateRequestLockRetryLogging = False
        End If

    End Function
    ''' <summary>
    ''' Builds one INSERT with every value inlined. Text values have single quotes doubled, and enum
    ''' values are written as their integers.
    ''' </summary>
    Public Sub CreateRequest(Name As String, ReportID As Integer, Params As String, status As eRequestStatus, OutputFormat As CXLentRender.eSupportedOutputFormats,
                             SysApp As String, SysUser As String, SysMachine As String, ScheduledFor As DateTime, DeliveryMethod As Integer)
        Dim SQL As String
        SQL = ""
        SQL = SQL & "INSERT INTO request ("
        SQL = SQL & "Name, " & vbCrLf
        SQL = SQL & "ReportID, " & vbCrLf
        SQL = SQL & "ParameterString, " & vbCrLf
        SQL = SQL & "Status," & vbCrLf
        SQL = SQL & "FileFormat, " & vbCrLf
        SQL = SQL & "SysApp , "
        SQL = SQL & "SysUser, "
        SQL = SQL & "SysMachine, "
        SQL = SQL & "ScheduledFor, "
        SQL = SQL & "DeliveryMethod, "
        SQL = SQL & "Timelogged " & vbCrLf
        SQL = SQL & ")"
        SQL = SQL & "VALUES ("
        SQL = SQL & "'" & Replace(Name, "'", "''") & "',"
        SQL = SQL & CStr(ReportID) & ","
        SQL = SQL & "'" & Replace(Params, "'", "''") & "',"
        SQL = SQL & CStr(status) & ", "
        SQL = SQL & CStr(OutputFormat) & ","
        SQL = SQL & "'" & Replace(SysApp, "'", "''") & "',"
        SQL = SQL & "'" & Replace(SysUser, "'", "''") & "',"
        SQL = SQL & "'" & Replace(SysMachine, "'", "''") & "',"
        ' ScheduledFor and Timelogged are written through CStr, so their text follows the current
        ' culture's date format.
        SQL = SQL & "'" & CStr(ScheduledFor) & "',"
        SQL = SQL & CStr(DeliveryMethod) & ","
        ' Timelogged takes the local clock at the moment the statement is built.
        SQL = SQL & "'" & CStr(Now) & "'"
        SQL = SQL & ")"
        ' When tracing is on, the complete statement text is logged before it runs.
        If gblnTracing Then TraceLogMsg(SQL, "CALL ROUTINE")

        GData.ExecTransaction(SQL)
    End Sub
    ''' <summary>
    ''' Loads the request row, validates it, and prepares input data for RunReportByID. It records
    ''' running, completed or failed status around the run. OutputPath decides whether an output
    ''' file name is generated; with an empty path, OutputFullPath stays "".
    ''' </summary>
    Public Sub RunReportRequest(ID As Integer, Optional OutputPath As String = "", Optional Async As Boolean = False, Optional NewProcess As Boolean = False)
        Dim rs As Recordset, ReportID As Integer, ParameterString As String, FileName As String,
            CurrentRunMode As eRunMode, format As CXLentRender.eSupportedOutputFormats,
            rqName As String, OutputFullPath As String, ExternalDataFile As String, oRpt As CXLentReport,
            file_extension As String, ssql As String, CompStatus As Integer,
            ErrNumber As Integer, ErrDescription As String, SplitSuccess As Boolean

        Dim ReadyFile As Boolean
        Dim bEncryption As Boolean
        Dim objBlowfish As clsBlowfish
        Dim objCompression As clsCompression

        Dim objClAlcomp As Object

        Dim FileCoords As String
        Dim FileToOpen As String, iCount As Short
        Dim DecryptKey As String
        Dim XMLUNIONEnsemble As Object
        Dim XMLADORUNIONFileName As String

        Dim FileExt As String
        Dim NewFile As String = ""
        Dim bRetried As Boolean

        Dim xmlEnsemble As Object = Nothing, qryIndex As Short, oParams As String(),
            files As String(), ReportRecordInfo As ADODB.Recordset, XMLRecordset As String

        OutputFullPath = ""
        ExternalDataFile = ""

        ' The mode is kept so eLaunchMode can be set from it once the run finishes.
        CurrentRunMode = eRunMode.eRunReportRequestCmd
        OutputPath = WrapPath(OutputPath)
        CreateFolderRecursive(OutputPath, True)
        ' An empty recordset, where both BOF and EOF are true, is closed and raises
        ' REQUEST_DOES_NOT_EXIST with the ID.
        rs = GetRequest(ID)
        With rs
            If .EOF And .BOF Then
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If
                rs = Nothing
                GLOB.AXLentAdmin.Errors("REQUEST_DOES_NOT_EXIST").RaiseMe(New Object() {ID})
            End If

            'If the security option is on then we need to auth the user before anything interesting can happen
            If FeatureSupported(28) Then
                ' The mode authorisation check happens only when the row names an external data
                ' file.
                If MapNull(.Fields("ExternalDataFile").Value, "") > "" Then 'restricts init of the instance
                    AssertModeAuthorisation(eRunMode.eSAAS, GSesh.Item("WSAuthLevel")) 'we need to check we can run this report
                End If
            End If

            ' The security flag and request ID are put in session items for use by the calls that
            ' follow.
            GSesh.Item("IsSecurityOn") = IsSecurityOn(False)
            GSesh.Item("RequestID") = CStr(ID)
            If GSesh.Item("IsSecurityOn") Then
                If Not bRetried Then
                    ' Logs on with the credentials stored on the request row and keeps the
                    ' resulting LoginID in the session.
                    GSesh.Item("LoginID") = LogOnUser(MapNull(.Fields("UserName").Value, ""), MapNull(.Fields("UserPassword").Value, ""), True, -1, False)
                    bRetried = True
                End If
            End If

            SecurityChecks(eRunMode.eShortCut, -1, False)
            AssertReady()
            bRetried = False

            ' Refers to the same open recordset; status and file format are read through it before
            ' rs is closed.
            ReportRecordInfo = rs

            ' A null ReportID becomes -1, which is then used for the seek.
            ReportID = CInt(MapNull(.Fields("ReportID").Value, -1))

            oRpt = New CXLentReport
            UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oRpt).Refresh()
            ' After Refresh, the report object is positioned on the requested report before any of
            ' its properties are read.
            UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oRpt).SSeek(ReportID)

            ParameterString = CStr(MapNull(.Fields("ParameterString").Value, ""))
            ' Read now because the recordset is closed before the status check further down.
            CompStatus = CInt(MapNull(ReportRecordInfo.Fields("status").Value, -1))

            ' Fusion HTML reports always render as HTM, whatever FileFormat holds; other reports
            ' use FileFormat, or eXLS when it is null.
            If oRpt.IsFusionHTMLReport Then
                format = CXLentRender.eSupportedOutputFormats.eHTM
            Else
                format = CInt(MapNull(ReportRecordInfo.Fields("FileFormat").Value, CXLentRender.eSupportedOutputFormats.eXLS))
            End If

            If FeatureSupported(28) Then
                ExternalDataFile = CStr(MapNull(.Fields("ExternalDataFile").Value, ""))
            End If

            If ExternalDataFile <> "" Then
                ssql = ParameterString   'report parameter
                If ssql <> "" Then
                    ' The parameter string is split into records on <RECDELIM>, and each record
                    ' into fields on <FIELDDELIM>. Each record must have at least three fields, or
                    ' indexing field 2 fails.
                    files = Split(ssql, "<RECDELIM>") 'Record delimiter
                    For qryIndex = LBound(files) To UBound(files)
                        ' Records become columns of a 4-row array because ReDim Preserve can only
                        ' extend the last dimension. Row 0 is left empty.
                        If Not IsArray(xmlEnsemble) Then
                            ReDim xmlEnsemble(0 To 3, 0 To 0)  'redim the combined array
                        Else
                            'extend the data
                            ReDim Preserve xmlEnsemble(0 To 3, 0 To UBound(xmlEnsemble, 2) + 1)
                        End If
                        oParams = Split(files(qryIndex), "<FIELDDELIM>") 'field delimiter
                        ' Fields land out of order: "A<FIELDDELIM>B<FIELDDELIM>C" stores A in row
                        ' 1, C in row 2 and B in row 3.
                        xmlEnsemble(1, UBound(xmlEnsemble, 2)) = oParams(0)     'field (Expn.) name
                        xmlEnsemble(2, UBound(xmlEnsemble, 2)) = oParams(2)
                        xmlEnsemble(3, UBound(xmlEnsemble, 2)) = oParams(1)
                    Next
                End If

                If gblnTracing Then TraceLogMsg("Checking XMLRecordsetFormat", "CALL ROUTINE")

                'Get filename and extension (extension used to insert "ado")
                FileExt = ""
                ' The split is at the first dot, so every later extension stays in FileExt.
                If InStr(1, ExternalDataFile, ".") > 0 Then
                    FileExt = Mid(ExternalDataFile, InStr(1, ExternalDataFile, "."))
                    FileName = Mid(ExternalDataFile, 1, InStr(1, ExternalDataFile, ".") - 1)
                    XMLADORUNIONFileName = Mid(ExternalDataFile, 1, InStr(1, ExternalDataFile, "."))
                Else
                    FileName = ExternalDataFile
                End If
                ' For "data.xml.gz", FileName is "data", FileExt is ".xml.gz" and this name
                ' becomes "data_ado.xml.gz".
                XMLADORUNIONFileName = FileName & "_ado" & FileExt

                ' Both names are placed in the output folder, which was created earlier.
                ExternalDataFile = WrapPath(OutputPath) & ExternalDataFile
                XMLADORUNIONFileName = WrapPath(OutputPath) & XMLADORUNIONFileName

                If GSesh.Item("XMLRecordsetFormat") = 1 Then ' XMLRecordsetFormat Of 1 is ADO XML; 0 is ADO.NET XML

                    ' The converted _ado file becomes the input for everything that follows.
                    ConvertADONETXMLFileToADORXMLFile(ExternalDataFile, XMLADORUNIONFileName)

                    NewFile = XMLADORUNIONFileName
                Else

                    NewFile = ExternalDataFile

                End If

                If oRpt.IsUnionReport Or oRpt.IsETLPackage Or oRpt.IsFusionHTMLReport Then
                    ' Multi-part reports fetch their child entity IDs, which name one sub-report
                    ' file each.
                    XMLUNIONEnsemble = GetUnionQueryChildren(oRpt, "entity_id")
                End If

                ' ReadyFile first means "the name contains .gz or .lz", matched anywhere in the
                ' path; .lz also marks the file as encrypted.
                ReadyFile = InStr(NewFile, ".gz") > 0
                If Not ReadyFile Then
                    ReadyFile = InStr(NewFile, ".lz") > 0
                    bEncryption = ReadyFile
                End If

                'If the extracted file exists already there is nothing to unpack and ReadyFile will be False

                'Standard single file report
                If Not oRpt.IsUnionReport And Not oRpt.IsETLPackage And Not oRpt.IsFusionHTMLReport Then
                    ' A single report is unpacked only when its .xml target is absent: for
                    ' "C:\out\data.gz" the code checks for "C:\out\data.xml".
                    ReadyFile = (ReadyFile And Not DoesFileExist(Replace(NewFile, IIf(bEncryption, ".lz", ".gz"), ".xml"), False))
                Else
                    If IsArray(XMLUNIONEnsemble) Then
                        ' For multi-part reports, only the first child's _subrpt file is checked;
                        ' if no child array was returned, the name test alone decides.
                        ReadyFile = (ReadyFile And Not DoesFileExist(Replace(NewFile, IIf(bEncryption, ".lz", ".gz"), "_subrpt" & XMLUNIONEnsemble(1) & ".xml"), False))
                    End If
                End If

                ' .lz files use the Blowfish and compression classes, while .gz files use the
                ' ALCOMP COM object, which raises CANT_GET_OBJECT if it cannot be created.
                If ReadyFile Then
                    If bEncryption Then
                        objCompression = New clsCompression
                        objBlowfish = New clsBlowfish
                    Else
                        objClAlcomp = TryGetObject("ALCOMP.ALCOMP", True, "CANT_GET_OBJECT")
                    End If

                    ' strip extensions
                    FileCoords = NewFile
                    ' Drops the three-character suffix so ".xml" can be appended later:
                    ' "C:\out\data.gz" becomes "C:\out\data".
                    If Right(FileCoords, 3) = ".gz" Or Right(FileCoords, 3) = ".lz" Then
                        FileCoords = Left(FileCoords, Len(FileCoords) - 3)
                    End If

                    ' The request's UserName serves as the key for decryption and decompression
                    ' and is also kept in the session.
                    DecryptKey = CStr(MapNull(.Fields("UserName").Value, ""))
                    GSesh.Item("CompressEncrypKey") = DecryptKey
                    If Not oRpt.IsUnionReport And Not oRpt.IsETLPackage And Not oRpt.IsFusionHTMLReport Then
                        If bEncryption Then
                            ' Decrypts to a .xml file, then uncompacts that file onto itself.
                            objBlowfish.DecryptFile(NewFile, Replace(NewFile, ".lz", ".xml"), True, DecryptKey)
                            objCompression.UnCompactFile(Replace(NewFile, ".lz", ".xml"), Replace(NewFile, ".lz", ".xml"))
                        Else
                            objClAlcomp.DeCompressFile(NewFile, DecryptKey)
                        End If
                    Else
                        ' Replace puts the child suffix before every dot in the file name; the
                        ' folder part is kept as it is.
                        Dim nameStart As Integer = Math.Max(InStrRev(NewFile, "\"), InStrRev(NewFile, "/"))
                        ' Children are read from index 1 upward. For "C:\out\data.lz" and child
                        ' 12, the file is "C:\out\data_subrpt12.lz".
                        For iCount = 1 To UBound(XMLUNIONEnsemble)
                            FileToOpen = Left(NewFile, nameStart) & Replace(Mid(NewFile, nameStart + 1), ".", "_subrpt" & XMLUNIONEnsemble(iCount) & ".")
                            If bEncryption Then

                                ' Raises NO_FILE for a missing child part rather than continuing
                                ' with the rest.
                                If DoesFileExist(FileToOpen, False) Then
                                    objBlowfish.DecryptFile(FileToOpen, Replace(FileToOpen, ".lz", ".xml"), True, DecryptKey)
                                Else

                                    'Call the classes file not found handler
                                    GLOB.CommonExtensionsIII.Errors("NO_FILE").RaiseMe(FileToOpen)

                                End If

                                ' The decrypted file must exist before it is uncompacted in place;
                                ' otherwise NO_FILE names the expected .xml path.
                                If DoesFileExist(Replace(FileToOpen, ".lz", ".xml"), False) Then
                                    objCompression.UnCompactFile(Replace(FileToOpen, ".lz", ".xml"), Replace(FileToOpen, ".lz", ".xml"))
                                Else
                                    GLOB.CommonExtensionsIII.Errors("NO_FILE").RaiseMe(Replace(FileToOpen, ".lz", ".xml"))
                                End If
                            Else
                                objClAlcomp.DeCompressFile(FileToOpen, DecryptKey)
                            End If
                        Next
                    End If

                    'Get decompressed filename
                    XMLRecordset = FileCoords & ".xml"
                    ' The report now reads the decompressed XML instead of the archive.
                    NewFile = XMLRecordset

                    ' Clean up our occupied objects
                    objClAlcomp = Nothing

                    objCompression = Nothing
                    objBlowfish = Nothing
                Else
                    ' With nothing to unpack, the archive suffix is swapped so the existing XML is
                    ' used: "data.gz" becomes "data.xml".
                    NewFile = Replace(NewFile, ".gz", ".xml")
                    NewFile = Replace(NewFile, ".lz", ".xml")
                End If
            End If

        End With

        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        rs = Nothing
        ' Only eShelled (7) or eWaiting (0) requests may run; a null status was read as -1 and is
        ' rejected too.
        If Not IsIn(New Integer() {7, 0}, CompStatus) Then
            GLOB.AXLentAdmin.Errors("REQUEST_STATUS_NOT_SHELLED").RaiseMe(New Object() {CStr(CInt(7)) & "-Shelled"})
        End If
        ReportRecordInfo = Nothing
        ' From here on, errors jump to HandleErr and mark the request failed; errors raised
        ' earlier reach the caller directly.
        On Error GoTo HandleErr
        ' Only reports that are neither XML-rendered nor Fusion HTML start the spreadsheet
        ' instance, whose process ID is then recorded.
        If Not oRpt.RenderViaXML And Not oRpt.IsFusionHTMLReport Then
            'we create the Factory, and if nec. the Primary Instance in the current process (1st call only!)
            goIxsaNixFactory.NewXLInstOnFirstReference = True
            goIxsaNixFactory(True, True, False, False).Visible = False

            UpdateRequestStatus(ID, "", -1, "", eRequestStatus.eRunning, #12:00:00 AM#, -1, "", GetWorkstationName(), GetCurrentProcessId(), goIxsaNixFactory.XLInstProcID())

        Else
            ' In this branch the request ID itself is passed in the ExcelProcessID position.
            UpdateRequestStatus(ID, "", -1, "", eRequestStatus.eRunning, #12:00:00 AM#, -1, "", GetWorkstationName(), GetCurrentProcessId(), ID)

        End If

        GSesh.Item("RequestID") = CStr(ID)
        ParameterString = Trim(ParameterString)
        ' A leading "-P" switch is removed after trimming: "  -Pabc" becomes "abc".
        If Left(ParameterString, 2) = "-P" Then ParameterString = Mid(ParameterString, 3)
        gstrParameters = ParameterString
        ' The request parameters are pushed at level 0 as the base set for the loaded report.
        ParamStackString(0, gstrParameters) 'push the base (loaded report) request parameters

        ' A row mask is pushed only when the session holds one.
        If GSesh.Item("@ROWMASK@") > "" Then 'push rowmask if any
            gstrRowMasks = GSesh.Item("@ROWMASK@")
            RowMaskStackString(0, gstrRowMasks)
        End If

        If OutputPath > "" Then
            'Format AND translate to an extension
            If oRpt.RenderViaXML And format = CXLentRender.eSupportedOutputFormats.eXLS Then
                format = CXLentRender.eSupportedOutputFormats.eXLSX
                If LCase(Right(oRpt.TemplateFile, 4)) = "xltm" Then
                    format = CXLentRender.eSupportedOutputFormats.eXLSM
                End If
            End If

            ' Switch returns the first matching extension, and MapEmpty falls back to "xls" when
            ' no format matches.
            file_extension = MapEmpty(Switch(format = CXLentRender.eSupportedOutputFormats.eCSV, "csv", format = CXLentRender.eSupportedOutputFormats.eHTM, "htm",
                           format = CXLentRender.eSupportedOutputFormats.eMHT, "mht", format = CXLentRender.eSupportedOutputFormats.eSLK, "slk",
                           format = CXLentRender.eSupportedOutputFormats.eXLS, "xls", format = CXLentRender.eSupportedOutputFormats.eXLSX, "xlsx",
                           format = CXLentRender.eSupportedOutputFormats.eXLSM, "xlsm", format = CXLentRender.eSupportedOutputFormats.eXLSB, "xlsb",
                           format = CXLentRender.eSupportedOutputFormats.eXML, "xml",
                           format = CXLentRender.eSupportedOutputFormats.eCAB, "cab", format = CXLentRender.eSupportedOutputFormats.eXLSOnlyCAB, "cab",
                           format = CXLentRender.eSupportedOutputFormats.eGZIP, "gz", format = CXLentRender.eSupportedOutputFormats.ePDF, "pdf"), "xls")

            ' A GUID name keeps each request's output file distinct within the shared output
            ' folder.
            rqName = GetGUID()
            FileName = rqName & "." & file_extension
            OutputFullPath = WrapPath(OutputPath) & FileName
        End If

        ' The prepared data file and the parameter array are passed with the output path and
        ' format; the Boolean result chooses the final status.
        SplitSuccess = RunReportByID(ReportID, goShellInfo, -1, False, "", False, Nothing, False, False, True, OutputFullPath, format, False, False, NewFile, xmlEnsemble, False)
        If SplitSuccess Then
            ' Appends "Complete" to the status text, and records the UNC output path only if the
            ' file was actually written.
            UpdateRequestStatus(ID, "Complete", -1, "", eRequestStatus.eCompleteSuccess, Now, -1, IIf(DoesFileExist(PathToUNC(OutputFullPath), False), PathToUNC(OutputFullPath), ""), "", -1, -1)
        Else
            UpdateRequestStatus(ID, "Failed", -1, "", eRequestStatus.eCompleteFail, Now, -1, "", "", -1, -1)
        End If
        ' The spreadsheet application is closed on both the success path and the error path.
        ForceExcelAppClose()
        eLaunchMode = CurrentRunMode
        ' Keeps the normal path from falling into the error handler.
        Exit Sub

HandleErr:
        ' Captured first because the calls that follow can reset Err.
        ErrDescription = Err.Description
        ErrNumber = Err.Number
        If CurrentRunMode = -1 Then eLaunchMode = CurrentRunMode
        HandleRequestError(ID, ErrNumber, ErrDescription)
        ForceExcelAppClose()
        ' In unattended runs the error is only recorded on the request; otherwise it is pushed and
        ' raised again to the caller.
        If Not gblnUnattendedExec Then
            PushError(ErrNumber, "", ErrDescription, "", "")
            PopError(CError.RaiseActions.eRaiseAndClear)
        End If

    End Sub

    Private Sub AssertReady()

    End Sub

    ''' <summary>
    ''' Resume Next keeps a failed QUIT from hiding the error being handled; the global reference is
    ''' cleared afterwards.
    ''' </summary>
    Private Sub ForceExcelAppClose()
        On Error Resume Next
        If goIxsaNixFactory.Initialised Then goIxsaNixFactory(True, True, False, False).QUIT()
        goIxsaNixFactory = Nothing

    End Sub

    ''' <summary>
    ''' Marks the request failed with the error details. Resume Next lets a failing update fall
    ''' through to the log instead of raising.
    ''' </summary>
    Private Sub HandleRequestError(RequestID As Integer, ErrNumber As Integer, ErrDescription As String)
        On Error Resume Next
        UpdateRequestStatus(RequestID, "", ErrNumber, ErrDescription, eRequestStatus.eCompleteFail, Now, -1, "", "", -1, -1)
        ' A non-zero Err here comes from the status update; both that error and the original one
        ' are logged.
        If Err.Number <> 0 Then
            GLOB.Logger.LogError(Err.Number, Err.Source, Err.Description, CLogging.eLogErrorStyles.eSimple)
            GLOB.Logger.LogError(ErrNumber, "UpdateRequestStatus (RqID - " & CStr(RequestID) & ")", ErrDescription, CLogging.eLogErrorStyles.eSimple)
        End If
    End Sub

End Module
