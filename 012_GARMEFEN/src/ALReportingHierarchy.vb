Imports FENVELIN

''' <summary>
''' A reporting hierarchy row. The Active setter keeps at most one hierarchy active by clearing
''' the flag on all others.
''' </summary>
Public Class ALReportingHierarchy
    Inherits CDataEntity


    Private mstrName As String = ""
    Private mblnActive As Boolean


#Region " Constructors "

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("hierarchy", "id", "ID", ConnectionString, True)

    End Sub

    ''' <summary>
    ''' Looks up the id for HierarchyName and sets only ID. Name and Active keep their defaults
    ''' until the row is loaded.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal HierarchyName As String)
        MyBase.New("hierarchy", "id", "ID", ConnectionString, True)
        Dim oData As New CData(ConnectionString)
        ' Single quotes are doubled for the SQL literal: Year's End becomes 'Year''s End'.
        Dim HierarchyID As Long = oData.ExecuteScalar("SELECT id FROM hierarchy WHERE name = '" & Replace(HierarchyName, "'", "''") & "'")
        ID = HierarchyID
        oData.DisConnect()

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

    Public Property Active() As Boolean
        Get
            Active = mblnActive
        End Get
        Set(ByVal value As Boolean)
            ' Assigning either True or False clears active on every other row and saves this
            ' one at once. Setting False therefore leaves no hierarchy active.
            mblnActive = value

            'Only one can be active
            Dim oData As New CData(ConnectionString)
            oData.ExecTransaction("UPDATE hierarchy SET active = 0 WHERE id <> " & ID) 'turn all off
            oData.DisConnect()
            Save()

        End Set
    End Property

    ''' <summary>
    ''' Returns the first hierarchy with active set, or Nothing when none is.
    ''' </summary>
    Public Function GetActiveHierarchy() As ALReportingHierarchy

        Dim varSearch(1, 0) As Object
        varSearch(0, 0) = "active"
        varSearch(1, 0) = True
        For Each oHierarchy As ALReportingHierarchy In GetSearchedListOf(varSearch)
            Return oHierarchy
        Next

    End Function

    ''' <summary>
    ''' Deletes the accounthierarchy rows first, then the hierarchy row, so no accounthierarchy
    ''' row is left pointing at a removed hierarchy id.
    ''' </summary>
    Public Sub Purge()
        'Delete the heirarchy and all dependant tables rows
        Dim oData As New CData(ConnectionString)
        oData.ExecTransaction("DELETE FROM accounthierarchy WHERE hierarchy_id = " & ID.ToString)
        oData.ExecTransaction("DELETE FROM hierarchy WHERE id = " & ID.ToString)
        oData.DisConnect()
    End Sub

#End Region

#Region " Base class overridables "

    '@object adds a child object to the correct collection object
    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

    '@object returns a new instance of the CDataEntity derived class
    '   Factory method creates instance of this class
    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New ALReportingHierarchy(ConnectionString)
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
        AddFieldPropertyMap("active", "Active", CData.SQLFormatEnum.SQLNumber)
    End Sub

    '@object used to set object level exposers for other CDataEntity derived classes
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function

#End Region

End Class
