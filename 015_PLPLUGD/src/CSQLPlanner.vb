' Holds connection, SQL and REST-integration settings and reaches .NET components through COM
' interop bridges. Option Strict is off because the bridge objects are late bound as Object.
' Callers set values only through write-only properties that store them unchecked in private
' fields. Exporting a REST report definition always goes through the .NET 4.5 bridge, and
' GetSQLPlannerObject picks the .NET 4 or 4.5 bridge by flag. Both hand the bridge the application
' directory passed through WrapPath. Bridge load failures go to one shared error entry.
Option Strict Off
Option Explicit On
Friend Class CSQLPlanner
    ''' <summary>
    ''' Each field is written only by its matching setter, which has no getter.
    ''' </summary>
    Private mstrConn As String 'Saved value of ConenctionString property
    Private mstrSQL As String 'Saved value of SQL property
    Private mlngLeftJoinsSupported As Integer 'Saved value of LeftJoinsSupported property
    Private mlngCachCBTypeID As Integer 'Saved value of CachCBTypeID property
    Private mblnODBCJoinStyle As Boolean 'Saved value of ODBCJoinStyle property
    Private mblnKeepWorkerDBAlive As Boolean 'Saved value of KeepWorkerDBAlive property
    Private mlngEvdaviaSQLStandardID As Integer 'Saved value of EvdaviaSQLStandardID property
    ''' <summary>
    ''' Mode flags plus REST service settings: integration assembly, class id, API file path, user
    ''' name, password, API key and security type.
    ''' </summary>
    Private mblnVIPMode As Boolean
    Private mblnRESTServiceMode As Boolean
    Private mstrRESTIntegrationDll As String
    Private mstrRESTIntegratorClassId As String
    Private mstrRESTAPIFilePath As String
    Private mstrRESTUserName As String
    Private mstrRESTPassword As String
    Private mstrRESTApiKey As String
    Private mstrRESTSecurityType As String
    ''' <summary>
    ''' The name keeps this spelling, so callers must use ConenctionString.
    ''' </summary>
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

    Public WriteOnly Property VIPMode() As Boolean
        Set(ByVal Value As Boolean)
            mblnVIPMode = Value
        End Set
    End Property

    Public WriteOnly Property RESTServiceMode() As Boolean
        Set(value As Boolean)
            mblnRESTServiceMode = value
        End Set
    End Property

    Public WriteOnly Property RESTIntegrationDll() As String
        Set(value As String)
            mstrRESTIntegrationDll = value
        End Set
    End Property

    Public WriteOnly Property RESTIntegratorClassId() As String
        Set(value As String)
            mstrRESTIntegratorClassId = value
        End Set
    End Property

    Public WriteOnly Property RESTAPIFilePath() As String
        Set(value As String)
            mstrRESTAPIFilePath = value
        End Set
    End Property

    Public WriteOnly Property RESTUserName() As String
        Set(value As String)
            mstrRESTUserName = value
        End Set
    End Property

    Public WriteOnly Property RESTPassword() As String
        Set(value As String)
            mstrRESTPassword = value
        End Set
    End Property

    Public WriteOnly Property RESTApiKey() As String
        Set(value As String)
            mstrRESTApiKey = value
        End Set
    End Property

    Public WriteOnly Property RESTSecurityType() As String
        Set(value As String)
            mstrRESTSecurityType = value
        End Set
    End Property

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Definition is untyped and forwarded as-is, late bound, with the wrapped application
    ''' directory. A bridge load failure surfaces from COMInteropBridge45 before the export is
    ''' attempted.
    ''' </summary>
    Public Sub ExportRestSQLReportDefinition(Definition)
        With COMInteropBridge45()
            .ExportRestSQLReportDefinition(WrapPath(My.Application.Info.DirectoryPath), Definition)
        End With
    End Sub
    ''' <summary>
    ''' Gets the bridge object by ProgID through TryGetObject and returns its Self member. Any error
    ''' jumps to ErrHandler, which passes Err.Description to COM_INTEROP_BRIDGE_LOAD_ERROR. If
    ''' execution continues past that handler, the function returns Nothing.
    ''' </summary>
    Private Function COMInteropBridge()
        On Error GoTo ErrHandler
        With TryGetObject("SI.NET4.COM.Bridge", True, "CANT_GET_OBJECT")
            COMInteropBridge = .Self
        End With
        ' Exit Function keeps the success path from falling into the handler.
        Exit Function
ErrHandler:
        GLOB.AXLentAdmin.Errors("COM_INTEROP_BRIDGE_LOAD_ERROR").RaiseMe(Err.Description)
    End Function
    ''' <summary>
    ''' Same as COMInteropBridge but for the .NET 4.5 bridge ProgID.
    ''' </summary>
    Private Function COMInteropBridge45()
        On Error GoTo ErrHandler
        With TryGetObject("SI.NET45.COM.Bridge", True, "CANT_GET_OBJECT")
            COMInteropBridge45 = .Self
        End With
        Exit Function
ErrHandler:
        GLOB.AXLentAdmin.Errors("COM_INTEROP_BRIDGE_LOAD_ERROR").RaiseMe(Err.Description)
    End Function
    ''' <summary>
    ''' With the default False the .NET 4 bridge is used, and with True the 4.5 one. The chosen
    ''' bridge's SQLPlanner is then called with the wrapped application directory.
    ''' </summary>
    Private Function GetSQLPlannerObject(Optional ByVal blnUseNET45DLL As Boolean = False)

        Dim objInterop As Object

        If blnUseNET45DLL Then
            objInterop = COMInteropBridge45()
        Else
            objInterop = COMInteropBridge()
        End If

        'Ternary operator
        GetSQLPlannerObject = If(RunningInIDE(), objInterop.SQLPlanner(WrapPath(My.Application.Info.DirectoryPath)),
                                 objInterop.SQLPlanner(WrapPath(My.Application.Info.DirectoryPath))
                                 )

    End Function

    ''' <summary>
    ''' Returns the whole content of a fixed local text file as the token. If the file is absent, it
    ''' raises vbObjectError with a message naming the file, so callers get an error instead of an
    ''' empty token.
    ''' </summary>
    Private Function GetAccessToken()
        Dim myPath As String = "c:\rqeauthdata.txt"

        If DoesFileExist(myPath, False) Then
            GetAccessToken = GetFileAsString(myPath)
        Else
            Err.Raise(vbObjectError, , myPath + " not found. This file must exist and must contain an access token to access the REST api")
        End If
    End Function

End Class
