''' <summary>
''' Collects query settings through write-only properties and hands them to a planner object,
''' obtained from a COM bridge, which does the actual execution. Callers set the connection string,
''' SQL and flags first, then call Exec or GetAPIFieldNames. Each of those calls builds a fresh
''' bridge and planner and releases them afterwards, so only the stored settings carry over between
''' calls. GetSQLPlannerObject chooses one of two bridges and asks it for a planner rooted at the
''' application's directory. Errors while loading a bridge are re-raised as the application's
''' COM_INTEROP_BRIDGE_LOAD_ERROR, carrying the original description.
''' </summary>
Class CSQLPlanner
    Dim mstrConn As String
    Dim mstrSQL As String
    ''' <summary>
    ''' Passed through unchanged as an Integer to both Execute and ExecuteREST, after the ODBC join
    ''' style flag.
    ''' </summary>
    Dim mlngLeftJoinsSupported As Integer
    Dim mlngCachCBTypeID As Integer
    Dim mblnODBCJoinStyle As Boolean
    Dim mblnKeepWorkerDBAlive As Boolean
    Dim mlngEvdaviaSQLStandardID As Integer
    Dim mblnVIPMode As Boolean

    ''' <summary>
    ''' When True, Exec calls ExecuteREST instead of Execute; the argument list is the same either
    ''' way.
    ''' </summary>
    Dim mblnRESTServiceMode As Boolean
    Dim mstrRESTIntegrationDll As String
    Dim mstrRESTIntegratorClassId As String
    ''' <summary>
    ''' Read by GetAPIFieldNames, which passes it to the planner together with the table name.
    ''' </summary>
    Dim mstrRESTAPIFilePath As String
    Dim mstrRESTUserName As String
    Dim mstrRESTPassword As String
    Dim mstrRESTApiKey As String
    Dim mstrRESTSecurityType As String

    Public WriteOnly Property ConenctionString As String
        Set(ByVal value As String)
            mstrConn = value
        End Set
    End Property
    Public WriteOnly Property SQL As String
        Set(ByVal value As String)
            mstrSQL = value
        End Set
    End Property
    Public WriteOnly Property LeftJoinsSupported As Integer
        Set(ByVal value As Integer)
            mlngLeftJoinsSupported = value
        End Set
    End Property
    Public WriteOnly Property CachCBTypeID As Integer
        Set(ByVal value As Integer)
            mlngCachCBTypeID = value
        End Set
    End Property
    Public WriteOnly Property ODBCJoinStyle As Boolean
        Set(ByVal value As Boolean)
            mblnODBCJoinStyle = value
        End Set
    End Property
    Public WriteOnly Property KeepWorkerDBAlive As Boolean
        Set(ByVal value As Boolean)
            mblnKeepWorkerDBAlive = value
        End Set
    End Property
    Public WriteOnly Property EvdaviaSQLStandardID As Integer
        Set(ByVal value As Integer)
            mlngEvdaviaSQLStandardID = value
        End Set
    End Property
    Public WriteOnly Property VIPMode As Boolean
        Set(ByVal value As Boolean)
            mblnVIPMode = value
        End Set
    End Property
    Public WriteOnly Property RESTServiceMode As Boolean
        Set(ByVal value As Boolean)
            mblnRESTServiceMode = value
        End Set
    End Property
    Public WriteOnly Property RESTIntegrationDll As String
        Set(ByVal value As String)
            mstrRESTIntegrationDll = value
        End Set
    End Property
    Public WriteOnly Property RESTIntegratorClassId As String
        Set(ByVal value As String)
            mstrRESTIntegratorClassId = value
        End Set
    End Property
    Public WriteOnly Property RESTAPIFilePath As String
        Set(ByVal value As String)
            mstrRESTAPIFilePath = value
        End Set
    End Property
    Public WriteOnly Property RESTUserName As String
        Set(ByVal value As String)
            mstrRESTUserName = value
        End Set
    End Property
    Public WriteOnly Property RESTPassword As String
        Set(ByVal value As String)
            mstrRESTPassword = value
        End Set
    End Property
    Public WriteOnly Property RESTApiKey As String
        Set(ByVal value As String)
            mstrRESTApiKey = value
        End Set
    End Property
    Public WriteOnly Property RESTSecurityType As String
        Set(ByVal value As String)
            mstrRESTSecurityType = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the newer bridge directly rather than going through GetSQLPlannerObject, and passes it
    ''' the wrapped application directory along with the definition. The bridge performs the export
    ''' itself, and the reference is dropped as soon as the call returns.
    ''' </summary>
    Public Sub ExportRestSQLReportDefinition(ByVal Definition)
        Dim objComBridge As Object
        objComBridge = COMInteropBridge45()
        objComBridge.ExportRestSQLReportDefinition(WrapPath(My.Application.Info.DirectoryPath), Definition)
        objComBridge = Nothing
    End Sub

    ''' <summary>
    ''' Gets the older bridge through TryGetObject. Any runtime error during the load jumps to
    ''' proc_err, which raises the application's bridge-load error with the original Err.Description
    ''' as its text.
    ''' </summary>
    Private Function COMInteropBridge() As Object
        Dim objCOMBridge As Object
        Dim objReturned As Object
        On Error GoTo proc_err
        If gblnTracing Then TraceLogMsg("Loading COMInteropBridge: SI.NET4.COM.Bridge", "CALL ROUTINE")
        objReturned = TryGetObject("SI.NET4.COM.Bridge", True, "CANT_GET_OBJECT")
        objCOMBridge = objReturned

' On the normal path the temporary is released and the bridge is returned; Exit Function keeps
' control from falling into the error handler below.
proc_end:
        objReturned = Nothing
        COMInteropBridge = objCOMBridge
        Exit Function


proc_err:
        Dim strErrorText As String
        strErrorText = Err.Description
        GLOB.AXLentAdmin.Errors("COM_INTEROP_BRIDGE_LOAD_ERROR").RaiseMe(strErrorText)

    End Function
    ''' <summary>
    ''' Same pattern as COMInteropBridge, but it loads the newer bridge that
    ''' ExportRestSQLReportDefinition uses and that GetSQLPlannerObject selects when asked.
    ''' </summary>
    Private Function COMInteropBridge45() As Object
        Dim objCOMBridge As Object
        Dim objReturned As Object
        On Error GoTo proc_err
        If gblnTracing Then TraceLogMsg("Loading COMInteropBridge: SI.NET45.COM.Bridge", "CALL ROUTINE")
        objReturned = TryGetObject("SI.NET45.COM.Bridge", True, "CANT_GET_OBJECT")
        objCOMBridge = objReturned

proc_end:
        objReturned = Nothing
        COMInteropBridge45 = objCOMBridge
        Exit Function

proc_err:
        Dim strErrorText As String
        strErrorText = Err.Description
        GLOB.AXLentAdmin.Errors("COM_INTEROP_BRIDGE_LOAD_ERROR").RaiseMe(strErrorText)

    End Function
    ''' <summary>
    ''' With the default argument False it uses the older bridge. The planner it returns is created
    ''' by the bridge for the wrapped application directory, and the bridge reference itself is
    ''' released before returning.
    ''' </summary>
    Private Function GetSQLPlannerObject(Optional blnUseNET45DLL As Boolean = False) As Object
        If gblnTracing Then TraceLogMsg("Start GetSQLPlannerObject", "CALL ROUTINE")
        Dim objSQLPlanner As Object
        Dim objCOMBridge As Object
        Dim objReturned As Object
        If blnUseNET45DLL Then
            objCOMBridge = COMInteropBridge45()
        Else
            objCOMBridge = COMInteropBridge()
        End If
        If gblnTracing Then TraceLogMsg("Set objSQLPlanner = objCOMBridge.SQLPlanner", "CALL ROUTINE")

        If RunningInIDE() Then
            objReturned = objCOMBridge.SQLPlanner(WrapPath(My.Application.Info.DirectoryPath))
        Else
            objReturned = objCOMBridge.SQLPlanner(WrapPath(My.Application.Info.DirectoryPath))
        End If
        ' Only the planner is kept; the bridge it came from is released below, so callers hold
        ' just the returned object.
        objSQLPlanner = objReturned

        objReturned = Nothing
        objCOMBridge = Nothing
        If gblnTracing Then TraceLogMsg("End GetSQLPlannerObject", "CALL ROUTINE")
        GetSQLPlannerObject = objSQLPlanner

    End Function

    ''' <summary>
    ''' Runs the SQL on the connection through the bridge's planner: the REST executer in REST service
    ''' mode, the standard one otherwise. Returns the bridge's recordset.
    ''' </summary>
    Public Function Exec() As Object
        ' No argument is passed, so Exec always goes through the older bridge. The settings must
        ' be assigned before this call, because the planner receives them only as arguments.
        Dim objSQLPlanner As Object = GetSQLPlannerObject()
        If mblnRESTServiceMode Then
            Exec = objSQLPlanner.ExecuteREST(mstrConn, mstrSQL, mblnODBCJoinStyle, mlngLeftJoinsSupported, mblnKeepWorkerDBAlive, mlngCachCBTypeID)
        Else
            Exec = objSQLPlanner.Execute(mstrConn, mstrSQL, mblnODBCJoinStyle, mlngLeftJoinsSupported, mblnKeepWorkerDBAlive, mlngCachCBTypeID)
        End If
        ' Releases the planner after the single call; a later Exec builds a new one.
        objSQLPlanner = Nothing
    End Function

    ''' <summary>
    ''' The field names of one table of the REST API definition, from the bridge's planner.
    ''' </summary>
    Public Function GetAPIFieldNames(ByVal TableName As String) As Object
        Dim objSQLPlanner As Object = GetSQLPlannerObject()
        ' The result is returned exactly as the planner gives it; its shape is whatever the
        ' bridge's GetAPIFieldNames produces for that API file and table.
        GetAPIFieldNames = objSQLPlanner.GetAPIFieldNames(mstrRESTAPIFilePath, TableName)
        objSQLPlanner = Nothing
    End Function

    ''' <summary>
    ''' Returns the whole text of a fixed file as the token. If the file is absent, it raises
    ''' vbObjectError with a message naming the file and does not return a value.
    ''' </summary>
    Private Function GetAccessToken()
        Dim authFileName As String
        authFileName = "c:\rqeauthdata.txt"
        If DoesFileExist(authFileName, False) Then
            GetAccessToken = GetFileAsString(authFileName)
        Else
            Err.Raise(vbObjectError, , authFileName + " not found. This file must exist and must contain an access token to access the REST api")
        End If
    End Function

End Class
