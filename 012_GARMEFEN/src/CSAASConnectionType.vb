' Represents one row of the connection_type table, which describes a kind of connection: its name
' and Format, date/time formats, Svr/Cat/Uid/Pswd aliases, a run of numeric support columns,
' license level, driver name and download URL. The plain properties are registered against columns
' in SetFieldPropertyMappings. ServerSelectMethod and CatalogSelectMethod decode the
' colon-separated AddFlags string into eConAddFlags values: the first token describes the server
' and the second the catalog. DriverInstalled and DriverTechnicalName each build a
' FenveLinAccessDriverChecker from Format on every call, so their answers depend on Format already
' being loaded.
Option Strict Off
Option Explicit On 

Imports FENVELIN

Public Class CSAASConnectionType
	Inherits CDataEntity

	'local copy
	Private mstrName As String
	Private mstrFormat As String
	''' <summary>
	''' The capability and flag columns are held as Long rather than Boolean, matching their
	''' eSqlNumber mapping, so any numeric value found in the column is kept as it is.
	''' </summary>
	Private mlngSupportsAsyncExec As Long
	Private mlngSqlStandardId As Long
	Private mstrSvrAlias As String
	Private mstrCatAlias As String
	Private mstrUidAlias As String
	Private mstrPswdAlias As String
	Private mstrDateFormat As String
	Private mstrTimeFormat As String
	Private mstrDatetimeFormat As String
	Private mstrDatetimeDelimeter As String
	''' <summary>
	''' AddFlags is a colon-separated token string read by ServerSelectMethod and
	''' CatalogSelectMethod, which look at its first two tokens only.
	''' </summary>
	Private mstrAddFlags As String
	Private mlngLicenseLevel As Long
	Private mlngLiteralsSupport As Long
	Private mlngDistinctSupport As Long
	Private mlngScalarfuncSupport As Long
	Private mlngSubquerySupport As Long
	Private mlngGroupbySupport As Long
	Private mlngToprowsSupport As Long
	Private mlngMaxrowsSupport As Long
	Private mlngStoredprocSupport As Long
	Private mlngCanPvsAutoConnect As Long
	Private mlngHidden As Long
	Private mstrConnSuffix As String
	Private mlngOlapTypeId As Long
	Private mstrDriverName As String
    Private mlngUseGroupByAlias As Long
    Private mstrDownloadUrl As String

	''' <summary>
	''' Uses the connection string CSAASDB yields for an empty argument.
	''' </summary>
	Public Sub New()
		MyBase.New("connection_type", "id", "ID", New CSAASDB("").ConnectionString, True)
	End Sub

    ''' <summary>
    ''' The caller's connection string passes through CSAASDB before reaching the base. The table,
    ''' key column and ID property are the same as in the parameterless constructor.
    ''' </summary>
    Public Sub New(ConnectionString As String)
		MyBase.New("connection_type", "id", "ID", New CSAASDB(ConnectionString).ConnectionString, True)
	End Sub

	Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

	''' <summary>
	''' Format is also the input for FenveLinAccessDriverChecker in DriverInstalled and
	''' DriverTechnicalName, so changing it changes which driver those two report on.
	''' </summary>
	Public Property Format() As String
        Get
            Format = mstrFormat
        End Get
        Set(ByVal value As String)
            mstrFormat = value
        End Set
    End Property

	Public Property SupportsAsyncExec() As Long
        Get
            SupportsAsyncExec = mlngSupportsAsyncExec
        End Get
        Set(ByVal value As Long)
            mlngSupportsAsyncExec = value
        End Set
    End Property

	Public Property SqlStandardId() As Long
        Get
            SqlStandardId = mlngSqlStandardId
        End Get
        Set(ByVal value As Long)
            mlngSqlStandardId = value
        End Set
    End Property

	Public Property SvrAlias() As String
        Get
            SvrAlias = mstrSvrAlias
        End Get
        Set(ByVal value As String)
            mstrSvrAlias = value
        End Set
    End Property

	Public Property CatAlias() As String
        Get
            CatAlias = mstrCatAlias
        End Get
        Set(ByVal value As String)
            mstrCatAlias = value
        End Set
    End Property

	Public Property UidAlias() As String
        Get
            UidAlias = mstrUidAlias
        End Get
        Set(ByVal value As String)
            mstrUidAlias = value
        End Set
    End Property

	Public Property PswdAlias() As String
        Get
            PswdAlias = mstrPswdAlias
        End Get
        Set(ByVal value As String)
            mstrPswdAlias = value
        End Set
    End Property

	Public Property DateFormat() As String
        Get
            DateFormat = mstrDateFormat
        End Get
        Set(ByVal value As String)
            mstrDateFormat = value
        End Set
    End Property

	Public Property TimeFormat() As String
        Get
            TimeFormat = mstrTimeFormat
        End Get
        Set(ByVal value As String)
            mstrTimeFormat = value
        End Set
    End Property

	Public Property DatetimeFormat() As String
        Get
            DatetimeFormat = mstrDatetimeFormat
        End Get
        Set(ByVal value As String)
            mstrDatetimeFormat = value
        End Set
    End Property

	''' <summary>
	''' The spelling Delimeter matches the datetime_delimeter column string in the mappings, so a
	''' rename must change both together.
	''' </summary>
	Public Property DatetimeDelimeter() As String
        Get
            DatetimeDelimeter = mstrDatetimeDelimeter
        End Get
        Set(ByVal value As String)
            mstrDatetimeDelimeter = value
        End Set
    End Property

	Public Property AddFlags() As String
        Get
            AddFlags = mstrAddFlags
        End Get
        Set(ByVal value As String)
            mstrAddFlags = value
        End Set
    End Property

	Public Property LicenseLevel() As Long
        Get
            LicenseLevel = mlngLicenseLevel
        End Get
        Set(ByVal value As Long)
            mlngLicenseLevel = value
        End Set
    End Property

	Public Property LiteralsSupport() As Long
        Get
            LiteralsSupport = mlngLiteralsSupport
        End Get
        Set(ByVal value As Long)
            mlngLiteralsSupport = value
        End Set
    End Property

	Public Property DistinctSupport() As Long
        Get
            DistinctSupport = mlngDistinctSupport
        End Get
        Set(ByVal value As Long)
            mlngDistinctSupport = value
        End Set
    End Property

	Public Property ScalarfuncSupport() As Long
        Get
            ScalarfuncSupport = mlngScalarfuncSupport
        End Get
        Set(ByVal value As Long)
            mlngScalarfuncSupport = value
        End Set
    End Property

	Public Property SubquerySupport() As Long
        Get
            SubquerySupport = mlngSubquerySupport
        End Get
        Set(ByVal value As Long)
            mlngSubquerySupport = value
        End Set
    End Property

	Public Property GroupbySupport() As Long
        Get
            GroupbySupport = mlngGroupbySupport
        End Get
        Set(ByVal value As Long)
            mlngGroupbySupport = value
        End Set
    End Property

	Public Property ToprowsSupport() As Long
        Get
            ToprowsSupport = mlngToprowsSupport
        End Get
        Set(ByVal value As Long)
            mlngToprowsSupport = value
        End Set
    End Property

	Public Property MaxrowsSupport() As Long
        Get
            MaxrowsSupport = mlngMaxrowsSupport
        End Get
        Set(ByVal value As Long)
            mlngMaxrowsSupport = value
        End Set
    End Property

	Public Property StoredprocSupport() As Long
        Get
            StoredprocSupport = mlngStoredprocSupport
        End Get
        Set(ByVal value As Long)
            mlngStoredprocSupport = value
        End Set
    End Property

	Public Property CanPvsAutoConnect() As Long
        Get
            CanPvsAutoConnect = mlngCanPvsAutoConnect
        End Get
        Set(ByVal value As Long)
            mlngCanPvsAutoConnect = value
        End Set
    End Property

	Public Property Hidden() As Long
        Get
            Hidden = mlngHidden
        End Get
        Set(ByVal value As Long)
            mlngHidden = value
        End Set
    End Property

	Public Property ConnSuffix() As String
        Get
            ConnSuffix = mstrConnSuffix
        End Get
        Set(ByVal value As String)
            mstrConnSuffix = value
        End Set
    End Property

	Public Property OlapTypeId() As Long
        Get
            OlapTypeId = mlngOlapTypeId
        End Get
        Set(ByVal value As Long)
            mlngOlapTypeId = value
        End Set
    End Property

	Public Property DriverName() As String
        Get
            DriverName = mstrDriverName
        End Get
        Set(ByVal value As String)
            mstrDriverName = value
        End Set
    End Property

    ''' <summary>
    ''' This flag is numeric like the other flag columns, not Boolean.
    ''' </summary>
    Public Property UseGroupByAlias() As Long
        Get
            UseGroupByAlias = mlngUseGroupByAlias
        End Get
        Set(ByVal value As Long)
            mlngUseGroupByAlias = value
        End Set
    End Property
	
    ''' <summary>
    ''' The property name differs from both its field mstrDownloadUrl and its column; the mapping
    ''' pairs download_url with DriverDownloadUrl.
    ''' </summary>
    Public Property DriverDownloadUrl() As String
        Get
            DriverDownloadUrl = mstrDownloadUrl
        End Get
        Set(ByVal value As String)
            mstrDownloadUrl = value
        End Set
    End Property

	''' <summary>
	''' Always uses the parameterless constructor, so the new instance gets the default CSAASDB
	''' connection string even when this instance was built with a custom one.
	''' </summary>
	Public Overrides Function GetNewInstance() As Object
		Return New CSAASConnectionType
	End Function

	''' <summary>
	''' String columns use eSqlString and numeric ones use eSqlNumber. Property names are passed as
	''' strings, so renaming a property also means editing its entry here.
	''' </summary>
	Protected Overrides Sub SetFieldPropertyMappings()
		'Establish Property to Field Mappings
		MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("format", "Format", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("supports_async_exec", "SupportsAsyncExec", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("sql_standard_id", "SqlStandardId", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("svr_alias", "SvrAlias", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("cat_alias", "CatAlias", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("uid_alias", "UidAlias", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("pswd_alias", "PswdAlias", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("date_format", "DateFormat", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("time_format", "TimeFormat", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("datetime_format", "DatetimeFormat", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("datetime_delimeter", "DatetimeDelimeter", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("add_flags", "AddFlags", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("license_level", "LicenseLevel", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("literals_support", "LiteralsSupport", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("distinct_support", "DistinctSupport", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("scalarfunc_support", "ScalarfuncSupport", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("subquery_support", "SubquerySupport", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("groupby_support", "GroupbySupport", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("toprows_support", "ToprowsSupport", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("maxrows_support", "MaxrowsSupport", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("storedproc_support", "StoredprocSupport", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("can_pvs_auto_connect", "CanPvsAutoConnect", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("hidden", "Hidden", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("conn_suffix", "ConnSuffix", CData.SQLFormatEnum.eSqlString)
		MyBase.AddFieldPropertyMap("olap_type_id", "OlapTypeId", CData.SQLFormatEnum.eSqlNumber)
		MyBase.AddFieldPropertyMap("driver_name", "DriverName", CData.SQLFormatEnum.eSqlString)
        MyBase.AddFieldPropertyMap("use_group_by_alias", "UseGroupByAlias", CData.SQLFormatEnum.eSqlNumber)
        MyBase.AddFieldPropertyMap("download_url", "DriverDownloadUrl", CData.SQLFormatEnum.eSqlString)
	End Sub

	''' <summary>
	''' Keeps the relation on the base class but returns Nothing.
	''' </summary>
	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		MyBase.MasterRelation = masterRelation
		' add relationship if there is one. Not needed for permitted users.
	End Function

	''' <summary>
	''' No foreign exposers are registered here, and none for children below.
	''' </summary>
	Protected Overrides Sub SetForeignObjectExposers()
		'No foreign objects to be exposed
	End Sub

	Protected Overrides Sub SetChildObjectExposers()
		'No Children to Expose
	End Sub

	''' <summary>
	''' Rejects every child by throwing. The message calls obj.ToString, so passing Nothing raises a
	''' NullReferenceException instead of this message.
	''' </summary>
	Public Overrides Sub AddChild(ByVal obj As Object)
		Throw New Exception("Can't add this type of object " & obj.ToString)
	End Sub
	
    ''' <summary>
    ''' The values run in declaration order from eType = 0 to ePVDBAUTOCREATEPATH = 7. Because eType
    ''' is the zero value, it is also what the two select-method properties return when they assign
    ''' nothing.
    ''' </summary>
    Enum eConAddFlags
        eType
        ePath
        eFile
        eDSN
        ePVDB
        eSRV
		eOLAPDB
		ePVDBAUTOCREATEPATH
    End Enum

    ''' <summary>
    ''' Result of DriverInstalled. eUnknown is -1, so it stays distinct from the zero value
    ''' eNotInstalled.
    ''' </summary>
    Enum eDriverInstallState
        eUnknown = -1
        eNotInstalled = 0
        eInstalled = 1
    End Enum

    ''' <summary>
    ''' Splits AddFlags on ':' and maps the first token; 'NA', 'TEXT' and any unrecognised token all
    ''' give eType. For example, 'DSN:PATH' splits to {'DSN','PATH'}, the first token is 'DSN', and
    ''' the result is eDSN. An empty AddFlags leaves strFlags unassigned, IsArray returns False, and
    ''' the property returns its default, eType.
    ''' </summary>
    Public ReadOnly Property ServerSelectMethod() As eConAddFlags
        Get
            Dim strFlags As Object
            Dim strSvrFlag As String

            ' A string comparison with > "" holds for any non-empty value, and an unset AddFlags
            ' compares equal to "" here, so only a non-empty AddFlags is split.
            If AddFlags > "" Then
                strFlags = Split(AddFlags, ":")
            End If

            If IsArray(strFlags) Then
                strSvrFlag = strFlags(LBound(strFlags))
                Select Case strSvrFlag
                Case "NA"
                    ServerSelectMethod = CSAASConnectionType.eConAddFlags.eType
                Case "PATH"
                    ServerSelectMethod = CSAASConnectionType.eConAddFlags.ePath
                Case "FILE"
                    ServerSelectMethod = CSAASConnectionType.eConAddFlags.eFile
                Case "DSN"
                    ServerSelectMethod = CSAASConnectionType.eConAddFlags.eDSN
                Case "TEXT"
                    ServerSelectMethod = CSAASConnectionType.eConAddFlags.eType
                Case "PVDB"
                    ServerSelectMethod = CSAASConnectionType.eConAddFlags.ePVDB
                    Case "SRV"
                        ServerSelectMethod = CSAASConnectionType.eConAddFlags.eSRV
                    Case "OLAPDB"
                        ServerSelectMethod = CSAASConnectionType.eConAddFlags.eOLAPDB
                ' The flag text is PVDBCREATEPATH while the enum member is ePVDBAUTOCREATEPATH, so
                ' AddFlags must contain the text, not the member name.
                Case "PVDBCREATEPATH"
                    ServerSelectMethod = CSAASConnectionType.eConAddFlags.ePVDBAUTOCREATEPATH
                Case Else
                    ServerSelectMethod = CSAASConnectionType.eConAddFlags.eType
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same decoding as ServerSelectMethod, but on the second token. For example,
    ''' 'FILE:PVDB' gives ePVDB, while 'FILE' alone has a single element, so the bounds check fails
    ''' and the default eType is returned.
    ''' </summary>
    Public ReadOnly Property CatalogSelectMethod() As eConAddFlags
        Get
            Dim strFlags As Object
            Dim strCatFlag As String

            If AddFlags > "" Then
                strFlags = Split(AddFlags, ":")
            End If

            If IsArray(strFlags) AndAlso UBound(strFlags) > LBound(strFlags) Then
                ' Only reached when AddFlags contains at least one colon, so there is a second
                ' element to read.
                strCatFlag = strFlags(LBound(strFlags) + 1)
                ' Tokens are compared exactly as Split returned them. 'FILE: PATH' yields ' PATH'
                ' with a leading space, which falls to Case Else and gives eType.
                Select Case strCatFlag
                Case "NA"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.eType
                Case "PATH"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.ePath
                Case "FILE"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.eFile
                Case "DSN"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.eDSN
                Case "TEXT"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.eType
                Case "PVDB"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.ePVDB
                Case "SRV"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.eSRV
                Case "OLAPDB"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.eOLAPDB
                Case "PVDBCREATEPATH"
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.ePVDBAUTOCREATEPATH
                Case Else
                    CatalogSelectMethod = CSAASConnectionType.eConAddFlags.eType
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds a new checker from Format on each call and converts its IsDriverInstalled result to
    ''' eDriverInstallState, so -1, 0 and 1 become eUnknown, eNotInstalled and eInstalled.
    ''' </summary>
    Public Function DriverInstalled() As eDriverInstallState
        Dim oDBInstallChecker As New FenveLinAccessDriverChecker(Format)

        DriverInstalled = CType(oDBInstallChecker.IsDriverInstalled(), eDriverInstallState)
    End Function

    ''' <summary>
    ''' Returns the checker's DriverRegistrySearchString for the current Format. Nothing is cached,
    ''' so each call creates a new checker.
    ''' </summary>
    Public Function DriverTechnicalName() As String
        Dim oDBInstallChecker As New FenveLinAccessDriverChecker(Format)

        DriverTechnicalName = oDBInstallChecker.DriverRegistrySearchString
    End Function
End Class
