' Copies report definitions between database rows and files, and compresses, expands and joins
' files. CreateRptEntities copies report_entity rows onto a target report and returns an old-id to
' new-id map, using GetNewSqequence for ordering numbers. GetExportInfo builds the header for an
' exported report. BulkImport passes each matching file in a folder to ImportReport after setting
' the class-level OLAPMode and ETLMode flags from the file extension. The compress and expand
' pairs ask the user for file names, then call Compress or Uncompress, and MergeFiles appends one
' binary file to another with an optional Unicode separator between them.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class PLRepOut

#Region "Properties"

#End Region
#Region "Operations"

    ''' <summary>
    ''' Reads from the current position of rstNewRptEntities to its end and inserts one row per
    ''' source record. ExprMap and LevelMap are keyed "id" &amp; old id, so a source value of 7 is
    ''' looked up as "id7". The result is a 2-D array in which row 1 holds the source ID and row 2
    ''' holds the new ID, one column per record. If the source is already at EOF, the result stays
    ''' Nothing.
    ''' </summary>
    Private Function CreateRptEntities(ByRef rstNewRptEntities As ADOR.Recordset, ByVal ReportID As Integer, ByRef ExprMap As Collection, ByVal ContainerID As Integer, Optional ByRef LevelMap As Collection = Nothing) As Object
        Dim rstRptEntitiesTable As ADOR.Recordset
        Dim objFld As ADOR.Field
        Dim mapping As Object

        'get an updateable recordset for the new entity records
        If Not GData.IsConnectionForSQLCE() Then
            ' SQL CE connections use the whole-table form of the updateable recordset; other
            ' connections use the filtered form with an empty filter.
            rstRptEntitiesTable = GData.GetUpdateableRecordset("[report_entity]", "")
        Else
            rstRptEntitiesTable = GData.GetUpdateableRecordsetForWholeTable("report_entity")
        End If

        While Not rstNewRptEntities.EOF
            ' Each pass adds exactly one new row and fills it field by field from the same-named
            ' source field.
            rstRptEntitiesTable.AddNew()
            For Each objFld In rstNewRptEntities.Fields
                Select Case objFld.Name
                    Case "report_id"
                        rstRptEntitiesTable.Fields(objFld.Name).Value = ReportID
                    Case "entity_id"
                        ' The entity type decides where the new entity_id comes from: the target
                        ' container, a negated value, the source value unchanged, or the
                        ' expression map. For eCubeDefDimension the field is not set at all.
                        If rstNewRptEntities.Fields("report_entity_type_id").Value = enumRptEntityGroups.eSourceContainer Then
                            rstRptEntitiesTable.Fields(objFld.Name).Value = ContainerID
                        ElseIf rstNewRptEntities.Fields("report_entity_type_id").Value = enumRptEntityGroups.eUnionChildReport Then
                            ' Union child reports store their entity id negated, so a source value
                            ' of 15 becomes -15.
                            rstRptEntitiesTable.Fields(objFld.Name).Value = -1 * objFld.Value
                        ElseIf rstNewRptEntities.Fields("report_entity_type_id").Value = enumRptEntityGroups.eCubeDefDimension Then
                            'do nothing!!
                        ElseIf IsIn(New Object() {enumRptEntityGroups.eCubeColDimension, enumRptEntityGroups.eCubeRowDimension, enumRptEntityGroups.eCubeMeasure, enumRptEntityGroups.eCubePageDimension}, rstNewRptEntities.Fields("report_entity_type_id").Value) Then
                            'cube dimensions and measures keep their own entity id
                            rstRptEntitiesTable.Fields(objFld.Name).Value = objFld.Value
                        Else
                            'look up in the expression map
                            rstRptEntitiesTable.Fields(objFld.Name).Value = ExprMap("id" & objFld.Value)
                        End If
                    Case "comparator"
                        ' This test reads the entity type from the new row, not from the source.
                        ' Filters whose operator appears in the space-separated
                        ' OperatorsThatNeedSubQueries list get a negated comparator, so 42 becomes
                        ' -42.
                        If IsIn(New Object() {enumRptEntityGroups.eFilter, enumRptEntityGroups.eAggFilter}, rstRptEntitiesTable.Fields("report_entity_type_id").Value) And _
                            IsIn(Split(OperatorsThatNeedSubQueries), rstNewRptEntities.Fields("operator_id").Value) Then
                            rstRptEntitiesTable.Fields(objFld.Name).Value = -1 * objFld.Value
                        ElseIf rstRptEntitiesTable.Fields("report_entity_type_id").Value = enumRptEntityGroups.eFilter Then
                            ' The filt_type column is optional in the source recordset, so its
                            ' presence is checked before it is read.
                            If IsInCollectionII(rstNewRptEntities.Fields, "filt_type") Then
                                If rstNewRptEntities.Fields("filt_type").Value = 1 Then
                                    'it's an aggregate filter, get the appropriate entity id
                                    rstRptEntitiesTable.Fields(objFld.Name).Value = ExprMap("id" & objFld.Value)
                                Else
                                    ' A filter whose filt_type is anything other than 1 keeps its
                                    ' comparator unchanged.
                                    rstRptEntitiesTable.Fields(objFld.Name).Value = objFld.Value
                                End If
                            Else
                                rstRptEntitiesTable.Fields(objFld.Name).Value = objFld.Value
                            End If
                        Else
                            rstRptEntitiesTable.Fields(objFld.Name).Value = objFld.Value
                        End If

                    Case "sequence_id"
                        ' Each new row gets a fresh sequence number from the database, not the
                        ' source's value.
                        rstRptEntitiesTable.Fields(objFld.Name).Value = GetNewSqequence()
                    Case "sequence_id"
                        rstRptEntitiesTable.Fields(objFld.Name).Value = GetNewSqequence()
                    Case "add_dt_stamp"
                        ' The insert time is stamped with the local clock.
                        rstRptEntitiesTable.Fields(objFld.Name).Value = Now
                    Case "dimension_id"
                        If rstNewRptEntities.Fields("report_entity_type_id").Value = enumRptEntityGroups.eCubeDefLevel Then
                            ' Cube definition levels have their dimension remapped through
                            ' LevelMap, so LevelMap must be supplied whenever the source contains
                            ' such rows.
                            rstRptEntitiesTable.Fields(objFld.Name).Value = LevelMap("id" & objFld.Value)

                        Else
                            rstRptEntitiesTable.Fields(objFld.Name).Value = objFld.Value
                        End If
                    Case Else
                        ' id and mod_dt_stamp are not copied, so the table assigns the new row's
                        ' id, which is read after Update.
                        If Not IsIn(New Object() {"id", "mod_dt_stamp"}, objFld.Name) Then
                            rstRptEntitiesTable.Fields(objFld.Name).Value = objFld.Value
                        End If
                End Select
            Next
            ' The row must be saved before its ID is read into the mapping.
            rstRptEntitiesTable.Update()
            'store mapping info
            If Not IsArray(mapping) Then
                ' The first mapping entry goes into column 1, so column 0 of the array stays
                ' empty.
                ReDim mapping(2, 1)
            Else
                ReDim Preserve mapping(2, UBound(mapping, 2) + 1)
            End If
            mapping(1, UBound(mapping, 2)) = rstNewRptEntities.Fields("ID").Value
            mapping(2, UBound(mapping, 2)) = rstRptEntitiesTable.Fields("ID").Value
            ' This stops after the last record without relying only on EOF: with 3 records,
            ' reaching AbsolutePosition 3 exits the loop.
            If rstNewRptEntities.RecordCount > rstNewRptEntities.AbsolutePosition Then
                rstNewRptEntities.MoveNext()
            Else
                Exit While
            End If
        End While
        ' The result is assigned before the table recordset is closed, which does not affect the
        ' mapping array.
        CreateRptEntities = mapping
        If rstRptEntitiesTable.State = ADODB.ObjectStateEnum.adStateOpen Then
            rstRptEntitiesTable.Close()
        End If
        rstRptEntitiesTable = Nothing

    End Function

    Private Function GetNewSqequence() As Integer
        ' Returns one more than the largest sequence_id in report_entity. When the table is empty,
        ' MAX returns NULL and MapNull gives 1.
        GetNewSqequence = MapNull(GData.GetDataValue("SELECT MAX(sequence_id) + 1 FROM report_entity "), 1)
    End Function
    ''' <summary>
    ''' Fills a udtRepInfo for an export from the container, report and template data. TempName is
    ''' first read from output_template and is overwritten by the array read whenever that read
    ''' returns an array.
    ''' </summary>
    Private Function GetExportInfo(ByRef ReportName As String, ByRef ReportID As Integer, ByRef ContainerID As Integer, ByRef OriginalConName As String, ByRef OriginalConType As String, ByVal AbsolutePathing As Boolean, ByVal TemplatesFolder As String) As udtRepInfo
        Dim dataArray As Object
        Dim InternalVersion As String
        Dim RepVer As String = "", RepHash As String = "", IsActive As String = "", FileHash As String = "", FileVer As String = ""

        'get report associated container name
        GetExportInfo.Source = CStr(GData.GetDataValue("SELECT name FROM [container] WHERE id = " & ContainerID))
        'get company name (organisation/license)
        GetExportInfo.Company = MyCompanyName()
        'get new owner checksum
        GetExportInfo.CheckSum = NewOwnerCheckSum(ContainerID)
        ' The creation time is the moment the header is built, not the report's own timestamp.
        GetExportInfo.CreatedAt = Now

        'get report header information
        'first check whether template name is available
        Dim TempName As String = MapNull(GData.GetDataValue("SELECT output_template FROM report WHERE id = " & ReportID), "")

        'get version details (that was introduced into the new library)
        If GData.DoesFieldExist("report", "extra_5") Then
            ' The version fields exist only when the report table has extra_5. Otherwise empty
            ' literals are selected so the array keeps the same five columns and the indexes below
            ' still apply.
            InternalVersion = CStr(GetReportInternalVersion(ReportID))
            dataArray = GData.GetDataArray("SELECT output_template, system_code, extra_3, extra_4, extra_5 FROM report WHERE id = " & ReportID)
        Else
            InternalVersion = ""
            dataArray = GData.GetDataArray("SELECT output_template, '', '', '', '' FROM report WHERE id = " & ReportID)
        End If
        If IsArray(dataArray) Then
            ' Column order follows the SELECT: template, system_code as RepVer, extra_3 as
            ' RepHash, extra_4 as IsActive, extra_5 as FileHash.
            TempName = MapNull(dataArray(0, 0), "")
            RepVer = MapNull(dataArray(1, 0), "")
            RepHash = MapNull(dataArray(2, 0), "")
            IsActive = MapNull(dataArray(3, 0), "")
            FileHash = MapNull(dataArray(4, 0), "")
        End If

        'we now moved to parsing the file name of the report which should contain version data
        'and let the import/export routines treat the file version and have the name parsing do the rest
        If mblnExportInNewVersionedFormat Then
            ' In the versioned format, the name is the report name, internal version, RepVer,
            ' RepHash, IsActive and FileHash, joined by the splitter in that order. Empty parts
            ' still keep their splitter, so the field count stays fixed.
            GetExportInfo.Name = ReportName & REP_NAME_AND_VERSION_SPLITTER & InternalVersion & REP_NAME_AND_VERSION_SPLITTER & _
                RepVer & REP_NAME_AND_VERSION_SPLITTER & RepHash & REP_NAME_AND_VERSION_SPLITTER & IsActive & REP_NAME_AND_VERSION_SPLITTER & FileHash
        Else
            GetExportInfo.Name = ReportName
        End If
        ' With absolute pathing, TemplatesFolder is joined with no separator added, so it is
        ' expected to end in one. FileLen raises an error if the resulting path does not exist.
        If Len(Trim(TempName)) > 0 Then
            'see if relative pathing is turned on
            If AbsolutePathing Then TempName = TemplatesFolder & TempName   'add templates root folder path to the start of the template name

            GetExportInfo.TemplateName = StripFileFromPath(TempName)
            GetExportInfo.TemplateSize = FileLen(TempName)
        End If

        GetExportInfo.OriginalConnection = OriginalConName
        GetExportInfo.OriginalConnectionType = OriginalConType

        ' The library version written into every export is a fixed literal.
        GetExportInfo.ExportLibVersion = "4.6.0"

    End Function

    ''' <summary>
    ''' Imports every file in SourcePath that matches Wildcard into the target connection. The
    ''' function never assigns a return value.
    ''' </summary>
    Public Function BulkImport(ByVal TargetConn As String, ByVal TemplatePath As String, _
                                Optional ByVal SourcePath As String = "", Optional ByVal Wildcard As String = "*.alx", Optional ByVal OwnerWindowHWND As Integer = 0, _
                                Optional ByVal RMFolderName As String = "", Optional ByVal RunUnAttended As Boolean = False, _
                                Optional ByVal ExpandPath As String = "") As Object

        Dim PathPieces
        Dim situations As Object
        Dim newFilePath As String
        Dim i As Integer
        Dim cReports As Collection, vRep As Object
        Dim RepCounter As Integer, TargetConnID As Integer
        Dim NewReportID As Integer
        'refs
        Dim ReportName As String, TopCat As String, TopCatID As Integer, TargetGroup As String
        Dim Year As String, YearsTab As String
        Dim LineItem As String, ExportGroup As String

        'get target conn id
        If Not IsNumeric(TargetConn) Then
            ' A non-numeric TargetConn is treated as a connection name, with quotes doubled for
            ' SQL. The lowest matching id is used, and -1 when there is no match, which raises an
            ' error.
            TargetConnID = CInt(MapNull(GData.GetDataValue("SELECT MIN(id) FROM connection_info WHERE name = '" & Replace(TargetConn, "'", "''") & "';"), -1))
            If TargetConnID <= -1 Then
                Err.Raise(vbObjectError, GRES.ERROR_SECTION_BULKIMPORT_INVALIDCONNECTION, GRES.ERROR_BULKIMPORT_INVALIDCONNECTION)
            End If
        Else
            ' A numeric string such as "12" is used directly as the connection id.
            TargetConnID = CInt(TargetConn)
        End If


        'if the source path was not passed by the caller, present the user with a folder selector 
        If SourcePath = "" Then
            ' When no path is given, the folder is chosen interactively, which does not fit
            ' unattended runs.
            SourcePath = GetUserSelectPath(GRES.ARG_GETUSERSELECTPATH_BULKIMPORT_SELECTFOLDER, OwnerWindowHWND, eBIF.BIF_RETURNONLYFSDIRS, False)
        End If

        'ensure folder path is ended with a \ character
        SourcePath = WrapPath(SourcePath)
        newFilePath = SourcePath & Wildcard


        'get files matching the wildcard in the source path folder
        Dim strFileEvaluated As String
        ' Dir with the pattern starts the listing, and each Dir() call without arguments returns
        ' the next match until it returns "".
        strFileEvaluated = Dir(SourcePath & Wildcard)
        Do While strFileEvaluated > ""
            'add to array
            If IsArray(situations) Then
                ReDim Preserve situations(UBound(situations, 1) + 1)
            Else
                ReDim situations(0)
            End If
            ' Full paths are stored, so ImportReport receives an absolute file name.
            situations(UBound(situations, 1)) = SourcePath & strFileEvaluated
            'move to the next file!!
            strFileEvaluated = Dir()
        Loop

        'for each file run the import procedure
        If Not IsArray(situations) Then Exit Function
        For i = LBound(situations, 1) To UBound(situations, 1)
            ' The pattern is tested on the upper-cased full path. "C:\X\R.OLX" sets OLAP mode,
            ' ".EL" sets ETL mode, and anything else, such as the default ".alx", clears both.
            If UCase(situations(i)) Like "*.OL*" Then
                OLAPMode = True
                ETLMode = False
            ElseIf UCase(situations(i)) Like "*.EL*" Then
                OLAPMode = False
                ETLMode = True
            Else
                OLAPMode = False
                ETLMode = False
            End If

            ' The mode flags are set again before each file, so one file's mode never carries over
            ' to the next.
            Call ImportReport(TargetConnID, TemplatePath, "", "", situations(i), RMFolderName, RunUnAttended, ExpandPath, 0, "", False)
        Next

    End Function


    ''' <summary>
    ''' Inserts a row into groups unless one with the same name and type exists. Quotes in both
    ''' values are doubled before they are embedded in SQL.
    ''' </summary>
    Private Sub CreateGroupIfNotExists(ByVal GroupName As String, Optional ByRef GroupType As String = "")
        'lets check if the group already exists
        Dim GroupCount As Integer
        Dim msg As String
        Dim SafeGroupName As String = Replace(GroupName, "'", "''")
        Dim SafeGroupType As String = Replace(GroupType, "'", "''")

        If GroupType = "GROUP" Then
            ' The type "GROUP" also matches rows whose type is NULL, so such legacy rows count as
            ' an existing group.
            GroupCount = MapNull(GData.GetDataValue("SELECT COUNT(id) FROM [groups] WHERE name = '" & SafeGroupName & "' AND ([type] = 'GROUP' OR [type] is null)"), 0)
        Else
            GroupCount = MapNull(GData.GetDataValue("SELECT COUNT(id) FROM [groups] WHERE name = '" & SafeGroupName & "' AND [type] = '" & SafeGroupType & "'"), 0)
        End If
        If GroupCount <= 0 Then
            'create the group
            msg = GData.GetInsertSQL("groups", New Object() {"name", "type"}, New Object() {"'" & SafeGroupName & "'", "'" & SafeGroupType & "'"})
            GData.ExecTransaction(msg)
        End If

    End Sub

    Public Sub CompressBook(ByVal CompressPath As String)

        ' Compresses an Excel workbook with the default extension xls, using the workbook-specific
        ' prompts.
        CompressFile(CompressPath, GRES.ARG_COMPRESSBOOK_EXCELFILETYPE, GRES.ARG_COMPRESSBOOK_TITLE, "xls", GRES.ARG_COMPRESSBOOK_COMPRESSEDFILE, _
                            GRES.ARG_COMPRESSBOOK_SAVEAS)

    End Sub

    Public Sub CompressFile(ByVal CompressPath As String, ByVal FileSelectFlags As String, ByVal FileSelectTitle As String, ByVal DefaultFileName As String, _
                                ByVal OutFileSelectFlags As String, ByVal OutFileSelectTitle As String)
        'required to gather Compress info from user

        Dim SourceFile As String, TargetFile As String
        Dim SourceSize As Integer, TargetSize As Integer
        Dim CompressionGain As Integer

        ' An empty SourceFile means the user cancelled, and nothing else happens.
        SourceFile = GetFileName("OPEN", FileSelectFlags, "", FileSelectTitle, DefaultFileName, "", False)
        If SourceFile > "" Then
            TargetFile = SourceFile
            'get compress source size
            SourceSize = CInt(FileLen(SourceFile))
            'get default output file
            TargetFile = Left$(TargetFile, Len(TargetFile) - 1) & "_"

            TargetFile = GetFileName("SAVE", OutFileSelectFlags, "", OutFileSelectTitle, "", TargetFile, False)

            If TargetFile > "" Then
                If DoesFileExist(TargetFile, False) Then
                    ' If the user declines to overwrite, TargetSize stays 0 and no result message
                    ' is shown.
                    If MsgBox(GRES.PROMPT_OBVOLOR_COMPRESSFILE_FILEEXISTS(TargetFile), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GRES.PROMPT_TITLE_OBVOLOR_COMPRESSFILE_FILEEXISTS) = MsgBoxResult.Yes Then
                        Compress(CompressPath, SourceFile, TargetFile)
                        TargetSize = CInt(FileLen(TargetFile))
                    End If
                Else
                    Compress(CompressPath, SourceFile, TargetFile)
                    TargetSize = CInt(FileLen(TargetFile))
                End If
            End If

            If TargetSize > 0 Then
                ' The gain is a whole percentage: a 200000-byte source compressed to 50000 bytes
                ' gives 100 - 25 = 75.
                CompressionGain = 100 - CInt(100 * (TargetSize / SourceSize))

                'report the gain in size and save back to user as info msg
                TargetSize = CInt(TargetSize / 1000)
                MsgBox(GRES.MSG_OBVOLOR_COMPRESSFILESUCCEEDED(TargetFile, VB6.Format(TargetSize, "###,###"), CStr(CompressionGain)), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, GRES.MSG_TITLE_OBVOLOR_COMPRESSFILESUCCEEDED)
            End If
        End If

    End Sub

    Public Sub UnCompressBook(ByVal ExpandPath As String)

        ' Expands a workbook compressed under the "xl_" naming and suggests "xls" as the output
        ' extension.
        UnCompressFile(ExpandPath, GRES.ARG_UNCOMPRESSBOOK_COMPRESSEDFILE, GRES.ARG_UNCOMPRESSBOOK_TITLE, "xl_", GRES.ARG_UNCOMPRESSBOOK_EXCELFILETYPE, GRES.ARG_UNCOMPRESSBOOK_SAVEAS, "xls")
    End Sub

    Public Sub UnCompressFile(ByVal ExpandPath As String, ByVal FileSelectFlags As String, ByVal FileSelectTitle As String, ByVal DefaultFileName As String, _
                            ByVal OutFileSelectFlags As String, ByVal OutFileSelectTitle As String, ByVal DeafaultOutExtension As String)
        'required to build unCompress Info from user

        Dim SourceFile As String, TargetFile As String
        Dim ExtensionPos As Integer
        Dim FileSize As Integer

        SourceFile = GetFileName("OPEN", FileSelectFlags, "", FileSelectTitle, DefaultFileName, "", False)
        If SourceFile > "" Then

            'get target folder mimicking the source file
            TargetFile = SourceFile

            'replace the source extension with the target (book) extension
            ExtensionPos = InStrRev(UCase(TargetFile), ".")
            ' The extension is replaced only if the last dot comes after the last backslash.
            ' "C:\a.dir\file" has no extension, so it is left unchanged.
            If ExtensionPos > InStrRev(TargetFile, "\") Then
                ' InStrRev finds the last dot, so only the extension is replaced: "a.b.xl_" becomes
                ' "a.b.xls".
                TargetFile = Left$(TargetFile, ExtensionPos - 1) & "." & DeafaultOutExtension
            End If

            'ask the user for the target file
            TargetFile = GetFileName("SAVE", OutFileSelectFlags, "", OutFileSelectTitle, "", TargetFile, False)

            If TargetFile > "" Then
                If DoesFileExist(TargetFile, False) Then
                    ' As in CompressFile, a declined overwrite leaves FileSize at 0, so no success
                    ' message appears.
                    If MsgBox(GRES.PROMPT_OBVOLOR_UNCOMPRESSFILE_FILEEXISTS(TargetFile), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GRES.PROMPT_TITLE_OBVOLOR_UNCOMPRESSFILE_FILEEXISTS) = MsgBoxResult.Yes Then
                        Uncompress(ExpandPath, SourceFile, TargetFile, False, "")
                        FileSize = CInt(FileLen(TargetFile))
                    End If
                Else
                    Uncompress(ExpandPath, SourceFile, TargetFile, False, "")
                    FileSize = CInt(FileLen(TargetFile))
                End If
            End If
        End If

        'if all was successful report the success back to the user
        If FileSize > 0 Then
            'report the success of the expansion
            FileSize = CInt(FileSize / 1000)
            MsgBox(GRES.MSG_OBVOLOR_UNCOMPRESSFILESUCCEEDED(TargetFile, VB6.Format(FileSize, "###,###")), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, GRES.MSG_TITLE_OBVOLOR_UNCOMPRESSFILESUCCEEDED)
        End If

    End Sub

    ''' <summary>
    ''' Appends SourceFile2 to the end of SourceAndTargetFile in place, optionally with FileSplitter
    ''' written between the two contents.
    ''' </summary>
    Public Sub MergeFiles(ByVal SourceAndTargetFile As String, ByVal SourceFile2 As String, ByVal FileSplitter As String)
        Dim FileHandle1 As Integer, FileHandle2 As Integer, CurrentPos As Integer
        Dim tmp As Byte
        Dim arrMessage() As Byte
        Dim lngPtr As Integer
        Dim lngShift As Integer

        'prepare dependent variables for both files
        FileHandle1 = FreeFile()
        Try
        FileOpen(FileHandle1, SourceAndTargetFile, OpenMode.Binary)
        ' FreeFile is called again only after the first file is open, so the two handles differ.
        FileHandle2 = FreeFile()
        FileOpen(FileHandle2, SourceFile2, OpenMode.Binary)

        'move to the end of the first file
        Seek(FileHandle1, LOF(FileHandle1) + 1)

        'write a splitter :(each one byte is prefixed by a zero) into the first file
        If FileSplitter > "" Then
            ' Encoding.Unicode is UTF-16 little-endian, so each ASCII character is written as its
            ' byte followed by a zero byte: "AB" becomes 41 00 42 00.
            arrMessage = System.Text.Encoding.Unicode.GetBytes(FileSplitter)

            For lngPtr = LBound(arrMessage) To UBound(arrMessage)
                ' A record number of -1 writes at the current position, so bytes follow one
                ' another from the seek point.
                FilePut(FileHandle1, arrMessage(lngPtr), -1)
            Next
        End If

        'now copy the second file onto the end of the first one
        For CurrentPos = 1 To LOF(FileHandle2)
            ' Bytes are read one at a time from the current position of the second file and
            ' appended to the first, LOF(FileHandle2) times.
            FileGet(FileHandle2, tmp, -1)
            FilePut(FileHandle1, tmp, -1)
        Next
        Catch
            ' On any error, both files are closed and the original exception is rethrown.
            If FileHandle2 > 0 Then FileClose(FileHandle2)
            If FileHandle1 > 0 Then FileClose(FileHandle1)
            Throw
        End Try

        'close both files
        FileClose(FileHandle1)
        ' The handles are reset after closing, matching the > 0 checks used in the Catch block.
        FileHandle1 = 0
        FileClose(FileHandle2)
        FileHandle2 = 0

    End Sub

#End Region

End Class
