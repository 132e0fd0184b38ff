' Represents one row of the layout_def table, holding a name, code, definition type and sort
' sequence mapped to columns through the base class field maps. Every other base class hook is
' left empty.
Imports FENVELIN

Public Class ALLayoutCode
    Inherits CDataEntity

    Private mstrName As String = ""
    Private mstrCode As String
    Private mstrDefinitionType As String
    Private mlngSortSequence As String


    Public Sub New(ByVal ConnectionString As String)
        ' Binds the entity to layout_def, with the id column exposed as the ID property.
        MyBase.New("layout_def", "id", "ID", ConnectionString, True)
    End Sub

    '@GETTERS
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Code = mstrCode
        End Get
        Set(ByVal Value As String)
            mstrCode = Value
        End Set
    End Property

    Public Property DefinitionType() As String
        Get
            DefinitionType = mstrDefinitionType
        End Get
        Set(ByVal Value As String)
            mstrDefinitionType = Value
        End Set
    End Property

    Public Property SortSequence() As Long
        Get
            SortSequence = mlngSortSequence
        End Get
        Set(ByVal Value As Long)
            mlngSortSequence = Value
        End Set
    End Property

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub


    Public Overrides Function GetNewInstance() As Object
        ' New instances reuse this connection string, so list and search results come from the
        ' same database.
        GetNewInstance = New ALLayoutCode(ConnectionString)
    End Function

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("code", "Code", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("def_type", "DefinitionType", CData.SQLFormatEnum.SQLString)
        ' The sort sequence is stored as a number, while name, code and def_type are stored as
        ' strings.
        AddFieldPropertyMap("sort_sequence", "SortSequence", CData.SQLFormatEnum.SQLNumber)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
    End Function
End Class
