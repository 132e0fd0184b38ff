' Provides a SQL and script editor that either runs the text against a connection string or hands
' it to an attached browsable edit object, then shows any returned recordset in a list view or
' renders it to a spreadsheet. Initialize picks the rich or the plain text box as mctrlEdit, and
' SetEditorText always writes both, so either one can serve as the editor. cmdOk_Click is the
' single execution path; the menu and button handlers route into it. ToggleButtons and the clock
' timer share mblnFirstTimerParse to hold execution until the first timer tick. ShowResults
' switches between the full query-tool layout and the compact dialog layout, and it also decides
' how closing and saving behave.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports BICore.UX
Imports BICore.BICoreGlobals
Imports BICore.IxsaNixBaseClasses
Friend Class frmSQLDebug
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sentinel for IsolationLevel: while the property holds this value, cmdOk_Click leaves the
    ''' executor's own isolation level untouched instead of copying this one across.
    ''' </summary>
    Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = -2
    Public ConnString As String
    Public Cancelled As Boolean
    Private mblnAttemptedCancel As Boolean
    Private mblnExecuting As Boolean
    Private mblnReadOnly As Boolean
    ''' <summary>
    ''' Cleared by ToggleButtons(True) and set again by the first clock tick; cmdOk_Click spins on
    ''' it before it starts work.
    ''' </summary>
    Private mblnFirstTimerParse As Boolean
    'Indicates whether a query should be executed asynchronously.
    Public mblnAsyncExec As Boolean
    Public mblnRendering As Boolean
    ''' <summary>
    ''' Created fresh for each plain execution and released afterwards; cmdCancelAsync_Click uses it
    ''' to stop an asynchronous run while it is still alive.
    ''' </summary>
    Private moExec As CXLentExec
    Public ShowResults As Boolean
    ''' <summary>
    ''' Path of the last opened or saved query file; when it is empty, Save falls through to Save
    ''' As.
    ''' </summary>
    Private mstrLastFileSave As String
    ''' <summary>
    ''' Set by either editor's TextChanged event and cleared after a load or save; it drives the
    ''' save prompt on close and MustApplyChanges in edit-object mode.
    ''' </summary>
    Private mblnChangesNotSaved As Boolean
    ''' <summary>
    ''' When true, results are rendered to a spreadsheet instead of the list view, and the resize
    ''' code gives the editor the full height.
    ''' </summary>
    Private mblnResultsToExcel As Boolean
    ''' <summary>
    ''' Declared WithEvents so that render-engine errors reach oRender_Error_Renamed; it only holds
    ''' a value while DisplayResults is rendering to a spreadsheet.
    ''' </summary>
    WithEvents oRender As CXLentRender
    Public ConnectionName As String 'for debugging only, so that user can see which conn they're using
    Public IsPVSAutoConnect As Boolean
    Public CursorLocation As ADODB.CursorLocationEnum
    Public CursorType As ADODB.CursorTypeEnum
    Public IsolationLevel As ADODB.IsolationLevelEnum
    Public SQLStdID As Integer
    ''' <summary>
    ''' When set, execution is delegated to this object's type-specific branch in cmdOk_Click, and
    ''' closing hides the form instead of disposing of it.
    ''' </summary>
    Private moBrowseEditObject As PLLIB.IBrowsable
    Public ExpressionEditMode As Boolean
    Public ContainerEditMode As Boolean
    Public ExpresionEditMode As Boolean
    Public ExpresionLookupMode As Boolean
    Public ETLEditMode As Boolean
    Public ConnectionEditMode As Boolean
    ''' <summary>
    ''' Reset to False on every non-None close, and set only by mnuExit_Click when edited text was
    ''' not cancelled in edit-object mode.
    ''' </summary>
    Public MustApplyChanges As Boolean
    ''' <summary>
    ''' A value of -1 means no row limit; frmSQLDebug_Load uses it to decide whether the limit
    ''' checkbox starts checked.
    ''' </summary>
    Public SampleSize As Integer
    Public QueryGovLimit As Integer
    Public SourceField As String
    Private mblnSQLParserInstalled As Boolean
    Private mobjParse As Object
    ''' <summary>
    ''' Points at either rtfSQL or txtSQL, as chosen in Initialize; every read of the query text and
    ''' every selection goes through this reference.
    ''' </summary>
    Public mctrlEdit As TextBoxBase
    Public UseSQLPlannerForExec As Boolean
    Public SQLPlannerObject As CSQLPlanner
    ''' <summary>
    ''' Set only by the Continue button, which hides the form instead of closing it.
    ''' </summary>
    Private mBlnContinuePressed As Boolean

    'Property EditObject
    Public WriteOnly Property EditObject() As PLLIB.IBrowsable
        Set(ByVal value As PLLIB.IBrowsable)
            ' A non-Nothing value switches cmdOk_Click, mnuExit_Click and FormClosing into
            ' edit-object behaviour.
            moBrowseEditObject = value
        End Set
    End Property

    'Property SQL
    Public Property SQL() As String
        Get
            ' Reads from whichever control is active; the setter goes through SetEditorText, so
            ' both controls stay in step.
            SQL = mctrlEdit.Text
        End Get
        Set(ByVal Value As String)
            SetEditorText(Value)
        End Set
    End Property

    'Property AsyncExec
    Public Property AsyncExec() As Boolean
        Get
            AsyncExec = mblnAsyncExec
        End Get
        Set(ByVal Value As Boolean)
            mblnAsyncExec = Value
        End Set
    End Property

    'Property ReadOnly
    Public WriteOnly Property ReadOnly_Renamed() As Boolean
        Set(ByVal Value As Boolean)
            ' Stored separately because ToggleButtons recomputes the editor's ReadOnly flag as
            ' this value OR executing; setting only the control would be undone after the next
            ' run.
            mblnReadOnly = Value
            mctrlEdit.ReadOnly = Value
            ' Replace rewrites the text, so it is hidden whenever the editor is read-only.
            mnuReplace.Visible = (Not Value)
        End Set
    End Property
    Private Sub chkLimitRows_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles chkLimitRows.CheckStateChanged
        txtRows.Visible = (chkLimitRows.CheckState = CheckState.Checked)
    End Sub

    Private Sub cmdCancelAsync_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancelAsync.Click
        ' The executor is cancelled only for asynchronous runs, while a spreadsheet render is
        ' cancelled whenever one is in progress, regardless of the async setting.
        If AsyncExec Then
            If Not moExec Is Nothing Then
                moExec.Cancel()
            End If
        End If
        If mblnRendering Then
            oRender.Cancel()
        End If
    End Sub

    Private Sub cmdCanel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCanel.Click
        Me.Close()
    End Sub
    Private Sub cmdContinue_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdContinue.Click
        mBlnContinuePressed = True
        Me.Hide()
    End Sub
    Private Sub cmdEditCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdEditCancel.Click
        ' Marking the edit as cancelled before exiting stops mnuExit_Click from setting
        ' MustApplyChanges, even if the text changed.
        Cancelled = True
        mnuExit_Click(mnuExit, New System.EventArgs())
    End Sub
    Private Sub cmdOk_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOk.Click
        Dim oConn As ADODB.Connection
        Dim oRS As ADODB.Recordset
        Dim strSQL As String
        On Error GoTo L1

        ' ToggleButtons(True) enables the clock timer and clears mblnFirstTimerParse, so the loop
        ' below pumps messages until the first tick sets the flag again.
        ToggleButtons(True)
        'To avoid Dodgy Keyboard handler in parser Hang vbDoEvents till first time clock event happens
        While mblnFirstTimerParse = False
            Application.DoEvents()
        End While

        lstDisplayData.Items.Clear()
        lstDisplayData.Columns.Clear()
        stsInfo.Items("ROWS").Text = GLOB.AXLentAdmin.GetLabel("STATE_EXECUTING", Nothing)
        Application.DoEvents()
        ' Only the selected text runs when there is a selection. SelectionStart is zero-based
        ' while Mid is one-based, so for example a selection at index 10 with length 8 becomes
        ' Mid(text, 11, 8).
        If mctrlEdit.SelectionLength > 0 Then
            strSQL = Mid(mctrlEdit.Text, mctrlEdit.SelectionStart + 1, mctrlEdit.SelectionLength)
        Else
            strSQL = mctrlEdit.Text
        End If

        ' System variables are substituted into the text before it reaches any executor or edit
        ' object.
        strSQL = SubstituteSysVars(strSQL, False, False, False, Nothing, Nothing, False)
        ToggleButtons(False)
        If moBrowseEditObject Is Nothing Then
            moExec = New CXLentExec
            ' The planner object is passed on only when the caller asked for planner-based
            ' execution; otherwise the executor keeps its defaults.
            If UseSQLPlannerForExec Then
                moExec.UseCacheSQLPlanner = True
                moExec.SQLPlannerObject = SQLPlannerObject
            End If
            If Me.IsolationLevel <> CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL Then
                moExec.IsolationLevel = Me.IsolationLevel
            End If


            ' Runs the text on the form's connection string with its async flag and cursor
            ' settings, and returns the recordset that is displayed below.
            oRS = moExec.Exec(Me.ConnString, strSQL, Me.AsyncExec, -1, 0, Nothing, False, False, GSesh("DisableSQLParse"), Me.CursorLocation, Me.CursorType)
            ' On failure, the recordset is closed and the executor released under Resume Next so
            ' that cleanup errors cannot hide the real one. The saved description is then
            ' re-raised into L1, which shows it.
            If moExec.ErrorsOccurred Then
                Dim sDescription As String
                sDescription = moExec.LastError
                On Error Resume Next
                If oRS.State = ADODB.ObjectStateEnum.adStateOpen Then oRS.Close()
                oRS = Nothing
                moExec = Nothing
                stsInfo.Items("ROWS").Text = ""
                On Error GoTo L1
                Err.Raise(vbObjectError, "TestSQL", sDescription)
            Else
                'Cancelled?
                If moExec.Cancelled_Renamed = False Then
                    If (ShowResults And Not oRS Is Nothing) Then
                        mblnRendering = True
                        DisplayResults(oRS)
                        mblnRendering = False
                    End If
                    On Error Resume Next
                    If oRS.State = ADODB.ObjectStateEnum.adStateOpen Then oRS.Close()
                    oRS = Nothing
                    moExec = Nothing
                    ' Dialog mode has no result pane, so a successful run is confirmed with a
                    ' message box instead.
                    If Not ShowResults Then
                        MsgBox(GLOB.AXLentAdmin.GetLabel("SQL_EXEC_OK", Nothing), MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("HEAD_SQL_DEBUG", Nothing), "", 0)
                    End If
                End If
            End If
        Else
            'This is Expression editor or Lookup editor or other IBrowsable Object i.e. Connection, Container, Report
            Dim MaxSampleRows As Boolean

            ' Checked with "250" gives SampleSize 250 and MaxSampleRows False. Checked with
            ' non-numeric text, for example pasted text that skipped the key filter, gives -1.
            ' Unchecked gives -1 and MaxSampleRows True.
            If (chkLimitRows.CheckState = CheckState.Checked) Then 'check limit row
                If IsNumeric(txtRows.Text) Then
                    SampleSize = Val(txtRows.Text)
                Else
                    SampleSize = -1
                End If
                MaxSampleRows = False
            Else
                MaxSampleRows = True
                SampleSize = -1
            End If

            ' The lookup case must be tested before the general expression case, because both
            ' match the same type; SourceField alone decides between lookup data and a sample.
            If TypeOf moBrowseEditObject Is CXLentExpr And (SourceField = "lookup") Then

                oRS = XCast.CastXExpr(moBrowseEditObject).GetLookupData(SQL)
            ElseIf TypeOf moBrowseEditObject Is CXLentExpr Then

                oRS = XCast.CastXExpr(moBrowseEditObject).GetSample(QueryGovLimit, SampleSize, SQL)

            ElseIf TypeOf moBrowseEditObject Is CXLentContainer Then
                Dim oContainer As CXLentContainer
                oContainer = XCast.CastXContainer(moBrowseEditObject)
                ' Containers receive both the row limit and the "no limit chosen" flag; expression
                ' samples instead receive the query governor limit.
                oRS = oContainer.GetSample(SQL, SampleSize, MaxSampleRows)
            ElseIf TypeOf moBrowseEditObject Is CXLentCon Then
                Dim oCon As CXLentCon
                oCon = XCast.CastXCon(moBrowseEditObject)

                Dim oData As CData = New CData
                oData.ConnectionString = oCon.ConnectionString

                Dim lngBatchErr As Integer = 0
                Dim strBatchSrc As String = "", strBatchDesc As String = ""
                ' The text is split into batch statements on ">>" after script comments are
                ' removed; empty text skips execution, but the data object is still disconnected.
                If SQL > "" Then
                    Dim arrSQL
                    arrSQL = Split(RemoveScriptComments(SQL), ">>")

                    ' The batch error is captured rather than raised here, so that DisConnect
                    ' always runs first; the saved error is then re-raised into L1.
                    On Error Resume Next
                    oData.ExecConditionalTransactionBatch(arrSQL, False, "Progress", False, "", False, False, 0, False)
                    lngBatchErr = Err.Number
                    strBatchSrc = Err.Source
                    strBatchDesc = Err.Description
                    On Error GoTo L1
                End If
                oData.DisConnect()
                If lngBatchErr <> 0 Then Err.Raise(lngBatchErr, strBatchSrc, strBatchDesc)
                oData = Nothing
                stsInfo.Items("ROWS").Text = ""
                oCon = Nothing
            ElseIf TypeOf moBrowseEditObject Is CXLentReport Then
                Dim oCon As CXLentCon
                Dim oReport As CXLentReport
                oReport = XCast.CastXReport(moBrowseEditObject)
                ' Reports run their batch on their data-pump connection, following the same
                ' capture, disconnect and re-raise sequence as the connection branch.
                oCon = oReport.DataPumpConnection

                Dim oData As CData = New CData
                oData.ConnectionString = oCon.ConnectionString

                Dim lngBatchErr As Integer = 0
                Dim strBatchSrc As String = "", strBatchDesc As String = ""
                If SQL > "" Then
                    Dim arrSQL
                    arrSQL = Split(RemoveScriptComments(SQL), ">>")

                    On Error Resume Next
                    oData.ExecConditionalTransactionBatch(arrSQL, False, "Progress", False, "", False, False, 0, False)
                    lngBatchErr = Err.Number
                    strBatchSrc = Err.Source
                    strBatchDesc = Err.Description
                    On Error GoTo L1
                End If
                oData.DisConnect()
                If lngBatchErr <> 0 Then Err.Raise(lngBatchErr, strBatchSrc, strBatchDesc)
                oData = Nothing
                stsInfo.Items("ROWS").Text = ""
                oCon = Nothing
            End If

            ' Only the expression and container branches produce a recordset; the batch branches
            ' leave oRS Nothing, so nothing is displayed for them.
            If ShowResults And Not oRS Is Nothing Then
                mblnRendering = True
                DisplayResults(oRS)
                mblnRendering = False
            End If
            oRS = Nothing
        End If


        Exit Sub
L1:

        ' Restores the idle button state and reports whichever error reached this handler, whether
        ' raised by an executor, a batch or the code above.
        ToggleButtons(False)
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, GLOB.AXLentAdmin.GetLabel("HEAD_SQL_DEBUG", Nothing), "", 0)
        oRS = Nothing
        oConn = Nothing
    End Sub

    Private Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command3.Click
        ' Confirms the edit: with Cancelled False, mnuExit_Click sets MustApplyChanges if the text
        ' was changed.
        Cancelled = False
        mnuExit_Click(mnuExit, New System.EventArgs())
    End Sub
    Private Sub Command5_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command5.Click
        mnuExecute_Click(mnuExecute, New System.EventArgs())
    End Sub

    Private Sub Form_Initialize()
        ' Defaults are dialog mode, no sample limit, no governor limit, a client-side cursor and
        ' the isolation-level sentinel; Initialize then chooses the editor control.
        ShowResults = False
        SampleSize = -1
        QueryGovLimit = -1
        CursorLocation = ADODB.CursorLocationEnum.adUseClient
        IsolationLevel = CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL
        Initialize()
    End Sub
    'Set up whether to use parser or normal textbox
    Public Sub Initialize()

        ' Errors are ignored so that a failed parser check falls back to the plain text box, or
        ' leaves the previous choice in place.
        On Error Resume Next
        mblnSQLParserInstalled = ISParserInstalled()
        If mblnSQLParserInstalled Then
            ' Only the chosen control stays visible; because SetEditorText fills both, switching
            ' controls does not lose any text.
            mctrlEdit = rtfSQL
            txtSQL.Visible = False
        Else
            mctrlEdit = txtSQL
            rtfSQL.Visible = False
        End If
    End Sub

    Private Sub frmSQLDebug_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Dim oBrand As Object
        Dim picBrandImage As PictureBox

        On Error Resume Next
        ' DoubleBuffered is a protected property, so it is set through reflection; if that fails,
        ' the Resume Next above skips it.
        lstDisplayData.GetType.GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(lstDisplayData, True, Nothing)

        cmdExceedTip.Text = GLL("EXCEED_MAXIMUM_TIP", Nothing)
        mBlnContinuePressed = False
        mctrlEdit.Top = MainMenu1.Height
        mctrlEdit.Left = 0

        ' The icon comes from the integrator when it exists; otherwise a branding image is loaded
        ' only when branding is enabled in the session and one of the product checks passes.
        If IsBICore() Then
            If Not GIntegrator Is Nothing Then
                imgAlc.Image = GIntegrator.AppIconIDisp
                mnuHelpAbout.Visible = GIntegrator.WhiteLabelling.HelpAboutEnabled
            End If
        Else
            If GSesh("BrandingEnabled") And (gblnPastelLowVer Or gblnPastelHighVer Or gblnSageBICVer Or IsCalvefenVisionBIProduct() Or IsVIPBIProduct() Or _
                IsPastelAuditorBIProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Or IsEvdaviaWGE()) Then
                BrandingBlobToPictureCtrl("icon_rmng", imgAlc)
            End If
        End If
        On Error GoTo L0
        If ShowResults Then 'open query debugger in   query mode
            ' A new query starts with a SELECT skeleton, and the caret is placed at its end so
            ' that typing continues after FROM.
            If String.IsNullOrEmpty(SQL) Then
                SetEditorText("SELECT * FROM ")
            End If
            mctrlEdit.SelectionStart = Len((mctrlEdit.Text))
            SetDefault(cmdContinue, False)
            cmdOk.Text = "Execute"
            cmdContinue.Text = "Close"
            cmdCanel.Visible = False
            ' Query mode drives everything through the menus, so the dialog buttons are hidden
            ' here and only the result list and status bar are shown.
            cmdContinue.Visible = False
            cmdOk.Visible = False
            mnuFile.Visible = True
            mnuQuery.Visible = True
            mnuHelp.Visible = True
            mnuInsert.Visible = True
            lstDisplayData.Visible = True
            stsInfo.Items("CONN").Text = GLOB.AXLentAdmin.GetLabel("CONN_NAME", ConnectionName)
            stsInfo.Visible = True
            Me.Text = GLOB.AXLentAdmin.GetLabel("SQL_QUERY_HEAD", gstrSystemName)
        Else
            ' Dialog mode removes the minimize entry from the window's system menu.
            HideControlBoxMenu(Me.Handle.ToInt32, eControlBoxItems.SC_MINIMIZE)
        End If

        If ETLEditMode Or ConnectionEditMode Or ContainerEditMode Then
            SetDefault(cmdContinue, False)
        End If

        If (eLaunchMode = eRunMode.eQueryTool) Then 'nasty hack to making sure the form is properly maximised in query tool mode
            Me.WindowState = FormWindowState.Maximized
        End If

        ' A session-supplied query file is opened only in query mode, replacing the skeleton text.
        If (GSesh("SQLQueryFile") > "") And (ShowResults) Then
            OpenQuery(GSesh("SQLQueryFile"))
        End If

        ' Loading text fires TextChanged, which marks the editor dirty, so the flag is cleared
        ' here to avoid a save prompt for unedited text.
        mblnChangesNotSaved = False

        ' The row-limit controls mirror SampleSize: -1 gives an unchecked box with a hidden count,
        ' and any other value is shown checked.
        If SampleSize = -1 Then
            chkLimitRows.CheckState = System.Windows.Forms.CheckState.Unchecked
            txtRows.Text = ""
            txtRows.Visible = False
        Else
            chkLimitRows.CheckState = System.Windows.Forms.CheckState.Checked
            txtRows.Text = SampleSize
            txtRows.Visible = True
        End If
        fraEditButtons.BorderStyle = System.Windows.Forms.BorderStyle.None
        ' The edit modes use only the menu-driven layout, which exposes the command-insertion menu
        ' and hides the dialog buttons and row limit.
        If ETLEditMode Or ConnectionEditMode Or ContainerEditMode Then
            cmdOk.Visible = False
            cmdCanel.Visible = False
            cmdContinue.Visible = False
            chkLimitRows.Visible = False
            txtRows.Visible = False
            mnuInsertETLCommand.Visible = True
            mnuInsert.Visible = True
        End If
        Exit Sub
L0:

        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub
    Private Sub frmSQLDebug_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim sMsg As String
        Dim reply As Object
        Select Case UnloadMode
            ' CloseReason.None leaves eventArgs.Cancel untouched and skips the save prompt.
            Case 0
            Case Else
                MustApplyChanges = False
                ' With an edit object attached, closing is never blocked; the caller reads the
                ' result from the form's fields.
                If Not moBrowseEditObject Is Nothing Then
                    Cancel = False
                ElseIf ShowResults Then
                    If mblnChangesNotSaved Then
                        sMsg = GLOB.AXLentAdmin.GetLabel("PROMPT_SAVE_QUERY", Nothing)
                        reply = MsgBox(sMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNoCancel, GLOB.AXLentAdmin.GetLabel("HEAD_SAVE", Nothing), "", 0)
                        ' Yes saves through Save As and then closes, No closes without saving, and
                        ' Cancel keeps the form open.
                        Select Case reply
                            Case MsgBoxResult.Yes
                                mnuSaveAs_Click(mnuSaveAs, New System.EventArgs())
                            Case MsgBoxResult.Cancel
                                Cancel = True
                        End Select
                    End If
                End If
                eventArgs.Cancel = Cancel
        End Select
    End Sub

    Private Sub frmSQLDebug_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Resize
        Dim i As Integer
        Dim cCtrl(4) As Object

        'in case of space too sml

        On Error Resume Next
        ' Slot 0 is left empty so that the loop index doubles as the button's position counted
        ' from the right edge.
        cCtrl(1) = cmdContinue
        cCtrl(2) = cmdOk
        cCtrl(3) = cmdCanel
        cCtrl(4) = cmdCancelAsync
        With mctrlEdit
            .Width = Me.ClientRectangle.Width
            If ShowResults Then
                ' In query mode the editor takes half of the space above the status bar and the
                ' result list takes the other half; spreadsheet output gives the editor all of it.
                If mblnResultsToExcel = True Then
                    .Height = Me.ClientRectangle.Height - stsInfo.Height
                Else
                    .Height = ((Me.ClientRectangle.Height - stsInfo.Height) / 2)
                End If
            Else
                ' Dialog mode leaves room for the menu, one button row and two margins of 100
                ' twips.
                .Height = Me.ClientRectangle.Height - MainMenu1.Height - cmdOk.Height - (2 * TwipsToPixelsY(100))
            End If
        End With

        For i = 1 To 4
            cCtrl(i).Top = Me.ClientRectangle.Height - cCtrl(i).Height - TwipsToPixelsY(100) - IIf(ShowResults, stsInfo.Height, 0)
            ' Buttons are laid out from right to left. For example, with a client width of 800, a
            ' button width of 75 and a margin of 7, button 1 goes at 718 and button 2 at 636.
            cCtrl(i).Left = Me.ClientRectangle.Width - (i * cCtrl(i).Width) - (i * TwipsToPixelsY(100))
        Next i
        cCtrl(1) = Nothing
        cCtrl(2) = Nothing
        cCtrl(3) = Nothing
        cCtrl(4) = Nothing

        imgAlc.Top = Me.ClientRectangle.Height - imgAlc.Height - TwipsToPixelsY(100)
        If ShowResults Then
            With lstDisplayData
                .Height = mctrlEdit.Height
                .Width = mctrlEdit.Width
                .Width = Me.ClientRectangle.Width

                ' The list sits directly under the editor with the same height.
                .Top = mctrlEdit.Top + mctrlEdit.Height
            End With
        End If
        If fraEditButtons.Visible Then
            fraEditButtons.Top = mctrlEdit.Top
            fraEditButtons.Height = mctrlEdit.Height
            ' A visible side frame narrows the editor and is placed in the freed strip at its
            ' right edge.
            mctrlEdit.Width = mctrlEdit.Width - fraEditButtons.Width
            fraEditButtons.Left = mctrlEdit.Width
        End If
        ' The tip button is tied to the list's bottom-right corner, so it must be repositioned
        ' after every resize.
        MoveMaxColsTipButton()
    End Sub

    Private Sub frmSQLDebug_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' References are released, and Cancelled is forced to True, whichever button led to the
        ' close.
        mobjParse = Nothing
        mctrlEdit = Nothing
        Cancelled = True
        If mBlnContinuePressed = False Then

        End If
    End Sub

    Private Sub ToggleButtons(ByVal Executing As Boolean)
        'Show/ Hide execute / stop buttons depending on sync/async execution status
        If Not ShowResults Then ' not debug mode
            'hide execute / stop

            cmdCancelAsync.Visible = Executing And AsyncExec
        Else
            ' In query mode the menu items are toggled, and Cancel is enabled only while an
            ' asynchronous run is in progress.
            mnuCancel.Enabled = Executing And AsyncExec
            mnuExecute.Enabled = Not Executing
        End If
        ' While an async run is in progress, the cancel button becomes both the default and the
        ' cancel button; when idle, those roles return to Continue and Cancel.
        SetDefault(cmdCancelAsync, Executing And AsyncExec)
        SetCancel(cmdCancelAsync, Executing And AsyncExec)
        cmdCanel.Enabled = Not Executing
        SetCancel(cmdCanel, Not Executing)
        cmdContinue.Enabled = Not Executing
        SetDefault(cmdContinue, Not Executing)
        cmdOk.Enabled = Not Executing
        mctrlEdit.Cursor = IIf(Executing, Cursors.WaitCursor, Cursors.IBeam)
        Dim redraw As New RichTextBoxDeFlickerer(mctrlEdit)
        'Set the appropriate style for the edit box depending on whether a query has been executed
        If mctrlEdit Is txtSQL Then
            ' Only the plain text box switches between two fixed text colours to signal a running
            ' query; the rich box keeps its own formatting.
            mctrlEdit.ForeColor = ColorTranslator.FromOle(IIf(Executing, &HC000, &HFF0000))
        End If
        mctrlEdit.ReadOnly = mblnReadOnly Or (Executing)
        ' The timer drives the progress animation, and its first tick releases the wait loop in
        ' cmdOk_Click.
        tmrClock.Enabled = Executing
        imgAlc.Visible = Executing
        imgAlc.Left = TwipsToPixelsX(50)
        If Executing = True Then Application.DoEvents()
        ' Cleared when a run starts so that cmdOk_Click waits for a tick, and set when the run
        ' ends so that the next wait passes at once.
        mblnFirstTimerParse = Not Executing
    End Sub

    Public Sub mnuCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCancel.Click

        cmdCancelAsync_Click(cmdCancelAsync, New System.EventArgs())
    End Sub


    Public Sub mnuExecute_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExecute.Click

        cmdOk_Click(cmdOk, New System.EventArgs())
    End Sub


    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        ' Without an edit object, the form closes and goes through FormClosing's save prompt. With
        ' one, it is only hidden, so the caller can still read SQL, Cancelled and
        ' MustApplyChanges.
        If moBrowseEditObject Is Nothing Then
            Me.Close()
        Else
            If (mblnChangesNotSaved) And (Not Cancelled) Then
                MustApplyChanges = True
            End If
            Me.Hide()
        End If
    End Sub


    Public Sub mnuFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles mnuFind.Click
        Find(False)
    End Sub

    Public Sub Find(ByVal DoReplace As Boolean, Optional ByVal FindNext As Boolean = False)
        ' Static locals keep the last search and replace text across calls on this form, which is
        ' what Find Next relies on.
        Static gstrSearchText As String
        Static gstrReplaceText As String
        Dim lngPos As Integer
        Dim frmNew As frmReplace
        Dim bResetSelectionStarts As Boolean
        Dim strText, strNew As String
        Dim intSearchStart As Integer
        On Error GoTo erExit
        ' Find Next does nothing until a search term exists, and it skips the dialog to reuse the
        ' stored term.
        If FindNext And gstrSearchText <= "" Then Exit Sub
        If gstrSearchText = "" Then bResetSelectionStarts = True
        frmNew = New frmReplace
        With frmNew
            If DoReplace Then .UsageMode = frmReplace.eFindMode.eReplace Else .UsageMode = frmReplace.eFindMode.eFind
            .ReplaceWhat = gstrSearchText
            .ReplaceWith = gstrReplaceText
            CentreFormOverForm(frmNew, Me)
            If FindNext = False Then .ShowDialog()
            If Not frmNew.Cancel Then
                gstrSearchText = .ReplaceWhat
                If DoReplace Then
                    gstrReplaceText = .ReplaceWith
                    strText = SQL
                    ' Replace rewrites every occurrence in the whole text at once, not only the
                    ' one at the caret.
                    strNew = Replace(strText, gstrSearchText, gstrReplaceText)
                    SQL = strNew

                Else
                    strText = SQL
                    If bResetSelectionStarts Then
                        intSearchStart = 0
                    Else
                        intSearchStart = mctrlEdit.SelectionStart
                    End If
                    ' A later search starts one character past the caret. For example, with a
                    ' match selected at index 10, InStr starts at position 12, which is index 11,
                    ' so the same match is skipped; a first search, or a caret at 0 with no
                    ' selection, starts from the beginning.
                    If intSearchStart > 0 Or (Not bResetSelectionStarts And mctrlEdit.SelectionLength > 0) Then
                        lngPos = InStr(intSearchStart + 2, strText, gstrSearchText)
                    Else
                        lngPos = InStr(strText, gstrSearchText)
                    End If
                    ' The one-based InStr result is converted back to a zero-based selection; when
                    ' nothing is found the selection stays as it was, with no wrap-around.
                    If lngPos > 0 Then
                        mctrlEdit.SelectionStart = lngPos - 1
                        mctrlEdit.SelectionLength = Len(gstrSearchText)
                        mctrlEdit.Focus()
                    End If
                End If
            End If
        End With
        frmNew.Close()
        frmNew = Nothing
        Exit Sub
erExit:
        ' The dialog is closed before the shared error handler runs, which may retry the failing
        ' statement.
        If Not frmNew Is Nothing Then
            On Error Resume Next
            frmNew.Close()
            frmNew = Nothing
        End If

        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub



    Public Sub mnuFindNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFindNext.Click
        Find(False, True)
    End Sub


    Public Sub mnuHelpAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Click
        On Error GoTo L0
        AboutEvdavia(Nothing)
        Exit Sub
L0:
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub


    Public Sub mnuHelpF1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpF1.Click

        On Error GoTo L0
        OpenHelpTopic("", Nothing, "", "")
        Exit Sub
L0:
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub


    Public Sub mnuInsertETLCommand_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInsertETLCommand.Click
        Dim strETL As String
        Dim intNewSelStart As Integer
        strETL = GetEvdaviaScriptFromWizard()
        ' Text is inserted after the selection rather than replacing it. For example, "ABC" with
        ' index 1 and length 1 selected becomes "AB" plus the insert plus "C", and the caret ends
        ' just after the insert.
        intNewSelStart = mctrlEdit.SelectionStart + mctrlEdit.SelectionLength + Len(strETL)
        SetEditorText(Mid(mctrlEdit.Text, 1, mctrlEdit.SelectionStart + mctrlEdit.SelectionLength) & strETL & Mid(mctrlEdit.Text, mctrlEdit.SelectionStart + mctrlEdit.SelectionLength + 1))
        mctrlEdit.SelectionStart = intNewSelStart
    End Sub


    Public Sub mnuInsertField_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInsertField.Click

        On Error GoTo L0
        ' The field picker needs a FROM followed by non-blank text, because UserAddRawField uses
        ' that text as its schema source; the match is case-sensitive and uses the first FROM.
        If InStr(1, mctrlEdit.Text, "FROM") > 0 Then
            If Trim(Mid(mctrlEdit.Text, InStr(1, mctrlEdit.Text, "FROM") + 4)) <> "" Then
                UserAddRawField()
            End If
        End If
        Exit Sub
L0:
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub


    Public Sub mnuInsertTable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInsertTable.Click
        On Error GoTo L0
        UserAddTableOrView((CXLentSchema.eSchemaType.eContainer))
        Exit Sub
L0:
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub


    Public Sub mnuInserView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInserView.Click
        On Error GoTo L0
        UserAddTableOrView((CXLentSchema.eSchemaType.eContainerView))
        Exit Sub
L0:
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub


    Public Sub mnuOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpen.Click
        Dim FileName As Object

        On Error GoTo L0
        FileName = GetFileName("OPEN", GLOB.AXLentAdmin.GetLabel("SQL_QUERY", Nothing) & " (*.sql)|*.sql", "", GLOB.AXLentAdmin.GetLabel("SELECT_QUERY_FILE", Nothing), "sql", "", False)
        ' An empty name means the dialog was cancelled, so nothing is loaded.
        If FileName > "" Then
            OpenQuery(FileName)
        End If
        Exit Sub
L0:
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub

    Public Sub mnuReplace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReplace.Click
        Find(True)
    End Sub

    Public Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click
        Dim strSQL As String

        On Error GoTo L0
        Dim bYesNoCancel As Boolean

        ' With a known file, saving happens in place without a dialog; otherwise the path comes
        ' from Save As, which also remembers it.
        If mstrLastFileSave > "" Then
            strSQL = mctrlEdit.Text
            bYesNoCancel = 0
            SaveStringAsFile(strSQL, mstrLastFileSave, bYesNoCancel)
            mblnChangesNotSaved = False

        Else
            mnuSaveAs_Click(mnuSaveAs, New System.EventArgs())
        End If
        Exit Sub
L0:
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub


    Public Sub mnuSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveAs.Click
        Dim strFile As String
        Dim strSQL As String
        On Error GoTo L0
        strFile = GetFileName("SAVE", GLOB.AXLentAdmin.GetLabel("SQL_QUERY", Nothing) & " (*.sql)|*.sql", "", GLOB.AXLentAdmin.GetLabel("SAVE_QUERY_AS", Nothing), "sql", GLOB.AXLentAdmin.GetLabel("UNTITLED", Nothing) & "1.sql", False)
        If strFile > "" Then
            strSQL = mctrlEdit.Text
            Dim bYesNoCancel As Boolean

            bYesNoCancel = 0
            SaveStringAsFile(strSQL, strFile, bYesNoCancel)
            ' The chosen path is remembered so that later Save calls write to it directly.
            mstrLastFileSave = strFile
            mblnChangesNotSaved = False
        End If
        Exit Sub
L0:
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = vbRetry Then Resume
    End Sub


    Public Sub mnuToExcel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToExcel.Click
        ' Each menu item selects its own output mode.
        TogglePanes(True)
    End Sub


    Public Sub mnuToScreen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuToScreen.Click
        TogglePanes(False)
    End Sub

    Private Sub oRender_Error_Renamed(ByVal Description As String, ByVal Number As Integer, ByVal CanContinue As Boolean) Handles oRender.Error
        Dim errorSource As String
        errorSource = GLOB.AXLentAdmin.GetLabel("DATA_RENDER_ENG", Nothing)
        ' Render errors go to the shared handler with a localized source name; its retry result is
        ' not used here.
        modErrorHandler.AppEventErrorHandler(Number, errorSource, Description, "", "", False)
    End Sub

    Private Sub rtfSQL_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rtfSQL.TextChanged
        mblnChangesNotSaved = True
    End Sub

    Private Sub rtfSQL_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles rtfSQL.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The modifier bits are taken from the high word of KeyData.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If ShowResults Then
            If KeyCode = 93 Then
            End If
        End If
    End Sub
    Private mblnFirstTimeResizeDone As Boolean
    Private Sub tmrClock_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrClock.Tick

        ' Waiting for async exec
        Static i As Integer
        Application.DoEvents()
        ' The static direction is 0 only on the very first tick of the form's life, which starts
        ' the progress line hidden at the left; after that it stays 1 or -1 across runs.
        If i = 0 Then
            i = 1
            With lnAlc
                .Left = TwipsToPixelsX(50)
                .Width = 0
                .Visible = False
            End With
        Else
            ' The image moves right until it is within two image widths of the cancel button, then
            ' turns back once it is within one image width of the left edge.
            If PixelsToTwipsX(imgAlc.Left) >= PixelsToTwipsX(cmdCancelAsync.Left) - (2 * PixelsToTwipsX(imgAlc.Width)) - 50 And i = 1 Then
                'If the alc graphic had got to the end
                i = -1
            ElseIf PixelsToTwipsX(imgAlc.Left) <= PixelsToTwipsX(imgAlc.Width) + 50 And i = -1 Then
                'If the alc graphic isin at the end
                i = 1
            End If
        End If
        With imgAlc
            ' Each tick moves the image by one image width in the current direction, and the line
            ' is stretched to trail just behind it.
            .Left = TwipsToPixelsX(PixelsToTwipsX(.Left) + (i * PixelsToTwipsX(.Width)))
            lnAlc.Width = TwipsToPixelsX(PixelsToTwipsX(.Left) + PixelsToTwipsX(.Width) - 50)
        End With

        ' The first tick releases the wait loop in cmdOk_Click.
        mblnFirstTimerParse = True

    End Sub

    Private Sub DisplayResults(ByRef rstX As ADODB.Recordset)
        Dim bExceedMax As Boolean
        stsInfo.Items("ROWS").Text = GLOB.AXLentAdmin.GetLabel("RENDERING_DATA", Nothing)
        Application.DoEvents()
        ' Move results to lview or excel
        If mblnResultsToExcel = True Then
            ' A new renderer is created for each spreadsheet run, limited to SampleSize rows;
            ' while it exists, cmdCancelAsync_Click can cancel it.
            oRender = New CXLentRender
            With oRender
                .OutPutRanges = New Object() {1}
                .RawQuery = True
                .AutoFormatDataSheet = True
                .MinimumSheetsRequired = CStr(1)
                .RenderToXL(rstX, SampleSize, False, Nothing, Nothing, Nothing)
            End With
            oRender = Nothing
            stsInfo.Items("ROWS").Text = ""
        Else

            ' The list view is filled up to SampleSize rows, and bExceedMax comes back set when
            ' the column limit was exceeded, which shows the tip button.
            RecordSetToListView(lstDisplayData, rstX, "", "", True, False, SampleSize, False, Nothing, Nothing, False, "", "", 300, bExceedMax)
            lstDisplayData.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            If bExceedMax Then
                MoveMaxColsTipButton()
                cmdExceedTip.Visible = True
            Else
                cmdExceedTip.Visible = False
            End If
            mctrlEdit.Focus()
            SetDefault(cmdOk, True)
            ' The row count is taken from the list itself, so it reflects only the rows that were
            ' actually loaded.
            stsInfo.Items("ROWS").Text = GLOB.AXLentAdmin.GetLabel("ROW_COUNT", lstDisplayData.Items.Count)
        End If
    End Sub

    Private Sub MoveMaxColsTipButton()
        ' The tip button sits 300 twips inside the list's bottom-right corner; the calculation is
        ' done in twips and converted back to pixels.
        cmdExceedTip.Top = TwipsToPixelsY(PixelsToTwipsY(lstDisplayData.Top) + PixelsToTwipsY(lstDisplayData.Height) - PixelsToTwipsY(cmdExceedTip.Height) - 300)
        cmdExceedTip.Left = TwipsToPixelsX(PixelsToTwipsX(lstDisplayData.Left) + PixelsToTwipsX(lstDisplayData.Width) - PixelsToTwipsX(cmdExceedTip.Width) - 300)

    End Sub
    Public Sub TogglePanes(ByVal ToExcel As Boolean)
        If ToExcel = True Then
            lstDisplayData.Visible = False
            mnuToExcel.Checked = True
            mnuToScreen.Checked = False
        Else
            lstDisplayData.Visible = True
            mnuToExcel.Checked = False
            mnuToScreen.Checked = True
        End If
        mblnResultsToExcel = ToExcel
        ' Resizing again reapplies the height split for the new output mode.
        Me.frmSQLDebug_Resize(Me, New System.EventArgs())
    End Sub

    Private Sub txtRows_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRows.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only digits and backspace (ASCII 8) get through; other keys are turned into a null
        ' character and marked as handled.
        If Not (IsDigit(KeyAscii) Or KeyAscii = 8) Then KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub


    Private Sub txtSQL_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSQL.TextChanged
        mblnChangesNotSaved = True
    End Sub


    Private Sub OpenQuery(ByVal FileName As String)
        Dim strSQL As String
        ' A missing file is ignored silently, leaving the editor, saved path and title unchanged.
        If DoesFileExist(FileName, True) Then
            strSQL = GetFileAsString(FileName)
            SetEditorText(strSQL)
            mstrLastFileSave = FileName
            ' Cleared after SetEditorText because loading text fires TextChanged.
            mblnChangesNotSaved = False
            Me.Text = GLOB.AXLentAdmin.GetLabel("SQL_QUERY_FILE_NAME", gstrSystemName, FileName)
        End If
    End Sub


    Private Function UserAddTableOrView(ByVal SchemaType As CXLentSchema.eSchemaType) 'As Variant
        Dim oCon As CXLentSchema
        Dim oSchema As PLLIB.IBrowsable
        Dim vSelect
        Dim sTable As String
        Dim iLocation As Integer
        ' The schema object is set up from the form's connection string, SQL standard, session
        ' timeout and auto-connect flag, and is then browsed through its IBrowsable interface.
        oCon = New CXLentSchema
        oSchema = oCon
        With oCon
            .SQLStandardID = SQLStdID
            .ConnectionString = ConnString
            .CommandTimeout = GSesh("SQLExecTimeoutDefault")

            .SchemaType = SchemaType
            .UsingPastelAutoConnectionSystem = IsPVSAutoConnect
        End With
        oSchema.Refresh()
        vSelect = UserSelectMultiple(oSchema, True, 5, "Publish Data", New Object() {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_TYPE"}, Nothing, Me, 0, "" _
                            , New Object() {6000, 4000, 2000, 1200, 1200, 1200}, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

        Application.DoEvents()
        ' A non-array result means nothing was chosen, so the function returns False and the text
        ' is left unchanged.
        If IsArray(vSelect) Then
            ' Filtering on the selected ids leaves only the chosen rows, and their names are
            ' joined with ", " and inserted after the selection.
            oCon.IsInFilter("id", vSelect)
            ' Put in th template
            If Not (oSchema.EOF And oSchema.BOF) Then
                oSchema.MoveFirst()
                Do While Not oSchema.EOF
                    sTable = sTable & IIf(sTable <> "", ", ", "") & oSchema.Name
                    oSchema.MoveNext()
                Loop
                ' in case of strange cursor location in file
                iLocation = mctrlEdit.SelectionStart + mctrlEdit.SelectionLength + Len(sTable)
                SetEditorText(Mid(mctrlEdit.Text, 1, mctrlEdit.SelectionStart + mctrlEdit.SelectionLength) & sTable & Mid(mctrlEdit.Text, mctrlEdit.SelectionStart + mctrlEdit.SelectionLength + 1))
                mctrlEdit.SelectionStart = iLocation
            End If
        Else
            UserAddTableOrView = False
        End If
        oCon = Nothing
        oSchema = Nothing
    End Function

    Private Sub txtSQL_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtSQL.KeyDown

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If ShowResults Then
            If KeyCode = 93 Then
            End If
        End If
    End Sub

    Private Sub txtSQL_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtSQL.MouseDown
        ' Dividing the button flags by &H100000 turns the right button into 2.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = PixelsToTwipsY(eventArgs.Y)
        ' In query mode, a right press releases the mouse capture that the text box takes on
        ' mouse-down.
        If Button = 2 Then If ShowResults Then ReleaseCapture()
    End Sub
    Private Declare Function ReleaseCapture Lib "user32"  () As Integer


    Private Function UserAddRawField() 'As Variant
        Dim oCon As CXLentSchema
        Dim oSchema As PLLIB.IBrowsable
        Dim vSelect
        Dim sTable, sTableTmp As String
        Dim iLocation As Integer
        oCon = New CXLentSchema
        oSchema = oCon
        With oCon
            .SQLStandardID = SQLStdID
            .ConnectionString = ConnString
            .CommandTimeout = GSesh("SQLExecTimeoutDefault")
            .UsingPastelAutoConnectionSystem = IsPVSAutoConnect
            .SchemaType = CXLentSchema.eSchemaType.eField
            ' Everything after the first FROM becomes the field source, with a trailing space
            ' added if the text does not end in one; for example, "SELECT FROM Orders" gives
            ' "Orders ".
            sTableTmp = LTrim(Mid(mctrlEdit.Text, InStr(1, mctrlEdit.Text, "FROM") + 4) _
                        & IIf(Mid(mctrlEdit.Text, Len(mctrlEdit.Text), 1) = " ", "", " "))
            .Source = SubstituteUserSelectPassThroughVars(sTableTmp, -1, Nothing)
            .ContainerType = CXLentContainer.eContainerTypes.eTable
        End With
        oSchema.Refresh()
        vSelect = UserSelectMultiple(oSchema, True, 5, GLOB.AXLentAdmin.GetLabel("CHOOSE_PUBLISH_FIELDS", Nothing) _
                            , New Object() {"BASETABLENAME", "BASESCHEMANAME", "BASECATALOGNAME"}, Nothing, Me, 0, "" _
                            , New Object() {6000, 4000}, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)

        Application.DoEvents()
        If IsArray(vSelect) Then
            oCon.IsInFilter("id", vSelect)
            ' Put in th template
            If Not (oSchema.EOF And oSchema.BOF) Then
                oSchema.MoveFirst()
                Do While Not oSchema.EOF
                    ' Each chosen field is written as base table name, a dot and field name, so
                    ' columns from joined tables stay qualified.
                    sTable = sTable & IIf(sTable <> "", ", ", "") & oSchema.RawData.Fields("BASETABLENAME").Value & "." & oSchema.Name & ""
                    oSchema.MoveNext()
                Loop
                ' in case of strange cursor location in file
                iLocation = mctrlEdit.SelectionStart + mctrlEdit.SelectionLength + Len(sTable)
                SetEditorText(Mid(mctrlEdit.Text, 1, mctrlEdit.SelectionStart + mctrlEdit.SelectionLength) & sTable & Mid(mctrlEdit.Text, mctrlEdit.SelectionStart + mctrlEdit.SelectionLength + 1))
                mctrlEdit.SelectionStart = iLocation

            End If
        Else
            UserAddRawField = False
        End If

        oCon = Nothing
        oSchema = Nothing
    End Function

    Private Sub SetEditorText(ByVal SQL As String)
        ' Both controls always receive the text, so either one can be the active editor; only the
        ' rich box gets generated RTF.
        txtSQL.Text = SQL
        If ETLEditMode Or ConnectionEditMode Or ContainerEditMode Then
            ' The edit modes colour the text as script, while other modes colour it as SQL; the
            ' RTF string is loaded as UTF-8 bytes through a memory stream.
            rtfSQL.LoadFile(New IO.MemoryStream((System.Text.Encoding.UTF8.GetBytes(GetEvdaviaScriptRTF(SQL)))), RichTextBoxStreamType.RichText)
            Exit Sub
        Else
            rtfSQL.LoadFile(New IO.MemoryStream((System.Text.Encoding.UTF8.GetBytes(GetSQLRTF(SQL)))), RichTextBoxStreamType.RichText)
        End If

    End Sub

    Private Sub frmSQLDebug_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The first Shown event runs a resize once, so the layout uses the final window size,
        ' including the maximized state in query-tool mode.
        If Not mblnFirstTimeResizeDone Then
            mblnFirstTimeResizeDone = True
            frmSQLDebug_Resize(Me, New System.EventArgs())
        End If
    End Sub
End Class
