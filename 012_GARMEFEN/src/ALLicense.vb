Imports FENVELIN

''' <summary>
''' A row of the licence table, keyed on id, holding a name and a numeric lic_type.
''' </summary>
Public Class ALLicense
    Inherits CDataEntity

    Private mstrName As String = ""
    ''' <summary>
    ''' Held as text, while LicenseType converts to and from Long on each access. Only that
    ''' setter assigns it, so the text always holds a whole number or Nothing.
    ''' </summary>
    Private mlngLicenseType As String

    Public Property LicenseType() As Long
        Get
            LicenseType = mlngLicenseType
        End Get
        Set(ByVal value As Long)
            mlngLicenseType = value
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

    '@object adds a child object to the correct collection object
    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

    '@object returns a new instance of the CDataEntity derived class
    '   Factory method creates instance of this class
    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New ALLicense(ConnectionString)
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
        AddFieldPropertyMap("lic_type", "LicenseType", CData.SQLFormatEnum.SQLNumber)
    End Sub

    '@object used to set object level exposers for other CDataEntity derived classes
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("licence", "id", "ID", ConnectionString, True)
    End Sub

    ''' <summary>
    ''' Returns the first licence whose name column equals Name, or Nothing when none matches.
    ''' With duplicate names, the search order decides which one is returned.
    ''' </summary>
    Public Function GetByName(ByVal Name As String) As ALLicense
        Dim varSearch(1, 0) As Object
        varSearch(0, 0) = "name"
        varSearch(1, 0) = Name
        For Each oLic As ALLicense In GetSearchedListOf(varSearch)
            Return oLic
        Next
    End Function

End Class
