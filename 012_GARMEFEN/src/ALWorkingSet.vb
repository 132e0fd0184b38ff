' Holds one working set's settings as a row of the working_set table and turns them into
' connection strings for the report metadata, ETL metadata, data warehouse and source system
' databases. Plain properties carry the values, and SetFieldPropertyMappings ties each one to a
' column. Two id setters look up objects that the source-system connection strings depend on
' later, so those ids must be set before the strings are built. The Test* methods open and close a
' connection built from these strings, while the status properties and PurgeWorkingSetData run
' queries against the warehouse named by DWConnectString. The whole object can also be written to
' an XML file and read back.
Option Strict Off
Option Explicit On

Imports GARMEFEN.modCommonExtensions

''' <summary>
''' Both constructors set up the base entity for table working_set, keyed by column id and exposed
''' through property ID. They differ only in the configuration connection string they pass.
''' </summary>
Public Class ALWorkingSet
    Inherits FENVELIN.CDataEntity

    Private mstrName As String = ""
    Private mstrGUIDKey As String

    ''' <summary>
    ''' Path of the report metadata database file. MetaDataConnectString opens it with Jet, and the
    ''' template and journal export folders are derived from its directory.
    ''' </summary>
    Private mstrReportMetaDataCatalog As String = ""
    Private mstrReportMetaDataServer As String = ""
    Private mstrReportMetaDataUser As String = ""
    Private mstrReportMetaDataPassword As String = ""

    ''' <summary>
    ''' When the server is non-empty, DWConnectString builds a SQL Server connection. When it is
    ''' empty, the catalog is treated as a Jet file path and the user and password are ignored.
    ''' </summary>
    Private mstrDataWarehouseCatalog As String = ""
    Private mstrDataWarehouseServer As String = ""
    Private mstrDataWarehouseUser As String = ""
    Private mstrDataWarehousePassword As String = ""
    Private mstrReportingHierarchy As String

    Private mstrETLMetaDataCatalog As String
    Private mstrETLMetaDataServer As String
    Private mstrETLMetaDataUser As String
    Private mstrETLMetaDataPassword As String

    Private mstrCubeFilePath As String

    ''' <summary>
    ''' The id and the resolved lookup object are assigned only together, in the DWConnectionTypeId
    ''' setter, so they always match.
    ''' </summary>
    Private mlngDWConnectionTypeId As Long
    Private mobjDWConnectionType As CSAASConnectionType

    ''' <summary>
    ''' These values fill the %SERVER%, %CAT%, %UID% and %PWD% tokens of the software package's
    ''' connection format. The password may be stored with an ENCRYPT: prefix, which UnCry_pt_string
    ''' removes by decrypting.
    ''' </summary>
    Private mstrAutoConnCatalog As String = ""
    Private mstrAutoConnServer As String = ""
    Private mstrAutoConnUser As String = ""
    Private mstrAutoConnPassword As String = ""

    ''' <summary>
    ''' Prior-year counterparts of the AutoConn values. They are mapped to their own columns but are
    ''' not used to build any connection string in this class.
    ''' </summary>
    Private mstrAutoConnCatalogPrior As String = ""
    Private mstrAutoConnServerPrior As String = ""
    Private mstrAutoConnUserPrior As String = ""
    Private mstrAutoConnPasswordPrior As String = ""

    Private mstrETLMetaDataSet As String
    Private mstrDSRefreshEtlUnits As String

    ''' <summary>
    ''' Set as a pair in the SoftwarePackageTypeId setter. Both AutoConnectString and
    ''' SourceSystemConnectionString read SoftwarePackageType.ConnectionType, so they need this to
    ''' be set first.
    ''' </summary>
    Private mlngSoftwarePackageTypeId As Long
    Private mobjSoftwarePackageType As ALSoftwarePackage

    Private mstrAuditCompany As String

    ''' <summary>
    ''' AuditFinYear exposes this Long as a String. With Option Strict Off, each get and set
    ''' converts implicitly, and a non-numeric value raises a cast error on set.
    ''' </summary>
    Private mstrAuditFinYear As Long
    Private dtAuditStartDate As Date
    Private dtAuditEndDate As Date
    Private mstrAuditorCompany As String
    Private mstrAuditManager As String
    Private mblnTransactionsInWarehouse As Boolean
    Private mlngAuditYear As Long

    ''' <summary>
    ''' The getters of the string members below return an empty string instead of Nothing, so
    ''' callers can concatenate them without null checks.
    ''' </summary>
    Private mstrPVSDDFFilePath As String
    Private mstrPVSDATFilePath As String
    Private mblnPVSUseServer As Boolean
    Private mstrPVSServerUser As String
    Private mstrPVSServerPswd As String

    'Prior Pervasive Support for Prior Data Creation from PVS
    Private mstrPVSDDFFilePathPrior As String
    Private mstrPVSDATFilePathPrior As String
    Private mblnPVSUseServerPrior As Boolean
    Private mstrPVSServerUserPrior As String
    Private mstrPVSServerPswdPrior As String

    ''' <summary>
    ''' The three load flags default to False until a stored row or a caller sets them.
    ''' </summary>
    Private mblnLoadPriorFromOwnDB As Boolean = False
    Private mblnLoadCurrentDataFromPrior As Boolean = False
    Private mblnLoadPriorDataFromCurrent As Boolean = False

    Private mstrPrimaryContact As String
    Private mstrPrimaryContactEmail As String
    Private mblnUseRemoteDataCollection As Boolean
    Private mstrRDCSenderContact As String
    Private mstrRDCSenderEmail As String
    Private mstrRemoteDataCollectionEmailBody As String
    Private mstrRemoteDataCollectionSendURL As String

    Private mstrUserVariableText1 As String
    Private mstrUserVariableText2 As String
    Private mstrUserVariableText3 As String
    Private mstrUserVariableText4 As String
    Private mstrUserVariableText5 As String

    Private mlngPriorWorkingSetLineage As Long

    Private mblnAlwaysLoadPriorOnFactLoad As Boolean

    Private mstrAdditionalFilePath As String
    ''' <summary>
    ''' True for instances made with an explicit connection string; the parameterless constructor
    ''' clears it.
    ''' </summary>
    Private mblnConnectedMode As Boolean = True

    Private mlngLanguageId As Long

    ''' <summary>
    ''' Binds the entity to the database named by the caller's connection string.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("working_set", "id", "ID", ConnectionString, True)
    End Sub

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor, so objects returned by
    ''' DePersistsFromFile are built here. It opens config.svd in the application directory with Jet
    ''' and a fixed password. When that directory starts with a particular development path, it uses
    ''' a fixed folder instead.
    ''' </summary>
    Public Sub New()
        MyBase.New("working_set", "id", "ID", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & IIf(My.Application.Info.DirectoryPath.StartsWith("C:\SourceSafe"), "C:\PastelAuditor2\", My.Application.Info.DirectoryPath) & "\config.svd" & ";Jet OLEDB:Database Password=<config-db-password>;", True)
        mblnConnectedMode = False
    End Sub

    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property
    Public Property GuidKey() As String
        Get
            Return mstrGUIDKey
        End Get
        Set(ByVal value As String)
            mstrGUIDKey = value
        End Set
    End Property

    Public Property ReportMetaDataCatalog() As String
        Get
            Return mstrReportMetaDataCatalog
        End Get
        Set(ByVal value As String)
            mstrReportMetaDataCatalog = value
        End Set
    End Property
    ''' <summary>
    ''' Takes the directory part of ReportMetaDataCatalog through StripPathFromFile and WrapPath,
    ''' then appends Templates. JournalExportFolder returns the same base without the suffix.
    ''' </summary>
    Public ReadOnly Property ReportMetaDataTemplateFolder As String
        Get
            Return WrapPath(StripPathFromFile(ReportMetaDataCatalog)) & "Templates"
        End Get
    End Property
    Public ReadOnly Property JournalExportFolder As String
        Get
            Return WrapPath(StripPathFromFile(ReportMetaDataCatalog))
        End Get
    End Property

    Public Property ETLMetaDataCatalog() As String
        Get
            Return mstrETLMetaDataCatalog
        End Get
        Set(ByVal value As String)
            mstrETLMetaDataCatalog = value
        End Set
    End Property

    Public Property DataWarehouseCatalog() As String
        Get
            Return mstrDataWarehouseCatalog
        End Get
        Set(ByVal value As String)
            mstrDataWarehouseCatalog = value
        End Set
    End Property
    Public Property DataWarehouseServer() As String
        Get
            Return mstrDataWarehouseServer
        End Get
        Set(ByVal value As String)
            mstrDataWarehouseServer = value
        End Set
    End Property
    Public Property DataWarehouseUser() As String
        Get
            Return mstrDataWarehouseUser
        End Get
        Set(ByVal value As String)
            mstrDataWarehouseUser = value
        End Set
    End Property
    Public Property DataWarehousePassword() As String
        Get
            Return mstrDataWarehousePassword
        End Get
        Set(ByVal value As String)
            mstrDataWarehousePassword = value
        End Set
    End Property
    Public Property CubeFilePath() As String
        Get
            Return mstrCubeFilePath
        End Get
        Set(ByVal value As String)
            mstrCubeFilePath = value
        End Set
    End Property
    ''' <summary>
    ''' The lookup is made against this entity's own ConnectionString. For example, setting 7 when
    ''' GetByID(7) finds no row throws "Invalid Connection Type ID : 7" and leaves both the old id
    ''' and the old object in place.
    ''' </summary>
    Public Property DWConnectionTypeId() As Long
        Get
            Return mlngDWConnectionTypeId
        End Get
        Set(ByVal value As Long)
            Dim objDWConnectionType As New CSAASConnectionType(ConnectionString)
            If objDWConnectionType.GetByID(value) Then
                mlngDWConnectionTypeId = value
                mobjDWConnectionType = objDWConnectionType
            Else
                Throw New Exception("Invalid Connection Type ID : " & value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until a valid DWConnectionTypeId has been assigned.
    ''' </summary>
    Public ReadOnly Property DWConnectionType() As CSAASConnectionType
        Get
            Return mobjDWConnectionType
        End Get
    End Property

    Public Property DSRefreshEtlUnits() As String
        Get
            Return mstrDSRefreshEtlUnits
        End Get
        Set(ByVal value As String)
            mstrDSRefreshEtlUnits = value
        End Set
    End Property

    Public Property AutoConnCatalog() As String
        Get
            Return mstrAutoConnCatalog
        End Get
        Set(ByVal value As String)
            mstrAutoConnCatalog = value
        End Set
    End Property
    Public Property AutoConnServer() As String
        Get
            Return mstrAutoConnServer
        End Get
        Set(ByVal value As String)
            mstrAutoConnServer = value
        End Set
    End Property
    Public Property AutoConnUser() As String
        Get
            Return mstrAutoConnUser
        End Get
        Set(ByVal value As String)
            mstrAutoConnUser = value
        End Set
    End Property
    Public Property AutoConnPassword() As String
        Get
            Return mstrAutoConnPassword
        End Get
        Set(ByVal value As String)
            mstrAutoConnPassword = value
        End Set
    End Property

    Public Property AutoConnCatalogPrior() As String
        Get
            Return mstrAutoConnCatalogPrior
        End Get
        Set(ByVal value As String)
            mstrAutoConnCatalogPrior = value
        End Set
    End Property
    Public Property AutoConnServerPrior() As String
        Get
            Return mstrAutoConnServerPrior
        End Get
        Set(ByVal value As String)
            mstrAutoConnServerPrior = value
        End Set
    End Property
    Public Property AutoConnUserPrior() As String
        Get
            Return mstrAutoConnUserPrior
        End Get
        Set(ByVal value As String)
            mstrAutoConnUserPrior = value
        End Set
    End Property
    Public Property AutoConnPasswordPrior() As String
        Get
            Return mstrAutoConnPasswordPrior
        End Get
        Set(ByVal value As String)
            mstrAutoConnPasswordPrior = value
        End Set
    End Property

    ''' <summary>
    ''' Validated the same way as DWConnectionTypeId. An id with no matching software package row
    ''' throws, and the previous id and object are kept.
    ''' </summary>
    Public Property SoftwarePackageTypeId() As Long
        Get
            Return mlngSoftwarePackageTypeId
        End Get
        Set(ByVal value As Long)
            Dim objSoftwarePackageType As New ALSoftwarePackage(ConnectionString)
            If objSoftwarePackageType.GetByID(value) Then
                mlngSoftwarePackageTypeId = value
                mobjSoftwarePackageType = objSoftwarePackageType
            Else
                Throw New Exception("Invalid Software Package Type ID : " & value)
            End If
        End Set
    End Property
    Public ReadOnly Property SoftwarePackageType() As ALSoftwarePackage
        Get
            Return mobjSoftwarePackageType
        End Get
    End Property

    Public Property AuditCompany() As String
        Get
            Return mstrAuditCompany
        End Get
        Set(ByVal value As String)
            mstrAuditCompany = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by a Long field even though the property type is String, so a get returns the number
    ''' as text, for example "2024" for 2024.
    ''' </summary>
    Public Property AuditFinYear() As String
        Get
            Return mstrAuditFinYear
        End Get
        Set(ByVal value As String)
            mstrAuditFinYear = value
        End Set
    End Property

    Public Property AuditStartDate() As Date
        Get
            Return dtAuditStartDate
        End Get
        Set(ByVal value As Date)
            dtAuditStartDate = value
        End Set
    End Property
    Public Property AuditEndDate() As Date
        Get
            Return dtAuditEndDate
        End Get
        Set(ByVal value As Date)
            dtAuditEndDate = value
        End Set
    End Property
    Public Property AuditYear() As Long
        Get
            Return mlngAuditYear
        End Get
        Set(ByVal value As Long)
            mlngAuditYear = value
        End Set
    End Property

    Public Property AuditorCompany() As String
        Get
            Return mstrAuditorCompany
        End Get
        Set(ByVal value As String)
            mstrAuditorCompany = value
        End Set
    End Property
    Public Property AuditManager() As String
        Get
            Return mstrAuditManager
        End Get
        Set(ByVal value As String)
            mstrAuditManager = value
        End Set
    End Property
    Public Property ReportingHierarchy() As String
        Get
            Return mstrReportingHierarchy
        End Get
        Set(ByVal value As String)
            mstrReportingHierarchy = value
        End Set
    End Property
    Public Property TransactionsInWarehouse() As Boolean
        Get
            Return mblnTransactionsInWarehouse
        End Get
        Set(ByVal value As Boolean)
            mblnTransactionsInWarehouse = value
        End Set
    End Property

    Public Property PVSDDFFilePath() As String
        Get
            ' IIf evaluates both branches and returns Object, which is converted back to String
            ' because Option Strict is off.
            Return IIf(mstrPVSDDFFilePath Is Nothing, "", mstrPVSDDFFilePath)
        End Get
        Set(ByVal value As String)
            mstrPVSDDFFilePath = value
        End Set
    End Property
    Public Property PVSDATFilePath() As String
        Get
            Return IIf(mstrPVSDATFilePath Is Nothing, "", mstrPVSDATFilePath)
        End Get
        Set(ByVal value As String)
            mstrPVSDATFilePath = value
        End Set
    End Property
    Public Property PVSUseServer() As Boolean
        Get
            Return mblnPVSUseServer
        End Get
        Set(ByVal value As Boolean)
            mblnPVSUseServer = value
        End Set
    End Property

    Public Property PVSServerUser() As String
        Get
            Return IIf(mstrPVSServerUser Is Nothing, "", mstrPVSServerUser)
        End Get
        Set(ByVal value As String)
            mstrPVSServerUser = value
        End Set
    End Property
    Public Property PVSServerPswd() As String
        Get
            Return IIf(mstrPVSServerPswd Is Nothing, "", mstrPVSServerPswd)
        End Get
        Set(ByVal value As String)
            mstrPVSServerPswd = value
        End Set
    End Property

    Public Property PVSDDFFilePathPrior() As String
        Get
            Return IIf(mstrPVSDDFFilePathPrior Is Nothing, "", mstrPVSDDFFilePathPrior)
        End Get
        Set(ByVal value As String)
            mstrPVSDDFFilePathPrior = value
        End Set
    End Property
    Public Property PVSDATFilePathPrior() As String
        Get
            Return IIf(mstrPVSDATFilePathPrior Is Nothing, "", mstrPVSDATFilePathPrior)
        End Get
        Set(ByVal value As String)
            mstrPVSDATFilePathPrior = value
        End Set
    End Property
    Public Property PVSUseServerPrior() As Boolean
        Get
            Return mblnPVSUseServerPrior
        End Get
        Set(ByVal value As Boolean)
            mblnPVSUseServerPrior = value
        End Set
    End Property

    Public Property PVSServerUserPrior() As String
        Get
            Return IIf(mstrPVSServerUserPrior Is Nothing, "", mstrPVSServerUserPrior)
        End Get
        Set(ByVal value As String)
            mstrPVSServerUserPrior = value
        End Set
    End Property
    Public Property PVSServerPswdPrior() As String
        Get
            Return IIf(mstrPVSServerPswdPrior Is Nothing, "", mstrPVSServerPswdPrior)
        End Get
        Set(ByVal value As String)
            mstrPVSServerPswdPrior = value
        End Set
    End Property

    Public Property LoadPriorFromOwnDB() As Boolean
        Get
            Return mblnLoadPriorFromOwnDB
        End Get
        Set(ByVal value As Boolean)
            mblnLoadPriorFromOwnDB = value
        End Set
    End Property
    Public Property LoadCurrentDataFromPrior() As Boolean
        Get
            Return mblnLoadCurrentDataFromPrior
        End Get
        Set(ByVal value As Boolean)
            mblnLoadCurrentDataFromPrior = value
        End Set
    End Property
    Public Property LoadPriorDataFromCurrent() As Boolean
        Get
            Return mblnLoadPriorDataFromCurrent
        End Get
        Set(ByVal value As Boolean)
            mblnLoadPriorDataFromCurrent = value
        End Set
    End Property

    Public Property UserVariableText1() As String
        Get
            Return mstrUserVariableText1
        End Get
        Set(ByVal value As String)
            mstrUserVariableText1 = value
        End Set
    End Property
    Public Property UserVariableText2() As String
        Get
            Return mstrUserVariableText2
        End Get
        Set(ByVal value As String)
            mstrUserVariableText2 = value
        End Set
    End Property
    Public Property UserVariableText3() As String
        Get
            Return mstrUserVariableText3
        End Get
        Set(ByVal value As String)
            mstrUserVariableText3 = value
        End Set
    End Property
    Public Property UserVariableText4() As String
        Get
            Return mstrUserVariableText4
        End Get
        Set(ByVal value As String)
            mstrUserVariableText4 = value
        End Set
    End Property
    Public Property UserVariableText5() As String
        Get
            Return mstrUserVariableText5
        End Get
        Set(ByVal value As String)
            mstrUserVariableText5 = value
        End Set
    End Property
    Public Property PriorWorkingSetLineage() As Long
        Get
            Return mlngPriorWorkingSetLineage
        End Get
        Set(ByVal value As Long)
            mlngPriorWorkingSetLineage = value
        End Set
    End Property

    Public Property AlwaysLoadPriorOnFactLoad() As Boolean
        Get
            Return mblnAlwaysLoadPriorOnFactLoad
        End Get
        Set(ByVal value As Boolean)
            mblnAlwaysLoadPriorOnFactLoad = value
        End Set
    End Property

    Public Property AdditionalFilePath() As String
        Get
            Return mstrAdditionalFilePath
        End Get
        Set(ByVal value As String)
            mstrAdditionalFilePath = value
        End Set
    End Property

    Public Property LanguageId() As Long
        Get
            Return mlngLanguageId
        End Get
        Set(ByVal value As Long)
            mlngLanguageId = value
        End Set
    End Property

    ''' <summary>
    ''' The base class requires this override.
    ''' </summary>
    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    ''' <summary>
    ''' Returns a fresh, empty working set that shares this instance's connection string.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New ALWorkingSet(ConnectionString)
    End Function

    ''' <summary>
    ''' The search array has two rows and one column. Row 0 holds the property name and row 1 the
    ''' value to match. If several rows share the GUID, only the first one the search returns is
    ''' used, and no match gives Nothing.
    ''' </summary>
    Public Function GetByGUID(ByVal GUID As String) As ALWorkingSet
        Dim arrColumns(1, 0) As Object
        arrColumns(0, 0) = "GuidKey"
        arrColumns(1, 0) = GUID
        Dim arrlist As ArrayList = GetSearchedListOf(arrColumns)
        If arrlist.Count > 0 Then
            Return arrlist(0)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same lookup by Name. Duplicate names give only the first result, and an unknown name returns
    ''' Nothing.
    ''' </summary>
    Public Function GetByNAme(ByVal Name As String) As ALWorkingSet
        Dim arrColumns(1, 0) As Object
        arrColumns(0, 0) = "Name"
        arrColumns(1, 0) = Name
        Dim arrlist As ArrayList = GetSearchedListOf(arrColumns)
        If arrlist.Count > 0 Then
            Return arrlist(0)
        Else
            Return Nothing
        End If
    End Function
    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    ''' <summary>
    ''' Each call pairs a working_set column with a property name and a SQL format. Most Boolean
    ''' properties are mapped as SQL_NUMERIC, while TransactionsInWarehouse and both audit dates are
    ''' mapped as SQL_STRING.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        Me.AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("guid_key", "GuidKey", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

        Me.AddFieldPropertyMap("auto_conn_server", "AutoConnServer", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("auto_conn_catalog", "AutoConnCatalog", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("auto_conn_user", "AutoConnUser", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("auto_conn_password", "AutoConnPassword", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

    Me.AddFieldPropertyMap("auto_conn_server_prior", "AutoConnServerPrior", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
    Me.AddFieldPropertyMap("auto_conn_catalog_prior", "AutoConnCatalogPrior", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
    Me.AddFieldPropertyMap("auto_conn_user_prior", "AutoConnUserPrior", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
    Me.AddFieldPropertyMap("auto_conn_password_prior", "AutoConnPasswordPrior", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

    ' Only the numeric id is stored. The ALSoftwarePackage object behind it comes from the
    ' setter's lookup.
    Me.AddFieldPropertyMap("software_package_type_id", "SoftwarePackageTypeId", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)

        Me.AddFieldPropertyMap("rep_metadata_connection_catalog", "ReportMetaDataCatalog", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("etl_metadata_connection_catalog", "ETLMetaDataCatalog", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("dw_connection_catalog", "DataWarehouseCatalog", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("dw_connection_server", "DataWarehouseServer", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("dw_user", "DataWarehouseUser", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("dw_password", "DataWarehousePassword", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

        Me.AddFieldPropertyMap("cubes_path", "CubeFilePath", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

        Me.AddFieldPropertyMap("transactions_included", "TransactionsInWarehouse", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("report_hierarchy_code", "ReportingHierarchy", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        ' As with the software package, only the id is a column, and DWConnectionType is resolved
        ' by the setter.
        Me.AddFieldPropertyMap("dw_connection_type_id", "DWConnectionTypeId", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)

        Me.AddFieldPropertyMap("auditor_firm", "AuditorCompany", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("auditor_manager", "AuditManager", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("audited_company", "AuditCompany", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

        Me.AddFieldPropertyMap("audit_start_date", "AuditStartDate", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("audit_end_date", "AuditEndDate", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("audit_year", "AuditYear", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)

        Me.AddFieldPropertyMap("pvs_ddf_path", "PVSDDFFilePath", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("pvs_dat_path", "PVSDATFilePath", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("pvs_use_server", "PVSUseServer", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)

        Me.AddFieldPropertyMap("pvs_server_admin_user", "PVSServerUser", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("pvs_server_admin_user_password", "PVSServerPswd", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

        Me.AddFieldPropertyMap("pvs_ddf_path_prior", "PVSDDFFilePathPrior", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("pvs_dat_path_prior", "PVSDATFilePathPrior", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("pvs_use_server_prior", "PVSUseServerPrior", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)

        Me.AddFieldPropertyMap("pvs_server_admin_user_prior", "PVSServerUserPrior", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("pvs_server_admin_user_password_prior", "PVSServerPswdPrior", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

        ' The column name differs in wording from the property it feeds; the pairing here is what
        ' decides which column LoadPriorFromOwnDB reads and writes.
        Me.AddFieldPropertyMap("load_prior_from_diff_db", "LoadPriorFromOwnDB", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)

        Me.AddFieldPropertyMap("load_current_from_prior", "LoadCurrentDataFromPrior", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)
        Me.AddFieldPropertyMap("load_prior_from_current", "LoadPriorDataFromCurrent", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)

        Me.AddFieldPropertyMap("pri_cont_name", "PrimaryContact", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("pri_cont_email", "PrimaryContactEmail", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("rdc_use", "UseRemoteDataCollection", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)
        Me.AddFieldPropertyMap("rdc_email", "RDCSenderContact", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("rdc_return_email", "RDCSenderEmail", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("rdc_msg_body", "RemoteDataCollectionEmailBody", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("rdc_post_url", "RemoteDataCollectionSendURL", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

        Me.AddFieldPropertyMap("extra_vchar_1", "UserVariableText1", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("extra_vchar_2", "UserVariableText2", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("extra_vchar_3", "UserVariableText3", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("extra_vchar_4", "UserVariableText4", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("extra_vchar_5", "UserVariableText5", FENVELIN.CData.SQLFormatEnum.SQL_STRING)

        ' The generic extra_int, extra_vchar and extra_memo columns are reused to store these
        ' named properties.
        Me.AddFieldPropertyMap("extra_int_1", "PriorWorkingSetLineage", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)
        Me.AddFieldPropertyMap("extra_int_2", "AlwaysLoadPriorOnFactLoad", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)
        Me.AddFieldPropertyMap("extra_memo_1", "AdditionalFilePath", FENVELIN.CData.SQLFormatEnum.SQL_STRING)
        Me.AddFieldPropertyMap("extra_int_3", "LanguageId", FENVELIN.CData.SQLFormatEnum.SQL_NUMERIC)
    End Sub

    ''' <summary>
    ''' Registers DWConnectionType as the editable foreign object for DWConnectionTypeId, to be
    ''' chosen from a list of CSAASConnectionType rows read through the configuration connection. No
    ''' exposer is registered for the software package.
    ''' </summary>
    Protected Overrides Sub SetForeignObjectExposers()
        AddForeignObjectExposer("DWConnectionTypeId", "DWConnectionType", FENVELIN.GUIEditMethodEnum.eSelect, New CSAASConnectionType(ConnectionString))
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function


    ''' <summary>
    ''' Opens the report metadata file with Jet using a fixed database password.
    ''' ETLMetaDataConnectString does the same with ETLMetaDataCatalog.
    ''' </summary>
    Public ReadOnly Property MetaDataConnectString() As String
        Get
            Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ReportMetaDataCatalog & ";Jet OLEDB:Database Password=<config-db-password>;"
        End Get
    End Property
    Public ReadOnly Property ETLMetaDataConnectString() As String
        Get
            Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ETLMetaDataCatalog & ";Jet OLEDB:Database Password=<config-db-password>;"
        End Get
    End Property
    ''' <summary>
    ''' A VB string comparison treats Nothing as equal to an empty string, so an unset server also
    ''' takes the Jet branch. For example, server "db1" and catalog "ws1" give "Driver={SQL
    ''' Server};Server=db1;Database=ws1;Uid=…;Pwd=…;".
    ''' </summary>
    Public ReadOnly Property DWConnectString() As String
        Get
            If DataWarehouseServer > "" Then
                Return "Driver={SQL Server};Server=" & DataWarehouseServer & ";Database=" & DataWarehouseCatalog & ";Uid=" & DataWarehouseUser & ";Pwd=" & DataWarehousePassword & ";"
            Else
                ' In the Jet branch, the warehouse file is opened with an empty database password.
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataWarehouseCatalog & ";Jet OLEDB:Database Password=;"
            End If

        End Get
    End Property
    ''' <summary>
    ''' Because this is the class's default property, callers can write ws(key). Any key other than
    ''' the fixed literal throws "Invalid call key" before any connection data is read.
    ''' </summary>
    Default ReadOnly Property AutoConnectString(ByVal CallKey As String) As String
        Get
            If CallKey <> "#Sp0@!_*&~!+lapq-#WEOa_882532-asdnsdf-123123+&!@#*#$asd--asdr712!@#!@SSPSIOWERH@#+_!@#&*$" Then Throw New Exception("Invalid call key")
            ' The tokens are replaced in order, so text in an earlier value that contains a later
            ' token is replaced too. For example, a server value containing %UID% ends up holding
            ' the user name.
            Dim strConnectionString As String = Me.SoftwarePackageType.ConnectionType.Format.Replace("%SERVER%", Me.AutoConnServer).Replace("%CAT%", Me.AutoConnCatalog).Replace("%UID%", Me.AutoConnUser)
            ' The password is decrypted first and substituted last, so the returned string holds
            ' the plain text.
            Dim strPswd As String = Me.UnCry_pt_string(Me.AutoConnPassword)
            Return strConnectionString.Replace("%PWD%", strPswd)
        End Get
    End Property


    ''' <summary>
    ''' Only values that begin with ENCRYPT: are decrypted. Anything else, including Nothing and an
    ''' empty string, is returned unchanged. Replace removes every occurrence of the prefix before
    ''' the remainder is passed to DecryptString, so "ENCRYPT:xyz" decrypts "xyz".
    ''' </summary>
    Public Function UnCry_pt_string(ByVal s As String) As String
        Dim Blowfish As clsBlowfish = New clsBlowfish()
        Try
            If Not String.IsNullOrEmpty(s) AndAlso s.StartsWith("ENCRYPT:") Then
                s = s.Replace("ENCRYPT:", "")
                s = Blowfish.DecryptString(s, "<blowfish-key>", False)
            End If
            Return s

        Catch ex As Exception
            Throw ex
        Finally
            Blowfish = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Passes the required call key itself. Success is simply the absence of an exception, and any
    ''' failure to build or open the connection reaches the caller.
    ''' </summary>
    Public Sub TestAutoConnect()
        Try
            Dim objConnection = New FENVELIN.CData(AutoConnectString("#Sp0@!_*&~!+lapq-#WEOa_882532-asdnsdf-123123+&!@#*#$asd--asdr712!@#!@SSPSIOWERH@#+_!@#&*$")).Connection
            objConnection.Open()
            objConnection.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Like the other Test* methods, it opens and immediately closes the connection, and an
    ''' unreachable server or missing Jet file surfaces as an exception.
    ''' </summary>
    Public Sub TestDWConnect()
        Try
            Dim objConnection As Object = New FENVELIN.CData(DWConnectString).Connection
            objConnection.Open()
            objConnection.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub TestReportMetaDataConnect()
        Try
            Dim objConnection = New FENVELIN.CData(MetaDataConnectString).Connection
            objConnection.Open()
            objConnection.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub TestETLMetaDataConnect()
        Try
            Dim objConnection As Object = New FENVELIN.CData(ETLMetaDataConnectString).Connection
            objConnection.Open()
            objConnection.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Creates a new object on every access, always for hierarchy id 1 in the warehouse.
    ''' </summary>
    Public ReadOnly Property ActiveHierarchy() As ALHierarchy
        Get
            Return New ALHierarchy(DWConnectString, 1)
        End Get
    End Property

    Public ReadOnly Property ActiveReportingHierarchy() As ALReportingHierarchy
        Get
            ' The object is built from the ReportingHierarchy code and then reloaded by its own
            ' ID, so each access queries the warehouse again.
            Dim objRH As New ALReportingHierarchy(DWConnectString, ReportingHierarchy)
            objRH.GetByID(objRH.ID)
            Return objRH
        End Get
    End Property

    Public ReadOnly Property ProcessSteps() As ALProcessStep
        Get
            Return New ALProcessStep(DWConnectString)
        End Get
    End Property

    ''' <summary>
    ''' Each status property opens its own CData on the warehouse. ExecuteScalar returns Object, and
    ''' Option Strict Off lets it be compared with 0 directly.
    ''' </summary>
    Public ReadOnly Property CompanyDimensionLoaded() As Boolean
        Get
            Dim demo As New FENVELIN.CData(DWConnectString)
            Return demo.ExecuteScalar("SELECT COUNT(*) FROM company_dim") > 0
        End Get
    End Property

    Public ReadOnly Property AccountsLoaded() As Boolean
        Get
            Dim demo As New FENVELIN.CData(DWConnectString)
            Return demo.ExecuteScalar("SELECT COUNT(*) FROM accounthierarchy") > 0
        End Get
    End Property

    'Has every leaf account been assigned a reporting code
    Public ReadOnly Property AccountsMapped() As Boolean
        Get
            ' Relies on ActiveHierarchy, so it reports on hierarchy id 1 only.
            Return ActiveHierarchy.GetListOfUnassignedLeaves().Count = 0
        End Get
    End Property

    'Has every "active" leaf account been assigned a reporting code
    Public ReadOnly Property ActiveAccountsMapped() As Boolean
        Get
            Dim demo As New FENVELIN.CData(DWConnectString)
            ' Here a leaf whose parent_id is 0 or NULL counts as unassigned. True means the count
            ' of such active leaves is zero.
            Return demo.ExecuteScalar("SELECT COUNT(*) FROM vw_accounthierarchy_active WHERE ((parent_id = 0) OR parent_id IS NULL) AND (isleaf = 1)") = 0
        End Get
    End Property

    Public ReadOnly Property AccountsDimensionProcessed() As Boolean
        Get
            Dim demo As New FENVELIN.CData(DWConnectString)
            Return demo.ExecuteScalar("SELECT COUNT(*) FROM account_dim") > 0
        End Get
    End Property

    Public ReadOnly Property GLFactLoaded() As Boolean
        Get
            Dim demo As New FENVELIN.CData(DWConnectString)
            Return demo.ExecuteScalar("SELECT COUNT(*) FROM general_ledger_fact") > 0
        End Get
    End Property

    ''' <summary>
    ''' Every flag defaults to True, so a call with no arguments clears all listed tables and the
    ''' reporting hierarchy codes. Pass False to keep a particular set of data.
    ''' </summary>
    Public Sub PurgeWorkingSetData(Optional ByVal PurgeCompanyData As Boolean = True _
                                , Optional ByVal PurgeMappingCodes As Boolean = True _
                                , Optional ByVal PurgeAccounts As Boolean = True _
                                , Optional ByVal PurgeDimensionData As Boolean = True _
                                , Optional ByVal PurgeCurrYearFactData As Boolean = True _
                                , Optional ByVal PurgePriorYearFactData As Boolean = True _
                                , Optional ByVal PurgePriorYear2FactData As Boolean = True _
                                , Optional ByVal PurgeWorkingSetVariables As Boolean = True _
                                , Optional ByVal PurgeWorkingSetCostCodes As Boolean = True _
                                , Optional ByVal PurgeWorkingSetJournals As Boolean = True _
                                , Optional ByVal PurgeWorkingSetTransactions As Boolean = True _
                                )

        Dim demo As New FENVELIN.CData(DWConnectString)

        If PurgeMappingCodes Then
            ' Goes through ActiveReportingHierarchy, so this step uses its own connection rather
            ' than demo.
            ActiveReportingHierarchy.Purge()
        End If

        If PurgeAccounts Then
            ' Only leaf accounts are deleted; non-leaf hierarchy rows are kept.
            demo.ExecTransaction("DELETE FROM accounthierarchy WHERE (isleaf <> 0)")
        End If

        If PurgeDimensionData Then
            ' Each table is cleared by a separate ExecTransaction call. An exception from one
            ' stops the remaining deletes and skips DisConnect.
            demo.ExecTransaction("DELETE FROM account_dim")
        End If

        If PurgeCompanyData Then
            demo.ExecTransaction("DELETE FROM company_dim")
        End If

        If PurgeCurrYearFactData Then
            demo.ExecTransaction("DELETE FROM general_ledger_fact")
        End If

        If PurgePriorYearFactData Then
            demo.ExecTransaction("DELETE FROM general_ledger_fact_prior1")
        End If

        If PurgePriorYear2FactData Then
            demo.ExecTransaction("DELETE FROM general_ledger_fact_prior2")
        End If

        If PurgeWorkingSetVariables Then
            demo.ExecTransaction("DELETE FROM ws_variables")
        End If

        If PurgeWorkingSetCostCodes Then
            demo.ExecTransaction("DELETE FROM cost_code_dim")
        End If

        If PurgeWorkingSetJournals Then
            demo.ExecTransaction("DELETE FROM journals")
        End If

        If PurgeWorkingSetTransactions Then
            demo.ExecTransaction("DELETE FROM gl_ledger_transactions_fact")
        End If

        demo.DisConnect()
        demo = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same token substitution as AutoConnectString but needs no call key and inserts
    ''' AutoConnPassword as stored. A value with the ENCRYPT: prefix therefore goes into the string
    ''' still encrypted.
    ''' </summary>
    Public Function SourceSystemConnectionString() As String
        Return Me.SoftwarePackageType.ConnectionType.Format.Replace("%SERVER%", Me.AutoConnServer).Replace("%CAT%", Me.AutoConnCatalog).Replace("%UID%", Me.AutoConnUser).Replace("%PWD%", Me.AutoConnPassword)
    End Function

    Public ReadOnly Property TablesCreated() As Boolean
        Get
            Dim blncreated As Boolean
            ' For a Jet warehouse whose file does not exist, this returns False without trying to
            ' connect. Comparing with <= "" is true for both an empty and an unset server.
            If DataWarehouseServer <= "" AndAlso Not System.IO.File.Exists(DataWarehouseCatalog) Then
                Return False
            End If
            Dim oConnection As System.Data.OleDb.OleDbConnection
            oConnection = New System.Data.OleDb.OleDbConnection(DWConnectString)
            oConnection.Open()
            Dim dt As DataTable
            Try
                ' The restriction array follows OLE DB's order of catalog, schema, table name and
                ' table type. Only the presence of company_dim is tested, and that stands for the
                ' whole set of tables.
                dt = oConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, "company_dim", "TABLE"})
            Finally
                oConnection.Close()
                oConnection.Dispose()
            End Try
            ' If table exists        
            If dt.Rows.Count > 0 Then
                blncreated = True
            Else
                blncreated = False
            End If
            Return blncreated
        End Get
    End Property


    ''' <summary>
    ''' Returns a new CData on each access, so every use opens a separate connection.
    ''' </summary>
    Private ReadOnly Property DWDataConnection() As FENVELIN.CData
        Get
            Return New FENVELIN.CData(DWConnectString)
        End Get
    End Property

    Private ReadOnly Property ConfigDBConnection() As FENVELIN.CData
        Get
            Return New FENVELIN.CData(ConnectionString)
        End Get
    End Property

    ''' <summary>
    ''' Counts every row in working_set in the configuration database, not only this one.
    ''' </summary>
    Public ReadOnly Property GetCountOf() As Long
        Get
            Return ConfigDBConnection.ExecuteScalar("SELECT Count(*) FROM working_set")
        End Get
    End Property

    Public Property PrimaryContact() As String
        Get
            Return mstrPrimaryContact
        End Get
        Set(ByVal value As String)
            mstrPrimaryContact = value
        End Set
    End Property
    Public Property PrimaryContactEmail() As String
        Get
            Return mstrPrimaryContactEmail
        End Get
        Set(ByVal value As String)
            mstrPrimaryContactEmail = value
        End Set
    End Property
    Public Property UseRemoteDataCollection() As Boolean
        Get
            Return mblnUseRemoteDataCollection
        End Get
        Set(ByVal value As Boolean)
            mblnUseRemoteDataCollection = value
        End Set
    End Property
    Public Property RDCSenderContact() As String
        Get
            Return mstrRDCSenderContact
        End Get
        Set(ByVal value As String)
            mstrRDCSenderContact = value
        End Set
    End Property
    Public Property RDCSenderEmail() As String
        Get
            Return mstrRDCSenderEmail
        End Get
        Set(ByVal value As String)
            mstrRDCSenderEmail = value
        End Set
    End Property
    Public Property RemoteDataCollectionEmailBody() As String
        Get
            Return mstrRemoteDataCollectionEmailBody
        End Get
        Set(ByVal value As String)
            mstrRemoteDataCollectionEmailBody = value
        End Set
    End Property
    Public Property RemoteDataCollectionSendURL() As String
        Get
            Return mstrRemoteDataCollectionSendURL
        End Get
        Set(ByVal value As String)
            mstrRemoteDataCollectionSendURL = value
        End Set
    End Property

    ''' <summary>
    ''' Only checks whether a file exists at DataWarehouseCatalog, so the result is meaningful only
    ''' for the Jet form of the warehouse.
    ''' </summary>
    Public ReadOnly Property DWFileCreated() As Boolean
        Get
            Return System.IO.File.Exists(DataWarehouseCatalog)
        End Get
    End Property

    Public ReadOnly Property Company() As ALCompany
        Get
            Return New ALCompany(DWConnectString)
        End Get
    End Property

    ''' <summary>
    ''' The members take the values 0 to 6 in the order shown.
    ''' </summary>
    Public Enum ProcessingState
        eInitialised 'We have just created the WS and nothing has been done
        eCategoriesLoaded
        eCompanyLoaded
        eAccountsLoaded 'Accounts loaded but required categories for this account type may not have been mapped
        eAccountsMapped 'This means we have all the accounts and their categories (if this option is required)
        eDimensionsProcessed 'Dimensions have been created in the WS DB
        eFactloaded 'Fact has been created 
    End Enum

    ''' <summary>
    ''' FileMode.Create overwrites any existing file. The empty namespace pair keeps xmlns
    ''' attributes off the root element. XmlSerializer writes only public read-write properties, so
    ''' derived values such as DWConnectString are not saved.
    ''' </summary>
    Public Sub PersistsToFile(ByVal FileName As String)
        Dim objstream As New System.IO.FileStream(FileName, IO.FileMode.Create)
        Dim nsp As New System.Xml.Serialization.XmlSerializerNamespaces
        nsp.Add("", "")
        Dim s As New System.Xml.Serialization.XmlSerializer(GetType(ALWorkingSet))
        s.Serialize(objstream, Me, nsp)
        objstream.Close()
        objstream.Dispose()
    End Sub

    ''' <summary>
    ''' Returns a new object and leaves Me unchanged. Deserialization uses the parameterless
    ''' constructor and runs the property setters, so DWConnectionTypeId and SoftwarePackageTypeId
    ''' are looked up in config.svd, and an id missing there makes Deserialize throw.
    ''' </summary>
    Public Function DePersistsFromFile(ByVal FileName As String) As ALWorkingSet
        Dim objstream As New System.IO.FileStream(FileName, IO.FileMode.Open)
        Dim nsp As New System.Xml.Serialization.XmlSerializerNamespaces
        nsp.Add("", "")
        Dim s As New System.Xml.Serialization.XmlSerializer(GetType(ALWorkingSet))
        Dim objET As ALWorkingSet
        Try
            objET = s.Deserialize(objstream)
        Finally
            objstream.Close()
            objstream.Dispose()
        End Try

        Return objET
    End Function

End Class
