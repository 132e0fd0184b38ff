' Main MDI window that hosts the administration child forms and a process monitor listing
' externally launched report processes. AddProcess adds a row per process, and a one-second timer
' re-queries each process, blinks its icon, updates handle, exit code and elapsed time, and drops
' rows whose process is gone or has exited with 0 or 1. The kill and activate menus act on the
' focused row. Closing is blocked while any row remains or a child form reports a cancelled close.
' Window position and size are saved in twips on close and restored on load.
Option Strict Off
Option Explicit On

Imports ALCore
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports PLLIB
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility

Friend Class mdiMain

    Inherits System.Windows.Forms.Form

    Private blnFirstShowComplete As Boolean

    ''' <summary>
    ''' Number of rows in the monitor list, which counts processes added by AddProcess and not yet
    ''' removed by the timer or the kill menu.
    ''' </summary>
    Public ReadOnly Property RunningReportCount() As Integer
        Get
            Return lstExplore.Items.Count
        End Get
    End Property


    Private Sub cmdMBClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMBClose.Click
        picMessageBoard.Visible = False
    End Sub
    ''' <summary>
    ''' On any error during setup the message is shown and End terminates the whole application
    ''' rather than leaving a half-initialised main window.
    ''' </summary>
    Private Sub mdiMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler
        mnuKill.Text = GLL("MNUKILL_CAPTION", Nothing)
        mnuActivate.Text = GLL("MENUACTIVE_CAPTION", Nothing)
        Dim sCaption As String
        sCaption = gstrSystemName
        sCaption = sCaption & " " & GIntegrator.IntegratedProductVersion
        Me.Text = sCaption
        gstrMessageBoxCaption = sCaption
        With Me
            Dim oLang As CModule = GLOB.AXLentAdmin
            With Me.lstExplore
                ' Column order must match the sub-item indexes used elsewhere: 0 ID, 1 name, 2
                ' launch time, 3 run time, 4 process handle, 5 exit code.
                .Columns.Add(oLang.GetLabel("CAP_ID", Nothing))
                .Columns.Add(oLang.GetLabel("CAP_NAME", Nothing))
                .Columns.Add(oLang.GetLabel("CAP_LAUNCH_TIME", Nothing))
                .Columns.Add(oLang.GetLabel("CAP_RUN_TIME", Nothing))
                .Columns.Add(oLang.GetLabel("CAP_PROC_HANDLE", Nothing))
                .Columns.Add(oLang.GetLabel("CAP_EXIT_CODE", Nothing))
            End With

            oLang = Nothing
            InitialiseImages()
            If eLaunchMode = eRunMode.eClient Or True Then
                tmrRunning.Interval = 1000
                tmrRunning.Enabled = True
            Else
                tmrRunning.Enabled = False
            End If

            ' The saved setting is "left,top,width,height" in twips, as written by
            ' mdiMain_FormClosed.
            If IsNothing(GetScreenSetting("LastScreenSize")) Then
                .WindowState = System.Windows.Forms.FormWindowState.Maximized
            Else

                Dim vntSize As Object
                vntSize = Split(GetScreenSetting("LastScreenSize"), ",")
                ' A saved geometry is used only with a non-negative position and width and height
                ' over 1000 twips. For example "0,0,12000,9000" becomes 0,0,800,600 pixels at 15
                ' twips per pixel; anything smaller falls back to a maximised window.
                If vntSize(0) >= 0 And vntSize(1) >= 0 _
                     And vntSize(2) > 1000 And vntSize(3) > 1000 Then
                    .Left = VB6.TwipsToPixelsX(vntSize(0))
                    .Top = VB6.TwipsToPixelsY(vntSize(1))
                    .Width = VB6.TwipsToPixelsX(vntSize(2))
                    .Height = VB6.TwipsToPixelsY(vntSize(3))
                Else
                    .WindowState = System.Windows.Forms.FormWindowState.Maximized
                End If
            End If
            .Activate()
        End With

        Me.BringToFront()

        Exit Sub

ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, MsgHeadError(), "", 0)
        End


    End Sub

    ''' <summary>
    ''' The process ID goes into both the row text and Tag: mnuActivate_Click reads the text, while
    ''' mnuKill_Click and the timer read Tag. The row gets five sub-items here; the exit-code column
    ''' is appended on the first timer tick.
    ''' </summary>
    Public Sub AddProcess(ByVal ProcID As Integer, ByVal ProcessName As String, ByVal ProcHandle As Integer, Optional ByVal OpenWindoHandleSpace As Boolean = True)
        Dim processItem As System.Windows.Forms.ListViewItem
        picProcessMonitor.Visible = True ' AND Add Things to It
        If OpenWindoHandleSpace Then
            picShellProcs.Visible = True
        End If


        processItem = Me.lstExplore.Items.Add(CStr(ProcID))
        processItem.SubItems.Add((ProcessName))
        ' Launch time is stored as text and parsed back with CDate in tmrRunning_Tick to compute
        ' the elapsed run time.
        processItem.SubItems.Add(CStr(Now()))
        processItem.SubItems.Add(("0:00"))
        processItem.SubItems.Add(CStr(ProcHandle)) 'Shell Windows Process Handle
        processItem.ImageKey = "ProcA"
        processItem.Tag = CStr(ProcID)
        processItem.EnsureVisible()
    End Sub
    Private Sub InitialiseImages()
        With Me
            .lstExplore.LargeImageList = .imgAll
            .lstExplore.SmallImageList = .imgAll

        End With
    End Sub

    Private Sub lstExplore_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lstExplore.MouseUp
        ' The context menu opens only on a right click with a row selected, so the kill and
        ' activate handlers normally have a row to act on.
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            If lstExplore.SelectedItems.Count > 0 Then
                Me.mnuProcess.Show(lstExplore, eventArgs.X, eventArgs.Y)
            End If
        End If

    End Sub

    Private Sub mdiMain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ' Geometry is saved only in the Normal state; maximised or minimised windows store an
        ' empty value instead.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            SetScreenSetting("LastScreenSize", CStr(VB6.PixelsToTwipsX(Me.Left)) & "," & CStr(VB6.PixelsToTwipsY(Me.Top)) & "," & CStr(VB6.PixelsToTwipsX(Me.Width)) & "," & CStr(VB6.PixelsToTwipsY(Me.Height)))
        Else
            SetScreenSetting("LastScreenSize", "")
        End If
    End Sub
    Public Sub mnuActivate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuActivate.Click
        On Error GoTo ErrorHandler

        Dim Item As System.Windows.Forms.ListViewItem

        Dim lngTaskID As Integer
        Item = Me.lstExplore.FocusedItem
        If Not Item Is Nothing Then
            ' The row text holds the process ID, which AppActivate uses to bring that process's
            ' window forward.
            lngTaskID = CInt(Item.Text)
            AppActivate((lngTaskID))
        End If


        Exit Sub

ErrorHandler:
        Select Case Err.Number
            ' Error 5 is ignored without a message, so activating a process that has no window or
            ' has ended does nothing visible.
            Case 5 'If it is not running
            Case Else
                MsgBox(Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error", "", 0)
        End Select

    End Sub
    Public Sub mnuKill_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuKill.Click
        Dim lngProc As Integer
        Dim Item As System.Windows.Forms.ListViewItem

        Item = Me.lstExplore.FocusedItem
        If Not Item Is Nothing Then
            ' The kill acts only after the user confirms with a Yes answer; the question shows "ID
            ' - name" from the row.
            lngProc = CInt(Item.Tag)

            If GLOB.AXLentAdmin.AskYesNoQuestion("KILL_REP_CONFIRM", New Object() {Item.Text & " - " & Item.SubItems.Item(1).Text}, "") = MsgBoxResult.Yes Then
                FreeExcelLock()
                ' On a successful kill the row is removed straight away instead of waiting for the
                ' next timer tick; IndexOf guards against the timer having removed it already.
                If KillProcess(lngProc, 0) Then
                    If lstExplore.Items.IndexOf(Item) <> -1 Then
                        lstExplore.Items.RemoveAt(Item.Index)
                    End If
                Else
                    ' When the kill fails, the user may still choose Yes to drop the row from the
                    ' monitor without the process being ended.
                    If MsgBox(GLOB.AXLentAdmin.GetLabel("COULD_NOT_KILL_PROC", New Object() {Item.Text}), MsgBoxStyle.YesNo Or MsgBoxStyle.Information, GLOB.AXLentAdmin.GetLabel("HEAD_TERMINATE_FAIL", Nothing), "", 0) = MsgBoxResult.Yes Then
                        If lstExplore.Items.IndexOf(Item) <> -1 Then
                            lstExplore.Items.RemoveAt(Item.Index)
                        End If
                    End If
                End If
            Else
                Exit Sub
            End If

        End If

    End Sub
    Private Sub tmrRunning_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrRunning.Tick
        ' Should Monitor Processes for their Execution Status
        ' and Close Down the Automation if error is sent.
        On Error Resume Next
        Dim lngProcID As Integer
        Dim vntDelIndex As Object
        Dim i As Integer
        Dim lng As Integer
        Dim Item As System.Windows.Forms.ListViewItem
        Dim lngHandle As Integer
        Dim lngMins As Integer
        Dim lngSecs As Integer
        Dim pProcExitCode As Integer
        If gblnTracing Then TraceLogMsg("In tmrRunning_Timer", "CALL ROUTINE")

        ' Rows cannot be removed inside this For Each, because removing would change the
        ' collection being enumerated; rows to drop are collected in vntDelIndex and removed after
        ' the loop.
        For Each Item In lstExplore.Items
            lngProcID = CInt(Item.Tag)

            If gblnTracing Then TraceLogMsg("lngProcID  = " & lngProcID, "CALL ROUTINE")

            lngHandle = GetProcessHandle(lngProcID)
            GetExitCodeProcess(lngHandle, pProcExitCode)

            ' Swapping between two image keys on each one-second tick makes the icon of every
            ' running process blink.
            If Item.ImageKey = "ProcA" Then
                Item.ImageKey = "ProcB"
            Else
                Item.ImageKey = "ProcA"
            End If


            Item.SubItems.Item(4).Text = CStr(lngHandle)
            ' SubItems counts the row text as index 0, so a fresh row from AddProcess has Count 5
            ' and gets its exit-code column added here on the first tick.
            If Item.SubItems.Count > 5 Then
                Item.SubItems.Item(5).Text = CStr(pProcExitCode)
            Else
                Item.SubItems.Add(CStr(pProcExitCode))
            End If
            'If we have got a problem then close down the automation object immediately
            'and loop through invalidating the report's run status. (We need to do this else
            'objects stay in memory and if you run the report again, it appears - on the surface to have
            'Finished with a normal exit code when in fact it finished immediately. )
            If lngHandle = 0 Or pProcExitCode = 0 Or pProcExitCode = 1 Then
                'Added to stop memory leak
                If IsArray(vntDelIndex) Then
                    ReDim Preserve vntDelIndex(UBound(vntDelIndex) + 1)
                Else
                    ReDim vntDelIndex(0)
                End If
                vntDelIndex(UBound(vntDelIndex)) = Item
                If lngHandle <> 0 Then CloseHandle(lngHandle)
            Else
                ' Items that stay in the list get their handle closed here as well. The next tick
                ' calls GetProcessHandle again.
                CloseHandle(lngHandle)
            End If
            'End of added to stop memory leak

            lng = DateDiff(Microsoft.VisualBasic.DateInterval.Second, CDate(Item.SubItems.Item(2).Text), _
              CDate(CStr(Now)))
            lngMins = Int(lng / 60)
            lngSecs = lng Mod 60
            Item.SubItems.Item(3).Text = CStr(lngMins) & ":" & Strings.Right("0" & CStr(lngSecs), 2)

            ' DoEvents keeps the window responsive while each row's process is queried.
            System.Windows.Forms.Application.DoEvents()
        Next


        If IsArray(vntDelIndex) Then
            ' Remove each recorded item that is still in the list
            For i = UBound(vntDelIndex) To 0 Step -1
                If Me.lstExplore.Items.Contains(CType(vntDelIndex(i), System.Windows.Forms.ListViewItem)) Then
                    Me.lstExplore.Items.Remove(CType(vntDelIndex(i), System.Windows.Forms.ListViewItem))

                End If
            Next
        End If

        ' With no rows left, both the monitor panel and the shell-process panel are hidden until
        ' AddProcess shows them again.
        If Me.lstExplore.Items.Count = 0 Then
            picProcessMonitor.Visible = False ''And Clear Everything from It
            picShellProcs.Visible = False
        End If
        If gblnTracing Then TraceLogMsg("Out tmrRunning_Timer", "CALL ROUTINE")
    End Sub


    ''' <summary>
    ''' Messages accumulate, one per line, and the board becomes visible on each post; it is hidden
    ''' only by the close button or CloseMessageBoard.
    ''' </summary>
    Public Sub PostMessage(ByVal message As String, ByRef Caller As IMessageBoard)
        Me.picMessageBoard.Visible = True
        Me.txtMessageBoard.Text = Me.txtMessageBoard.Text & message & vbNewLine

    End Sub
    Public Sub CloseMessageBoard()
        Me.picMessageBoard.Visible = False
    End Sub

    ''' <summary>
    ''' Returns False without touching child forms while any report process is listed. Otherwise
    ''' every admin child form runs its pre-close save, and only then, in a second pass, its
    ''' pre-close callback, so all saves finish before any callback runs.
    ''' </summary>
    Public Function RunChildPreCloseChecks() As Object
        If lstExplore.Items.Count > 0 Then
            MsgBox(GLOB.AXLentAdmin.GetLabel("REPORT_STILL_RUNNING", Nothing), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GLOB.AXLentAdmin.GetLabel("HEAD_REPORT_STILL_RUNNING", Nothing), "", 0)
            Return False
        End If

        Dim myChildForm As Form
        For Each myChildForm In Me.MdiChildren
            Dim FormAsIxsaNixAdmin As frmIxsaNixAdmin = TryCast(myChildForm, frmIxsaNixAdmin)
            If FormAsIxsaNixAdmin IsNot Nothing Then
                FormAsIxsaNixAdmin.PerformPreCloseSave()
            End If
        Next

        For Each myChildForm In Me.MdiChildren
            Dim FormAsIxsaNixAdmin As frmIxsaNixAdmin = TryCast(myChildForm, frmIxsaNixAdmin)
            If FormAsIxsaNixAdmin IsNot Nothing Then
                FormAsIxsaNixAdmin.PerformPreCloseCallback()
            End If
        Next

        Return True
    End Function


    Private Sub mdiMain_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel starts from the incoming value and is written back at emxt, so every path,
        ' including the early GoTo, sets eventArgs.Cancel exactly once.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim frm As System.Windows.Forms.Form
        Dim chk As Boolean
        Dim myChildForm As Form
        For Each myChildForm In Me.MdiChildren
            Dim FormAsIxsaNixAdmin As frmIxsaNixAdmin = TryCast(myChildForm, frmIxsaNixAdmin)
            If FormAsIxsaNixAdmin IsNot Nothing Then
                If FormAsIxsaNixAdmin.CloseCancelled Then
                    chk = True
                End If
            End If
        Next

        ' Any admin child form that has cancelled its own close stops the main form closing,
        ' before the running-report check is made.
        If chk Then
            Cancel = True
            GoTo emxt
        End If

        If lstExplore.Items.Count > 0 Then
            MsgBox(GLOB.AXLentAdmin.GetLabel("REPORT_STILL_RUNNING", Nothing), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, GLOB.AXLentAdmin.GetLabel("HEAD_REPORT_STILL_RUNNING", Nothing), "", 0)

            Cancel = True

        Else

            ' Errors while closing other forms are skipped so that the remaining forms still get a
            ' close request.
            On Error Resume Next

            Dim lsForms As New List(Of Form)
            ' Does Form to List To Solve Collection Was Modified
            For Each frm In My.Application.OpenForms
                If frm IsNot Me Then
                    lsForms.Add(frm)
                End If
            Next

            For Each frm In lsForms
                frm.Close()
            Next

        End If
emxt:
        eventArgs.Cancel = Cancel

    End Sub
    Private Sub mdiMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        lstExplore.Top = 0
        lstExplore.Left = 0
        ' The list fills the form width less a margin of three times 50 twips; at 15 twips per
        ' pixel that is about 3 pixels each, roughly 10 pixels in all.
        lstExplore.Width = Me.Width - 3 * VB6.TwipsToPixelsX(50)
        lstExplore.Height = Me.picProcessMonitor.Height

        txtMessageBoard.Top = 0
        txtMessageBoard.Left = 0
        ' The close button is kept near the bottom-right of the message board, inset by two times
        ' 50 twips from the client bottom and from the board's right edge.
        cmdMBClose.Top = Me.ClientRectangle.Height - Me.cmdMBClose.Height - 2 * VB6.TwipsToPixelsY(50)
        cmdMBClose.Left = Me.picMessageBoard.Width - Me.cmdMBClose.Width - 2 * VB6.TwipsToPixelsX(50)
        txtMessageBoard.Width = picMessageBoard.Width
        txtMessageBoard.Height = Me.ClientRectangle.Height

    End Sub

    Private Sub mdiMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' The flag makes the admin child forms get SetFirstShowComplete only once, on the first
        ' Shown event of the main form.
        If Not blnFirstShowComplete Then

            For Each myChildForm As Form In Me.MdiChildren
                Dim FormAsIxsaNixAdmin As frmIxsaNixAdmin = TryCast(myChildForm, frmIxsaNixAdmin)
                If FormAsIxsaNixAdmin IsNot Nothing Then
                    FormAsIxsaNixAdmin.SetFirstShowComplete()
                End If
            Next

            blnFirstShowComplete = True

        End If

    End Sub

End Class
