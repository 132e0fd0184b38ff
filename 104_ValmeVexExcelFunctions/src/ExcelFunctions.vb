Imports ValmeVex.Data
Imports ValmeVex.DataWidgets.ReportingTrees
Imports ValmeVex.Diagnostics
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports ExcelDna.Integration
Imports System.Drawing
Imports System.IO.Pipes
Imports ValmeVex.ExcelFunctions.RDAtoRDBridge
Imports System.Security.Principal
Imports System.Web
Imports ValmeVex.DATA.SELECTQueryEngine
Imports System.Xml.Serialization
Imports ValmeVex.Data.MemoryDB
Imports System.Collections.Concurrent
Imports System.Runtime.CompilerServices
Imports ValmeVex.Data.MemoryDB.LINQQueryEngine
Imports ValmeVex.Data.Report
Imports ValmeVex.Data.Report.IMDBReporting

''' <summary>
''' Recognises workbooks from the 5.5, 5.6 and 6.0 accounting releases by the solution ID stored in
''' a workbook name.
''' </summary>
Module modPreBICoreRaltaza
    Private Const SOLUTION_ID_NAMEDRANGE As String = "SV_SOLUTION_ID"
    ''' <summary>
    ''' These IDs are compared as text, so the named range must hold exactly "31", "32" or "36".
    ''' </summary>
    Public Const SAGE_RALTAZA_BI_SOLUTION_55_ID = 31L
    Public Const SAGE_RALTAZA_BI_SOLUTION_56_ID = 32L
    Public Const SAGE_RALTAZA_BI_SOLUTION_60_ID = 36L

    ''' <summary>
    ''' Returns False when the SV_SOLUTION_ID name is missing or empty, or holds any other ID.
    ''' </summary>
    Friend Function IsPreBICoreRaltaza(workbook As Object) As Boolean
        Dim isBW = False
        'if dna version is running we are going to look at the named range SV_SOLUTION_ID that comes from the addin itself or from cache.
        'if the solution id is 31( the ID for 5.5) then we can safely assume that this is an Raltaza workbook and it is part of a structured solution.
        'we can then conclude that if the SV_SOLUTION_ID is not available then it is an active workbook

        If ExcelUtilities.DoesNameExistInWorkbook(SOLUTION_ID_NAMEDRANGE, workbook) Then
            Dim solutionID = ""
            solutionID = ExcelUtilities.NamedRangeToString(workbook.Names.Item(SOLUTION_ID_NAMEDRANGE).Value)
            If Not String.IsNullOrEmpty(solutionID) Then
                ' CStr(31L) gives "31", so a value with spaces or a decimal form such as "31.0"
                ' does not match.
                If solutionID = CStr(SAGE_RALTAZA_BI_SOLUTION_55_ID) OrElse solutionID = CStr(SAGE_RALTAZA_BI_SOLUTION_56_ID) OrElse solutionID = CStr(SAGE_RALTAZA_BI_SOLUTION_60_ID) Then
                    isBW = True
                End If
            End If
        End If
        Return (isBW)
    End Function
    ''' <summary>
    ''' Checks the registry settings on what drive the shared data folder is installed at
    ''' </summary>
    ''' <param name="ThrowErrorIfNotFound"></param>
    ''' <returns>path to the raltaza shared data folder</returns>
    ''' <remarks></remarks>
    Friend Function GetRaltazaSharedDataLocation(ThrowErrorIfNotFound As Boolean) As String
        'try to get value from registry under raltaza 5.5 and earlier versions
        Dim SharedData As String
        SharedData = ""
        Try
            'Get the registry value for pre-x3 products (raltaza and 32-bit systems)
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\RALTAZA International, Inc.\RALTAZA\Configuration")
            If regkey IsNot Nothing Then
                SharedData = regkey.GetValue("SharedData")
            End If
            SharedData = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\RALTAZA International, Inc.\RALTAZA\Configuration", "SharedData", ""))
        Catch ex As Exception
            ' Any registry failure is rethrown as a localized message carrying the original
            ' message text, whatever the flag says.
            Throw New Exception(StringResourceTable.GetStringByResourceID("UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_SHARED_FOLDER", ex.Message))
        End Try
        If SharedData = "" Then
            If ThrowErrorIfNotFound Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("RALTAZA_SHARED_DATA_REG_NOT_EXISTS"))
            End If
        Else
            ' The string comparison is true for any non-blank value, so a whitespace-only value is
            ' not wrapped and then fails the Directory.Exists check.
            If Trim(SharedData) > "" Then
                SharedData = IOUtilities.WrapPath(SharedData)
            End If
            ' When the flag is False, a path to a missing folder is still returned, not "".
            If Not IO.Directory.Exists(SharedData) Then
                If ThrowErrorIfNotFound Then
                    Throw New Exception(StringResourceTable.GetStringByResourceID("RALTAZA_SHARED_DATA_FOLDER_NOT_EXISTS", SharedData))
                End If
            End If
        End If
        ' The result is trimmed, and it is wrapped only when something is left after trimming.
        GetRaltazaSharedDataLocation = Trim(SharedData)
        If GetRaltazaSharedDataLocation > "" Then
            GetRaltazaSharedDataLocation = IOUtilities.WrapPath(GetRaltazaSharedDataLocation)
        End If
    End Function
End Module


''' <summary>
''' Named-pipe server that answers the report designer, one client at a time, within this Excel
''' process.
''' </summary>
Class IPCServer
    Private Shared _npserver As NamedPipeServerStream
    Private Shared _serverstarted As Boolean = False
    Private Delegate Function Del1() As String
    Private Delegate Function Del2(arg As String) As String
    Private Shared _memdb As Database


    ''' <summary>
    ''' Must be set before an ExecuteIMDBXMLQuery request arrives, since queries run against _memdb.
    ''' </summary>
    Friend Shared Sub SetMemDB(memdb As Database)
        _memdb = memdb
    End Sub


    ''' <summary>
    ''' Only the first call creates the pipe and the listener thread; later calls do nothing.
    ''' </summary>
    Friend Shared Sub EnsureServerStarted()
        If Not _serverstarted Then
            ' The process ID at the end gives each Excel process its own pipe name, and
            ' maxNumberOfServerInstances 1 allows one server per name.
            _npserver = New NamedPipeServerStream("RDASERVER_17e133d4-4395-4a13-9435-b6b5b1af061d_" & CStr(Process.GetCurrentProcess.Id), PipeDirection.InOut, 1, PipeTransmissionMode.Message, PipeOptions.Asynchronous, 10, 10)
            _serverstarted = True
            Dim listenthread As New Thread(AddressOf ListenForRequest)
            listenthread.Name = "RDASERVERTHREAD"
            ' A background thread does not keep Excel's process alive at shutdown.
            listenthread.IsBackground = True
            listenthread.Start()
        End If
    End Sub


    Private Delegate Sub ParameterlessReturnsVoidDelegate()
    Private Delegate Sub ParameterStringReturnsVoidDelegate(str As String)

    Private Shared Sub ShowRDATaskPane()
        ThisAddIn.mnu_ShowTaskPane2()
    End Sub

    Private Shared Sub AddNewAccounts()
        If ThisAddIn.CurrentWorkbookIsValidForSageExcelFunctions Then
            If ThisAddIn.GetCurrentRDANewAccountsFormulas().Count > 0 Then
                ThisAddIn.AddNewAccountsInCurrentWorkBook()
            End If
        End If
    End Sub

    Private Shared Sub StartRDAddInDataLoad()
        ThisAddIn.StartManualDataLoad()
    End Sub

    ''' <summary>
    ''' Fetches layouts through another pipe client, so it runs off the server thread; a timeout is
    ''' turned into the add-in's bridge time-out error.
    ''' </summary>
    Private Shared Sub ClearAndUpdateLayoutsList()
        ThisAddIn.ClearLayoutsList()
        Dim c As New RDIPCClient()
        Dim result As New List(Of String)
        result = c.GetListOfLayouts
        If c.Error IsNot Nothing Then
            If TypeOf (c.Error) Is System.TimeoutException Then
                Throw ThisAddIn.GetRDBridgeTimeOutError
            End If
            Throw c.Error
        End If
        For Each l As String In result
            AddLayoutsListItem(l)
        Next
    End Sub

    Private Shared Sub AddLayoutsListItem(strItem As String)
        ThisAddIn.AddLayoutsListItem(strItem)
    End Sub

    ''' <summary>
    ''' Each pass serves one request: wait, read, dispatch, reply, disconnect, then loop back to
    ''' wait for the next client.
    ''' </summary>
    Private Shared Sub ListenForRequest()
        Do
            Call _npserver.WaitForConnection()
            Call _npserver.WaitForPipeDrain()
            ' The request is read as a byte stream because the client sends its length ahead of the
            ' text.
            _npserver.ReadMode = PipeTransmissionMode.Byte
            Dim responseMsg As Byte() = New Byte(-1) {}
            Try
                'we are reading a string but we do not know its length. so make the client send the byte size of the upcoming string.
                Dim req As Request = RDAtoRDBridge.Protocol.GetRequest(_npserver)
                Select Case req.RequestType
                    Case RDAtoRDBridge.Request.RequestTypes.ExecuteXMLQuery
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, ExecuteIMDBXMLQueryRequestAndGetSerializedResultSet(req.Data))
                    Case RDAtoRDBridge.Request.RequestTypes.ShowTaskPane
                        ' Work that touches the workbook or the task pane goes through
                        ' ThisAddIn.Invoke/Invoke2, not straight from this pipe thread.
                        ThisAddIn.Invoke(New MethodInvoker(AddressOf ShowRDATaskPane))
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, " ")
                    Case RDAtoRDBridge.Request.RequestTypes.GetConfigFileText
                        ' The config file is read on the pipe thread, and resource ID templates are
                        ' replaced with localized text before sending.
                        Dim ConfigXML As String = IO.File.ReadAllText(ThisAddIn.CurrentWorkbookRDAConfigFilePath)
                        ConfigXML = IntegratedStringResourceTable.ReplaceTemplateStringResourceID(ConfigXML)
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, ConfigXML)
                    Case RDAtoRDBridge.Request.RequestTypes.GetAccountsForLink
                        Dim res As String = CStr(ThisAddIn.Invoke2(New Del2(AddressOf GetAccountsForLink), req.Data))
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, res)
                    Case RDAtoRDBridge.Request.RequestTypes.GetMaxSizeInBytesForAllAccountsLink
                        Dim res As String = CStr(ThisAddIn.Invoke2(New Del2(AddressOf GetMaxSizeInBytesForAllAccountsLink), " "))
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, res)
                    Case RDAtoRDBridge.Request.RequestTypes.StartRDAddInDataLoad
                        ThisAddIn.Invoke(New MethodInvoker(AddressOf StartRDAddInDataLoad))
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, " ")
                    Case RDAtoRDBridge.Request.RequestTypes.TurnOnAutoDataLoad
                        ThisAddIn.AutoLoadData = True
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, " ")
                    Case RDAtoRDBridge.Request.RequestTypes.TurnOffAutoDataLoad
                        ThisAddIn.AutoLoadData = False
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, " ")
                    Case RDAtoRDBridge.Request.RequestTypes.GetAccountsForAttribute
                        Dim res As String = CStr(ThisAddIn.Invoke2(New Del2(AddressOf GetAccountsForAttribute), req.Data))
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, res)
                    Case RDAtoRDBridge.Request.RequestTypes.UpdateLayoutsList
                        ' The client gets OK before the layouts are fetched, so errors raised while
                        ' updating the list never reach this client.
                        Dim clt As New Thread(AddressOf BeginUpdateListOfLayouts)
                        clt.SetApartmentState(ApartmentState.STA)
                        clt.Start()
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, " ")
                    Case RDAtoRDBridge.Request.RequestTypes.AddNewAccounts
                        ThisAddIn.Invoke(New MethodInvoker(AddressOf AddNewAccounts))
                        responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, " ")
                    Case Else
                        Throw New Exception("Unhandled IPC request type " & req.RequestType.ToString())
                End Select
            Catch ex As Exception
                responseMsg = RDAtoRDBridge.Protocol.MakeResponseMessage(Response.ResponseTypes.FAIL, ex.Message)
            End Try
            Try
                _npserver.Write(responseMsg, 0, responseMsg.Length)
                Call _npserver.WaitForPipeDrain()
            Catch ex As System.IO.IOException
                ' The client closed the pipe before reading the reply.
            End Try
            _npserver.Disconnect()
        Loop
    End Sub

    Private Shared Sub BeginUpdateListOfLayouts()
        ThisAddIn.Invoke(New MethodInvoker(AddressOf ClearAndUpdateLayoutsList))
    End Sub

    ''' <summary>
    ''' Deserializes the XML into a ConfigQuery and returns the result set serialized back to XML.
    ''' </summary>
    Private Shared Function ExecuteIMDBXMLQueryRequestAndGetSerializedResultSet(xmlQuery As String) As String
        'RDS Where clauses are not allowed when we execute the XMLQuery using this function
        Dim xmlser As New XmlSerializer(GetType(ValmeVex.ExcelFunctions.Configuration.ConfigQuery))
        Dim str As New System.IO.StringReader(xmlQuery)
        Return Serializer.SerializeResultSetToXML(XMLSELECTQueryProcessor.Execute(xmlser.Deserialize(str), _memdb, Nothing, Nothing))
    End Function


    ''' <summary>
    ''' Layout: number, description, company, then attribute name/value pairs, e.g. two attributes
    ''' give 3 + 2*2 = 7 entries.
    ''' </summary>
    Private Shared Function GetAccountDetailsArray(acc As Account) As String()
        Dim det As New List(Of String)
        det.Add(acc.AccountNumber)
        det.Add(acc.AccountDescription)
        det.Add(acc.Company)
        If acc.Attributes IsNot Nothing Then
            For Each k As String In acc.Attributes.Keys
                det.Add(k)
                det.Add(acc.Attributes(k))
            Next
        End If
        Return det.ToArray
    End Function

    ''' <summary>
    ''' Callback for GLLinkExpression.Evaluate; the matches are appended to accountsList and the
    ''' Double result is always 0.
    ''' </summary>
    Private Shared Function AccumAccounts(ByRef accountsList As List(Of String()), linkOperand As GLLinkOperand) As Double
        accountsList.AddRange(FinancialReportingBase.GetMatchingAccounts(linkOperand, "", Nothing, Nothing).Values.Select(Function(acc As Account) GetAccountDetailsArray(acc)))
        Return 0
    End Function

    ''' <summary>
    ''' paramString holds the link text and an optional maximum count; a missing, empty, unparsable
    ''' or non-positive count returns every match.
    ''' </summary>
    Private Shared Function GetAccountsForLink(paramString As String, Optional ReturnSizeOnly As Boolean = False) As String
        Dim res As List(Of String())
        Dim [paramarray] As String() = RDAtoRDBridge.Request.GetParamsFromString(paramString)
        Dim resstr As String = ""
        res = New List(Of String())
        Dim gllinkstring As String = ""
        Dim maxresultscount As Integer = -1
        If [paramarray] IsNot Nothing AndAlso [paramarray].Length > 0 Then
            gllinkstring = [paramarray](0)
            If [paramarray].Length > 1 Then
                Dim resultscount As String = CStr([paramarray](1))
                If Not String.IsNullOrEmpty(resultscount) Then
                    If Not Integer.TryParse(resultscount, maxresultscount) Then
                        maxresultscount = -1
                    End If
                End If
            End If
        End If
        Dim linkexpression As New GLLinkExpression(gllinkstring)
        linkexpression.Evaluate(Function(operand As GLLinkOperand) AccumAccounts(res, operand))
        'do not return more than maxresultscount results from the result set because process the link expression uses Parallel.For and will queue up
        'all the matches which could be a big number. in this very large account set scenario if a user was to press expand all then the system
        'would returning all the matches which might be hundreds of thousands when in fact the user only can see about 200 accounts at a time in the expand all.
        'this is a vast performance improvement and is not noticeable for the case where the number of accounts is small.
        'example when we evaluate the "?" link and expand all because automatic expand is implemeted, we will only get the 200 matching accounts.
        'when we press expand all, example the ~ account and there are 150,000 accounts then we will get about a 1000 because that is all thta can fit into the excel sheet
        Dim resulttoProcess As List(Of String())
        ' Example: max 200 with 150,000 matches keeps the first 200; max 200 with 50 matches keeps
        ' all 50.
        If maxresultscount > 0 Then
            Dim currentcount As Integer = res.Count
            resulttoProcess = New List(Of String())
            For i As Integer = 1 To maxresultscount
                If i > currentcount Then
                    Exit For
                End If

                resulttoProcess.Add(res(i - 1))
            Next
        Else
            resulttoProcess = res
        End If
        Dim txtwtr As IO.TextWriter
        Dim xmlser As XmlSerializer = New XmlSerializer(GetType(List(Of String())))
        Dim tempfilename As String
        Dim tempfilenotdeleted As Boolean = False

        If ReturnSizeOnly Then
            Try
                tempfilename = IO.Path.GetTempFileName
                txtwtr = New IO.StreamWriter(tempfilename)
                xmlser.Serialize(txtwtr, resulttoProcess)
                txtwtr.Close()
                ' The temp file's length is the byte size of the XML as StreamWriter writes it, in
                ' UTF-8 by default.
                resstr = CStr((FileIO.FileSystem.GetFileInfo(tempfilename)).Length)
                IO.File.Delete(tempfilename)
            Catch ex As Exception
            Finally
                tempfilenotdeleted = True
            End Try
        End If

        If Not ReturnSizeOnly OrElse (ReturnSizeOnly AndAlso Not tempfilenotdeleted) Then
            txtwtr = New IO.StringWriter
            xmlser.Serialize(txtwtr, resulttoProcess)
            resstr = txtwtr.ToString
            txtwtr.Close()
            If ReturnSizeOnly Then
                resstr = CStr(Encoding.UTF8.GetByteCount(resstr))
            End If
        End If
        Return resstr

    End Function

    Private Shared Function AccumAccountsForAttribute(ByRef accountsList As List(Of String()), linkOperand As GLLinkOperand, attributeName As String, attributeValue As String) As Double
        accountsList.AddRange(FinancialReportingBase.GetMatchingAccounts(linkOperand, "", Nothing, New Object() {attributeName, attributeValue}).Values.Select(Function(acc As Account) GetAccountDetailsArray(acc)))
        Return 0
    End Function
    ''' <summary>
    ''' paramString holds the attribute name, the attribute value and an optional maximum count; the
    ''' "*" link covers all accounts.
    ''' </summary>
    Private Shared Function GetAccountsForAttribute(paramString As String) As String
        Dim [paramarray] As String() = RDAtoRDBridge.Request.GetParamsFromString(paramString)
        Dim res As New List(Of String())
        Dim attributeName As String = ""
        Dim attributeValue As String = ""
        Dim maxresultscount As Integer = -1
        If [paramarray] IsNot Nothing AndAlso [paramarray].Length > 0 Then
            attributeName = [paramarray](0)
            attributeValue = [paramarray](1)
            If [paramarray].Length > 2 Then
                Dim resultscount As String = CStr([paramarray](2))
                If Not String.IsNullOrEmpty(resultscount) Then
                    If Not Integer.TryParse(resultscount, maxresultscount) Then
                        maxresultscount = -1
                    End If
                End If
            End If
        End If
        Dim linkexpression As New GLLinkExpression("*")
        linkexpression.Evaluate(Function(operand As GLLinkOperand) AccumAccountsForAttribute(res, operand, attributeName, attributeValue))
        'do not return more than maxresultscount results from the result set because process the link expression uses Parallel.For and will queue up
        'all the matches which could be a big number. in this very large account set scenario if a user was to press expand all then the system
        'would returning all the matches which might be hundreds of thousands when in fact the user only can see about 200 accounts at a time in the expand all.
        'this is a vast performance improvement and is not noticeable for the case where the number of accounts is small.
        'example when we evaluate the "?" link and expand all because automatic expand is implemeted, we will only get the 200 matching accounts.
        'when we press expand all, example the ~ account and there are 150,000 accounts then we will get about a 1000 because that is all thta can fit into the excel sheet
        'note we will not be messing with additional calculations in the EFi for a request in an open layout and stays with the full result set for now.
        Dim resulttoProcess As List(Of String())
        ' Same cap rule as in GetAccountsForLink: the first maxresultscount matches, or all when
        ' the count is not positive.
        If maxresultscount > 0 Then
            Dim currentcount As Integer = res.Count
            resulttoProcess = New List(Of String())
            For i As Integer = 1 To maxresultscount
                If i > currentcount Then
                    Exit For
                End If

                resulttoProcess.Add(res(i - 1))
            Next
        Else
            resulttoProcess = res

        End If

        Dim xmlser As XmlSerializer = New XmlSerializer(GetType(List(Of String())))
        Dim txtwtr As New IO.StringWriter
        xmlser.Serialize(txtwtr, resulttoProcess)

        Dim resstr As String = txtwtr.ToString
        txtwtr.Close()
        Return resstr
    End Function
    ''' <summary>
    ''' "-1" removes the cap, so this measures the XML size of every account under the "*" link.
    ''' </summary>
    Private Shared Function GetMaxSizeInBytesForAllAccountsLink(dummyParamToSatisfyDel2DelegateSignature As String) As String
        Return GetAccountsForLink(RDAtoRDBridge.Request.MakeParamsString("*", "-1"), True)
    End Function
End Class
