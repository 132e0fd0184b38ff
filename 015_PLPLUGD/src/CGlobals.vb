' Maps numeric error codes onto error categories and builds, on request, descriptor objects for
' the application's modules. Each descriptor carries an ID, name, type tag, base error number and
' collections of errors, messages, yes/no questions and labels. Each module property calls
' GetModule with a fixed ID, and GetModule creates a fresh CModule, fills it through a Select Case
' on that ID and returns it, so repeated reads give separate instances. AXLentAdmin is the
' exception: it caches its security module in sobjModule and enriches it once through the Build
' routines, which work on the shared oModule field. The Is...Error functions test a code against
' inclusive floor and ceiling pairs.
Partial Class CGlobals

	' Error Constants
	Const CANCEL_NOT_ERROR As Short = -1

	' User error ceilings and floors
	Const USER_ERROR_FLOOR As Integer = -1147221503
	''' <summary>
	''' Inclusive bounds for IsUSerError; the ceiling lies 999,999 above the floor, so the range
	''' holds 1,000,000 codes. The module offsets from CommonExtensions to CLogging, and the whole
	''' security and SQL execution ranges, fall inside it, so codes in those also test true as user
	''' errors.
	''' </summary>
	Const USER_ERROR_CEILING As Integer = -1146221504

	' Security error ceilings and floors
	Const SECURITY_ERROR_FLOOR As Integer = -1147120504
	''' <summary>
	''' Inclusive bounds for IsSecurityError, ten codes wide. The security module takes the floor as
	''' its ErrOffset, so only its offsets +0 to +9 pass that test; for example ACCESS_DENIED_FCE at
	''' floor + 2 is -1147120502.
	''' </summary>
	Const SECURITY_ERROR_CEILING As Integer = -1147120495

	' Execution error ceilings and floors
	Const SQL_EXEC_ERROR_FLOOR As Integer = -1147121364
	''' <summary>
	''' Inclusive bounds for IsSQLExecError, eleven codes from -1147121364 to -1147121354; no module
	''' built in GetModule takes its offset from this range.
	''' </summary>
	Const SQL_EXEC_ERROR_CEILING As Integer = -1147121354

	' Module constants
	Const MOD_ID_VB As Integer = 0
	Const MOD_ID_M_COMMONEXTENSIONS As Integer = 1
	Const MOD_ID_M_COMMONEXTENSIONSII As Integer = 2
	Const MOD_ID_M_COMMONEXTENSIONSIII As Integer = 3
	Const MOD_ID_C_CONTROL As Integer = 4
	Const MOD_ID_C_DATA As Integer = 5
	Const MOD_ID_C_LOGGING As Integer = 6
	''' <summary>
	''' MOD_ID_C_TEMPLATE has no Case in GetModule, so CTemplate returns a module with only its ID
	''' and four empty collections.
	''' </summary>
	Const MOD_ID_C_TEMPLATE As Integer = 8
	Const MOD_ID_SECURITY As Long = 13
	Const MOD_ID_PL_GENERIC As Integer = 14

    ''' <summary>
    ''' Module under construction, shared across calls: GetModule overwrites it each time, so after
    ''' any module property is read it refers to the object that read returned.
    ''' </summary>
    Dim oModule As CModule
	''' <summary>
	''' Backing store for Logger; nothing else in this class reads it.
	''' </summary>
	Private moLogging As CLogging
	''' <summary>
	''' Cache for AXLentAdmin; Nothing until that property is first read, then the same security
	''' module for every later read.
	''' </summary>
	Private sobjModule As CModule

    ''' <summary>
    ''' True when ErrNum lies between USER_ERROR_FLOOR and USER_ERROR_CEILING inclusive; for example
    ''' the CData CONNECT_FAIL code, -1147181504 + 2 = -1147181502, passes.
    ''' </summary>
    Public Function IsUSerError(ByVal ErrNum As Integer) As Boolean

        If ErrNum >= USER_ERROR_FLOOR And ErrNum <= USER_ERROR_CEILING Then
            IsUSerError = True
        Else
            IsUSerError = False
        End If

    End Function

    ''' <summary>
    ''' Same inclusive test over the ten security codes; VB's And evaluates both comparisons, which
    ''' does no harm here because neither has side effects.
    ''' </summary>
    Public Function IsSecurityError(ByVal ErrNum As Integer) As Boolean

        If ErrNum >= SECURITY_ERROR_FLOOR And ErrNum <= SECURITY_ERROR_CEILING Then
            IsSecurityError = True
        Else
            IsSecurityError = False
        End If

    End Function

    ''' <summary>
    ''' Same inclusive test over the SQL execution range.
    ''' </summary>
    Public Function IsSQLExecError(ByVal ErrNum As Integer) As Boolean

        If ErrNum >= SQL_EXEC_ERROR_FLOOR And ErrNum <= SQL_EXEC_ERROR_CEILING Then
            IsSQLExecError = True
        Else
            IsSQLExecError = False
        End If

    End Function


	''' <summary>
	''' Plain get and set over moLogging with no checks; it holds Nothing until a caller assigns a
	''' logger.
	''' </summary>
	Public Property Logger() As CLogging
		Get
			Logger = moLogging
		End Get
		Set(Value As CLogging)
			moLogging = Value
		End Set
	End Property

	''' <summary>
	''' Each read-only module property calls GetModule anew, so two reads return different CModule
	''' objects and additions made to one are not seen through the other.
	''' </summary>
	Public ReadOnly Property CommonExtensions() As CModule
		Get
			CommonExtensions = GetModule(MOD_ID_M_COMMONEXTENSIONS)
		End Get
	End Property

	Public ReadOnly Property CommonExtensionsII() As CModule
		Get
			CommonExtensionsII = GetModule(MOD_ID_M_COMMONEXTENSIONSII)
		End Get
	End Property

	Public ReadOnly Property CommonExtensionsIII() As CModule
		Get
			CommonExtensionsIII = GetModule(MOD_ID_M_COMMONEXTENSIONSIII)
		End Get
	End Property

	Public ReadOnly Property VB() As CModule
		Get
			VB = GetModule(MOD_ID_VB)
		End Get
	End Property

	Public ReadOnly Property CData() As CModule
		Get
			CData = GetModule(MOD_ID_C_DATA)
		End Get
	End Property

	Public ReadOnly Property CControl() As CModule
		Get
			CControl = GetModule(MOD_ID_C_CONTROL)
		End Get
	End Property

	Public ReadOnly Property CTemplate() As CModule
		Get
			CTemplate = GetModule(MOD_ID_C_TEMPLATE)
		End Get
	End Property
	Public ReadOnly Property AXLentAdmin() As CModule
		Get
			' The security module, with the application's messages, questions, errors and labels
			' filed on it; built once and kept. The Build routines fill oModule, the module
			' under construction.
			If sobjModule Is Nothing Then
				' GetModule leaves oModule pointing at this same object, so the Build calls that
				' follow add to the cached module. Reading another module property between them
				' would repoint oModule at a different object.
				sobjModule = GetModule(MOD_ID_SECURITY)
				BuildMessageCollection()
				BuildYesNoQuestionsCollection()
				BuildErrorsCollection()
				BuildLablesCollection()
			End If
			' Later reads skip the If and return the cached, already populated instance.
			AXLentAdmin = sobjModule
		End Get
	End Property

	Private ReadOnly Property Get_EXPRESS_PRODUCT_NAME As String
		Get
		End Get
	End Property
	Private ReadOnly Property Get_STANDARD_PRODUCT_NAME As String
		Get
		End Get
	End Property
	Private ReadOnly Property Get_DEMO_PRODUCT_NAME As String
		Get
		End Get
	End Property
	Private ReadOnly Property Get_INTEGRATED_PRODUCT_NAME As String
		Get
		End Get
	End Property
	Private ReadOnly Property Get_INTEGRATED_PRODUCT_NAME_LOW As String
		Get
		End Get
	End Property
	Private ReadOnly Property Get_INTEGRATED_PRODUCT_NAME_HIGH As String
		Get
		End Get
	End Property
	Private ReadOnly Property Get_CALVEFEN_PRODUCT_NAME As String
		Get
		End Get
	End Property
	Private ReadOnly Property Get_EXPRESS_DEMO_COMPILE_USAGE_DATE As Date
		Get
		End Get
	End Property

    Public ReadOnly Property PLGeneric() As CModule
        Get

            PLGeneric = GetModule(MOD_ID_PL_GENERIC)
        End Get
    End Property
    Public ReadOnly Property PLSecurity() As CModule
        Get
            ' Returns a freshly built security module holding only the entries GetModule adds, not
            ' those the Build routines add to the AXLentAdmin copy.
            PLSecurity = GetModule(MOD_ID_SECURITY)
        End Get
    End Property
	''' <summary>
	''' Builds a new CModule for lngID: four empty collections, then the ID, and for a recognised ID
	''' its Name, TType, ErrOffset and the entries its Case appends. An ID without a Case, such as
	''' MOD_ID_C_TEMPLATE or any unlisted value, keeps its other members at whatever CModule gives
	''' by default.
	''' </summary>
	Private Function GetModule(lngID As Integer) As CModule

		' Stored in the class field rather than a local, which lets the Build routines called from
		' AXLentAdmin reach the result after this function returns.
		oModule = New CModule

		' Basic module variables
		oModule.Errors = New Collection
		' Collections start empty for every ID, so callers can enumerate Messages, YesNoQuestions
		' and Labels even on modules that add nothing to them.
		oModule.Messages = New Collection
		oModule.YesNoQuestions = New Collection
		oModule.Labels = New Collection

		With oModule

			.ID = lngID

			Select Case lngID

				' Errors of unknown origin take vbObjectError, the base for application-defined
				' COM error numbers, as their offset, and no entries are appended.
				Case MOD_ID_VB
					.Name = "Unknown Source"
					.TType = "API"
					.ErrOffset = 0 + vbObjectError

				' Each module numbers its errors upward from ErrOffset + 1; the offsets step by
				' 10,000 from -1147211504 here through CData to CControl.
				Case MOD_ID_M_COMMONEXTENSIONS
					.Name = "modCommonExtensions"
					.TType = "MOD"
					.ErrOffset = -1147211504

				Case MOD_ID_M_COMMONEXTENSIONSII
					.Name = "modCommonExtensionsII"
					.TType = "MOD"
					.ErrOffset = -1147201504

				Case MOD_ID_M_COMMONEXTENSIONSIII
					.Name = "modCommonExtensionsIII"
					.TType = "MOD"
					.ErrOffset = -1147191504

					' Message text carries numbered placeholders %1, %2 and %3 that are not
					' substituted here; NO_FILE is numbered -1147191504 + 1 = -1147191503.
					AppendError(.Errors,
								"NO_FILE",
								.ErrOffset + 1,
								.Name,
								"The file '%1' does not exist.",
								"",
								"")

					AppendError(.Errors,
								"MOVE_FILE",
								.ErrOffset + 2,
								.Name,
								"An error occurred attempting to move the file %1 to %2. " & vbCr & vbLf & "The error returned was : '%3'" & vbCr & vbLf,
								"",
								"")

					AppendError(.Errors,
								"SHELL_ERROR",
								.ErrOffset + 3,
								.Name,
								"Could not display the help file '%1'. The error generated was '%2'. The shell command that generated the error was '%3'. To manually view the file please open the file manually." & vbCr & vbLf,
								"",
								"")

                    AppendError(.Errors,
                                "COULD_NOT_CREATE_DIR",
                                .ErrOffset + 4,
                                .Name,
                                "Could not create the folder: " & vbCr & vbLf & vbCr & vbLf & " %1" & vbCr & vbLf & vbCr & vbLf & "Error Number : %2" & vbCr & vbLf & vbCr & vbLf & "Error Description : %3",
                                "",
                                "")


                    AppendError(.Errors,
                                "MAX_OS_FILE_PATH_EXCEEDED",
                                .ErrOffset + 5,
                                .Name,
                                "The maximum allowed file path length of %1 has been exceeded. Please shorten the file name and path to less than %1 characters.",
                                "",
                                "")

                ' CData errors run from offset + 1 to + 4; for instance TO_MANY_RESULTS is
                ' -1147181504 + 4 = -1147181500.
                Case MOD_ID_C_DATA
					.Name = "CData"
					.TType = "CLS"
					.ErrOffset = -1147181504

					AppendError(.Errors,
								"NO_CONN_STRING",
								.ErrOffset + 1,
								.Name,
								"Must set the connection string before referencing the connection.",
								"",
								"")

					AppendError(.Errors,
								"CONNECT_FAIL",
								.ErrOffset + 2,
								.Name,
								"It was not possible to connect to the database." & vbCr & vbLf & "The error returned was : " & vbCr & vbLf & vbCr & vbLf & "%1" & vbCr & vbLf & vbCr & vbLf & "SQLState = %2" & vbCr & vbLf & vbCr & vbLf & "Please check with the administrator that the connection information configured for this data container is valid. " & vbCr & vbLf & vbCr & vbLf,
								"",
								"")

					AppendError(.Errors,
								"DISCONNECT_FAIL",
								.ErrOffset + 3,
								.Name,
								"It was not possible to connect to the database." & vbCr & vbLf & "The error returned was : " & vbCr & vbLf & vbCr & vbLf & "'%1'" & vbCr & vbLf,
								"",
								"")

					AppendError(.Errors,  ' Function GetDataValue
								"TO_MANY_RESULTS",
								.ErrOffset + 4,
								.Name,
								"The function GetDataValue can only service SQL calls that result in a single return value. Please modify the SQL statement accordingly. The SQL statement supplied was: - " & vbCr & vbLf & "%1",
								"",
								"")

				' CControl defines a single error, NO_INI_FILE, at offset + 1 = -1147171503.
				Case MOD_ID_C_CONTROL
					.Name = "CControl"
					.TType = "CLS"
					.ErrOffset = -1147171504

					AppendError(.Errors,
								"NO_INI_FILE",
								.ErrOffset + 1,
								.Name,
								"The file %1 is missing. This file is required for the application to work.",
								"",
								"")

				' CLogging has no module property in this class, so this Case is reached only by
				' passing MOD_ID_C_LOGGING to the private GetModule from inside the class.
				Case MOD_ID_C_LOGGING
					.Name = "CLogging"
					.TType = "CLS"
					.ErrOffset = -1147151504

					AppendError(.Errors,
								"FILE_NOT_SET",
								.ErrOffset + 1,
								.Name,
								"A log file must be specified before log entries can be written.",
								"",
								"")

				' The security module starts at SECURITY_ERROR_FLOOR and, unlike the other modules
				' here, also fills Labels and YesNoQuestions. AppendLabel and AppendYesNoQuest
				' take the whole module, with the text first and the key second.
				Case MOD_ID_SECURITY
					.Name = "PLSECURE"
					.TType = "CLS"
					.ErrOffset = SECURITY_ERROR_FLOOR
					' Labels
					AppendLabel(oModule,
								"There are no %1 items available for selection.",
								"NO_SELECTION_DATA")
					AppendLabel(oModule,
								"The process that you are trying to terminate is on the Server machine [%1] and cannot be terminated from this machine. Please terminate the process from the machine [%1].",
								"KILL_REQUEST_NOT_LOCAL")
					AppendLabel(oModule,
								"Standard Login",
								"LOGIN_STANDARD")
					AppendLabel(oModule,
								"Integrated OS Login",
								"LOGIN_INTEGRATED")
					AppendLabel(oModule,
								"Workstation Login",
								"LOGIN_WORKSTATION")
					AppendLabel(oModule,
								"Prompt User for Selection",
								"LOGIN_PROMPT_SELECT")

					' Yes/No Questions
					AppendYesNoQuest(oModule,
									 "Are you sure you want to terminate the processes EXCEL.EXE (Task ID - %1) and EVDAVIA.EXE (Task ID - %2) on the machine [%3].",
									 "KILL_REQUEST")

                    AppendError(.Errors,
                                "ACCESS_DENIED_OCE",
                                .ErrOffset + 1,
                                .Name,
                                "Access Denied on Object." & vbCr & vbLf & vbCr & vbLf & "You have not been granted permission to perform the function [%1] on the [%2] of ID [%3] and Name [%4]." & vbCr & vbLf & vbCr & vbLf & "To resolve this please contact your Evdavia Administrator.",
                                "",
                                "")

                    AppendError(.Errors,
                                "ACCESS_DENIED_OCE_SIMPLIFIED_MESSAGE",
                                .ErrOffset + 1,
                                .Name,
                                "%1",
                                "",
                                "")

                    AppendError(.Errors,
                                "ACCESS_DENIED_FCE",
                                .ErrOffset + 2,
                                .Name,
                                "Access Denied on Function." & vbCr & vbLf & vbCr & vbLf & "You have not been granted permission to perform the function [%1] on objects of the type [%2]." & vbCr & vbLf & vbCr & vbLf & "To resolve this please contact your Evdavia Administrator.",
                                "",
                                "")
                    ' Message text comes from the GRES member of the same name rather than from a
                    ' literal.
                    AppendError(.Errors,
                                "NO_ROLE_MEMBERSHIP",
                                .ErrOffset + 3,
                                .Name,
                                [GRES].NO_ROLE_MEMBERSHIP,
                                "",
                                "")
                    AppendError(.Errors,
                                "NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING",
                                .ErrOffset + 3,
                                .Name,
                                [GRES].NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING,
                                "",
                                "")
                    AppendError(.Errors,
                                "LOGIN_NAME_USED",
                                .ErrOffset + 11,
                                .Name,
                                "The specified name for the Login is already in use by Login ID [%1].",
                                "",
                                "")
					AppendError(.Errors,
								"METABSE_NOT_SECURITY_COMPLIANT",
								.ErrOffset + 13,
								.Name,
								"The Evdavia metabase needs to be updated for the Security Manager to function.",
								"",
								"")

					AppendError(.Errors,
								"NO_SECURITY_LIC",
                                .ErrOffset + 14,
								.Name,
								"Your Evdavia installation is not licensed to allow use of the Security Manager. Please contact your VAR to rectify this.",
								"",
								"")


                    AppendError(.Errors,
                                "ALREADY_LOADED",
                                .ErrOffset + 50,
                                .Name,
                                "The Evdavia Connection Manager for Pervasive.SQL is already loaded.",
                                "",
                                "")

					' USER_CANCELLED takes CANCEL_NOT_ERROR (-1) rather than an offset-based
					' number. -1 lies in none of the three ranges, so every Is...Error function
					' returns False for it.
					AppendError(.Errors,
								"USER_CANCELLED",
								CANCEL_NOT_ERROR,
								.Name,
								"User Cancelled Operation",
								"",
								"")

					AppendError(.Errors,
								"NO_WEB_LIC",
                                .ErrOffset + 15,
								.Name,
								"Your Evdavia installation is not licensed to allow use of the Request Server (WEB) components and monitoring tools. Please contact your VAR to rectify this.",
								"",
								"")

					AppendError(.Errors,
								"METABSE_NOT_COMSERVER_COMPLIANT",
                                .ErrOffset + 16,
								.Name,
								"The Evdavia metabase needs to be updated for the Request Server (WEB) components to function.",
								"",
								"")

      ' PLGeneric starts 1000 above SECURITY_ERROR_FLOOR, at -1147119504, so CANT_DELETE is
      ' -1147119503. That is above SECURITY_ERROR_CEILING, so IsSecurityError returns False for
      ' it, though the code lies within the user range.
      Case MOD_ID_PL_GENERIC
          .Name = "PLGeneric"
          .TType = "BAS"
          .ErrOffset = SECURITY_ERROR_FLOOR + 1000
          AppendError(.Errors,
                   "CANT_DELETE",
                   .ErrOffset + 1,
                   .Name,
                   "Objects of type [%1] cannot be deleted.",
                   "",
                   "")
			End Select

		End With
		' The same object stays in oModule after return until the next GetModule call replaces it.
		GetModule = oModule

	End Function


End Class
