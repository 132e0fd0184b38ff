' Wraps one cached ADO connection and offers helpers that run SQL, read results as recordsets,
' arrays, single values or XML text, build simple INSERT, UPDATE and DELETE text, call stored
' procedures and query schema objects. Callers set ConnectionString, or "BRIDGED" plus
' BridgedConnection, and optionally Mode before the first query; the query helpers all go through
' Connection(), which opens lazily and reuses the connection while it stays marked connected.
' Connect failures are kept in LastConnectError and raised through the shared PushError/PopError
' stack and the GLOB.CData.Errors catalog. Many helpers branch on IsConnectionForSQLCE, picking
' server-side, forward-only or dynamic cursors and reshaping SQL or recordsets for that provider.
' DisConnect and Reconnect drop the cached connection so the next call rebuilds it from the
' current settings.
Imports ADODB


Public Class CData

    ''' <summary>
    ''' Holds -2, the same literal that Class_Initialize stores as the default requested isolation
    ''' level.
    ''' </summary>
    Private Const CONNECTION_USE_DRIVER_DEFAULT_ISOLATION_LEVEL As Integer = -2

    ''' <summary>
    ''' Applied to each newly built connection through TrySetConnectionTimeout before Open; a
    ''' provider that rejects the setting keeps its own timeout.
    ''' </summary>
    Private Const DEFAULT_CONNECTION_TIMEOUT As Integer = 30 'In Seconds
    
    ''' <summary>
    ''' Read by Connection() and pattern-matched by DoesViewExist. The exact value "BRIDGED" makes
    ''' Connection() hand out the object given through BridgedConnection; an empty value makes
    ''' Connection() raise NO_CONN_STRING.
    ''' </summary>
    Private mstrConnection As String
    ''' <summary>
    ''' The cached connection that Connection() returns. It is Nothing until the first call and
    ''' again after DisConnect or Reconnect; the Laste*Err properties and LastDBMS read it directly,
    ''' so they never start a connect.
    ''' </summary>
    Private connDB As ADODB.Connection
    ''' <summary>
    ''' Zero means no mode was requested and the provider's default is kept; any other value is
    ''' copied to the connection's Mode before Open.
    ''' </summary>
    Private mlngOpenMode As ConnectModeEnum
    ''' <summary>
    ''' Set only after a successful open or a bridged hand-over. While it is False each Connection()
    ''' call builds a new connection object, so a failed connect is retried on the next call.
    ''' </summary>
    Private mblnConnected As Boolean
    ''' <summary>
    ''' Filled from two global flags in Class_Initialize; the connect error handler tests it
    ''' together with the native error code.
    ''' </summary>
    Private mblnUsingPastelAutoConnectionSystem As Boolean
    
    'Events With Broadcasting
    Public Event Progress(ByVal Percent As Integer, ByVal message As String, ByVal ProcListenGUID As String)
    Public Event Title(ByVal Name As String, ByVal ProcListenGUID As String)
    Public Event Error_Renamed(ByVal Name As String, ByVal ProcListenGUID As String)
    Public Event Complete(ByVal message As String, ByVal ProcListenGUID As String)
    Public Event DebugMessage(ByVal message As String, ByVal ProcListenGUID As String)
    Public Event DebugSQL(ByVal SQL As String, ByVal ProcListenGUID As String)
    Public Event VariableSet(ByVal VariableName As String, ByVal Value As String)
    
    'Backwards compatibility
    Private mblnServerSideCursor As Boolean

    ''' <summary>
    ''' Used only when the connection string is exactly "BRIDGED". Connection() then returns this
    ''' object as is, without setting attributes, timeout or mode and without calling Open, so it
    ''' must already be usable.
    ''' </summary>
    Public WriteOnly Property BridgedConnection() As ADODB.Connection
        Set(value As ADODB.Connection)
            mobjBridgedConnection = value
        End Set
    End Property


    ''' <summary>
    ''' When True, Class_Terminate leaves the connection open and only drops its reference.
    ''' </summary>
    Public Property ServerSideCursors() As Boolean
        Get
            Return mblnServerSideCursor
        End Get
        Set(value As Boolean)
            mblnServerSideCursor = value
        End Set
    End Property


    ''' <summary>
    ''' Stored in mlngRequestedIsolationLevel, which Class_Initialize sets to -2.
    ''' </summary>
    Public WriteOnly Property IsolationLevel() As Integer
        Set(value As Integer)
            mlngRequestedIsolationLevel = value
        End Set
    End Property
    
    Public WriteOnly Property Mode() As ConnectModeEnum
        Set(value As ConnectModeEnum)
            mlngOpenMode = value
        End Set
    End Property
    
    Public WriteOnly Property ConnectionString() As String
        Set(value As String)
            mstrConnection = value
        End Set
    End Property
    
    ''' <summary>
    ''' True after a successful connect; DisConnect resets it, while Reconnect leaves it set as it
    ''' rebuilds.
    ''' </summary>
    Public ReadOnly Property Connected() As Boolean
        Get
            Return mblnConnected
        End Get
    End Property
    
    ''' <summary>
    ''' Returns the SQLSTATE of the first entry in the connection's Errors collection, or Nothing
    ''' when there is no connection or the collection is empty.
    ''' </summary>
    Public ReadOnly Property LasteSQLStateErr() As String
        Get
            If connDB IsNot Nothing Then
                If connDB.Errors.Count > 0 Then
                    Return connDB.Errors(0).SQLState
                End If
            End If
        End Get
    End Property
    
    ''' <summary>
    ''' Same lookup as LasteSQLStateErr, but returns the provider's native error number as a string.
    ''' </summary>
    Public ReadOnly Property LasteNativeErr() As String
        Get
            If connDB IsNot Nothing Then
                If connDB.Errors.Count > 0 Then
                    Return connDB.Errors(0).NativeError
                End If
            End If
        End Get
    End Property
    
    ''' <summary>
    ''' Same lookup as LasteSQLStateErr, but returns the name of the component that reported the
    ''' first error.
    ''' </summary>
    Public ReadOnly Property LasteSourceErr() As String
        Get
            If connDB IsNot Nothing Then
                If connDB.Errors.Count > 0 Then
                    Return connDB.Errors(0).Source
                End If
            End If
        End Get
    End Property
    
    ''' <summary>
    ''' Joins the provider's "DBMS Name" and "DBMS Version" dynamic properties with one space;
    ''' returns Nothing before the first connect. A provider lacking either property makes the
    ''' lookup raise.
    ''' </summary>
    Public ReadOnly Property LastDBMS() As String
        Get
            If connDB IsNot Nothing Then
                LastDBMS = connDB.Properties("DBMS Name").Value & " " & connDB.Properties("DBMS Version").Value
            End If
        End Get
    End Property
    
    Public Property UsingPastelAutoConnectionSystem() As Boolean
        Get
            Return mblnUsingPastelAutoConnectionSystem
        End Get
        Set(value As Boolean)
            mblnUsingPastelAutoConnectionSystem = value
        End Set
    End Property
    
    ''' <summary>
    ''' Holds Err.Description from the most recent failed connect; nothing shown clears it after a
    ''' later success, so check Connected first.
    ''' </summary>
    Public ReadOnly Property LastConnectError() As String
        Get
            Return mstrLastConnectError
        End Get
    End Property
    
    Private mlngRequestedIsolationLevel As Integer
    Private mstrLastConnectError As String

    Private mblnFirecBridgeConnectEvents As Boolean

    Public WriteOnly Property FirecBridgeConnectEvents() As Boolean
        Set(value As Boolean)
            mblnFirecBridgeConnectEvents = value
        End Set
    End Property

    Private mlngConnectionTypeID As Integer

    Public WriteOnly Property ConnectionTypeID() As Integer
        Set(value As Integer)
            mlngConnectionTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' Supplied through BridgedConnection and released in Class_Terminate; Reconnect never closes
    ''' it, but DisConnect closes whatever connDB holds, this object included.
    ''' </summary>
    Private mobjBridgedConnection As ADODB.Connection

    ''' <summary>
    ''' Returns the cached connection, building it when there is none or when the last attempt did
    ''' not connect. On failure it records the description, reads the first provider error for
    ''' SQLSTATE and native code, pushes the error and raises either CONNECT_FAIL or the original
    ''' error.
    ''' </summary>
    Public Function Connection() As ADODB.Connection
        Dim blnDoOpen As Boolean
        Dim strSQLStateErr As String
        Dim blnGotSQLStateErr As Boolean
        Dim lngSpecificDBErrCode As Integer
        
        On Error GoTo ConnectErr
        ' The connection is built once and cached, and built again while it has not connected.
        ' ConnectionString, Mode and BridgedConnection are only read here, so changing them later
        ' has no effect until Reconnect or DisConnect.
        If connDB Is Nothing OrElse Not mblnConnected Then
            ' An empty connection string raises NO_CONN_STRING and leaves mblnConnected False.
            If Len(mstrConnection) = 0 Then
                GLOB.CData.Errors.Item("NO_CONN_STRING").RaiseMe()
            Else
                ' With "BRIDGED" but no object supplied, the code falls through to the normal open
                ' path, using the literal "BRIDGED" as the connection string.
                If mstrConnection = "BRIDGED" Then
                    If mobjBridgedConnection Is Nothing Then
                        connDB = New ADODB.Connection
                    Else
                        connDB = mobjBridgedConnection
                        blnDoOpen = True
                    End If
                Else
                    connDB = New ADODB.Connection
                End If

                ' blnGotSQLStateErr marks that connDB is a fresh object whose Errors collection
                ' the handler may read; on the bridged path it stays False and the handler reports
                ' "Unknown".
                If blnDoOpen = False Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object connDB. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    blnGotSQLStateErr = True
                    connDB.Attributes = 3
                    connDB.ConnectionString = mstrConnection
                    TrySetConnectionTimeout(connDB, DEFAULT_CONNECTION_TIMEOUT)

                    ' Mode is a numeric enum, so the zero default counts as False here and is not
                    ' applied.
                    If mlngOpenMode Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object connDB.Mode. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        connDB.Mode = mlngOpenMode
                    End If

                    On Error GoTo ConnectErr
                    connDB.Open(mstrConnection, "", "", -1)
                End If

                ' Reached only when Open did not raise, or when a bridged object was handed over.
                mblnConnected = True
            End If
        End If
            
        'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Connection = connDB

        Exit Function


ConnectErr:
        ' Saved first because PushError and the later calls can replace the contents of Err.
        mstrLastConnectError = Err.Description
        If blnGotSQLStateErr Then
            If connDB.Errors.Count > 0 Then
                'UPGRADE_WARNING: Couldn't resolve default property of object connDB.Errors.Item().SQLState. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                strSQLStateErr = connDB.Errors.Item(0).SQLState
                'UPGRADE_WARNING: Couldn't resolve default property of object connDB.Errors.Item().NativeError. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                lngSpecificDBErrCode = connDB.Errors.Item(0).NativeError
            Else
                strSQLStateErr = "Unknown"
            End If
        Else
            strSQLStateErr = "Unknown"
        End If
            
        PushError(Err.Number, Err.Source, mstrLastConnectError, Err.HelpFile, CStr(Err.HelpContext))
        'We need to raise the error here in a 'message' form
            
        If modCommonExtensions.ErrorStack IsNot Nothing Then
            ' The last pushed entry is the error just caught. Only the OLE DB code named here
            ' becomes CONNECT_FAIL with its description and SQLSTATE; any other error is handed to
            ' PopError with eRaiseAndClear.
            With modCommonExtensions.ErrorStack(modCommonExtensions.ErrorStack.Count)
                If IsIn(New Object() {-2147467259}, .Number) Then 'Is it the OLEDB error raised by MSDE not running?
                    If lngSpecificDBErrCode = -3398 And mblnUsingPastelAutoConnectionSystem Then
                        GLOB.CData.Errors.Item("CONNECT_FAIL").RaiseMe(New Object() {.Description, strSQLStateErr})
                    Else
                        GLOB.CData.Errors.Item("CONNECT_FAIL").RaiseMe(New Object() {.Description, strSQLStateErr})
                    End If
                Else
                    PopError(CError.RaiseActions.eRaiseAndClear)
                End If
            End With
        Else
            ' Without an error stack, the saved description and SQLSTATE are raised directly as
            ' CONNECT_FAIL.
            GLOB.CData.Errors.Item("CONNECT_FAIL").RaiseMe(New Object() {mstrLastConnectError, strSQLStateErr})
        End If
            
    End Function
    
    ''' <summary>
    ''' Closes the cached connection if open and clears it together with mblnConnected, so the next
    ''' Connection() call builds a new one from the current settings. Calling it with no connection
    ''' does nothing.
    ''' </summary>
    Public Sub DisConnect()
        On Error GoTo HandleErr
                
        'UPGRADE_WARNING: Couldn't resolve default property of object connDB.State. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If connDB IsNot Nothing Then
            If connDB.State = ADODB.ObjectStateEnum.adStateOpen Then connDB.Close()
            
            'UPGRADE_NOTE: Object connDB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            connDB = Nothing
            
            mblnConnected = False
        End If
        
        Exit Sub

HandleErr:
        ' The failure is pushed so its description can be read back from the top of the stack and
        ' raised as DISCONNECT_FAIL.
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        With ErrorStack(ErrorStack.Count)
            GLOB.CData.Errors.Item("DISCONNECT_FAIL").RaiseMe(.Description)
        End With
    End Sub
    
    ''' <summary>
    ''' Sets the defaults: no bridged events, isolation level -2, the auto-connection flag taken
    ''' from either global flag, and client-side cursor behaviour at teardown.
    ''' </summary>
    Private Sub Class_Initialize()
    
        mblnFirecBridgeConnectEvents = False
        mlngRequestedIsolationLevel = -2
        mblnUsingPastelAutoConnectionSystem = gblnPastelLowVer Or gblnPastelHighVer
        mblnServerSideCursor = False
    
    End Sub
    
    ''' <summary>
    ''' Runs the initialiser so the defaults exist before any property is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
    
    ''' <summary>
    ''' Errors are ignored here. With ServerSideCursors on, the connection is left open and only the
    ''' reference is dropped; the bridged reference is always released.
    ''' </summary>
    Private Sub Class_Terminate()
        On Error Resume Next
        
        If connDB IsNot Nothing Then
            If Not ServerSideCursors Then
                'UPGRADE_WARNING: Couldn't resolve default property of object connDB.State. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If connDB.State = ADODB.ObjectStateEnum.adStateOpen Then connDB.Close()
            End If
            'UPGRADE_NOTE: Object connDB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            connDB = Nothing
        End If

        mobjBridgedConnection = Nothing
    
    End Sub
    
    ''' <summary>
    ''' Runs one SQL text inside its own transaction: commits when Execute succeeds, and rolls back
    ''' then re-raises the stored error when it fails.
    ''' </summary>
    Public Sub ExecTransaction(ByVal strSQL As String)
        Dim errCurrent As ADODB.Error
        
        'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Connection().BeginTrans()
        
        ' Trapping starts only after BeginTrans, so a connect or BeginTrans failure raises
        ' straight to the caller with no rollback.
        On Error Resume Next
        'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Connection().Execute(strSQL, System.Reflection.Missing.Value, -1)

        Dim ErrorDetails As ErrObject = Err
        ' The error is pushed, Err cleared and trapping turned off before RollbackTrans, so a
        ' rollback failure raises on its own; PopError then raises the statement's error.
        If Err.Number Then
            PushError(Err.Number, ErrorDetails.Source, Err.Description, ErrorDetails.HelpFile, CStr(ErrorDetails.HelpContext))
            Err.Clear()
            On Error GoTo 0
            'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Connection().RollbackTrans()
            PopError(CError.RaiseActions.eRaiseAndClear)
        Else
            On Error GoTo 0
            'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Connection().CommitTrans()
        End If
        ErrorDetails = Nothing

    End Sub
    
    ''' <summary>
    ''' Runs every element of a one-dimensional array of SQL texts in one transaction, committing
    ''' only after the last element succeeds.
    ''' </summary>
    Public Sub ExecTransactionBatch(ByVal arrSQLCommands As Object)
        Dim errCurrent As ADODB.Error
        Dim lngCnt As Integer
        Dim strSQL As String
        
        'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Connection().BeginTrans()

        For lngCnt = LBound(arrSQLCommands, 1) To UBound(arrSQLCommands, 1)
            On Error Resume Next
                    
            'UPGRADE_WARNING: Couldn't resolve default property of object arrSQLCommands(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            strSQL = arrSQLCommands(lngCnt)
            ' Line breaks become spaces and the text is trimmed, so "UPDATE t" & vbCrLf & "SET a =
            ' 1" runs as "UPDATE t SET a = 1".
            strSQL = Replace(strSQL, vbCrLf, " ")
            strSQL = Trim(strSQL)
                    
            ' String comparison, True for any non-empty trimmed text, so blank elements are
            ' skipped without error.
            If strSQL > "" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Connection().Execute(strSQL, System.Reflection.Missing.Value, -1)
            End If
                    
            Dim ErrorDetails As ErrObject = Err
            ' The first failing statement rolls back the whole batch, including statements that
            ' already ran, and its stored error goes to PopError.
            If Err.Number Then
                PushError(Err.Number, ErrorDetails.Source, Err.Description, ErrorDetails.HelpFile, CStr(ErrorDetails.HelpContext))
                Err.Clear()
                On Error GoTo 0
                'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Connection().RollbackTrans()
                PopError(CError.RaiseActions.eRaiseAndClear)
            Else
                On Error GoTo 0
            End If
            ErrorDetails = Nothing
        Next

        'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Connection().CommitTrans()
    End Sub
    
    ''' <summary>
    ''' Opens a static recordset with a client-side cursor, whatever the provider, and returns it
    ''' open; the caller must close it.
    ''' </summary>
    Public Function GetDataRecordset_ClientCursor(ByVal strSQL As String) As Object
        'This is ugly but needed

        Dim rstcurRecordset As New ADODB.Recordset
        rstcurRecordset.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        rstcurRecordset.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenStatic)

        Return rstcurRecordset

    End Function

    ''' <summary>
    ''' Opens and returns a static recordset; for the CE provider it uses a server-side dynamic
    ''' cursor instead. The caller must close it.
    ''' </summary>
    Public Function GetDataRecordset(ByVal strSQL As String) As Object
        Dim rstcurRecordset As New ADODB.Recordset
        
        If IsConnectionForSQLCE() = False Then
            rstcurRecordset.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenStatic)
        Else
            rstcurRecordset.CursorLocation = ADODB.CursorLocationEnum.adUseServer
            rstcurRecordset.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenDynamic)
        End If

        GetDataRecordset = rstcurRecordset

    End Function
    
    ''' <summary>
    ''' Returns the rows as the two-dimensional array GetRows produces, indexed (field, row): two
    ''' columns and three rows give bounds (0 To 1, 0 To 2). An empty result returns Nothing. The
    ''' recordset is always closed before returning.
    ''' </summary>
    Public Function GetDataArray(ByVal strSQL As String) As Object
        Dim rstcurRecordset As New ADODB.Recordset
        
        If IsConnectionForSQLCE() = False Then
            rstcurRecordset.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenStatic)
        Else
            rstcurRecordset.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenForwardOnly)
        End If

        ' EOF and BOF are both True only when the result has no rows.
        If rstcurRecordset.EOF And rstcurRecordset.BOF Then
            GetDataArray = Nothing
        Else
            GetDataArray = rstcurRecordset.GetRows
        End If
        rstcurRecordset.Close()

    End Function
    
    ''' <summary>
    ''' Fetches the rows with GetDataArray and joins them with Array2DToString; note the column
    ''' delimiter is passed before the row delimiter.
    ''' </summary>
    Public Function GetDataMergeString(ByVal strSQL As String, Optional ByVal RowDelim As String = vbCrLf, Optional ByVal ColumnDelim As String = ",", Optional ByVal IncludeFinalRowDelimiter As Boolean = False) As String
        Dim varArray As Object
        
        varArray = GetDataArray(strSQL)
        varArray = Array2DToString(varArray, ColumnDelim, RowDelim, IncludeFinalRowDelimiter, False)
        GetDataMergeString = varArray
    End Function
    
    ''' <summary>
    ''' Calls Connection(), so it opens the connection if needed, then matches the upper-cased,
    ''' trimmed connection string against the CE OLE DB provider prefix. Most helpers call it before
    ''' each query.
    ''' </summary>
    Public Function IsConnectionForSQLCE() As Boolean
        Return Trim(UCase(Connection().ConnectionString)) Like "PROVIDER=MICROSOFT.SQLSERVER.CE.OLEDB*"
        
    End Function

    ''' <summary>
    ''' Closes the current connection unless it is the bridged object, clears it and calls
    ''' Connection() at once, so the new settings are applied immediately and a connect error raises
    ''' here.
    ''' </summary>
    Public Sub Reconnect()
        If connDB IsNot Nothing AndAlso connDB IsNot mobjBridgedConnection AndAlso connDB.State = ADODB.ObjectStateEnum.adStateOpen Then connDB.Close()
        connDB = Nothing
        Connection()
    End Sub

    ''' <summary>
    ''' Returns the single value of a one-row, one-column query, or Nothing when it returns no rows;
    ''' more than one row or column raises TO_MANY_RESULTS with the SQL.
    ''' </summary>
    Public Function GetDataValue(ByVal strSQL As String) As Object
        Dim outData As Object
        Dim rows As Object
        Dim rs As ADODB.Recordset
        
        rs = New ADODB.Recordset

        If IsConnectionForSQLCE() = True Then
            ' For the CE provider "SELECT TOP n" becomes "SELECT TOP(n)". Tracing "SELECT TOP 5
            ' name FROM t": Mid from 12 gives "SELECT|TOP(5 name FROM t"; the pipe keeps the first
            ' space from matching, so InStr finds 13, giving "SELECT|TOP(5) name FROM t", and the
            ' last step restores "SELECT TOP(5) name FROM t".
            If UCase(strSQL) Like "SELECT TOP *" Then
                strSQL = "SELECT|TOP(" & Mid(strSQL, 12)
                If InStr(strSQL, " ") > 12 Then
                    strSQL = Left(strSQL, InStr(strSQL, " ") - 1) & ")" & Mid(strSQL, InStr(strSQL, " "))
                End If
                strSQL = "SELECT " & Mid(strSQL, 8)
            End If
            rs.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenForwardOnly)
        Else
            rs.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenStatic)
        End If
        
        If rs.EOF And rs.BOF Then
            GetDataValue = Nothing
            GoTo HandleTerminate
        Else
            rows = rs.GetRows
        End If
    
        'Hopefully a scalar should be 1 column and 1 row
        If IsArray(rows) Then
            ' GetRows puts fields in the first dimension and rows in the second, so equal bounds
            ' in both mean exactly one value, e.g. rows(0, 0) for "SELECT COUNT(*) FROM t".
            If (UBound(rows) = LBound(rows)) And (UBound(rows, 2) = LBound(rows, 2)) Then
                outData = rows(LBound(rows), LBound(rows, 2))
            Else
                ' Closed before raising because the raise leaves the method without reaching
                ' HandleTerminate.
                If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
                GLOB.CData.Errors("TO_MANY_RESULTS").RaiseMe(strSQL)
            End If
        End If

' Reached from the empty-result path and after a value was read; outData is still Nothing on the
' empty path.
HandleTerminate:

        If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        rs = Nothing

        'UPGRADE_WARNING: Couldn't resolve default property of object outData. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        GetDataValue = outData
    
    End Function
    
    ''' <summary>
    ''' Builds an unopened recordset with the same field names, types, sizes, precision and scale as
    ''' the source, keeping only the nullable attribute bit and leaving out chapter fields.
    ''' OpenAndFillRS then opens and fills it.
    ''' </summary>
    Private Function MakeRS(ByVal rsSource As ADODB.Recordset) As ADODB.Recordset
        Dim rsTmp As ADODB.Recordset
        Dim oFld As ADODB.Field
        
        rsTmp = New ADODB.Recordset
        'UPGRADE_WARNING: Couldn't resolve default property of object dbsSource.Fields. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        For Each oFld In rsSource.Fields
            If oFld.Type <> ADODB.DataTypeEnum.adChapter Then
                'UPGRADE_WARNING: Couldn't resolve default property of object rsTmp.Fields.Append(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                rsTmp.Fields.Append(oFld.Name, oFld.Type, oFld.DefinedSize, CType((oFld.Attributes And ADODB.FieldAttributeEnum.adFldIsNullable), ADODB.FieldAttributeEnum))
                With rsTmp.Fields.Item(oFld.Name)
                    'UPGRADE_WARNING: Couldn't resolve default property of object rsTmp.Fields.Item().Precision. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    .Precision = oFld.Precision
                    'UPGRADE_WARNING: Couldn't resolve default property of object rsTmp.Fields.Item().NumericScale. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    .NumericScale = oFld.NumericScale
                End With
            End If
        Next

        MakeRS = rsTmp
            
    End Function
    
    ''' <summary>
    ''' Opens the destination as a client-side fabricated recordset and copies each source row into
    ''' it by field name. A closed or empty source leaves the destination open and empty.
    ''' </summary>
    Private Sub OpenAndFillRS(ByVal rsSource As ADODB.Recordset, ByVal rsDest As ADODB.Recordset)
        Dim oFld As ADODB.Field
        Dim lngBlobPos As Integer
        
        'UPGRADE_WARNING: Couldn't resolve default property of object rsDest.CursorLocation. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        rsDest.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        'UPGRADE_WARNING: Couldn't resolve default property of object rsDest.Open(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        rsDest.Open()

        If rsSource.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub

        If rsSource.EOF And rsSource.BOF Then Exit Sub
        'UPGRADE_WARNING: Couldn't resolve default property of object rsSource.CursorType. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If rsSource.CursorType Then
            If Not rsSource.EOF And (Not rsSource.BOF) Then rsSource.MoveFirst()
        End If

        While Not rsSource.EOF
            rsDest.AddNew()
                                
            'UPGRADE_WARNING: Couldn't resolve default property of object rsSource.Fields. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            For Each oFld In rsSource.Fields
                ' Chapter fields are skipped here as in MakeRS; long wide-text fields take the
                ' branch below, and null values are not written, leaving the new row's field
                ' empty.
                If oFld.Type <> ADODB.DataTypeEnum.adChapter And (oFld.Type <> ADODB.DataTypeEnum.adLongVarWChar) Then
                    ' A field named mod_dt_stamp is not copied when the source recordset has an
                    ' empty Source.
                    If Not ((oFld.Name = "mod_dt_stamp") And rsSource.Source = "") Then
                        If Not IsDBNull(oFld.Value) Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object rsDest.Fields().Value. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            rsDest.Fields(oFld.Name).Value = oFld.Value
                        End If
                    End If
                ElseIf oFld.Type = ADODB.DataTypeEnum.adLongVarWChar Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object rsSource.Fields()?. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    lngBlobPos = rsSource.Fields("id").Value
                    rsDest.Fields.Item(oFld.Name).Value = BlobToString(oFld)
                    rsSource.MoveNext()
                    rsSource.MoveFirst()
                    Do Until rsSource.EOF
                        'UPGRADE_WARNING: Couldn't resolve default property of object rsSource.Fields()?. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        If rsSource.Fields("id").Value = lngBlobPos Then
                            Exit Do
                        End If
                        rsSource.MoveNext()
                    Loop
                End If
            Next

            'UPGRADE_WARNING: Couldn't resolve default property of object rsDest.Update(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            rsDest.Update()
            rsSource.MoveNext()

        End While

    End Sub

    ''' <summary>
    ''' Converts a recordset, or the result of a SQL text, into ADO's XML persistence format and
    ''' returns it as a string. A recordset passed in is left open; one the method opened itself is
    ''' closed.
    ''' </summary>
    Public Function GetDataXMLString(ByVal Container As Object) As String

        Dim rsTemp As ADODB.Recordset
        Dim stmTemp As ADODB.Stream

        Dim strXML As String
        Dim strSQL As String
        Dim lngCurrPos As Long

        stmTemp = New ADODB.Stream

        If TypeOf Container Is ADODB.Recordset Then
            rsTemp = Container

        Else
            strSQL = CStr(Container)

            If IsConnectionForSQLCE() = False Then
                rsTemp = New ADODB.Recordset
                rsTemp.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenStatic)
            Else
                rsTemp = GetDataRecordset(strSQL)
            End If

        End If

        ' For other providers the recordset is saved directly; the cursor position is saved first
        ' and restored only when it was a real row number above 0.
        If Not IsConnectionForSQLCE() Then
            lngCurrPos = rsTemp.AbsolutePosition
            rsTemp.Save(stmTemp, ADODB.PersistFormatEnum.adPersistXML)
            If lngCurrPos > 0 Then rsTemp.AbsolutePosition = lngCurrPos
        Else
            ' For the CE provider the rows are copied into a fabricated client-side recordset and
            ' that copy is saved, leaving the source position restored as far as possible.
            lngCurrPos = rsTemp.AbsolutePosition
            Dim rsTemp2 As ADODB.Recordset = MakeRS(rsTemp)
            OpenAndFillRS(rsTemp, rsTemp2)
            If lngCurrPos > 0 Then rsTemp.AbsolutePosition = lngCurrPos
            rsTemp2.Save(stmTemp, ADODB.PersistFormatEnum.adPersistXML)
        End If

        ' Reads the whole stream text written by Save.
        strXML = stmTemp.ReadText(-1)
        stmTemp.Close()
            
        If TypeOf Container Is ADODB.Recordset Then
            rsTemp = Nothing
        Else
            If rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
            'UPGRADE_NOTE: Object rsTemp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            rsTemp = Nothing
        End If
    
        'UPGRADE_NOTE: Object stmTemp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        stmTemp = Nothing
        'UPGRADE_NOTE: Object rsTemp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        rsTemp = Nothing
    
        GetDataXMLString = strXML

    End Function
    
    ''' <summary>
    ''' Writes the XML text to a stream, rewinds it and opens a recordset from it. When rstData is
    ''' passed, that object is opened so the cursor and lock types set on it beforehand apply;
    ''' otherwise a new recordset is used.
    ''' </summary>
    Public Function GetRecordsetFromXMLString(ByVal sXML As String, Optional ByRef rstData As ADODB.Recordset = Nothing) As ADODB.Recordset
        Dim stmTemp As ADODB.Stream
        Dim rstTemp As ADODB.Recordset
        
        stmTemp = New ADODB.Stream
        stmTemp.Open()
        stmTemp.WriteText(sXML)
        ' The stream must be rewound to the start, or Open would read from the end of the text
        ' just written.
        stmTemp.Position = 0
        If rstData Is Nothing Then
            rstTemp = New ADODB.Recordset
        Else
            rstTemp = rstData
        End If
        rstTemp.Open(stmTemp)
        stmTemp.Close()
        
        'UPGRADE_NOTE: Object stmTemp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        stmTemp = Nothing
        GetRecordsetFromXMLString = rstTemp
        
        rstTemp = Nothing

    End Function

    ''' <summary>
    ''' Opens a recordset from a file saved in an ADO persistence format; the returned recordset is
    ''' not bound to this class's connection.
    ''' </summary>
    Public Function GetPersistedXMLRecordset(ByVal FileName As String) As ADODB.Recordset
        Dim rs As ADODB.Recordset
        
        rs = New ADODB.Recordset
        
        rs.Open(FileName)

        GetPersistedXMLRecordset = rs
        'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        rs = Nothing

    End Function
    
    ''' <summary>
    ''' Writes the recordset as XML through GetDataXMLString to the file, deleting an existing file
    ''' first when DoesFileExist reports one for the given overwrite flag.
    ''' </summary>
    Public Function PersistXMLRecordset(ByRef Data As ADODB.Recordset, ByVal FileName As String, Optional ByVal OverwriteIfExists As Boolean = True) As ADODB.Recordset

        If DoesFileExist(FileName, Not OverwriteIfExists) Then Kill(FileName)
        SaveStringAsFile(GetDataXMLString(Data), FileName, False)

    End Function
    
    ''' <summary>
    ''' Errors are ignored so a provider that rejects ConnectionTimeout does not stop the connect.
    ''' </summary>
    Private Sub TrySetConnectionTimeout(ByRef connDB As ADODB.Connection, ByVal Limit As Integer)
        On Error Resume Next
        connDB.ConnectionTimeout = Limit

    End Sub
    
    ''' <summary>
    ''' Only prepends an XML declaration with ISO-8859-1 encoding and a line break; the data itself
    ''' is not wrapped or escaped.
    ''' </summary>
    Public Function WrapXMLDataTags(ByVal Data As String) As String
        Const XML_INIT As String = "<?xml version=""1.0"" encoding=""ISO-8859-1"" ?>" & vbCrLf
        
        Data = XML_INIT & Data

        WrapXMLDataTags = Data
        
    End Function
    
    ''' <summary>
    ''' Builds INSERT text from parallel arrays whose bounds must match, else it raises. Names are
    ''' bracketed, values inserted as given, so text values must arrive quoted. Names {"a","b"} with
    ''' values {"1","'x'"} give "INSERT INTO [T] ([a], [b]) VALUES (1, 'x')" with a line break after
    ''' each item.
    ''' </summary>
    Public Function GetInsertSQL(ByVal Table As String, ByVal arrFieldNames As Object, ByVal arrFieldValues As Object) As String
        Dim lngCnt As Integer
        Dim strSQL As String
                
        If (LBound(arrFieldNames) <> LBound(arrFieldValues)) Or (UBound(arrFieldNames) <> UBound(arrFieldValues)) Then
            Err.Raise(vbObjectError, "GetInsertSQL", "Number of fields and values passed in must be the same.")
        End If
        
        strSQL = "INSERT INTO [" & Table & "] (" & vbCrLf
        For lngCnt = LBound(arrFieldNames) To UBound(arrFieldNames)
            strSQL = strSQL & "[" & arrFieldNames(lngCnt) & "]"
            If lngCnt <> UBound(arrFieldNames) Then
                strSQL = strSQL & ", "
            Else
                strSQL = strSQL & ") "
            End If
            strSQL = strSQL & vbCrLf
        Next
        
        strSQL = strSQL & "VALUES ( " & vbCrLf
        For lngCnt = LBound(arrFieldValues) To UBound(arrFieldValues)
            strSQL = strSQL & arrFieldValues(lngCnt)
            If lngCnt <> UBound(arrFieldValues) Then
                strSQL = strSQL & ", "
            Else
                strSQL = strSQL & ") "
            End If
            strSQL = strSQL & vbCrLf
        Next

        GetInsertSQL = strSQL
    End Function
    
    ''' <summary>
    ''' Builds "UPDATE [T] SET" followed by "name = value" pairs with no WHERE clause; callers
    ''' append their own. Names are not bracketed and values are raw: {"a","b"} and {"1","2"} give
    ''' "a = 1, " and "b = 2" on separate lines.
    ''' </summary>
    Public Function GetUpdateSQL(ByVal Table As String, ByVal arrFieldNames As Object, ByVal arrFieldValues As Object) As String
        Dim lngCnt As Integer
        Dim strSQL As String
        
        If (LBound(arrFieldNames) <> LBound(arrFieldValues)) Or (UBound(arrFieldNames) <> UBound(arrFieldValues)) Then
            Err.Raise(vbObjectError, "GetInsertSQL", "Number of fields and values passed in must be the same.")
        End If

        strSQL = "UPDATE [" & Table & "] SET " & vbCrLf
        
        For lngCnt = LBound(arrFieldNames) To UBound(arrFieldNames)
            strSQL = strSQL & arrFieldNames(lngCnt) & " = " & arrFieldValues(lngCnt)
            If lngCnt <> UBound(arrFieldNames) Then strSQL = strSQL & ", "
            strSQL = strSQL & vbCrLf
        Next

        GetUpdateSQL = strSQL

    End Function
    
    ''' <summary>
    ''' Returns "DELETE FROM [T] " plus a line break, with no WHERE clause, so a caller that adds
    ''' none deletes every row.
    ''' </summary>
    Public Function GetDeleteSQL(ByVal Table As String)
        Dim strSQL As String
        
        strSQL = "DELETE FROM [" & Table & "] " & vbCrLf

        GetDeleteSQL = strSQL
    End Function
    
    ''' <summary>
    ''' Opens a whole table for editing with an optimistic lock and a direct table command. For
    ''' other providers it uses a client batch cursor and sets the Unique Catalog and Unique Table
    ''' properties so updates target that table; for CE it uses a server cursor and DataMember.
    ''' </summary>
    Public Function GetUpdateableRecordsetForWholeTable(ByVal TableName As String) As Object
        Dim rstcurRecordset As New ADODB.Recordset
        
        If IsConnectionForSQLCE() = False Then
            rstcurRecordset.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
        Else
            rstcurRecordset.CursorLocation = ADODB.CursorLocationEnum.adUseServer
        End If
        
        If TableName <> "" Then
            If Not IsConnectionForSQLCE() Then
                'UPGRADE_WARNING: Couldn't resolve default property of object rstcurRecordset.Properties(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                rstcurRecordset.Properties.Item("Unique Catalog").Value = "Evdavia"
                'UPGRADE_WARNING: Couldn't resolve default property of object rstcurRecordset.Properties(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                rstcurRecordset.Properties.Item("Unique Table").Value = TableName

            Else
                'SQL CE
                rstcurRecordset.DataMember = TableName
            End If
        End If

        rstcurRecordset.Open(TableName, Connection(), ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdTableDirect)

        GetUpdateableRecordsetForWholeTable = rstcurRecordset

    End Function

    ''' <summary>
    ''' Opens a SQL result for editing. For other providers the cursor is client batch with a keyset
    ''' and optimistic lock, and UniqueTable names the base table to update; for CE it is a
    ''' server-side dynamic cursor with a read-only lock.
    ''' </summary>
    Public Function GetUpdateableRecordset(ByVal strSQL As String, Optional ByVal UniqueTable As String = "") As Object
        Dim rstcurRecordset As New ADODB.Recordset
        
        If IsConnectionForSQLCE() = False Then
            'UPGRADE_WARNING: Couldn't resolve default property of object rstcurRecordset.CursorLocation. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            rstcurRecordset.CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
        Else
            rstcurRecordset.CursorLocation = ADODB.CursorLocationEnum.adUseServer
        End If
        
        If UniqueTable <> "" Then
            If Not IsConnectionForSQLCE() Then
                rstcurRecordset.Properties.Item("Unique Catalog").Value = "Evdavia"
                rstcurRecordset.Properties.Item("Unique Table").Value = UniqueTable
            Else
                'SQL CE
                rstcurRecordset.DataMember = UniqueTable
            End If
        End If
        
        If Not IsConnectionForSQLCE() Then
            rstcurRecordset.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Else
            rstcurRecordset.Open(strSQL, Connection(), ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
        End If
        GetUpdateableRecordset = rstcurRecordset

    End Function

    ''' <summary>
    ''' Builds a recordset that is not tied to the connection by saving the query result as XML and
    ''' reopening it through GData with a keyset cursor and pessimistic lock set beforehand.
    ''' </summary>
    Public Function GetDetachedUpdateableRecordset(ByVal SQL As String) As ADODB.Recordset
        Dim rstData As ADODB.Recordset

        Dim strXML As String

        strXML = GetDataXMLString(SQL)

        rstData = New ADODB.Recordset
        rstData.CursorType = ADODB.CursorTypeEnum.adOpenKeyset
        rstData.LockType = ADODB.LockTypeEnum.adLockPessimistic
        GData.GetRecordsetFromXMLString(strXML, rstData)
        
        GetDetachedUpdateableRecordset = rstData

    End Function

    ''' <summary>
    ''' Calls a stored procedure by name. Parameters.Refresh asks the provider for the parameter
    ''' list, so names and types come from the server, and the parameter arrays only address them by
    ''' name.
    ''' </summary>
    Public Sub ExecSP(ByVal SPName As String, ByRef InParams As Object, ByRef OutParams As Object)
        Dim strCurrParam As String
        Dim cmdCurrent As ADODB.Command
        Dim prmCurr As ADODB.Parameter
        Dim rstData As ADODB.Recordset
        Dim lngCnt As Long
        
        cmdCurrent = New ADODB.Command

        With cmdCurrent
            'UPGRADE_WARNING: Couldn't resolve default property of object Connection(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            .ActiveConnection = Connection()
            .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
            .CommandText = SPName
        End With
        
        cmdCurrent.Parameters.Refresh()
        
        ' InParams holds one parameter per column: the first row has names, the last row values,
        ' e.g. InParams(0, 0) = "@Id" and InParams(1, 0) = 5. Null values are skipped, leaving the
        ' parameter unset.
        If IsArray(InParams) Then
            For lngCnt = LBound(InParams, 2) To UBound(InParams, 2)
                strCurrParam = InParams(LBound(InParams), lngCnt)
                If Not IsDBNull(InParams(UBound(InParams), lngCnt)) Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object cmdCurrent.Parameters(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    cmdCurrent.Parameters(strCurrParam).Value = InParams(UBound(InParams), lngCnt)
                End If
            Next
        End If
        
        If IsArray(OutParams) Then
            For lngCnt = LBound(OutParams, 2) To UBound(OutParams, 2)
                strCurrParam = OutParams(LBound(OutParams), lngCnt)
                ' Output parameters come from Refresh with their types, and are looked up by name.
                prmCurr = cmdCurrent.Parameters(strCurrParam)
            Next
        End If
        
        ' Every returned result set is read to the end and moved past with NextRecordset, because
        ' ADO supplies output parameter values only after all results have been consumed.
        rstData = cmdCurrent.Execute()
        Do While Not ( _
           rstData Is Nothing OrElse _
           rstData.State = ADODB.ObjectStateEnum.adStateClosed)
            Do While Not rstData.EOF
                rstData.MoveNext()
            Loop
            rstData = rstData.NextRecordset()
        Loop
        rstData = Nothing

        ' Output values are written into the last row of OutParams, column by column, matching the
        ' names in its first row.
        If IsArray(OutParams) Then
            For lngCnt = LBound(OutParams, 2) To UBound(OutParams, 2)
                strCurrParam = OutParams(LBound(OutParams), lngCnt)
                OutParams(UBound(OutParams), lngCnt) = cmdCurrent.Parameters(strCurrParam).Value
            Next
        End If

    End Sub
    
    ''' <summary>
    ''' Cuts the text up to and including the first "}" and trims the rest, e.g. "{T} SELECT 1"
    ''' becomes "SELECT 1"; text without a brace is unchanged. SQL is ByRef, so the caller's
    ''' variable changes too.
    ''' </summary>
    Private Function StripTableCheckSyntaxFromSQL(ByRef SQL As Object) As String
        Dim i As Integer

        i = InStr(SQL, "}")
        If i > 0 Then SQL = Trim(Mid(SQL, i + 1))
        StripTableCheckSyntaxFromSQL = SQL

    End Function
    
    ''' <summary>
    ''' Searches the ADOX catalog of the current connection, comparing names without regard to case;
    ''' it opens the connection if needed.
    ''' </summary>
    Public Function DoesTableExist(ByRef TableName As String) As Boolean
        Dim oFld As ADOX.Table
        Dim objCat As ADOX.Catalog
        
        objCat = New ADOX.Catalog
        'UPGRADE_WARNING: Couldn't resolve default property of object objCat.ActiveConnection. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        objCat.ActiveConnection = Connection()

        DoesTableExist = False
        For Each oFld In objCat.Tables
            If UCase(oFld.Name) = UCase(TableName) Then
                DoesTableExist = True
                Exit For
            End If
        Next

    End Function
    
    ''' <summary>
    ''' Removes brackets and double quotes from the name, then picks a check by connection string: a
    ''' count from sysobjects, a count from X$View, or otherwise an exact, case-sensitive match in
    ''' the ADOX views. Single quotes are doubled before the name goes into SQL.
    ''' </summary>
    Public Function DoesViewExist(ByVal ViewName As String) As Boolean
        Dim objCat As ADOX.Catalog
        Dim oFld As ADOX.View
        
        ViewName = Replace(ViewName, "[", "")
        ViewName = Replace(ViewName, "]", "")
        ViewName = Replace(ViewName, """", "")

        If mstrConnection Like "*SQL Server*" Then
            DoesViewExist = GetDataValue("SELECT COUNT(*) from sysobjects where type = 'V' and UPPER(name) = UPPER('" & Replace(ViewName, "'", "''") & "')") > 0
        ElseIf mstrConnection Like "*Pervasive*" Then
            DoesViewExist = GetDataValue("SELECT COUNT(*) FROM X$View WHERE XV$Name = '" & Replace(ViewName, "'", "''") & "'") > 0
        Else
            objCat = New ADOX.Catalog

            DoesViewExist = False
            'UPGRADE_WARNING: Couldn't resolve default property of object objCat.ActiveConnection. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            objCat.ActiveConnection = Connection()
            For Each oFld In objCat.Views
                If oFld.Name = ViewName Then
                    DoesViewExist = True
                    Exit For
                End If
            Next
            
        End If
        
    End Function

    ''' <summary>
    ''' Checks the table with the case-insensitive DoesTableExist, then looks for a column with
    ''' exactly the given name in the catalog entry for that table.
    ''' </summary>
    Public Function DoesFieldExist(ByVal TableName As String, ByVal FieldName As String) As Boolean
        Dim oFld As ADOX.Column
        Dim objCat As ADOX.Catalog
        
        objCat = New ADOX.Catalog

        'UPGRADE_WARNING: Couldn't resolve default property of object objCat.ActiveConnection. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        objCat.ActiveConnection = Connection()
        DoesFieldExist = False
        If DoesTableExist(TableName) Then
            With objCat.Tables(TableName)
                For Each oFld In .Columns
                    If oFld.Name = FieldName Then
                        DoesFieldExist = True
                        Exit For
                    End If
                Next
            End With
        End If

    End Function
    
    ''' <summary>
    ''' Takes "table.index": "Orders.IX_Date" checks index IX_Date on table Orders. Without a dot
    ''' the whole text is used as both table and index name; with several dots only the first and
    ''' last parts are used.
    ''' </summary>
    Public Function DoesIndexExist(ByVal IndexName As String) As Boolean
        Dim oInd As ADOX.Index
        Dim objCat As ADOX.Catalog
        Dim strTables As Object
        Dim strTable As String
        
        strTables = Split(IndexName, ".")
        strTable = strTables(LBound(strTables))
        IndexName = strTables(UBound(strTables))
        
        objCat = New ADOX.Catalog

        'UPGRADE_WARNING: Couldn't resolve default property of object objCat.ActiveConnection. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        objCat.ActiveConnection = Connection()
        DoesIndexExist = False
        If DoesTableExist(strTable) Then
            With objCat.Tables(strTable)
                For Each oInd In .Indexes
                    If oInd.Name = IndexName Then
                        DoesIndexExist = True
                        Exit For
                    End If
                Next
            End With
        End If

        'UPGRADE_NOTE: Object objCat may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        objCat = Nothing

    End Function
    
    ''' <summary>
    ''' For each element of the array, every "?" in the base text is replaced by that element
    ''' converted with CStr.
    ''' </summary>
    Public Sub ExecSQLArr(ByVal strBaseSQL As String, ByVal varArray As Object)
        Dim lngCnt As Long
        Dim strSQL As String
        
        For lngCnt = LBound(varArray) To UBound(varArray)
            'UPGRADE_WARNING: Couldn't resolve default property of object varArray(). Click for more: 'ms-help://MS.VSCC/commoner/redir/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            strSQL = Replace(strBaseSQL, "?", CStr(varArray(lngCnt)))
        Next
    End Sub

End Class
