''' <summary>
''' Maps a row of the tenant_access table, keyed by id, that holds a tenant id, an object id, an
''' object type id and a DenyAccess value, all Longs. SetFieldPropertyMappings ties each one to its
''' column with SQL_INTEGER format. The other overrides add nothing, and GetNewInstance returns an
''' empty entity on the same connection.
''' </summary>
Public Class ALTenantAccess
	Inherits FENVELIN.CDataEntity

	Private mlngTenantId As Long
	Private mlngObjectId As Long
	Private mlngObjectTypeId As Long
	Private mlngDenyAccess As Long
	Private mstrName As String = ""

	Public Property TenantId() As Long
		Get
			Return mlngTenantId
		End Get
		Set(ByVal Value As Long)
			mlngTenantId = Value
		End Set
	End Property

	Public Property ObjectId() As Long
		Get
			Return mlngObjectId
		End Get
		Set(ByVal Value As Long)
			mlngObjectId = Value
		End Set
	End Property

	Public Property ObjectTypeId() As Long
		Get
			Return mlngObjectTypeId
		End Get
		Set(ByVal Value As Long)
			mlngObjectTypeId = Value
		End Set
	End Property

	''' <summary>
	''' DenyAccess is a Long, not a Boolean, so any integer the column holds passes through
	''' unchanged; nothing here restricts it to 0 or 1.
	''' </summary>
	Public Property DenyAccess() As Long
		Get
			Return mlngDenyAccess
		End Get
		Set(ByVal Value As Long)
			mlngDenyAccess = Value
		End Set
	End Property

	'******************************************************************
	' ALTenantAccess
	'******************************************************************
	Public Overrides Sub AddChild(ByVal obj As Object)
		'BLANK
	End Sub

	'******************************************************************
	' GetNewInstance
	'******************************************************************
	Public Overrides Function GetNewInstance() As Object
		' The new instance gets only the connection string, so all four Long properties start at
		' 0.
		Return New ALTenantAccess(Me.ConnectionString)
	End Function

	'******************************************************************
	' SetChildObjectExposers
	'******************************************************************
	Protected Overrides Sub SetChildObjectExposers()
		'BLANK
	End Sub

	'******************************************************************
	' SetFieldPropertyMappings
	' set the db field to property mapping here
	'******************************************************************
	Protected Overrides Sub SetFieldPropertyMappings()
		' Each column name must match tenant_access, and each second argument must be one of the
		' four property names above; SQL_INTEGER fits the Long fields.
		Me.AddFieldPropertyMap("tenant_id", "TenantId", FENVELIN.CData.SQLFormatEnum.SQL_INTEGER)
		Me.AddFieldPropertyMap("object_id", "ObjectId", FENVELIN.CData.SQLFormatEnum.SQL_INTEGER)
		Me.AddFieldPropertyMap("object_type_id", "ObjectTypeId", FENVELIN.CData.SQLFormatEnum.SQL_INTEGER)
		Me.AddFieldPropertyMap("deny_access", "DenyAccess", FENVELIN.CData.SQLFormatEnum.SQL_INTEGER)
	End Sub

	'******************************************************************
	' SetForeignObjectExposers
	'******************************************************************
	Protected Overrides Sub SetForeignObjectExposers()
		'BLANK
	End Sub

	'******************************************************************
	' SetMasterRelationShip
	'******************************************************************
	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		'BLANK
	End Function


	Public Sub New(ByVal ConnectionString As String)
		' Table tenant_access, key column id, key property Id.
		MyBase.New("tenant_access", "id", "Id", ConnectionString, True)

	End Sub

End Class
