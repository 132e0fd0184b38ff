Imports FENVELIN

''' <summary>
''' A row of the master table, keyed on id, holding a name and the metabase_version text.
''' </summary>
Public Class ALMaster
    Inherits CDataEntity

    Private mstrName As String = ""
    ''' <summary>
    ''' Kept as the text read from metabase_version. Nothing here parses or compares it, so any
    ''' version ordering is left to the caller.
    ''' </summary>
    Private mstrMetabaseVersion As String

#Region " Constructors and Getters "

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("master", "id", "ID", ConnectionString, True)
    End Sub

    '@GETTERS
    Public Property MetabaseVersion() As String
        Get
            MetabaseVersion = mstrMetabaseVersion
        End Get
        Set(ByVal value As String)
            mstrMetabaseVersion = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

#End Region

#Region " Base class overridables "

    '@object adds a child object to the correct collection object
    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

    '@object returns a new instance of the CDataEntity derived class
    '   Factory method creates instance of this class
    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New ALMaster(ConnectionString)
    End Function

    '@object used to set object level exposers for child object (Collections)
    Protected Overrides Sub SetChildObjectExposers()

    End Sub

    ' ##################################################################
    '@object Using this method derived classes can set property maps
    '   to fields in the persistance store.
    '   Mapping infrormatoin is used for saving, deleting, finding,
    '   create new objects.
    Protected Overrides Sub SetFieldPropertyMappings()
        '@field,exposed property, SQLFormatEnum, string length
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.SQLString)
        ' Mapped as a string, so a version such as 10.2 is stored and read back as text, not
        ' as a number.
        AddFieldPropertyMap("metabase_version", "MetabaseVersion", CData.SQLFormatEnum.SQLString)
    End Sub

    '@object used to set object level exposers for other CDataEntity derived classes
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function

#End Region

End Class
