Imports FENVELIN

''' <summary>
''' A cost_code_dim row. Its key column is code rather than id, so Code identifies the row.
''' </summary>
Public Class ALLedgerFact
    Inherits CDataEntity

    Private mstrName As String = ""
    Private mstrCode As String

    Public Property Code() As String
        Get
            Code = mstrCode
        End Get
        Set(ByVal value As String)
            mstrCode = value
        End Set
    End Property

    '@GETTER
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    ''' <summary>
    ''' Code and name joined by " - ": code 100 and name Sales give "100 - Sales". A Nothing
    ''' code gives " - Sales".
    ''' </summary>
    Public ReadOnly Property CodeAndName() As String
        Get
            CodeAndName = mstrCode & " - " & mstrName
        End Get
    End Property

    '@object adds a child object to the correct collection object
    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

    '@object returns a new instance of the CDataEntity derived class
    '   Factory method creates instance of this class
    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New ALLedgerFact(ConnectionString)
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
        AddFieldPropertyMap("code", "Code", CData.SQLFormatEnum.SQLString)
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.SQLString)
    End Sub

    '@object used to set object level exposers for other CDataEntity derived classes
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function

    Public Sub New(ByVal ConnectionString As String)
        ' The key column is code, exposed as Code. Saving and finding rely on Code being
        ' unique.
        MyBase.New("cost_code_dim", "code", "Code", ConnectionString, True)
    End Sub

End Class
