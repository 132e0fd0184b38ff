' Progress window that mirrors status text and percentage from a Publisher or a ProgressStatus,
' both assigned through write-only properties, into a label and a progress bar. Publisher status
' is marshalled onto the UI thread when needed, while the tracker handlers write to the controls
' directly. Cancel aborts a thread supplied by the caller.
Imports System.Threading
Imports Evdavia.NET.PublishingEngine

Public Class frmProgress
    ''' <summary>
    ''' Used to hand label updates to the UI thread through Invoke.
    ''' </summary>
    Private Delegate Sub UpdateLBLDelegate(ByVal text As String)

    Private WithEvents _publisher As Publisher
    Public WriteOnly Property PublisherObject() As Publisher
        Set(ByVal value As Publisher)
            _publisher = value

            prgMarque.Enabled = True
        End Set
    End Property

    Private WithEvents _statustracker As ProgressStatus
    Public WriteOnly Property StatusTrackerObject() As ProgressStatus
        Set(ByVal value As ProgressStatus)
            _statustracker = value
            ' Assigning a tracker switches the bar to a determinate 0–100 range, matching the
            ' clamp in the Progress handler.
            prgMarque.Style = ProgressBarStyle.Blocks
            prgMarque.Maximum = 100
            prgMarque.Minimum = 0
            prgMarque.Value = 1
        End Set
    End Property

    ''' <summary>
    ''' Set by the caller. Cancel aborts this thread if it is set and otherwise does nothing.
    ''' </summary>
    Public ThreadToKillOnCancel As Thread

    Private Sub UpdateLBL(ByVal text As String)
        lblStatus.Text = text
    End Sub

    Private Sub _publisher_Status(ByVal Value As String) Handles _publisher.Status
        If lblStatus.InvokeRequired Then
            lblStatus.Invoke(New UpdateLBLDelegate(AddressOf UpdateLBL), Value)
        Else
            lblStatus.Text = Value
        End If

        ' Processes pending window messages, such as repaints, before the handler returns.
        Application.DoEvents()
    End Sub

    Private Sub _statustracker_Progress(ByVal Prog As Double) Handles _statustracker.Progress
        ' Values above 100 are capped at the bar's Maximum. For example, 130.5 becomes 100, and
        ' 42.7 is converted to the integer 43.
        prgMarque.Value = IIf(Prog > 100, 100, Prog)
        Me.BringToFront()
        Application.DoEvents()
    End Sub

    Private Sub _statustracker_Status(ByVal Stat As String) Handles _statustracker.Status
        lblStatus.Text = Stat
        Me.BringToFront()
        Application.DoEvents()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            If Not Me.ThreadToKillOnCancel Is Nothing Then
                ' Abort raises ThreadAbortException inside the target thread. Any exception here
                ' goes to AppErrorHandler2 instead of escaping the click.
                Me.ThreadToKillOnCancel.Abort()
            End If
        Catch ex As Exception
            AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_FRMPROGRESS_BTNCANCEL_CLICK", "Error occurred"))
        End Try
    End Sub

    Private Sub frmProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnCancel.Text = GetResValue("CANCEL_FRMPROGRESS", "Cancel")
    End Sub
End Class
