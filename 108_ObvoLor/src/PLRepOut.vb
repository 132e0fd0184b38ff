' Holds the settings of a report import/export component: its database connection, prompt and
' behaviour flags, lookup-file paths, aliases and version strings. Setting Connection or
' ConnectionString replaces the shared modInOut.GData with a new CData carrying the connection
' string. Both setters also record whether that string names a SQL Server ODBC driver or the
' SQLOLEDB provider. SetGlobals fills GData the same way from a host's data object, so whichever
' of the three runs last decides the connection string held there. Most other properties simply
' store a value in a backing field, and many of them are write-only.
Option Strict Off
Option Explicit On

Partial Public Class PLRepOut
#Region "Private Const"
    ''' <summary>
    ''' Both constants hold the same literal.
    ''' </summary>
    Const STAMP_CONTAINER_USAGE_STRING As String = "S~T+A@-M^-P?"
    Const STAMP_CONTAINER_CREATOR_STRING As String = "S~T+A@-M^-P?"
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Assigning this public field directly skips the Connection setter, so GData is not rebuilt
    ''' and mblnSQLServerSVD is not re-evaluated.
    ''' </summary>
    Public WithEvents mconnConnection As ADODB.Connection
    'Solution handling variables
    Dim mblnNewContainerCreated As Boolean
    Dim mlngSolutionID As Integer
    ''' <summary>
    ''' True only when the last connection string given through Connection or ConnectionString
    ''' matched one of the SQL Server patterns below; each assignment resets it first.
    ''' </summary>
    Dim mblnSQLServerSVD As Boolean
    Dim uExpOptions As udtExportOptions
#End Region
    Public DefaultCubeFilePath As String
    Public OLAPMode As Boolean
    Public ETLMode As Boolean

#Region "Public Variables"

    'Import/Export and general options (may have both Set and Get properties (per requierement))
    'General Options
    'Import Options
    Private mblnAttacheContainers As Boolean
    Private mblnReplaceXLTFiles As Boolean
    Private mblnPromptAttacheContainers As Boolean
    Private mblnPromptReplaceXLTFiles As Boolean
    Private mblnPromptImportSucceed As Boolean
    Private mblnPromptImportWindow As Boolean
    'this is an export option but we place it here because the DLL has no export UI
    Private mblnSameFolderForAllReportsInBundle As Boolean
    Private mstrRequestedExportFileName As String 'we decided to make the DLL see only files with names following the pivot naming convention
    Public ForceImportName As String


    'Export Options
    Private mblnPromptExportSucceed As Boolean
    Private mblnPromptExportMetabaseVersion As Boolean 'this can also be seen as export-options but its actually universal because it is part the Exec/Admin options
    Private mblnRequestedExportWithReportProtection As Boolean
    Private mstrExporterCompanyIdentifier As String

#End Region

#Region "Thread for GUI and a Wait method"

#End Region
    Private mvntMetabaseVersionOptions As Object


#Region "Private Variables (Used As Properties)"

    'Options
    Private mstrAdminToolAlias As String
    Private mstrReportManagerAlias As String 'we will need this URL to inform PL's UI if a given report was changed on the DB but has a version that is already loaded to PL's memory

    Private mblnIncrementVersionOnExport As Boolean
    Private mblnRequireSystemType As Boolean
    Private mblnRequirereportFunctionalType As Boolean
    Private mstrSystemTypeLookpFile As String
    Private mstrReportFunctionalTypeLookupFile As String

    Private mblnRequireTargetConnectionSpecifier As Boolean
    Private mstrTargetConnectionSpecifierFile As String

    Private mblnRequireTargetFolderSpecifier As Boolean
    Private mstrTargetFolderSpecifierFile As String

    Private mblnSuppressProgressWindow As Boolean

    Private mblnExportInNewVersionedFormat As Boolean
    Private mblnCreateTextFileForVersionControl As Boolean

    ''' <summary>
    ''' Win32 declaration that brings the window with the given handle to the foreground, with the
    ''' handle passed as a 32-bit Integer.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "User32.dll" (hwnd As Integer) As Integer

#End Region
#Region "Properties"

    ''' <summary>
    ''' Typed as Object, so whatever the caller stores is kept and returned unchanged and is used
    ''' late-bound under Option Strict Off.
    ''' </summary>
    Public Property MetabaseVersionOptions() As Object
        Get
            Return mvntMetabaseVersionOptions
        End Get
        Set(value As Object)
            mvntMetabaseVersionOptions = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only: callers can set the solution ID but cannot read it back through this class.
    ''' </summary>
    Public WriteOnly Property SolutionID() As Integer
        Set(value As Integer)
            mlngSolutionID = value
        End Set
    End Property

    ''' <summary>
    ''' A host hands over its session, repository data, lists and globals: the exporter then reads
    ''' and writes the host's repository. The host keeps its own session, lists and messages.
    ''' </summary>
    Public Shared Sub SetGlobals(ByVal Session As Object, ByVal Data As Object, ByVal Lists As Object, ByVal Globals As Object)
        ' With no data object the existing GData, if any, is left in place rather than cleared.
        If Data Is Nothing Then Exit Sub
        modInOut.GData = New CData
        ' Data is late-bound, so Connection() and ConnectionString are resolved at run time and a
        ' missing member fails there. Unlike the Connection setter, this path does not touch
        ' mconnConnection or mblnSQLServerSVD.
        modInOut.GData.ConnectionString = Data.Connection().ConnectionString
    End Sub

    Public ReadOnly Property DLLVersion() As String
        Get
            Return CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Revision)
        End Get
    End Property

    Public ReadOnly Property InstallPath() As String
        Get
            Return modCommonExtensionsIII.WrapPath(My.Application.Info.DirectoryPath)
        End Get
    End Property

    Public Property Connection() As ADODB.Connection
        Get
            Return mconnConnection
        End Get
        Set(value As ADODB.Connection)
            mconnConnection = value
            ' Cleared before the pattern tests so a flag from a previous SQL Server connection
            ' does not survive a switch to another database.
            mblnSQLServerSVD = False
            If Not value Is Nothing Then
                modInOut.GData = New CData
                ' The text is trimmed and uppercased because Like compares case-sensitively under
                ' the default binary comparison. This first pattern needs the string to start with
                ' the driver clause, so "Driver={SQL Server};Server=x" matches but the same clause
                ' after another key does not. The third pattern needs a trailing semicolon, so
                ' "Provider=SQLOLEDB" at the very end of the string does not match.
                If UCase(Trim(mconnConnection.ConnectionString)) Like "DRIVER={SQL SERVER};*" Then mblnSQLServerSVD = True
                If UCase(Trim(mconnConnection.ConnectionString)) Like "*DRIVER=SQL SERVER;*" Then mblnSQLServerSVD = True
                If UCase(Trim(mconnConnection.ConnectionString)) Like "*PROVIDER=SQLOLEDB;*" Then mblnSQLServerSVD = True
                modInOut.GData.ConnectionString = mconnConnection.ConnectionString
            Else
                ' Clearing the connection also drops the shared GData, so code that reads GData
                ' after this sees Nothing.
                modInOut.GData = Nothing
            End If
        End Set
    End Property

    Public WriteOnly Property ConnectionString() As String
        Set(value As String)
            mblnSQLServerSVD = False
            ' A new CData is created on every call, even for an empty string. mconnConnection is
            ' left unchanged, so the Connection getter can still return an object whose string
            ' differs from the one in GData.
            modInOut.GData = New CData
            If UCase(Trim(value)) Like "DRIVER={SQL SERVER};*" Then mblnSQLServerSVD = True
            If UCase(Trim(value)) Like "*DRIVER=SQL SERVER;*" Then mblnSQLServerSVD = True
            If UCase(Trim(value)) Like "*PROVIDER=SQLOLEDB;*" Then mblnSQLServerSVD = True
            modInOut.GData.ConnectionString = value
        End Set
    End Property

    Public Property ExportInNewVersionedFormat() As Boolean
        Get
            Return mblnExportInNewVersionedFormat
        End Get
        Set(value As Boolean)
            mblnExportInNewVersionedFormat = value
        End Set
    End Property

    Private ReadOnly Property OperatorsThatNeedSubQueries() As String
        Get
            ' Produces the four operator enum values as their integer codes joined by ", ", in the
            ' order shown.
            Return CStr(eOperators.eInParallelQuery) & ", " & CStr(eOperators.eInSubQuery) & ", " & CStr(eOperators.eNotInParallelQuery) & ", " & CStr(eOperators.eNotInSubQuery)
        End Get
    End Property

    Private ReadOnly Property ThisVersionExpanded() As String
        Get
            ' Pads each part to two digits and joins them with no separator: version 3.2.15 gives
            ' "03" & "02" & "15" = "030215". A part of 100 or more keeps only its last two digits,
            ' so 123 becomes "23".
            Return Right("0" & CStr(My.Application.Info.Version.Major), 2) & Right("0" & CStr(My.Application.Info.Version.Minor), 2) & Right("0" & CStr(My.Application.Info.Version.Revision), 2)
        End Get
    End Property

    Private ReadOnly Property ThisVersion() As String
        Get
            ' Same text as DLLVersion.
            Return CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Revision)
        End Get
    End Property

    Public Property AttacheContainers() As Boolean
        Get
            Return mblnAttacheContainers
        End Get
        Set(value As Boolean)
            mblnAttacheContainers = value
        End Set
    End Property

    Public Property ReplaceXLTFiles() As Boolean
        Get
            Return mblnReplaceXLTFiles
        End Get
        Set(value As Boolean)
            mblnReplaceXLTFiles = value
        End Set
    End Property

    Public Property PromptReplaceXLTFiles() As Boolean
        Get
            Return mblnPromptReplaceXLTFiles
        End Get
        Set(value As Boolean)
            mblnPromptReplaceXLTFiles = value
        End Set
    End Property

    Public Property PromptAttacheContainers() As Boolean
        Get
            Return mblnPromptAttacheContainers
        End Get
        Set(value As Boolean)
            mblnPromptAttacheContainers = value
        End Set
    End Property

    Public Property PromptImportSucceed() As Boolean
        Get
            Return mblnPromptImportSucceed
        End Get
        Set(value As Boolean)
            mblnPromptImportSucceed = value
        End Set
    End Property

    Public Property PromptImportWindow() As Boolean
        Get
            Return mblnPromptImportWindow
        End Get
        Set(value As Boolean)
            mblnPromptImportWindow = value
        End Set
    End Property

    Public Property PromptExportSucceed() As Boolean
        Get
            Return mblnPromptExportSucceed
        End Get
        Set(value As Boolean)
            mblnPromptExportSucceed = value
        End Set
    End Property

    Public Property PromptExportMetabaseVersion() As Boolean
        Get
            Return mblnPromptExportMetabaseVersion
        End Get
        Set(value As Boolean)
            mblnPromptExportMetabaseVersion = value
        End Set
    End Property

    Public Property SameFolderForAllReportsInBundle() As Boolean
        Get
            Return mblnSameFolderForAllReportsInBundle
        End Get
        Set(value As Boolean)
            mblnSameFolderForAllReportsInBundle = value
        End Set
    End Property

    Public WriteOnly Property RequestedExportWithReportProtection() As Boolean
        Set(value As Boolean)
            mblnRequestedExportWithReportProtection = value
        End Set
    End Property

    Public Property ExporterCompanyIdentifier() As String
        Get
            Return mstrExporterCompanyIdentifier
        End Get
        Set(value As String)
            mstrExporterCompanyIdentifier = value
        End Set
    End Property

    Public WriteOnly Property ResourceCollection() As Collection
        Set(value As Collection)
            ' Writes into the shared modInOut.GRES rather than an instance field, so the
            ' collection is seen by every user of that module.
            modInOut.GRES.ResourcesCollection = value
        End Set
    End Property

    Public WriteOnly Property AdminToolAlias() As String
        Set(value As String)
            mstrAdminToolAlias = value
        End Set
    End Property

    Public WriteOnly Property ReportManagerAlias() As String
        Set(value As String)
            mstrReportManagerAlias = value
        End Set
    End Property

    Public WriteOnly Property IncrementVersionOnExport() As String
        Set(value As String)
            ' The value arrives as a string and CBool converts it: "True", "False" and numeric
            ' text such as "1" or "0" work. Any other text, including an empty string, raises
            ' InvalidCastException.
            mblnIncrementVersionOnExport = CBool(value)
        End Set
    End Property

    Public WriteOnly Property RequireSystemType() As String
        Set(value As String)
            ' Same string-to-Boolean conversion and failure cases as IncrementVersionOnExport.
            mblnRequireSystemType = CBool(value)
        End Set
    End Property

    Public WriteOnly Property RequirereportFunctionalType() As String
        Set(value As String)
            ' Same string-to-Boolean conversion and failure cases as IncrementVersionOnExport.
            mblnRequirereportFunctionalType = CBool(value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the three Require/Increment options above, this one takes a real Boolean, so no
    ''' string conversion can fail here.
    ''' </summary>
    Public WriteOnly Property SuppressProgressWindow() As Boolean
        Set(value As Boolean)
            mblnSuppressProgressWindow = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given; no check is made here that the file exists.
    ''' </summary>
    Public WriteOnly Property SystemTypeLookpFile() As String
        Set(value As String)
            mstrSystemTypeLookpFile = value
        End Set
    End Property

    Public WriteOnly Property ReportFunctionalTypeLookupFile() As String
        Set(value As String)
            mstrReportFunctionalTypeLookupFile = value
        End Set
    End Property

    ''' <summary>
    ''' Paired with RequireTargetConnectionSpecifier; the two are stored independently, and neither
    ''' setter checks the other.
    ''' </summary>
    Public WriteOnly Property TargetConnectionSpecifierFile() As String
        Set(value As String)
            mstrTargetConnectionSpecifierFile = value
        End Set
    End Property

    Public WriteOnly Property RequireTargetConnectionSpecifier() As Boolean
        Set(value As Boolean)
            mblnRequireTargetConnectionSpecifier = value
        End Set
    End Property

    ''' <summary>
    ''' Paired with RequireTargetFolderSpecifier; the two are stored independently, and neither
    ''' setter checks the other.
    ''' </summary>
    Public WriteOnly Property TargetFolderSpecifierFile() As String
        Set(value As String)
            mstrTargetFolderSpecifierFile = value
        End Set
    End Property

    Public WriteOnly Property RequireTargetFolderSpecifier() As Boolean
        Set(value As Boolean)
            mblnRequireTargetFolderSpecifier = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only flag stored as given; there is no getter, so callers cannot read it back.
    ''' </summary>
    Public WriteOnly Property CreateTextFileForVersionControl() As Boolean
        Set(value As Boolean)
            mblnCreateTextFileForVersionControl = value
        End Set
    End Property

#End Region
End Class
