''' <summary>
''' Maps one row of the accesor table, keyed by its id column, onto typed properties that the
''' FENVELIN CDataEntity base class loads and saves. The constructor gives the base the table name,
''' key column, key property name and a connection string from a new default CSAASDB.
''' SetFieldPropertyMappings then ties each other column to a property by name and SQL format, and
''' the plain properties hold the values between load and save. No child or foreign objects are
''' exposed, and the only relation kept is the master relation handed to the base.
''' </summary>
Public Class CSAASAccessor
    Inherits FENVELIN.CDataEntity

    Private mstrName As String
    Private mstrPswd As String
    Private mlngTypeId As Long
    Private mlngBarred As Long
    Private mlngExtra1 As Long
    Private mlngExtra2 As Long
    Private mlngExtra3 As Long
    Private mlngExtra4 As Long
    Private mlngExtra5 As Long
    Private mlngExtra6 As Long
    Private mlngUserLevelId As Long
    Private mlngDefaultSystemtypeId As Long

    Public Sub New()
        ' The id key column is passed here rather than mapped below. Every instance uses the
        ' default CSAASDB connection string.
        MyBase.New("accesor", "id", "ID", (New CSAASDB).ConnectionString, True)
    End Sub

    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(Value As String)
            mstrName = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as given. Nothing in this class transforms the value before it is mapped as a string.
    ''' </summary>
    Public Property Pswd() As String
        Get
            Pswd = mstrPswd
        End Get
        Set(Value As String)
            mstrPswd = Value
        End Set
    End Property

    Public Property TypeId() As Long
        Get
            TypeId = mlngTypeId
        End Get
        Set(Value As Long)
            mlngTypeId = Value
        End Set
    End Property

    ''' <summary>
    ''' Mapped as a number and stored as given. This class gives no meaning to particular values.
    ''' </summary>
    Public Property Barred() As Long
        Get
            Barred = mlngBarred
        End Get
        Set(Value As Long)
            mlngBarred = Value
        End Set
    End Property

    ''' <summary>
    ''' Extra1 to Extra6 are plain numeric slots, mapped to columns extra_1 to extra_6.
    ''' </summary>
    Public Property Extra1() As Long
        Get
            Extra1 = mlngExtra1
        End Get
        Set(Value As Long)
            mlngExtra1 = Value
        End Set
    End Property

    Public Property Extra2() As Long
        Get
            Extra2 = mlngExtra2
        End Get
        Set(Value As Long)
            mlngExtra2 = Value
        End Set
    End Property

    Public Property Extra3() As Long
        Get
            Extra3 = mlngExtra3
        End Get
        Set(Value As Long)
            mlngExtra3 = Value
        End Set
    End Property

    Public Property Extra4() As Long
        Get
            Extra4 = mlngExtra4
        End Get
        Set(Value As Long)
            mlngExtra4 = Value
        End Set
    End Property

    Public Property Extra5() As Long
        Get
            Extra5 = mlngExtra5
        End Get
        Set(Value As Long)
            mlngExtra5 = Value
        End Set
    End Property

    Public Property Extra6() As Long
        Get
            Extra6 = mlngExtra6
        End Get
        Set(Value As Long)
            mlngExtra6 = Value
        End Set
    End Property

    Public Property UserLevelId() As Long
        Get
            UserLevelId = mlngUserLevelId
        End Get
        Set(Value As Long)
            mlngUserLevelId = Value
        End Set
    End Property

    Public Property DefaultSystemtypeId() As Long
        Get
            DefaultSystemtypeId = mlngDefaultSystemtypeId
        End Get
        Set(Value As Long)
            mlngDefaultSystemtypeId = Value
        End Set
    End Property

    Public Overrides Function GetNewInstance() As Object
        ' Returns a new instance with the default connection string, for the base class to fill.
        GetNewInstance = New CSAASAccessor()
    End Function

    ''' <summary>
    ''' The second argument must match a property name on this class exactly, so renaming a property
    ''' means changing its string here too. sqlString and sqlNumeric select the SQL format the base
    ''' uses for each value.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        Me.AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.sqlString)
        Me.AddFieldPropertyMap("pswd", "Pswd", FENVELIN.CData.SQLFormatEnum.sqlString)
        Me.AddFieldPropertyMap("type_id", "TypeId", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("barred", "Barred", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("extra_1", "Extra1", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("extra_2", "Extra2", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("extra_3", "Extra3", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("extra_4", "Extra4", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("extra_5", "Extra5", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("extra_6", "Extra6", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("user_level_id", "UserLevelId", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        Me.AddFieldPropertyMap("default_systemtype_id", "DefaultSystemtypeId", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        ' Stores the relation on the base and returns Nothing, since no return value is set.
        MyBase.MasterRelation = masterRelation
    End Function

    ''' <summary>
    ''' Left empty, like the two overrides below it, so nothing is exposed and AddChild ignores its
    ''' argument.
    ''' </summary>
    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub
End Class
