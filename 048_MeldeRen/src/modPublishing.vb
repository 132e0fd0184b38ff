' Sends worksheets of the active Excel workbook through the distribution directive files (".rul")
' that the workbook links to its sheets, and opens the forms used to set that distribution up.
' DistributeReports() validates the workbook, resets the shared error slots and hands the workbook
' to the overload. The overload groups sheets by directive and runs one Publisher per directive on
' a background STA thread, while the UI thread pumps messages for the progress form. Workers and
' caller share state only through AppDomain data slots: "PublishingCancelled" is reset by each
' worker and checked by the caller after it ends. The three "PublishingErrors…" slots are appended
' to by workers, so they must be cleared before a run.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading
Imports Evdavia.NET.PublishingEngine
Imports Evdavia.NET.Publishing
Imports System.IO
Imports System.Text.RegularExpressions


Public Module modPublishing

    ''' <summary>
    ''' Suffix that GetDirectiveFileNameFromName appends and GetDirectiveNameFromFileName strips.
    ''' </summary>
    Const DISTRIBUTIONDIRECTIVE_FILE_EXTENSION = ".rul"

    ''' <summary>
    ''' Turns a directive name into its file name: "Weekly" becomes "Weekly.rul", "Weekly.rul" is
    ''' returned unchanged, and Nothing or "" come back as given. EndsWith is case-sensitive here,
    ''' so "Weekly.RUL" becomes "Weekly.RUL.rul".
    ''' </summary>
    Private Function GetDirectiveFileNameFromName(ByVal directiveName As String) As String
        If String.IsNullOrEmpty(directiveName) Then
            Return directiveName
        End If

        If Not directiveName.EndsWith(DISTRIBUTIONDIRECTIVE_FILE_EXTENSION) Then
            Return directiveName & DISTRIBUTIONDIRECTIVE_FILE_EXTENSION
        End If

        Return directiveName

    End Function

    ''' <summary>
    ''' Turns a file name or path back into a bare directive name. Strings.Replace removes every
    ''' ".rul" in the text, then everything up to the last backslash is cut, so "C:\Dirs\Weekly.rul"
    ''' gives "Weekly".
    ''' </summary>
    Private Function GetDirectiveNameFromFileName(ByVal directiveFileName As String) As String
        If String.IsNullOrEmpty(directiveFileName) Then
            Return directiveFileName
        End If

        Dim result As String = Replace(directiveFileName, DISTRIBUTIONDIRECTIVE_FILE_EXTENSION, "")
        ' The cut happens only when the first backslash is past position 0, so a value that begins
        ' with a backslash is returned with all its folders.
        If (result.IndexOf("\") > 0) Then
            result = result.Substring(result.LastIndexOf("\") + 1)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Linear scan used before indexing Worksheets by name. The = comparison is binary
    ''' (case-sensitive), so a link naming "sheet1" does not find "Sheet1" and that sheet is skipped
    ''' by the callers.
    ''' </summary>
    Private Function DoesWorksheetExist(ByVal workBook As Microsoft.Office.Interop.Excel.Workbook, ByVal sheetName As String) As Boolean

        For Each objWorkSheet As Microsoft.Office.Interop.Excel.Worksheet In workBook.Worksheets
            If objWorkSheet.Name = sheetName Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Thread entry point for DistributeReportsOLD. Args holds the Publisher in slot 0 and one
    ''' worksheet in slot 1, and the call is late-bound under Option Strict Off. The cancel flag is
    ''' cleared first so a flag left from an earlier run does not stop the caller's loop.
    ''' </summary>
    Private Sub PublishWorkSheet(ByVal Args As System.Array)
        System.AppDomain.CurrentDomain.SetData("PublishingCancelled", False)
        Try
            Dim objExcel As Object = Args(0)
            Dim objWorksheet As Object = Args(1)
            objExcel.Publish(objWorksheet)
        Catch ex As Threading.ThreadAbortException
            ' Catch thread abort exception caused by other addin calling 'Application.Cursor = meh'
            System.AppDomain.CurrentDomain.SetData("PublishingCancelled", True)
        Catch ex As Exception
            ' Any other failure is reported by message only and the thread ends normally, so the
            ' caller goes on to the next link.
            modCommon.AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Thread entry point for DistributeReports: Args(0) is a Publisher and Args(1) the list of
    ''' worksheets grouped under its directive. All sheets are published in one Publish call, and
    ''' any errors are appended to the AppDomain slots so that several directives accumulate into
    ''' one report.
    ''' </summary>
    Private Sub PublishWorkbook(ByVal Args As System.Array)
        System.AppDomain.CurrentDomain.SetData("PublishingCancelled", False)
        Try
            Dim objPublisher As Publisher = Args(0)
            Dim objWorksheets As System.Collections.Generic.List(Of Object) = Args(1)
            objPublisher.Publish(objWorksheets)

            If objPublisher.ErrorsOccurred Then
                ' Missing slots (Nothing) are treated as empty text before appending.
                Dim errorsGrand As String = CType(System.AppDomain.CurrentDomain.GetData("PublishingErrors"), System.String)
                Dim errorsGrandDetailed As System.String = CType(System.AppDomain.CurrentDomain.GetData("PublishingErrorsDetailed"), System.String)
                If (errorsGrand Is Nothing) Then
                    errorsGrand = ""
                End If
                If (errorsGrandDetailed Is Nothing) Then
                    errorsGrandDetailed = ""
                End If

                ' Each append starts with a line break, so after one failing directive the text is
                ' vbCrLf followed by its Errors.
                errorsGrand = errorsGrand & vbCrLf & objPublisher.Errors
                errorsGrandDetailed = errorsGrandDetailed & vbCrLf & objPublisher.DetailedErrors

                System.AppDomain.CurrentDomain.SetData("PublishingErrorsOccurred", True)
                System.AppDomain.CurrentDomain.SetData("PublishingErrors", errorsGrand)
                System.AppDomain.CurrentDomain.SetData("PublishingErrorsDetailed", errorsGrandDetailed)
            End If

        Catch ex As Threading.ThreadAbortException
            ' Catch thread abort exception caused by other addin calling 'Application.Cursor = meh'
            System.AppDomain.CurrentDomain.SetData("PublishingCancelled", True)
        Catch ex As Exception
            modCommon.AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Entry point that works on Excel's active workbook. The error slots are reset only after
    ''' validation passes, because PublishWorkbook appends to them rather than overwriting them.
    ''' </summary>
    Public Sub DistributeReports()

        Dim objExcel As Object

        objExcel = modCommon.GetExcelApplication("")

        If (modPublishing.ValidateDistributionInstructions(objExcel.ActiveWorkbook)) Then
            System.AppDomain.CurrentDomain.SetData("PublishingErrors", "")
            System.AppDomain.CurrentDomain.SetData("PublishingErrorsDetailed", "")
            System.AppDomain.CurrentDomain.SetData("PublishingErrorsOccurred", False)

            DistributeReports(objExcel.ActiveWorkbook)
        End If

        objExcel = Nothing

    End Sub

    Public Function EmailAddressCheck(ByVal emailAddress As String) As Boolean
        Dim pattern As String = "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        Dim emailAddressMatch As Match = Regex.Match(emailAddress, pattern)

        If emailAddressMatch.Success Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True when PublishValidater finds no problems. Otherwise it lists them in a
    ''' scrollable dialog and returns True only if the user picks Continue (DialogResult.OK); Cancel
    ''' returns False and DistributeReports() sends nothing.
    ''' </summary>
    Public Function ValidateDistributionInstructions(ByVal workbook As Object) As Boolean

        Try
            Dim errorString As String = ""
            Dim publishValidater As PublishValidater = New PublishValidater
            errorString = publishValidater.GetValidateDistributionInstructions(workbook)
            If errorString = "" Then
                Return True
            Else
                Dim msgBox As New frmScrollableMsgBox(GetResValue("SEND_NOW_MODPUBLISHING_VALIDATEDISTRIBUTIONINSTRUCTIONS", "Send Now"), errorString, GetResValue("CONTINUE_MODPUBLISHING_VALIDATEDISTRIBUTIONINSTRUCTIONS", "Continue"), GetResValue("CANCEL_MODPUBLISHING_VALIDATEDISTRIBUTIONINSTRUCTIONS", "Cancel"), GetResValue("PROBS_DET_BEFORE_SEND_MODPUBLISHING_VALIDATEDISTRIBUTIONINSTRUCTIONS", "The following problems were detected before sending:"), GetResValue("IGNORE_ERRORS_CONTINUE_MODPUBLISHING_VALIDATEDISTRIBUTIONINSTRUCTIONS", "Would you like to ignore the above errors and continue sending or cancel the entire distribution?"), False)
                Dim msgResult As DialogResult = msgBox.ShowDialog
                Return (msgResult = DialogResult.OK)
            End If

        Catch ex As Exception
            ' Rethrows with the original stack so the caller sees the validator's failure.
            Throw
        Finally
            ' Drops this method's reference to the workbook and forces a collection plus
            ' finalizers, so Excel COM wrappers no longer referenced are released. Failures in
            ' this cleanup are swallowed so they cannot replace the return value or the rethrown
            ' exception.
            Try
                workbook = Nothing
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                System.GC.WaitForFullGCComplete()
            Catch ex As Exception
                'Do nothing
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Sends one workbook. Links are grouped into pairs of directive and distinct worksheets, so
    ''' each directive file is published once. For example, links (Sales, Weekly), (Costs, Weekly),
    ''' (Sales, Monthly) give Weekly→[Sales, Costs] and Monthly→[Sales]. The pairs are then run one
    ''' at a time on worker threads with a shared progress bar of 100 units.
    ''' </summary>
    Public Sub DistributeReports(ByVal workbook As Object)
        Const DISTRIBUTE_REPORTS_CHUNK_SIZE As Double = 100
        Dim directivesManager As New PublishingDirectivesManager(modReportingTrees.GetPublishingDirectivePath)
        Dim objProgress As frmProgress = Nothing
        Try

            Dim directiveFileNames() As String = directivesManager.FileList
            Dim currentDirectivePath As String
            Dim currentPublishingDirective As PublishingDirective

            If directiveFileNames.GetUpperBound(0) >= 0 Then
                currentDirectivePath = directiveFileNames(0)
                Dim firstPublishingDirective As New PublishingDirective(currentDirectivePath)
            End If

            Dim workbookPublishingInfo As New WorkbookPublishingInfo(workbook)

            If workbookPublishingInfo.PublishingDirectiveLinks.Count > 0 Then
                Dim successfullySent As Boolean = True

                Dim publishers As New System.Collections.Generic.List(Of KeyValuePair(Of PublishingDirective, System.Collections.Generic.List(Of Object)))

                For Each publishingDirectiveLink As WorksheetPublishingDirectiveLink In workbookPublishingInfo.PublishingDirectiveLinks
                    ' The directive name is appended directly to GetPublishingDirectivePath(); no
                    ' separator is added here.
                    Dim filename As String = GetPublishingDirectivePath() & GetDirectiveFileNameFromName(publishingDirectiveLink.PublishingDirectiveName)

                    ' A single missing directive file aborts the whole distribution before any
                    ' thread starts.
                    If Not File.Exists(filename) Then
                        Throw New Exception(String.Format(GetResValue("DIST_DIR_FILE_NOT_EXIST_MODPUBLISHING_DISTRIBUTEREPORTS", "The distribution directive file [{0}] does not exist."), filename))
                    End If

                    Dim foundPublishingDirective As Boolean = False
                    Dim directivePair As KeyValuePair(Of PublishingDirective, System.Collections.Generic.List(Of Object))
                    ' Directives are matched by their File path, so links naming the same
                    ' directive reuse one pair and one Publisher.
                    For Each publisherPair As KeyValuePair(Of PublishingDirective, System.Collections.Generic.List(Of Object)) In publishers
                        If publisherPair.Key.File = filename Then
                            foundPublishingDirective = True
                            currentPublishingDirective = publisherPair.Key
                            ' KeyValuePair is a structure, but its Value is the same List object
                            ' stored in publishers, so adding a sheet through this copy updates
                            ' the grouped list.
                            directivePair = publisherPair
                            Exit For
                        End If
                    Next

                    If Not foundPublishingDirective Then
                        currentPublishingDirective = New PublishingDirective(filename)
                        directivePair = New KeyValuePair(Of PublishingDirective, System.Collections.Generic.List(Of Object))(currentPublishingDirective, New System.Collections.Generic.List(Of Object))
                        publishers.Add(directivePair)
                    End If

                    Dim addWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
                    ' A link whose sheet is absent adds no worksheet, yet its directive stays in
                    ' publishers and is still run.
                    If DoesWorksheetExist(workbook, publishingDirectiveLink.SheetName) Then
                        addWorksheet = workbook.Worksheets(publishingDirectiveLink.SheetName)

                        Dim foundWorksheet As Boolean = False
                        ' Worksheets are compared by Name so a sheet linked twice to one directive
                        ' is published once.
                        For Each worksheet As Object In directivePair.Value
                            If worksheet.Name = addWorksheet.Name Then
                                foundWorksheet = True
                                Exit For
                            End If
                        Next

                        If Not foundWorksheet Then
                            directivePair.Value.Add(addWorksheet)
                        End If
                    End If

                    ' The flag stays True only if no linked directive has Directory, Email or FTP
                    ' enabled; one enabled channel anywhere clears it and distribution goes ahead.
                    If currentPublishingDirective.DirectoryDirective.isEnabled Or currentPublishingDirective.EmaileDirective.isEnabled Or currentPublishingDirective.FTPDirective.isEnabled Then
                        successfullySent = False
                    End If

                Next

                If successfullySent Then
                    MsgBox(GetResValue("DIST_CANCELLED_NO_OPT_MODPUBLISHING_DISTRIBUTEREPORTS", "Distribution was cancelled as no distribution options (i.e. Email, File Publish, FTP) have been enabled within any of this workbook's selected Distribution Instructions."), MsgBoxStyle.Information, GetResValue("SEND_NOW1_MODPUBLISHING_DISTRIBUTEREPORTS", "Send Now"))
                Else
                    objProgress = New frmProgress
                    objProgress.Text = GetResValue("DISTRIBUTING_MODPUBLISHING_DISTRIBUTEREPORTS", "Distributing...")
                    objProgress.StartPosition = FormStartPosition.CenterScreen
                    objProgress.Show()

                    Dim objStatus As New ProgressStatus
                    objProgress.StatusTrackerObject = objStatus

                    Dim status_progress As Double
                    ' Each directive advances the bar by 100 / count. With 4 directives that is
                    ' 25, so SetProgress receives 26, 51, 76 and 101.
                    Dim chunkPerSheet As Double = DISTRIBUTE_REPORTS_CHUNK_SIZE / publishers.Count
                    For Each publisherPair As KeyValuePair(Of PublishingDirective, System.Collections.Generic.List(Of Object)) In publishers
                        Dim objPublisher As Publisher = New Publisher(publisherPair.Key)
                        objProgress.PublisherObject = objPublisher

                        Dim thrPublish As System.Threading.Thread
                        ' The worker runs in a single-threaded apartment (set before Start), and
                        ' the progress form gets the thread so its cancel action can stop it.
                        thrPublish = New System.Threading.Thread(AddressOf PublishWorkbook)
                        thrPublish.TrySetApartmentState(System.Threading.ApartmentState.STA)
                        objProgress.ThreadToKillOnCancel = thrPublish
                        thrPublish.Start(New Object() {objPublisher, publisherPair.Value})
                        System.Threading.Thread.Sleep(10)
                        ' Busy loop that keeps pumping Windows messages so the progress form stays
                        ' responsive until the worker finishes.
                        While thrPublish.IsAlive
                            Application.DoEvents()
                        End While
                        ' Read only after the worker has ended; a cancelled directive stops all
                        ' remaining ones and its progress share is not added.
                        If System.AppDomain.CurrentDomain.GetData("PublishingCancelled") = True Then
                            Exit For
                        End If
                        status_progress += chunkPerSheet
                        objStatus.SetProgress(status_progress + 1)

                    Next

                    objProgress.Hide()
                    objProgress.Dispose()
                    objProgress = Nothing
                End If

            Else
                MsgBox(GetResValue("DIST_CANCELLED_NO_INSTR_MODPUBLISHING_DISTRIBUTEREPORTS", "Distribution was cancelled as no Distribution Instructions have been selected for this workbook."), MsgBoxStyle.Information, GetResValue("SEND_NOW2_MODPUBLISHING_DISTRIBUTEREPORTS", "Send Now"))
            End If

        Catch ex As Exception
            Throw
        Finally
            ' Disposes the progress form if an exception left it open, then releases COM wrappers
            ' as in ValidateDistributionInstructions.
            Try
                If Not objProgress Is Nothing Then
                    objProgress.Dispose()
                    objProgress = Nothing
                End If
                workbook = Nothing
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                System.GC.WaitForFullGCComplete()
            Catch ex As Exception
                'Do nothing
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Sends the active workbook one link at a time, with a new Publisher and thread per link
    ''' through PublishWorkSheet, without grouping links by directive. It neither validates the
    ''' workbook nor resets the error slots. The directive path is built with an explicit backslash.
    ''' </summary>
    Public Sub DistributeReportsOLD()
        Dim objExcel As Object = Nothing
        Dim directivesManager As New PublishingDirectivesManager(GetPublishingDirectivePath)
        Dim objProgress As frmProgress = Nothing
        Try

            objExcel = GetExcelApplication("")
            Dim directiveFileNames() As String = directivesManager.FileList
            Dim currentDirectivePath As String

            If directiveFileNames.GetUpperBound(0) >= 0 Then
                currentDirectivePath = directiveFileNames(0)
                Dim firstPublishingDirective As New PublishingDirective(currentDirectivePath)
            End If

            Dim workbookPublishingInfo As New WorkbookPublishingInfo(objExcel.ActiveWorkbook)
            If workbookPublishingInfo.PublishingDirectiveLinks.Count > 0 Then

                objProgress = New frmProgress
                objProgress.Text = GetResValue("DISTRIBUTING_MODPUBLISHING_DISTRIBUTEREPORTSOLD", "Distributing...")
                objProgress.StartPosition = FormStartPosition.CenterScreen
                objProgress.Show()

                Dim objStatus As New ProgressStatus
                objProgress.StatusTrackerObject = objStatus

                Dim status_progress As Double = 0
                ' Progress is split per link and advanced before sending: with 2 links it reports
                ' 51 and then 101.
                Dim chunkSize As Double = 100 / workbookPublishingInfo.PublishingDirectiveLinks.Count
                For Each pdl As WorksheetPublishingDirectiveLink In workbookPublishingInfo.PublishingDirectiveLinks

                    Dim currentPD As PublishingDirective = New PublishingDirective(GetPublishingDirectivePath() & "\" & GetDirectiveFileNameFromName(pdl.PublishingDirectiveName))

                    status_progress = status_progress + chunkSize
                    objStatus.SetProgress(status_progress + 1)

                    If Not File.Exists(currentPD.File) Then
                        Throw New Exception(String.Format(GetResValue("DIST_DIR_FILE_NOT_EXIST_MODPUBLISHING_DISTRIBUTEREPORTSOLD", "The disribution directive file [{0}] does not exist."), currentPD.File))
                    End If

                    'set addWS to the worksheet and addPV to a Publisher created off that worksheet
                    Dim addWS As Microsoft.Office.Interop.Excel.Worksheet = Nothing
                    Dim addPV As Publisher = Nothing
                    ' Links whose sheet is missing are skipped without starting a thread.
                    If DoesWorksheetExist(objExcel.ActiveWorkbook, pdl.SheetName) Then
                        addWS = objExcel.ActiveWorkbook.Worksheets(pdl.SheetName)
                        addPV = New Publisher(currentPD)

                        objProgress.PublisherObject = addPV

                        Dim thrPublish As System.Threading.Thread
                        thrPublish = New System.Threading.Thread(AddressOf PublishWorkSheet)
                        thrPublish.TrySetApartmentState(System.Threading.ApartmentState.STA)
                        objProgress.ThreadToKillOnCancel = thrPublish
                        thrPublish.Start(New Object() {addPV, addWS})
                        System.Threading.Thread.Sleep(10)
                        While thrPublish.IsAlive
                            Application.DoEvents()
                        End While
                        ' A cancel from the worker ends the loop, and the Finally block disposes
                        ' the form.
                        If (System.AppDomain.CurrentDomain.GetData("PublishingCancelled") = True) Then
                            Exit For
                        End If
                    End If
                Next

                objProgress.Hide()
                objProgress.Dispose()
                objProgress = Nothing
            Else
                MsgBox(GetResValue("NO_DIST_INSRT_SELECTED_MODPUBLISHING_DISTRIBUTEREPORTSOLD", "No Distribution Instructions have been selected for this workbook"), MsgBoxStyle.Exclamation, GetResValue("NO_DIST_INSTR_MODPUBLISHING_DISTRIBUTEREPORTSOLD", "No Distribution Instructions"))
            End If

        Catch ex As Exception
            Throw ex
        Finally
            Try
                If Not objProgress Is Nothing Then
                    objProgress.Dispose()
                    objProgress = Nothing
                End If
                objExcel = Nothing
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                System.GC.WaitForFullGCComplete()
            Catch ex As Exception
                'Do nothing
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Shows the setup dialog modally; the Finally block disposes it whether or not ShowDialog
    ''' throws.
    ''' </summary>
    Public Sub ShowSetupDistribution()
        Dim frmSetupDist As frmSetupDist = Nothing
        Try
            frmSetupDist = New frmSetupDist
            frmSetupDist.ShowDialog()

        Catch ex As Exception
            Throw ex
        Finally
            If frmSetupDist IsNot Nothing Then
                frmSetupDist.Dispose()
                frmSetupDist = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the settings window modelessly, and only when AssertNoOtherDistSettingsWindowsOpen
    ''' allows it. The add-in's flag and window handle are recorded so other code can find the open
    ''' window.
    ''' </summary>
    Public Sub ShowSettingsDistribution()
        Dim frmDistributionSettings As frmDistributionSettings = Nothing
        Try
            If modCommon.AssertNoOtherDistSettingsWindowsOpen Then
                frmDistributionSettings = New frmDistributionSettings
                frmDistributionSettings.Show()
                Globals.ThisAddIn.DistSettingsOpen = True
                Globals.ThisAddIn.DistSettingsHwnd = frmDistributionSettings.Handle
            End If
        Catch ex As Exception
            Throw ex
        Finally
            ' The form is not disposed here because Show returns at once while the window stays
            ' open; only the local reference is dropped.
            If frmDistributionSettings IsNot Nothing Then
                frmDistributionSettings = Nothing
            End If
        End Try
    End Sub

End Module
