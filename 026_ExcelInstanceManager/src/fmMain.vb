''' <summary>
''' Lists running Excel processes, lets the user end the selected one, and brings a lone Excel
''' instance into view. Each refresh resets the count and process list, then rescans every process,
''' skipping System, Idle and any whose main module is not EXCEL.EXE. The list box items and
''' ExcelProcesses are filled in the same order, so a selected index also picks the process to kill.
''' When exactly one Excel is found, it is attached through COM and shown if hidden, and the user
''' may close it. Errors appear in a critical message box.
''' </summary>
Public Class fmMain

    Private gIntExcelCount As Integer
    ''' <summary>
    ''' Parallel to lstProcesses.Items, so entry i is the process whose title is item i; rebuilt on
    ''' every refresh.
    ''' </summary>
    Private gArrExcelProcesses As List(Of Process)

    Public Property ExcelCount As Integer
        Get
            Return gIntExcelCount
        End Get
        Set(value As Integer)
            gIntExcelCount = value
        End Set
    End Property

    Public Property ExcelProcesses As List(Of Process)
        Get
            Return gArrExcelProcesses
        End Get
        Set(value As List(Of Process))
            gArrExcelProcesses = value
        End Set
    End Property


    Private Sub fmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.ExcelInstanceManager
        Me.Text = LangResource.GetResValue("EXCELINSTANCEMANAGER_FMMAIN_EXCEL_INSTANCE_MANAGER", "Excel Instance Manager")
        Me.Label1.Text = LangResource.GetResValue("EXCELINSTANCEMANAGER_FMMAIN_CURRENT_EXCEL_PROCESSES", "Current Excel Processes")
        Me.lblCount.Text = LangResource.GetResValue("EXCELINSTANCEMANAGER_FMMAIN_COUNT", "Count")
        Me.btnRefresh.Text = LangResource.GetResValue("EXCELINSTANCEMANAGER_FMMAIN_REFRESH", "Refresh")
        Me.btnEndProcess.Text = LangResource.GetResValue("EXCELINSTANCEMANAGER_FMMAIN_END_PROCESS", "End Process")
        Me.btnClose.Text = LangResource.GetResValue("EXCELINSTANCEMANAGER_FMMAIN_CLOSE", "Close")
        ' Captions are set before the first scan, so the count label uses the localized word.
        RefreshExcelProcesses()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        RefreshExcelProcesses()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnEndProcess_Click(sender As Object, e As EventArgs) Handles btnEndProcess.Click
        ' SelectedItem is the window title shown in the list; with no selection the placeholder is
        ' filled with an empty value.
        If MsgBox(String.Format(LangResource.GetResValue("ENCELINSTANCEMANAGER_FMMAIN_END_PROCESS_TITLED", "Are you sure you want to end the process titled '{0}'?"), Me.lstProcesses.SelectedItem), vbQuestion + vbYesNo) = vbYes Then
            EndSelectedExcelProcess()
        End If
    End Sub

    Private Sub EndSelectedExcelProcess()
        Try
            If Me.lstProcesses.SelectedIndex >= 0 Then
                ' This index is valid only because LoadExcelProcesses adds to the list box and to
                ' ExcelProcesses in step.
                Dim p As Process = Me.ExcelProcesses(Me.lstProcesses.SelectedIndex)

                If p Is Nothing = False Then
                    p.Kill()
                    ' Waiting for exit keeps the killed process out of the rescan that follows.
                    p.WaitForExit()
                    RefreshExcelProcesses()
                End If
            End If
        Catch ex As Exception
            HandleError(ex.Message)
        End Try
    End Sub

    Private Sub RefreshExcelProcesses(Optional ActivateSingle As Boolean = True)
        Try
            ' Both are reset here because LoadExcelProcesses only increments and appends.
            Me.ExcelCount = 0
            Me.ExcelProcesses = New List(Of Process)
            LoadExcelProcesses()
            Me.lblCount.Text = LangResource.GetResValue("EXCELINSTANCEMANAGER_FMMAIN_COUNT", "Count") & ": " & Me.ExcelCount

            ' Callers pass False after closing a hidden instance, so this refresh cannot prompt
            ' about it again.
            If ActivateSingle _
            AndAlso Me.ExcelCount = 1 Then
                ActivateSingleExcelInstance()
            End If
        Catch ex As Exception
            HandleError(ex.Message)
        End Try
    End Sub

    Private Function ActivateSingleExcelInstance() As Boolean
        Dim bIsActivated As Boolean
        Dim bNotifyHidden = False

        Try
            ' With no path, GetObject attaches to a running Excel through COM; if none is running
            ' it throws, and the catch below reports it.
            Dim xlApp = GetObject(, "Excel.Application")

            If xlApp Is Nothing = False Then
                ' A hidden instance is revealed and made interactive; bNotifyHidden drives the
                ' close prompt below.
                If Not xlApp.Visible Then
                    bNotifyHidden = True
                    xlApp.Visible = True
                    xlApp.ScreenUpdating = True
                    xlApp.Interactive = True
                End If

                ' Restores a minimized or maximized window to its normal state.
                xlApp.WindowState = -4143 ' xlNormal
            End If

            xlApp = Nothing
        Catch ex As Exception
            HandleError(ex.Message)
        End Try

        ' Need the user permission to kill processes, too many users seems to treat them all this way
        ' and if they do, they essentially lose all their work!
        If bNotifyHidden _
        AndAlso MsgBox(LangResource.GetResValue("EXCELINSTANCEMANAGER_FMMAIN_CLOSE_HIDDEN_EXCEL", "One hidden instance of Microsoft Office Excel has been detected (now visible). " & vbCrLf & "Would you like to close this instance?"), vbQuestion + vbYesNo + vbMsgBoxSetForeground) = vbYes Then
            Try
                ' This runs only when exactly one Excel was counted, so the first Excel process
                ' found is taken as the one just revealed; if none remains, Kill throws and the
                ' catch reports it.
                Dim p As Process = GetFirstExcelProcess()
                p.Kill()
                p.WaitForExit()
                System.GC.Collect()
                RefreshExcelProcesses(False)
            Catch ex As Exception
                HandleError(ex.Message)
            End Try
        End If

        Return bIsActivated
    End Function

    Private Sub LoadExcelProcesses()
        Dim oProcess As Process

        Me.lstProcesses.Items.Clear()

        Dim oProcesses = Process.GetProcesses()

        For Each oProcess In oProcesses
            ' System and Idle are filtered first, and a process that has already exited also
            ' counts as system here.
            If IsSystemProcess(oProcess) = False Then
                If IsExcelProcess(oProcess) = True Then
                    Me.ExcelCount += 1
                    Me.ExcelProcesses.Add(oProcess)
                    ' A process with no main window shows an empty title here.
                    Me.lstProcesses.Items.Add(oProcess.MainWindowTitle)
                End If
            End If
        Next

        If Me.lstProcesses.Items.Count > 0 Then
            ' The first item is preselected so End Process works without a click; the button is
            ' disabled when the list is empty.
            Me.lstProcesses.SelectedIndex = 0
            Me.btnEndProcess.Enabled = True
        Else
            Me.btnEndProcess.Enabled = False
        End If
    End Sub

    Private Function GetFirstExcelProcess() As Process
        Dim oProcess As Process = Nothing
        Dim oProcesses = Process.GetProcesses()

        For Each p In oProcesses
            If IsSystemProcess(p) = False Then
                If IsExcelProcess(p) = True Then
                    oProcess = p
                    Exit For
                End If
            End If
        Next

        Return oProcess
    End Function

    Private Function IsExcelProcess(ByRef Process As Process) As Boolean
        Dim bFound = False

        Try
            ' Reading MainModule can throw, for example when access is denied, and the empty catch
            ' then treats that process as not Excel. Uppercasing makes "Excel.exe" match as well.
            If IO.Path.GetFileName(Process.MainModule.FileName).ToUpper = "EXCEL.EXE" Then
                bFound = True
            End If
        Catch ex As Exception

        End Try

        Return bFound
    End Function

    Private Function IsSystemProcess(ByRef Process As Process) As Boolean
        Dim bSystem As Boolean = False

        ' ProcessName throws for a process that ended after the list was taken (Mono reads it only
        ' when asked); such a process is skipped like System and Idle.
        Try
            Select Case Process.ProcessName.ToUpper
                Case "SYSTEM"
                    bSystem = True
                Case "IDLE"
                    bSystem = True
            End Select
        Catch ex As Exception
            bSystem = True
        End Try

        Return bSystem
    End Function

    Private Sub HandleError(ByVal Message As String)
        ' Every caught error in this form ends here, shown only as a critical message box.
        MsgBox(Message, vbCritical)
    End Sub
End Class
