Imports FENVELIN

''' <summary>
''' A public holiday given as day and month plus a years string, stored in a table chosen by the
''' caller.
''' </summary>
Public Class ALPublicHoliday
    Inherits CDataEntity

    Private mstrName As String = ""
    Private mlngDay As Long
    Private mlngMonth As Long
    Private mstrYears As String
    Private mstrTableName As String

#Region " Constructors and Property Getters "

    ''' <summary>
    ''' Several holiday tables can share this class, because the table name comes from the
    ''' caller.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal TableName As String)
        MyBase.New(TableName, "id", "ID", ConnectionString, True)
        ' Sets a double quote as the wrapper character on both sides of field names and table
        ' names.
        FieldNameSafeWrapperLeftChar = """"
        FieldNameSafeWrapperRightChar = """"

        TableNameSafeWrapperLeftChar = """"
        TableNameSafeWrapperRightChar = """"

        mstrTableName = TableName 'This allows us to easily make the list again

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

    ''' <summary>
    ''' Day and Month are plain numbers. Nothing here checks that they form a real date.
    ''' </summary>
    Public Property Day() As Long
        Get
            Day = mlngDay
        End Get
        Set(ByVal value As Long)
            mlngDay = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text. Nothing in this class parses its format.
    ''' </summary>
    Public Property Years() As String
        Get
            Years = mstrYears
        End Get
        Set(ByVal value As String)
            mstrYears = value
        End Set
    End Property

    Public Property Month() As Long
        Get
            Month = mlngMonth
        End Get
        Set(ByVal value As Long)
            mlngMonth = value
        End Set
    End Property

#End Region

#Region " Base Class Overridables "

    '@object adds a child object to the correct collection object
    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

    '@object returns a new instance of the CDataEntity derived class
    '   Factory method creates instance of this class
    Public Overrides Function GetNewInstance() As Object
        ' Passes the stored table name, so instances created by the factory use the same table
        ' as this one.
        GetNewInstance = New ALPublicHoliday(ConnectionString, mstrTableName)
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
        AddFieldPropertyMap("day", "Day", CData.SQLFormatEnum.SQLNumber)
        AddFieldPropertyMap("month", "Month", CData.SQLFormatEnum.SQLNumber)
        AddFieldPropertyMap("years", "Years", CData.SQLFormatEnum.SQLString)
    End Sub

    '@object used to set object level exposers for other CDataEntity derived classes
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function

#End Region

End Class
