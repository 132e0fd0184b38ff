' Maps rows of the groups table onto a CDataEntity. Its properties cover name, type, input mask,
' description, module, system code and two date stamps. Unlike most entities here, the connection
' string can be supplied. GetNewInstance passes this object's own string on, so new instances are
' built from the same string rather than the default. The base class does loading and saving
' through the eight column mappings, and the relation hooks add nothing.
Imports FenveLin
Public Class CSAASGroup
    Inherits CDataEntity

    Enum GroupEntityEnum As Integer
        eReport = 1 'groups.id (E) ; groups.name (VC) type='report' ; ...
    End Enum

    Private mstrName As String
    Private mstrType As String
    Private mstrInputMask As String
    ''' <summary>
    ''' Nullable, so a missing add or modify stamp can be held as Nothing instead of a default date.
    ''' </summary>
    Private mdtAddDateStamp As Nullable(Of Date)
    Private mdtModDateStamp As Nullable(Of Date)
    Private mstrDescription As String
    Private mstrSysModule As String
    Private mstrSystemCode As String

#Region "properties"
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property
    Public Property Type() As String
        Get
            Return mstrType
        End Get
        Set(ByVal Value As String)
            mstrType = Value
        End Set
    End Property
    Public Property InputMask() As String
        Get
            Return mstrInputMask
        End Get
        Set(ByVal Value As String)
            mstrInputMask = Value
        End Set
    End Property
    Public Property AddDateStamp() As Nullable(Of Date)
        Get

        End Get
        Set(ByVal Value As Nullable(Of Date))

        End Set
    End Property
    Public Property ModDateStamp() As Nullable(Of Date)
        Get
            Return mdtModDateStamp
        End Get
        Set(ByVal Value As Nullable(Of Date))
            mdtModDateStamp = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return mstrDescription
        End Get
        Set(ByVal Value As String)
            mstrDescription = Value
        End Set
    End Property
    Public Property SysModule() As String
        Get
            Return mstrSysModule
        End Get
        Set(ByVal Value As String)
            mstrSysModule = Value
        End Set
    End Property
    Public Property SystemCode() As String
        Get
            Return mstrSystemCode
        End Get
        Set(ByVal Value As String)
            mstrSystemCode = Value
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The optional string is handed to CSAASDB. The base receives whatever ConnectionString that
    ''' CSAASDB then reports, not the argument itself.
    ''' </summary>
    Public Sub New(Optional ByVal ConnectionString As String = "")
        MyBase.New("groups", "id", "ID", New CSAASDB(ConnectionString).ConnectionString, True)
    End Sub
#End Region
#Region "Overrides"
    ''' <summary>
    ''' The two stamps use eDate and Nullable(Of Date) properties; all other columns are strings.
    ''' Property names are given as text and must match the declarations above exactly.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("type", "Type", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("input_mask", "InputMask", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("add_dt_stamp", "AddDateStamp", CData.SQLFormatEnum.eDate)
        MyBase.AddFieldPropertyMap("mod_dt_stamp", "ModDateStamp", CData.SQLFormatEnum.eDate)
        MyBase.AddFieldPropertyMap("description", "Description", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("sys_module", "SysModule", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("system_code", "SystemCode", CData.SQLFormatEnum.eString)
    End Sub

    ''' <summary>
    ''' Reuses MyBase.ConnectionString, so a copy made from a group created against a given string
    ''' is built from that same string instead of the default one.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New CSAASGroup(MyBase.ConnectionString)
    End Function

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        'nothing
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        'nothing
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
        'nothing
    End Sub

#End Region
End Class
