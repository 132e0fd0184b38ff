' A user control that lists queued processes and reacts to the queue's and its process
' controller's events. ProcessQueue must be set first: it wires the queue's events, takes the
' queue's controller and puts that controller in the detail panel, so AllowTerminateSteps works
' only after it. The list holds one item per added process, named by its key, and the running one
' is shown in blue. The Terminate button, TerminateBatch, or a nonzero exit code when
' ClearQueueOnProcessError is True clears both queue and list and raises Terminated.
Imports RALVORIX
Public Class ucProcessQueue
    Public Event Terminated()
    Public Property AllowTerminate
        Get
            Return mblnAllowTerminate
        End Get
        Set(ByVal value)
            mblnAllowTerminate = value
            ' Showing or hiding the panel along with the button keeps the terminate area only on
            ' screen when terminating is allowed.
            btnTerminate.Visible = mblnAllowTerminate
            If mblnAllowTerminate Then
                SplitContainer2.Panel2.Show()
            Else
                SplitContainer2.Panel2.Hide()
            End If

        End Set
    End Property
    Public Property AllowTerminateSteps()
        Get
            Return objProcessController.AllowTerminate
        End Get
        Set(ByVal value)
            objProcessController.AllowTerminate = value
        End Set
    End Property

    Public Property ClearQueueOnProcessError As Boolean
        Get
            Return mblnClearQueOnErrorredProcess
        End Get
        Set(ByVal value As Boolean)
            mblnClearQueOnErrorredProcess = value
        End Set
    End Property

    Public Property ShowProcessDetails
        Get
            Return Not SplitContainer1.Panel2Collapsed
        End Get
        Set(ByVal value)
            ' The untyped value is converted with CBool, so a value that can't be converted throws
            ' here.
            SplitContainer1.Panel2Collapsed = Not CBool(value)
        End Set
    End Property

    Public Property ProcessQueue() As ALProcessQueue
        Get
            Return mobjProcessQueue
        End Get
        Set(ByVal value As ALProcessQueue)
            mobjProcessQueue = value
            ' The value can't be Nothing here, since its controller is read. Assigning the
            ' WithEvents field hooks ProcessClosed to this control.
            objProcessController = value.ProcessController
            SplitContainer1.Panel2.Controls.Add(value.ProcessController)
        End Set
    End Property


#Region " Private Properties and Methods "
    Private WithEvents objProcessController As ucProcessController
    Private WithEvents mobjProcessQueue As ALProcessQueue
    Private mblnAllowTerminate As Boolean
    Private mblnClearQueOnErrorredProcess As Boolean

    Private Sub mobjProcessQueue_ProcessAdded(ByVal Name As String, ByVal Key As String) Handles mobjProcessQueue.ProcessAdded
        ' The key becomes the item's name, which the lookup in ProcessStarted uses.
        lstObjects.Items.Add(Key, Name, "").EnsureVisible()
    End Sub

    Private Sub mobjProcessQueue_ProcessStarted(ByVal Name As String, ByVal Key As String) Handles mobjProcessQueue.ProcessStarted
        Dim objItem As ListViewItem = lstObjects.Items.Item(Key)
        If objItem IsNot Nothing Then
            ' Every row is reset to black first, so only the started process stays blue.
            For Each objRow As ListViewItem In lstObjects.Items
                objRow.ForeColor = Color.Black
            Next
            objItem.EnsureVisible()
            objItem.ForeColor = Color.Blue
        End If

        picExecuting.Visible = True
    End Sub

#End Region

    Private Sub btnTerminate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTerminate.Click
        TerminateBatch()
    End Sub

    Public Sub TerminateBatch()
        picExecuting.Visible = False
        mobjProcessQueue.ClearQueue()
        lstObjects.Items.Clear()
        RaiseEvent Terminated()
    End Sub

    Private Sub objProcessController_ProcessClosed(ExitCode As Long) Handles objProcessController.ProcessClosed
        mobjProcessQueue.LastProcessExitCode = ExitCode
        ' Any nonzero code, such as 1 or -1, marks the process as failed.
        mobjProcessQueue.ProcessFailed = ExitCode <> 0

        If ExitCode <> 0 AndAlso mblnClearQueOnErrorredProcess Then
            picExecuting.Visible = False
            mobjProcessQueue.ClearQueue()
            lstObjects.Items.Clear()
            RaiseEvent Terminated()
        End If

    End Sub

End Class
