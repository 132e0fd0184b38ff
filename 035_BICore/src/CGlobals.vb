' Builds and hands out error-catalogue objects (CModule) for the application's parts, and
' classifies raised error numbers against fixed numeric ranges or named entries in the admin
' catalogue. GetModule is the single factory: each public property passes it a module ID, and it
' returns a new CModule with a name, type tag, error-number base and, for some IDs, keyed errors.
' Only AXLentAdmin keeps its result, in sobjModule, so the admin catalogue is built once until
' ClearCachedResources drops it. The classification functions read error numbers back through that
' cached catalogue, for example Errors("KEY").Number. Option Strict Off lets those Collection
' items, typed Object, be read late bound.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports BICore.Enums
Imports VB = Microsoft.VisualBasic
Partial Friend Class CGlobals


    Private Const CANCEL_NOT_ERROR As Short = -1

    ''' <summary>
    ''' Inclusive bounds. With MODULE_ERR_BASE = -1147221504, the floor is BASE+1 and the ceiling is
    ''' BASE+1,000,000. That span covers every module offset GetModule assigns except the VB one.
    ''' </summary>
    Private Const USER_ERROR_FLOOR As Integer = -1147221503
	Private Const USER_ERROR_CEILING As Integer = -1146221504
    ''' <summary>
    ''' This range is BASE+101000 through BASE+101009, which sits inside the AXLentAdmin block that
    ''' starts at BASE+100000.
    ''' </summary>
    Private Const SECURITY_ERROR_FLOOR As Integer = -1147120504
	Private Const SECURITY_ERROR_CEILING As Integer = -1147120495
	''' <summary>
	''' This range is BASE+100140 through BASE+100150, also inside the AXLentAdmin block.
	''' </summary>
	Private Const SQL_EXEC_ERROR_FLOOR As Integer = -1147121364
	Private Const SQL_EXEC_ERROR_CEILING As Integer = -1147121354

    ''' <summary>
    ''' Each ID selects one Case in GetModule. A value with no matching Case still yields a module,
    ''' but one with only its ID set and empty collections.
    ''' </summary>
    Private Const MOD_ID_VB As Integer = 0
    Private Const MOD_ID_M_COMMONEXTENSIONS As Integer = 1
    Private Const MOD_ID_M_COMMONEXTENSIONSII As Integer = 2
	Private Const MOD_ID_M_COMMONEXTENSIONSIII As Integer = 3
	Private Const MOD_ID_C_CONTROL As Integer = 4
	Private Const MOD_ID_C_DATA As Integer = 5
	Private Const MOD_ID_C_LOGGING As Integer = 6
	Private Const MOD_ID_C_TEMPLATE As Integer = 8
	Private Const MOD_ID_XLENTADMIN As Integer = 10
	Private Const MOD_ID_PL_GENERIC As Integer = 14

    ''' <summary>
    ''' vbObjectError is -2147221504, so this base is -1147221504. Every module offset below is this
    ''' base plus a multiple of 10000, or plus 102000.
    ''' </summary>
    Private Const MODULE_ERR_BASE As Integer = vbObjectError + 1000000000

    ''' <summary>
    ''' Holds the module most recently built by GetModule. Every call replaces it, so it points at
    ''' whichever catalogue was requested last, not at any particular one.
    ''' </summary>
    Private oModule As CModule
    ''' <summary>
    ''' The result is true only when ErrNum lies within both inclusive bounds. For example, CData's
    ''' CONNECT_FAIL is BASE+40002 = -1147181502, which is a user error. Security and SQL-exec
    ''' numbers also fall inside this wider range.
    ''' </summary>
    Public Function IsUSerError(ByVal ErrNum As Integer) As Boolean
        If ErrNum >= USER_ERROR_FLOOR And ErrNum <= USER_ERROR_CEILING Then
            IsUSerError = True
        Else
            IsUSerError = False
        End If
    End Function

    Public Function IsSecurityError(ByVal ErrNum As Integer) As Boolean
        If ErrNum >= SECURITY_ERROR_FLOOR And ErrNum <= SECURITY_ERROR_CEILING Then
            IsSecurityError = True
        Else
            IsSecurityError = False
        End If
    End Function

    Public Function IsSQLExecError(ByVal ErrNum As Integer) As Boolean
        If ErrNum >= SQL_EXEC_ERROR_FLOOR And ErrNum <= SQL_EXEC_ERROR_CEILING Then
            IsSQLExecError = True
        Else
            IsSQLExecError = False
        End If
    End Function

    ''' <summary>
    ''' Reading AXLentAdmin here builds the admin catalogue on first use. That catalogue must
    ''' contain the named key for the comparison to run.
    ''' </summary>
    Public Function IsPVSDBConnectionError(ByVal ErrNum As Integer) As Boolean
        If ErrNum = GLOB.AXLentAdmin.Errors("NO_PERVASIVE_DATABASE_NAME").Number Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The numbers of three named admin errors are put into an array and passed with ErrNum to
    ''' IsIn, and IsIn's result is returned. Each key must exist in the admin catalogue.
    ''' </summary>
    Public Function IsIgnorableError(ByVal ErrNum As Integer) As Boolean
        With GLOB.AXLentAdmin
            If IsIn(New Object() { _
                        .Errors("INTEG_BRIDGE_REQUESTED_ABORT_OP").Number,
                        .Errors("USER_CANCELLED").Number,
                        .Errors("UNIVERSAL_QUERY_ENGINE_USER_CANCELLED").Number
                        }, ErrNum) Then
                Return True
            Else
                Return False
            End If
        End With
    End Function
    ''' <summary>
    ''' When the number matches, this function also records the required table name in the session
    ''' under "DateDimTableRequiredName" before returning True. Callers therefore change session
    ''' state just by testing the error.
    ''' </summary>
    Public Function IsMissingDateDimError(ByVal ErrNum As Int32) As Boolean
        If ErrNum = GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_DOES_NOT_EXIST").Number Then
            Call GSesh.Add("DateDimTableRequiredName", "ixmerix_tbl_date_dimension")
            IsMissingDateDimError = True
        Else
            IsMissingDateDimError = False
        End If
    End Function
    ''' <summary>
    ''' This does the same as IsMissingDateDimError for a second error key, and stores a different
    ''' table name under the same session key. Whichever matching check runs last decides the stored
    ''' name.
    ''' </summary>
    Public Function IsMissingDateDimErrorII(ByVal ErrNum As Int32) As Boolean
        If ErrNum = GLOB.AXLentAdmin.Errors("ALC_DATE_DIM_TABLE_II_DOES_NOT_EXIST").Number Then
            Call GSesh.Add("DateDimTableRequiredName", "ixmerix_date_dim")
            IsMissingDateDimErrorII = True
        Else
            IsMissingDateDimErrorII = False
        End If
    End Function
    Private moLogging As CLogging
    Public Property Logger() As CLogging
        Get
            Logger = Me.moLogging
        End Get
        Set(ByVal val As CLogging)
            moLogging = val
        End Set
    End Property

    ''' <summary>
    ''' Every read calls GetModule again and returns a new CModule, so two reads are never the same
    ''' object. Only AXLentAdmin caches its result.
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

    ''' <summary>
    ''' The VB module's offset is vbObjectError itself and it gets no error entries. Its numbers
    ''' therefore fall outside the user-error range.
    ''' </summary>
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

    Private sobjModule As CModule
    ''' <summary>
    ''' The admin catalogue is costly to build because GetModule fills four collections for it. It
    ''' is kept in sobjModule and reused on every read.
    ''' </summary>
    Public ReadOnly Property AXLentAdmin() As CModule
        Get
            ' The catalogue is built lazily on the first read after startup or after
            ' ClearCachedResources.
            If sobjModule Is Nothing Then
                sobjModule = GetModule(MOD_ID_XLENTADMIN)
            End If

            AXLentAdmin = sobjModule
        End Get
    End Property

    ''' <summary>
    ''' Drops the kept admin module, so its strings are built again in the current language.
    ''' </summary>
    Public Sub ClearCachedResources()
        ' The next AXLentAdmin read runs GetModule again, which re-runs all four Build routines.
        sobjModule = Nothing
    End Sub

    ''' <summary>
    ''' These properties return fixed display strings, built anew on each read.
    ''' </summary>
    Private ReadOnly Property Get_EXPRESS_PRODUCT_NAME() As String
        Get
            Return "Evdavia Express"
        End Get
    End Property

    Private ReadOnly Property Get_STANDARD_PRODUCT_NAME() As String
        Get
            Return "Evdavia Standard Edition"
        End Get
    End Property
    Private ReadOnly Property Get_DEMO_PRODUCT_NAME() As String
        Get
            Return "Evdavia Evaluation"
        End Get
    End Property

    ''' <summary>
    ''' The first branch whose test holds picks the name. The long test joins its flags with Or, not
    ''' OrElse, so every flag and predicate in it is evaluated. If no branch matches, the property
    ''' returns Nothing.
    ''' </summary>
    Private ReadOnly Property Get_INTEGRATED_PRODUCT_NAME() As String
        Get
            If IsCalvefenVisionBIProduct() Then
                Get_INTEGRATED_PRODUCT_NAME = "Calvefen Business Intelligence Centre"
            ElseIf IsVIPBIProduct() Then
                Get_INTEGRATED_PRODUCT_NAME = "VIP Business Intelligence Manager"
            ElseIf gblnPastelLowVer _
                Or gblnPastelHighVer _
                Or IsPastelAuditorBIProduct _
                Or IsPastel2009BIProduct _
                Or IsPastelXpress2009BIProduct _
                Or IsPastelV11BIProduct _
                Or IsPastelXpressV11BIProduct _
                Or ISEvolutionBICProduct Then
                Get_INTEGRATED_PRODUCT_NAME = "Pastel Business Intelligence Centre"
            ElseIf IsEvdaviaWGE() Then
                Get_INTEGRATED_PRODUCT_NAME = "Easy Business Analyser"
            End If
        End Get
    End Property

    ''' <summary>
    ''' This checks the same families as Get_INTEGRATED_PRODUCT_NAME, but tests IsEvdaviaWGE before
    ''' IsVIPBIProduct and adds a final IsAllarixBI branch. When several predicates hold, the chosen
    ''' family can differ from the plain-name property. It returns Nothing when nothing matches.
    ''' </summary>
    Private ReadOnly Property Get_INTEGRATED_PRODUCT_NAME_LOW() As String
        Get
            If IsCalvefenVisionBIProduct() Then
                Get_INTEGRATED_PRODUCT_NAME_LOW = "Calvefen Business Intelligence Centre Standard Edition"
            ElseIf IsEvdaviaWGE() Then
                Get_INTEGRATED_PRODUCT_NAME_LOW = "Easy Business Analyser Standard"
            ElseIf IsVIPBIProduct() Then
                Get_INTEGRATED_PRODUCT_NAME_LOW = "VIP Business Intelligence Manager Standard Edition"
            ElseIf gblnPastelLowVer _
                Or gblnPastelHighVer _
                Or IsPastelAuditorBIProduct _
                Or IsPastel2009BIProduct _
                Or IsPastelXpress2009BIProduct _
                Or IsPastelV11BIProduct _
                Or IsPastelXpressV11BIProduct _
                Or ISEvolutionBICProduct Then
                Get_INTEGRATED_PRODUCT_NAME_LOW = "Pastel Business Intelligence Centre Standard Edition"
            ElseIf IsAllarixBI Then
                Get_INTEGRATED_PRODUCT_NAME_LOW = "Sage Raltaza Intelligence"
            End If
        End Get
    End Property

    ''' <summary>
    ''' This mirrors Get_INTEGRATED_PRODUCT_NAME_LOW branch for branch, with the same order and the
    ''' same Nothing result when no branch matches.
    ''' </summary>
    Private ReadOnly Property Get_INTEGRATED_PRODUCT_NAME_HIGH() As String
        Get

            If IsCalvefenVisionBIProduct() Then
                Get_INTEGRATED_PRODUCT_NAME_HIGH = "Calvefen Business Intelligence Centre Advanced Edition"
            ElseIf IsEvdaviaWGE() Then
                Get_INTEGRATED_PRODUCT_NAME_HIGH = "Easy Business Analyser Advanced"
            ElseIf IsVIPBIProduct() Then
                Get_INTEGRATED_PRODUCT_NAME_HIGH = "VIP Business Intelligence Manager Advanced Edition"
            ElseIf gblnPastelLowVer _
                Or gblnPastelHighVer _
                Or IsPastelAuditorBIProduct _
                Or IsPastel2009BIProduct _
                Or IsPastelXpress2009BIProduct _
                Or IsPastelV11BIProduct _
                Or IsPastelXpressV11BIProduct _
                Or ISEvolutionBICProduct Then
                Get_INTEGRATED_PRODUCT_NAME_HIGH = "Pastel Business Intelligence Centre Advanced Edition"
            ElseIf IsAllarixBI Then
                Get_INTEGRATED_PRODUCT_NAME_HIGH = "Sage Raltaza Intelligence Connect"
            End If
        End Get
    End Property
    Private ReadOnly Property Get_CALVEFEN_PRODUCT_NAME() As String
        Get
            Return "Calvefen Business Intelligence Centre"
        End Get
    End Property

    ''' <summary>
    ''' This returns a fixed date, created anew on each read.
    ''' </summary>
    Private ReadOnly Property Get_EXPRESS_DEMO_COMPILE_USAGE_DATE() As Date
        Get
            Dim dtmStartDate As Date
            dtmStartDate = New Date(2200, 1, 12)
            Get_EXPRESS_DEMO_COMPILE_USAGE_DATE = dtmStartDate
        End Get
    End Property

    ''' <summary>
    ''' The ID picks the module's name, type tag and error offset. For some IDs it also adds keyed
    ''' error entries numbered as ErrOffset+1, +2 and so on. Lookups such as Errors("KEY").Number
    ''' depend on those keys.
    ''' </summary>
    Private Function GetModule(ByVal lngID As Integer) As CModule

        ' The new module is stored in the shared field before it is filled. The Build routines
        ' called for the admin ID run while oModule holds this module.
        oModule = New CModule
        ' All four collections are created for every ID, even when that ID adds nothing to them,
        ' so callers can index them without a null check.
        oModule.Errors = New VB.Collection
        oModule.Messages = New VB.Collection
        oModule.YesNoQuestions = New VB.Collection
        oModule.Labels = New VB.Collection

        With oModule
            .ID = lngID

            Select Case lngID
                Case MOD_ID_VB
                    .Name = "Unknown Source"  ' Always GLOB.VB
                    .TType = "API"
                    ' The VB module's offset is vbObjectError itself, which lies outside the
                    ' user-error range.
                    .ErrOffset = vbObjectError

                Case MOD_ID_M_COMMONEXTENSIONS
                    .Name = "modCommonExtensions"
                    .TType = "MOD"
                    ' Module offsets are spaced 10000 apart, which leaves each module room for up
                    ' to 9999 numbered errors before it would run into the next block.
                    .ErrOffset = MODULE_ERR_BASE + 10000

                Case MOD_ID_M_COMMONEXTENSIONSII
                    .Name = "modCommonExtensionsII"
                    .TType = "MOD"
                    .ErrOffset = MODULE_ERR_BASE + 20000


                Case MOD_ID_M_COMMONEXTENSIONSIII
                    .Name = "modCommonExtensionsIII"
                    .TType = "MOD"
                    .ErrOffset = MODULE_ERR_BASE + 30000

                    ' Error numbers are the offset plus a small index. For example, NO_FILE
                    ' becomes BASE+30001 = -1147191503. In the message text, %1, %2 and so on mark
                    ' the values to be put in at raise time.
                    AppendError(.Errors, _
                                    "NO_FILE", _
                                    .ErrOffset + 1, _
                                    .Name, _
                                    "The file '%1' does not exist.", "", "")

                    ' This message has three slots: %1 and %2 take the two file paths, and %3
                    ' takes the error text.
                    AppendError(.Errors, _
                                    "MOVE_FILE", _
                                    .ErrOffset + 2, _
                                    .Name, _
                                    "An error occurred attempting to move the file %1 to %2. " & _
                                    vbNewLine & _
                                    "The error returned was : '%3'" & vbNewLine, "", "")

                    AppendError(.Errors, _
                                    "SHELL_ERROR", _
                                    .ErrOffset + 3, _
                                    .Name, _
                                    "Could not display the help file '%1'. The error generated was '%2'. The shell command that generated the error was '%3'." & _
                                    " To manually view the file please open the file manually." & vbNewLine, "", "")

                    AppendError(.Errors, _
                                "COULD_NOT_CREATE_DIR", _
                                .ErrOffset + 4, _
                                .Name, _
                                "Could not create the folder: " & vbNewLine & vbNewLine & _
                                " %1" & vbNewLine & vbNewLine & _
                                "Error Number : %2" & vbNewLine & vbNewLine & _
                                "Error Description : %3", "", "")
                    ' The %1 slot appears twice, so the same length value fills both places.
                    AppendError(.Errors, _
                                 "MAX_OS_FILE_PATH_EXCEEDED", _
                                 .ErrOffset + 5, _
                                 .Name, _
                                 "The maximum allowed file path length of %1 has been exceeded. Please shorten the file name and path to less than %1 characters.", "", "")

                Case MOD_ID_C_DATA
                    .Name = "CData"
                    .TType = "CLS"
                    .ErrOffset = MODULE_ERR_BASE + 40000
                    ' Each Case numbers its own errors from +1, so the same index in different
                    ' modules still gives distinct numbers because the offsets differ.
                    AppendError(.Errors, _
                                    "NO_CONN_STRING", _
                                    .ErrOffset + 1, _
                                    .Name, _
                                    "Must set the connection string before referencing the connection.", "", "")

                    AppendError(.Errors, _
                                    "CONNECT_FAIL", _
                                    .ErrOffset + 2, _
                                    .Name, _
                                    "It was not possible to connect to the database." & vbNewLine & _
                                    "The error returned was : " & vbNewLine & vbNewLine & "%1" & vbNewLine & vbNewLine & _
                                    "SQLState = %2" & vbNewLine & vbNewLine & _
                                    "Please check with the administrator that the connection information configured for this data container is valid. " & vbNewLine & vbNewLine, "", "")

                    AppendError(.Errors, _
                                    "DISCONNECT_FAIL", _
                                    .ErrOffset + 3, _
                                    .Name, _
                                    "It was not possible to connect to the database." & vbNewLine & _
                                    "The error returned was : " & vbNewLine & vbNewLine & "'%1'" & vbNewLine, "", "")

                    AppendError(.Errors, _
                                    "TO_MANY_RESULTS", _
                                    .ErrOffset + 4, _
                                    .Name, _
                                    "The function GetDataValue can only service SQL calls that result in a single return value. Please modify the SQL statement accordingly. The SQL statement supplied was: - " & vbNewLine & "%1", "", "")


                Case MOD_ID_C_CONTROL

                    .Name = "CControl"
                    .TType = "CLS"
                    .ErrOffset = MODULE_ERR_BASE + 50000

                    AppendError(.Errors, _
                                    "NO_INI_FILE", _
                                    .ErrOffset + 1, _
                                    .Name, _
                                    "The file %1 is missing. This file is required for the application to work.", "", "")
                ' CLogging's block is at BASE+70000, so FILE_NOT_SET is BASE+70001.
                Case MOD_ID_C_LOGGING
                    .Name = "CLogging"
                    .TType = "CLS"
                    .ErrOffset = MODULE_ERR_BASE + 70000

                    AppendError(.Errors, _
                                    "FILE_NOT_SET", _
                                    .ErrOffset + 1, _
                                    .Name, _
                                    "A log file must be specified before log entries can be written.", "", "")

                Case MOD_ID_XLENTADMIN
                    .Name = "AXLentAdmin"
                    .TType = "APP"
                    .ErrOffset = MODULE_ERR_BASE + 100000
                    ' These four calls fill the admin catalogue in this order. The classification
                    ' functions above look up keys in these collections.
                    BuildMessageCollection()
                    BuildYesNoQuestionsCollection()
                    BuildErrorsCollection()
                    BuildLablesCollection()

                ' This block starts at BASE+102000, only 2000 above the admin block. Admin error
                ' numbers must stay below BASE+102000 to avoid sharing numbers with this module.
                Case MOD_ID_PL_GENERIC
                    .Name = "PLGeneric"
                    .TType = "BAS"
                    .ErrOffset = MODULE_ERR_BASE + 102000

                    AppendError(.Errors, _
                                    "CANT_DELETE", _
                                    .ErrOffset + 1, _
                                    .Name, _
                                    "Objects of type [%1] cannot be deleted.", "", "")
            End Select

        End With

        ' The caller receives the same object the field holds. A later GetModule call changes the
        ' field but not this returned reference.
        Return oModule

    End Function

End Class
