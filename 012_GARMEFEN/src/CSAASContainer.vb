' Maps a row of the container table: a name, a query governor limit and the ID of the connection
' the container uses. ContainerConnection turns ConnectionId into a CSAASConnection, and
' SetForeignObjectExposers registers that pair as a foreign-key link with the base class. Unlike
' the neighbouring entities, this file compiles with Option Strict On.
Option Strict On
Option Explicit On

Imports FENVELIN

Public Class CSAASContainer
    Inherits CDataEntity

    Private mlngID As Long
    Private mstrName As String
    Private mlngConnectionID As Long
    Private mlngQueryGovernerLimit As Long
    ''' <summary>
    ''' An omitted ConnectionString reaches CSAASDB as an empty string, the same input the
    ''' parameterless constructors of the other entities use.
    ''' </summary>
    Public Sub New(Optional ConnectionString As String = "")
        MyBase.New("container", "id", "ID", New CSAASDB(ConnectionString).ConnectionString, True)
    End Sub

    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property
    Public Property QueryGovernorLimit() As Long
        Get
            Return mlngQueryGovernerLimit
        End Get
        Set(ByVal Value As Long)
            mlngQueryGovernerLimit = Value
        End Set
    End Property
    Public Property ConnectionId() As Long
        Get
            Return mlngConnectionID
        End Get
        Set(ByVal Value As Long)
            mlngConnectionID = Value
        End Set
    End Property
    ''' <summary>
    ''' Each read creates a new CSAASConnection and loads it by ConnectionId. Nothing is cached, so
    ''' repeated reads repeat the lookup and return separate objects.
    ''' </summary>
    Public ReadOnly Property ContainerConnection() As GARMEFEN.CSAASConnection
        Get
            Dim oCon As New GARMEFEN.CSAASConnection("")
            Call oCon.GetByID(Me.ConnectionId)
            Return oCon
        End Get
    End Property


    Public Overrides Sub AddChild(ByVal obj As Object)
        'No children
    End Sub

    Public Overrides Function GetNewInstance() As Object
        'no Child object for which create one needed.
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        'No Children to Expose
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.eSqlString)
        MyBase.AddFieldPropertyMap("connection_info_id", "ConnectionId", CData.SQLFormatEnum.eSqlNumber)
        MyBase.AddFieldPropertyMap("connection_info_id", "ConnectionId", CData.SQLFormatEnum.eSqlNumber)
        MyBase.AddFieldPropertyMap("query_governor_limit", "QueryGovernorLimit", CData.SQLFormatEnum.eSqlNumber)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        ' Pairs ConnectionId with ContainerConnection under the ForeignKey edit method and passes
        ' a new CSAASConnection instance to the base.
        MyBase.AddForeignObjectExposer("ConnectionId", "ContainerConnection", GUIEditMethodEnum.ForeignKey, New CSAASConnection(""))
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        'no children
    End Function

End Class
