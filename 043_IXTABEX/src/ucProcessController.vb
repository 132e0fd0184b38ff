''' <summary>
''' A user control that starts an external program from LaunchCommand and Arguments. It shows the
''' program's process id, name and a running indicator, and reports the exit code through
''' ProcessClosed. Start must be called after LaunchCommand is set, either directly or through the
''' Start button. The Process object from Start is shared by Busy, Terminate and the terminate
''' button, and its Exited event is delivered on this control's thread. The left split panel holds
''' the terminate button, and the right panel's window handle is exposed as a shared GUI area.
''' </summary>
Public Class ucProcessController

    Public Event ProcessClosed(ByVal ExitCode As Long)

    Private WithEvents mobjProcess As Process
    Private mstrLaunchCommand As String
    Private mstrArguments As String
    Private mblnTerminateProcessOnClose As Boolean
    Private mlngProcessExitCode As Long
    Private mblnAllowTerminate As Boolean

    ''' <summary>
    ''' Untyped, so it is an Object. Setting it to False hides Panel1 and sets the splitter distance
    ''' to 0, and True sets it to 80.
    ''' </summary>
    Public Property AllowTerminate()
        Get
            AllowTerminate = mblnAllowTerminate
        End Get
        Set(ByVal blnVal)
            mblnAllowTerminate = blnVal
            btnTerminate.Visible = mblnAllowTerminate
            If mblnAllowTerminate Then
                SplitContainer1.Panel1.Show()
                SplitContainer1.SplitterDistance = 80
            Else
                SplitContainer1.Panel1.Hide()
                SplitContainer1.SplitterDistance = 0
            End If
        End Set
    End Property

    Public Property TerminateProcessOnClose() As Boolean
        Get
            TerminateProcessOnClose = mblnTerminateProcessOnClose
        End Get

        Set(ByVal blnVal As Boolean)
            mblnTerminateProcessOnClose = blnVal
        End Set
    End Property

    Public Property LaunchCommand() As String
        Get
            LaunchCommand = mstrLaunchCommand
        End Get

        Set(ByVal strVal As String)
            mstrLaunchCommand = strVal

        End Set
    End Property

    Public Property Arguments() As String
        Get
            Arguments = mstrArguments
        End Get

        Set(ByVal strVal As String)
            mstrArguments = strVal
        End Set
    End Property

    Public Sub Start()

        ' Arguments may be Nothing, but a null or empty command throws before any process is
        ' started.
        If String.IsNullOrEmpty(mstrLaunchCommand) Then
            Throw New Exception("LaunchCommand has not been set")
        End If

        ' Process.Start can return Nothing when no new process is created, and the checks below
        ' then skip all later setup.
        mobjProcess = Process.Start(mstrLaunchCommand, mstrArguments)
        If Not mobjProcess Is Nothing Then
            ' Without EnableRaisingEvents, Exited never fires. SynchronizingObject makes the
            ' handler run on this control's thread.
            mobjProcess.SynchronizingObject = Me
            mobjProcess.EnableRaisingEvents = True
        End If

        Control.CheckForIllegalCrossThreadCalls = False
        Control.CheckForIllegalCrossThreadCalls = False
        Control.CheckForIllegalCrossThreadCalls = False
        Control.CheckForIllegalCrossThreadCalls = False
        ' If the process has already exited by this point, the labels and running indicator are
        ' left unchanged.
        If Not mobjProcess Is Nothing AndAlso Not mobjProcess.HasExited Then
            lblProcessID.Text = mobjProcess.Id
            lblEXEName.Text = mobjProcess.ProcessName
            picExecuting.Visible = True

        End If

    End Sub


    ''' <summary>
    ''' The Panel2 handle is widened to Long. Reading Control.Handle creates the window handle if it
    ''' does not exist yet.
    ''' </summary>
    Public ReadOnly Property SharedGUISpaceHandle() As Long
        Get
            SharedGUISpaceHandle = SplitContainer1.Panel2.Handle
        End Get
    End Property

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Start()
    End Sub

    Public Property ShowStartButton() As Boolean
        Get
            ShowStartButton = btnStart.Visible
        End Get
        Set(ByVal value As Boolean)
            btnStart.Visible = value
        End Set
    End Property

    Public WriteOnly Property ShowSharedGUISpace() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                SplitContainer1.Panel2.Show()
            Else
                SplitContainer1.Panel2.Hide()
            End If
        End Set
    End Property

    Private Sub SplitContainer1_Panel1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles SplitContainer1.Panel1.Paint

    End Sub

    Private Sub mobjProcess_ErrorDataReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs) Handles mobjProcess.ErrorDataReceived

    End Sub

    ''' <summary>
    ''' Runs once for each started process. It stores and shows the exit code, hides the indicator,
    ''' then passes the code to ProcessClosed listeners.
    ''' </summary>
    Private Sub mobjProcess_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles mobjProcess.Exited

        mlngProcessExitCode = mobjProcess.ExitCode

        lblExitCode.Text = mlngProcessExitCode
        picExecuting.Visible = False
        RaiseEvent ProcessClosed(mlngProcessExitCode)

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Does nothing before the first Start or after the process has ended. Kill does not wait, so
    ''' Exited follows later.
    ''' </summary>
    Private Sub btnTerminate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTerminate.Click
        If Not mobjProcess Is Nothing Then
            If Not mobjProcess.HasExited Then
                mobjProcess.Kill()
            End If
        End If
    End Sub

    ''' <summary>
    ''' False before any Start and after the process ends, so callers can use it to guard a restart
    ''' or a kill.
    ''' </summary>
    Public ReadOnly Property Busy() As Boolean
        Get

            If Not mobjProcess Is Nothing Then
                Busy = Not mobjProcess.HasExited
            Else
                Busy = False
            End If

        End Get
    End Property

    ''' <summary>
    ''' Only the display is reset. The Process reference and the stored exit code are kept, so Busy
    ''' is unaffected.
    ''' </summary>
    Public Sub Clear()
        lblProcessID.Text = ""
        lblExitCode.Text = ""
        lblEXEName.Text = ""
        picExecuting.Visible = False
    End Sub

    Public Sub Terminate()

        ' Busy already rules out a Nothing process, so Kill is reached only for a running one.
        If Busy Then
            mobjProcess.Kill()
        End If

    End Sub

End Class
