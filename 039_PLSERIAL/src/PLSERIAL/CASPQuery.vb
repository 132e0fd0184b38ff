' Sends HTTP requests to a configured ASP server and turns the replies into data for the caller.
' Query builds the URL from ASPServer and sends it through HttpPost, HttpGetFile or HttpGet. It
' can unscramble the reply, and unless a raw result is asked for it converts the reply to a
' recordset through the lazily created CData. Failures are sorted into client or server errors and
' raised through ErrorModuleStub, which must be set before any such failure. PingIt separately
' checks whether ASPPingServer answers a ping.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Text
Imports System.Net
Imports InetCtlsObjects

Namespace PLSERIAL
Friend Class CASPQuery
	
	''' <summary>
	''' Marker at the start of a reply that carries an error message from the server script; Query
	''' strips it and raises the rest as a client error.
	''' </summary>
	Const MSG_ERROR_FROM_SERVER_PREFIX As String = "[MsgErr]"
	Public ASPServer As String
	Public ASPPingServer As String
	Public Timeout As Integer
	
	Private moErrorModuleStub As CModule
	Private moData As CData
	Public Property ErrorModuleStub() As CModule
		Get
			Return moErrorModuleStub
		End Get
		Set(ByVal Value As CModule)
			moErrorModuleStub = Value
		End Set
	End Property
	
	''' <summary>
	''' Creates a CData on the first read and returns that same instance afterwards, so every Query
	''' shares one data interface.
	''' </summary>
	Public ReadOnly Property DataIFace() As CData
		Get
			'If data interface is not loaded, create a private instance
			If moData Is Nothing Then moData = New CData
			
			DataIFace = moData
		End Get
	End Property
	
	
	Public Function HttpGet(ByVal url As String) As String
		'VS2010 Upgrade fix
		Dim request As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
		request.Method = "GET"

		Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
		Try
			Dim responseStream As Stream = response.GetResponseStream()

			Dim responseStreamReader As New StreamReader(responseStream)
			' Reads the whole body as text with StreamReader's default UTF-8 decoding; the Finally
			' block closes the response again, so it is released even when reading throws.
			Dim sUTF8 As String = responseStreamReader.ReadToEnd()
			responseStreamReader.Close()

			responseStream.Close()
			response.Close()

			Return sUTF8
		Finally
			response.Close()
		End Try
	End Function

	Public Function HttpGetFile(ByVal url As String) As Byte()
		'VS2010 Upgrade fix
		Dim request As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
		request.Method = "GET"

		Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
		Try
			Dim responseStream As Stream = response.GetResponseStream()

			' Sizes the buffer from the Content-Length header, so a 1000-byte response gives
			' indexes 0 to 999.
			Dim buffer(response.ContentLength - 1) As Byte
			Dim pos As Integer = 0
			Dim len As Integer = 0
			' Read may return fewer bytes than asked for, so the loop repeats until the buffer is
			' full or Read returns 0 at the end of the stream.
			Do
				len = responseStream.Read(buffer, pos, buffer.Length - pos)
				pos += len
			Loop While (len > 0 AndAlso pos < buffer.Length)
			responseStream.Close()
			response.Close()

			Return buffer
		Finally
			response.Close()
		End Try
	End Function

	Public Function HttpPost(ByVal url As String, ByVal postData As String) As String
		'VS2010 Upgrade fix
		Dim request As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
		request.Method = "POST"
		Dim postBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(postData)
		request.Accept = "application/json"
		request.ContentType = "application/x-www-form-urlencoded"
		request.ContentLength = postBytes.Length
		' Turns off the Expect: 100-continue handshake, so the form body goes out with the headers
		' without waiting for an interim reply.
		request.ServicePoint.Expect100Continue = False
		Using requestStream As Stream = request.GetRequestStream()
			requestStream.Write(postBytes, 0, postBytes.Length)
		End Using
		Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
		Try
			Dim responseStream As Stream = response.GetResponseStream()
			Dim responseStreamReader As New StreamReader(responseStream)
			Dim result As String = responseStreamReader.ReadToEnd()
			responseStreamReader.Close()
			responseStream.Close()
			response.Close()

			Return result
		Finally
			response.Close()
		End Try
	End Function
	
	Public Function Query(ByVal ASPPage As String, ByVal QueryString As String, Optional ByVal PostString As String = "", Optional ByVal ScrambleResults As Boolean = True, Optional ByVal ReturnRawResult As Boolean = False, Optional ByVal DebugMode As Boolean = False, Optional ByRef FetchMode As DataTypeConstants = Nothing) As Object
		Dim HTTPString As String
		On Error GoTo Errors
		
		' For example, ASPServer S, page P.asp and QueryString id=5 give
		' S/P.asp?id=5&ScrambleResults=True, sending the same flag that decides below whether to
		' unscramble.
		HTTPString = ASPServer & "/" & ASPPage & "?" & QueryString & "&ScrambleResults=" & CStr(ScrambleResults)
		
		If DebugMode Then
			HTTPString = InputBox("Debug the HTTP Request", "Debug", HTTPString)
		End If
		
		Dim oReturnData As Object
		' A non-empty PostString always means a POST with a text reply; FetchMode only chooses
		' between byte and text downloads for GET.
		If Not String.IsNullOrEmpty(PostString) Then
			oReturnData = HttpPost(HTTPString, PostString)
		Else
			If FetchMode = DataTypeConstants.icByteArray Then
				oReturnData = HttpGetFile(HTTPString)
			Else
				oReturnData = HttpGet(HTTPString)
			End If
		End If

		If ScrambleResults Then
			' Resume Next lets an unscramble failure be tested through Err.Number instead of
			' jumping to Errors.
			On Error Resume Next
			'There was a bug in version 2.1.0, that retrieved the data as a byte array
			'and put a "0" in each characters space.
			oReturnData = modScrambler.Unscramble(oReturnData, "<SCRAMBLE_KEY>")

			If Err.Number <> 0 Then
				'Error unscrambling the data
				On Error GoTo 0
				' An empty reply is mapped as an unknown client error; any other text is mapped
				' and then split by the server message prefix into a client or a server error.
				Select Case oReturnData
					Case ""
						oReturnData = MapToUnknownError(oReturnData, "CLIENT")
						ErrorModuleStub.Errors("HTTP_CLIENT_ERROR").RaiseMe(oReturnData)
					Case Else
						oReturnData = MapToUnknownError(oReturnData, "")
						If VB.Left(oReturnData, Len(MSG_ERROR_FROM_SERVER_PREFIX)) = MSG_ERROR_FROM_SERVER_PREFIX Then
							oReturnData = Trim(Replace(oReturnData, MSG_ERROR_FROM_SERVER_PREFIX, ""))
							'Error from the ASP module on the server. The body of the message is
							'in english and must remain that way.
							ErrorModuleStub.Errors("HTTP_CLIENT_ERROR").RaiseMe(oReturnData)
						Else
							ErrorModuleStub.Errors("HTTP_SERVER_ERROR").RaiseMe(oReturnData)  ' non error check; wasn't return via script
						End If
				End Select
			End If

			On Error GoTo Errors
		End If
		
		If ReturnRawResult = False Then
			On Error Resume Next
			' Parses the reply as XML into a recordset; if parsing fails, the same client or
			' server error sorting applies.
			Query = DataIFace.GetRecordsetFromXMLString(oReturnData, Nothing)
			If Err.Number <> 0 Then
				'Error converting to recordset (possibly junk data)
				On Error GoTo 0
				Select Case oReturnData
					Case ""
						oReturnData = MapToUnknownError(oReturnData, "CLIENT")
						ErrorModuleStub.Errors("HTTP_CLIENT_ERROR").RaiseMe(oReturnData)
					Case Else
						oReturnData = MapToUnknownError(oReturnData, "")
						If VB.Left(oReturnData, Len(MSG_ERROR_FROM_SERVER_PREFIX)) = MSG_ERROR_FROM_SERVER_PREFIX Then
							oReturnData = Trim(Replace(oReturnData, MSG_ERROR_FROM_SERVER_PREFIX, ""))
							'Error from the ASP module on the server. The body of the message is
							'in english and must remain that way.
							ErrorModuleStub.Errors("HTTP_CLIENT_ERROR").RaiseMe(oReturnData)
						Else
							ErrorModuleStub.Errors("HTTP_SERVER_ERROR").RaiseMe(oReturnData)  ' non error check; wasn't return via script
						End If
				End Select
			End If

			On Error GoTo Errors
		Else
			Query = oReturnData
		End If
		
		Exit Function
Errors: 
		' Re-raises the caught error with its original number, source and description, so callers
		' see the underlying failure.
		Err.Raise(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)
	End Function
	
	''' <summary>
	''' Resolves ASPPingServer to an address, pings it and returns True only when Ping returns 0;
	''' sockets are cleaned up before the result is set.
	''' </summary>
	Public Function PingIt() As Boolean
		Dim iResult As Integer
		Dim buf As String
		Dim first0 As Integer
		Dim oData As ICMP_ECHO_REPLY
		Dim pingstr As String
		Dim pingstatus As String
		Dim pingaddress As String
		Dim pingrtt As String
		Dim pingdatasize As String
		Dim pingdatastr As String
		Dim pingdataptr As String
		
		If SocketsInitialize() Then
			pingaddress = GetIPFromHostName(ASPPingServer)
			iResult = Ping(pingaddress, pingstr, oData)
			pingstatus = GetStatusCode(iResult)
			pingaddress = oData.Address
			pingrtt = CStr(oData.RoundTripTime) & " ms"
			pingdatasize = CStr(oData.DataSize) & " bytes"
			If VB.Left(oData.Data, 1) <> vbNullChar Then
				' find the null and strip it from the string.
				first0 = InStr(oData.Data, vbNullChar)
				pingdatastr = VB.Left(oData.Data, first0 - 1)
			End If
			pingdataptr = CStr(oData.DataPointer)
			Call SocketsCleanup()
			If iResult = 0 Then
				PingIt = CBool(True)
			Else
				PingIt = CBool(False)
			End If
		Else
			' When sockets fail to start, a message is shown and the function returns its default
			' of False.
			Call MsgBox("Windows Sockets for 32 bit Windows is not successfully responding.")
		End If
		
	End Function

End Class
End Namespace
