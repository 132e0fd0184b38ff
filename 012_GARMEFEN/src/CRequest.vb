Imports System.Data.OleDb


''' <summary>
''' Reads and writes rows of the request table through an OleDb data adapter. A DataView over the
''' last load serves as a cursor for the properties and the IBrowsable members. Each public
''' operation reloads the data first, so the filter fields below decide which rows the properties
''' see.
''' </summary>
Public Class CRequest
	Inherits IPassesInConnectionString
	Implements IBrowsable

	''' <summary>
	''' Members take the implicit values 0 to 7 in declaration order (eWaiting = 0 … eShelled = 7).
	''' The Status column stores these integers.
	''' </summary>
	Enum enumRequestStatus
		eWaiting
		eRunning
		eSuccess
		eFail
		eCancelled
		eTerminated
		eDelivered
		eShelled
	End Enum

	''' <summary>
	''' Replaced on every refresh. InsertRequest and UpdateRequest reuse the adapter from the most
	''' recent load.
	''' </summary>
	Private daDataAdapter As OleDbDataAdapter
	Private dsDataSet As DataSet
	Private dvData As DataView
	Private Const Table As String = "request"
	Private loadCommand As OleDbCommand
	Private insertCommand As OleDbCommand
	Private updateCommand As OleDbCommand
	''' <summary>
	''' Index into dvData for all per-row properties. Refresh resets it to 0. The Move members
	''' change it without range checks.
	''' </summary>
	Private miCurrRow As Int32
	''' <summary>
	''' Set by OnRowUpdated during an insert and returned by InsertRequest. It is 0 when no insert
	''' happened.
	''' </summary>
	Private miIdentity As Int32

	'*** Filter variables
	Private miRequestID As Int32
	''' <summary>
	''' DataView RowFilter expression applied after each load. Only the GetRequestsByUser methods
	''' set it, and they clear it again once the load is done.
	''' </summary>
	Private mstrFilter As String
	''' <summary>
	''' Appended verbatim to the SQL ORDER BY. It persists, so a descending order set by
	''' GetRequestsByUser stays in effect for later loads.
	''' </summary>
	Private mstrOrder As String = "request.id ASC"

	''' <summary>
	''' Appends one row to the in-memory table, pushes it through the insert command and returns the
	''' new id captured by OnRowUpdated. The refresh first loads rows for whatever miRequestID is
	''' current. Only the added row is pending, so Update inserts just that row.
	''' </summary>
	Public Function InsertRequest(ByVal iReportID As Int32, ByVal strReportName As String, ByVal strTimeLogged As String, ByVal strStartTime As String, ByVal strUser As String, ByVal strPassword As String, ByVal iFileFormat As Int32, ByVal strParamCmd As String, Optional ByVal strExternalDataFile As String = "") As Int32
		Try
			IBrowsable_Refresh()

			' Use base class' connection and transaction
			daDataAdapter.InsertCommand = GetInsertCommand()

			Dim dr As DataRow = dsDataSet.Tables(Table).NewRow()

			dr("name") = strReportName
			dr("ReportID") = iReportID
			dr("TimeLogged") = strTimeLogged
			dr("StartTime") = strStartTime
			dr("UserName") = strUser
			dr("UserPassword") = strPassword
			dr("ParameterString") = strParamCmd
			dr("FileFormat") = iFileFormat
			dr("ExternalDataFile") = strExternalDataFile

			dsDataSet.Tables(Table).Rows.Add(dr)
			' Refresh creates a fresh adapter, so this handler is attached once to each adapter
			' used for an insert.
			AddHandler daDataAdapter.RowUpdated, AddressOf OnRowUpdated

			Dim i As Integer
			Try
				' The connection is opened explicitly so it stays open through Update and the
				' RowUpdated handler. The handler's SELECT @@IDENTITY must run on the same
				' connection session as the INSERT.
				daDataAdapter.InsertCommand.Connection.Open()
				i = daDataAdapter.Update(dsDataSet, Table)

				' The Finally block still runs after this Return, closing and disposing the
				' command, connection and adapter.
				Return miIdentity
			Finally
				With daDataAdapter
					.InsertCommand.Connection.Close()
					If Not .InsertCommand Is Nothing Then
						If Not .InsertCommand.Connection Is Nothing Then
							.InsertCommand.Connection.Dispose()
						End If
						.InsertCommand.Dispose()
					End If
					.Dispose()
				End With
			End Try
		Catch
			LogEvent("InsertRequest: " & Err.Description, "Error")
			Throw
		End Try
	End Function

	''' <summary>
	''' Runs inside daDataAdapter.Update once per changed row. It reuses the row's own connection to
	''' read the identity generated by the INSERT just executed.
	''' </summary>
	Private Sub OnRowUpdated(ByVal sender As Object, ByVal e As System.Data.OleDb.OleDbRowUpdatedEventArgs)
		Dim cmd As New OleDbCommand("SELECT @@IDENTITY", e.Command.Connection)

		'*** Clear this value
		miIdentity = 0

		'Retrieve the autoincrement value produced by the insert operation
		If e.StatementType = StatementType.Insert Then
			miIdentity = CType(cmd.ExecuteScalar, Int32)
			' Writing the id back gives the in-memory row its database key, so later lookups by id
			' match. For example, if the insert generated 57, miIdentity and the row's id both
			' become 57.
			e.Row("id") = miIdentity
		End If
		cmd.Dispose()
	End Sub

	''' <summary>
	''' Builds the select for Refresh, joining report to expose ReportName. With miRequestID = 42
	''' and the default order, the text ends "WHERE request.id =42 ORDER BY request.id ASC". With 0
	''' there is no WHERE and every request is loaded. On an exception, the error is logged and the
	''' function returns Nothing.
	''' </summary>
	Private Function GetLoadCommand() As OleDbCommand
		Try
			Dim strFilter As String
			strFilter = "SELECT request.*, report.name as ReportName from request INNER JOIN report on request.reportid = report.id"

			'*** If only one request is wanted
			If miRequestID = 0 Then
			Else
				strFilter = strFilter & " WHERE request.id =" & miRequestID
			End If
			strFilter = strFilter & " ORDER BY " & mstrOrder

			' Each load gets its own connection. Refresh disposes it once Fill has finished.
			loadCommand = New OleDbCommand(strFilter, New OleDbConnection(GConfig.SVDConnectionString))
			loadCommand.CommandType = CommandType.Text

			Return loadCommand
		Catch
			LogEvent("GetLoadCommand: " & Err.Description, "Error")
		End Try
	End Function
	Private Function GetInsertCommand() As OleDbCommand
		Try
			' OleDb binds the ? markers by position, so the Add calls below must keep the same
			' order as the column list. Parameter names are not used for binding. SourceColumn
			' tells the adapter which DataRow column feeds each marker.
			insertCommand = New OleDbCommand("Insert into request (name, ReportID, TimeLogged, StartTime, UserName, UserPassword, ParameterString, FileFormat, ExternalDataFile) Values(?,?,?,?,?,?,?,?,?)", New OleDbConnection(GConfig.SVDConnectionString))
			insertCommand.CommandType = CommandType.Text
			With insertCommand.Parameters
				.Add("@ReportName", OleDbType.VarWChar, 50, "name")
				.Add("@ReportID", OleDbType.Integer)
				.Item("@ReportID").SourceColumn = "ReportID"
				.Add("@TimeLogged", OleDbType.DBTimeStamp)
				.Item("@TimeLogged").SourceColumn = "TimeLogged"
				.Add("@StartTime", OleDbType.DBTimeStamp)
				.Item("@StartTime").SourceColumn = "StartTime"
				.Add("@User", OleDbType.VarWChar, 50, "UserName")
				.Add("@Password", OleDbType.VarWChar, 50, "UserPassword")
				.Add("@ParameterString", OleDbType.LongVarWChar)
				.Item("@ParameterString").SourceColumn = "ParameterString"
				.Add("@FileFormat", OleDbType.Integer)
				.Item("@FileFormat").SourceColumn = "FileFormat"
				.Add("@ExternalDataFile", OleDbType.LongVarWChar)
				.Item("@ExternalDataFile").SourceColumn = "ExternalDataFile"
			End With

			Return insertCommand
		Catch
			LogEvent("Request GetInsertCommand: " & Err.Description, "Error")
		End Try
	End Function
	''' <summary>
	''' The connection string goes to the base class. InitObjects may then use it to build GConfig.
	''' </summary>
	Public Sub New(ConnectionString As String)
		MyBase.New(ConnectionString)
		InitObjects()
	End Sub

	Public Sub New()
		InitObjects()
	End Sub

	''' <summary>
	''' GConfig is built only when it is not already set. An existing GConfig, with its
	''' SVDConnectionString, is kept regardless of this instance's connection string.
	''' </summary>
	Private Sub InitObjects()
		If IsNothing(GConfig) Then GConfig = New CConfiguration(ConnectionString)
	End Sub

	''' <summary>
	''' Loads only the given request and checks the supplied credentials against its stored UserName
	''' and UserPassword, with nulls compared as "". It returns True on a match. Otherwise it
	''' returns False and puts a reason in strErrorDesc. miRequestID stays set afterwards, so later
	''' refreshes on this instance remain limited to that request.
	''' </summary>
	Public Function GetRequestStatus(ByVal iRequestID As Int32, _
										ByVal strUserName As String, _
										ByVal strPassword As String, _
										ByRef strErrorDesc As String) As Boolean
		Try
			miRequestID = iRequestID
			IBrowsable_Refresh()
			If dvData.Count = 0 Then
				strErrorDesc = "The request does not exist"
				Return False
			ElseIf MapNull(dvData(miCurrRow).Item("UserName"), "") = strUserName And MapNull(dvData(miCurrRow).Item("UserPassword"), "") = strPassword Then
				Return True
			Else
				strErrorDesc = "You do not have permission to view this report"
				Return False
			End If
		Catch
			strErrorDesc = Err.Description
			LogEvent("Request GetRequestStatus: " & Err.Description, "Error")
			Return False
		End Try
	End Function

	Public ReadOnly Property Status() As String
		Get
			' Turns the numeric status into user-facing text through GetStatusDesc.
			Return MapNull(GetStatusDesc(dvData(miCurrRow).Item("Status")), "")
		End Get
	End Property
	Public ReadOnly Property StatusCode() As Int32
		Get
			' A null Status yields -1, which matches no enumRequestStatus value.
			Return MapNull(dvData(miCurrRow).Item("Status"), -1)
		End Get
	End Property

	Public ReadOnly Property ExecutionStatus() As String
		Get
			' Converts the stored pipe-plus-newline separators into HTML line breaks for display.
			Return FormatExecutionStatus(MapNull(dvData(miCurrRow).Item("ExecutionStatus"), ""))
		End Get
	End Property
	Public ReadOnly Property ErrNumber() As String
		Get
			Return MapNull(dvData(miCurrRow).Item("ErrNumber"), "")
		End Get
	End Property
	Public ReadOnly Property ErrDescription() As String
		Get
			Return MapNull(dvData(miCurrRow).Item("ErrDescription"), "")
		End Get
	End Property
	Public ReadOnly Property OutputFile() As String
		Get
			Return MapNull(dvData(miCurrRow).Item("OutputFile"), "")
		End Get
	End Property

	Public ReadOnly Property StartTime() As String
		Get
			Return MapNull(dvData(miCurrRow).Item("StartTime"), "")
		End Get
	End Property
	Public ReadOnly Property CompletionTime() As String
		Get
			Return MapNull(dvData(miCurrRow).Item("CompletionTime"), "")
		End Get
	End Property
	Public ReadOnly Property ReportName() As String
		Get
			Return dvData(miCurrRow).Item("ReportName")
		End Get
	End Property
	Public ReadOnly Property Completed() As Boolean
		Get
			Select Case dvData(miCurrRow).Item("Status")
				' Only these four statuses count as finished. Waiting, Running, Delivered and
				' Shelled all give False.
				Case enumRequestStatus.eSuccess, enumRequestStatus.eFail, enumRequestStatus.eCancelled, enumRequestStatus.eTerminated
					Return True
				Case Else
					Return False
			End Select
		End Get
	End Property

	''' <summary>
	''' A status value outside the eight enum members matches no Case and returns Nothing.
	''' </summary>
	Private Function GetStatusDesc(ByVal iStatus As Int32) As String
		Select Case iStatus
			Case enumRequestStatus.eWaiting
				Return "Your request is waiting to be processed"
			Case enumRequestStatus.eShelled
				Return "Your request has been acknowledged."
			Case enumRequestStatus.eRunning
				Return "Your report is being processed"
			Case enumRequestStatus.eSuccess
				Return "Your report has run successfully"
			Case enumRequestStatus.eFail
				Return "Your report has failed"
			Case enumRequestStatus.eCancelled
				Return "Your request was cancelled"
			Case enumRequestStatus.eTerminated
				Return "Your request was terminated"
			Case enumRequestStatus.eDelivered
				Return "Your report has been delivered"
		End Select
	End Function
	''' <summary>
	''' For example, "Step one|" + CRLF + "Step two" becomes "Step one&lt;br&gt;Step two". A pipe
	''' that is not followed by CRLF is left unchanged.
	''' </summary>
	Private Function FormatExecutionStatus(ByVal strExecutionStatus As String) As String
		FormatExecutionStatus = Replace(strExecutionStatus, "|" & vbCrLf, "<br>")
	End Function

	'*** Called by the scheduling server to get the ASP refresh minutes
	Public ReadOnly Property ASPRefresh() As Int32
		Get
			ASPRefresh = GConfig.ASPRefresh
		End Get
	End Property

	'*** Called by the scheduling server to mark a report as running
	Public Function MarkAsRunning(ByVal iRequestID As Int32) As Int32
		' The same pattern appears in MarkAsComplete, MarkAsDelivered, CancelRequest and
		' SetRequestStatus. Each one scopes the load to a single id, edits row 0 and writes it
		' back through UpdateRequest. If the id is absent, nothing is changed.
		miRequestID = iRequestID
		IBrowsable_Refresh()

		If dvData.Count > 0 Then
			dvData(0).Item("Status") = enumRequestStatus.eRunning
			UpdateRequest()
		End If
	End Function

	'*** Called by the scheduling server to set the status of a request
	Public Function MarkAsComplete(ByVal iRequestID As Int32, ByVal outPutFile As String) As Int32
		miRequestID = iRequestID
		IBrowsable_Refresh()

		If dvData.Count > 0 Then
			dvData(0).Item("Status") = enumRequestStatus.eSuccess
			dvData(0).Item("OutputFile") = outPutFile
			UpdateRequest()
		End If
	End Function

	Public Function MarkAsDelivered(ByVal iRequestID As Int32) As Int32
		miRequestID = iRequestID
		IBrowsable_Refresh()

		If dvData.Count > 0 Then
			dvData(0).Item("Status") = enumRequestStatus.eDelivered
			' The status is saved before the file is deleted. A failed update throws, so the file
			' is left in place.
			UpdateRequest()
			Dim strOutputFile As String
			strOutputFile = dvData(0).Item("OutputFile")

			'*** Delete the disk file after it has been delivered
			If GConfig.DeleteDeliveredFile And Not dvData(0).Item("FileFormat") = 3 Then
				'*** Delete the "Success" file
				'*** We don't delete the attachment file because of the chance of a dev
				'*** Box using the same directories AS yet another dev box
				IO.File.Delete(strOutputFile)
			End If
		End If
	End Function

	''' <summary>
	''' Writes back the pending changes in dsDataSet using the status-checked update command. A
	''' concurrency mismatch or any other failure is logged, the in-memory edits are rolled back,
	''' and the exception is rethrown to the caller.
	''' </summary>
	Public Sub UpdateRequest()
		daDataAdapter.UpdateCommand = GetUpdateCommand()
		daDataAdapter.UpdateCommand.Connection.Open()

		Dim i As Int32
		Try
			i = daDataAdapter.Update(dsDataSet, Table)
			' AcceptChanges makes the saved values the new Original versions, so a second update
			' compares against what is now in the database.
			dsDataSet.AcceptChanges()
		Catch
			LogEvent("Request UpdateRequest: " & Err.Description, "Error")
			dsDataSet.RejectChanges()
			Throw
		Finally
			With daDataAdapter
				.UpdateCommand.Connection.Close()
				If Not .UpdateCommand Is Nothing Then
					If Not .UpdateCommand.Connection Is Nothing Then
						.UpdateCommand.Connection.Dispose()
					End If
					.UpdateCommand.Dispose()
				End If
				.Dispose()
			End With
		End Try
	End Sub

	''' <summary>
	''' Performs an optimistic check. The WHERE clause matches only when the database status still
	''' equals the status that was loaded, which is the Original row version. If another process
	''' changed it first, no row is affected, and the adapter reports that as a concurrency
	''' exception in UpdateRequest.
	''' </summary>
	Private Function GetUpdateCommand() As OleDbCommand
		updateCommand = New OleDbCommand("Update request SET Status = @Status, Outputfile = @Outputfile WHERE id = @ID and status=@OldStatus", New OleDbConnection(GConfig.SVDConnectionString))
		updateCommand.CommandType = CommandType.Text

		With updateCommand.Parameters
			' These parameters are added in the same order as the @ markers in the SQL text,
			' because OleDb binds them by position.
			.Add(New OleDbParameter("@Status", OleDbType.Integer))
			.Add(New OleDbParameter("@Outputfile", OleDbType.VarChar))
			.Add(New OleDbParameter("@ID", OleDbType.Integer))
			.Add(New OleDbParameter("@OldStatus", OleDbType.Integer))

			.Item("@Status").SourceColumn = "Status"
			.Item("@Status").SourceVersion = DataRowVersion.Current
			.Item("@Outputfile").SourceColumn = "Outputfile"
			.Item("@Outputfile").SourceVersion = DataRowVersion.Current
			.Item("@ID").SourceColumn = "id"
			.Item("@ID").SourceVersion = DataRowVersion.Current
			.Item("@OldStatus").SourceColumn = "Status"
			.Item("@OldStatus").SourceVersion = DataRowVersion.Original
		End With

		Return updateCommand
	End Function

#Region "IBrowsable"
	Private Function IBrowsable_CastMe() As Object Implements IBrowsable.CastMe

	End Function

	Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
		Get

		End Get
	End Property

	''' <summary>
	''' EOF is True once MoveNext steps one past the last row, and immediately when the view is
	''' empty.
	''' </summary>
	Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
		Get
			If miCurrRow = dvData.Count Then
				Return True
			Else
				Return False
			End If
		End Get
	End Property

	Private ReadOnly Property IBrowsable_ID() As Integer Implements IBrowsable.ID
		Get
			Return dvData(miCurrRow).Item("id")
		End Get
	End Property

	Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
		miCurrRow = 0
	End Sub

	Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
		miCurrRow = dvData.Count - 1
	End Sub

	Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
		miCurrRow = miCurrRow + 1
	End Sub

	Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
		miCurrRow = miCurrRow - 1
	End Sub

	Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
		Get
			Return dvData(miCurrRow).Item("Name")
		End Get
	End Property

	Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
		Get

		End Get
		Set(ByVal Value As IBrowsable)

		End Set
	End Property

	''' <summary>
	''' Rebuilds the data from scratch. It disposes the old view, resets the cursor, fills a new
	''' DataSet using GetLoadCommand, then applies mstrFilter on the client side. Any unsaved edits
	''' in the previous DataSet are discarded.
	''' </summary>
	Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh

		daDataAdapter = New OleDbDataAdapter
		If Not dvData Is Nothing Then
			dvData.Dispose()
			dvData = Nothing
		End If

		miCurrRow = 0

		With daDataAdapter
			Try
				.SelectCommand = GetLoadCommand()
				dsDataSet = New DataSet
				' Fill opens and closes the connection by itself, so no explicit Open is needed
				' here, unlike the insert and update paths.
				.Fill(dsDataSet, Table)
				dvData = dsDataSet.Tables(Table).DefaultView
			Catch ex As Exception
				LogEvent("Request Refresh: " & ex.Message, "Error")
				Throw
			Finally
				If Not .SelectCommand Is Nothing Then
					If Not .SelectCommand.Connection Is Nothing Then
						.SelectCommand.Connection.Dispose()
					End If
					.SelectCommand.Dispose()
				End If
				.Dispose()

			End Try
		End With

		'*** Filter the data
		If mstrFilter > "" Then
			' RowFilter narrows only the DataView. The underlying table still holds every row that
			' the SQL load returned.
			dvData.RowFilter = mstrFilter
		End If

	End Sub

	Private Function IBrowsable_SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek

	End Function
#End Region
	'*** Set up appropriate filters, the refresh data
	Public Sub GetRequestsByUser(ByVal strUserName As String, ByVal strPassword As String)
		' Single quotes are doubled to fit DataView expression syntax, so a user name such as
		' O'Brien becomes 'O''Brien'. The filter is cleared after the load, but the view built
		' during that load keeps it.
		mstrFilter = "UserName = '" & Replace(strUserName, "'", "''") & "' and UserPassword = '" & Replace(strPassword, "'", "''") & "'"
		'*** The user is asking for what's new
		mstrOrder = "request.id DESC"
		IBrowsable_Refresh()
		'*** Remember this because the user wants to see what's new
		mstrFilter = ""
	End Sub
	''' <summary>
	''' Same as GetRequestsByUser, except that the rows come back oldest first. Setting mstrOrder
	''' back to ASC also resets the order for later loads.
	''' </summary>
	Public Sub GetRequestsByUserAsc(ByVal strUserName As String, ByVal strPassword As String)
		mstrFilter = "UserName = '" & Replace(strUserName, "'", "''") & "' and UserPassword = '" & Replace(strPassword, "'", "''") & "'"
		mstrOrder = "request.id ASC"
		IBrowsable_Refresh()
		mstrFilter = ""
	End Sub

	Public Function CastBrowsable() As IBrowsable
		Dim oCast As ICast

		oCast = New ICast
		CastBrowsable = oCast.CastXBrowsable(Me)
	End Function
	Public ReadOnly Property Waiting() As Boolean
		Get
			If dvData(miCurrRow).Item("Status") = enumRequestStatus.eWaiting Then
				Waiting = True
			Else
				Waiting = False
			End If
		End Get
	End Property
	Public ReadOnly Property Delivered() As Boolean
		Get
			If dvData(miCurrRow).Item("Status") = enumRequestStatus.eDelivered Then
				Delivered = True
			Else
				Delivered = False
			End If
		End Get
	End Property

	''' <summary>
	''' Returns True even when the id matches no row. It returns False only when the load or the
	''' update throws, for example when the status changed since it was loaded.
	''' </summary>
	Public Function CancelRequest(ByVal iRequestID As Int32) As Boolean
		miRequestID = iRequestID
		Try
			IBrowsable_Refresh()

			If dvData.Count > 0 Then
				dvData(0).Item("Status") = enumRequestStatus.eCancelled
				UpdateRequest()
			End If
			CancelRequest = True
		Catch
			CancelRequest = False
		End Try

	End Function

	Public ReadOnly Property GetRequestDetails() As String
		Get
			GetRequestDetails = "InstanceID: " & dvData(miCurrRow).Item("InstanceID") & "<br>" & _
									"ProcessServer: " & dvData(miCurrRow).Item("ProcessServer") & "<br>" & _
									"ProcessID: " & dvData(miCurrRow).Item("ProcessID") & "<br>" & _
									"ExcelProcessID: " & dvData(miCurrRow).Item("ExcelProcessID")
		End Get
	End Property

	Private ReadOnly Property IBrowsable_raw_data() As System.Data.DataRowView Implements IBrowsable.raw_data
		Get
			Return dvData(miCurrRow)
		End Get
	End Property

	''' <summary>
	''' Reports whether the last load and filter produced any rows. The current cursor position has
	''' no effect on the result.
	''' </summary>
	Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
		Get
			Return IIf(dvData.Count = 0, True, False)
		End Get
	End Property

	''' <summary>
	''' Writes any enum value directly, without the checks that the MarkAs methods imply. It relies
	''' on the same old-status match in UpdateRequest.
	''' </summary>
	Public Sub SetRequestStatus(ByVal iRequestID As Int32, ByVal iNewStatus As enumRequestStatus)
		miRequestID = iRequestID
		IBrowsable_Refresh()

		If dvData.Count > 0 Then
			dvData(0).Item("Status") = iNewStatus
			UpdateRequest()
		End If
	End Sub
End Class
