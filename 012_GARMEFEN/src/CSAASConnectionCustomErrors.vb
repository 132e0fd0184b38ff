Imports FENVELIN
''' <summary>
''' Maps one row of saas_connection_info_customerrors. fk_connection_info_id holds the ID of a
''' connection_info row.
''' </summary>
Public Class CSAASConnectionCustomErrors
    Inherits CDataEntity

    ''' <summary>
    ''' Value of fk_connection_info_id; as a Long it is 0 until it is set or loaded.
    ''' </summary>
    Private mlngFKConnectionInfoID As Long
    ''' <summary>
    ''' A missing error number is kept as Nothing, apart from 0.
    ''' </summary>
    Private mlngADOErrNum As Nullable(Of Long)
    ''' <summary>
    ''' The native error number, nullable in the same way as the ADO error number above.
    ''' </summary>
    Private mlngNativeErrNum As Nullable(Of Long)
    ''' <summary>
    ''' The SQLState code as text; it stays Nothing until assigned.
    ''' </summary>
    Private mstrSQLStateCode As String
    Private mstrCustomDescription As String

    Public Property FKConnectionInfoID() As Long
        Get
            Return mlngFKConnectionInfoID
        End Get
        Set(ByVal Value As Long)
            mlngFKConnectionInfoID = Value
        End Set
    End Property

    Public Property ADOErrNumber() As Nullable(Of Long)
        Get
            Return mlngADOErrNum
        End Get
        Set(ByVal Value As Nullable(Of Long))
            mlngADOErrNum = Value
        End Set
    End Property

    Public Property NativeErrNumber() As Nullable(Of Long)
        Get
            Return mlngNativeErrNum
        End Get
        Set(ByVal Value As Nullable(Of Long))
            mlngNativeErrNum = Value
        End Set
    End Property

    Public Property SQLStateCode() As String
        Get
            ' Assigning to the property name returns the field, just as Return would.
            SQLStateCode = mstrSQLStateCode
        End Get
        Set(ByVal Value As String)
            mstrSQLStateCode = Value
        End Set
    End Property

    Public Property CustomDescription() As String
        Get
            Return mstrCustomDescription
        End Get
        Set(ByVal Value As String)
            mstrCustomDescription = Value
        End Set
    End Property

    Public Sub New()
        ' Passes the table name, the column name id, the name ID, and a connection string taken
        ' from a CSAASDB created for each new entity.
        MyBase.New("saas_connection_info_customerrors", "id", "ID", (New CSAASDB).ConnectionString, True)
    End Sub

    ''' <summary>
    ''' Does nothing, so any object passed in is not kept.
    ''' </summary>
    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        ' Builds a fresh, empty entity through the constructor above, so it gets the same table
        ' and connection settings.
        GetNewInstance = New CSAASConnectionCustomErrors
    End Function

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()

    End Sub

    ''' <summary>
    ''' Every column mapping for this entity is registered in this method, and
    ''' SetFieldPropertyMappings adds none.
    ''' </summary>
    Protected Overrides Sub SetForeignObjectExposers()
        ' Each call pairs a column with the property named in the string and a SQL format; the
        ' nullable error numbers still use the numeric format.
        AddFieldPropertyMap("fk_connection_info_id", "FKConnectionInfoID", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("ado_err_num", "ADOErrNumber", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("native_err_num", "NativeErrNumber", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("sqlstate_code", "SQLStateCode", FENVELIN.CData.SQLFormatEnum.sqlString)
        AddFieldPropertyMap("custom_description", "CustomDescription", FENVELIN.CData.SQLFormatEnum.sqlString)

    End Sub

    ''' <summary>
    ''' No value is assigned, so the function returns Nothing.
    ''' </summary>
    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
    End Function
End Class
