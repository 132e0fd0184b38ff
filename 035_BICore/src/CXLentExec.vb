Option Strict Off
Option Explicit On

''' <summary>
''' Runs one report query either through a cached SQL planner or directly over ADO, raising
''' progress, cancel and error events along the way.
''' </summary>
Friend Class CXLentExec

	''' <summary>
	''' Exec recognises this number in Err after an asynchronous open and treats it as a cancel, not
	''' a failure.
	''' </summary>
	Private Const DUMMY_CANCEL_ERROR As Short = - 1
	''' <summary>
	''' This sentinel means the connection keeps the driver's own isolation level. Class_Initialize
	''' starts every instance with it.
	''' </summary>
	Private Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = - 2

	''' <summary>
	''' When this is True, Exec opens a frmExecute progress form and closes it on normal exit.
	''' </summary>
	Public Interative As Boolean
	Public UIInfo As CShellUIInfo
	Public AllowSQLDebug As Boolean
	Public JobName As String
	Public InstanceID As Integer

	Private mblnExecAsync As Boolean
	Private mblnExecuting As Boolean
	Private mblnAttemptedCancel As Boolean
	Private mblnCancelled As Boolean
	Private mblnAsyncErrors As Boolean
	Private mblnErrorsOccurred As Boolean

	Public LastError As String
	Public LastErrorNum As Integer
	Public LastErrorSource As String
	Public LastErrorSQLState As String

	Public LasteNativeErr As Integer
	Public LasteSourceErr As String

	Public LastDBMS As String
	Public ReportID As Integer
	Private mblnUsingPastelAutoConnectionSystem As Boolean
	Private mlngConnectionTypeID As Integer
	Private mblnUseCacheSQLPlanner As Boolean
	Private mobjSQLPlannerObject As CSQLPlanner

	Private frmInteract As frmExecute
	Private moData As CData

	Private WithEvents mconnExec As ADODB.Connection
	Public Event Connecting()
	Public Event Connected()
	Public Event DisConnecting()
	Public Event DisConnected()

	Public Event Executing()
	Public Event ExecComplete()

	Public Event Retrieving()

	Public Event [Error](Description As String, Number As Integer, Src As String, SQLState As String, NativeErr As Integer)
	Public Event ExecutingViaCache()
	Public Event ExecViaCacheComplete()

	Public Event Cancelled()
	Public Event Complete()
	Public Event EnterHistory()
	Public Event HistoryEntered()
	Public Event Trace(msg As String)

	Public Event ParallelSubQuerying()
	Public Event ParallelSubQueryingComplete()
	Public Event ParallelFiltering()
	Public Event ParallelFilterComplete()

	Public Event ExecutingPreETLSQL(SQL As String)
	Public Event PreETLSQLExecuted()

	Private mvntParallelInSubQueryIDs As Object 'array of LongS
	Private mvntParallelNotInSubQueryIDs As Object 'array of LongS
	Private mvntParallelInSubQueryColNames As Object
	Private mvntParallelNotInSubQueryColNames As Object

	Private mlngRequestedIsolationLevel As Integer


	Public Sub New()
		Class_Initialize()
	End Sub

	''' <summary>
	''' This only sets a flag. It takes effect only while WaitForExecAsync is polling during an
	''' asynchronous Exec; a synchronous open is not interrupted.
	''' </summary>
	Public Sub Cancel()
		mblnAttemptedCancel = True
	End Sub

	Public ReadOnly Property Cancelled_Renamed As Boolean
		Get
			Cancelled_Renamed = mblnCancelled
		End Get
	End Property

	Public WriteOnly Property IsolationLevel As Integer
		Set(value As Integer)
			mlngRequestedIsolationLevel = value
		End Set
	End Property

	Public ReadOnly Property ErrorsOccurred As Boolean
		Get
			ErrorsOccurred = mblnErrorsOccurred
		End Get
	End Property

	Public WriteOnly Property ParallelSubQueriesIn As Object
		Set(value As Object)
			'value is an array of longs
			mvntParallelInSubQueryIDs = value
		End Set
	End Property

	Public WriteOnly Property ParallelSubQueriesNotIn As Object
		Set(value As Object)
			'value is an array of longs
			mvntParallelNotInSubQueryIDs = value
		End Set
	End Property

	Public WriteOnly Property ParallelSubQueriesInCols As Object
		Set(value As Object)
			mvntParallelInSubQueryColNames = value
		End Set
	End Property

	Public WriteOnly Property ParallelSubQueriesNotInCols As Object
		Set(value As Object)
			mvntParallelNotInSubQueryColNames = value
		End Set
	End Property

	Public ReadOnly Property TimedOut() As Boolean
		Get
			' These are the ODBC timeout SQLSTATE values. LastErrorSQLState is cleared at the
			' start of each direct-path Exec, so this reflects the latest run.
			TimedOut = IsIn(New Object() {"S1T00", "HYT00", "HYT01"}, LastErrorSQLState)
		End Get
	End Property

	Public Property UsingPastelAutoConnectionSystem() As Boolean
		Get
			UsingPastelAutoConnectionSystem = mblnUsingPastelAutoConnectionSystem
		End Get
		Set(value As Boolean)
			mblnUsingPastelAutoConnectionSystem = value
		End Set
	End Property

	Public Property UseCacheSQLPlanner() As Boolean
		Get
			UseCacheSQLPlanner = mblnUseCacheSQLPlanner
		End Get
		Set(value As Boolean)
			mblnUseCacheSQLPlanner = value
		End Set
	End Property


	Friend WriteOnly Property SQLPlannerObject() As Object
		Set(value As Object)
			' Assigning a planner switches the cache path on, and assigning Nothing switches it
			' off.
			mblnUseCacheSQLPlanner = (Not (value Is Nothing))
			mobjSQLPlannerObject = value
		End Set
	End Property

	Public WriteOnly Property ConnectionTypeID() As Integer
		Set(value As Integer)
			mlngConnectionTypeID = value
		End Set
	End Property


	''' <summary>
	''' Returns the Recordset on success. It returns an empty string after a debugger cancel or a
	''' handled error, and Nothing after an asynchronous cancel. Callers must test the type, or
	''' check ErrorsOccurred, before using the result.
	''' </summary>
	Public Function Exec(ConnectionString As String,
	                     ByVal SQL As String,
	                     ByVal Async As Boolean,
	                     Optional ByVal QueryGovernorLimit As Integer = -1,
	                     Optional ByRef MaxRecords As Integer = -1,
	                     Optional ByRef oReport As PLLIB.IBrowsable = Nothing,
	                     Optional ByVal DataToStack As Boolean = False,
	                     Optional ByVal IncrementLogicalDataSet As Boolean = False,
	                     Optional ByVal AllowNonSelectStatements As Boolean = False,
	                     Optional ByVal CursorLocation As ADODB.CursorLocationEnum = ADODB.CursorLocationEnum.adUseClient,
	                     Optional ByVal CursorType As ADODB.CursorTypeEnum = ADODB.CursorTypeEnum.adOpenStatic) As Object

		Dim rstX As ADODB.Recordset
		Dim cmdExec As ADODB.Command
		Dim Certified As Boolean

		Dim strSQLDebuggerOutputSQL As String

		' This path hands the SQL straight to the planner. The non-select and pass-through
		' variable checks run only on the direct path below.
		If mblnUseCacheSQLPlanner Then
			'********************************************************************************
			' Code Path THRU CACHE
			'********************************************************************************
			On Error GoTo CACHE_ERR

			If (Me.Interative) Then
				'second osrequest to run in background
				'could add the thing to the frmExecute (keep feesh simple
				frmInteract = SetInterActiveGUI(Me, Me.UIInfo, modGlobalisation.GLL("STAT_DATA_IN", Me.JobName), False)
			End If

			Exec = vbNullString
			If Me.AllowSQLDebug Then 'HOOK HERE INTO SQL DEBUGGER
				'if we are using a shell UIInfo mode then strip away some of the debug related form options
				TraceMsg("Yield to Debugger")
				' Master licences take the read-only setting from the session. Every other licence
				' level always debugs in certified mode.
				Certified = If(GSesh("LicenseLevel") = eLicenseLevel.eMaster, CBool(GSesh("SQLDebugReadOnly")), True)
				If Me.Interative Then
					strSQLDebuggerOutputSQL = DebugSQL(SQL, ConnectionString, frmInteract, Certified, Async, CursorLocation, CursorType, Me.UseCacheSQLPlanner, mobjSQLPlannerObject)
					SQL = strSQLDebuggerOutputSQL
				Else 'not interactive
					SQL = DebugSQL(SQL, ConnectionString, Nothing, Certified, Async, CursorLocation, CursorType, Me.UseCacheSQLPlanner, mobjSQLPlannerObject) '8.2.62 REPAIR 1068 added cursor types
				End If
				TraceMsg("Debugger Returned")
				' An empty string back from the debugger means the user abandoned the run.
				mblnCancelled = (SQL = vbNullString)
				If (mblnCancelled) Then
					RaiseEvent Cancelled()
					mblnErrorsOccurred = True
					Return Exec
				End If

			End If

			RaiseEvent ExecutingViaCache()
			rstX = ExecViaCacheSQLPlanner(ConnectionString, SQL, Async, QueryGovernorLimit, MaxRecords, oReport, DataToStack, IncrementLogicalDataSet, AllowNonSelectStatements, CursorLocation, CursorType)

			If DataToStack Then
				DataStack(rstX, 0, False, 0, IncrementLogicalDataSet)
			End If


			Exec = rstX
			RaiseEvent ExecViaCacheComplete()
			RaiseEvent Complete()
			GoTo CACHE_EXIT

' Errors here are reported through the event and not rethrown. Source, SQLState and native error
' keep whatever values they held before.
CACHE_ERR:
			Me.LastError = Err.Description
			Me.LastErrorNum = Err.Number
			mblnErrorsOccurred = True
			RaiseEvent [Error](Me.LastError, Me.LastErrorNum, Me.LastErrorSource, Me.LastErrorSQLState, Me.LasteNativeErr)

' The error label falls through to here, so the interactive form is closed whether or not the
' planner failed.
CACHE_EXIT:
			'UPGRADE_NOTE: Object frmInteract may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			If (Me.Interative) Then
				frmInteract.Parent_Renamed = Nothing
				frmInteract.Close()
				frmInteract = Nothing
			End If

			'********************************************************************************
		Else
			'********************************************************************************
			' Code Path Not THRU CACHE
			'********************************************************************************

			On Error GoTo PROC_ERR
			Exec = vbNullString 'If Cancelled , no recordset object will be returned - so we need to test - is Exec = nothing else
			' Per-call state must be reset before the asynchronous open. Both the ExecuteComplete
			' handler and WaitForExecAsync read these flags.
			mblnErrorsOccurred = False
			mblnExecAsync = Async
			mblnExecuting = True
			mblnAttemptedCancel = False
			mblnCancelled = False
			mblnAsyncErrors = False
			Me.LastErrorSQLState = ""
			Me.LasteNativeErr = 0

			If (Me.Interative) Then
				'second osrequest to run in background
				'could add the thing to the frmExecute (keep feesh simple
				frmInteract = SetInterActiveGUI(Me, Me.UIInfo, modGlobalisation.GLL("STAT_DATA_IN", Me.JobName), Async)
			End If

			'NEW AS OF 7.0.36 0000692: Ability to execute DDL as a pre-cursor to an ETL import
			If Not (oReport Is Nothing) Then
				' Pre-DDL runs before the debugger and before AssertNotUpdateSQL, so that DDL is
				' not held to the select-only rule.
				With XCast.CastXReport(oReport)
					If .IsDataPump() Or .IsETLScript() Or .IsDBCloner() Then
						If .DataPumpPreDDLCheck > "" Then
							RaiseEvent ExecutingPreETLSQL(.DataPumpPreDDLCheck)
							ExecutePreDDL(oReport)
							RaiseEvent PreETLSQLExecuted()
						End If
					End If
				End With
			End If


			'HOOK HERE INTO SQL DEBUGGER
			If Me.AllowSQLDebug Then
				'if we are using a shell UIInfo mode then strip away some of the debug related form options
				TraceMsg("Yield to Debugger")
				Certified = If(GSesh("LicenseLevel") = eLicenseLevel.eMaster, CBool(GSesh("SQLDebugReadOnly")), True)
				If Me.Interative Then
					strSQLDebuggerOutputSQL = DebugSQL(SQL, ConnectionString, frmInteract, Certified, Async, CursorLocation, CursorType, False, Nothing)
					SQL = strSQLDebuggerOutputSQL
				Else 'not interactive
					SQL = DebugSQL(SQL, ConnectionString, Nothing, Certified, Async, CursorLocation, CursorType, False, Nothing) '8.2.62 REPAIR 1068 added cursor types
				End If
				TraceMsg("Debugger Returned")
				mblnCancelled = (SQL = vbNullString)
				If (mblnCancelled) Then
					RaiseEvent Cancelled()
					mblnErrorsOccurred = True
					Return Exec
				End If
			End If


			'CHECK OUR SQL HAS NO UPDATES IN IT (UNLESS WE HAVE THE APPROPRIATE ACCESS RIGHTS)
			If Not (AllowNonSelectStatements) Then
				' The checks run on the SQL as returned by the debugger, so edits made there are
				' checked too.
				Call AssertNotUpdateSQL(SQL)
			End If
			Call AssertNoUnpecifiedPassThroughVariables(SQL)

			TraceMsg("Asncy = " & Async)


			moData = New CData

			rstX = New ADODB.Recordset

			moData.UsingPastelAutoConnectionSystem = mblnUsingPastelAutoConnectionSystem

			moData.ConnectionString = ConnectionString
			moData.ServerSideCursors = IIf(CursorLocation = ADODB.CursorLocationEnum.adUseServer, True, False)
			If IsBICore() Then
				'let the event bridge know
				moData.ConnectionTypeID = mlngConnectionTypeID
				moData.FirecBridgeConnectEvents = True
			End If

			' The isolation level is overridden only when a caller has set IsolationLevel.
			If mlngRequestedIsolationLevel <> CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL Then
				'New or as of build 4.2.85
				moData.IsolationLevel = mlngRequestedIsolationLevel
			End If

			'NEW or as of build 4.0.383
			'Apply pre-selected timeout limit, if any
			If QueryGovernorLimit > 0 Then
				' A limit of zero or less leaves the connection's default command timeout in
				' place.
				moData.Connection.CommandTimeout = IIf(QueryGovernorLimit < 0, 30, QueryGovernorLimit)
			End If
			TraceMsg("QueryGovernorLimit = " & QueryGovernorLimit)



			' Resume Next keeps a failure in the next lines in Err for the test below, instead of
			' jumping to PROC_ERR.
			On Error Resume Next 'until we start handling these guys
			rstX.MaxRecords = MaxRecords
			RaiseEvent Connecting()

			' Assigning the WithEvents field is what wires ExecuteComplete for the asynchronous
			' wait.
			mconnExec = moData.Connection

			If Err.Number = 0 Then
				RaiseEvent Connected()
			Else
				Me.LastError = Err.Description
				Me.LastErrorNum = Err.Number
				Me.LastErrorSQLState = moData.LasteSQLStateErr
				Me.LasteNativeErr = moData.LasteNativeErr
				Me.LastErrorSource = moData.LasteSourceErr
				Me.LastDBMS = moData.LastDBMS

				'Raise an error
				If (GLOB.IsIgnorableError(Me.LastErrorNum)) Then

					'This error simply does not notifiy USER it is just a way to bust out of silent operations
					'BUT we still need to destroy the atempt at opening the recordset
					Me.LastErrorNum = GLOB.AXLentAdmin.Errors("USER_CANCELLED").Number
					' With handling switched off, the USER_CANCELLED raise propagates to the
					' caller instead of being caught by PROC_ERR.
					On Error GoTo 0
					'UPGRADE_WARNING: Couldn't resolve default property of object GLOB.AXLentAdmin.Errors(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()

				Else '3.0.49 ' REPAPIR 356
					If GLOB.IsPVSDBConnectionError(Me.LastErrorNum) Then
						If (Me.Interative) Then
							frmInteract.Close()
						End If
						Dim strErrSource As String = Err.Source
						On Error GoTo 0
						AppEventErrorHandler(Me.LastErrorNum, strErrSource, Me.LastError, "", "", False)
						'UPGRADE_WARNING: Couldn't resolve default property of object GLOB.AXLentAdmin.Errors(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
						GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
						mblnErrorsOccurred = True
						Return Exec
					End If
					' Any other connect error is reported through the event only, and Exec returns
					' the empty string.
					RaiseEvent [Error](Me.LastError, Me.LastErrorNum, Me.LastErrorSource, Me.LastErrorSQLState, Me.LasteNativeErr)
					mblnErrorsOccurred = True
					Return Exec
				End If

			End If

			On Error GoTo PROC_ERR

			rstX.ActiveConnection = moData.Connection
			TraceMsg(".ActiveConnection set  ")

			rstX.CursorLocation = CursorLocation
			TraceMsg(".CursorLocation  set = " & CursorLocation)

			rstX.CursorType = CursorType
			TraceMsg(".CursorType set = " & CursorType)

			rstX.LockType = ADODB.LockTypeEnum.adLockReadOnly
			TraceMsg(".LockType set  " & ADODB.LockTypeEnum.adLockReadOnly)


			cmdExec = New ADODB.Command

			TraceMsg("cmdExec instantiated")

			With cmdExec
				.ActiveConnection = moData.Connection

				TraceMsg("cmdExec.ActiveConnection Set")
				If QueryGovernorLimit > 0 Then
					.CommandTimeout = IIf(QueryGovernorLimit < 0, 30, QueryGovernorLimit)

					On Error Resume Next
					TraceMsg("cmdExec.CommandTimeout Set")
					On Error GoTo 0
				End If

				TraceMsg("SQL = " & SQL)
				.CommandText = SQL
				.CommandType = ADODB.CommandTypeEnum.adCmdText
			End With

			TraceMsg("cmdExec.CommandText = " & cmdExec.CommandText)

			' Resume Next lets both an open failure and DUMMY_CANCEL_ERROR from CancelIfNeeded
			' reach the Err test below.
			On Error Resume Next 'until we start handling these guys
			RaiseEvent Executing()

			If (Async) Then
				TraceMsg("Open Attempt Async")
				' The lock type is passed again here, matching the read-only LockType set above.
				rstX.Open(cmdExec, , , ADODB.LockTypeEnum.adLockReadOnly, ADODB.ExecuteOptionEnum.adAsyncExecute)
				TraceMsg("Waiting for Async Completion")
				Call WaitForExecAsync()
				Call CancelIfNeeded()
			Else
				TraceMsg("Open Attempt Sync")
				rstX.Open(cmdExec, , , ADODB.LockTypeEnum.adLockReadOnly)
			End If


			If Err.Number = 0 Then
				RaiseEvent ExecComplete()
			Else
				If Err.Number = DUMMY_CANCEL_ERROR Then
					'was cancel so throw away the recordset (if exists makes no different and exit with nothing
					If (rstX.State = ADODB.ObjectStateEnum.adStateOpen) Then
						rstX.Close()
					End If
					'UPGRADE_NOTE: Object moData may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
					moData = Nothing
					Exec = Nothing
					Return Exec
				End If

				Me.LastError = Err.Description
				Me.LastErrorNum = Err.Number

				Me.LastErrorSQLState = moData.LasteSQLStateErr
				Me.LasteNativeErr = moData.LasteNativeErr
				Me.LasteSourceErr = moData.LasteSourceErr
				Me.LastDBMS = moData.LastDBMS

				'HANDLE SPECIAL ERRORS
				'CHECK IF WE CAN FIND THE REQUIRED DATE DIMENSION TABLE IF THE SQL IS
				'REFERENCING IT

				If (MissngRequiredDateDimensionTable(SQL, moData)) Then
					'inform user of missing data dimension object
					With GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_DOES_NOT_EXIST")
						Me.LastError = .DDescription("ixmerix_tbl_date_dimension") 'MUST MATCH TABLE NAME
						Me.LastErrorNum = .Number
						Me.LastDBMS = moData.LastDBMS
					End With
				ElseIf MissngRequiredDateDimensionTableII(SQL, moData) Then
					'inform user of missing data dimension object
					With GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_II_DOES_NOT_EXIST")
						Me.LastError = .DDescription("ixmerix_date_dim") 'MUST MATCH TABLE NAME
						Me.LastErrorNum = .Number
						Me.LastDBMS = moData.LastDBMS
					End With
				End If


				RaiseEvent [Error](Me.LastError, Me.LastErrorNum, Me.LasteSourceErr, Me.LastErrorSQLState, Me.LasteNativeErr)
				mblnErrorsOccurred = True
				GoTo exitProc
			End If

			TraceMsg("Data.CursorLocation = " & rstX.CursorLocation)
			TraceMsg("Data.CursorType = " & rstX.CursorType)
			TraceMsg("Data.LockType = " & rstX.LockType)

			cmdExec = New ADODB.Command
			TraceMsg("cmdExec instantiated")

			On Error GoTo PROC_ERR


			' Moving to the end and back fetches the whole result before the connection is
			' dropped. This is skipped on an empty set, where both EOF and BOF are true and
			' MoveLast would fail.
			If rstX.CursorType <> ADODB.CursorTypeEnum.adOpenForwardOnly Then    ' Apparently bridging handlesn this ???
				If (rstX.State = ADODB.ObjectStateEnum.adStateOpen) Then
					If Not (rstX.EOF And rstX.BOF) Then
						rstX.MoveLast()
						rstX.MoveFirst()
					End If
				End If
			End If


			' A client-side recordset is detached so it stays usable after moData is released. A
			' server-side one keeps its connection.
			If (rstX.CursorLocation = ADODB.CursorLocationEnum.adUseClient) Then
				rstX.ActiveConnection = Nothing
			End If


			'*******************************************************************
			'build 4.0.620 Handle parallel sub-queries here
			'*******************************************************************
			If IsArray(mvntParallelInSubQueryIDs) Then
				'perform the IN subquery
				RaiseEvent ParallelSubQuerying()
				ParallelFilterData(Me.ReportID, rstX, mvntParallelInSubQueryIDs, CXLentOperator.eOperators.eInParallelQuery, mvntParallelInSubQueryColNames)
				RaiseEvent ParallelSubQueryingComplete()
			End If
			If IsArray(mvntParallelNotInSubQueryIDs) Then
				'perform the NOT IN subquery
				RaiseEvent ParallelSubQuerying()
				ParallelFilterData(Me.ReportID, rstX, mvntParallelNotInSubQueryIDs, CXLentOperator.eOperators.eNotInParallelQuery, mvntParallelNotInSubQueryColNames)
				RaiseEvent ParallelSubQueryingComplete()
			End If
			'*******************************************************************


			On Error Resume Next
			RaiseEvent DisConnecting()
			'UPGRADE_NOTE: Object moData may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			moData = Nothing

			If Err.Number = 0 Then
				RaiseEvent DisConnected()
			Else
				RaiseEvent [Error](Err.Description, Err.Number, Me.LastErrorSource, Me.LastErrorSQLState, Me.LasteNativeErr)
				mblnErrorsOccurred = True
				Me.LastError = Err.Description
				Me.LastErrorNum = Err.Number
				Return Exec
			End If

			'cleanup our interactive presence
			'UPGRADE_NOTE: Object frmInteract may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			If (Me.Interative) Then
				frmInteract.Parent_Renamed = Nothing
				frmInteract.Close()
				frmInteract = Nothing
			End If

			RaiseEvent Complete()

			'assign the RS in FROM the function
			Exec = rstX

			If DataToStack Then
				'-------------------------------------------------------------
				On Error GoTo 0
				' When cloning applies, the file-backed copy replaces both the stacked and the
				' returned recordset, and the original is closed.
				If ForceRecordsetCloningViaFileBeforeUse() Then
					'data stack into our g session of historcal recordsets, in this function (necessary?)
					rstX = CloneRecordsetViaTempFile(rstX, True)
					Exec = rstX
				End If
				DataStack(rstX, 0, False, 0, IncrementLogicalDataSet)
				'-------------------------------------------------------------
			End If
			'control the exection and cancellation at this level- will mean that the cancel click cannot be access for the dataset load

			Exit Function

' Failures land here, are reported through the event and are not rethrown. Callers check
' ErrorsOccurred.
PROC_ERR:
			Me.LastError = Err.Description
			Me.LastErrorNum = Err.Number
			mblnErrorsOccurred = True
			RaiseEvent [Error](Me.LastError, Me.LastErrorNum, Me.LastErrorSource, Me.LastErrorSQLState, Me.LasteNativeErr)
			Exit Function

			'return an empty string - meaning that the operation was cancelled
exitProc:
			'UPGRADE_NOTE: Object moData may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			moData = Nothing
			Exec = vbNullString
			If (Me.Interative) Then
				frmInteract.Parent_Renamed = Nothing
				frmInteract.Close()
				frmInteract = Nothing
			End If

		End If
	End Function

	''' <summary>
	''' This busy-waits, pumping messages so the UI and the Cancel call stay live. It ends when
	''' ExecuteComplete clears mblnExecuting or when Cancel sets mblnAttemptedCancel. A cancel that
	''' arrives after completion does nothing.
	''' </summary>
	Private Sub WaitForExecAsync()

		Do While (mblnExecuting And Not mblnAttemptedCancel)
			System.Windows.Forms.Application.DoEvents()
		Loop

		If mblnAttemptedCancel And mblnExecuting Then
			' The connection is cancelled only while the command is still running.
			moData.Connection.Cancel()
			mblnCancelled = True
			RaiseEvent Cancelled()

		End If


		If (mblnAsyncErrors) Then
			' An error pushed by ExecuteComplete is raised here, inside the caller's Resume Next,
			' so Exec sees it in Err after Open.
			PopError(CError.RaiseActions.eRaiseAndClear)
		End If

	End Sub

	''' <summary>
	''' The instance starts with the debugger and the cache planner off and the driver's isolation
	''' level in effect.
	''' </summary>
	Private Sub Class_Initialize()
		Me.AllowSQLDebug = False
		mblnUseCacheSQLPlanner = False
		mlngRequestedIsolationLevel = CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL
	End Sub

	Private Sub Class_Terminate()
		On Error Resume Next
		'UPGRADE_NOTE: Object frmInteract may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		frmInteract = Nothing
		'UPGRADE_NOTE: Object mobjSQLPlannerObject may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		mobjSQLPlannerObject = Nothing
	End Sub

	''' <summary>
	''' ADO fires this when an asynchronous open finishes. Clearing mblnExecuting is what ends the
	''' wait loop in WaitForExecAsync.
	''' </summary>
	Private Sub mconnExec_ExecuteComplete(RecordsAffected As Integer, pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, pCommand As ADODB.Command, pRecordset As ADODB.Recordset, pConnection As ADODB.Connection) Handles mconnExec.ExecuteComplete
		mblnExecuting = False
		If pError IsNot Nothing Then
			mblnAsyncErrors = True
			' The error is queued rather than raised, because raising it inside an ADO event would
			' not reach Exec.
			With pError
				PushError(.Number, .Source, .Description, .HelpFile, CStr(.HelpContext))
			End With
			Me.LastErrorSQLState = pError.SQLState
			If (pError.NativeError = 0) Then
				Me.LasteNativeErr = pError.NativeError
			Else
				Me.LasteNativeErr = pError.NativeError
			End If

		Else
			mblnAsyncErrors = False
		End If


	End Sub

	Private Sub TraceMsg(msg As String)
		If (Tracing) Then RaiseEvent Trace(msg)
	End Sub

	''' <summary>
	''' After the wait, a cancelled run is turned into DUMMY_CANCEL_ERROR, which Exec catches and
	''' answers by returning Nothing.
	''' </summary>
	Private Sub CancelIfNeeded()

		Call modCommonExtensionsIII.DelaySleep(500, True, 5)

		If (mblnCancelled) Then
			Err.Raise(DUMMY_CANCEL_ERROR)
		End If

	End Sub


	''' <summary>
	''' Only plain SELECT or {CALL statements get past the first test, and the keyword scans then
	''' reject any statement containing a listed word. The text is upper-cased first, so matching
	''' ignores case. Example: "  select a from t" becomes "SELECT A FROM T" and passes, while
	''' "SELECT 1; DELETE FROM T" fails on " DELETE ".
	''' </summary>
	Private Sub AssertNotUpdateSQL(ByVal SQL As String)

		Dim PP As Object

		Dim I As Integer

		SQL = UCase(SQL)
		SQL = LTrim(SQL)
		SQL = RTrim(SQL) 'in case it was the front end of a procedure exec call
		SQL = Replace(SQL, vbCrLf, " ")
		SQL = Replace(SQL, vbLf, " ")
		SQL = Replace(SQL, vbCr, " ")
		SQL = Replace(SQL, vbTab, " ")
		' A single pass only halves runs of spaces. Four spaces become two, not one.
		SQL = Replace(SQL, "  ", " ")
		' Comment markers become spaces, so a keyword glued to a comment is still seen as a
		' separate word.
		SQL = Replace(SQL, "/*", " ")
		SQL = Replace(SQL, "*/", " ")


		'CHECK ITS A SELECT !!!!!!!!!'
		If Left(Replace(SQL, vbCrLf, " "), Len("SELECT ")) <> "SELECT " And Left(Replace(SQL, vbCrLf, " "), Len("{CALL ")) <> "{CALL " Then
			'UPGRADE_WARNING: Couldn't resolve default property of object GLOB.AXLentAdmin.Errors(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			GLOB.AXLentAdmin.Errors("NON_SELECT_SQL").RaiseMe()
		End If

		' The leading space lets the "* WORD *" patterns match a keyword at the very start of the
		' text.
		SQL = " " & SQL

		PP = Split("DELETE;TRUNCATE TABLE;UPDATE;INSERT;xp_cmdshell;SELECT INTO;ALTER;DROP;CREATE", ";")
		For I = LBound(PP) To UBound(PP)
			If SQL Like ("* " & UCase(PP(I)) & " *") Or SQL Like ("*;" & PP(I) & " *") Then
				GLOB.AXLentAdmin.Errors("DESTRUCTIVE_SQL").RaiseMe(PP(I))
			End If
		Next

		PP = Split("DELETE FROM;TRUNCATE TABLE;SELECT INTO;ALTER TABLE;DROP TABLE;CREATE TABLE;CREATE PROC;DROP PROC;CREATE SP;DROP SP;CREATE INDEX;DROP INDEX;CREATE VIEW;DROP VIEW;TRUNCATE;CREATE PROCEDURE;DROP PROCEDURE;CREATE FUNCTION;DROP FUNCTION", ";")
		For I = LBound(PP) To UBound(PP)
			If SQL Like "*" & UCase(PP(I)) & " *" Then
				GLOB.AXLentAdmin.Errors("DESTRUCTIVE_SQL").RaiseMe(PP(I))
			End If
		Next

		PP = Split("xp_cmdshell;xp_logininfo;xp_enumgroups;xp_msver;xp_findnextmsg;xp_revokelogin;xp_grantlogin;xp_sprintf;xp_logevent;xp_sqlmaint;xp_loginconfig;xp_sscanf", ";")
		For I = LBound(PP) To UBound(PP)
			' These two scans match anywhere in the text, so any identifier that merely contains a
			' listed name is rejected too.
			If SQL Like ("*" & UCase(PP(I)) & "*") Then
				GLOB.AXLentAdmin.Errors("DESTRUCTIVE_SQL").RaiseMe(PP(I))
			End If
		Next


		PP = Split("sp_configure;sp_dboption;sp_dbremove;sp_detach;sp_executesql;sp_recompile;sp_serveroption;sp_setnetname;sp_tableoption;sp_updateextended;sp_who;sp_add;sp_drop;sp_change;sp_grant;sp_set;sp_revoke;sp_modify;sp_alter;sp_rename;sp_update;sp_alter;sp_update;sp_kill", ";")
		For I = LBound(PP) To UBound(PP)
			If SQL Like ("*" & UCase(PP(I)) & "*") Then
				GLOB.AXLentAdmin.Errors("DESTRUCTIVE_SQL").RaiseMe(PP(I))
			End If
		Next

	End Sub
	''' <summary>
	''' Raises UNSPECIFIED_VARIABLE, with the count and the list, when any pass-through variable is
	''' left in the SQL.
	''' </summary>
	Private Sub AssertNoUnpecifiedPassThroughVariables(ByVal SQL As String)
		Dim CNT As Integer
		Dim strPassThroughVars As String

		strPassThroughVars = GetPassThroughVariableList(SQL, CNT, False)
		If CNT > 0 Then
			'UPGRADE_WARNING: Couldn't resolve default property of object GLOB.AXLentAdmin.Errors(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			GLOB.AXLentAdmin.Errors("UNSPECIFIED_VARIABLE").RaiseMe(CNT, strPassThroughVars)
		End If
	End Sub

	''' <summary>
	''' This is a case-insensitive substring test on the SQL, and it is consulted only after a
	''' failed execution.
	''' </summary>
	Private Function MissngRequiredDateDimensionTable(ByVal SQL As String, ByRef objData As CData) As Boolean
		'checksn if we can find the requried table

		If InStr(UCase(SQL), UCase("ixmerix_tbl_date_dimension")) > 0 Then
			If Not (objData.DoesTableExist("ixmerix_tbl_date_dimension")) Then
				MissngRequiredDateDimensionTable = True
			End If
		End If

	End Function

	Private Function MissngRequiredDateDimensionTableII(ByVal SQL As String, ByRef objData As CData) As Boolean
		'checksn if we can find the requried table

		If InStr(UCase(SQL), UCase("ixmerix_date_dim")) > 0 Then
			If Not (objData.DoesTableExist("ixmerix_date_dim")) Then
				MissngRequiredDateDimensionTableII = True
			End If
		End If

	End Function
	''' <summary>
	''' Copies a recordset through an XML temp file whose name comes from a fresh GUID. The file is
	''' deleted once the copy is open. Because rstX is ByRef, closing the source also sets the
	''' caller's variable to Nothing.
	''' </summary>
	Private Function CloneRecordsetViaTempFile(ByRef rstX As ADODB.Recordset, Optional ByVal CloseSourceRecordsetOncomplete As Boolean = True) As ADODB.Recordset
		On Error GoTo PROC_ERR
		Dim strGUID As String
		Dim rstClone As New ADODB.Recordset


		strGUID = GetGUID()
		strGUID = WrapPath(WinTempPath) & strGUID & ".tmp"
		rstX.Save(strGUID, ADODB.PersistFormatEnum.adPersistXML)
		rstClone.Open(strGUID, "Provider=MSPersist", , ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdFile)
		Kill(strGUID)
		If CloseSourceRecordsetOncomplete Then
			rstX.Close()
			rstX = Nothing
		End If

		CloneRecordsetViaTempFile = rstClone
		Exit Function

PROC_ERR:
		Dim strENGMSG As String
		strENGMSG = Err.Description
		'UPGRADE_WARNING: Couldn't resolve default property of object GLOB.AXLentAdmin.Errors(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		GLOB.AXLentAdmin.Errors("ERROR_CACHING_DATA").RaiseMe(strENGMSG, strGUID)
	End Function

	''' <summary>
	''' Cloning is forced only when the session's UseCacheForMYOB flag is on and the last connection
	''' type name, upper-cased, begins with the tested prefix.
	''' </summary>
	Private Function ForceRecordsetCloningViaFileBeforeUse() As Boolean
		If CBool(GSesh("UseCacheForMYOB")) Then
			If (UCase(GSesh("LastActiveConnectionTypeName"))) Like "MYOB*" Then
				ForceRecordsetCloningViaFileBeforeUse = True
			Else
				ForceRecordsetCloningViaFileBeforeUse = False
			End If
		Else
			ForceRecordsetCloningViaFileBeforeUse = False
		End If
	End Function


	''' <summary>
	''' An external executer writes the result to a GUID-named temp file, which is read back through
	''' MSPersist and then deleted.
	''' </summary>
	Public Function ExecViaFileCache(ByVal Connection As String, ByVal SQL As String) As ADODB.Recordset

		On Error GoTo PROC_ERR

		Dim strGUID As String
		Dim rstX As ADODB.Recordset
		strGUID = GetGUID()
		strGUID = WrapPath(WinTempPath) & strGUID & ".tmp"

		SQL = Replace(SQL, vbCrLf, "  ")
		Call TryGetObject("ALQEXEC.Executer", True, "CANT_GET_OBJECT").CloneRecordsetViaTempFile(Connection, SQL, strGUID)

		rstX = New ADODB.Recordset
		'second call in stages
		rstX.Open(strGUID, "Provider=MSPersist", , ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdFile)
		Kill(strGUID)

		ExecViaFileCache = rstX
		Exit Function
PROC_ERR:
		Dim strENGMSG As String
		strENGMSG = Err.Description
		'UPGRADE_WARNING: Couldn't resolve default property of object GLOB.AXLentAdmin.Errors(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		GLOB.AXLentAdmin.Errors("ERROR_CACHING_DATA").RaiseMe(strGUID, strENGMSG)
		rstX.Open(strGUID, "Provider=MSPersist", , ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdFile)

	End Function

	''' <summary>
	''' Only the SQL and the connection string reach the planner. mobjSQLPlannerObject must be set
	''' first, because it is used without a Nothing check.
	''' </summary>
	Private Function ExecViaCacheSQLPlanner(ByVal ConnectionString As String,
	                      ByVal SQL As String,
	                      ByVal Async As Boolean,
	                      Optional ByVal QueryGovernorLimit As Integer = -1,
	                      Optional ByRef MaxRecords As Integer = -1,
	                      Optional ByRef oReport As PLLIB.IBrowsable = Nothing,
	                      Optional ByVal DataToStack As Boolean = False,
	                      Optional ByVal IncrementLogicalDataSet As Boolean = False,
	                      Optional ByVal AllowNonSelectStatements As Boolean = False,
	                      Optional ByVal CursorLocation As ADODB.CursorLocationEnum = ADODB.CursorLocationEnum.adUseClient,
	                      Optional ByVal CursorType As ADODB.CursorTypeEnum = ADODB.CursorTypeEnum.adOpenStatic) As Object

		Dim objPlanner As CSQLPlanner
		Dim rstX As ADODB.Recordset

		If gblnTracing Then Call TraceLogMsg("Start ExecViaCacheSQLPlanner", "CALL ROUTINE")

		'build the relevant SQL
		'hit the local data
		'hit any supporting data
		'return the recordset
		objPlanner = mobjSQLPlannerObject
		' The planner is the shared object, so it keeps this SQL and connection string after the
		' call.
		objPlanner.SQL = SQL
		objPlanner.ConenctionString = ConnectionString

		rstX = objPlanner.Exec
		'UPGRADE_NOTE: Object objPlanner may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objPlanner = Nothing
		ExecViaCacheSQLPlanner = rstX

		If gblnTracing Then Call TraceLogMsg("End ExecViaCacheSQLPlanner", "CALL ROUTINE")

	End Function

	''' <summary>
	''' Returns the bridge as a late-bound object. A load failure is re-raised as
	''' COM_INTEROP_BRIDGE_LOAD_ERROR with the original message.
	''' </summary>
	Private Function COMInteropBridge() As Object

		Dim objCOMInteropBridge As Object


		On Error GoTo PROC_ERR

		If gblnTracing Then Call TraceLogMsg("Loading COMInteropBridge: " & GetCOMBridgeClassID, "CALL ROUTINE")

		objCOMInteropBridge = TryGetObject("SI.NET4.COM.Bridge", True, "CANT_GET_OBJECT")
		COMInteropBridge = objCOMInteropBridge
		objCOMInteropBridge = Nothing

		Exit Function
PROC_ERR:
		Dim strENGMSG As String
		strENGMSG = Err.Description
		'UPGRADE_WARNING: Couldn't resolve default property of object GLOB.AXLentAdmin.Errors(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		GLOB.AXLentAdmin.Errors("COM_INTEROP_BRIDGE_LOAD_ERROR").RaiseMe(strENGMSG)

	End Function

End Class
