Imports FENVELIN

'@class
Public Class ALProcessStep
    Inherits CDataEntity

    ''' <summary>
    ''' Process steps form a tree: a step's ParentFunctionalGUID holds its parent's
    ''' FunctionalGUID, and top-level steps have none.
    ''' </summary>
    Private mstrName As String = ""
    Private mstrDescription As String
    Private mstrFunctionalGUID As String
    Private mdtLastProcessed As Date
    Private mstrParentFunctionalGUID As String
    Private mstrDefinitionType As String
    Private mlngStatus As Long

#Region " Constructors "

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("process_steps", "id", "ID", ConnectionString, True)
    End Sub

#End Region

#Region " Exposed Interface "

    '@GETTERS
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = mstrDescription
        End Get
        Set(ByVal value As String)
            mstrDescription = value
        End Set
    End Property

    Public Property FunctionalGUID() As String
        Get
            FunctionalGUID = mstrFunctionalGUID
        End Get
        Set(ByVal value As String)
            mstrFunctionalGUID = value
        End Set
    End Property


    Public Property ParentFunctionalGUID() As String
        Get
            ParentFunctionalGUID = mstrParentFunctionalGUID
        End Get
        Set(ByVal value As String)
            mstrParentFunctionalGUID = value
        End Set
    End Property

    Public Property Status() As Long
        Get
            Status = mlngStatus
        End Get
        Set(ByVal value As Long)
            mlngStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Until assigned or loaded, this holds the default Date of 1 Jan 0001.
    ''' </summary>
    Public Property LastProcessed() As Date
        Get
            LastProcessed = mdtLastProcessed
        End Get
        Set(ByVal value As Date)
            mdtLastProcessed = value
        End Set
    End Property

    ''' <summary>
    ''' Only Nothing counts as top level. A step whose parent value is an empty string is
    ''' treated as a child.
    ''' </summary>
    Public ReadOnly Property IsTopLevelNode As Boolean
        Get
            Return ParentFunctionalGUID Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns only direct children, those whose parent GUID equals this step's FunctionalGUID.
    ''' Deeper levels need a further call on each child.
    ''' </summary>
    Public Function GetListOfChilren() As ArrayList
        Dim varSearch(1, 0) As Object
        varSearch(0, 0) = "ParentFunctionalGUID"
        varSearch(1, 0) = FunctionalGUID
        Return GetSearchedListOf(varSearch)
    End Function

#End Region

#Region " Base Class Overridables "

    '@object adds a child object to the correct collection object
    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    '@object returns a new instance of the CDataEntity derived class
    '   Factory method creates instance of this class
    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New ALProcessStep(ConnectionString)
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
        AddFieldPropertyMap("description", "Description", CData.SQLFormatEnum.SQLString)
        ' The tree links depend on these two GUID columns staying mapped together.
        AddFieldPropertyMap("functional_guid", "FunctionalGUID", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("parent_functional_guid", "ParentFunctionalGUID", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("Status", "status", CData.SQLFormatEnum.SQLNumber)
        AddFieldPropertyMap("last_processed", "LastProcessed", CData.SQLFormatEnum.SQLDate)
    End Sub

    '@object used to set object level exposers for other CDataEntity derived classes
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function

#End Region

End Class
