' Maps one row of the saas_errlog table onto a CDataEntity. The private fields hold a single error
' record: login, number, description, source, report, trace, version and a stamp. The properties
' expose those fields, and SetFieldPropertyMappings ties seven of them to columns. Loading and
' saving go through the base class, using the table, key and connection string given in the
' constructor. The child and foreign-object hooks are left empty, so this entity carries no
' related objects.
Imports FENVELIN

Public Class CSAASErrorLog
    Inherits CDataEntity

    ''' <summary>
    ''' Backs Login, which SetFieldPropertyMappings ties to the numeric column Login_id.
    ''' </summary>
    Private mlngLogin As Long
    Private mlngErrorNo As Long
    Private mstrErrDesc As String
    Private mstrErrSource As String
    Private mstrErrReport As String
    Private mstrErrTrace As String
    Private mstrErrVersion As String
    ''' <summary>
    ''' Backs dtStamp. dtStamp is not among the mapped properties below, so only a caller sets it.
    ''' </summary>
    Private mdtStamp As Date

    Public Property Login() As Long
        Get
            Return mlngLogin
        End Get
        Set(ByVal Value As Long)
            mlngLogin = Value
        End Set
    End Property
    Public Property ErrorNumber() As Long
        Get
            Return mlngErrorNo
        End Get
        Set(ByVal Value As Long)
            mlngErrorNo = Value
        End Set
    End Property
    Public Property ErrorDesc() As String
        Get
            Return mstrErrDesc
        End Get
        Set(ByVal Value As String)
            mstrErrDesc = Value
        End Set
    End Property
    Public Property ErrorSource() As String
        Get
            Return mstrErrSource
        End Get
        Set(ByVal Value As String)
            mstrErrSource = Value
        End Set
    End Property
    Public Property ErrorReport() As String
        Get
            Return mstrErrReport
        End Get
        Set(ByVal Value As String)
            mstrErrReport = Value
        End Set
    End Property
    Public Property ErrorTrace() As String
        Get
            Return mstrErrTrace
        End Get
        Set(ByVal Value As String)
            mstrErrTrace = Value
        End Set
    End Property
    Public Property ErrorVersion() As String
        Get
            Return mstrErrVersion
        End Get
        Set(ByVal Value As String)
            mstrErrVersion = Value
        End Set
    End Property
    Public Property dtStamp() As Date
        Get
            Return mdtStamp
        End Get
        Set(ByVal Value As Date)
            mdtStamp = Value
        End Set
    End Property

    ''' <summary>
    ''' Each call pairs a column name with a property name and a SQL format. The property names are
    ''' passed as plain strings, so renaming a property above without changing its string here
    ''' breaks the link.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("Login_id", "Login", CData.SQLFormatEnum.eNumeric)
        MyBase.AddFieldPropertyMap("Err_Num", "ErrorNumber", CData.SQLFormatEnum.eNumeric)
        MyBase.AddFieldPropertyMap("Err_Desc", "ErrorDesc", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("Err_Src", "ErrorSource", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("Err_Rep", "ErrorReport", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("Err_Trac", "ErrorTrace", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("Err_Ver", "ErrorVersion", CData.SQLFormatEnum.eString)
    End Sub

    Public Sub New()
        ' Binds the entity to saas_errlog, with key column id exposed as property ID. The
        ' connection string comes from a new CSAASDB.
        MyBase.New("saas_errlog", "id", "ID", New CSAASDB().ConnectionString, True)
    End Sub

    ''' <summary>
    ''' Returns a blank CSAASErrorLog built with the default CSAASDB connection, the same way any
    ''' other new instance is built.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New CSAASErrorLog
    End Function

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        'nothing on foreign objects
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        'nothing on child objects
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
        'cant add any child to this object
    End Sub
End Class
