' Maps a row of saas_connection_info_customerrorgroupitems, linked to a group row through
' fk_errorgroup_id, onto properties that the FENVELIN CDataEntity base loads and saves. Each item
' carries an ADO error number, a native error number and a SQLSTATE code. Both numbers are
' nullable, so either can stay unset. Like the group class, it uses the default CSAASDB connection
' string and exposes no child or foreign objects.
Imports FENVELIN
Public Class CSAASConnectionCustomErrorGroupItem
    Inherits CDataEntity

    Private mlngFKConnectionCustomErrorGroupID As Long
    ''' <summary>
    ''' Nullable, so "no value" can be held distinctly from zero. The same applies to
    ''' mlngNativeErrNum.
    ''' </summary>
    Private mlngADOErrNum As Nullable(Of Long)
    Private mlngNativeErrNum As Nullable(Of Long)
    Private mstrSQLStateCode As String
    Private mstrCustomDescription As String

    ''' <summary>
    ''' Mapped from column fk_errorgroup_id, whose name differs from this property's name.
    ''' </summary>
    Public Property FKConnectionCustomErrorGroupID() As Long
        Get
            Return mlngFKConnectionCustomErrorGroupID
        End Get
        Set(ByVal Value As Long)
            mlngFKConnectionCustomErrorGroupID = Value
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
        MyBase.New("saas_connection_info_customerrorgroupitems", "id", "ID", (New CSAASDB).ConnectionString, True)
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        ' Uses the default connection string, like the constructor.
        GetNewInstance = New CSAASConnectionCustomErrorGroupItem
    End Function

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        ' The second string in each call must match a property name above exactly, or the base
        ' cannot pair the column with its property.
        AddFieldPropertyMap("fk_errorgroup_id", "FKConnectionCustomErrorGroupID", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("ado_err_num", "ADOErrNumber", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("native_err_num", "NativeErrNumber", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("sqlstate_code", "SQLStateCode", FENVELIN.CData.SQLFormatEnum.sqlString)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
    End Function
End Class
