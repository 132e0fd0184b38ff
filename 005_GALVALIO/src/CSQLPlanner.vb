''' <summary>
''' Runs a SQL statement through an external planner component obtained from a COM bridge. The
''' caller sets the connection string, the SQL and the option flags through write-only properties,
''' then calls Exec. Exec loads the bridge, asks it for a planner rooted at an install folder, and
''' passes the stored settings to Execute, returning its recordset. Each Exec call creates a new
''' bridge and a new planner. Settings that were never assigned reach the planner as their defaults:
''' an empty string, 0 or False.
''' </summary>
Friend Class CSQLPlanner

    Private mstrConn As String
    Private mstrSQL As String
    Private mlngLeftJoinsSupported As Integer
    Private mlngCachCBTypeID As Integer
    Private mblnODBCJoinStyle As Boolean
    Private mblnKeepWorkerDBAlive As Boolean
    Private mlngEvdaviaSQLStandardID As Integer

    Public WriteOnly Property ConenctionString() As String
        Set(ByVal Value As String)
            mstrConn = Value
        End Set
    End Property

    Public WriteOnly Property SQL() As String
        Set(ByVal Value As String)
            mstrSQL = Value
        End Set
    End Property

    Public WriteOnly Property LeftJoinsSupported() As Integer
        Set(ByVal Value As Integer)
            mlngLeftJoinsSupported = Value
        End Set
    End Property
    Public WriteOnly Property CachCBTypeID() As Integer
        Set(ByVal Value As Integer)
            mlngCachCBTypeID = Value
        End Set
    End Property
    Public WriteOnly Property ODBCJoinStyle() As Boolean
        Set(ByVal Value As Boolean)
            mblnODBCJoinStyle = Value
        End Set
    End Property
    Public WriteOnly Property KeepWorkerDBAlive() As Boolean
        Set(ByVal Value As Boolean)
            mblnKeepWorkerDBAlive = Value
        End Set
    End Property
    Public WriteOnly Property EvdaviaSQLStandardID() As Integer
        Set(ByVal Value As Integer)
            mlngEvdaviaSQLStandardID = Value
        End Set
    End Property


    Private Function COMInteropBridge()
        On Error GoTo ErrorHandler

        If gblnTracing Then TraceLogMsg("Loading COMInteropBridge: SI.NET4.COM.Bridge", "CALL ROUTINE")
        ' The True flag and the resource code are passed to TryGetObject. If loading fails, the
        ' handler raises a named error carrying the original description.
        Return TryGetObject("SI.NET4.COM.Bridge", True, "CANT_GET_OBJECT")
ErrorHandler:
        Dim strGError As String
        strGError = Err.Description
        GLOB.AXLentAdmin.Errors("COM_INTEROP_BRIDGE_LOAD_ERROR").RaiseMe(strGError)
    End Function

    Private Function GetSQLPlannerObject()

        If gblnTracing Then TraceLogMsg("Start GetSQLPlannerObject", "CALL ROUTINE")
        Dim objCOMBridge
        objCOMBridge = COMInteropBridge()
        ' An optional parameter in get object could be used 
        ' to get the com object from the install path..
        If gblnTracing Then TraceLogMsg("Set objSQLPlanner = objCOMBridge.SQLPlanner", "CALL ROUTINE")
        ' When running in the IDE, a fixed folder is used. Otherwise the planner is rooted at the
        ' folder of the running assembly, passed through WrapPath.
        If RunningInIDE() Then
            GetSQLPlannerObject = objCOMBridge.SQLPlanner("C:\EvdaviaMAS\")
        Else
            GetSQLPlannerObject = objCOMBridge.SQLPlanner(WrapPath(My.Application.Info.DirectoryPath))
        End If

        objCOMBridge = Nothing
        If gblnTracing Then TraceLogMsg("End GetSQLPlannerObject", "CALL ROUTINE")

    End Function

    ''' <summary>
    ''' Runs the SQL on the connection through the planner and returns its recordset.
    ''' </summary>
    Public Function Exec() As ADODB.Recordset
        ' The arguments are passed in this fixed order: connection, SQL, join style, left-join
        ' support, keep-alive flag, type ID.
        Exec = GetSQLPlannerObject().Execute(mstrConn, mstrSQL, mblnODBCJoinStyle, mlngLeftJoinsSupported, mblnKeepWorkerDBAlive, mlngCachCBTypeID)
    End Function


End Class
