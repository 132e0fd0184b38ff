Imports System.Configuration

''' <summary>
''' Settings of the report server and the SAAS site. Built with "" they are read from the
''' program's configuration file (appSettings), with "INI:file" from the [Configuration] section
''' of that INI file. "SVD:file" names a repository file; any other text is the repository
''' connection string itself, and the other settings still come from the configuration file.
''' </summary>
Public Class CConfiguration

	Private mstrINIFile As String = ""
	Private mstrSVDConnectionString As String

	Public Sub New(Optional ByVal ConnectionString As String = "")
		If ConnectionString.StartsWith("INI:") Then
			mstrINIFile = Mid(ConnectionString, 5)
			mstrSVDConnectionString = Setting("SVDConnectionString")
		ElseIf ConnectionString.StartsWith("SVD:") Then
			mstrSVDConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Mid(ConnectionString, 5)
		ElseIf ConnectionString = "" Then
			mstrSVDConnectionString = Setting("SVDConnectionString")
		Else
			mstrSVDConnectionString = ConnectionString
		End If
	End Sub

	Private Function Setting(ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
		Dim strValue As String
		If mstrINIFile <> "" Then
			strValue = GetINIString("Configuration", Name, mstrINIFile)
		Else
			strValue = ConfigurationManager.AppSettings(Name)
		End If
		Return IIf(strValue = "", DefaultValue, strValue)
	End Function

	Public ReadOnly Property SVDConnectionString() As String
		Get
			Return mstrSVDConnectionString
		End Get
	End Property

	Public ReadOnly Property UsingSQLServer() As Boolean
		Get
			Return CBool(Setting("SQLServer", "False"))
		End Get
	End Property

	''' <summary>
	''' With SecureMode on, report folders and reports are trimmed to what the user may use.
	''' </summary>
	Public ReadOnly Property SecureMode() As Boolean
		Get
			Return CBool(Setting("SecureMode", "False"))
		End Get
	End Property

	''' <summary>
	''' Minutes between refreshes of the request status pages.
	''' </summary>
	Public ReadOnly Property ASPRefresh() As Int32
		Get
			Return CInt(Setting("ASPRefresh", "1"))
		End Get
	End Property

	Public ReadOnly Property DeleteDeliveredFile() As Boolean
		Get
			Return CBool(Setting("DeleteDeliveredFile", "False"))
		End Get
	End Property

	Public ReadOnly Property UploadDataFolder() As String
		Get
			Return Setting("UploadDataFolder", System.IO.Path.GetTempPath)
		End Get
	End Property

	''' <summary>
	''' 0 sets no limit.
	''' </summary>
	Public Function SAASMaxQueryRowsAllowed() As Long
		Return CLng(Setting("SAASMaxQueryRowsAllowed", "0"))
	End Function

	''' <summary>
	''' The output formats a report may be run to (eSupportedOutputFormats), parallel to
	''' SupportedFileFormatDesc, which gives their names without the e: XLS, HTM, ...
	''' </summary>
	Public ReadOnly Property SupportedFileFormatID() As Object
		Get
			Return CType([Enum].GetValues(GetType(ALSchedule.eSupportedOutputFormats)), Integer())
		End Get
	End Property

	Public ReadOnly Property SupportedFileFormatDesc() As Object
		Get
			Return Array.ConvertAll([Enum].GetNames(GetType(ALSchedule.eSupportedOutputFormats)), Function(n) Mid(n, 2))
		End Get
	End Property

End Class
