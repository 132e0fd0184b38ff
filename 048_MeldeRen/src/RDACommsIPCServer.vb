' Runs a named-pipe server inside the host process so another process can ask it to reload an
' Excel add-in, open the wizard, list layouts or generate a layout. EnsureServerStarted creates
' the pipe once and starts a background thread that loops in ListenForRequest: it waits for a
' client, reads one request through Protocol, builds one response, writes it, then disconnects and
' waits again. Reload, wizard and generate requests are handed to new threads so the success reply
' goes back without waiting for that work. Shared fields carry state between the listener and
' those threads, such as the configuration name stored on reload and returned later.
Imports System.Threading
Imports System.IO.Pipes
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge

Friend Class RDACommsIPCServer

#Region "Declarations"
  ''' <summary>
  ''' Single pipe instance (max instances 1), so only one client is served at a time.
  ''' </summary>
  Private Shared _npserver As NamedPipeServerStream
  ''' <summary>
  ''' Set before the listener thread starts, so later calls return without creating a second pipe or
  ''' thread.
  ''' </summary>
  Private Shared _serverstarted As Boolean = False
  ''' <summary>
  ''' Written by a ReloadRDAddIn request and read back by GetRDAddInObjectFormsOnWorkbook; empty
  ''' until the first reload request arrives.
  ''' </summary>
  Private Shared _reloadrdadddin_confignametoactivate As String = ""

  ''' <summary>
  ''' Joins layout names into one reply string; the client has to split on this same token.
  ''' </summary>
  Private Const CONST_LIST_DELIMITER As String = "^%&LISTDELIMITER&%^"

  Private Shared GotLayoutListResult As Boolean = False
  Private Shared result As String = ""

#End Region

  Private Delegate Function Del1() As Boolean
  Private Delegate Sub ParameterStringReturnsVoidDelegate(layoutName As String)
  Private Delegate Function ParameterlessReturnsStringListDelegate() As System.Collections.Generic.List(Of String)

#Region "Startup"
  Friend Shared Sub EnsureServerStarted()
    If _serverstarted Then Exit Sub
    ' The pipe name is a fixed prefix followed by the current process id, so a client must know
    ' the host's process id to connect. For process 4120 the name ends in "_4120".
    _npserver = New NamedPipeServerStream("RDASERVER_21FB708B-EC56-479F-AEA7-987172B53542_" & System.Diagnostics.Process.GetCurrentProcess().Id(), PipeDirection.InOut, 1, PipeTransmissionMode.Message, PipeOptions.Asynchronous, 10, 10)

    _serverstarted = True

    Dim trd As New System.Threading.Thread(New ThreadStart(AddressOf ListenForRequest))
    trd.Name = "RDSERVERTHREAD"
    ' Background thread, so it does not keep the process alive at shutdown.
    trd.IsBackground = True
    trd.Start()
  End Sub

  Private Shared Sub ListenForRequest()
    Try
      Do
      _npserver.WaitForConnection()
      _npserver.WaitForPipeDrain()

      ' Switches to byte read mode before Protocol.GetRequest reads the request from the pipe.
      _npserver.ReadMode = PipeTransmissionMode.Byte
      ' Every path below replaces this with either a reply or an error reply.
      Dim message As Byte() = {}

      Try
        Dim ipcRequest As Request = Protocol.GetRequest(_npserver)


        Select Case ipcRequest.RequestType
          Case Request.RequestTypes.ReloadRDAddIn
            _reloadrdadddin_confignametoactivate = ipcRequest.Data

            Dim workerThread As New System.Threading.Thread(New ThreadStart(AddressOf BeginReloadAddIn))
            workerThread.Start()
            ' Sent as soon as the worker starts, so it does not say whether the reload succeeded.
            message = Protocol.MakeResponseMessage(Response.ResponseTypes.SuccessReply, " ")
          Case Request.RequestTypes.GetRDAddInObjectFormsOnWorkbook
            ' Returns the stored configuration name, or a single space when none is stored.
            message = Protocol.MakeResponseMessage(Response.ResponseTypes.SuccessReply, If(String.IsNullOrEmpty(_reloadrdadddin_confignametoactivate), " ", _reloadrdadddin_confignametoactivate))
          Case Request.RequestTypes.LaunchWizard
            Dim workerThread As New System.Threading.Thread(New ThreadStart(AddressOf BeginLaunchWizard))
            workerThread.SetApartmentState(ApartmentState.STA)
            workerThread.Start()
            message = Protocol.MakeResponseMessage(Response.ResponseTypes.SuccessReply, " ")
          Case Request.RequestTypes.GetListOfLayout
            Dim layoutList As List(Of String) = Nothing
            ' Unlike the other cases, this waits for the result because it goes into the reply. A
            ' Nothing result becomes an empty list, which joins to an empty string. ["A","B"]
            ' becomes "A^%&LISTDELIMITER&%^B".
            layoutList = ThisAddIn.Invoke(New ParameterlessReturnsStringListDelegate(AddressOf GetLayoutList2))

            If (layoutList Is Nothing) Then
              layoutList = New List(Of String)
            End If
            result = String.Join(CONST_LIST_DELIMITER, layoutList)

            message = Protocol.MakeResponseMessage(Response.ResponseTypes.SuccessReply, result)

          Case Request.RequestTypes.GenerateReportLayout
            ' The lambda captures ipcRequest.Data, so the layout name reaches the worker without a
            ' shared field.
            Dim workerThread As New System.Threading.Thread(Sub() BeginGenerateLayout(ipcRequest.Data))
            workerThread.SetApartmentState(ApartmentState.STA)
            workerThread.Start()
            message = Protocol.MakeResponseMessage(Response.ResponseTypes.SuccessReply, " ")

          Case Else
            Throw New Exception("Unhandled IPC request type " & ipcRequest.RequestType.ToString)
        End Select
      Catch ex As Exception
        ' Any failure while reading or handling the request goes back to the client as an Error
        ' reply carrying the exception message, and the loop keeps running.
        message = Protocol.MakeResponseMessage(Response.ResponseTypes.Error, ex.Message())
      End Try

      Try
        _npserver.Write(message, 0, message.Length)

        ' Waiting for the drain lets the client read the reply before Disconnect closes the
        ' connection.
        _npserver.WaitForPipeDrain()
      Catch ex As System.IO.IOException
        ' The client closed the pipe before reading the reply.
      End Try
      ' Frees the single instance so WaitForConnection can accept the next client.
      _npserver.Disconnect()

      'Wait for the next request
      Loop
    Catch e As ThreadAbortException
      'Server stopped
    End Try

  End Sub

  ''' <summary>
  ''' Waits one second, then queues LaunchWizardForLoad on the add-in's Dispatcher without waiting
  ''' for it to run.
  ''' </summary>
  Private Shared Function BeginLaunchWizard() As Boolean

    System.Threading.Thread.Sleep(1000)


    Globals.ThisAddIn.Dispatcher.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf LaunchWizardForLoad))

  End Function

  ''' <summary>
  ''' Queues GenerateLayout with the layout name on the Dispatcher and returns at once.
  ''' </summary>
  Private Shared Function BeginGenerateLayout(layoutName As String) As Boolean
    Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterStringReturnsVoidDelegate(AddressOf GenerateLayout), layoutName)
  End Function

  ''' <summary>
  ''' Builds the same joined string as the GetListOfLayout case but only stores it in result. Errors
  ''' go to AppErrorHandler, and an empty list is used in their place.
  ''' </summary>
  Private Shared Function BeginGetListOfLayouts() As Boolean
    System.Threading.Thread.Sleep(1000)
    Dim layoutList As List(Of String) = Nothing
    Try
      layoutList = ThisAddIn.Invoke(New ParameterlessReturnsStringListDelegate(AddressOf GetLayoutList))
    Catch ex As Exception
      AppErrorHandler(ex.Message)
    End Try

    If (layoutList Is Nothing) Then
      layoutList = New List(Of String)
    End If
    result = String.Join(CONST_LIST_DELIMITER, layoutList)

  End Function

  Private Shared Function BeginReloadAddIn() As Boolean
    ThisAddIn.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf ReloadAddIn))
  End Function

#End Region

  ''' <summary>
  ''' Looks the add-in up by name in Excel's 1-based AddIns collection and toggles Installed off,
  ''' then on. Nothing happens when the name is not found.
  ''' </summary>
  Private Shared Function ReloadAddIn() As Boolean

    Dim mgoAddIn As Integer = -1

    For addInIndex As Integer = 1 To Globals.ThisAddIn.Application.AddIns.Count Step 1
      If Globals.ThisAddIn.Application.AddIns(addInIndex).Name = "ValmeVex.ExcelFunctions2.xll" Then
        mgoAddIn = addInIndex
        Exit For
      End If
    Next

    ' Unload the report generator 2.0 add-in if it's in the list
    If mgoAddIn <> -1 Then
      Globals.ThisAddIn.Application.AddIns(mgoAddIn).Installed = False

      ' Load the report generator 2.0 add-in again
      Globals.ThisAddIn.Application.AddIns(mgoAddIn).Installed = True
    End If


  End Function


End Class
