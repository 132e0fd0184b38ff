''' <summary>
''' Runs queued programs one after another in its ProcessController: each starts when the one
''' before it has closed. Its own close handler is joined at the first AddProcess, after the
''' hosting ucProcessQueue's, so a queue the host clears on a failed program starts nothing more.
''' </summary>
Public Class ALProcessQueue
    Public Event ProcessAdded(ByVal Name As String, ByVal Key As String)
    Public Event ProcessStarted(ByVal Name As String, ByVal Key As String)

    Public ReadOnly ProcessController As New ucProcessController
    Public LastProcessExitCode As Long
    Public ProcessFailed As Boolean

    Private mqueProcesses As New Queue(Of String())
    Private mblnListening As Boolean
    Private mblnRunning As Boolean

    Public Sub AddProcess(ByVal Name As String, ByVal Key As String, ByVal LaunchCommand As String, Optional ByVal Arguments As String = "")
        If Not mblnListening Then
            AddHandler ProcessController.ProcessClosed, AddressOf ProcessController_ProcessClosed
            mblnListening = True
        End If
        SyncLock mqueProcesses
            mqueProcesses.Enqueue(New String() {Name, Key, LaunchCommand, Arguments})
        End SyncLock
        RaiseEvent ProcessAdded(Name, Key)
        If Not mblnRunning Then StartNext()
    End Sub

    ''' <summary>
    ''' Drops the programs still waiting and stops the running one.
    ''' </summary>
    Public Sub ClearQueue()
        SyncLock mqueProcesses
            mqueProcesses.Clear()
        End SyncLock
        ProcessController.Terminate()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            SyncLock mqueProcesses
                Return mqueProcesses.Count
            End SyncLock
        End Get
    End Property

    Private Sub StartNext()
        Dim astrNext() As String = Nothing
        SyncLock mqueProcesses
            If mqueProcesses.Count > 0 Then astrNext = mqueProcesses.Dequeue()
        End SyncLock
        mblnRunning = astrNext IsNot Nothing
        If Not mblnRunning Then Exit Sub
        ProcessController.LaunchCommand = astrNext(2)
        ProcessController.Arguments = astrNext(3)
        RaiseEvent ProcessStarted(astrNext(0), astrNext(1))
        ProcessController.Start()
    End Sub

    Private Sub ProcessController_ProcessClosed(ByVal ExitCode As Long)
        StartNext()
    End Sub
End Class
