' Entity for the "role_assign" table. Each row records a name, a role id and an accesor id.
' FENVELIN.CDataEntity does the data access using the mapping below. The empty overrides declare
' that there are no related objects.
Imports System
Imports System.Data.SqlClient


Public Class clsRoleAssign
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

	Private gIntRoleId As Integer
	Public Property RoleId As Integer
		Get
			Return gIntRoleId
		End Get
		Set(ByVal Value As Integer)
			gIntRoleId = Value
		End Set
	End Property

	Private gIntAccesorId As Integer
	Public Property AccesorId As Integer
		Get
			Return gIntAccesorId
		End Get
		Set(ByVal Value As Integer)
			gIntAccesorId = Value
		End Set
	End Property

	Public Sub New(ByVal ConnectionString As String)
		' Table "role_assign", with key column id exposed as Id.
		MyBase.New("role_assign", "id", "Id", ConnectionString, True)
	End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)

	End Sub

	Protected Overrides Sub SetChildObjectExposers()
		' No children
	End Sub

	''' <summary>
	''' The accesor_id column matches the AccesorId property as it is spelled. Both strings must
	''' change together.
	''' </summary>
	Protected Overrides Sub SetFieldPropertyMappings()
		AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.cString)
		AddFieldPropertyMap("role_id", "RoleId", FENVELIN.CData.SQLFormatEnum.cNumeric)
		AddFieldPropertyMap("accesor_id", "AccesorId", FENVELIN.CData.SQLFormatEnum.cNumeric)
	End Sub

	Protected Overrides Sub SetForeignObjectExposers()
		' No foreign objects
	End Sub

	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		Return Nothing
	End Function

    Public Overrides Function GetNewInstance() As Object
        Return New clsRoleAssign(ConnectionString)
    End Function
End Class
