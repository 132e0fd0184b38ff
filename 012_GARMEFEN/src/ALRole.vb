' Represents one row of the role table as a FENVELIN data entity whose key column id is exposed as
' ID. It holds the role's name and its permission and access settings in private fields behind
' plain get/set properties. SetFieldPropertyMappings pairs each database column with a property
' name and an SQL format for the base class. GetNewInstance produces fresh instances bound to the
' same connection string. The child, foreign-object and master-relationship overrides are all
' empty, so a role carries no related objects.
Imports FENVELIN.CData
''' <summary>
''' Created because the FenveLin classes of the same name do not give us the possibility
''' to have  an FENVELIN object...
''' </summary>
''' <remarks></remarks>
Public Class ALRole
    Inherits FENVELIN.CDataEntity
    Private mstrName As String
    Private mlngRmngrPermissionMode As Long
    Private mlngRmngrObjectPermissionMode As Long
    Private mlngAdminPermissionMode As Long
    Private mlngAdminObjectPermissionMode As Long
    Private mlngRoleType As Long
    Private mlngOlapManagerAccess As Long
    Private mlngETLManagerAccess As Long
    Private mblnDCSRole As Boolean

    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    Public Property RmngrPermissionMode() As Long
        Get
            Return mlngRmngrPermissionMode
        End Get
        Set(ByVal Value As Long)
            mlngRmngrPermissionMode = Value
        End Set
    End Property

    Public Property RmngrObjectPermissionMode() As Long
        Get
            Return mlngRmngrObjectPermissionMode
        End Get
        Set(ByVal Value As Long)
            mlngRmngrObjectPermissionMode = Value
        End Set
    End Property

    Public Property AdminPermissionMode() As Long
        Get
            Return mlngAdminPermissionMode
        End Get
        Set(ByVal Value As Long)
            mlngAdminPermissionMode = Value
        End Set
    End Property

    Public Property AdminObjectPermissionMode() As Long
        Get
            Return mlngAdminObjectPermissionMode
        End Get
        Set(ByVal Value As Long)
            mlngAdminObjectPermissionMode = Value
        End Set
    End Property

    Public Property RoleType() As Long
        Get
            Return mlngRoleType
        End Get
        Set(ByVal Value As Long)
            mlngRoleType = Value
        End Set
    End Property

    Public Property OlapManagerAccess() As Long
        Get
            Return mlngOlapManagerAccess
        End Get
        Set(ByVal Value As Long)
            mlngOlapManagerAccess = Value
        End Set
    End Property

    Public Property ETLManagerAccess() As Long
        Get
            Return mlngETLManagerAccess
        End Get
        Set(ByVal Value As Long)
            mlngETLManagerAccess = Value
        End Set
    End Property

    Public Property DCSRole() As Boolean
        Get
            Return mblnDCSRole
        End Get
        Set(ByVal Value As Boolean)
            mblnDCSRole = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty body, so any object offered as a child is ignored.
    ''' </summary>
    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

    ''' <summary>
    ''' Passing the current ConnectionString on means the new instance reads and writes the same
    ''' database as this one.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New ALRole(Me.ConnectionString)
    End Function

    Protected Overrides Sub SetChildObjectExposers()

    End Sub

    ''' <summary>
    ''' Each property is named here as a string that must match a property of this class exactly, so
    ''' renaming a property means changing its string here as well.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", SQLFormatEnum.Text)
        AddFieldPropertyMap("access_mode", "RmngrPermissionMode", SQLFormatEnum.Number)
        AddFieldPropertyMap("object_access_mode", "RmngrObjectPermissionMode", SQLFormatEnum.Number)
        AddFieldPropertyMap("admint_access_mode", "AdminPermissionMode", SQLFormatEnum.Number)
        AddFieldPropertyMap("admint_object_access_mode", "AdminObjectPermissionMode", SQLFormatEnum.Number)
        ' The generic extra_1 to extra_4 columns carry RoleType, OlapManagerAccess,
        ' ETLManagerAccess and DCSRole in that order; DCSRole is a Boolean property but is
        ' registered with the Number format like the others.
        AddFieldPropertyMap("extra_1", "RoleType", SQLFormatEnum.Number)
        AddFieldPropertyMap("extra_2", "OlapManagerAccess", SQLFormatEnum.Number)
        AddFieldPropertyMap("extra_3", "ETLManagerAccess", SQLFormatEnum.Number)
        AddFieldPropertyMap("extra_4", "DCSRole", SQLFormatEnum.Number)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()

    End Sub

    ''' <summary>
    ''' Has no body, so it returns Nothing and keeps no record of the master relation.
    ''' </summary>
    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function

    Public Sub New(ByVal ConnectionString As String)
        ' Binds the entity to table role, key column id and key property ID; the name is set right
        ' after so that it never starts as Nothing.
        MyBase.New("role", "id", "ID", ConnectionString, True)
        mstrName = ""
    End Sub
End Class
