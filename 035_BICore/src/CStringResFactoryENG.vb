''' <summary>
''' Maps a category code and an item key to an English display caption. The Item property uses the
''' category code to choose one of six lookup functions. Each function matches the key against its
''' own fixed table of captions. When RunningInIDE returns True, each lookup adds a category tag
''' such as "CON: " to the front of its result, which shows which table supplied a caption. The
''' class keeps no state: the language code setter stores nothing, and the locale property returns a
''' constant.
''' </summary>
Friend Class CStringResFactoryENG
	Implements _IStringResourceFactory

	'=====================
	'String Constructors
	'=====================

	Public Sub New()

	End Sub

	'====================
	'String Manipulation
	'====================

	Private WriteOnly Property _IStringResourceFactory_LangaugeCode() As String Implements _IStringResourceFactory.LangaugeCode
		Set(ByVal Value As String)
			''???No Multi-lingual ability at the moment...
		End Set
	End Property

	''' <summary>
	''' Sends the lookup to the function for ObjectTypeID and returns that function's caption
	''' unchanged. A category code other than the six listed leaves sValue unassigned, so the
	''' property returns Nothing. Example: ObjectTypeID "CON" with ID "SERVER" gives "Server", or
	''' "CON: Server" when RunningInIDE is True.
	''' </summary>
	Private ReadOnly Property _IStringResourceFactory_Item(ByVal ObjectTypeID As String, ByVal ID As String, ByVal MissingDefault As String) As String Implements _IStringResourceFactory.Item

		Get

			Dim sValue As String
			Select Case ObjectTypeID
				Case "CONTYP" : sValue = GetResourceConTyp(ID)
				Case "CON" : sValue = GetResourceCon(ID)
				Case "CON_FUNC" : sValue = GetResourceConFunc(ID)
				Case "CONTAINER" : sValue = GetResourceContainer(ID)
				Case "EXPR" : sValue = GetResourceExpression(ID)
				Case "MAINMENU" : sValue = GetResourceMenu(ID)
			End Select

			Return sValue

		End Get

	End Property

	''' <summary>
	''' Returns True on every call and does not inspect the machine's locale settings.
	''' </summary>
	Private ReadOnly Property _IStringResourceFactory_RunningInSystemLocale() As Boolean Implements _IStringResourceFactory.RunningInSystemLocale
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Looks up captions for connection type fields. A key not in the table leaves sValue as
	''' Nothing.
	''' </summary>
	Private Function GetResourceConTyp(ByVal ID As String) As String

		Dim sValue As String
		Select Case ID
			Case "CONNECTION_TYPE_ID" : sValue = "Connection Type ID"
			Case "CONNECTION_TYPE" : sValue = "Connection Type"
			Case "SQL_STYLE" : sValue = "SQL Style"
			Case "CONNECTION_STRING_FORMAT" : sValue = "Connection String Format"
			Case "DEFAULT_DATE_FORMAT_TO_PASS_TO_DRIVER" : sValue = "Default Date Format (to pass to Driver)"
			Case "DEFAULT_DATE_DELIMITER_TO_PASS_TO_DRIVER" : sValue = "Default Date Delimiter (to pass to Driver)"
			Case "SUPPORTS_ASYNCHRONOUS_EXECUTION" : sValue = "Supports Asynchronous Execution"
			Case "SUPPORTS_LITERAL_COLUMNS" : sValue = "Supports Literal Columns"
			Case "SUPPORTS_DISTINCT_ROW_QUERIES" : sValue = "Supports Distinct Row Queries"
			Case "SUPPORTS_SUB_QUERIES" : sValue = "Supports Sub Queries"
			Case "USE_FIELD_ALIASES_IN_GROUP_BY_CLAUSES" : sValue = "Use Field Aliases in Group By Clauses"
		End Select

		' The & operator treats Nothing as an empty string. So when RunningInIDE is True, an
		' unknown key returns "CONTYP: " instead of Nothing, and a known key such as "SQL_STYLE"
		' returns "CONTYP: SQL Style".
		If RunningInIDE() Then sValue = "CONTYP: " & sValue

		Return sValue

	End Function

	''' <summary>
	''' Looks up captions for connection fields. CONNECTION_TYPE_ID and CONNECTION_TYPE also appear
	''' in the connection type table with the same wording, so both categories give the same caption
	''' for them.
	''' </summary>
	Private Function GetResourceCon(ByVal ID As String) As String

		Dim sValue As String
		Select Case ID
			Case "CONNECTION_ID" : sValue = "Connection ID"
			Case "CONNECTION_TYPE_ID" : sValue = "Connection Type ID"
			Case "CONNECTION_NAME" : sValue = "Connection Name"
			Case "USE_AUTO_CONNECTION_SYSTEM" : sValue = "Use Auto Connection System"
			Case "SERVER" : sValue = "Server"
			Case "CATALOG" : sValue = "Catalog"
			Case "USER_ID" : sValue = "User ID"
			Case "PASSWORD" : sValue = "Password"
			Case "MANAGE_CONNECTION_PICKLISTS" : sValue = "Manage Connection Picklists"
			Case "USE_TIME_WITH_DATES" : sValue = "Use Time with Dates"
			' Each key ending in _-_DISABLED is its own entry. It returns its base caption with "
			' - Disabled" added, so changing the wording of one entry in a pair does not change
			' the other.
			Case "DATE_FORMAT_TO_PASS_TO_DRIVER_-_DISABLED" : sValue = "Date Format (to pass to Driver) - Disabled"
			Case "DATE_TIME_FORMAT_TO_PASS_TO_DRIVER" : sValue = "Date Time Format (to pass to Driver)"
			Case "DATE_FORMAT_TO_PASS_TO_DRIVER" : sValue = "Date Format (to pass to Driver)"
			Case "DATE_TIME_FORMAT_TO_PASS_TO_DRIVER_-_DISABLED" : sValue = "Date Time Format (to pass to Driver) - Disabled"
			Case "DATE/TIME_DELIMITER_TO_PASS_TO_DRIVER" : sValue = "Date/Time Delimiter (to pass to Driver)"
			Case "CONNECTION_TYPE" : sValue = "Connection Type"
			Case "USE_CONNECTION_VARIABLES" : sValue = "Use Connection Variables"
			Case "EXEC_SCRIPT_ON_CONNECT" : sValue = "Exec Script on Connect"
			Case "CONSOLIDATION_CONNECTION" : sValue = "Consolidation Connection"
		End Select

		' Adds the same IDE tag as the other lookups. An unmatched key in IDE mode returns just
		' "CON: ".
		If RunningInIDE() Then sValue = "CON: " & sValue

		Return sValue

	End Function

	''' <summary>
	''' Looks up captions for connection functions. Keys are compared as whole strings, so the dot
	''' in "PVS.SQL_DB_MANAGER" must appear in the ID.
	''' </summary>
	Private Function GetResourceConFunc(ByVal ID As String) As String

		Dim sValue As String
		Select Case ID
			Case "IMPORT_REPORT" : sValue = "Import Report"
			Case "PVS.SQL_DB_MANAGER" : sValue = "PVS.SQL DB Manager"
			Case "CONNECTION_DRIVER_PROPERTIES" : sValue = "Connection Driver Properties"
			Case "QUERY_CONNECTION_DIRECTLY" : sValue = "Query Connection Directly"
			Case "LAUNCH_DATE_DIMENSION_TOOL" : sValue = "Launch Date Dimension Tool"
			Case "WAREHOUSE_TOOLBOX" : sValue = "Warehouse Toolbox"
			Case "DROP_CREATED_VIEWS" : sValue = "Drop Created Views"
		End Select

		If RunningInIDE() Then sValue = "CON_FUNC: " & sValue

		Return sValue

	End Function

	''' <summary>
	''' Looks up captions for container fields. A key not listed returns Nothing, or "CONTAINER: "
	''' in IDE mode.
	''' </summary>
	Private Function GetResourceContainer(ByVal ID As String) As String

		Dim sValue As String
		Select Case ID
			Case "CONTAINER_ID" : sValue = "Container ID"
			Case "PUBLISHED_CONTAINER_NAME" : sValue = "Published Container Name"
			Case "DESCRIPTION" : sValue = "Description"
			Case "CONNECTION_ID" : sValue = "Connection ID"
			Case "SOURCE_CONTAINER_TYPE" : sValue = "Source Container Type"
			Case "GRAPHICAL_JOIN_TOOL" : sValue = "Graphical Join Tool"
			Case "JOIN_SQL" : sValue = "Join SQL"
			Case "SOURCE_CONTAINER_JOIN" : sValue = "Source Container (Join)"
			Case "SOURCE_CONTAINER_VIEW" : sValue = "Source Container (View)"
			Case "SOURCE_CONTAINER_TABLE" : sValue = "Source Container (Table)"
			' In these two keys a space, not an underscore, comes before the last word. A caller
			' must pass that exact form to get a match.
			Case "SOURCE_CONTAINER_STORED PROCEDURE" : sValue = "Source Container (Stored Procedure)"
			Case "SOURCE_CONTAINER_CUBE" : sValue = "Source Container (Cube)"
			Case "SOURCE_CONTAINER_SQL QUERY" : sValue = "Source Container (SQL Query)"
			Case "TIMEOUT_ENQUIRIES_AFTER_SECONDS" : sValue = "Timeout Enquiries After (Seconds)"
			Case "CONTAINER_LICENSED_TO" : sValue = "Container Licensed To"
			Case "CONTAINER_OWNED_BY" : sValue = "Container Owned By"
			Case "CONTAINER_CODE" : sValue = "Container Code"
			Case "SYSTEM_MODULE_CLASSIFICATION" : sValue = "System Module Classification"
			Case "EXECUTE_SCRIPT_ON_USE" : sValue = "Execute Script on Use"
			Case "EXECUTE_WITH_SQL_PLANNER_COMPONENT" : sValue = "Execute with SQL Planner Component"
		End Select

		If RunningInIDE() Then sValue = "CONTAINER: " & sValue

		Return sValue

	End Function

	''' <summary>
	''' Looks up captions for expression fields. Unmatched keys behave as in the other lookups.
	''' </summary>
	Private Function GetResourceExpression(ByVal ID As String) As String

		Dim sValue As String
		Select Case ID
			Case "EXPRESSION_ID" : sValue = "Expression ID"
			Case "EXPRESSION_NAME" : sValue = "Expression Name"
			Case "EXPRESSION_SOURCE" : sValue = "Expression Source"
			Case "EXPRESSION_TYPE" : sValue = "Expression Type"
			Case "ALLOW_VIEWING" : sValue = "Allow Viewing"
			Case "ALLOW_FILTERING" : sValue = "Allow Filtering"
			Case "ALLOW_SORTING" : sValue = "Allow Sorting"
			Case "ALLOW_LOOKUPS" : sValue = "Allow Lookups"
			Case "LOOKUP_TYPE" : sValue = "Lookup Type"
			Case "LOOKUP_SQL_SELECT_STATEMENT" : sValue = "Lookup SQL SELECT Statement"
			Case "LOOKUP_PAIR_SQL_SELECT_STATEMENT" : sValue = "Lookup Pair SQL SELECT Statement"
			Case "LOOKUP_TEXT_FILE" : sValue = "Lookup Text File"
			Case "LOOKUP_COMMA_SEPERATED_LIST" : sValue = "Lookup Comma Seperated List"
			Case "LOOKUP_SQL_SELECT_STATEMENT_MULTISELECT" : sValue = "Lookup SQL SELECT Statement Multiselect"
			Case "LOOKUP_PAIR_SQL_SELECT_STATEMENT_MULTISELECT" : sValue = "Lookup Pair SQL SELECT Statement Multiselect"
			Case "DATA_TYPE" : sValue = "Data Type"
		End Select

		' Tags the result with "EXPR: " when RunningInIDE is True, even if no key matched.
		If RunningInIDE() Then sValue = "EXPR: " & sValue

		Return sValue

	End Function

	''' <summary>
	''' Looks up menu captions. This is the only lookup that changes the key before matching it.
	''' </summary>
	Private Function GetResourceMenu(ByVal ID As String) As String

		' Removes every ampersand so that marked and unmarked forms of an ID find the same entry.
		' Example: "&DELETE" becomes "DELETE", and "&PROPERTIES" becomes "PROPERTIES", which
		' returns "Properties".
		ID = Replace(ID, "&", "")

		Dim sValue As String
		Select Case ID
			' A single dash key returns a single dash as its caption.
			Case "-" : sValue = "-"
			Case "MOVE_NEXT" : sValue = "Move Next"
			Case "MOVE_PREVIOUS" : sValue = "Move Previous"
			Case "ADD" : sValue = "Add"
			' This caption keeps an ampersand in its returned text, even though ampersands were
			' removed from the ID.
			Case "DELETE" : sValue = "&Delete"
			Case "REFRESH" : sValue = "Refresh"
			Case "PROPERTIES" : sValue = "Properties"
			Case "COPY" : sValue = "Copy"
			Case "PASTE" : sValue = "Paste"
			Case "RENAME" : sValue = "Rename"
			Case "MOVE_TO" : sValue = "Move To"
			Case "CHECK/TEST" : sValue = "Check/Test"
			Case "HELP" : sValue = "Help"
			Case "ABOUT" : sValue = "About"
			Case "ABOUT_SOLUTION" : sValue = "About Solution"
			Case "DATA_DICTIONARY" : sValue = "Data Dictionary"
			Case "RUN" : sValue = "Run"
			Case "RUN_SAMPLE" : sValue = "Run Sample"
			Case "CREATE_AND_LINK_TEMPLATE" : sValue = "Create And link Template"
			Case "UN-LINK_TEMPLATE" : sValue = "Un-link Template"
			Case "DESIGN" : sValue = "Design"
			Case "LOCK" : sValue = "Lock"
			Case "UNLOCK" : sValue = "UnLock"
			Case "HISTORY" : sValue = "History"
			Case "CREATE_PR1_FILE" : sValue = "Create PR1 File"
		End Select

		' In IDE mode an unmatched key is reported before tagging. VB treats a Nothing string as
		' equal to "", so an unassigned sValue passes this test.
		If RunningInIDE() Then
			If sValue = "" Then
				' Shows the ID, with its ampersands already removed, in a modal box. Execution
				' waits until the box is closed, and then the result "MENU: " is still returned.
				MsgBox(ID, MsgBoxStyle.OkOnly, "", "", 0)
			End If
			sValue = "MENU: " & sValue
		End If

		Return sValue

	End Function

End Class
