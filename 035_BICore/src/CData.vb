' Wraps one ADODB connection and runs SQL and scripted command batches against it for the rest of
' the program. The connection is built lazily by Connection() from the ConnectionString, Mode and
' IsolationLevel set beforehand, or taken from GIntegrator when the string is "BRIDGED"; every
' query, transaction and schema check goes through that cached object.
' ExecConditionalTransactionBatch interprets an array of script lines (tags such as #IF#, #SET#,
' #GOTO#, #BEGIN_TRANS#) and reports through the Progress, Title, DebugSQL, Error_Renamed and
' Complete events, tagged with a per-run GUID. Failures are pushed onto the shared error stack
' with PushError and re-raised through PopError or named GLOB errors.
Option Explicit On

Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Public Class CData

    ''' <summary>
    ''' Sentinel held in mlngRequestedIsolationLevel by default; while it is unchanged, Connection()
    ''' leaves the driver's own isolation level in place.
    ''' </summary>
    Private Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = -2
    Private Const DEFAULT_CONNECTION_TIMEOUT As Integer = 30

    ''' <summary>
    ''' Connection string set through ConnectionString; the literal "BRIDGED" selects the integrated
    ''' connection path in Connection().
    ''' </summary>
    Private mstrConnection As String
    ''' <summary>
    ''' Cached connection returned by Connection(); Nothing means the next call to Connection()
    ''' builds and opens a new one.
    ''' </summary>
    Private connDB As ADODB.Connection
    ''' <summary>
    ''' Connect mode applied before opening; 0 leaves the provider's default mode untouched.
    ''' </summary>
    Private mlngOpenMode As ADODB.ConnectModeEnum

    ''' <summary>
    ''' Set by Connection() once a connection has been set up and cleared by DisConnect; Reconnect
    ''' leaves it unchanged.
    ''' </summary>
    Private mblnConnected As Boolean

    ''' <summary>
    ''' When True, a connect failure with native error -3398 is reported as
    ''' NO_PERVASIVE_DATABASE_NAME instead of CONNECT_FAIL; Class_Initialize sets it from product
    ''' flags.
    ''' </summary>
    Private mblnUsingPastelAutoConnectionSystem As Boolean

    ''' <summary>
    ''' Every event carries ProcListenGUID, the GUID of the batch run that raised it, so a listener
    ''' such as the progress form, which receives the same GUID, can ignore other runs.
    ''' </summary>
    Public Event Progress(ByVal Percent As Integer, ByVal message As String, ByVal ProcListenGUID As String)
    Public Event Title(ByVal Name As String, ByVal ProcListenGUID As String)
    Public Event Error_Renamed(ByVal Name As String, ByVal ProcListenGUID As String)
    Public Event Complete(ByVal message As String, ByVal ProcListenGUID As String)
    Public Event DebugMessage(ByVal message As String, ByVal ProcListenGUID As String)
    '===============================================================================
    'TERMINATOR revisions

    Private mblnServerSideCursor As Boolean

    '===============================================================================
    'Debug revisions

    Public Event DebugSQL(ByVal SQL As String, ByVal ProcListenGUID As String)
    ''' <summary>
    ''' Raised by ResetVariables each time a #SET# line assigns a script variable, with the variable
    ''' name and its computed value.
    ''' </summary>
    Public Event VariableSet(ByVal VariableName As String, ByVal Value As String)

    '===============================================================================
    'ShellUI revisions
    Public UIInfo As CShellUIInfo

    '===============================================================================
    'LastConnectError revisions

    Private mstrLastConnectError As String

    '===============================================================================
    'NewEventing revisions

    Private mblnFirecBridgeConnectEvents As Boolean
    ''' <summary>
    ''' Passed with the connection string to BeforeDatabaseConnect when mblnFirecBridgeConnectEvents
    ''' is True.
    ''' </summary>
    Private mlngConnectionTypeID As Integer

    '===============================================================================
    'Connection bridging revisions

    Private mobjBridgedConnection As ADODB.Connection

    ''' <summary>
    ''' Requested isolation level, applied once right after a connection opens; holds
    ''' CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL until IsolationLevel is set.
    ''' </summary>
    Private mlngRequestedIsolationLevel As Integer

    ''' <summary>
    ''' Stores the given connection in mobjBridgedConnection; Connection() in this class obtains the
    ''' bridged connection from GIntegrator rather than from this field.
    ''' </summary>
    Public WriteOnly Property BridgedConnection As ADODB.Connection
        Set(ByVal objObjectRecordIntegrationConnection As ADODB.Connection)
            mobjBridgedConnection = objObjectRecordIntegrationConnection
        End Set
    End Property

    ''' <summary>
    ''' When True, Class_Terminate only releases the connection reference instead of closing an open
    ''' connection.
    ''' </summary>
    Public Property ServerSideCursors() As Boolean
        Get
            ServerSideCursors = mblnServerSideCursor
        End Get
        Set(ByVal blnOn As Boolean)
            mblnServerSideCursor = blnOn
        End Set
    End Property

    ''' <summary>
    ''' Takes effect only for connections opened afterwards by Connection(); an already open
    ''' connection is not changed.
    ''' </summary>
    Public WriteOnly Property IsolationLevel As Integer
        Set(ByVal value As Integer)
            mlngRequestedIsolationLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the first Connection() call; a value of 0 means no mode is assigned.
    ''' </summary>
    Public WriteOnly Property Mode() As ADODB.ConnectModeEnum
        Set(ByVal value As ADODB.ConnectModeEnum)
            mlngOpenMode = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the first Connection() call, which raises NO_CONN_STRING when it is still
    ''' empty.
    ''' </summary>
    Public WriteOnly Property ConnectionString() As String
        Set(ByVal strConnection As String)
            mstrConnection = strConnection
        End Set
    End Property

    Public ReadOnly Property Connected() As Boolean
        Get
            Return mblnConnected
        End Get

    End Property

    ''' <summary>
    ''' Returns the SQLState of the first entry in the connection's Errors collection; with no
    ''' connection or no errors the property is left unassigned and returns Nothing.
    ''' </summary>
    Public ReadOnly Property LasteSQLStateErr() As String
        Get
            If (connDB Is Nothing) = False Then
                If connDB.Errors.Count > 0 Then
                    LasteSQLStateErr = connDB.Errors(0).SQLState
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as LasteSQLStateErr but converts the first error's NativeError number to a
    ''' string.
    ''' </summary>
    Public ReadOnly Property LasteNativeErr() As String
        Get
            If (connDB Is Nothing) = False Then
                If connDB.Errors.Count > 0 Then
                    LasteNativeErr = CType(connDB.Errors(0).NativeError, String)
                End If
            End If
        End Get
    End Property

    Public ReadOnly Property LasteSourceErr() As String
        Get


            If (connDB Is Nothing) = False Then
                If connDB.Errors.Count > 0 Then
                    LasteSourceErr = connDB.Errors(0).Source
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Joins the provider's "DBMS Name" and "DBMS Version" connection properties with a space;
    ''' without a connection it returns the unassigned string.
    ''' </summary>
    Public ReadOnly Property LastDBMS() As String
        Get
            Dim strDBMS As String

            If (connDB Is Nothing) = False Then
                strDBMS = connDB.Properties("DBMS Name").Value & " " & connDB.Properties("DBMS Version").Value
            End If

            LastDBMS = strDBMS
        End Get
    End Property
    ''' <summary>
    ''' Read when Connection() handles a failure; see the field mblnUsingPastelAutoConnectionSystem.
    ''' </summary>
    Public Property UsingPastelAutoConnectionSystem() As Boolean
        Get
            UsingPastelAutoConnectionSystem = mblnUsingPastelAutoConnectionSystem
        End Get
        Set(ByVal blnOn As Boolean)
            mblnUsingPastelAutoConnectionSystem = blnOn
        End Set
    End Property
    ''' <summary>
    ''' Holds Err.Description from the most recent failed Connection() call; a later successful
    ''' connect does not clear it.
    ''' </summary>
    Public ReadOnly Property LastConnectError() As String
        Get
            Return mstrLastConnectError
        End Get
    End Property
    ''' <summary>
    ''' When True, Connection() calls GIntegrator.EventHandling.BeforeDatabaseConnect before
    ''' building the connection.
    ''' </summary>
    Public WriteOnly Property FirecBridgeConnectEvents As Boolean
        Set(ByVal value As Boolean)
            mblnFirecBridgeConnectEvents = value
        End Set
    End Property
    ''' <summary>
    ''' Identifier passed to BeforeDatabaseConnect along with the connection string.
    ''' </summary>
    Public WriteOnly Property ConnectionTypeID As Integer
        Set(ByVal value As Integer)
            mlngConnectionTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached connection, creating and opening it on first use, so callers use
    ''' Connection as the gateway for every query. A failure inside goes to Connect_Error, which
    ''' records the message and raises a named error, so callers never receive a half-built result
    ''' through the normal return path.
    ''' </summary>
    Public Function Connection() As ADODB.Connection

        'When BI is invoked to run transparently, under the Integrator's umbrella,
        'BI will piggyback Integration's already-established connection to the 
        'vendor database. Hence, BI can use and modify that connection object.  
        'BI asks the Integrator for it (Integrator.GetIntegratedDatabaseConnection)
        'and such a connection is referred to herein as an "Integrated" connection.
        Dim blnGotIntegratedDatabaseConnection As Boolean
        Dim strDBMS As String
        Dim lngError As Integer

        Dim blnCustomConnection As Boolean

        On Error GoTo Connect_Error

        ' Only the first call, or the first after DisConnect or Reconnect, does any connecting;
        ' later calls go straight to the return.
        If connDB Is Nothing Then
            If Len(mstrConnection) = 0 Then
                GLOB.CData.Errors("NO_CONN_STRING").RaiseMe()
            Else

                ' The before-connect notification is raised for both the bridged and the normal
                ' path, ahead of choosing which one applies.
                If mblnFirecBridgeConnectEvents = True Then _
                    GIntegrator.EventHandling.BeforeDatabaseConnect(mlngConnectionTypeID, mstrConnection)

                ' "BRIDGED" borrows GIntegrator's connection when the integrator exists and
                ' reports UsesIntegratedDatabaseConnection; otherwise it falls back to a fresh,
                ' unopened ADODB.Connection that is still opened with mstrConnection below.
                If mstrConnection = "BRIDGED" Then
                    If GIntegrator IsNot Nothing Then
                        If GIntegrator.FeatureSupport.UsesIntegratedDatabaseConnection Then
                            connDB = CType(GIntegrator.GetIntegratedDatabaseConnection(), ADODB.Connection)
                            blnGotIntegratedDatabaseConnection = True
                        Else
                            connDB = New ADODB.Connection
                        End If
                    Else
                        connDB = New ADODB.Connection
                    End If
                Else
                    connDB = New ADODB.Connection
                End If

                ' A borrowed integrated connection is taken as it is; timeout, mode, open and
                ' isolation steps run only for connections this class creates, and
                ' blnCustomConnection tells the error handler that connDB.Errors can be read.
                If blnGotIntegratedDatabaseConnection = False Then
                    blnCustomConnection = True

                    With connDB
                        .Attributes = 3

                        .ConnectionString = mstrConnection

                        ' The timeout comes from the session value SQLConnectTimeoutGlobal, and
                        ' TrySetConnectionTimeout swallows any error from assigning it.
                        TrySetConnectionTimeout(connDB, CInt(GSesh("SQLConnectTimeoutGlobal")))

                        If mlngOpenMode <> 0 Then
                            .Mode = mlngOpenMode
                        End If

                        On Error GoTo Connect_Error

                        ' Open receives mstrConnection again even though ConnectionString was set
                        ' just above; a failure here jumps to Connect_Error.
                        .Open(mstrConnection)

                        ' Isolation is changed only after Open, because it applies to a live
                        ' connection; the sentinel -2 skips the change.
                        If mlngRequestedIsolationLevel <> CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL Then
                            ChangeConnectionIsolationLevel(connDB, CType(mlngRequestedIsolationLevel, IsolationLevelEnum), False)
                        End If

                    End With


                End If

                ' Set for both the borrowed and the newly opened connection.
                mblnConnected = True

            End If
        End If

        Connection = connDB
        Exit Function

Connect_Error:

        ' Captured first so LastConnectError keeps the message even after the later error-stack
        ' calls change Err.
        mstrLastConnectError = Err.Description

        ' For a connection this class created, the first provider error supplies the SQLState
        ' shown to the user and the native number tested against -3398; otherwise "Unknown" is
        ' reported.
        If blnCustomConnection Then

            If connDB.Errors.Count > 0 Then
                strDBMS = connDB.Errors(0).SQLState
                lngError = connDB.Errors(0).NativeError
            Else
                strDBMS = "Unknown"
            End If

        Else

            strDBMS = "Unknown"

        End If

        ' The error is pushed before being examined so the top of ErrorStack holds this failure's
        ' number and description.
        PushError(Err.Number, Err.Source, mstrLastConnectError, Err.HelpFile, CStr(Err.HelpContext))

        If Not ErrorStack Is Nothing Then
            With ErrorStack(ErrorStack.Count)
                ' Only error number -2147467259 becomes a friendly connection error; any other
                ' number is re-raised unchanged through PopError.
                If IsIn(New Object() {-2147467259}, .Number) Then
                    ' For example, native error -3398 with the auto-connection flag set raises
                    ' NO_PERVASIVE_DATABASE_NAME; native error -3398 with the flag clear raises
                    ' CONNECT_FAIL with the description and SQLState.
                    If lngError = -3398 And mblnUsingPastelAutoConnectionSystem = True Then
                        GLOB.AXLentAdmin.Errors("NO_PERVASIVE_DATABASE_NAME").RaiseMe()
                    Else
                        GLOB.CData.Errors("CONNECT_FAIL").RaiseMe(New Object() {.Description, strDBMS})
                    End If
                Else
                    PopError(CError.RaiseActions.eRaiseAndClear)
                End If
            End With
        Else
            GLOB.CData.Errors("CONNECT_FAIL").RaiseMe(New Object() {mstrLastConnectError, strDBMS})
        End If

    End Function

    ''' <summary>
    ''' Closes the connection if it is open and drops the reference so the next Connection() call
    ''' reconnects; calling it with no connection does nothing.
    ''' </summary>
    Public Sub DisConnect()

        On Error GoTo DisConnect_Error

        If connDB Is Nothing = False Then
            ' Close is called only in the open state, so a connection that failed to open or was
            ' already closed is just released.
            If connDB.State = ObjectStateEnum.adStateOpen Then
                connDB.Close()
            End If

            connDB = Nothing
            mblnConnected = False
        End If

        Exit Sub

DisConnect_Error:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        With ErrorStack(ErrorStack.Count)
            GLOB.CData.Errors("DISCONNECT_FAIL").RaiseMe(.Description)
        End With

    End Sub

    ''' <summary>
    ''' Sets the defaults used by Connection(): no bridge events, driver-default isolation,
    ''' client-side cursors, and the auto-connection flag derived from global product checks.
    ''' </summary>
    Private Sub Class_Initialize()
        mblnFirecBridgeConnectEvents = False

        mlngRequestedIsolationLevel = CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL

        ' The flag is True if any of these global flags or product checks is True.
        mblnUsingPastelAutoConnectionSystem = gblnPastelLowVer Or gblnPastelHighVer _
                                                Or IsPastelAuditorBIProduct() Or IsBIEngine() _
                                                Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() _
                                                Or IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct()

        mblnServerSideCursor = False
    End Sub

    ''' <summary>
    ''' Runs the initialisation routine, since the class keeps Class_Initialize as its setup
    ''' routine.
    ''' </summary>
    Public Sub New()
        Class_Initialize()
    End Sub

    ''' <summary>
    ''' Releases the connection with errors ignored, so teardown continues even if Close fails.
    ''' </summary>
    Private Sub Class_Terminate()

        On Error Resume Next

        If Not connDB Is Nothing Then
            ' With ServerSideCursors on, the connection is not closed here; only this object's
            ' reference is dropped.
            If Not ServerSideCursors Then
                If connDB.State = ObjectStateEnum.adStateOpen Then
                    connDB.Close()
                End If
            End If
            connDB = Nothing
        End If

        mobjBridgedConnection = Nothing

    End Sub

    ''' <summary>
    ''' Runs one SQL statement inside its own transaction: commit on success, rollback then re-raise
    ''' through the error stack on failure.
    ''' </summary>
    Public Sub ExecTransaction(ByVal strSQL As String)

        Dim objError As ErrObject

        ' BeginTrans is outside the Resume Next region, so a failure to start the transaction is
        ' raised directly to the caller.
        Connection.BeginTrans()

        ' Errors from Execute are kept in Err so the rollback can run before the error is raised
        ' again.
        On Error Resume Next

        Connection.Execute(strSQL)

        ' Keeps a reference to the Err object so Source, HelpFile and HelpContext can be read for
        ' PushError.
        objError = Err

        If Err.Number <> 0 Then
            PushError(Err.Number, objError.Source, Err.Description, objError.HelpFile, CStr(objError.HelpContext))
            Err.Clear()

            On Error GoTo 0

            ' Error trapping is restored before rolling back, so a failed rollback raises
            ' immediately rather than being swallowed.
            Connection.RollbackTrans()

            PopError(CError.RaiseActions.eRaiseAndClear)
        Else

            On Error GoTo 0


            Connection.CommitTrans()

        End If

        objError = Nothing

    End Sub

    ''' <summary>
    ''' Repeats ExecTransaction while it fails with error -2147467259, up to LockRetries extra
    ''' attempts with LockRetryDelays seconds between them; whatever error remains after the loop
    ''' goes through PushError and PopError.
    ''' </summary>
    Public Sub ExecTransactionWithLockRetries(ByVal strSQL As String, ByVal LockRetries As Object,
                                              ByVal LockRetryDelays As Integer, Optional ByVal LockRetryLogging As Boolean = False)

        Dim i As Integer

        i = 0
        Do
            On Error Resume Next

            ' Each attempt is a complete transaction, so a retry starts from a rolled-back state.
            ExecTransaction(strSQL)

            '-2147467259 = [Pervasive][ODBC Client Interface][LNA]11000
            If Err.Number = -2147467259 And i < LockRetries Then
                ' For example, LockRetries = 3 allows four attempts in all: i counts the retries,
                ' and the fourth failure leaves the loop with the error still in Err.
                i = i + 1
                DelaySleep(LockRetryDelays * 1000, False, 10)
            Else
                Exit Do
            End If

        Loop

        ' Whatever Err holds after the loop, zero on success or the last failure, is pushed and
        ' handed to PopError for raising.
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))

        On Error GoTo 0
        PopError(CError.RaiseActions.eRaiseAndClear)

        ' Logs a warning only when LockRetryLogging is on and at least one retry was needed; on
        ' the success path i is the number of retries it took.
        If LockRetryLogging And i > 0 Then
            My.Application.Log.WriteEntry("Transaction required " & i & " retries before success.", TraceEventType.Warning)
        End If

    End Sub

    ''' <summary>
    ''' Runs every non-empty line of arrSQLCommands inside one transaction and commits at the end; a
    ''' failing line rolls the whole batch back before its error is raised through PopError.
    ''' </summary>
    Public Sub ExecTransactionBatch(ByVal arrSQLCommands As Object)


        Dim intC As Integer
        Dim strCmd As String
        Dim objError As ErrObject

        Connection.BeginTrans()

        ' Works with any lower bound because the loop runs from LBound to UBound of the passed
        ' array.
        For intC = LBound(arrSQLCommands) To UBound(arrSQLCommands)
            On Error Resume Next
            strCmd = arrSQLCommands(intC)

            ' Line breaks are flattened to spaces and the result is trimmed, so lines that are
            ' blank or whitespace-only are skipped.
            strCmd = Replace(strCmd, vbCrLf, " ")
            strCmd = Trim(strCmd)

            If strCmd > "" Then
                Connection.Execute(strCmd)
            End If
            objError = Err

            If Err.Number <> 0 Then
                PushError(Err.Number, objError.Source, Err.Description, objError.HelpFile, CStr(objError.HelpContext))
                Err.Clear()

                On Error GoTo 0

                ' Trapping is restored before the rollback so an error there is not hidden by
                ' Resume Next.
                Connection.RollbackTrans()

                PopError(CError.RaiseActions.eRaiseAndClear)
            Else

                On Error GoTo 0
            End If

            objError = Nothing
        Next

        ' The commit is reached after all lines have run without a raised error.
        Connection.CommitTrans()

    End Sub

    ''' <summary>
    ''' Interprets script lines one by one. Each line is cleaned, has system and script variables
    ''' substituted, may be guarded by #IF#, and is then dispatched on its leading #TAG#, ":" label,
    ''' "--" comment or plain SQL. Labels are indexed up front, #SET# values are computed as the
    ''' cursor passes them, and transactions are tracked in intPrevSessionAppTransDepth so an
    ''' unhandled error rolls back one level. The method calls itself for #SQL_WITH_TABLE_CHECKS#,
    ''' which the static intBF depth counter accounts for.
    ''' </summary>
    Public Sub ExecConditionalTransactionBatch(ByVal arrSQLCommands As Object,
                                               Optional ByVal ShowProgress As Boolean = False,
                                               Optional ByVal ProgressCaption As String = "Progress",
                                               Optional ByVal Debugging As Boolean = False,
                                               Optional ByVal FileName As String = "",
                                               Optional ByVal ApplyImplicitTransaction As Boolean = False,
                                               Optional ByRef ShowErroneosScripts As Boolean = False,
                                               Optional ByRef IgnoreThisConnectionNativeErrorNumber As Integer = 0,
                                               Optional ByVal RequiresAccessToSQLTranslation As Boolean = False)

        'Example of start of a conditional transaction bacth
        '"#IF# ({MB_VALUE} = SELECT metabase_version FROM master) THEN {True} {" 
        'Usage {MB_VALUE} = SELECT metabase_version FROM master 

        'TRANSACTION BATCH
        'Any file being executed using this function is expected to NOT contain 'begin trans' or 'commit trans' statements
        'but rather to contain:
        '.. #BEGIN_TRANS#
        '.. ##
        '.. ##
        '.. #COMMIT_TRANS#

        Static intBF As Integer

        Dim strCmd As String
        Dim strCondition As String
        Dim strCondLHS As String
        Dim strCondRHS As String
        Dim strInstruct As String
        Dim strAauxInstruct As String

        'Current label ordering is maintained in this Collection
        Dim AppData As Collection
        ' Script variables keyed by their @NAME@ text; filled by ResetVariables and applied to
        ' each command by SubstituteScriptVars.
        Dim AppVar As Collection

        Dim intCmd As Integer
        ' Count of transactions this run has opened and not yet closed; the implicit transaction
        ' starts it at 1, #BEGIN_TRANS# adds one, and commit, rollback and abort subtract one.
        Dim intPrevSessionAppTransDepth As Integer
        Dim blnEvaluates As Boolean

        Dim blnContinueOnError As Boolean
        Dim blnConfirm As Boolean
        Dim strProgText As String
        Dim objError As ErrObject
        Dim strFileText As String
        Dim lngRowsAffected As Integer
        Dim ProcListenGUID As String
        Dim blnExitAfterRun As Boolean
        Dim lngExitCode As Integer

        Dim strRowsAffectedMsg As String
        strRowsAffectedMsg = GLOB.AXLentAdmin.GetLabel("STAT_ROWS_AFFECTED", Nothing)

        Dim prog As frmProgress

        ' Static depth counter shared by nested calls: it is 1 for a top-level run and higher
        ' inside the recursive table-check run, and it is decremented on every exit path.
        intBF = intBF + 1

        ' A fresh GUID per run ties this run's events to its own progress form and debug listener.
        ProcListenGUID = GetGUID()

        If ShowProgress = True Then

            prog = New frmProgress
            With prog
                .parent = Me

                'Set the GUID and enable listening
                .ListenGUID = ProcListenGUID

                .Title = ProgressCaption
                .ProgressBackColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White)
                .ProgressColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Black)
            End With

            ' A nested run (depth above 1) draws its progress form in a different colour and
            ' raises it one form-height, while a top-level run raises it two heights, so the forms
            ' do not sit on top of each other.
            If intBF > 1 Then
                With prog
                    .ProgressColor = &H8000
                    .Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) - VB6.PixelsToTwipsY(.Height) * 1))
                End With
            Else
                With prog
                    .Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) - VB6.PixelsToTwipsY(.Height) * 2))
                End With
            End If

            Load(prog)

            If Debugging Then
                Load(My.Forms.frmTerminalDebug)
                My.Forms.frmTerminalDebug.Parent = Me
                My.Forms.frmTerminalDebug.Show()
            End If

            If ProgressCaption > "" Then
                prog.Text = ProgressCaption
            End If

            RaiseEvent Progress(0, "", ProcListenGUID)

            If Me.UIInfo IsNot Nothing Then
                prog.UIInfo = UIInfo
            End If

            prog.Show()

        End If

        ' In metabase-update launch mode, or when ApplyImplicitTransaction is set, the whole batch
        ' runs inside one outer transaction that the final commit or the error handler closes.
        If eLaunchMode = eRunMode.eMetabaseUpdate Or ApplyImplicitTransaction Then
            intPrevSessionAppTransDepth = 1
            Connection.BeginTrans()
            If Debugging Then RaiseEvent DebugSQL("BEGIN TRANSACTION", ProcListenGUID)
        End If

        ' First pass with DoLabels: records every ":label" line's index so #GOTO# can jump forward
        ' as well as back.
        ResetVariables(arrSQLCommands, AppData, AppVar, 0, True, False, FileName)

        For intCmd = LBound(arrSQLCommands) To UBound(arrSQLCommands)

            ' Percent is the index over the upper bound, with 1 used for a one-line array. For
            ' example, intCmd 2 with UBound 4 reports 50.
            RaiseEvent Progress(CType(100 * (intCmd / IIf(UBound(arrSQLCommands) = 0, 1, UBound(arrSQLCommands))), Integer), CType(arrSQLCommands(intCmd), String), ProcListenGUID)

            On Error GoTo EH
            ' Evaluates a #SET# found on the previous line, so a variable becomes usable from the
            ' line after its #SET#; a failure jumps to EH.
            ResetVariables(arrSQLCommands, AppData, AppVar, intCmd, False, True, "")
            On Error GoTo 0

            'Parse out tags and execute command

            strCmd = CType(arrSQLCommands(intCmd), String)
            ' Line breaks become spaces before tag parsing, so multi-line statements are parsed as
            ' one line.
            strCmd = CType(MetaDataEntitySubstitute(Replace(strCmd, vbCrLf, " ")), String)
            strCmd = Trim(strCmd)

            strFileText = strCmd

            If strCmd > "" Then

                ' System variables are substituted before script variables, and both before #IF#
                ' is parsed, so conditions can use either kind.
                strCmd = CType(SubstituteSysVars(strCmd, False, False, False, Nothing, Nothing, False), String)

                strCmd = SubstituteScriptVars(strCmd, AppVar)

                ' Syntax is "#IF# {LHS} op {RHS} #THEN# command". For "#IF# {SELECT x FROM t} =
                ' {1} #THEN# #MSG# hi", the condition becomes "{SELECT x FROM t} = {1}", strCmd
                ' becomes "#MSG# hi", LHS "SELECT x FROM t", operator "=", instruction "1".
                If Left(strCmd, 4) = "#IF#" Then
                    strCondition = Trim(Mid(strCmd, 5))
                    strCondition = Trim(Left(strCondition, InStr(strCondition, "#THEN#") - 1))
                    strCmd = Trim(Mid(strCmd, InStr(strCmd, "#THEN#") + 6))

                    ' The LHS runs up to the first "}", and the operator is the text between that
                    ' and the next "{"; a "}" inside the LHS text would cut it short.
                    strCondLHS = Trim(Left(strCondition, InStr(strCondition, "}")))
                    strCondition = Mid(strCondition, InStr(strCondition, "}") + 1)
                    strCondRHS = Trim(Left(strCondition, InStr(strCondition, "{") - 1))
                    strInstruct = Trim(Mid(strCondition, InStr(strCondition, "{")))

                    'strip outer {} from rhs and lhs
                    strCondLHS = Replace(Replace(strCondLHS, "{", ""), "}", "")
                    ' Only the LHS and the instruction have their braces removed; strCondRHS is
                    ' the bare operator passed to Evaluate.
                    strInstruct = Replace(Replace(strInstruct, "{", ""), "}", "")

                    On Error GoTo EH


                    ' The LHS is resolved by prefix: SELECT runs a single-value query, SHELL runs
                    ' the text after "SHELL " and uses its result, the *_EXISTS checks become "1"
                    ' or "0", and METABASE_VER reads the master table.
                    If UCase(Left(strCondLHS, 6)) = "SELECT" Then
                        strCondLHS = CType(GetDataValue(strCondLHS), String)
                    ElseIf UCase(Left(strCondLHS, 5)) = "SHELL" Then
                        strCondLHS = CStr(ShellAndWaitII(Mid(strCondLHS, 7)))
                    ElseIf UCase(Left(strCondLHS, 11)) = "FILE_EXISTS" Then
                        strCondLHS = Trim(Mid(strCondLHS, 12))
                        ' CInt(True) is -1, so Abs gives "1" for an existing file and "0"
                        ' otherwise; the RHS in the script must compare against those strings.
                        strCondLHS = CStr(System.Math.Abs(CInt(DoesFileExist(strCondLHS, False))))
                    ElseIf UCase(Left(strCondLHS, 12)) = "TABLE_EXISTS" Then
                        strCondLHS = Trim(Mid(strCondLHS, 13))
                        strCondLHS = CStr(System.Math.Abs(CInt(DoesTableExist(strCondLHS))))

                    ElseIf UCase(Left(strCondLHS, 11)) = "VIEW_EXISTS" Then
                        strCondLHS = Trim(Mid(strCondLHS, 12))
                        strCondLHS = CStr(System.Math.Abs(CInt(DoesViewExist(strCondLHS))))

                    ElseIf UCase(Left(strCondLHS, Len("INDEX_EXISTS"))) = "INDEX_EXISTS" Then
                        strCondLHS = Trim(Mid(strCondLHS, Len("INDEX_EXISTS") + 1))
                        strCondLHS = CStr(System.Math.Abs(CInt(DoesIndexExist(strCondLHS))))

                    ElseIf UCase(Left(strCondLHS, 12)) = "METABASE_VER" Then
                        strCondLHS = CType(GetDataValue("SELECT metabase_version FROM master"), String)
                    End If


                    ' A SELECT on the right-hand side is also run as a single-value query before
                    ' comparing.
                    If UCase(Left(strInstruct, 6)) = "SELECT" Then

                        strInstruct = CType(GetDataValue(strInstruct), String)

                    End If

                    ' Any error raised while resolving or evaluating the condition goes to EH
                    ' instead of running the command.
                    blnEvaluates = Evaluate(strCondLHS, strCondRHS, strInstruct)

                    On Error GoTo 0

                Else
                    blnEvaluates = True
                End If

                ' After #CONFIRM#, each line whose condition holds also needs a Yes from the user;
                ' a No skips it like a false condition.
                If blnConfirm Then
                    blnEvaluates = CBool(blnEvaluates And
                                         MsgBox(GLOB.AXLentAdmin.GetLabel("PROMPT_CONFIRM_ACTION", strCmd),
                                                MsgBoxStyle.YesNo Or MsgBoxStyle.Question,
                                                GLOB.AXLentAdmin.GetLabel("HEAD_PROMPT_CONFIRM_ACTION", Nothing),
                                                "", 0) _
                                                = MsgBoxResult.Yes)
                End If

                If blnEvaluates Then

                    ' The tag is the text from the leading "#" to the next "#". For "#MSG# hello",
                    ' Mid from 2 finds "#" at 4, so strProgText is the first 5 characters "#MSG#"
                    ' and strCmd becomes "hello".
                    If Left(strCmd, 1) = "#" Then
                        strProgText = Left(strCmd, InStr(Mid(strCmd, 2), "#") + 1)
                        strCmd = Trim(Mid(strCmd, Len(strProgText) + 1))
                    ElseIf Left(strCmd, 2) = "--" Then
                        strProgText = "#COMMENT#"
                    Else
                        If Left(strCmd, 1) = ":" Then
                            strProgText = "#LABEL#"
                            strCmd = Mid(strCmd, 2)
                        Else
                            strProgText = "#SQL#"
                            strCmd = strCmd
                        End If
                    End If


                    ' #ERROR#/#ERR# raises a user-defined error under Resume Next, so it ends up
                    ' in Err and is handled at EH like any other failure.
                    If strProgText = "#ERROR#" Or strProgText = "#ERR#" Then
                        On Error Resume Next
                        GLOB.AXLentAdmin.Errors("ALR_DEFINED_ERROR").RaiseMe(New Object() {strCmd})


                    ElseIf strProgText = "#MSG#" Then    'SYNTAX : #MSG# this is the message

                        MsgBox(strCmd, MsgBoxStyle.Information, MsgHeadMessage(), "", 0)
                    ElseIf strProgText = "#DEBUG#" Then

                        If Debugging Then
                            RaiseEvent DebugMessage(strCmd, ProcListenGUID)
                        End If

                    ElseIf strProgText = "#TITLE#" Then

                        RaiseEvent Title(strCmd, ProcListenGUID)

                    ElseIf strProgText = "#END#" Then

                        ' #END# stops the loop but still runs the final commit and completion
                        ' below.
                        Exit For

                    ElseIf strProgText = "#ON_ERROR_BREAK#" Then

                        ' Switches how EH treats later failures: break rolls back one level and
                        ' re-raises, continue clears the error and carries on.
                        blnContinueOnError = False

                    ElseIf strProgText = "#ON_ERROR_CONTINUE#" Then

                        blnContinueOnError = True

                    ElseIf strProgText = "#CONFIRM#" Then

                        blnConfirm = True

                    ElseIf strProgText = "#NO_CONFIRM#" Then

                        blnConfirm = False

                    ElseIf strProgText = "#ABORT#" Then

                        ' #ABORT# rolls back one level and jumps past the final commit and the
                        ' Complete event; intBF is decremented here because that path skips the
                        ' normal decrement.
                        Connection.RollbackTrans()
                        intPrevSessionAppTransDepth = intPrevSessionAppTransDepth - 1

                        intBF = intBF - 1

                        GoTo Abort_Batch

                    ElseIf strProgText = "#SHELL#" Then
                        On Error Resume Next
                        Shell(strCmd, AppWinStyle.NormalFocus, False, -1)

                    ElseIf strProgText = "#SHELL_WAIT#" Then

                        ShellAndWaitII(strCmd)

                    ElseIf strProgText = "#FILECOPY#" Then

                        Dim intpos As Integer
                        Dim strSource As String
                        Dim strTarget As String

                        On Error Resume Next
                        ' The source may be quoted; the split point is a closing quote followed by
                        ' a space, else the first space. For example, "C:\a b.txt" D:\c.txt splits
                        ' after the quote, and both parts lose their quotes.
                        intpos = InStr(strCmd, Chr(34) & " ")
                        If intpos <= 0 Then
                            intpos = InStr(strCmd, " ")
                        End If
                        If intpos <= 0 Then
                            GLOB.AXLentAdmin.Errors("NO_TARGET_FILE_SPECIFIED_FOR_FILECOPY").RaiseMe(New Object() {strCmd})
                        Else
                            strSource = Left(strCmd, intpos - 1)
                            strSource = Trim(Replace(strSource, Chr(34), ""))
                            strTarget = Mid(strCmd, intpos + 1)
                            strTarget = Trim(Replace(strTarget, Chr(34), ""))
                            If DoesFileExist(strSource, True) Then
                                FileCopy(strSource, strTarget)
                            End If
                        End If

                    ElseIf strProgText = "#GOTO#" Then

                        ' AppData maps label to line index, and jumping to Next_intCmd lets the
                        ' For loop's increment run, so execution resumes on the line after the
                        ' label; an unknown label raises from the Collection lookup.
                        intCmd = CType(AppData(strCmd), Integer)
                        GoTo Next_intCmd

                    ElseIf strProgText = "#MB_QUERY#" Then 'SYNTAX : #MB_QUERY# this is the SELECT/DELETE/UPDATE etc SQL STATEMENT
                        ' Runs through the GData instance's ExecTransaction in a transaction of
                        ' its own, separate from the depth this batch tracks.
                        GData.ExecTransaction(strCmd)

                    ElseIf strProgText = "#PUP#" Or strProgText = "#ALR#" Then 'SYNTAX : #PUP# this is the filename as a fully formed path

                        On Error Resume Next

                        If DoesFileExist(strCmd, False) Then
                            UpdateMetabase(strCmd, False, True, Nothing)
                        Else
                            GLOB.AXLentAdmin.Errors("ALR_FILE_MISSING").RaiseMe(New Object() {strCmd})
                        End If

                    ElseIf strProgText = "#MB_VALUE#" Then 'SYNTAX : #MB_VALUE# this is the select <something on its own> to be evaluated as the non-empty MESSAGEBOX body text

                        strAauxInstruct = CType(GetDataValue(strCmd), String)

                        MsgBox(strAauxInstruct, MsgBoxStyle.OkOnly, "", "", 0)

                    ElseIf strProgText = "#REP_RUN#" Or strProgText = "#ETL_RUN#" Then 'SYNTAX : #REP_RUN# this is the REPID only

                        On Error Resume Next
                        If Not IsNumeric(strCmd) Then
                            strCmd = CType(GetReportIDFromFunctionalGUID(strCmd), String)
                        End If

                        ' A non-numeric argument is treated as a functional GUID and mapped to a
                        ' report ID first; failures stay in Err for EH.
                        ShellReport(CType(strCmd, Integer), False, gblnUnattendedExec, False)

                    ElseIf strProgText = "#REP_RUN_WAIT#" Or strProgText = "#ETL_RUN_WAIT#" Then 'SYNTAX : #REP_RUN# this is the REPID only

                        On Error Resume Next
                        If Not IsNumeric(strCmd) Then
                            strCmd = CType(GetReportIDFromFunctionalGUID(strCmd), String)
                        End If

                        ShellReport(CType(strCmd, Integer), True, gblnUnattendedExec, False)


                    ElseIf strProgText = "#REP_IMPORT#" Then 'SYNTAX : #REP_IMPORT# REPID|FILENAME|PATH

                        On Error Resume Next

                        Dim arrImportCmd As Object
                        Dim lngBaseIndex As Integer

                        ' Fields are REPID|FILENAME|PATH, but the call passes the third field as
                        ' the integer ID and the first two as the file arguments, matching the
                        ' field order of #REP_IMPORT_WITH_CHECK#.
                        arrImportCmd = Split(strCmd, "|")
                        lngBaseIndex = LBound(arrImportCmd)

                        ImportEvdaviaReport(CInt(arrImportCmd(lngBaseIndex + 2)), "", "", CStr(arrImportCmd(lngBaseIndex)), CStr(arrImportCmd(lngBaseIndex + 1)), True, "", False)

                    ElseIf strProgText = "#REP_IMPORT_WITH_CHECK#" Then 'SYNTAX : #REP_IMPORT_WITH_CHECK# FILENAME|PATH|REPID|COMPARE_TO_EXISTING

                        On Error Resume Next

                        Dim arrImportCmd As Object
                        Dim lngBaseIndex As Integer

                        ' Fields are FILENAME|PATH|REPID|COMPARE_TO_EXISTING; the import runs only
                        ' if the first field names an existing file, otherwise a missing-file
                        ' error is raised into Err.
                        arrImportCmd = Split(strCmd, "|")
                        lngBaseIndex = LBound(arrImportCmd)

                        If DoesFileExist(CStr(arrImportCmd(lngBaseIndex)), False) Then
                            ImportEvdaviaReport(CInt(arrImportCmd(lngBaseIndex + 2)), "", "", CStr(arrImportCmd(lngBaseIndex)), CStr(arrImportCmd(lngBaseIndex + 1)), True, CType(arrImportCmd(lngBaseIndex + 3), String), False)
                        Else
                            GLOB.AXLentAdmin.Errors("ALR_DEFINED_ERROR").RaiseMe(New Object() {GLOB.AXLentAdmin.GetLabel("ERR_MISSING_FILE", arrImportCmd(lngBaseIndex))})
                        End If

                    ElseIf strProgText = "#PROCESS_EXIT#" Then 'SYNTAX : #PROCESS_EXIT# <exit_code> check pupdates for usage of this function

                        ' The exit code is saved and the loop ends; the process exits only after
                        ' the commit and form cleanup at the end of the method.
                        blnExitAfterRun = True

                        lngExitCode = CInt(strCmd)

                        Exit For

                    ElseIf strProgText = "#COMMENT#" Then

                        'do nothing

                    ElseIf strProgText = "#ASSERT_MB_VER#" Then 'SYNTAX: #ASSERT_MB_VER# MBVER

                        ' Without feature 20 the assertion raises directly, with intBF lowered
                        ' first because the raise leaves the method; a version mismatch instead
                        ' raises under Resume Next and is handled at EH.
                        If Not FeatureSupported(20) Then
                            intBF = intBF - 1
                            GLOB.AXLentAdmin.Errors("INVALID_MB_VERSION").RaiseMe()
                        Else


                            If GetDataValue("SELECT metabase_version FROM master") <> strCmd Then
                                On Error Resume Next
                                GLOB.AXLentAdmin.Errors("INVALID_MB_VERSION").RaiseMe()
                            End If


                        End If

                    ElseIf strProgText = "#LABEL#" Then

                    ElseIf strProgText = "#INFO_MESSAGE#" Then

                    ElseIf strProgText = "#SET#" Then

                    ElseIf strProgText = "#BEGIN_TRANS#" Then 'allows script to give out begin trans commands

                        ' Script-issued transactions nest on top of any implicit one and are
                        ' counted so EH and the end of the run know how many remain open.
                        Connection.BeginTrans()
                        intPrevSessionAppTransDepth = intPrevSessionAppTransDepth + 1
                        If Debugging Then RaiseEvent DebugSQL("BEGIN TRANSACTION", ProcListenGUID)
                    ElseIf strProgText = "#COMMIT_TRANS#" Then 'allows script to give out commit commands

                        Connection.CommitTrans()
                        intPrevSessionAppTransDepth = intPrevSessionAppTransDepth - 1
                        If Debugging Then RaiseEvent DebugSQL("COMMIT TRANSACTION", ProcListenGUID)
                    ElseIf strProgText = "#ROLLBACK_TRANS#" Then 'allows script to give out rollback commands
                        Connection.RollbackTrans()
                        intPrevSessionAppTransDepth = intPrevSessionAppTransDepth - 1
                        If Debugging Then RaiseEvent DebugSQL("ROLLBACK TRANSACTION", ProcListenGUID)
                    ElseIf strProgText = "#SQL#" Or strProgText = "#SQL_WITH_TABLE_CHECKS#" Then 'unstructured execution

                        On Error Resume Next

                        If Debugging Then RaiseEvent DebugSQL(strCmd, ProcListenGUID)

                        ' The raw statement is reported before translation and the translated one
                        ' after it, so the debug view shows both.
                        If RequiresAccessToSQLTranslation Then
                            strCmd = TranslateAccessETLToSQL(strCmd)
                            If Debugging Then RaiseEvent DebugSQL(strCmd, ProcListenGUID)
                        End If

                        lngRowsAffected = 0

                        On Error Resume Next

                        If Trim$(Replace(Replace(strCmd, vbCrLf, " "), vbCr, " ")) > "" Then

                            Dim mconTempConnection As ADODB.Connection

                            ' The connection is kept only when a native error number is to be
                            ' ignored, so its Errors collection can be read after Execute.
                            If IgnoreThisConnectionNativeErrorNumber <> 0 Then
                                mconTempConnection = Connection()
                            End If

                            ' The statement carries a table-check prefix; a generated script built
                            ' from it is first run through a recursive call, then the prefix up to
                            ' the first "}" is removed before executing the rest.
                            If strProgText = "#SQL_WITH_TABLE_CHECKS#" Then
                                On Error GoTo 0
                                Dim arrSQL As Object
                                ' The generated script is split on ">>" into separate lines for
                                ' the nested run.
                                arrSQL = Split(BuildTableExistenceCheckScript(strCmd), ">>")

                                ExecConditionalTransactionBatch(arrSQL, ShowProgress, ProgressCaption, Debugging,, ApplyImplicitTransaction,
                                                                RequiresAccessToSQLTranslation:=RequiresAccessToSQLTranslation)

                                On Error Resume Next

                                strCmd = StripTableCheckSyntaxFromSQL(strCmd)
                            End If

                            ' Errors stay in Err under Resume Next and are handled at EH after the
                            ' row count message.
                            Call Connection.Execute(strCmd, lngRowsAffected)

                            ' A failure whose last provider error carries the native number given
                            ' in IgnoreThisConnectionNativeErrorNumber is cleared and treated as
                            ' success.
                            If IgnoreThisConnectionNativeErrorNumber <> 0 Then
                                If Err.Number <> 0 Then
                                    If mconTempConnection.Errors.Count > 0 Then
                                        If CType(mconTempConnection.Errors(mconTempConnection.Errors.Count - 1).NativeError, Integer) = IgnoreThisConnectionNativeErrorNumber Then
                                            Err.Clear()
                                        End If
                                    End If
                                End If

                                mconTempConnection = Nothing
                            End If
                        End If

                        ' Reported for every #SQL# line, even a failed one; "%1" in the label is
                        ' replaced by the count, which stays 0 when nothing ran.
                        RaiseEvent DebugMessage(vbCrLf & Replace(strRowsAffectedMsg, "%1", CType(lngRowsAffected, String)), ProcListenGUID)

                    End If
                End If

            End If

' Reached both by falling through after each command and by On Error GoTo EH, so a zero Err means
' the line succeeded.
EH:

            ' Keeps the Err object so its Source and help details can be pushed after
            ' Err.Description is read.
            objError = Err


            If Err.Number <> 0 Then

                RaiseEvent Error_Renamed(vbCrLf & "ERROR OCCURRED : " & Err.Description & IIf(ShowErroneosScripts, vbCrLf & vbCrLf & strCmd, ""), ProcListenGUID)

                PushError(Err.Number, objError.Source, Err.Description & IIf(ShowErroneosScripts, vbCrLf & vbCrLf & strFileText, ""), objError.HelpFile, CStr(objError.HelpContext))

                Err.Clear()

                On Error GoTo 0

                ' In continue mode the pushed error is cleared without raising and the next line
                ' runs.
                If blnContinueOnError Then
                    PopError(CError.RaiseActions.eClearNoRaise)
                Else

                    If ShowProgress Then
                        prog.Close()
                        prog.parent = Nothing
                        prog = Nothing
                    End If

                    ' Only one transaction level is rolled back here before the error is raised.
                    If intPrevSessionAppTransDepth > 0 Then
                        Connection.RollbackTrans()
                        intPrevSessionAppTransDepth = intPrevSessionAppTransDepth - 1

                        RaiseEvent DebugSQL("ROLLBACK_TRANSACTION", ProcListenGUID)
                    End If

                    ' Complete and the intBF decrement happen before PopError because the raise
                    ' leaves the method.
                    RaiseEvent Complete("Press Enter to Continue", ProcListenGUID)

                    intBF = intBF - 1

                    If Debugging Then
                        PopError(CError.RaiseActions.eRaiseAndClear)
                    Else
                        PopError(CError.RaiseActions.eRaiseAndClear)
                    End If
                End If
            Else
                On Error GoTo 0
            End If

            objError = Nothing

' Jump target for #GOTO#; the short sleep runs between every pair of lines.
Next_intCmd:
            Call Sleep(10)
        Next

        ' Commits one level of any transaction still open at the end of the run.
        If intPrevSessionAppTransDepth >= 1 Then
            Connection.CommitTrans()
            intPrevSessionAppTransDepth = intPrevSessionAppTransDepth - 1
            If Debugging Then RaiseEvent DebugSQL("COMMIT TRANSACTION", ProcListenGUID)
        End If

        intBF = intBF - 1

        ' Only the outermost run raises the completion prompt; nested table-check runs return
        ' silently.
        If intBF = 0 Then

            RaiseEvent Complete(GLOB.AXLentAdmin.GetLabel("PROMPT_ENTER_TO_CONTINUE", Nothing), ProcListenGUID)

        End If

' Shared exit for normal completion and #ABORT#: closes this run's progress form and performs any
' #PROCESS_EXIT# request.
Abort_Batch:
        If ShowProgress Then
            prog.parent = Nothing
            prog.Close()
            prog = Nothing
        End If

        ' Disconnects before ExitApp when a connection is held.
        If blnExitAfterRun Then
            If Connected Then Me.DisConnect()
            ExitApp(lngExitCode)
        End If

    End Sub

    Private Function SubstituteScriptVars(strCmd As String, ByRef clnVariables As Collection) As String

        Dim CL_VAR As CIDValPair

        If Not clnVariables Is Nothing Then
            For Each CL_VAR In clnVariables
                strCmd = Replace(strCmd, CL_VAR.ID, CL_VAR.Value)
            Next
        End If

        SubstituteScriptVars = strCmd
    End Function

    ''' <summary>
    ''' With DoLabels it scans every line and records ":label" positions; with DoVariables it
    ''' evaluates only a #SET# on line CommandCursor - 1. The batch calls it once for labels and
    ''' then once per line for variables, so a #SET# is evaluated just as the cursor moves past it.
    ''' </summary>
    Private Sub ResetVariables(ByRef arrSQLCommands As Object, ByRef ClnLabels As Collection,
                               ByRef clnVariables As Collection, ByVal CommandCursor As Integer,
                               ByVal DoLabels As Boolean, ByVal DoVariables As Boolean,
                               Optional ByVal FileName As String = "")

        Dim i As Integer
        Dim strItem As String
        Dim strVar As String
        Dim strInstruct As String
        Dim CL_VAR As CIDValPair
        Dim FromCmd As Integer
        Dim ToCmd As Integer

        Dim strTransientMessage As String

        ' At the first line there is no previous line to evaluate, so a variables-only call does
        ' nothing.
        If CommandCursor = LBound(arrSQLCommands) And Not DoLabels Then Exit Sub

        If DoLabels Then
            FromCmd = LBound(arrSQLCommands) : ToCmd = UBound(arrSQLCommands)
        Else
            'Only set variables up to now
            FromCmd = CommandCursor - 1 : ToCmd = CommandCursor - 1
        End If

        ' Each line gets the same cleaning and system-variable substitution as in the batch, so
        ' labels and #SET# names compare the same way.
        For i = FromCmd To ToCmd
            strItem = CType(MetaDataEntitySubstitute(Trim(CType(arrSQLCommands(i), String))), String)
            strItem = Trim(Replace(strItem, vbCrLf, " "))
            strItem = CType(SubstituteSysVars(strItem, False, False, False, Nothing, Nothing, False), String)

            If DoLabels Then
                If Left(Trim(strItem), 1) = ":" Then
                    If ClnLabels Is Nothing Then ClnLabels = New Collection

                    strItem = Trim(Mid(strItem, 2))

                    If Not IsInCollection(ClnLabels, strItem) Then
                        ' The index is stored as a string under the label text; a repeated label
                        ' keeps its first position.
                        ClnLabels.Add(CStr(i), strItem)
                    End If
                End If
            End If

            If DoVariables Then
                If Left(Trim(strItem), 1) = ":" Then
                    'Skip labels

                ElseIf Left(Trim(strItem), 5) = "#SET#" Then

                    If clnVariables Is Nothing Then clnVariables = New Collection

                    strItem = Trim(Mid(strItem, 6))   'take off #SET#
                    ' Syntax is "#SET# @NAME@ = expression"; the name is the text before the first
                    ' "=" and the expression everything after it.
                    strVar = Trim(Left(strItem, InStr(strItem, "=") - 1))
                    strInstruct = Trim(Mid(strItem, InStr(strItem, "=") + 1))

                    strInstruct = SubstituteScriptVars(strInstruct, clnVariables)

                    ' Existing variables are substituted first, so an expression can build on
                    ' earlier #SET# values.
                    If UCase(Left(strInstruct, 6)) = "SELECT" Then

                        strInstruct = CType(GetDataValue(strInstruct), String)

                    ElseIf UCase(Left(strInstruct, 9)) = "MERGEDATA" Then

                        ' MERGEDATA(query;rows): the text after the ";" position found by RInstr
                        ' is held in strRows, and the query before it is merged with "||" between
                        ' rows and no column separator.
                        strInstruct = Trim(Replace(strInstruct, "MERGEDATA", ""))

                        If Left(strInstruct, 1) = "(" Then strInstruct = Mid(strInstruct, 2)

                        If Right(strInstruct, 1) = ")" Then strInstruct = Left(strInstruct, Len(strInstruct) - 1)

                        Dim strRows As String

                        strRows = Mid(strInstruct, CInt(RInstr(strInstruct, ";") + 1))

                        strInstruct = Left(strInstruct, CInt(RInstr(strInstruct, ";") - 1))
                        strInstruct = CType(GetDataMergeString(strInstruct, "||", "", False), String)


                    ElseIf UCase(Left(strInstruct, 7)) = "REPLACE" Then

                        ' REPLACE(text,find,with) splits on commas, so none of the three parts can
                        ' contain a comma. For example, REPLACE(abc,b,x) gives "axc".
                        strInstruct = Trim(Replace(strInstruct, "REPLACE", ""))

                        If Left(strInstruct, 1) = "(" Then strInstruct = Mid(strInstruct, 2)

                        If Right(strInstruct, 1) = ")" Then strInstruct = Left(strInstruct, Len(strInstruct) - 1)

                        Dim ReplaceTokens As Object

                        ReplaceTokens = Split(strInstruct, ",")

                        strInstruct = Replace(CType(ReplaceTokens(LBound(ReplaceTokens)), String), CType(ReplaceTokens(LBound(ReplaceTokens) + 1), String), CType(ReplaceTokens(LBound(ReplaceTokens) + 2), String))

                    ElseIf UCase(strInstruct) Like "TEMPLATESIZE*" Then

                        ' TEMPLATESIZE n stores the template size returned for report n.
                        strInstruct = Trim(Mid(strInstruct, Len("TEMPLATESIZE") + 1))
                        strInstruct = CStr(GetReportTemplateSize(CInt(strInstruct)))
                    ElseIf UCase(Left(strInstruct, 12)) = "METABASE_VER" Then
                        strInstruct = CStr(MapNull(GData.GetDataValue("SELECT metabase_version FROM master"), ""))

                    ElseIf UCase(strInstruct) Like "MB_QUERY(*" Then

                        ' MB_QUERY(sql) drops the prefix and the last character, assumed to be the
                        ' closing bracket, and a null result is stored as an empty string.
                        strInstruct = Mid(strInstruct, Len("MB_QUERY(") + 1)
                        strInstruct = Left(strInstruct, Len(strInstruct) - 1)

                        strInstruct = CType(MapNull(GData.GetDataValue(strInstruct), ""), String)

                    End If

                    ' A name must start and end with "@"; the value has already been computed
                    ' before these checks raise.
                    If Left(strVar, 1) <> "@" Then
                        GLOB.AXLentAdmin.Errors("ALR_DEFINED_ERROR").RaiseMe(New Object() {"The variable " & strVar & " in the file [" & FileName & "] is not prefixed with an @ character."})
                    End If

                    If Right(strVar, 1) <> "@" Then
                        GLOB.AXLentAdmin.Errors("ALR_DEFINED_ERROR").RaiseMe(New Object() {"The variable " & strVar & " in the file [" & FileName & "] is not sufffixed with an @ character."})
                    End If

                    ' A repeated #SET# updates the value of the existing entry in place, so its
                    ' position in substitution order does not change.
                    If Not IsInEditsCollection(clnVariables, strVar) Then
                        CL_VAR = New CIDValPair
                        CL_VAR.ID = strVar
                        CL_VAR.Value = strInstruct
                        clnVariables.Add(CL_VAR, strVar)
                    Else
                        CL_VAR = New CIDValPair
                        CL_VAR.ID = strVar
                        CL_VAR.Value = strInstruct
                        clnVariables.Item(strVar).Value = strInstruct
                    End If

                    strTransientMessage = strTransientMessage & CL_VAR.ID & " : " & CL_VAR.Value & vbCrLf

                    ' Listeners see every assignment, including repeats.
                    RaiseEvent VariableSet(CType(CL_VAR.ID, String), CType(CL_VAR.Value, String))
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Opens a static recordset with a client-side cursor, which fetches the rows to the client,
    ''' and leaves it open for the caller.
    ''' </summary>
    Public Function GetDataRecordset_ClientCursor(ByVal strSQL As String) As Object

        Dim rs As Recordset

        rs = New ADODB.Recordset
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenStatic)

        GetDataRecordset_ClientCursor = rs

    End Function

    ''' <summary>
    ''' Static cursor on most providers; a SQL Server CE connection instead gets a server-side
    ''' dynamic cursor. The recordset is returned open.
    ''' </summary>
    Public Function GetDataRecordset(ByVal strSQL As String) As Object

        Dim rs As Recordset

        rs = New ADODB.Recordset

        If Not IsConnectionForSQLCE() Then
            rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenStatic)
        Else
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseServer
            rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenDynamic)
        End If

        GetDataRecordset = rs

    End Function

    ''' <summary>
    ''' Returns GetRows output, a two-dimensional array indexed by field then row, or Nothing when
    ''' the query returns no rows; the recordset is closed before returning.
    ''' </summary>
    Public Function GetDataArray(ByVal strSQL As String) As Object

        Dim objData As Object
        Dim rs As Recordset

        rs = New ADODB.Recordset

        If Not IsConnectionForSQLCE() Then
            rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenStatic)
        Else
            rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenForwardOnly)
        End If

        ' Both EOF and BOF hold only for an empty recordset, where GetRows would fail.
        If rs.EOF And rs.BOF Then
            objData = Nothing
        Else
            objData = rs.GetRows()
        End If

        rs.Close()

        GetDataArray = objData

    End Function

    ''' <summary>
    ''' Returns the query's rows as text joined by Array2DToString with the given delimiters.
    ''' </summary>
    Public Function GetDataMergeString(ByVal strSQL As String, Optional ByVal RowDelim As String = vbCrLf, Optional ByVal ColumnDelim As String = ",", Optional ByVal IncludeFinalRowDelimiter As Boolean = False) As String

        Dim arrData As Object

        arrData = GetDataArray(strSQL)

        GetDataMergeString = CType(Array2DToString(arrData, ColumnDelim, RowDelim, IncludeFinalRowDelimiter, False), String)

    End Function

    ''' <summary>
    ''' Matched case-insensitively against the start of the live connection string, so calling it
    ''' opens the connection if none exists yet.
    ''' </summary>
    Public Function IsConnectionForSQLCE() As Boolean

        IsConnectionForSQLCE = Trim(UCase(Connection.ConnectionString)) Like "PROVIDER=MICROSOFT.SQLSERVER.CE.OLEDB*"

    End Function

    ''' <summary>
    ''' Discards the cached reference without closing it or clearing mblnConnected, then builds and
    ''' opens a new connection at once.
    ''' </summary>
    Public Sub Reconnect()
        connDB = Nothing
        Call Connection()
    End Sub

    ''' <summary>
    ''' Returns the single cell a query produces: Nothing for no rows, the value for exactly one row
    ''' and one column, and a TO_MANY_RESULTS error for anything larger.
    ''' </summary>
    Public Function GetDataValue(ByVal strSQL As String) As Object

        Dim objValue As Object
        Dim rs As Recordset
        Dim objRows As Object

        objValue = Nothing

        rs = New ADODB.Recordset

        If IsConnectionForSQLCE() Then

            ' SQL Server CE needs TOP in brackets. For "SELECT TOP 5 name FROM t", Mid from 12
            ' gives "5 name FROM t"; the "|" in "SELECT|TOP(" keeps the first space after the
            ' count, so ")" is inserted there, and the result is "SELECT TOP(5) name FROM t".
            If UCase(strSQL) Like "SELECT TOP *" Then

                strSQL = "SELECT|TOP(" & Mid(strSQL, 12)

                If InStr(strSQL, " ") > 12 Then
                    strSQL = Left(strSQL, CInt(InStr(strSQL, " ")) - 1) & ")" & Mid(strSQL, InStr(strSQL, " "))
                End If

                strSQL = "SELECT " & Mid(strSQL, 8)
            End If

            rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenForwardOnly)
        Else
            rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenStatic)
        End If

        If Not (rs.EOF And rs.BOF) Then

            objRows = rs.GetRows()

            If IsArray(objRows) Then
                ' GetRows dimension 1 is fields and dimension 2 is rows, so both having one index
                ' means exactly one cell.
                If UBound(objRows, 1) = LBound(objRows, 1) And _
                   UBound(objRows, 2) = LBound(objRows, 2) Then

                    objValue = objRows(LBound(objRows, 1), LBound(objRows, 2))

                Else
                    rs.Close()
                    GLOB.CData.Errors("TO_MANY_RESULTS").RaiseMe(strSQL)
                End If
            End If

        End If

        ' Closes the recordset here if the too-many-results branch did not already close it.
        If rs.State = ObjectStateEnum.adStateOpen Then

            rs.Close()

        End If

        rs = Nothing

        GetDataValue = objValue

    End Function

    ''' <summary>
    ''' Builds an unopened recordset with the same field definitions as rsSource, skipping chapter
    ''' fields and keeping only the nullable attribute, plus precision and scale.
    ''' </summary>
    Private Function MakeRS(ByVal rsSource As Recordset) As Recordset

        Dim rsDest As Recordset
        Dim objF As Field

        rsDest = New ADODB.Recordset

        ' Copy the field attributes from the source recordset.
        For Each objF In rsSource.Fields
            If Not (objF.Type = ADODB.DataTypeEnum.adChapter) Then
                ' Only adFldIsNullable is carried across, so other source attributes such as key
                ' or row-version flags are not copied.
                rsDest.Fields.Append(objF.Name, objF.Type,
                 objF.DefinedSize,
                 CType(objF.Attributes And ADODB.FieldAttributeEnum.adFldIsNullable,
                 ADODB.FieldAttributeEnum))

                With rsDest.Fields(objF.Name)
                    .Precision = objF.Precision
                    .NumericScale = objF.NumericScale
                End With
            End If
        Next

        MakeRS = rsDest

    End Function

    ''' <summary>
    ''' Opens rsDest client-side and copies rsSource row by row; it expects rsDest to have the
    ''' structure built by MakeRS.
    ''' </summary>
    Private Sub OpenAndFillRS(ByVal rsSource As Recordset, ByVal rsDest As Recordset)

        Dim objF As Field
        Dim iBlobID As Integer

        rsDest.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rsDest.Open()

        ' With a closed or empty source, rsDest is still left open with no rows.
        If rsSource.State = ObjectStateEnum.adStateClosed Then Exit Sub
        If rsSource.EOF And rsSource.BOF Then Exit Sub


        If rsSource.CursorType <> ADODB.CursorTypeEnum.adOpenForwardOnly Then

            If Not rsSource.EOF And Not rsSource.BOF Then
                rsSource.MoveFirst()
            End If


        End If

        Do While Not rsSource.EOF

            rsDest.AddNew()

            For Each objF In rsSource.Fields
                ' Ordinary fields are copied only when they are not null; chapter fields are
                ' skipped, and long binary fields go through BlobToString.
                If Not (objF.Type = ADODB.DataTypeEnum.adChapter) And Not (objF.Type = ADODB.DataTypeEnum.adLongVarBinary) Then
                    ' mod_dt_stamp is skipped when the source recordset has an empty Source
                    ' string.
                    If Not (objF.Name = "mod_dt_stamp" And rsSource.Source = "") Then
                        If Not IsDBNull(objF.Value) Then
                            rsDest.Fields(objF.Name).Value = objF.Value
                        End If
                    End If
                ElseIf objF.Type = DataTypeEnum.adLongVarBinary Then
                    ' The row's id is remembered because reading the blob is followed by moving
                    ' the cursor; the scan below returns to the row with that id before the next
                    ' field.
                    iBlobID = rsSource.Fields("id").Value
                    rsDest.Fields(objF.Name).Value = BlobToString(objF)


                    rsSource.MoveNext()
                    rsSource.MoveFirst()

                    Do While Not rsSource.EOF
                        If rsSource.Fields("id").Value = iBlobID Then Exit Do
                        rsSource.MoveNext()
                    Loop


                End If
            Next

            rsDest.Update()

            rsSource.MoveNext()

        Loop

    End Sub

    ''' <summary>
    ''' Builds an INSERT with bracketed table and column names; values are inserted as given, so the
    ''' caller must quote and escape them. For example, names {"a","b"} and values {"1","'x'"} give
    ''' INSERT INTO [T] ([a], [b]) VALUES ( 1, 'x').
    ''' </summary>
    Public Function GetInsertSQL(ByVal Table As String, ByVal arrFieldNames As Object, ByVal arrFieldValues As Object) As String

        Dim i As Integer
        Dim strSQL As String

        ' The name and value arrays must share both bounds, otherwise vbObjectError is raised.
        If (LBound(CType(arrFieldNames, Array)) = LBound(CType(arrFieldValues, Array))) = False _
          Or (UBound(CType(arrFieldNames, Array)) = UBound(CType(arrFieldValues, Array))) = False Then
            Err.Raise(vbObjectError, "GetInsertSQL", "Number of fields and values passed in must be the same.")
        End If

        strSQL = "INSERT INTO [" & Table & "] (" & vbCrLf

        For i = LBound(CType(arrFieldNames, Array)) To UBound(CType(arrFieldNames, Array))

            strSQL = strSQL & "[" & arrFieldNames(i) & "]"

            If i <> UBound(CType(arrFieldNames, Array)) Then
                strSQL = strSQL & ", "
            Else
                strSQL = strSQL & ") "
            End If

            strSQL = strSQL & vbCrLf

        Next

        strSQL = strSQL & "VALUES ( " & vbCrLf

        For i = LBound(CType(arrFieldValues, Array)) To UBound(CType(arrFieldValues, Array))

            strSQL = strSQL & arrFieldValues(i)

            If i <> UBound(CType(arrFieldValues, Array)) Then
                strSQL = strSQL & ", "
            Else
                strSQL = strSQL & ") "
            End If

            strSQL = strSQL & vbCrLf
        Next

        GetInsertSQL = strSQL

    End Function


    ''' <summary>
    ''' Builds "UPDATE [Table] SET a = v, ..." with no WHERE clause, so the caller appends one;
    ''' column names are not bracketed and values are used as given.
    ''' </summary>
    Public Function GetUpdateSQL(ByVal Table As String, ByVal arrFieldNames As Object, ByVal arrFieldValues As Object) As String

        Dim i As Integer
        Dim strSQL As String

        If (LBound(CType(arrFieldNames, Array)) = LBound(CType(arrFieldValues, Array))) = False _
          Or (UBound(CType(arrFieldNames, Array)) = UBound(CType(arrFieldValues, Array))) = False Then
            Err.Raise(vbObjectError, "GetInsertSQL", "Number of fields and values passed in must be the same.")
        End If

        strSQL = "UPDATE [" & Table & "] SET " & vbCrLf

        For i = LBound(CType(arrFieldNames, Array)) To UBound(CType(arrFieldNames, Array))

            strSQL = strSQL & arrFieldNames(i) & " = " & arrFieldValues(i)

            If i <> UBound(CType(arrFieldNames, Array)) Then
                strSQL = strSQL & ", "
            End If

            strSQL = strSQL & vbCrLf
        Next

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Returns "DELETE FROM [Table]" with no WHERE clause, for the caller to complete.
    ''' </summary>
    Public Function GetDeleteSQL(ByVal Table As String) As Object

        Dim strSQL As String

        strSQL = "DELETE FROM [" & Table & "] " & vbCrLf

        GetDeleteSQL = strSQL

    End Function

    ''' <summary>
    ''' Opens a whole table directly with a dynamic cursor and optimistic locking; the unique-table
    ''' properties give client-side updates a base table to write to, and SQL Server CE uses
    ''' DataMember with a server cursor instead.
    ''' </summary>
    Public Function GetUpdateableRecordsetForWholeTable(ByVal TableName As String) As Object

        Dim rs As Recordset

        rs = New ADODB.Recordset

        If Not IsConnectionForSQLCE() Then
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Else
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseServer
        End If

        If TableName <> "" Then
            If Not IsConnectionForSQLCE() Then
                rs.Properties("Unique Catalog").Value = "Evdavia"
                rs.Properties("Unique Table").Value = TableName
            Else
                rs.DataMember = TableName
            End If
        End If

        ' An empty TableName skips the unique-table setup but is still passed to Open.
        rs.Open(TableName, Connection, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTableDirect)

        GetUpdateableRecordsetForWholeTable = rs
    End Function

    ''' <summary>
    ''' Opens a query for editing. On most providers it uses a client-side keyset cursor with
    ''' optimistic locking and, when UniqueTable is given, sets the base table for updates; on SQL
    ''' Server CE it opens a dynamic server cursor with adLockReadOnly.
    ''' </summary>
    Public Function GetUpdateableRecordset(ByVal strSQL As String, Optional ByVal UniqueTable As String = "") As Object

        Dim rs As Recordset

        rs = New ADODB.Recordset

        If Not IsConnectionForSQLCE() Then
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Else
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseServer
        End If

        If UniqueTable <> "" Then
            If Not IsConnectionForSQLCE() Then
                rs.Properties("Unique Catalog").Value = "Evdavia"
                rs.Properties("Unique Table").Value = UniqueTable
            Else
                rs.DataMember = UniqueTable
            End If
        End If

        If Not IsConnectionForSQLCE() Then
            rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Else
            rs.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        End If

        GetUpdateableRecordset = rs

    End Function

    ''' <summary>
    ''' Any error from setting the timeout is ignored and the previous value stays in effect.
    ''' </summary>
    Private Sub TrySetConnectionTimeout(ByRef connDB As ADODB.Connection, ByVal Limit As Integer)

        'Error Happens if connection is in progress
        On Error Resume Next
        connDB.ConnectionTimeout = Limit

    End Sub

    ''' <summary>
    ''' Scans the ADOX table list with a case-insensitive name match; the first match ends the scan.
    ''' </summary>
    Public Function DoesTableExist(ByRef TableName As String) As Boolean

        Dim Catalog As ADOX.Catalog
        Dim Table As ADOX.Table

        Catalog = New ADOX.Catalog
        DoesTableExist = False

        With Catalog
            .ActiveConnection = Connection()
            For Each Table In .Tables
                If UCase(Table.Name) = UCase(TableName) Then
                    DoesTableExist = True
                    Exit For
                End If
            Next
        End With
    End Function


    ''' <summary>
    ''' Brackets and double quotes are removed first, so "[v]" and v are treated alike.
    ''' </summary>
    Public Function DoesViewExist(ByVal ViewName As String) As Boolean

        Dim Catalog As ADOX.Catalog
        Dim XView As ADOX.View


        ViewName = Replace(ViewName, "[", "")
        ViewName = Replace(ViewName, "]", "")
        ViewName = Replace(ViewName, Chr(34), "")

        ' Which path is used depends on the connection string: SQL Server queries sysobjects
        ' case-insensitively, the second pattern queries X$View, and anything else scans ADOX
        ' views with a case-sensitive match.
        If (mstrConnection Like "*SQL Server*") Then
            DoesViewExist = GetDataValue("SELECT COUNT(*) from sysobjects where type = 'V' and UPPER(name) = UPPER('" & Replace(ViewName, "'", "''") & "')") > 0
        ElseIf (mstrConnection Like "*Pervasive*") Then
            DoesViewExist = GetDataValue("SELECT COUNT(*) FROM X$View WHERE XV$Name = '" & Replace(ViewName, "'", "''") & "'") > 0
        Else
            Catalog = New ADOX.Catalog
            DoesViewExist = False

            With Catalog
                .ActiveConnection = Connection()
                For Each XView In .Views
                    If XView.Name = ViewName Then
                        DoesViewExist = True
                        Exit For
                    End If
                Next XView
            End With
        End If

    End Function

    ''' <summary>
    ''' The table check is case-insensitive, but the column name must match exactly, case included.
    ''' </summary>
    Public Function DoesFieldExist(ByVal TableName As String, ByVal FieldName As String) As Boolean


        Dim Catalog As ADOX.Catalog
        Dim Column As ADOX.Column
        Dim Table As ADOX.Table

        Catalog = New ADOX.Catalog
        DoesFieldExist = False

        With Catalog
            .ActiveConnection = Connection()
            If DoesTableExist(TableName) Then
                Table = .Tables(TableName)
                For Each Column In Table.Columns
                    If Column.Name = FieldName Then
                        DoesFieldExist = True
                        Exit For
                    End If
                Next Column
            End If
        End With
    End Function

    ''' <summary>
    ''' Takes "table.index". The first dot-separated part is the table and the last is the index, so
    ''' an input without a dot uses the same name for both.
    ''' </summary>
    Public Function DoesIndexExist(ByVal IndexName As String) As Boolean

        Dim Catalog As ADOX.Catalog
        Dim XIndex As ADOX.Index
        Dim Table As ADOX.Table
        Dim ArrTokens As Object, strTable As String


        ArrTokens = Split(IndexName, ".")

        strTable = CStr(ArrTokens(LBound(ArrTokens)))
        IndexName = CType(ArrTokens(UBound(ArrTokens)), String)


        Catalog = New ADOX.Catalog
        DoesIndexExist = False

        With Catalog
            .ActiveConnection = Connection()
            If DoesTableExist(strTable) Then
                Table = .Tables(strTable)
                For Each XIndex In Table.Indexes
                    If XIndex.Name = IndexName Then
                        DoesIndexExist = True
                        Exit For
                    End If
                Next XIndex
            End If
        End With

        Catalog = Nothing

    End Function

    ''' <summary>
    ''' Removes everything up to and including the first "}", for example "{t1,t2} DELETE FROM t1"
    ''' becomes "DELETE FROM t1"; text without a "}" is returned unchanged, and the ByRef argument
    ''' is updated as well.
    ''' </summary>
    Private Function StripTableCheckSyntaxFromSQL(ByRef SQL As Object) As String

        Dim intPos As Integer

        intPos = InStr(CType(SQL, String), "}")
        If intPos > 0 Then
            SQL = Trim(Mid(CType(SQL, String), intPos + 1))
        End If

        StripTableCheckSyntaxFromSQL = CType(SQL, String)

    End Function

End Class
