' Entity for rows of the "acl" table. Each row carries a name and numeric object, object-type and
' function ids, plus a restrictive flag. FENVELIN.CDataEntity does the reading and writing through
' the column map set up in SetFieldPropertyMappings. The empty overrides state that no child,
' foreign or master objects are linked.
Imports System
Imports System.Data.SqlClient


Public Class clsObjectControlDefinition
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

	Private gIntObjectId As Integer
	Public Property ObjectId As Integer
		Get
			Return gIntObjectId
		End Get
		Set(ByVal Value As Integer)
			gIntObjectId = Value
		End Set
	End Property

	Private gIntObjectTypeId As Integer
	Public Property ObjectTypeId As Integer
		Get
			Return gIntObjectTypeId
		End Get
		Set(ByVal Value As Integer)
			gIntObjectTypeId = Value
		End Set
	End Property

	Private gIntFunctionId As Integer
	Public Property FunctionId As Integer
		Get
			Return gIntFunctionId
		End Get
		Set(ByVal Value As Integer)
			gIntFunctionId = Value
		End Set
	End Property

	Private gIntRestrictive As Integer
	Public Property Restrictive As Integer
		Get
			Return gIntRestrictive
		End Get
		Set(ByVal Value As Integer)
			gIntRestrictive = Value
		End Set
	End Property

	Public Sub New(ByVal ConnectionString As String)
		' Table "acl", with key column id exposed as property Id.
		MyBase.New("acl", "id", "Id", ConnectionString, True)
	End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)

	End Sub

	Protected Overrides Sub SetChildObjectExposers()
		' No children
	End Sub

	''' <summary>
	''' Each column maps to a property by name, with the SQL format used for its value. The property
	''' strings must match the property names exactly.
	''' </summary>
	Protected Overrides Sub SetFieldPropertyMappings()
		AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.cString)
		AddFieldPropertyMap("object_id", "ObjectId", FENVELIN.CData.SQLFormatEnum.cNumeric)
		AddFieldPropertyMap("object_type_id", "ObjectTypeId", FENVELIN.CData.SQLFormatEnum.cNumeric)
		AddFieldPropertyMap("function_id", "FunctionId", FENVELIN.CData.SQLFormatEnum.cNumeric)
		AddFieldPropertyMap("restrictive", "Restrictive", FENVELIN.CData.SQLFormatEnum.cNumeric)
	End Sub

	Protected Overrides Sub SetForeignObjectExposers()
		' No foreign objects
	End Sub

	''' <summary>
	''' Returns Nothing because no master relation exists for this entity.
	''' </summary>
	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		Return Nothing
	End Function

    ''' <summary>
    ''' A new empty instance sharing this entity's connection string.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New clsObjectControlDefinition(ConnectionString)
    End Function
End Class
