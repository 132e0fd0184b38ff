' Entity for the "role" table. It holds a role name and several numeric access modes. The generic
' columns extra_1 to extra_5 are given meaningful property names. FENVELIN.CDataEntity performs
' the storage through the map built in SetFieldPropertyMappings. Only the map links a property to
' a column, so the property names can differ from the column names.
Imports System
Imports System.Data.SqlClient


Public Class clsRole
	Inherits FENVELIN.CDataEntity


	Private gStrName As String
	Public Property Name As String
		Get
			Return gStrName
		End Get
		Set(ByVal Value As String)
			gStrName = Value
		End Set
	End Property

	Private gIntAccessMode As Integer
	Public Property AccessMode As Integer
		Get
			Return gIntAccessMode
		End Get
		Set(ByVal Value As Integer)
			gIntAccessMode = Value
		End Set
	End Property

	Private gIntObjectAccessMode As Integer
	Public Property ObjectAccessMode As Integer
		Get
			Return gIntObjectAccessMode
		End Get
		Set(ByVal Value As Integer)
			gIntObjectAccessMode = Value
		End Set
    End Property

    Private gIntAdminAccessMode As Integer
    Public Property AdminAccessMode As Integer
        Get
            Return gIntAdminAccessMode
        End Get
        Set(ByVal Value As Integer)
            gIntAdminAccessMode = Value
        End Set
    End Property

    Private gIntAdminObjectAccessMode As Integer
    Public Property AdminObjectAccessMode As Integer
        Get
            Return gIntAdminObjectAccessMode
        End Get
        Set(ByVal Value As Integer)
            gIntAdminObjectAccessMode = Value
        End Set
    End Property

    Private gIntExtra1 As Integer
    Public Property Extra1 As Integer
        Get
            Return gIntExtra1
        End Get
        Set(ByVal Value As Integer)
            gIntExtra1 = Value
        End Set
    End Property

    ''' <summary>
    ''' OlapManagerAccess and ETLManagerAccess are Long values, unlike the Integer access modes
    ''' above them.
    ''' </summary>
    Private mlngOlapManagerAccess As Long
    Public Property OlapManagerAccess() As Long
        Get
            Return mlngOlapManagerAccess
        End Get
        Set(ByVal value As Long)
            mlngOlapManagerAccess = value
        End Set
    End Property

    Private mlngETLManagerAccess As Long
    Public Property ETLManagerAccess() As Long
        Get
            Return mlngETLManagerAccess
        End Get
        Set(ByVal value As Long)
            mlngETLManagerAccess = value
        End Set
    End Property

    ''' <summary>
    ''' DCSRole and UsersCanEdit are Boolean properties, but their columns are mapped as cNumeric
    ''' below.
    ''' </summary>
    Private mblnDCSRole As Boolean
    Public Property DCSRole() As Boolean
        Get
            Return mblnDCSRole
        End Get
        Set(ByVal value As Boolean)
            mblnDCSRole = value
        End Set
    End Property

    Private mblnUsersCanEdit As Boolean
    Public Property UsersCanEdit() As Boolean
        Get
            Return mblnUsersCanEdit
        End Get
        Set(ByVal value As Boolean)
            mblnUsersCanEdit = value
        End Set
    End Property

	''' <summary>
	''' Table "role", with key column id exposed as Id.
	''' </summary>
	Public Sub New(ByVal ConnectionString As String)
		MyBase.New("role", "id", "Id", ConnectionString, True)
	End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)

	End Sub

	Protected Overrides Sub SetChildObjectExposers()
		' No children
	End Sub

	Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.cString)
        AddFieldPropertyMap("access_mode", "AccessMode", FENVELIN.CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("object_access_mode", "ObjectAccessMode", FENVELIN.CData.SQLFormatEnum.cNumeric)
        ' The column names carry the admint_ prefix shown here, while the properties are called
        ' AdminAccessMode and AdminObjectAccessMode.
        AddFieldPropertyMap("admint_access_mode", "AdminAccessMode", FENVELIN.CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("admint_object_access_mode", "AdminObjectAccessMode", FENVELIN.CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("extra_1", "Extra1", FENVELIN.CData.SQLFormatEnum.cNumeric)
        ' The extra_2 to extra_5 columns hold the OLAP manager and ETL manager access values and
        ' the two Boolean flags. The columns are the stored meaning, and only these lines name
        ' them.
        AddFieldPropertyMap("extra_2", "OlapManagerAccess", FENVELIN.CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("extra_3", "ETLManagerAccess", FENVELIN.CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("extra_4", "DCSRole", FENVELIN.CData.SQLFormatEnum.cNumeric)
        AddFieldPropertyMap("extra_5", "UsersCanEdit", FENVELIN.CData.SQLFormatEnum.cNumeric)
	End Sub

	Protected Overrides Sub SetForeignObjectExposers()
		' No foreign objects
	End Sub

	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		Return Nothing
	End Function

    ''' <summary>
    ''' A new empty role on the same connection string.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New clsRole(ConnectionString)
    End Function
End Class
