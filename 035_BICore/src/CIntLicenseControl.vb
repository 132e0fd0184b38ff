' Holds license-control settings: a flag for using the ERP system database and the names of the
' license and company tables. The constructor fills in defaults through Class_Initialize, and
' callers may then overwrite any of them through the properties.
Option Strict Off
Option Explicit On
Friend Class CIntLicenseControl
	
	'local variable(s) to hold property value(s)
	Private mblnUseERPSystemDatabaseForLicenseControl As Boolean 'local copy
	Private mstrLicenseTableName As String 'local copy
	Private mstrCompanyTableName As String 'local copy
	
	Public Property UseERPSystemDatabaseForLicenseControl() As Boolean
		Get
			UseERPSystemDatabaseForLicenseControl = mblnUseERPSystemDatabaseForLicenseControl
		End Get
		Set(ByVal Value As Boolean)
			mblnUseERPSystemDatabaseForLicenseControl = Value
		End Set
	End Property
	
	
	Public Property LicenseTableName() As String
		Get
			LicenseTableName = mstrLicenseTableName
		End Get
		Set(ByVal Value As String)
			mstrLicenseTableName = Value
		End Set
	End Property
	
	
	Public Property CompanyTableName() As String
		Get
			CompanyTableName = mstrCompanyTableName
		End Get
		Set(ByVal Value As String)
			mstrCompanyTableName = Value
		End Set
	End Property
	
	''' <summary>
	''' Sets the defaults: flag False, tables "license" and "company". The setters store any later
	''' value as given, with no checks.
	''' </summary>
	Private Sub Class_Initialize()
		
		mblnUseERPSystemDatabaseForLicenseControl = False
		mstrLicenseTableName = "license"
		mstrCompanyTableName = "company"
		
	End Sub
	
	Public Sub New()
		MyBase.New()
		' Runs the defaults once per instance, before any property can be read.
		Class_Initialize()
	End Sub
End Class
