' Holds one row of the saas_connection_info_visualdescs table: a title for a connection-info
' record (FKConnectionInfoId) and, for each of the Svr, Cat, UID and Pswd inputs, an alias, a help
' text, a default value and a hide flag. Every property only reads or writes its backing field.
' SetFieldPropertyMappings registers each property against a column for the CDataEntity base, and
' the constructor names the table, the key column and the connection string. The entity declares
' no children, no foreign objects and no master relation.
Option Strict Off
Option Explicit On 

Imports FENVELIN

''' <summary>
''' The attribute supplies the label this entity carries for its ALGUIEditableDataEntity
''' registration.
''' </summary>
<ALGUIEditableDataEntity("Connection Info Visual Description")> _
Public Class CSAASConnectionInfoVisualDesc
	Inherits CDataEntity

	'local copy
	Private mlngFKConnectionInfoId As Long
	''' <summary>
	''' The string fields repeat one pattern per prefix (Svr, Cat, UID, Pswd): an alias, a help text
	''' and a default, followed by one Boolean hide flag per prefix.
	''' </summary>
	Private mstrTitleDescription As String
	Private mstrSvrAlias As String
	Private mstrCatAlias As String
	Private mstrUIDAlias As String
	Private mstrPswdAlias As String
	Private mstrSvrHelp As String
	Private mstrCatHelp As String
	Private mstrUIDHelp As String
	Private mstrPswdHelp As String
	Private mstrSvrDefault As String
	Private mstrCatDefault As String
	Private mstrUIDDefault As String
	Private mstrPswdDefault As String
	Private mblnHideSvr As Boolean
	Private mblnHideCat As Boolean
	Private mblnHideUID As Boolean
	Private mblnHidePswd As Boolean

	''' <summary>
	''' This is the key of the connection-info row the description belongs to. It is the only column
	''' here mapped with the number format.
	''' </summary>
	Public Property FKConnectionInfoId() As Long
		Get
			FKConnectionInfoId = mlngFKConnectionInfoId
		End Get
		Set(ByVal Value As Long)
			mlngFKConnectionInfoId = Value
		End Set
	End Property
	Public Property TitleDescription() As String
		Get
			TitleDescription = mstrTitleDescription
		End Get
		Set(ByVal Value As String)
			mstrTitleDescription = Value
		End Set
	End Property
	Public Property SvrAlias() As String
		Get
			SvrAlias = mstrSvrAlias
		End Get
		Set(ByVal Value As String)
			mstrSvrAlias = Value
		End Set
	End Property
	Public Property CatAlias() As String
		Get
			CatAlias = mstrCatAlias
		End Get
		Set(ByVal Value As String)
			mstrCatAlias = Value
		End Set
	End Property
	Public Property UIDAlias() As String
		Get
			UIDAlias = mstrUIDAlias
		End Get
		Set(ByVal Value As String)
			mstrUIDAlias = Value
		End Set
	End Property
 	Public Property PswdAlias() As String
		Get
			PswdAlias = mstrPswdAlias
		End Get
		Set(ByVal Value As String)
			mstrPswdAlias = Value
		End Set
	End Property
	Public Property SvrHelp() As String
		Get
			SvrHelp = mstrSvrHelp
		End Get
		Set(ByVal Value As String)
			mstrSvrHelp = Value
		End Set
	End Property
	Public Property CatHelp() As String
		Get
			CatHelp = mstrCatHelp
		End Get
		Set(ByVal Value As String)
			mstrCatHelp = Value
		End Set
	End Property
	Public Property UIDHelp() As String
		Get
			UIDHelp = mstrUIDHelp
		End Get
		Set(ByVal Value As String)
			mstrUIDHelp = Value
		End Set
	End Property
 	Public Property PswdHelp() As String
		Get
			PswdHelp = mstrPswdHelp
		End Get
		Set(ByVal Value As String)
			mstrPswdHelp = Value
		End Set
	End Property
	''' <summary>
	''' Defaults are kept per prefix as plain strings, the Pswd one included. They are mapped the
	''' same way as the other text columns.
	''' </summary>
	Public Property SvrDefault() As String
		Get
			SvrDefault = mstrSvrDefault
		End Get
		Set(ByVal Value As String)
			mstrSvrDefault = Value
		End Set
	End Property
	Public Property CatDefault() As String
		Get
			CatDefault = mstrCatDefault
		End Get
		Set(ByVal Value As String)
			mstrCatDefault = Value
		End Set
	End Property
	Public Property UIDDefault() As String
		Get
			UIDDefault = mstrUIDDefault
		End Get
		Set(ByVal Value As String)
			mstrUIDDefault = Value
		End Set
	End Property
 	Public Property PswdDefault() As String
		Get
			PswdDefault = mstrPswdDefault
		End Get
		Set(ByVal Value As String)
			mstrPswdDefault = Value
		End Set
	End Property
	Public Property HideSvr() As Boolean
		Get
			HideSvr = mblnHideSvr
		End Get
		Set(ByVal Value As Boolean)
			mblnHideSvr = Value
		End Set
	End Property
	Public Property HideCat() As Boolean
		Get
			HideCat = mblnHideCat
		End Get
		Set(ByVal Value As Boolean)
			mblnHideCat = Value
		End Set
	End Property
	Public Property HideUID() As Boolean
		Get
			HideUID = mblnHideUID
		End Get
		Set(ByVal Value As Boolean)
			mblnHideUID = Value
		End Set
	End Property
	Public Property HidePswd() As Boolean
		Get
			HidePswd = mblnHidePswd
		End Get
		Set(ByVal Value As Boolean)
			mblnHidePswd = Value
		End Set
	End Property

	''' <summary>
	''' This override is empty, so any object passed in is ignored rather than rejected.
	''' </summary>
	Public Overrides Sub AddChild(ByVal obj As Object)
		' no children
	End Sub

	''' <summary>
	''' Returns a new, empty entity of this same type for the base class.
	''' </summary>
	Public Overrides Function GetNewInstance() As Object
		Return New CSAASConnectionInfoVisualDesc
	End Function

	Protected Overrides Sub SetChildObjectExposers()
		'No Children to Expose
	End Sub

	''' <summary>
	''' Property names are passed as strings, so renaming a property also means editing its matching
	''' entry here, or the column is no longer tied to it.
	''' </summary>
	Protected Overrides Sub SetFieldPropertyMappings()
		'Establish Property to Field Mappings
		MyBase.AddFieldPropertyMap("fk_connection_info_id", "FKConnectionInfoId", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("titledesc", "TitleDescription", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("svr_alias", "SvrAlias", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("cat_alias", "CatAlias", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("uid_alias", "UIDAlias", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("pswd_alias", "PswdAlias", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("svr_help", "SvrHelp", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("cat_help", "CatHelp", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("uid_help", "UIDHelp", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("pswd_help", "PswdHelp", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("svr_default", "SvrDefault", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("cat_default", "CatDefault", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("uid_default", "UIDDefault", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("pswd_default", "PswdDefault", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("hide_svr", "HideSvr", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("hide_cat", "HideCat", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("hide_uid", "HideUID", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("hide_pswd", "HidePswd", CData.SQLFormatEnum.eSqlString)
	End Sub

	Protected Overrides Sub SetForeignObjectExposers()
		'No foreign objects to be exposed
	End Sub

	''' <summary>
	''' The relation passed in is not stored anywhere, and the function returns Nothing.
	''' </summary>
	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		' add relationship if there is one. Not needed for permitted users.
	End Function

	''' <summary>
	''' Binds the entity to table saas_connection_info_visualdescs, with key column id exposed as
	''' property ID. The connection string is what CSAASDB builds from an empty argument, and the
	''' final True is handed to the base unchanged.
	''' </summary>
	Public Sub New()
		MyBase.New("saas_connection_info_visualdescs", "id", "ID", New CSAASDB("").ConnectionString, True)
	End Sub

End Class
