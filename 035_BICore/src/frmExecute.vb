' Shows a running log of a report job's progress in a list view by turning events from the owning
' job object into status rows. Setting Parent_Renamed stores the object in one of three WithEvents
' fields, chosen by its runtime type, so only that type's handlers fire. Nearly every handler
' passes a localised label to ShowStatus, which adds a row and marks the previous one done, or
' writes to the logger when running unattended. Both error paths set mblnErrorsOccurred; after
' that, Cancel exits the application instead of asking the parent to cancel. Completion and
' cancellation events hide and close the form, and closing drops all three event sources.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmExecute
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Event sources; Parent_Renamed sets the one that matches its runtime type. FormClosed sets
    ''' all three to Nothing so a closed form receives no further events.
    ''' </summary>
    Private WithEvents moIxsaNixExec As CXLentExec
    Private WithEvents moIxsaNixRender As CXLentRender
    Private WithEvents moCubeGen As CCubeGenerator

    Private mblnAttemptCancel As Boolean
    ''' <summary>
    ''' Set by both error paths and reset only in Form_Initialize. It decides whether Cancel exits
    ''' the application and whether an exec Complete closes the form.
    ''' </summary>
    Private mblnErrorsOccurred As Boolean

    ''' <summary>
    ''' The render error handler sets this to False for a non-user error in an unattended run.
    ''' </summary>
    Public UserRequestedRawData As Boolean

#Region " Screen Properties "

    ''' <summary>
    ''' Stored by AllowCancel and read by the Resize handler.
    ''' </summary>
    Private mblnAllowCancel As Boolean

    ''' <summary>
    ''' Read with ReportRenderingType by the render error handler: either one sends an error down
    ''' the informational message path instead of the critical "Error" box.
    ''' </summary>
    Public IsConsolidationReport As Boolean
    Public ReportRenderingType As Integer

    ''' <summary>
    ''' Set True once an error message has been shown, or an ignorable error has closed the form, so
    ''' other code can tell the error was already reported.
    ''' </summary>
    Public Property ErrorDisplayed As Boolean
        Get
            Return mblnErrorDisplayed
        End Get
        Set(value As Boolean)
            mblnErrorDisplayed = value
        End Set
    End Property

    ''' <summary>
    ''' False disables the whole form, not just the button; True re-enables both.
    ''' </summary>
    Public WriteOnly Property AllowCancel() As Boolean
        Set(ByVal Value As Boolean)
            mblnAllowCancel = Value
            cmdCancel(0).Enabled = mblnAllowCancel
            Me.Enabled = mblnAllowCancel
        End Set
    End Property

    Private moParent As Object
    ''' <summary>
    ''' The getter returns the stored object. The cancel button calls Cancel on it late-bound, so
    ''' the object must expose that method.
    ''' </summary>
    Public Property Parent_Renamed() As Object
        Get
            Parent_Renamed = moParent
        End Get
        Set(ByVal Value As Object)

            moParent = Value
            If moParent IsNot Nothing Then
                ' Types are tested in order and only one field is assigned. A new parent does not
                ' clear a field set by an earlier one. An object of any other type is still stored
                ' but raises no handled events.
                If TypeOf moParent Is CXLentExec Then
                    moIxsaNixExec = CType(moParent, CXLentExec)
                ElseIf TypeOf moParent Is CXLentRender Then
                    moIxsaNixRender = CType(moParent, CXLentRender)
                ElseIf TypeOf moParent Is CCubeGenerator Then
                    moCubeGen = CType(moParent, CCubeGenerator)
                End If
            End If

        End Set
    End Property

#End Region

    Private Sub InitialiseImages()

        lstExplore.LargeImageList = imgAll
        lstExplore.SmallImageList = imgAll

    End Sub

    ''' <summary>
    ''' Adds one status row with the given icon key, or logs the text when unattended, then pumps
    ''' messages. An empty ImageKey falls back to "Executing".
    ''' </summary>
    Private Sub ShowStatus(ByVal value As String, Optional ImageKey As String = "")
        On Error GoTo ErrLabel

        Dim oTime As Date
        Dim strTime As String
        Dim oItem As ListViewItem

        oTime = Now()
        ' The timestamp is taken once and used both for the timings column and for the profiler,
        ' so both record the same instant.
        strTime = Support.Format(oTime, "YYYY/MM/DD hh:mm:ss")
        ' In an interactive run the text goes to the list view; in an unattended run it goes to
        ' the logger, unless info logging is off.
        If gblnUnattendedExec = False Then

            If ImageKey = "" Then ImageKey = "Executing"

            oItem = lstExplore.Items.Add(value)
            oItem.ToolTipText = value
            ' A failure to set the icon is ignored so the row still appears.
            On Error Resume Next
            oItem.ImageKey = ImageKey
            On Error GoTo 0

            ' The previous row is marked DONE once a newer step arrives, starting from the second
            ' row; a row already marked ERR keeps its error icon.
            If oItem.Index > 0 Then
                If lstExplore.Items(oItem.Index - 1).ImageKey = "ERR" Then
                    'OK
                Else
                    On Error Resume Next
                    lstExplore.Items(oItem.Index - 1).ImageKey = "DONE"
                    On Error GoTo 0
                End If
            End If

            ' Column 1 exists only when Form_Initialize added the Time column under the same
            ' setting. A new item starts with one subitem, its own text, so the time is inserted
            ' at position 1.
            If GSesh.Item("ShowExecTimings") Then
                If oItem.SubItems.Count > 1 Then
                    oItem.SubItems(1).Text = strTime
                Else
                    oItem.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, strTime))
                End If
            End If

            oItem.EnsureVisible()
        Else
            If gblnInfoLoggingOff = False Then
                ' Unattended log lines take the form "text,time" when timings are on.
                With GLOB.Logger
                    If GSesh.Item("ShowExecTimings") Then
                        .LogMessage(value & "," & strTime)
                    Else
                        .LogMessage(value)
                    End If
                    'To improve readability of Automation Log File
                    If value = MsgHeadComplete() Then
                        .LogMessage(vbNewLine)
                    End If
                End With
            End If
        End If

        ' The profiler receives every status, interactive or not, whenever profiling is on and a
        ' profiler exists.
        If GSesh.Item("ProfileExec") And GProfiler IsNot Nothing Then
            GProfiler.LogEvent(value, oTime)
        End If

        ' Processes pending window messages so the list repaints, and a Cancel click can be
        ' handled while the job keeps reporting from the same thread.
        Application.DoEvents()

        If gblnTracing Then TraceLogMsg(value, "REP STATUS")

        Exit Sub

ErrLabel:
        Call MsgBox(Err.Description, vbExclamation, MsgHeadUnhandledError())

    End Sub

    ''' <summary>
    ''' With errors recorded, the button has been relabelled Close and exits the application with
    ''' code 0. Otherwise it only asks the parent to cancel; the form stays open until a Cancelled
    ''' or Complete event closes it.
    ''' </summary>
    Private Sub cmdCancel_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdCancel.Click

        Dim Index As Short = cmdCancel.GetIndex(eventSender)

        If mblnErrorsOccurred = True Then

            Me.Hide()
            Me.Close()

            ExitApp(0)
        Else
            Me.Parent_Renamed.Cancel()
        End If

    End Sub

    ''' <summary>
    ''' Brings the parent application's task to the front whenever this form is activated. An error,
    ''' for example if that task no longer exists, is ignored.
    ''' </summary>
    Private Sub frmExecute_Activated(eventSender As Object, eventArgs As System.EventArgs) Handles Me.Activated

        If glngParentAppTaskID <> 0 Then
            On Error Resume Next
            AppActivate(glngParentAppTaskID)
        End If

    End Sub

    ''' <summary>
    ''' Resets the error flags and builds the columns. With timings on and a list 1000 pixels wide,
    ''' Time gets 400 and Status gets the remaining 600. With timings off, Status takes the full
    ''' 1000.
    ''' </summary>
    Private Sub Form_Initialize()

        On Error GoTo hell

        ' The progress animation file is loaded from an Images folder next to the executable.
        BelraTorGIF1.Filename = IO.Path.Combine(My.Application.Info.DirectoryPath, "Images", "marquee_progress_bar.gif")

        Call SetWindowOnTop(Handle)

        mblnAttemptCancel = False
        mblnErrorsOccurred = False

        lstExplore.Columns.Add(MsgHeadStatus())

        Call InitialiseImages()

        If GSesh.Item("ShowExecTimings") Then
            lstExplore.Columns.Add("Time")
            lstExplore.Columns(1).Width = 400

            lstExplore.Columns(0).Width = lstExplore.Width - lstExplore.Columns(1).Width
        Else
            lstExplore.Columns(0).Width = lstExplore.Width
        End If

        Exit Sub

hell:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Hides the form without closing it, so it stays loaded.
    ''' </summary>
    Private Sub cmdOk_Click()

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Any failure, such as a missing or invalid ProgressColor setting, is ignored and leaves the
    ''' designer colour and caption in place. The colour is read as an OLE colour value.
    ''' </summary>
    Private Sub frmExecute_Load(eventSender As Object, eventArgs As System.EventArgs) Handles Me.Load
        Dim lngProgressColor As Integer

        On Error Resume Next
        lngProgressColor = GSesh.Item("ProgressColor")
        lstExplore.BackColor = System.Drawing.ColorTranslator.FromOle(lngProgressColor)
        cmdCancel(0).Text = GLL("PICKER_CMDCANCEL")
    End Sub

    ''' <summary>
    ''' Lays out the form in twips. The button sits 50 twips in from the right and bottom edges, and
    ''' the list fills the height above it, less the button's visible height and another 100 twips.
    ''' HandleExecError also calls this directly after turning the button into Close.
    ''' </summary>
    Private Sub frmExecute_Resize(eventSender As Object, eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        lstExplore.Width = Me.ClientRectangle.Width
        cmdCancel(0).Left = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - PixelsToTwipsX(cmdCancel(0).Width) - 50)
        If mblnAllowCancel = True Then
            cmdCancel(0).Top = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - PixelsToTwipsY(cmdCancel(0).Height) - 50)

            lstExplore.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - VisHeight(cmdCancel(0)) - 100)
        Else
            cmdCancel(0).Top = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - PixelsToTwipsY(cmdCancel(0).Height) - 50)

            lstExplore.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - VisHeight(cmdCancel(0)) - 100)
        End If

    End Sub

    ''' <summary>
    ''' Clearing the WithEvents fields detaches the handlers, so events raised after closing do not
    ''' reach a disposed form.
    ''' </summary>
    Private Sub frmExecute_FormClosed(eventSender As Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        moIxsaNixExec = Nothing
        moIxsaNixRender = Nothing
        moCubeGen = Nothing
    End Sub

    ''' <summary>
    ''' Shows the full text of the focused row in a system-modal box, because long messages can be
    ''' cut off in the column.
    ''' </summary>
    Private Sub lstExplore_DoubleClick(eventSender As Object, eventArgs As System.EventArgs) Handles lstExplore.DoubleClick
        If lstExplore.FocusedItem IsNot Nothing Then
            With lstExplore.FocusedItem
                Call MsgBox(.Text, MsgBoxStyle.Information + MsgBoxStyle.SystemModal)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Each cube generator progress event becomes one status row, with text looked up by label key.
    ''' </summary>
    Private Sub moCubeGen_AnalysingErrors() Handles moCubeGen.AnalysingErrors
        ShowStatus(GLOB.AXLentAdmin.Labels("HEAD_ANALYZING").value)
    End Sub

    Private Sub moCubeGen_CheckCubeExistence() Handles moCubeGen.CheckCubeExistence
        ShowStatus(GLOB.AXLentAdmin.Labels("CHECKING_CUBE_EXIST").value)
    End Sub

    Private Sub moCubeGen_Complete() Handles moCubeGen.Complete
        ShowStatus(MsgHeadComplete())
    End Sub

    Private Sub moCubeGen_CreatingCube() Handles moCubeGen.CreatingCube
        ShowStatus(GLOB.AXLentAdmin.Labels("CREATING_CUBE").value)
    End Sub

    Private Sub moCubeGen_DeleteCube() Handles moCubeGen.DeleteCube
        ShowStatus(GLOB.AXLentAdmin.Labels("DELETING_CUBE").value)
    End Sub

    Private Sub moCubeGen_Disconnected() Handles moCubeGen.DisConnected
        ShowStatus(GLOB.AXLentAdmin.Labels("DISCONNECTED").value)
    End Sub

    Private Sub moCubeGen_Disconnecting() Handles moCubeGen.DisConnecting
        ShowStatus(GLOB.AXLentAdmin.Labels("DISCONNECTING").value)
    End Sub

    ''' <summary>
    ''' Cube errors use the same handling as exec errors; the source, SQL state and native error
    ''' take their defaults.
    ''' </summary>
    Private Sub moCubeGen_Error_Renamed(ByVal Description As String, ByVal Number As Integer) Handles moCubeGen.Error_Renamed
        HandleExecError(Description, Number)
    End Sub

    Private Sub moCubeGen_ErrorsAnalysed() Handles moCubeGen.ErrorsAnalysed
        ShowStatus(GLOB.AXLentAdmin.Labels("ANALYSIS_COMPLETE").value)
    End Sub

    ''' <summary>
    ''' Cancellation closes the form whether or not errors occurred.
    ''' </summary>
    Private Sub moIxsaNixExec_Cancelled() Handles moIxsaNixExec.Cancelled
        ShowStatus(MsgHeadCancelled())

        Me.Hide()
        Me.Close()
    End Sub

    ''' <summary>
    ''' When errors occurred, the form stays open so the error rows and the Close button remain
    ''' visible for the user to dismiss.
    ''' </summary>
    Private Sub moIxsaNixExec_Complete() Handles moIxsaNixExec.Complete
        ShowStatus(MsgHeadComplete())

        If mblnErrorsOccurred = False Then
            Me.Hide()
            Me.Close()
        End If
    End Sub

    Private Sub moIxsaNixExec_Connected() Handles moIxsaNixExec.Connected
        ShowStatus(GLOB.AXLentAdmin.Labels("CONNECTED").value)
    End Sub

    Private Sub moIxsaNixExec_Connecting() Handles moIxsaNixExec.Connecting
        ShowStatus(GLOB.AXLentAdmin.Labels("CONNECTING").value)
    End Sub

    Private Sub moIxsaNixExec_DisConnected() Handles moIxsaNixExec.DisConnected
        ShowStatus(GLOB.AXLentAdmin.Labels("DISCONNECTED").value)
    End Sub

    Private Sub moIxsaNixExec_DisConnecting() Handles moIxsaNixExec.DisConnecting
        ShowStatus(GLOB.AXLentAdmin.Labels("DISCONNECTING").value)
    End Sub

    Private Sub moIxsaNixExec_EnterHistory() Handles moIxsaNixExec.EnterHistory
        ShowStatus(GLOB.AXLentAdmin.Labels("WRITING_JOB").value)
    End Sub

    Private Sub moIxsaNixExec_Error(ByVal Description As String, ByVal Number As Integer, ByVal Src As String, ByVal SQLState As String, ByVal NativeErr As Integer) Handles moIxsaNixExec.Error
        HandleExecError(Description, Number, Src, SQLState, NativeErr)
    End Sub

    Private Sub moIxsaNixExec_ExecComplete() Handles moIxsaNixExec.ExecComplete
        ShowStatus(GLOB.AXLentAdmin.Labels("EXECUTE_COMPLETED").value)
    End Sub

    Private Sub moIxsaNixExec_Executing() Handles moIxsaNixExec.Executing
        ShowStatus(GLOB.AXLentAdmin.Labels("EXECUTING").value)
    End Sub

    ''' <summary>
    ''' Only the label is shown; the SQL text passed with the event does not appear.
    ''' </summary>
    Private Sub moIxsaNixExec_ExecutingPreETLSQL(ByVal SQL As String) Handles moIxsaNixExec.ExecutingPreETLSQL
        ShowStatus(GLOB.AXLentAdmin.Labels("EXECUTING_PRE_ETL").value)
    End Sub

    Private Sub moIxsaNixExec_ExecutingViaCache() Handles moIxsaNixExec.ExecutingViaCache
        ShowStatus(GLOB.AXLentAdmin.Labels("EXECUTING_VIA_CACHE").value)
    End Sub

    Private Sub moIxsaNixExec_ExecViaCacheComplete() Handles moIxsaNixExec.ExecViaCacheComplete
        ShowStatus(GLOB.AXLentAdmin.Labels("EXECUTING_VIA_CACHE_COMPLETE").value)
    End Sub

    Private Sub moIxsaNixExec_HistoryEntered() Handles moIxsaNixExec.HistoryEntered
        ShowStatus(GLOB.AXLentAdmin.Labels("JOB_WRITTEN").value)
    End Sub

    Private Sub moIxsaNixExec_ParallelFilterComplete() Handles moIxsaNixExec.ParallelFilterComplete
        ShowStatus(GLOB.AXLentAdmin.Labels("PARALLEL_FILT_COMPLETE").value)
    End Sub

    Private Sub moIxsaNixExec_ParallelFiltering() Handles moIxsaNixExec.ParallelFiltering
        ShowStatus(GLOB.AXLentAdmin.Labels("PARALLEL_FILTERING").value)
    End Sub

    Private Sub moIxsaNixExec_ParallelSubQuerying() Handles moIxsaNixExec.ParallelSubQuerying
        ShowStatus(GLOB.AXLentAdmin.Labels("PARALLEL_QUERY_EXECUTING").value)
    End Sub

    Private Sub moIxsaNixExec_ParallelSubQueryingComplete() Handles moIxsaNixExec.ParallelSubQueryingComplete
        ShowStatus(GLOB.AXLentAdmin.Labels("PARALLEL_QUERY_COMPLETE").value)
    End Sub

    Private Sub moIxsaNixExec_PreETLSQLExecuted() Handles moIxsaNixExec.PreETLSQLExecuted
        ShowStatus(GLOB.AXLentAdmin.Labels("PRE_ETL_EXECUTED").value)
    End Sub

    Private Sub moIxsaNixExec_Retrieving() Handles moIxsaNixExec.Retrieving
        ShowStatus(GLOB.AXLentAdmin.Labels("RETRIEVING").value)
    End Sub

    ''' <summary>
    ''' Trace text is shown exactly as received, with the default icon.
    ''' </summary>
    Private Sub moIxsaNixExec_Trace(ByVal msg As String) Handles moIxsaNixExec.Trace
        ShowStatus(msg)
    End Sub

    ''' <summary>
    ''' Render progress events map one-to-one onto status rows through label keys.
    ''' </summary>
    Private Sub moIxsaNixRender_ActivatingReport() Handles moIxsaNixRender.ActivatingReport
        ShowStatus(GLOB.AXLentAdmin.Labels("ACTIVATING_REPORT").value)
    End Sub

    Private Sub moIxsaNixRender_AddinsRefreshed() Handles moIxsaNixRender.AddinsRefreshed
        ShowStatus(GLOB.AXLentAdmin.Labels("ADDINS_REFRESHED").value)
    End Sub

    Private Sub moIxsaNixRender_ApplyingFieldAliases() Handles moIxsaNixRender.ApplyingFieldAliases
        ShowStatus(GLOB.AXLentAdmin.Labels("APPLYING_ALIASES").value)
    End Sub

    Private Sub moIxsaNixRender_AuditingReport() Handles moIxsaNixRender.AuditingReport
        ShowStatus(GLOB.AXLentAdmin.Labels("AUDITING_REPORT").value)
    End Sub

    Private Sub moIxsaNixRender_BookClosed() Handles moIxsaNixRender.BookClosed
        ShowStatus(GLOB.AXLentAdmin.Labels("BOOK_CLOSED").value)
    End Sub

    Private Sub moIxsaNixRender_BookCreated() Handles moIxsaNixRender.BookCreated
        ShowStatus(GLOB.AXLentAdmin.Labels("BOOK_CREATED").value)
    End Sub

    Private Sub moIxsaNixRender_BookSummaryWritten() Handles moIxsaNixRender.BookSummaryWritten
        ShowStatus(GLOB.AXLentAdmin.Labels("BOOK_SUMMARY_WRITTEN").value)
    End Sub

    ''' <summary>
    ''' GetLabel fills the sheet name into the label text.
    ''' </summary>
    Private Sub moIxsaNixRender_Calculated(ByVal SheetName As String) Handles moIxsaNixRender.Calculated
        ShowStatus(GLOB.AXLentAdmin.GetLabel("CALCULATED", SheetName))
    End Sub

    Private Sub moIxsaNixRender_Calculating(ByVal SheetName As String) Handles moIxsaNixRender.Calculating
        ShowStatus(GLOB.AXLentAdmin.GetLabel("CALCULATING", SheetName))
    End Sub

    Private Sub moIxsaNixRender_Cancelled() Handles moIxsaNixRender.Cancelled
        ShowStatus(MsgHeadCancelled())

        Me.Hide()
        Me.Close()
    End Sub

    Private Sub moIxsaNixRender_Cancelling() Handles moIxsaNixRender.Cancelling
        ShowStatus(GLOB.AXLentAdmin.Labels("CANCELLING").value)
    End Sub

    Private Sub moIxsaNixRender_ClosingBook() Handles moIxsaNixRender.ClosingBook
        ShowStatus(GLOB.AXLentAdmin.Labels("CLOSING_BOOK").value)
    End Sub

    ''' <summary>
    ''' Unlike exec Complete, render Complete closes the form even after errors.
    ''' </summary>
    Private Sub moIxsaNixRender_Complete() Handles moIxsaNixRender.Complete
        ShowStatus(MsgHeadComplete())

        Me.Hide()
        Me.Close()
    End Sub

    Private Sub moIxsaNixRender_CreatingBook() Handles moIxsaNixRender.CreatingBook
        ShowStatus(GLOB.AXLentAdmin.Labels("CREATING_BOOK").value)
    End Sub

    Private Sub moIxsaNixRender_DataRendered() Handles moIxsaNixRender.DataRendered
        ShowStatus(GLOB.AXLentAdmin.Labels("DATA_RENDERED").value)
    End Sub

    ''' <summary>
    ''' Handles a render error: records it, rewrites a few known messages, then shows or logs the
    ''' error. CanContinue decides whether the form becomes closeable or closes.
    ''' </summary>
    Private Sub moIxsaNixRender_Error_Renamed(ByVal Description As String, ByVal Number As Integer, ByVal CanContinue As Boolean) Handles moIxsaNixRender.Error

        mblnErrorsOccurred = True

        ' Only error 7 whose text is exactly "Out of memory" is reworded. Any other text with
        ' number 7 passes through unchanged.
        If Number = 7 And Description = "Out of memory" Then Description = "The report contains too much data. Please apply filters."

        ' This error number always takes its text from the ERROR_RENDERING_XL label, replacing the
        ' text that was raised.
        If Number = -2147467259 Then Description = GLOB.AXLentAdmin.GetLabel("ERROR_RENDERING_XL")

        ' The "ERR" icon keeps this row from being changed to DONE when the next status arrives.
        ShowStatus(MsgHeadError() & " : " & Description, "ERR")

        ' User errors, consolidation reports and pivot rendering take the informational path.
        ' Every other error gets a critical box titled "Error", or is logged when unattended.
        If GLOB.IsUSerError(Number) Or Me.IsConsolidationReport = True Or ReportRenderingType = CXLentRender.eReportRenderingType.ePivot Then

            If gblnUnattendedExec = False Then

                ' The EXCEL_BUSY error shows no box, yet ErrorDisplayed is still set below.
                If GLOB.AXLentAdmin.Errors("EXCEL_BUSY").Number <> Number Then
                    If IsBICore() Then
                        Call MsgBox(Description, vbInformation + vbSystemModal, gstrSystemName)
                    Else
                        Call MsgBox(Description, vbCritical + vbQuestion + vbSystemModal, GLOB.AXLentAdmin.GetLabel("ERROR_RENDERING_HEAD", gstrSystemName))
                    End If

                End If

                Me.ErrorDisplayed = True 'stop multiple error msgboxes

            Else

                GLOB.Logger.LogError(Number, "", Description, CLogging.eLogErrorStyles.eSimple)

            End If
        Else
            If gblnUnattendedExec = False Then

                Call MsgBox(Description, vbCritical + vbQuestion + vbSystemModal, "Error")
            Else
                GLOB.Logger.LogError(Number, "", Description, CLogging.eLogErrorStyles.eSimple)
                ' In unattended runs, a non-user error also resets UserRequestedRawData.
                UserRequestedRawData = False
            End If
        End If

        ' When rendering cannot continue, an interactive form becomes a Close button that exits,
        ' through the error flag; an unattended form simply closes. When it can continue, the form
        ' is left as it is.
        If CanContinue = False Then
            'set window to closeable state
            If gblnUnattendedExec = False Then
                cmdCancel(0).Text = "Close"
                cmdCancel(0).Enabled = True
                Me.Enabled = True
            Else
                Me.Close()
            End If
        End If

    End Sub

    Private Sub moIxsaNixRender_ETLStatus(ByVal message As String) Handles moIxsaNixRender.ETLStatus
        ShowStatus(message)
    End Sub

    Private Sub moIxsaNixRender_FieldAliasesApplied() Handles moIxsaNixRender.FieldAliasesApplied
        ShowStatus(GLOB.AXLentAdmin.Labels("ALIAS_APPLIED").value)
    End Sub

    Private Sub moIxsaNixRender_Formating() Handles moIxsaNixRender.Formating
        ShowStatus(GLOB.AXLentAdmin.Labels("FORMATTING_DATA").value)
    End Sub

    Private Sub moIxsaNixRender_Formatted() Handles moIxsaNixRender.Formatted
        ShowStatus(GLOB.AXLentAdmin.Labels("FORMATTED").value)
    End Sub

    Private Sub moIxsaNixRender_FormulaeRefreshed() Handles moIxsaNixRender.FormulaeRefreshed
        ShowStatus(GLOB.AXLentAdmin.Labels("FORMULAE_REFRESHED").value)
    End Sub

    ''' <summary>
    ''' GetLabel fills the output filename into the label text.
    ''' </summary>
    Private Sub moIxsaNixRender_GeneratingOutputFile(ByVal filename As String) Handles moIxsaNixRender.GeneratingOutputFile
        ShowStatus(GLOB.AXLentAdmin.GetLabel("SAVING_OUTPUT", filename))
    End Sub

    Private Sub moIxsaNixRender_NamingRanges() Handles moIxsaNixRender.NamingRanges
        ShowStatus(GLOB.AXLentAdmin.Labels("NAMING_RANGES").value)
    End Sub

    ''' <summary>
    ''' A failed save shows with the "ERR" icon, so the following status does not mark it DONE.
    ''' </summary>
    Private Sub moIxsaNixRender_OutputFileGenerated(ByVal filename As String, ByVal Success As Boolean) Handles moIxsaNixRender.OutputFileGenerated
        If Success Then
            ShowStatus(GLOB.AXLentAdmin.GetLabel("SAVED_FILE", filename))
        Else
            ShowStatus(GLOB.AXLentAdmin.GetLabel("SAVE_FAILED", filename), "ERR")
        End If
    End Sub

    Private Sub moIxsaNixRender_ParameterSheetWritten() Handles moIxsaNixRender.ParameterSheetWritten
        ShowStatus(GLOB.AXLentAdmin.Labels("PARAM_SHEET_WRITTEN").value)
    End Sub

    Private Sub moIxsaNixRender_PivotTablesRefreshed() Handles moIxsaNixRender.PivotTablesRefreshed
        ShowStatus(GLOB.AXLentAdmin.Labels("LINKS_REFRESHED").value)
    End Sub

    ''' <summary>
    ''' Success picks both the completed or failed wording and the icon. An empty key falls back to
    ''' "Executing", which the next row then turns into DONE.
    ''' </summary>
    Private Sub moIxsaNixRender_PostAddinsRun(ByVal AddinName As String, ByVal Success As Boolean) Handles moIxsaNixRender.PostAddinsRun
        ShowStatus(GLOB.AXLentAdmin.GetLabel("POST_ADDIN_STATUS", AddinName, IIf(Success, MsgHeadCompleted(), MsgHeadFailed())), IIf(Success, "", "ERR"))
    End Sub

    Private Sub moIxsaNixRender_PostHookRan() Handles moIxsaNixRender.PostHookRan
        ShowStatus(GLOB.AXLentAdmin.Labels("POST_HOOK_COMPLETE").value)
    End Sub

    Private Sub moIxsaNixRender_PostReportRunRan() Handles moIxsaNixRender.PostReportRunRan
        ShowStatus(GLOB.AXLentAdmin.Labels("POST_REPORT_RUN_COMPLETE").value)
    End Sub

    ''' <summary>
    ''' Same pattern as the add-in status: a failed macro keeps an "ERR" row.
    ''' </summary>
    Private Sub moIxsaNixRender_PostMacrosRun(ByVal MacroName As String, ByVal Success As Boolean) Handles moIxsaNixRender.PostMacrosRun
        ShowStatus(GLOB.AXLentAdmin.GetLabel("POST_MACRO_STATUS", MacroName, IIf(Success, MsgHeadCompleted(), MsgHeadFailed())), IIf(Success, "", "ERR"))
    End Sub

    Private Sub moIxsaNixRender_RangesNamed() Handles moIxsaNixRender.RangesNamed
        ShowStatus(GLOB.AXLentAdmin.Labels("DATA_RANGES_NAMED").value)
    End Sub

    Private Sub moIxsaNixRender_RefreshingAddins() Handles moIxsaNixRender.RefreshingAddins
        ShowStatus(GLOB.AXLentAdmin.Labels("REFRESHING_ADDINS").value)
    End Sub

    Private Sub moIxsaNixRender_RefreshingFormulae() Handles moIxsaNixRender.RefreshingFormulae
        ShowStatus(GLOB.AXLentAdmin.Labels("REFRESHING_FORMULAE").value)
    End Sub

    Private Sub moIxsaNixRender_RefreshingPivotTables() Handles moIxsaNixRender.RefreshingPivotTables
        ShowStatus(GLOB.AXLentAdmin.Labels("REFRESHING_LINKS").value)
    End Sub

    Private Sub moIxsaNixRender_RenderingData() Handles moIxsaNixRender.RenderingData
        ShowStatus(GLOB.AXLentAdmin.Labels("RENDERING_DATA").value)
    End Sub

    Private Sub moIxsaNixRender_ReportAudited() Handles moIxsaNixRender.ReportAudited
        ShowStatus(GLOB.AXLentAdmin.Labels("REPORT_AUDITED").value)
    End Sub

    Private Sub moIxsaNixRender_ReportSaved() Handles moIxsaNixRender.ReportSaved
        ShowStatus(GLOB.AXLentAdmin.Labels("REPORT_SAVED").value)
    End Sub

    Private Sub moIxsaNixRender_RunningPostAddins(ByVal AddinName As String) Handles moIxsaNixRender.RunningPostAddins
        ShowStatus(GLOB.AXLentAdmin.GetLabel("RUNNING_POST_ADDIN", AddinName))
    End Sub

    Private Sub moIxsaNixRender_RunningPostHook() Handles moIxsaNixRender.RunningPostHook
        ShowStatus(GLOB.AXLentAdmin.Labels("RUNNING_POST_HOOK").value)
    End Sub

    Private Sub moIxsaNixRender_RunningPostMacros(ByVal MacroName As String) Handles moIxsaNixRender.RunningPostMacros
        ShowStatus(GLOB.AXLentAdmin.GetLabel("RUNNING_POST_MACROS", MacroName))
    End Sub

    Private Sub moIxsaNixRender_RunningPostReportRun() Handles moIxsaNixRender.RunningPostReportRun
        ShowStatus(GLOB.AXLentAdmin.Labels("RUNNING_POST_REPORT_RUN").value)
    End Sub

    Private Sub moIxsaNixRender_SavingReport() Handles moIxsaNixRender.SavingReport
        ShowStatus(GLOB.AXLentAdmin.Labels("SAVING_REPORT").value)
    End Sub

    Private Sub moIxsaNixRender_SetExcelProps() Handles moIxsaNixRender.SetExcelProps
        ShowStatus(GLOB.AXLentAdmin.Labels("SET_EXCEL_PROPS").value)
    End Sub

    Private Sub moIxsaNixRender_SettingExcelProps() Handles moIxsaNixRender.SettingExcelProps
        ShowStatus(GLOB.AXLentAdmin.Labels("SETTING_EXCEL_PROPS").value)
    End Sub

    Private Sub moIxsaNixRender_SetWorkbookProps() Handles moIxsaNixRender.SetWorkbookProps
        ShowStatus(GLOB.AXLentAdmin.Labels("SETTING_BOOK_PROPS").value)
    End Sub

    Private Sub moIxsaNixRender_WritingBookSummary() Handles moIxsaNixRender.WritingBookSummary
        ShowStatus(GLOB.AXLentAdmin.Labels("WRITING_BOOK_SUMMARY").value)
    End Sub

    Private Sub moIxsaNixRender_WritingParameterSheet() Handles moIxsaNixRender.WritingParameterSheet
        ShowStatus(GLOB.AXLentAdmin.Labels("WRITING_PARAM_SHEET").value)
    End Sub

    Private mblnErrorDisplayed As Boolean
    ''' <summary>
    ''' Shared handler for exec and cube errors. It makes the form closeable and then either reports
    ''' the error through one of several paths or logs it, and closes the form in every case.
    ''' </summary>
    Private Sub HandleExecError(ByVal Description As String, ByVal Number As Integer, Optional ByVal Src As String = "", Optional ByVal SQLState As String = "", Optional ByVal NativeErr As Integer = 0)
        mblnErrorsOccurred = True

        ' Only this error number with this exact text, including the full stop, is reworded,
        ' unlike the render path's check.
        If Number = -2147024882 And Description = "Out of memory." Then
            Description = "The report contains too much data. Please apply filters."
        End If

        ShowStatus(MsgHeadError() & " : " & Description, "ERR")

        ' Setting AllowCancel re-enables the form, which may have been disabled while the job ran.
        AllowCancel = True  'close button now active
        cmdCancel(0).Text = "Close" 'alter button text

        frmExecute_Resize(Me, New System.EventArgs()) 'resize buttons so they can be seen

        If Me.Visible = True Then
            Me.Activate()   'force focus to this form
        End If

        Dim bCustomErrHandlerSupportedBySrvice As Boolean
        Dim eEventRousltRaiseExcecError As CIntegrationAppEvents.ErrorHandlerContinuation

        If gblnUnattendedExec = False Then
            ' Ignorable errors close the form without any message and mark the error as already
            ' displayed.
            If GLOB.IsIgnorableError(Number) Then
                Me.ErrorDisplayed = True    'this will stop a repeat error message when handling
                Me.Close()
                Exit Sub
            End If

            ' Connection errors and missing-date-dimension errors close the form first, then go to
            ' AppEventErrorHandler with error trapping switched off.
            If GLOB.IsPVSDBConnectionError(Number) Then
                Me.Close() 'fixes HAL-365
                On Error GoTo 0
                Call AppEventErrorHandler(Number, "", Description, "", "", False)

            ElseIf GLOB.IsMissingDateDimError(Number) Or GLOB.IsMissingDateDimErrorII(Number) Then
                Me.Close() 'fixes HAL-935
                On Error GoTo 0
                Call AppEventErrorHandler(Number, "", Description, "", "", False)

            Else
                ' The integrator is asked about a custom handler only when IsBICore is true.
                ' Otherwise the flag stays False and the error counts as not handled.
                If IsBICore() Then
                    bCustomErrHandlerSupportedBySrvice = GIntegrator.EventHandling.CustomExexErrorHandlerSupportedByIntegrator()
                End If

                If bCustomErrHandlerSupportedBySrvice Then
                    eEventRousltRaiseExcecError = GIntegrator.EventHandling.RaiseExecErrorEvent(Number, Src, Description, SQLState, NativeErr, 0)

                Else
                    eEventRousltRaiseExcecError = CIntegrationAppEvents.ErrorHandlerContinuation.eNotHandled
                End If

                ' ShowPLError runs only if no integrator handler took the error; it is shown with
                ' the assistance label text and the Halt option.
                If eEventRousltRaiseExcecError = CIntegrationAppEvents.ErrorHandlerContinuation.eNotHandled Then
                    Call ShowPLError(Number, Src, Description, SQLState, NativeErr, GLOB.AXLentAdmin.GetLabel("REPORT_EXEC_ASSIST_MSG"), GLOB.AXLentAdmin.GetLabel("REPORT_EXEC_ASSIST_PAGE"), eShowPLError.Halt)

                End If

                Me.ErrorDisplayed = True    'this will stop a repeat error message when handling
                Me.Close()
            End If
        Else
            ' The logged source comes from the current Err object, not from the Src argument.
            GLOB.Logger.LogError(Number, Err.Source, Description, CLogging.eLogErrorStyles.eSimple)
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Exits the application when an error has been recorded; otherwise this handler does nothing.
    ''' </summary>
    Private Sub _cmdCancel_0_Click(sender As Object, e As EventArgs) Handles _cmdCancel_0.Click
        If mblnErrorsOccurred = True Then
            ExitApp(0)
        End If
    End Sub
End Class
