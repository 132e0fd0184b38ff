''' <summary>
''' Maps a row of the tenant_accesors table, keyed by id, that links a tenant id to an accesor id.
''' Both ids are Longs mapped as SQL_INTEGER in SetFieldPropertyMappings. The remaining overrides
''' add nothing, and GetNewInstance returns a new, empty entity on the same connection string.
''' </summary>
Public Class ALTenantAccesor
	Inherits FENVELIN.CDataEntity

	''' <summary>
	''' Both Long ids read 0 until they are set or loaded.
	''' </summary>
	Private mlngTenantId As Long
	Private mlngAccesorId As Long
	Private mstrName As String = ""

	Public Property TenantId() As Long
		Get
			Return mlngTenantId
		End Get
		Set(ByVal Value As Long)
			mlngTenantId = Value
		End Set
	End Property

	Public Property AccesorId() As Long
		Get
			Return mlngAccesorId
		End Get
		Set(ByVal Value As Long)
			mlngAccesorId = Value
		End Set
	End Property

	'******************************************************************
	' ALTenantAccesor
	'******************************************************************
	Public Overrides Sub AddChild(ByVal obj As Object)
		'BLANK
	End Sub

	'******************************************************************
	' GetNewInstance
	'******************************************************************
	Public Overrides Function GetNewInstance() As Object
		' Only the connection string is passed on, so TenantId and AccesorId of the new object
		' start at 0.
		Return New ALTenantAccesor(Me.ConnectionString)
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
		' Each column name must match tenant_accesors exactly, and the second argument names the
		' property above that receives the value.
		Me.AddFieldPropertyMap("tenant_id", "TenantId", FENVELIN.CData.SQLFormatEnum.SQL_INTEGER)
		Me.AddFieldPropertyMap("accesor_id", "AccesorId", FENVELIN.CData.SQLFormatEnum.SQL_INTEGER)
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
		' Table tenant_accesors, key column id, key property Id.
		MyBase.New("tenant_accesors", "id", "Id", ConnectionString, True)

	End Sub

End Class
