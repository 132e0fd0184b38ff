' Holds one row of the software_package_type table as an object: per-package settings such as
' connection defaults, cab file names, flags and fifty-nine derivation strings, tied to columns
' through the base entity's field-to-property map. The object can also be written to and read back
' from XML files. LoadNewPackages and UpdateExistingPackages scan a folder of those files and run
' COUNT queries on name or GUID to pick files that are new or carry a higher report set version.
' They pass each chosen file to LoadNewPackage or UpdateExistingPackage, which deserialize it,
' raise an event and save. The remaining members classify the package from prefixes of Code and
' from the DeriveVariable strings.
Imports System.IO
Imports FENVELIN
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Works as a mapped record: the base class learns which columns feed which properties from
''' SetFieldPropertyMappings, and the Get/Save calls used below go through that map.
''' </summary>
Public Class ALSoftwarePackage
    Inherits CDataEntity

    ''' <summary>
    ''' Code drives every classification member further down, which all call StartsWith on it, so
    ''' those members throw if Code is Nothing.
    ''' </summary>
    Private mstrCode As String
    Private mstrName As String
    Private mstrGUIDKey As String
    Private mlngConnectionTypeId As Long
    ''' <summary>
    ''' Cached lookup object filled only by the ConnectionTypeId setter, so it stays Nothing until a
    ''' valid id has been assigned.
    ''' </summary>
    Private mobjConnectionType As CSAASConnectionType
    ''' <summary>
    ''' The four AutoConn defaults are plain strings mapped to auto_conn_* columns; nothing in this
    ''' class reads them.
    ''' </summary>
    Private mstrAutoConnCatalogDefault As String
    Private mstrAutoConnServerDefault As String
    Private mstrAutoConnUserDefault As String
    Private mstrAutoConnPasswordDefault As String

    ''' <summary>
    ''' Boolean, yet mapped with FormatAsNumber, so the stored column holds a number rather than
    ''' text.
    ''' </summary>
    Private mblnUseAutoCreatePVDB As Boolean

    ''' <summary>
    ''' TemplatesCab and MetaDataCab are mapped to columns, while the DW pair below is not mapped
    ''' and keeps the names set in InitVariables unless code or an XML file sets them.
    ''' </summary>
    Private mstrTemplatesCab As String
    Private mstrMetaDataCab As String
    Private mstrDWTemplatesCab As String
    Private mstrDWMetaDataCab As String

    Private mblnAuditYearRequired As Boolean

    ''' <summary>
    ''' Thirteen period, thirteen prior and thirteen prior-prior derivation strings, each mapped to
    ''' its own audit_*_derivation column; this class stores them but never reads their contents.
    ''' </summary>
    Private mstrDerivePeriod1 As String
    Private mstrDerivePeriod2 As String
    Private mstrDerivePeriod3 As String
    Private mstrDerivePeriod4 As String
    Private mstrDerivePeriod5 As String
    Private mstrDerivePeriod6 As String
    Private mstrDerivePeriod7 As String
    Private mstrDerivePeriod8 As String
    Private mstrDerivePeriod9 As String
    Private mstrDerivePeriod10 As String
    Private mstrDerivePeriod11 As String
    Private mstrDerivePeriod12 As String
    Private mstrDerivePeriod13 As String
    Private mstrDerivePrior1 As String
    Private mstrDerivePrior2 As String
    Private mstrDerivePrior3 As String
    Private mstrDerivePrior4 As String
    Private mstrDerivePrior5 As String
    Private mstrDerivePrior6 As String
    Private mstrDerivePrior7 As String
    Private mstrDerivePrior8 As String
    Private mstrDerivePrior9 As String
    Private mstrDerivePrior10 As String
    Private mstrDerivePrior11 As String
    Private mstrDerivePrior12 As String
    Private mstrDerivePrior13 As String
    Private mstrDerivePriorPrior1 As String
    Private mstrDerivePriorPrior2 As String
    Private mstrDerivePriorPrior3 As String
    Private mstrDerivePriorPrior4 As String
    Private mstrDerivePriorPrior5 As String
    Private mstrDerivePriorPrior6 As String
    Private mstrDerivePriorPrior7 As String
    Private mstrDerivePriorPrior8 As String
    Private mstrDerivePriorPrior9 As String
    Private mstrDerivePriorPrior10 As String
    Private mstrDerivePriorPrior11 As String
    Private mstrDerivePriorPrior12 As String
    Private mstrDerivePriorPrior13 As String
    ''' <summary>
    ''' Twenty variable derivation slots; DeriveUserSelectVariables and RequiresUserVariableEntry
    ''' are the only members here that inspect their text.
    ''' </summary>
    Private mstrDeriveVariable1 As String
    Private mstrDeriveVariable2 As String
    Private mstrDeriveVariable3 As String
    Private mstrDeriveVariable4 As String
    Private mstrDeriveVariable5 As String
    Private mstrDeriveVariable6 As String
    Private mstrDeriveVariable7 As String
    Private mstrDeriveVariable8 As String
    Private mstrDeriveVariable9 As String
    Private mstrDeriveVariable10 As String
    Private mstrDeriveVariable11 As String
    Private mstrDeriveVariable12 As String
    Private mstrDeriveVariable13 As String
    Private mstrDeriveVariable14 As String
    Private mstrDeriveVariable15 As String
    Private mstrDeriveVariable16 As String
    Private mstrDeriveVariable17 As String
    Private mstrDeriveVariable18 As String
    Private mstrDeriveVariable19 As String
    Private mstrDeriveVariable20 As String

    ''' <summary>
    ''' Set to False by InitVariables and mapped to the allow_load_prior_from_diff_db column.
    ''' </summary>
    Private mblnAllowLoadFromPriorDB As Boolean
    Private mstrRemoteDataCollectorGUID As String

    ''' <summary>
    ''' JournalExportFormatMask and RemoteDataCollectorGUID are stored and mapped only; no member
    ''' here uses them.
    ''' </summary>
    Private mstrJournalExportFormatMask As String
    ''' <summary>
    ''' This and the next three Long fields are mapped to the generic extra_int_1 to extra_int_4
    ''' columns, so a column's meaning comes only from the mapping in SetFieldPropertyMappings.
    ''' </summary>
    Private mlngMainAccountCharCount As Long
    Private mlngAllowLoadPriorIntoCurrent As Long
    Private mlngDoesNotRequiresRetainedIncomeDerivation As Long
    Private mlngRequiresYear As Long

    ''' <summary>
    ''' Both events are raised on the instance running the load or update, not on the package being
    ''' saved, so handlers must be attached to that calling instance.
    ''' </summary>
    Public Event NewSoftwarePackageTypeAdded(ByVal Name As String)
    Public Event SoftwarePackageTypeUpdated(ByVal Name As String)

    ''' <summary>
    ''' True only for the connection-string constructor; ExcludedReports is the only reader.
    ''' </summary>
    Private mblnConnectedMode As Boolean

    ''' <summary>
    ''' Mapped to etl_metadata_ver; UpdateExistingPackages compares the stored value with the one in
    ''' each XML file to decide whether a file is newer.
    ''' </summary>
    Private mlngReportSetVersionID As Long

    ''' <summary>
    ''' Connected-mode constructor, used for database work. GetNewInstance and UpdateExistingPackage
    ''' create their objects through this path.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        ' The table name passed here is the same software_package_type table that the raw SQL in
        ' LoadNewPackages and UpdateExistingPackages queries directly.
        MyBase.New("software_package_type", "id", "ID", ConnectionString, True)
        InitVariables()
        mblnConnectedMode = True
    End Sub

    ''' <summary>
    ''' Parameterless constructor. XmlSerializer needs one and calls it for every object it
    ''' deserializes, so objects from DePersistsFromFile carry this connection string and
    ''' disconnected mode.
    ''' </summary>
    Public Sub New()
        ' Builds an OLE DB connection string to config.svd in the application folder, whatever the
        ' caller's setup is.
        MyBase.New("software_package_type", "id", "ID", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & My.Application.Info.DirectoryPath & "\config.svd;Jet OLEDB:Database Password=<DB_PASSWORD>;", True)
        InitVariables()
        ' Disconnected mode makes ExcludedReports return Nothing.
        mblnConnectedMode = False
    End Sub

    ''' <summary>
    ''' Shared by both constructors so the DW cab defaults and the prior-DB flag start the same on
    ''' either path.
    ''' </summary>
    Private Sub InitVariables()
        mstrDWMetaDataCab = "ReportMetaDataFinancialWarehouse.cab"
        mstrDWTemplatesCab = "ReportTemplatesFinancialWarehouse.cab"
        mblnAllowLoadFromPriorDB = False
    End Sub

    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    Public Property Code() As String
        Get
            Code = mstrCode
        End Get
        Set(ByVal Value As String)
            mstrCode = Value
        End Set
    End Property

    Public Property GuidKey() As String
        Get
            GuidKey = mstrGUIDKey
        End Get
        Set(ByVal Value As String)
            mstrGUIDKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one checks the value against the database before storing it.
    ''' </summary>
    Public Property ConnectionTypeId() As Long
        Get
            ConnectionTypeId = mlngConnectionTypeId
        End Get
        Set(ByVal Value As Long)
            ' The lookup uses this object's own connection string, so on a deserialized object it
            ' queries the config.svd connection chosen by the parameterless constructor.
            Dim tmpValue As New CSAASConnectionType(MyBase.ConnectionString)

            ' On success the id and the looked-up object are stored together, so ConnectionType
            ' always matches the last accepted id.
            If tmpValue.GetByID(Value) = True Then
                mlngConnectionTypeId = Value
                mobjConnectionType = tmpValue
            Else
                ' On failure neither field changes and the message carries the rejected id; for
                ' example, assigning 999 when no such connection type exists throws "Invalid
                ' Connection Type ID : 999".
                Throw New Exception("Invalid Connection Type ID : " & Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so it is filled only through the ConnectionTypeId setter and never assigned
    ''' directly.
    ''' </summary>
    Public ReadOnly Property ConnectionType() As CSAASConnectionType
        Get
            ConnectionType = mobjConnectionType
        End Get
    End Property

    Public Property AutoConnCatalogDefault() As String
        Get
            AutoConnCatalogDefault = mstrAutoConnCatalogDefault
        End Get
        Set(ByVal Value As String)
            mstrAutoConnCatalogDefault = Value
        End Set
    End Property

    Public Property AutoConnServerDefault() As String
        Get
            AutoConnServerDefault = mstrAutoConnServerDefault
        End Get
        Set(ByVal Value As String)
            mstrAutoConnServerDefault = Value
        End Set
    End Property

    Public Property AutoConnUserDefault() As String
        Get
            AutoConnUserDefault = mstrAutoConnUserDefault
        End Get
        Set(ByVal Value As String)
            mstrAutoConnUserDefault = Value
        End Set
    End Property

    Public Property AutoConnPasswordDefault() As String
        Get
            AutoConnPasswordDefault = mstrAutoConnPasswordDefault
        End Get
        Set(ByVal Value As String)
            mstrAutoConnPasswordDefault = Value
        End Set
    End Property

    Public Property UseAutoCreatePVDB() As Boolean
        Get
            UseAutoCreatePVDB = mblnUseAutoCreatePVDB
        End Get
        Set(ByVal Value As Boolean)
            mblnUseAutoCreatePVDB = Value
        End Set
    End Property

    ''' <summary>
    ''' MetaDataCab and TemplatesCab have no defaults and stay Nothing until loaded or set.
    ''' </summary>
    Public Property MetaDataCab() As String
        Get
            MetaDataCab = mstrMetaDataCab
        End Get
        Set(ByVal Value As String)
            mstrMetaDataCab = Value
        End Set
    End Property

    Public Property TemplatesCab() As String
        Get
            TemplatesCab = mstrTemplatesCab
        End Get
        Set(ByVal Value As String)
            mstrTemplatesCab = Value
        End Set
    End Property

    ''' <summary>
    ''' The DW cab properties start with the names from InitVariables, and no database column
    ''' overwrites them.
    ''' </summary>
    Public Property DWMetaDataCab() As String
        Get
            DWMetaDataCab = mstrDWMetaDataCab
        End Get
        Set(ByVal Value As String)
            mstrDWMetaDataCab = Value
        End Set
    End Property

    Public Property DWTemplatesCab() As String
        Get
            DWTemplatesCab = mstrDWTemplatesCab
        End Get
        Set(ByVal Value As String)
            mstrDWTemplatesCab = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean stored through a numeric column mapping like the other flags.
    ''' </summary>
    Public Property AuditYearRequired() As Boolean
        Get
            AuditYearRequired = mblnAuditYearRequired
        End Get
        Set(ByVal Value As Boolean)
            mblnAuditYearRequired = Value
        End Set
    End Property

    ''' <summary>
    ''' DerivePeriod1 to DerivePriorPrior13 are pass-through properties whose names must match the
    ''' strings used in SetFieldPropertyMappings exactly, since the map names them as text.
    ''' </summary>
    Public Property DerivePeriod1() As String
        Get
            DerivePeriod1 = mstrDerivePeriod1
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod1 = Value
        End Set
    End Property

    Public Property DerivePeriod2() As String
        Get
            DerivePeriod2 = mstrDerivePeriod2
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod2 = Value
        End Set
    End Property

    Public Property DerivePeriod3() As String
        Get
            DerivePeriod3 = mstrDerivePeriod3
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod3 = Value
        End Set
    End Property

    Public Property DerivePeriod4() As String
        Get
            DerivePeriod4 = mstrDerivePeriod4
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod4 = Value
        End Set
    End Property

    Public Property DerivePeriod5() As String
        Get
            DerivePeriod5 = mstrDerivePeriod5
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod5 = Value
        End Set
    End Property

    Public Property DerivePeriod6() As String
        Get
            DerivePeriod6 = mstrDerivePeriod6
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod6 = Value
        End Set
    End Property

    Public Property DerivePeriod7() As String
        Get
            DerivePeriod7 = mstrDerivePeriod7
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod7 = Value
        End Set
    End Property

    Public Property DerivePeriod8() As String
        Get
            DerivePeriod8 = mstrDerivePeriod8
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod8 = Value
        End Set
    End Property

    Public Property DerivePeriod9() As String
        Get
            DerivePeriod9 = mstrDerivePeriod9
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod9 = Value
        End Set
    End Property

    Public Property DerivePeriod10() As String
        Get
            DerivePeriod10 = mstrDerivePeriod10
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod10 = Value
        End Set
    End Property

    Public Property DerivePeriod11() As String
        Get
            DerivePeriod11 = mstrDerivePeriod11
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod11 = Value
        End Set
    End Property

    Public Property DerivePeriod12() As String
        Get
            DerivePeriod12 = mstrDerivePeriod12
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod12 = Value
        End Set
    End Property

    Public Property DerivePeriod13() As String
        Get
            DerivePeriod13 = mstrDerivePeriod13
        End Get
        Set(ByVal Value As String)
            mstrDerivePeriod13 = Value
        End Set
    End Property

    Public Property DerivePrior1() As String
        Get
            DerivePrior1 = mstrDerivePrior1
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior1 = Value
        End Set
    End Property

    Public Property DerivePrior2() As String
        Get
            DerivePrior2 = mstrDerivePrior2
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior2 = Value
        End Set
    End Property

    Public Property DerivePrior3() As String
        Get
            DerivePrior3 = mstrDerivePrior3
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior3 = Value
        End Set
    End Property

    Public Property DerivePrior4() As String
        Get
            DerivePrior4 = mstrDerivePrior4
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior4 = Value
        End Set
    End Property

    Public Property DerivePrior5() As String
        Get
            DerivePrior5 = mstrDerivePrior5
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior5 = Value
        End Set
    End Property

    Public Property DerivePrior6() As String
        Get
            DerivePrior6 = mstrDerivePrior6
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior6 = Value
        End Set
    End Property

    Public Property DerivePrior7() As String
        Get
            DerivePrior7 = mstrDerivePrior7
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior7 = Value
        End Set
    End Property

    Public Property DerivePrior8() As String
        Get
            DerivePrior8 = mstrDerivePrior8
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior8 = Value
        End Set
    End Property

    Public Property DerivePrior9() As String
        Get
            DerivePrior9 = mstrDerivePrior9
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior9 = Value
        End Set
    End Property

    Public Property DerivePrior10() As String
        Get
            DerivePrior10 = mstrDerivePrior10
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior10 = Value
        End Set
    End Property

    Public Property DerivePrior11() As String
        Get
            DerivePrior11 = mstrDerivePrior11
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior11 = Value
        End Set
    End Property

    Public Property DerivePrior12() As String
        Get
            DerivePrior12 = mstrDerivePrior12
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior12 = Value
        End Set
    End Property

    Public Property DerivePrior13() As String
        Get
            DerivePrior13 = mstrDerivePrior13
        End Get
        Set(ByVal Value As String)
            mstrDerivePrior13 = Value
        End Set
    End Property

    Public Property DerivePriorPrior1() As String
        Get
            DerivePriorPrior1 = mstrDerivePriorPrior1
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior1 = Value
        End Set
    End Property

    Public Property DerivePriorPrior2() As String
        Get
            DerivePriorPrior2 = mstrDerivePriorPrior2
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior2 = Value
        End Set
    End Property

    Public Property DerivePriorPrior3() As String
        Get
            DerivePriorPrior3 = mstrDerivePriorPrior3
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior3 = Value
        End Set
    End Property

    Public Property DerivePriorPrior4() As String
        Get
            DerivePriorPrior4 = mstrDerivePriorPrior4
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior4 = Value
        End Set
    End Property

    Public Property DerivePriorPrior5() As String
        Get
            DerivePriorPrior5 = mstrDerivePriorPrior5
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior5 = Value
        End Set
    End Property

    Public Property DerivePriorPrior6() As String
        Get
            DerivePriorPrior6 = mstrDerivePriorPrior6
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior6 = Value
        End Set
    End Property

    Public Property DerivePriorPrior7() As String
        Get
            DerivePriorPrior7 = mstrDerivePriorPrior7
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior7 = Value
        End Set
    End Property

    Public Property DerivePriorPrior8() As String
        Get
            DerivePriorPrior8 = mstrDerivePriorPrior8
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior8 = Value
        End Set
    End Property

    Public Property DerivePriorPrior9() As String
        Get
            DerivePriorPrior9 = mstrDerivePriorPrior9
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior9 = Value
        End Set
    End Property

    Public Property DerivePriorPrior10() As String
        Get
            DerivePriorPrior10 = mstrDerivePriorPrior10
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior10 = Value
        End Set
    End Property

    Public Property DerivePriorPrior11() As String
        Get
            DerivePriorPrior11 = mstrDerivePriorPrior11
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior11 = Value
        End Set
    End Property

    Public Property DerivePriorPrior12() As String
        Get
            DerivePriorPrior12 = mstrDerivePriorPrior12
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior12 = Value
        End Set
    End Property

    Public Property DerivePriorPrior13() As String
        Get
            DerivePriorPrior13 = mstrDerivePriorPrior13
        End Get
        Set(ByVal Value As String)
            mstrDerivePriorPrior13 = Value
        End Set
    End Property

    ''' <summary>
    ''' The DeriveVariable property names also have to keep the exact pattern "DeriveVariable" plus
    ''' 1 to 20, because DeriveUserSelectVariables reads them by building that name at run time.
    ''' </summary>
    Public Property DeriveVariable1() As String
        Get
            DeriveVariable1 = mstrDeriveVariable1
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable1 = Value
        End Set
    End Property

    Public Property DeriveVariable2() As String
        Get
            DeriveVariable2 = mstrDeriveVariable2
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable2 = Value
        End Set
    End Property

    Public Property DeriveVariable3() As String
        Get
            DeriveVariable3 = mstrDeriveVariable3
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable3 = Value
        End Set
    End Property

    Public Property DeriveVariable4() As String
        Get
            DeriveVariable4 = mstrDeriveVariable4
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable4 = Value
        End Set
    End Property

    Public Property DeriveVariable5() As String
        Get
            DeriveVariable5 = mstrDeriveVariable5
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable5 = Value
        End Set
    End Property

    Public Property DeriveVariable6() As String
        Get
            DeriveVariable6 = mstrDeriveVariable6
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable6 = Value
        End Set
    End Property

    Public Property DeriveVariable7() As String
        Get
            DeriveVariable7 = mstrDeriveVariable7
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable7 = Value
        End Set
    End Property

    Public Property DeriveVariable8() As String
        Get
            DeriveVariable8 = mstrDeriveVariable8
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable8 = Value
        End Set
    End Property

    Public Property DeriveVariable9() As String
        Get
            DeriveVariable9 = mstrDeriveVariable9
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable9 = Value
        End Set
    End Property

    Public Property DeriveVariable10() As String
        Get
            DeriveVariable10 = mstrDeriveVariable10
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable10 = Value
        End Set
    End Property

    Public Property DeriveVariable11() As String
        Get
            DeriveVariable11 = mstrDeriveVariable11
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable11 = Value
        End Set
    End Property

    Public Property DeriveVariable12() As String
        Get
            DeriveVariable12 = mstrDeriveVariable12
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable12 = Value
        End Set
    End Property

    Public Property DeriveVariable13() As String
        Get
            DeriveVariable13 = mstrDeriveVariable13
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable13 = Value
        End Set
    End Property

    Public Property DeriveVariable14() As String
        Get
            DeriveVariable14 = mstrDeriveVariable14
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable14 = Value
        End Set
    End Property

    Public Property DeriveVariable15() As String
        Get
            DeriveVariable15 = mstrDeriveVariable15
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable15 = Value
        End Set
    End Property

    Public Property DeriveVariable16() As String
        Get
            DeriveVariable16 = mstrDeriveVariable16
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable16 = Value
        End Set
    End Property

    Public Property DeriveVariable17() As String
        Get
            DeriveVariable17 = mstrDeriveVariable17
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable17 = Value
        End Set
    End Property

    Public Property DeriveVariable18() As String
        Get
            DeriveVariable18 = mstrDeriveVariable18
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable18 = Value
        End Set
    End Property

    Public Property DeriveVariable19() As String
        Get
            DeriveVariable19 = mstrDeriveVariable19
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable19 = Value
        End Set
    End Property

    Public Property DeriveVariable20() As String
        Get
            DeriveVariable20 = mstrDeriveVariable20
        End Get
        Set(ByVal Value As String)
            mstrDeriveVariable20 = Value
        End Set
    End Property

    ''' <summary>
    ''' Mapped to extra_int_1 and only stored here.
    ''' </summary>
    Public Property MainAccountCharCount() As Long
        Get
            MainAccountCharCount = mlngMainAccountCharCount
        End Get
        Set(ByVal Value As Long)
            mlngMainAccountCharCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilt on every read, so callers get a fresh list each time and changes to it are not kept.
    ''' </summary>
    Public ReadOnly Property DeriveUserSelectVariables() As System.Collections.ArrayList
        Get
            Dim arr As New System.Collections.ArrayList
            Dim intCount As Long
            Dim objDerivedVariable As ALDerivedVariableInfo
            Dim strDeriveVariable As String
            ' Walks slots 1 to 20 in order, so the result keeps slot order; for example, user
            ' variables in slots 3 and 7 come back as items 0 and 1.
            For intCount = 1 To 20
                ' CallByName looks up the property by name at run time. Renaming a DeriveVariable
                ' property compiles but then fails here with a missing-member error.
                strDeriveVariable = CallByName(Me, "DeriveVariable" & intCount.ToString, CallType.Get)
                If Not String.IsNullOrEmpty(strDeriveVariable) Then
                    ' Upper-cases before testing, so "uservar||abc" matches as well as
                    ' "USERVAR||abc". Values such as "USER" or "USERVAR|" without the double bar
                    ' are skipped here.
                    If (strDeriveVariable.ToUpper.StartsWith("USERVAR||")) Then
                        objDerivedVariable = New ALDerivedVariableInfo(strDeriveVariable)
                        arr.Add(objDerivedVariable)
                    End If
                End If
            Next
            ' Returns an empty list, never Nothing, when no slot matches.
            DeriveUserSelectVariables = arr
        End Get
    End Property

    Public Property AllowLoadFromPriorDB() As Boolean
        Get
            AllowLoadFromPriorDB = mblnAllowLoadFromPriorDB
        End Get
        Set(ByVal Value As Boolean)
            mblnAllowLoadFromPriorDB = Value
        End Set
    End Property

    ''' <summary>
    ''' AllowLoadPriorIntoCurrent, DoesNotRequiresRetainedIncomeDerivation and RequiresYear are Long
    ''' values mapped to extra_int_2 to extra_int_4 and only stored here.
    ''' </summary>
    Public Property AllowLoadPriorIntoCurrent() As Long
        Get
            AllowLoadPriorIntoCurrent = mlngAllowLoadPriorIntoCurrent
        End Get
        Set(ByVal Value As Long)
            mlngAllowLoadPriorIntoCurrent = Value
        End Set
    End Property

    Public Property DoesNotRequiresRetainedIncomeDerivation() As Long
        Get
            DoesNotRequiresRetainedIncomeDerivation = mlngDoesNotRequiresRetainedIncomeDerivation
        End Get
        Set(ByVal Value As Long)
            mlngDoesNotRequiresRetainedIncomeDerivation = Value
        End Set
    End Property

    Public Property RequiresYear() As Long
        Get
            RequiresYear = mlngRequiresYear
        End Get
        Set(ByVal Value As Long)
            mlngRequiresYear = Value
        End Set
    End Property

    Public Property JournalExportFormatMask() As String
        Get
            JournalExportFormatMask = mstrJournalExportFormatMask
        End Get
        Set(ByVal Value As String)
            mstrJournalExportFormatMask = Value
        End Set
    End Property

    Public Property RemoteDataCollectorGUID() As String
        Get
            RemoteDataCollectorGUID = mstrRemoteDataCollectorGUID
        End Get
        Set(ByVal Value As String)
            mstrRemoteDataCollectorGUID = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from etl_metadata_ver on database loads and from the ReportSetVersionID element on
    ''' XML loads; UpdateExistingPackage copies the file's value onto the stored record.
    ''' </summary>
    Public Property ReportSetVersionID() As Long
        Get
            Return mlngReportSetVersionID
        End Get
        Set(ByVal value As Long)
            mlngReportSetVersionID = value
        End Set
    End Property

    ''' <summary>
    ''' This record has no child objects, so the base-class child hooks have empty bodies.
    ''' </summary>
    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

    ''' <summary>
    ''' The new instance shares this object's connection string and is always in connected mode.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New ALSoftwarePackage(MyBase.ConnectionString)
    End Function

    Protected Overrides Sub SetChildObjectExposers()

    End Sub

    ''' <summary>
    ''' Each entry pairs a column name with a property name as text, and the format enum picks how
    ''' the value is written into SQL. A misspelt property name is not caught by the compiler.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("guid_key", "GuidKey", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("code", "Code", CData.SQLFormatEnum.FormatAsString)
        ' Going through the ConnectionTypeId property means any assignment through this mapping
        ' runs the database check in its setter.
        MyBase.AddFieldPropertyMap("connection_type_id", "ConnectionTypeId", CData.SQLFormatEnum.FormatAsNumber)

        MyBase.AddFieldPropertyMap("auto_conn_server_default", "AutoConnServerDefault", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("auto_conn_catalog_default", "AutoConnCatalogDefault", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("auto_conn_user_default", "AutoConnUserDefault", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("auto_conn_password_default", "AutoConnPasswordDefault", CData.SQLFormatEnum.FormatAsString)

        ' Boolean properties such as this one are written with FormatAsNumber.
        MyBase.AddFieldPropertyMap("auto_conn_use_auto_create_pvdb", "UseAutoCreatePVDB", CData.SQLFormatEnum.FormatAsNumber)

        MyBase.AddFieldPropertyMap("metadata_cab", "MetaDataCab", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("templates_cab", "TemplatesCab", CData.SQLFormatEnum.FormatAsString)
        ' This mapping ties the version compared in UpdateExistingPackages to the
        ' ReportSetVersionID property.
        MyBase.AddFieldPropertyMap("etl_metadata_ver", "ReportSetVersionID", CData.SQLFormatEnum.FormatAsNumber)

        MyBase.AddFieldPropertyMap("audit_year_required", "AuditYearRequired", CData.SQLFormatEnum.FormatAsNumber)

        MyBase.AddFieldPropertyMap("audit_period1_derivation", "DerivePeriod1", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period2_derivation", "DerivePeriod2", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period3_derivation", "DerivePeriod3", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period4_derivation", "DerivePeriod4", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period5_derivation", "DerivePeriod5", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period6_derivation", "DerivePeriod6", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period7_derivation", "DerivePeriod7", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period8_derivation", "DerivePeriod8", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period9_derivation", "DerivePeriod9", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period10_derivation", "DerivePeriod10", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period11_derivation", "DerivePeriod11", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period12_derivation", "DerivePeriod12", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_period13_derivation", "DerivePeriod13", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior1_derivation", "DerivePrior1", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior2_derivation", "DerivePrior2", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior3_derivation", "DerivePrior3", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior4_derivation", "DerivePrior4", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior5_derivation", "DerivePrior5", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior6_derivation", "DerivePrior6", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior7_derivation", "DerivePrior7", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior8_derivation", "DerivePrior8", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior9_derivation", "DerivePrior9", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior10_derivation", "DerivePrior10", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior11_derivation", "DerivePrior11", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior12_derivation", "DerivePrior12", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior13_derivation", "DerivePrior13", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior1_derivation", "DerivePriorPrior1", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior2_derivation", "DerivePriorPrior2", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior3_derivation", "DerivePriorPrior3", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior4_derivation", "DerivePriorPrior4", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior5_derivation", "DerivePriorPrior5", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior6_derivation", "DerivePriorPrior6", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior7_derivation", "DerivePriorPrior7", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior8_derivation", "DerivePriorPrior8", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior9_derivation", "DerivePriorPrior9", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior10_derivation", "DerivePriorPrior10", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior11_derivation", "DerivePriorPrior11", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior12_derivation", "DerivePriorPrior12", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("audit_prior_prior13_derivation", "DerivePriorPrior13", CData.SQLFormatEnum.FormatAsString)

        MyBase.AddFieldPropertyMap("variable1_derivation", "DeriveVariable1", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable2_derivation", "DeriveVariable2", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable3_derivation", "DeriveVariable3", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable4_derivation", "DeriveVariable4", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable5_derivation", "DeriveVariable5", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable6_derivation", "DeriveVariable6", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable7_derivation", "DeriveVariable7", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable8_derivation", "DeriveVariable8", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable9_derivation", "DeriveVariable9", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable10_derivation", "DeriveVariable10", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable11_derivation", "DeriveVariable11", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable12_derivation", "DeriveVariable12", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable13_derivation", "DeriveVariable13", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable14_derivation", "DeriveVariable14", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable15_derivation", "DeriveVariable15", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable16_derivation", "DeriveVariable16", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable17_derivation", "DeriveVariable17", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable18_derivation", "DeriveVariable18", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable19_derivation", "DeriveVariable19", CData.SQLFormatEnum.FormatAsString)
        MyBase.AddFieldPropertyMap("variable20_derivation", "DeriveVariable20", CData.SQLFormatEnum.FormatAsString)

        ' The column name differs from the property name, so searches and raw SQL must use
        ' allow_load_prior_from_diff_db.
        MyBase.AddFieldPropertyMap("allow_load_prior_from_diff_db", "AllowLoadFromPriorDB", CData.SQLFormatEnum.FormatAsNumber)

        MyBase.AddFieldPropertyMap("journal_export_format", "JournalExportFormatMask", CData.SQLFormatEnum.FormatAsString)

        MyBase.AddFieldPropertyMap("remote_data_collect_guid", "RemoteDataCollectorGUID", CData.SQLFormatEnum.FormatAsString)

        ' The extra_int_* columns are generic; the property names given here are the only place
        ' they gain meaning.
        MyBase.AddFieldPropertyMap("extra_int_1", "MainAccountCharCount", CData.SQLFormatEnum.FormatAsNumber)

        MyBase.AddFieldPropertyMap("extra_int_2", "AllowLoadPriorIntoCurrent", CData.SQLFormatEnum.FormatAsNumber)
        MyBase.AddFieldPropertyMap("extra_int_3", "DoesNotRequiresRetainedIncomeDerivation", CData.SQLFormatEnum.FormatAsNumber)
        ' extra int 4 used on DW to show whether or not the user is required to enter a year (used in Quickbooks)
        MyBase.AddFieldPropertyMap("extra_int_4", "RequiresYear", CData.SQLFormatEnum.FormatAsNumber)

    End Sub

    ''' <summary>
    ''' Registers ConnectionTypeId as a key whose related object is ConnectionType, edited by lookup
    ''' against CSAASConnectionType rows on the same connection.
    ''' </summary>
    Protected Overrides Sub SetForeignObjectExposers()
        Me.AddForeignObjectExposer("ConnectionTypeId", "ConnectionType", GUIEditMethodEnum.ForeignObjectLookup, New CSAASConnectionType(MyBase.ConnectionString))
    End Sub

    ''' <summary>
    ''' No master relation exists for this record; the body is empty, so the function returns
    ''' Nothing.
    ''' </summary>
    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

    End Function

    ''' <summary>
    ''' Writes this object as XML so DePersistsFromFile and the folder scans can read it back.
    ''' </summary>
    Public Sub PersistsToFile(ByVal FileName As String)
        ' FileMode.Create replaces any existing file of the same name.
        Dim objFStream As New FileStream(FileName, FileMode.Create)
        Dim objNameSpaces As New XmlSerializerNamespaces
        ' An empty prefix/namespace pair stops the serializer from adding the default xsi and xsd
        ' namespace declarations to the root element.
        objNameSpaces.Add("", "")
        Dim objXMLSerializer As New XmlSerializer(GetType(ALSoftwarePackage))
        objXMLSerializer.Serialize(objFStream, Me, objNameSpaces)
        objFStream.Close()
        objFStream.Dispose()
    End Sub
    ''' <summary>
    ''' Uses nothing from the current instance; it returns a new object built by XmlSerializer
    ''' through the parameterless constructor, then filled from the file.
    ''' </summary>
    Public Function DePersistsFromFile(ByVal FileName As String) As ALSoftwarePackage
        ' FileMode.Open throws if the file does not exist.
        Dim objFStream As New FileStream(FileName, FileMode.Open)
        Dim objNameSpaces As New XmlSerializerNamespaces
        objNameSpaces.Add("", "")
        Dim objXMLSerializer As New XmlSerializer(GetType(ALSoftwarePackage))
        Dim objSoftwarePackage As ALSoftwarePackage
        Try
            ' Deserialize returns Object and the assignment relies on an implicit cast. A file
            ' whose root is another type throws here, and the Finally block still closes the
            ' stream.
            objSoftwarePackage = objXMLSerializer.Deserialize(objFStream)
        Finally
            objFStream.Close()
            objFStream.Dispose()
        End Try
        ' Deserialized objects are in disconnected mode and carry the config.svd connection
        ' string.
        DePersistsFromFile = objSoftwarePackage

    End Function

    ''' <summary>
    ''' Adds packages that are not yet in the table, one per file in the top level of UpdateFilePath
    ''' matching the wildcard.
    ''' </summary>
    Public Sub LoadNewPackages(ByVal UpdateFilePath As String, ByVal UpdateFileWildCard As String)
        Dim strCurFile As String
        Dim strName As String
        Dim strGUID As String
        Dim objData As New CData(MyBase.ConnectionString)
        ' A row matching either the name or the GUID counts as existing, so a file that shares
        ' only its name with a stored package is still skipped.
        Const strAddSQL As String = "SELECT COUNT(*) FROM software_package_type WHERE name = '{0}' OR guid_key = '{1}'"
        Dim strSQL As String

        Try
            ' Subfolders are not searched, and each file is opened twice by GetXMLElement before
            ' any deserializing.
            For Each strCurFile In My.Computer.FileSystem.GetFiles(UpdateFilePath, FileIO.SearchOption.SearchTopLevelOnly, UpdateFileWildCard)
                strName = GetXMLElement(strCurFile, "Name")
                strGUID = GetXMLElement(strCurFile, "GuidKey")

                ' Doubling single quotes keeps a name such as O'Brien inside the SQL string
                ' literal: it becomes O''Brien. If the element is missing, GetXMLElement yields
                ' Nothing and Replace turns it into an empty string.
                strSQL = String.Format(strAddSQL, Replace(strName, "'", "''"), Replace(strGUID, "'", "''"))
                ' Only a count of exactly zero loads the file. An exception from the load ends the
                ' whole loop, so later files are not processed.
                If CLng(objData.ExecuteScalar(strSQL)) = 0 Then
                    LoadNewPackage(strCurFile)
                End If
            Next
        Catch ex As Exception
            ' The original exception is replaced by one whose message appends the failing file
            ' path; the inner stack trace is not kept.
            Throw New Exception(ex.Message & vbCrLf & vbCrLf & strCurFile)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes stored packages whose report set version is lower than the version in the matching
    ''' XML file; AdaptesFolder is passed on as the root of the per-package adapter folders.
    ''' </summary>
    Public Sub UpdateExistingPackages(ByVal UpdateFilePath As String, ByVal UpdateFileWildCard As String, ByVal AdaptesFolder As String)
        Dim strCurFile As String
        Dim strName As String
        Dim strGUID As String
        Dim lngETLMetaDataVersion As Long
        Dim strSQL As String
        Dim objData As New CData(MyBase.ConnectionString)


        ' ISNULL and IIF treat a null etl_metadata_ver as 0 before CLNG. For example, a stored 3
        ' and a file value of 5 give 3 < 5 and a count of 1, while a null stored value and a file
        ' value of 0 give 0 < 0 and no update.
        Const strUpdateSQL As String = "SELECT COUNT(*) FROM software_package_type WHERE (name = '{0}' OR guid_key = '{1}') AND (CLNG(IIF(ISNULL(etl_metadata_ver),'0',etl_metadata_ver)) < {2})"
        Try
            For Each strCurFile In My.Computer.FileSystem.GetFiles(UpdateFilePath, FileIO.SearchOption.SearchTopLevelOnly, UpdateFileWildCard)
                strName = GetXMLElement(strCurFile, "Name")
                strGUID = GetXMLElement(strCurFile, "GuidKey")
                ' The file's ReportSetVersionID text, passed through MapNull with 0 and then CLng,
                ' becomes the threshold in the query; text that CLng cannot convert throws and
                ' stops the loop.
                lngETLMetaDataVersion = CLng(MapNull(GetXMLElement(strCurFile, "ReportSetVersionID"), 0))

                'See if it exists and is of older version
                strSQL = String.Format(strUpdateSQL, Replace(strName, "'", "''"), Replace(strGUID, "'", "''"), lngETLMetaDataVersion)
                ' The query matches on name or GUID, but UpdateExistingPackage looks the record up
                ' by GUID only, so a match on name alone ends in no change.
                If CLng(objData.ExecuteScalar(strSQL)) > 0 Then
                    UpdateExistingPackage(strCurFile, AdaptesFolder)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & vbCrLf & strCurFile)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one package from an XML file; the caller checks first that it is not already stored.
    ''' </summary>
    Public Sub LoadNewPackage(ByVal Filename As String)
        Dim objNewSoftwarePackage As ALSoftwarePackage
        Dim strWhereAmI As String
        Try
            ' The returned object comes from the parameterless constructor, so the Save below runs
            ' on an object holding the config.svd connection string, not this instance's.
            objNewSoftwarePackage = DePersistsFromFile(Filename)

            ' Raised before Save, so handlers are told of the package even if the save then fails.
            RaiseEvent NewSoftwarePackageTypeAdded(objNewSoftwarePackage.Name)

            ' The new object saves itself and Me is left unchanged.
            objNewSoftwarePackage.Save()
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & vbCrLf & strWhereAmI)
        End Try
    End Sub

    ''' <summary>
    ''' Brings one stored package up to the version in the file: deletes its cached adapter files
    ''' and saves the new version number.
    ''' </summary>
    Public Sub UpdateExistingPackage(ByVal Filename As String, ByVal AdaptersPath As String)
        Dim objPersistedSoftwarePackage As ALSoftwarePackage
        Dim strWhereAmI As String

        Try
            Dim strSVDFile As String
            Dim strTemplatesFile As String
            Dim objSoftwarePackage As New ALSoftwarePackage(MyBase.ConnectionString)
            objPersistedSoftwarePackage = DePersistsFromFile(Filename)
            ' The lookup runs on a connected instance, so the record found uses this object's
            ' connection string; Nothing here skips everything below.
            objSoftwarePackage = objSoftwarePackage.GetByGUID(objPersistedSoftwarePackage.GuidKey)
            'Kill the current files
            If Not objSoftwarePackage Is Nothing Then
                ' Only the version number is taken from the file; every other stored field keeps
                ' its database value.
                objSoftwarePackage.ReportSetVersionID = objPersistedSoftwarePackage.ReportSetVersionID
                ' The adapter folder is AdaptersPath followed directly by the package Code and
                ' then passed through WrapPath, so AdaptersPath must already end the way WrapPath
                ' expects before Code is appended.
                strSVDFile = WrapPath(AdaptersPath & objSoftwarePackage.Code) & "evdavia.svd"
                If File.Exists(strSVDFile) Then
                    Try
                        File.Delete(strSVDFile)
                    Catch ex As Exception
                        Throw New Exception("Error occurred trying to delete the file " & strSVDFile & "." & Environment.NewLine & Environment.NewLine & ex.Message)
                    End Try
                End If
                ' The whole Templates folder is deleted recursively.
                strTemplatesFile = WrapPath(AdaptersPath & objSoftwarePackage.Code) & "Templates"
                If Directory.Exists(strTemplatesFile) Then
                    Try
                        Directory.Delete(strTemplatesFile, True)
                    Catch ex As Exception
                        Throw New Exception("Error occurred trying to delete the folder " & strTemplatesFile & "." & Environment.NewLine & Environment.NewLine & ex.Message)
                    End Try
                End If

                ' Raised after the files are gone and before Save, so a failing Save still leaves
                ' the files deleted and the version unchanged in the table.
                RaiseEvent SoftwarePackageTypeUpdated(objSoftwarePackage.Name)
                objSoftwarePackage.Save()
            End If

            ' Clearing the references has no effect beyond this method.
            objSoftwarePackage = Nothing
            objPersistedSoftwarePackage = Nothing
        Catch ex As Exception
            Throw New Exception(ex.Message & vbCrLf & vbCrLf & strWhereAmI)
        End Try
    End Sub
    ''' <summary>
    ''' Streams the file and returns the text of the first element named ElementName in document
    ''' order. If none is found, the loop ends and the function returns Nothing.
    ''' </summary>
    Private Function GetXMLElement(ByVal FileName As String, ByVal ElementName As String) As String
        Dim objXMLReader As New XmlTextReader(FileName)
        Dim strElementVal As String
        ' With no resolver, external resources such as DTDs referenced by the file are not
        ' fetched.
        objXMLReader.XmlResolver = Nothing
        Try
        While objXMLReader.Read
            If objXMLReader.NodeType = XmlNodeType.Element Then
                ' The name test is exact and case-sensitive, so "guidkey" would not match the
                ' GuidKey element.
                If (objXMLReader.Name = ElementName) Then
                    ' ReadString returns the element's text content; an element that is empty or
                    ' has child elements first yields an empty string.
                    strElementVal = objXMLReader.ReadString
                    objXMLReader.Close()
                    Return strElementVal
                End If
            End If
        End While
        Finally
            objXMLReader.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds a one-criterion search in the two-row array form GetSearchedListOf takes: row 0 holds
    ''' the property name and row 1 the value.
    ''' </summary>
    Public Function GetByGUID(ByVal GUID As String) As ALSoftwarePackage
        ' Bounds (1, 0) give two rows and one column, which is a single search criterion.
        Dim arrSearch(1, 0) As Object
        Dim alResults As ArrayList
        arrSearch(0, 0) = "GuidKey"
        arrSearch(1, 0) = GUID
        alResults = MyBase.GetSearchedListOf(CType(arrSearch, Array))

        ' When several rows match, only the first element of the list is returned; an empty list
        ' gives Nothing.
        If alResults.Count > 0 Then
            GetByGUID = CType(alResults(0), ALSoftwarePackage)
        Else
            GetByGUID = Nothing
        End If
    End Function

    ''' <summary>
    ''' Same search shape as GetByGUID, keyed on the Name property; Nothing when no row matches.
    ''' </summary>
    Public Function GetByName(ByVal Name As String) As ALSoftwarePackage
        Dim arrSearch(1, 0) As Object
        Dim alResults As ArrayList
        arrSearch(0, 0) = "Name"
        arrSearch(1, 0) = Name
        alResults = MyBase.GetSearchedListOf(CType(arrSearch, Array))

        If alResults.Count > 0 Then
            GetByName = CType(alResults(0), ALSoftwarePackage)
        Else
            GetByName = Nothing
        End If
    End Function

    ''' <summary>
    ''' The prefix checks in these methods are case-sensitive and throw when Code is Nothing.
    ''' </summary>
    Public Function IsPastelPartner() As Boolean
        If Me.Code.StartsWith("PAS_ACC") Then
            IsPastelPartner = True
        Else
            IsPastelPartner = False
        End If
    End Function

    Public Function IsPastelEvolution() As Boolean
        If Me.Code.StartsWith("PAS_EVO") Then
            IsPastelEvolution = True
        Else
            IsPastelEvolution = False
        End If
    End Function

    ''' <summary>
    ''' Each versioned check also needs the plain PAS_ACC prefix, which PastelVersion tests first.
    ''' </summary>
    Public Function IsPastelPartner52() As Boolean
        If Me.Code.StartsWith("PAS_ACC_52") Then
            IsPastelPartner52 = True
        Else
            IsPastelPartner52 = False
        End If
    End Function

    Public Function IsPastelPartner60() As Boolean
        If Me.Code.StartsWith("PAS_ACC_60") Then
            IsPastelPartner60 = True
        Else
            IsPastelPartner60 = False
        End If
    End Function

    Public Function IsPastelPartner2004() As Boolean
        If Me.Code.StartsWith("PAS_ACC_2004") Then
            IsPastelPartner2004 = True
        Else
            IsPastelPartner2004 = False
        End If
    End Function

    Public Function IsPastelPartner2005() As Boolean
        If Me.Code.StartsWith("PAS_ACC_2005") Then
            IsPastelPartner2005 = True
        Else
            IsPastelPartner2005 = False
        End If
    End Function

    Public Function IsPastelPartner2007() As Boolean
        If Me.Code.StartsWith("PAS_ACC_2007") Then
            IsPastelPartner2007 = True
        Else
            IsPastelPartner2007 = False
        End If
    End Function

    Public Function IsPastelPartner2009() As Boolean
        If Me.Code.StartsWith("PAS_ACC_2009") Then
            IsPastelPartner2009 = True
        Else
            IsPastelPartner2009 = False
        End If
    End Function

    ''' <summary>
    ''' Maps the PAS_ACC code family to a number, for example "PAS_ACC_2007_X" gives 9 and
    ''' "PAS_ACC_60" gives 6.
    ''' </summary>
    Public Function PastelVersion() As Long
        ' Codes outside the PAS_ACC family, such as ones starting PAS_EVO, fall straight to -1
        ' below.
        If Me.IsPastelPartner Then
            If Me.IsPastelPartner2009 Then
                PastelVersion = 10
            ElseIf Me.IsPastelPartner2007 Then
                PastelVersion = 9
            ElseIf Me.IsPastelPartner2005 Then
                PastelVersion = 8
            ElseIf Me.IsPastelPartner2004 Then
                PastelVersion = 7
            ElseIf Me.IsPastelPartner60 Then
                PastelVersion = 6
            ElseIf Me.IsPastelPartner52 Then
                PastelVersion = 5
            Else
                ' A PAS_ACC code with an unlisted suffix, such as "PAS_ACC_40", also gives -1.
                PastelVersion = -1
            End If
        Else
            PastelVersion = -1
        End If
    End Function

    ''' <summary>
    ''' True for codes starting Z_MANUAL_ or Z_CSV.
    ''' </summary>
    Public ReadOnly Property SupportsAccountantsPackOnly() As Boolean
        Get
            ' Or does not short-circuit, so both prefix checks run and both need Code to be set.
            If Me.UsesManualTrialBalanceEntry Or Me.UsesCSVLoad Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The trailing underscore matters: "Z_MANUAL_TB" matches, "Z_MANUALTB" does not.
    ''' </summary>
    Public ReadOnly Property UsesManualTrialBalanceEntry() As Boolean
        Get
            If Me.Code.StartsWith("Z_MANUAL_") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' No underscore follows Z_CSV, so any code starting with those five characters matches, such
    ''' as "Z_CSVX".
    ''' </summary>
    Public ReadOnly Property UsesCSVLoad() As Boolean
        Get
            If Me.Code.StartsWith("Z_CSV") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' True when any of the twenty DeriveVariable slots starts with "USER" in upper case; this test
    ''' differs from DeriveUserSelectVariables.
    ''' </summary>
    Public ReadOnly Property RequiresUserVariableEntry() As Boolean
        Get
            ' If all twenty slots are null or empty, the getter returns False without the prefix
            ' test.
            If Not String.IsNullOrEmpty(Me.DeriveVariable1) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable2) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable3) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable4) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable5) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable6) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable7) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable8) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable9) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable10) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable11) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable12) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable13) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable14) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable15) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable16) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable17) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable18) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable19) Or
            Not String.IsNullOrEmpty(Me.DeriveVariable20) Then

                ' The prefix test is case-sensitive and needs only "USER", so "USERX" counts here
                ' but is not listed by DeriveUserSelectVariables, while "uservar||a" is listed
                ' there but does not count here. If() replaces Nothing with an empty string so
                ' StartsWith cannot throw.
                If If(Me.DeriveVariable1, "").StartsWith("USER") Or
                If(Me.DeriveVariable2, "").StartsWith("USER") Or
                If(Me.DeriveVariable3, "").StartsWith("USER") Or
                If(Me.DeriveVariable4, "").StartsWith("USER") Or
                If(Me.DeriveVariable5, "").StartsWith("USER") Or
                If(Me.DeriveVariable6, "").StartsWith("USER") Or
                If(Me.DeriveVariable7, "").StartsWith("USER") Or
                If(Me.DeriveVariable8, "").StartsWith("USER") Or
                If(Me.DeriveVariable9, "").StartsWith("USER") Or
                If(Me.DeriveVariable10, "").StartsWith("USER") Or
                If(Me.DeriveVariable11, "").StartsWith("USER") Or
                If(Me.DeriveVariable12, "").StartsWith("USER") Or
                If(Me.DeriveVariable13, "").StartsWith("USER") Or
                If(Me.DeriveVariable14, "").StartsWith("USER") Or
                If(Me.DeriveVariable15, "").StartsWith("USER") Or
                If(Me.DeriveVariable16, "").StartsWith("USER") Or
                If(Me.DeriveVariable17, "").StartsWith("USER") Or
                If(Me.DeriveVariable18, "").StartsWith("USER") Or
                If(Me.DeriveVariable19, "").StartsWith("USER") Or
                If(Me.DeriveVariable20, "").StartsWith("USER") Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh list on each read: empty in connected mode unless the code uses manual or CSV
    ''' loading.
    ''' </summary>
    Public ReadOnly Property ExcludedReports() As System.Collections.ArrayList
        Get
            ' Outside connected mode the getter returns no list, so callers get Nothing.
            If Me.mblnConnectedMode Then
                Dim strExcludeReports As New System.Collections.ArrayList
                'exclude report guids to be hidden from user and cross linked reports 
                If (Me.UsesManualTrialBalanceEntry() Or Me.UsesCSVLoad()) Then
                    ' Four fixed GUID strings are added as given, in this order.
                    With strExcludeReports
                        .Add("135bf3e3-ae53-4ab9-934b-a9e88ad09a08")
                        .Add("907bf3e3-ae53-4ab9-934b-a9e88ad09a77")
                        .Add("8c14b001-bc0a-4912-8a5f-81d4a0a6f971")
                        .Add("109bf3e3-ae53-4ab9-934b-a4e22ad09a12")
                    End With
                End If

                ' Returns the list even when empty, so connected-mode callers never get Nothing.
                Return strExcludeReports
            End If
        End Get
    End Property


End Class
