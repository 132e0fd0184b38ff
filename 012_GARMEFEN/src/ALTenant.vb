''' <summary>
''' Maps one row of the tenant table, keyed by column id, to an entity with Code, Name and
''' IntegratedAppIdentifier through the FENVELIN CDataEntity base. SetFieldPropertyMappings pairs
''' each column with its property and the SQL string format. The other overrides add nothing, and
''' GetNewInstance builds a fresh entity bound to the same connection string.
''' </summary>
Public Class ALTenant
	Inherits FENVELIN.CDataEntity

	Private mstrCode As String
	Private mstrName As String = ""
	Private mstrIntegratedAppIdentifier As String

	Public Property Code() As String
		Get
			Return mstrCode
		End Get
		Set(ByVal Value As String)
			mstrCode = Value
		End Set
	End Property

	Public Property Name() As String
		Get
			Return mstrName
		End Get
		Set(ByVal Value As String)
			mstrName = Value
		End Set
	End Property

	Public Property IntegratedAppIdentifier() As String
		Get
			Return mstrIntegratedAppIdentifier
		End Get
		Set(ByVal Value As String)
			mstrIntegratedAppIdentifier = Value
		End Set
	End Property

	Public ReadOnly Property CodeAndName() As String
		Get
			' VB string + treats a Nothing operand as empty. So Code "T1" with Name "North" gives
			' "T1 - North", and an unset Code with that name gives " - North".
			Return mstrCode + " - " + mstrName
		End Get
	End Property

	'******************************************************************
	' ALTenant
	'******************************************************************
	Public Overrides Sub AddChild(ByVal obj As Object)
		'BLANK
	End Sub

	'******************************************************************
	' GetNewInstance
	'******************************************************************
	Public Overrides Function GetNewInstance() As Object
		' Carries over only the connection string, so the new object has none of this one's
		' property values.
		Return New ALTenant(Me.ConnectionString)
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
		' Each first argument must match a column of the tenant table and each second argument
		' must name a property above. SQL_STRING sets how the value is formatted in SQL.
		Me.AddFieldPropertyMap("code", "Code", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
		Me.AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
		Me.AddFieldPropertyMap("integrated_app_identifier", "IntegratedAppIdentifier", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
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
		' Binds the entity to table tenant, with key column id mapped to a key property Id held by
		' the base.
		MyBase.New("tenant", "id", "Id", ConnectionString, True)

	End Sub

End Class
