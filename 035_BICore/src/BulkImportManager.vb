''' <summary>
''' Finds .al_ report files under an import folder that are not yet in the report repository, and
''' imports them while a progress window is shown. The constructor runs GetNewReports at once, so
''' the file scan, the cached index and the database query all happen before any other member is
''' used. NewImportReportsAvailable and BulkImportNewReports then read that cached list.
''' GetNewReports keys each file by its detail string and parent folder name, and drops any file
''' that matches a report name and group name pair from GetExistingReports. BulkImportNewReports
''' imports each remaining file through the metadata tool, picks a connection for each one, and lets
''' the BulkImportOverview form cancel between files.
''' </summary>
Public Class BulkImportManager

    Private _importPath As String

    ''' <summary>
    ''' Report name and group name pairs read by GetExistingReports. This stays Nothing until the
    ''' first successful call, and is then reused unless a refresh is requested.
    ''' </summary>
    Private _existingReports As List(Of (String, String))
    ''' <summary>
    ''' Full paths of the files GetNewReports judged new. The constructor sets this list, and
    ''' NewImportReportsAvailable and the import loop read it.
    ''' </summary>
    Private _newReports As List(Of String)


    Public ReadOnly Property ImportPath As String
        Get
            Return _importPath
        End Get
    End Property

    Public ReadOnly Property NewImportReportsAvailable As Boolean
        Get
            Return _newReports.Count > 0
        End Get
    End Property

    Public Sub New(ByVal importPath As String)
        _importPath = importPath
        ' The new-report list is built here, so a bad path, an unreadable cache or a database
        ' failure comes out as an exception from the constructor.
        GetNewReports()
    End Sub

    ''' <summary>
    ''' Outcome of BulkImportNewReports: files were imported, no .al_ files exist under the path, or
    ''' files exist but nothing new was imported.
    ''' </summary>
    Public Enum eBulkImportAction
        eImportedReports = 1
        eNoImportReportsExist = 2
        eNoNewImportReportsExist = 3
    End Enum

    Public Function BulkImportNewReports() As eBulkImportAction

        If String.IsNullOrEmpty(ImportPath) Then
            Return eBulkImportAction.eNoImportReportsExist
        End If

        ' When nothing is new, a second scan separates a folder that holds only already-imported
        ' .al_ files from a folder that has none at all.
        If Not NewImportReportsAvailable Then
            If IO.Directory.EnumerateFiles(ImportPath.WrapPath, "*.al_", IO.SearchOption.AllDirectories).Any() Then
                Return eBulkImportAction.eNoNewImportReportsExist
            End If
            Return eBulkImportAction.eNoImportReportsExist
        End If

        Dim Rs As Object
        Dim sReportFile As String
        Dim sReportStatus As String
        Dim sFileDate As Date
        Dim Response As Boolean
        Dim bImported As Boolean
        Dim CheckStatus As Boolean
        Dim ProcessedImports As Boolean
        Dim sConsolidationConnectionName As String
        Dim MasterConsolImportConnectionName As String = ""
        Dim _stopwatch As Stopwatch = Nothing


        Try

            If gblnTracing Then
                TraceLogMsg("Measuring BulkImportReports Duration", "CALL ROUTINE")
                _stopwatch = New Stopwatch()
                _stopwatch.Start()
            End If

            ProcessedImports = False
            sConsolidationConnectionName = ""

            Dim A As New ApplicationBICore

            ' With an integrated database connection, the connection_info row flagged in
            ' extra_2_int is used. Otherwise, or when that lookup finds nothing, the pvs
            ' auto-connect row is used. MapNull and Trim turn a missing row into the empty string
            ' that the fallbacks test for.
            If GIntegrator IsNot Nothing Then
                If GIntegrator.FeatureSupport.UsesIntegratedDatabaseConnection Then
                    If gblnTracing Then
                        TraceLogMsg("Uses Integrated Database Connection", "CALL ROUTINE")
                    End If
                    MasterConsolImportConnectionName = Trim(modCommonExtensions.MapNull(GData.GetDataValue("select top 1 name from connection_info WHERE extra_2_int = -1"), ""))
                End If
            End If
            'get the pvs auto-connect connection  
            If MasterConsolImportConnectionName = "" Then
                MasterConsolImportConnectionName = Trim(modCommonExtensions.MapNull(GData.GetDataValue("select top 1 name from connection_info WHERE is_pvs_auto_connect = -1"), ""))
            End If

            If MasterConsolImportConnectionName = "" Then
                ' With no import connection, this error is raised before any file is imported.
                GLOB.AXLentAdmin.Errors("NO_AUTOCONNECT_CONNECTION_EXISTS").RaiseMe()
            End If


            Dim RepOut As New ObvoLor.PLRepOut
            ObvoLor.PLRepOut.SetGlobals(GSesh, GData, GLists, GLOB)

            Dim iCurrentReport As Integer = 0
            ' The form's total comes from the same cached list that the loop walks, so the
            ' progress bar maximum matches the number of iterations.
            Dim frm As New BulkImportOverview(GetNewReports.Count)
            frm.Show()

            Dim iImportCount As Integer = 0

            For Each sReportFile In GetNewReports

                bImported = False

                CheckStatus = True

                ' The first element of the details is the string that GetNewReports used as the
                ' report name in its match key. Here it is shown in the window and decides which
                ' connection is used.
                Rs = RepOut.GetReportImportFileDetails(sReportFile, (CStr(GSesh("UpdateRepositoryPath")) & "EXPAND.EXE"))
                sReportStatus = Rs(0)

                ' Cancel is checked before each import, so a click takes effect at the next file.
                ' The file already in progress finishes.
                Response = frm.UpdateProgress(iCurrentReport, sReportStatus)

                ' Imports run on the UI thread, so DoEvents is what lets the form repaint and
                ' register a Cancel click between files.
                System.Windows.Forms.Application.DoEvents()

                If Response = False Then
                    Exit For
                End If

                sFileDate = FileSystem.FileDateTime(sReportFile)

                bImported = True

                If bImported Then
                    Dim sParentFolderName As String = GetParentFolderName(sReportFile)

                    ' A details string starting with "Consol" in any case, such as "CONSOLIDATED
                    ' P&L", goes to the consolidation connection. That connection is looked up on
                    ' first need and reused once found. Every other file goes to the master import
                    ' connection.
                    If IsConsolidatedReport(sReportStatus) Then
                        If sConsolidationConnectionName = String.Empty Then
                            sConsolidationConnectionName = GetConsolidationConnectionName()
                        End If

                        A.MetaDataTool.ImportReport(sReportFile, sConsolidationConnectionName, sParentFolderName)
                    Else
                        A.MetaDataTool.ImportReport(sReportFile, MasterConsolImportConnectionName, sParentFolderName)
                    End If

                    If gblnTracing Then
                        TraceLogMsg($"Report Imported - {sReportStatus}", "CALL ROUTINE")
                    End If

                    ' This is set only after ImportReport returns, so an exception from it
                    ' propagates out of the loop.
                    ProcessedImports = True
                End If

                ' The index passed in is zero-based, so after the first file the form reads "1 of
                ' N".
                frm.UpdateStatus(iCurrentReport)

                System.Windows.Forms.Application.DoEvents()

                iCurrentReport += 1
            Next

            frm.SetComplete()

            System.Windows.Forms.Application.DoEvents()

            A = Nothing

            ' Only a run that imported at least one file records the import date. A cancel before
            ' the first import ends with eNoNewImportReportsExist.
            If ProcessedImports Then
                SetLastNewReportImportDate()
                Return eBulkImportAction.eImportedReports
            Else
                If CheckStatus Then
                    Return eBulkImportAction.eNoNewImportReportsExist
                Else
                    Return eBulkImportAction.eNoImportReportsExist
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            If gblnTracing And _stopwatch IsNot Nothing Then
                _stopwatch.Stop()
                TraceLogMsg("BulkImportReports Duration: " & _stopwatch.ElapsedMilliseconds & "ms", "CALL ROUTINE")
            End If
            Rs = Nothing
        End Try

    End Function

    ''' <summary>
    ''' With refresh False, a list that is already cached is returned as is. Two cache files in
    ''' local application data let a rebuild skip re-reading every file's details when the folder
    ''' has not changed.
    ''' </summary>
    Public Function GetNewReports(Optional refresh As Boolean = False) As List(Of String)

        If _newReports IsNot Nothing Then
            If Not refresh Then
                Return _newReports
            End If
        End If

        Dim _stopwatch As Stopwatch = Nothing

        Try

            If gblnTracing Then
                TraceLogMsg("Measuring GetNewReports Duration", "CALL ROUTINE")
                _stopwatch = New Stopwatch()
                _stopwatch.Start()
            End If


            Dim indexPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ReportIndex.json")
            Dim checksumPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ReportChecksum.txt")


            ' The stored index is reused only when the checksum file holds exactly this checksum.
            ' Adding, removing or resaving any .al_ file forces a rebuild.
            Dim currentChecksum As String = CalculateFolderChecksum(ImportPath.WrapPath)
            Dim reportIndex As New Dictionary(Of String, (String, String))
            If IO.File.Exists(checksumPath) Then
                If IO.File.ReadAllText(checksumPath) = currentChecksum Then
                    If gblnTracing Then
                        TraceLogMsg("Loading Existing Report Index", "CALL ROUTINE")
                    End If
                    Dim storedIndex As Dictionary(Of String, String) = LoadIndex(indexPath)
                    If storedIndex IsNot Nothing Then
                        For Each fp In storedIndex
                            ' Each stored value has the form "details|folder". An entry whose
                            ' details string itself contains "|" splits into more than two parts
                            ' and is skipped.
                            Dim values As String() = fp.Value.Split("|")
                            If values.Length = 2 Then
                                reportIndex.Add(fp.Key, (values(0), values(1)))
                            End If
                        Next
                    End If
                End If
            End If

            ' An empty index triggers a full rebuild that calls GetReportImportFileDetails for
            ' every file. The index can be empty because of a checksum mismatch, a missing or
            ' unreadable index, or a folder with no .al_ files.
            If reportIndex.Count = 0 Then
                If gblnTracing Then
                    TraceLogMsg("Building Report Index", "CALL ROUTINE")
                End If

                Dim files As String() = IO.Directory.GetFiles(ImportPath.WrapPath, "*.al_", IO.SearchOption.AllDirectories)

                Dim RepOut As New ObvoLor.PLRepOut

                ObvoLor.PLRepOut.SetGlobals(GSesh, GData, GLists, GLOB)

                For Each filePath As String In files
                    Dim Rs = RepOut.GetReportImportFileDetails(filePath, (CStr(GSesh("UpdateRepositoryPath")) & "EXPAND.EXE"))
                    Dim sReportStatus As String = Rs(0)
                    ' Same result as GetParentFolderName: for C:\Import\Finance\sales.al_ this is
                    ' "Finance", which serves as the group name.
                    Dim parentFolderName As String = IO.Path.GetFileName(IO.Path.GetDirectoryName(filePath))
                    reportIndex(filePath) = (sReportStatus, parentFolderName)
                Next

                Dim storedIndex As New Dictionary(Of String, String)
                For Each fp In reportIndex
                    storedIndex.Add(fp.Key, $"{fp.Value.Item1}|{fp.Value.Item2}")
                Next

                ' The index is written before the checksum, so the checksum only matches once the
                ' index it describes has been saved.
                SaveIndex(indexPath, storedIndex)
                IO.File.WriteAllText(checksumPath, currentChecksum)
            End If

            ' Both sides are reduced to "name|group" strings and compared ignoring case. For
            ' example, a file with details "Sales" in folder "finance" is not new if the database
            ' has report Sales in group Finance.
            Dim existingReports As HashSet(Of String) = GetExistingReports.Select(Function(r) $"{r.Item1}|{r.Item2}").ToHashSet(StringComparer.OrdinalIgnoreCase)
            Dim nonExistingReports = reportIndex.Where(Function(pair) Not existingReports.Contains($"{pair.Value.Item1}|{pair.Value.Item2}")).Select(Function(pair) pair.Key).ToList()

            ' The cache is replaced only after the scan and query succeed. On an exception, the
            ' previous list stays.
            _newReports = nonExistingReports

        Catch ex As Exception
            Throw ex
        Finally

            If gblnTracing And _stopwatch IsNot Nothing Then
                _stopwatch.Stop()
                TraceLogMsg("GetNewReports Duration: " & _stopwatch.ElapsedMilliseconds & "ms", "CALL ROUTINE")
            End If

        End Try

        Return _newReports

    End Function

    Public Function GetExistingReports(Optional refresh As Boolean = False) As List(Of (String, String))

        If _existingReports IsNot Nothing Then
            If Not refresh Then
                Return _existingReports
            End If
        End If

        Dim reportsWithGroups As New List(Of (String, String))

        Try

            If gblnTracing Then
                TraceLogMsg("Retrieving Existing Reports", "CALL ROUTINE")
            End If

            Dim Data As New CData

            With Data
                .ConnectionString = SVDConn()
            End With

            Dim rs
            ' A report in two groups yields two pairs. A report in no group yields none, so it
            ' never matches a file.
            rs = Data.GetDataRecordset("
            SELECT report.name AS [report], groups.name AS [group]
            FROM groups 
            INNER JOIN (report 
            INNER JOIN group_detail ON report.id = group_detail.member_id) 
            ON groups.id = group_detail.group_id;")

            While Not rs.EOF
                Dim sReportname = rs.Fields("report").Value.ToString()
                Dim sGroupName = rs.Fields("group").Value.ToString()
                If (Not String.IsNullOrEmpty(sReportname) AndAlso Not String.IsNullOrEmpty(sGroupName)) Then reportsWithGroups.Add((sReportname, sGroupName))
                rs.MoveNext()
            End While

            rs.Close()

        Catch ex As Exception
            ' Errors are written to the console and passed on. Nothing is cached, so a partial or
            ' empty list is never used to decide which files are new.
            Console.WriteLine($"Error retrieving existing reports: {ex.Message}")
            Throw
        End Try

        _existingReports = reportsWithGroups

        Return reportsWithGroups

    End Function

    ''' <summary>
    ''' Hashes the full path plus the UTC last-write ticks of every .al_ file. One file gives its
    ''' path followed by "638400000000000000", for example. Adding, removing, renaming, moving or
    ''' resaving a file changes the 44-character Base64 result.
    ''' </summary>
    Private Function CalculateFolderChecksum(ByVal folderPath As String) As String
        If gblnTracing Then
            TraceLogMsg("Calculating Folder Checksum", "CALL ROUTINE")
        End If
        Dim files As String() = IO.Directory.GetFiles(folderPath, "*.al_", IO.SearchOption.AllDirectories)
        Dim concatenatedInfo As New Text.StringBuilder()
        For Each filePath In files
            Dim fileInfo As New IO.FileInfo(filePath)
            concatenatedInfo.Append(fileInfo.FullName & fileInfo.LastWriteTimeUtc.Ticks)
        Next
        Using sha256 As New Security.Cryptography.SHA256Managed()
            Dim hashBytes As Byte() = sha256.ComputeHash(Text.Encoding.UTF8.GetBytes(concatenatedInfo.ToString()))
            Return Convert.ToBase64String(hashBytes)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no index file exists yet. The caller treats that the same as an empty
    ''' index.
    ''' </summary>
    Private Function LoadIndex(indexPath As String) As Dictionary(Of String, String)
        If Not IO.File.Exists(indexPath) Then Return Nothing
        Dim json As String = IO.File.ReadAllText(indexPath)
        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(json)
    End Function

    ''' <summary>
    ''' Overwrites any previous index with indented JSON that maps each full file path to its
    ''' "details|folder" value.
    ''' </summary>
    Private Sub SaveIndex(indexPath As String, indexData As Dictionary(Of String, String))
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(indexData, Newtonsoft.Json.Formatting.Indented)
        IO.File.WriteAllText(indexPath, json)
    End Sub

    ''' <summary>
    ''' Returns an empty string when no row is flagged in extra_1_int. The import loop then repeats
    ''' the lookup for the next consolidated file.
    ''' </summary>
    Public Function GetConsolidationConnectionName() As String
        Return modCommonExtensions.MapNull(GData.GetDataValue("SELECT top 1 name FROM connection_info WHERE extra_1_int = -1"), "")
    End Function

    ''' <summary>
    ''' This is a case-insensitive prefix test: "consolidated" matches, but "Group Consol" does not.
    ''' </summary>
    Public Function IsConsolidatedReport(ByVal reportName As String) As Boolean
        Return reportName.StartsWith("Consol", StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' For C:\Import\Finance\sales.al_ this returns "Finance", which is passed as the folder name
    ''' when importing.
    ''' </summary>
    Public Function GetParentFolderName(ByVal filePath As String) As String
        Dim parentDirectory As String = IO.Path.GetDirectoryName(filePath)
        Return IO.Path.GetFileName(parentDirectory)
    End Function

End Class
