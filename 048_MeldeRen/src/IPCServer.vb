Imports System.IO.Pipes
Imports FenlaVan
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge

''' <summary>
''' Runs a named pipe server on a background thread that takes requests from another process,
''' updates ribbon state or starts worker threads, and sends back a reply. EnsureServerStarted
''' builds the pipe once and starts ListenForRequest. That method loops forever: wait for a client,
''' read one request, dispatch on its type, write the reply, then disconnect. The pipe and the
''' started flag are shared static state, and the pipe allows one instance, so clients are served
''' one at a time.
''' </summary>
Class IPCServer
    Private Delegate Function Del1() As String
    ''' <summary>
    ''' One pipe instance is reused for every client; Disconnect at the end of each loop pass lets
    ''' it accept the next one.
    ''' </summary>
    Private Shared _npserver As NamedPipeServerStream
    ''' <summary>
    ''' Set before the thread starts, so later calls with any pipe name leave the existing server
    ''' untouched.
    ''' </summary>
    Private Shared _serverstarted As Boolean = False

    Friend Shared Sub EnsureServerStarted(ByVal pipeName As String)
        If Not _serverstarted Then
            ' One server instance, message transmission, asynchronous option, and 10-byte in and
            ' out buffers.
            _npserver = New NamedPipeServerStream(pipeName, PipeDirection.InOut, 1, PipeTransmissionMode.Message, PipeOptions.Asynchronous, 10, 10)
            _serverstarted = True
            Dim _IPCServerThread As New System.Threading.Thread(AddressOf ListenForRequest)
            _IPCServerThread.Name = "RDAddInSERVERTHREAD"
            _IPCServerThread.IsBackground = True
            _IPCServerThread.Start()
        End If

    End Sub

    Private Shared Sub ListenForRequest()
        Do
            ' Blocks the listener thread until a client connects.
            _npserver.WaitForConnection()

            'This method performs the read and write operations.
            _npserver.WaitForPipeDrain()
            ' Switched to byte mode so Protocol.GetRequest reads the request as a plain stream.
            _npserver.ReadMode = PipeTransmissionMode.Byte
            ' Empty by default, so ExcelFunctionsOK, ExcelFunctionsNotInTemplate and any failed
            ' case write a zero-length reply.
            Dim responseBytes() As Byte = New Byte() {}
            Try
                Dim ipcRequest As FenlaVan.Request = FenlaVan.Protocol.GetRequest(_npserver)
                Select Case ipcRequest.RequestType
                    Case FenlaVan.Request.RequestTypes.StartWizardDataLoad
                        Globals.Ribbons.SIRibbon.chkShowActionPanel.Checked = False
                        Try
                            ' The data load runs on its own background thread, so the reply is
                            ' sent without waiting for the load to finish.
                            Dim ts As New System.Threading.ThreadStart(AddressOf (New RDAIPCClient).StartRDAddInDataLoad)
                            Dim t As New System.Threading.Thread(ts)
                            t.IsBackground = True
                            t.Start()
                            responseBytes = FenlaVan.Protocol.MakeResponseMessage(FenlaVan.Response.ResponseTypes.ExitedOK, " ")
                        Catch ex As Exception
                            Debug.Print(ex.ToString)
                        End Try
                    Case FenlaVan.Request.RequestTypes.EditorGetAllCategories
                        responseBytes = FenlaVan.Protocol.MakeResponseMessage(FenlaVan.Response.ResponseTypes.ExitedOK, " ")
                    Case FenlaVan.Request.RequestTypes.EditorGetSelectedItems
                        responseBytes = FenlaVan.Protocol.MakeResponseMessage(FenlaVan.Response.ResponseTypes.ExitedOK, " ")
                    Case FenlaVan.Request.RequestTypes.SyracuseB2BModeRequest
                        Globals.Ribbons.SIRibbon.ToggleX3ConnectedMode(True)
                        responseBytes = FenlaVan.Protocol.MakeResponseMessage(FenlaVan.Response.ResponseTypes.ExitedOK, " ")
                    Case FenlaVan.Request.RequestTypes.ConnectToX3
                        Globals.Ribbons.SIRibbon.X3RibbonLoaded = True
                        Globals.Ribbons.SIRibbon.btnConnect.Enabled = True
                        Try
                            ' Each ConnectToX3 request replaces ThisAddIn.clientPipe, and
                            ' IsX3Connected runs on a background thread.
                            Globals.ThisAddIn.clientPipe = New X3AddInIPCClient(Globals.ThisAddIn.PipeName)
                            Dim ts As New System.Threading.ThreadStart(AddressOf Globals.ThisAddIn.clientPipe.IsX3Connected)
                            Dim t As New System.Threading.Thread(ts)
                            t.IsBackground = True
                            t.Start()
                            responseBytes = FenlaVan.Protocol.MakeResponseMessage(FenlaVan.Response.ResponseTypes.ExitedOK, " ")
                        Catch ex As Exception
                        End Try
                    Case FenlaVan.Request.RequestTypes.ExcelFunctionsOK
                        Globals.Ribbons.SIRibbon.EnableDisableSaveToX3(True)
                    Case FenlaVan.Request.RequestTypes.ExcelFunctionsNotInTemplate
                        Globals.Ribbons.SIRibbon.EnableDisableSaveToX3(False)
                    Case Else
                        ' Caught just below, so an unknown type gets the empty reply rather than
                        ' ending the loop.
                        Throw New Exception("Unhandled IPC request type " & ipcRequest.RequestType.ToString)
                End Select
            Catch ex As Exception
                'Dont rethrow.   Will cause tests to fail if an exception occurred on the other end.
            End Try

            Try
                _npserver.Write(responseBytes, 0, responseBytes.Length)
                _npserver.WaitForPipeDrain()
            Catch ex As System.IO.IOException
                ' The client closed the pipe before reading the reply.
            End Try
            ' Frees the single instance so WaitForConnection can accept the next client.
            _npserver.Disconnect()
        Loop
    End Sub
End Class
