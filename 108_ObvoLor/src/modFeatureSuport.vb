' Answers whether the connected database has optional columns or tables tied to numbered features,
' and supplies values for those features whether they exist or not. FeatureSupported is the entry
' point. On its first call it resets the per-feature state fields through
' InitialiseDefaultFeatureSet. For a requested ID it then probes once through
' GetFeatureSupportState and caches the result in module-level fields for the rest of the process.
' A probe runs a one-row SELECT of a single column through GData.GetDataValue and treats any
' raised error as "not supported". GetFeatureOrUnsupportedValue builds on FeatureSupported: it
' reads a field from a browsable object's ADO recordset when the feature is present, returns a
' typed default when it is not, and IsPropertyGetSupported is a separate helper that tests an
' object for a readable property by calling it late-bound.
Imports ADOR

''' <summary>
''' Module members are shared, so the cached feature states and the DefaultsInitialised flag apply
''' to the whole process. Every caller sees the result of the first probe of each feature, and
''' nothing here probes again if the schema changes later.
''' </summary>
Module modFeatureSuport
    ''' <summary>
    ''' Feature IDs are plain numbers that callers pass to FeatureSupported and
    ''' GetFeatureOrUnsupportedValue, which both match on the value. A new feature needs a constant,
    ''' a state field, a branch in FeatureSupported, a probe Case in GetFeatureSupportState (without
    ''' one it is reported as not supported) and a default Case in GetFeatureOrUnsupportedValue
    ''' (without one an unsupported ID raises an error there).
    ''' </summary>
    Public Const F_REP_OUTPUT_GENERATE As Integer = 1
    Public Const F_REP_CLOSE_AFTER_RUN As Integer = 2
    Public Const F_REP_RUN_MACRO_POST As Integer = 3
    Public Const F_REP_CONSOLIDATOR As Integer = 4
    Public Const F_CON_TYP_ADD_METHOD As Integer = 5
    Public Const F_REP_RUN_ADDINS As Integer = 6
    Public Const F_REPENT_FILT_TYPE As Integer = 7
    Public Const F_LICENSE_TYPE As Integer = 8
    Public Const F_GROUPS_DESC As Integer = 9
    Public Const F_LOGIN_MODE As Integer = 10
    Public Const F_REP_BOOK_PSWD As Integer = 11
    Public Const F_SECURITY_MODULE As Integer = 12
    Public Const F_EXPR_LOOKUP_EXTRA As Integer = 13
    Public Const F_CONTAINER_PROTECTION As Integer = 14
    Public Const F_COMSERVER_MODULE As Integer = 15
    Public Const F_CON_TYP_SUPPORT_FLAGS As Integer = 16
    Public Const F_CON_USE_DATE_TIME_FORMAT As Integer = 17
    Public Const F_PVS_AUTO_CONNECT As Integer = 18
    Public Const F_SYS_CALSSIFICATION As Integer = 19
    Public Const F_METABASE_VERSION As Integer = 20
    Public Const F_OLAP_MODULE As Integer = 21
    Public Const F_OEM_ID As Integer = 22
    Public Const F_REP_ACCESS_LEVEL As Integer = 23
    Public Const F_SECURITY_PARADIGM As Integer = 24
    Public Const F_GROUP_BY_ALIAS As Integer = 25
    Public Const F_REP_UDF_SET1 As Integer = 26
    Public Const F_ADD_XL_LINKS As Integer = 27
    Public Const F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST As Integer = 28
    Public Const F_DATA_PUMP As Integer = 29
    Public Const F_REPORT_VERSIONING As Integer = 30
    Public Const F_RENDER_METHOD As Integer = 31
    Public Const F_ETL_LICENCE As Integer = 32
    Public Const F_SAAS_LICENCE As Integer = 33
    ''' <summary>
    ''' These three are declared Short rather than Integer. They widen to Integer when compared with
    ''' FeatureID or passed to GetFeatureSupportState, so they match exactly like the others.
    ''' </summary>
    Public Const F_LAST_NEWREPORT_AUTOIMPORTDATE As Short = 34
    Public Const F_UNLOCKREPORTONCOPY As Short = 35
    Public Const F_EXTENDED_LOOKUP_SQL As Short = 36
    Public Const F_REPORT_IMPORTFILE_FILETIMESTAMP As Integer = 37
    Public Const F_USE_VARIABLE_CACHING As Integer = 38
    Public Const F_OBJECT_TENANTING As Integer = 39
    Public Const F_CONTAINER_PRE_SCRIPT As Integer = 40
    Public Const F_REPORT_VARS As Integer = 41
    Public Const F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST As Integer = 42
    Public Const F_SQL_PLANNER As Integer = 43
    Public Const F_REQUIRES_EXCEL_GENERATOR As Integer = 44
    Public Const F_GENIE_LICENCE As Integer = 45
    Public Const F_VIRTUAL_DONGLE As Integer = 46
    Public Const F_SHOW_REP_IN_ROW_MASK_MODE_ONLY As Integer = 47
    Public Const F_REPORT_TYPING As Integer = 48
    Public Const F_CONNECTION_ISOLATION_LEVELS As Integer = 49
    Public Const F_SQL_PLANNER_HINTS As Integer = 50
    Public Const F_REST_BASED_UQE As Integer = 51

    '-- Feature state variables
    Private e_F_REP_OUTPUT_GENERATE As eFeatureSupportedState
    ''' <summary>
    ''' Holds one cached state per feature ID. Each field starts at 0, which is eUninitialised, so
    ''' it reads as "not yet probed" until FeatureSupported stores a probe result in it.
    ''' </summary>
    Private e_F_REP_CLOSE_AFTER_RUN As eFeatureSupportedState
    Private e_F_REP_RUN_MACRO_POST As eFeatureSupportedState
    Private e_F_REP_CONSOLIDATOR As eFeatureSupportedState
    Private e_F_CON_TYP_ADD_METHOD As eFeatureSupportedState
    Private e_F_REP_RUN_ADDINS As eFeatureSupportedState
    Private e_F_REPENT_FILT_TYPE As eFeatureSupportedState
    Private e_F_LICENSE_TYPE As eFeatureSupportedState
    Private e_F_GROUPS_DESC As eFeatureSupportedState
    Private e_F_LOGIN_MODE As eFeatureSupportedState
    Private e_F_REP_BOOK_PSWD As eFeatureSupportedState
    Private e_F_SECURITY_MODULE As eFeatureSupportedState
    Private e_F_EXPR_LOOKUP_EXTRA As eFeatureSupportedState
    Private e_F_CONTAINER_PROTECTION As eFeatureSupportedState
    Private e_F_COMSERVER_MODULE As eFeatureSupportedState
    Private e_F_CON_TYP_SUPPORT_FLAGS As eFeatureSupportedState
    Private e_F_CON_USE_DATE_TIME_FORMAT As eFeatureSupportedState
    Private e_F_PVS_AUTO_CONNECT As eFeatureSupportedState
    Private e_F_SYS_CALSSIFICATION As eFeatureSupportedState
    Private e_F_METABASE_VERSION As eFeatureSupportedState
    Private e_F_OLAP_MODULE As eFeatureSupportedState
    Private e_F_OEM_ID As eFeatureSupportedState
    Private e_F_REP_ACCESS_LEVEL As eFeatureSupportedState
    Private e_F_SECURITY_PARADIGM As eFeatureSupportedState
    Private e_F_GROUP_BY_ALIAS As eFeatureSupportedState
    Private e_F_REP_UDF_SET1 As eFeatureSupportedState
    Private e_F_ADD_XL_LINKS As eFeatureSupportedState
    Private e_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST As eFeatureSupportedState
    Private e_F_DATA_PUMP As eFeatureSupportedState
    Private e_F_REPORT_VERSIONING As eFeatureSupportedState
    Private e_F_RENDER_METHOD As eFeatureSupportedState
    Private e_F_ETL_LICENCE As eFeatureSupportedState
    Private e_F_SAAS_LICENCE As eFeatureSupportedState
    Private e_F_LAST_NEWREPORT_AUTOIMPORTDATE As eFeatureSupportedState
    Private e_F_UNLOCKREPORTONCOPY As eFeatureSupportedState
    Private e_F_EXTENDED_LOOKUP_SQL As eFeatureSupportedState
    Private e_F_REPORT_IMPORTFILE_FILETIMESTAMP As eFeatureSupportedState
    Private e_F_USE_VARIABLE_CACHING As eFeatureSupportedState
    Private e_F_OBJECT_TENANTING As eFeatureSupportedState
    Private e_F_CONTAINER_PRE_SCRIPT As eFeatureSupportedState
    Private e_F_REPORT_VARS As eFeatureSupportedState
    Private e_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST As eFeatureSupportedState
    Private e_F_SQL_PLANNER As eFeatureSupportedState
    Private e_F_REQUIRES_EXCEL_GENERATOR As eFeatureSupportedState
    Private e_F_GENIE_LICENCE As eFeatureSupportedState
    Private e_F_VIRTUAL_DONGLE As eFeatureSupportedState
    Private e_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY As eFeatureSupportedState
    Private e_F_REPORT_TYPING As eFeatureSupportedState
    Private e_F_CONNECTION_ISOLATION_LEVELS As eFeatureSupportedState
    Private e_F_SQL_PLANNER_HINTS As eFeatureSupportedState
    Private e_F_REST_BASED_UQE As eFeatureSupportedState

    ''' <summary>
    ''' Set True right after the first reset, so InitialiseDefaultFeatureSet runs once per process.
    ''' Nothing in this module sets it back, so cached states are never cleared after that.
    ''' </summary>
    Private DefaultsInitialised As Boolean
    ''' <summary>
    ''' Zero must stay the uninitialised value because the state fields rely on the default zero of
    ''' a newly declared field. Both real outcomes are non-zero, so once one is stored the probe for
    ''' that field is not run again.
    ''' </summary>
    Private Enum eFeatureSupportedState
        eUninitialised = 0
        eSupported = 1
        eNotSupported = 2
    End Enum
    ''' <summary>
    ''' Returns True only when the cached or newly probed state for FeatureID is eSupported. A probe
    ''' runs at most once per ID, because its non-zero result stays in the matching field and later
    ''' calls go straight to the comparison. Example: the first call with F_DATA_PUMP (29) finds
    ''' e_F_DATA_PUMP at 0 and runs the pump_targ_sql probe; if that raises, it stores eNotSupported
    ''' (2) and returns False, and the next call with 29 returns False without touching the
    ''' database.
    ''' </summary>
    Public Function FeatureSupported(ByVal FeatureID As Integer) As Boolean
        ' The reset has to happen before any branch reads a state field. Setting the flag after
        ' the call keeps later calls from wiping results that are already cached.
        If Not DefaultsInitialised Then
            InitialiseDefaultFeatureSet()
            DefaultsInitialised = True
        End If
        ' Each branch follows the same three steps: test its own field for eUninitialised, probe
        ' only in that case, then compare the field with eSupported. A branch must use the field
        ' that matches its ID, or two features would share one cached answer.
        If FeatureID = F_REP_OUTPUT_GENERATE Then
            If e_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eUninitialised Then
                ' GetFeatureSupportState only ever returns eSupported or eNotSupported, never
                ' eUninitialised, so after this assignment the field is settled and the probe is
                ' not repeated.
                e_F_REP_OUTPUT_GENERATE = GetFeatureSupportState(FeatureID)
            End If
            ' Assigning to the function name sets the return value. No code follows the If chain,
            ' so this value is what the caller receives.
            FeatureSupported = (e_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_CLOSE_AFTER_RUN Then
            If e_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eUninitialised Then
                e_F_REP_CLOSE_AFTER_RUN = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_RUN_MACRO_POST Then
            If e_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eUninitialised Then
                e_F_REP_RUN_MACRO_POST = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_CONSOLIDATOR Then
            If e_F_REP_CONSOLIDATOR = eFeatureSupportedState.eUninitialised Then
                e_F_REP_CONSOLIDATOR = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_CONSOLIDATOR = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CON_TYP_ADD_METHOD Then
            If e_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eUninitialised Then
                e_F_CON_TYP_ADD_METHOD = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_RUN_ADDINS Then
            If e_F_REP_RUN_ADDINS = eFeatureSupportedState.eUninitialised Then
                e_F_REP_RUN_ADDINS = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_RUN_ADDINS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REPENT_FILT_TYPE Then
            If e_F_REPENT_FILT_TYPE = eFeatureSupportedState.eUninitialised Then
                e_F_REPENT_FILT_TYPE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REPENT_FILT_TYPE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_LICENSE_TYPE Then
            If e_F_LICENSE_TYPE = eFeatureSupportedState.eUninitialised Then
                e_F_LICENSE_TYPE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_LICENSE_TYPE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_GROUPS_DESC Then
            If e_F_GROUPS_DESC = eFeatureSupportedState.eUninitialised Then
                e_F_GROUPS_DESC = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_GROUPS_DESC = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_LOGIN_MODE Then
            If e_F_LOGIN_MODE = eFeatureSupportedState.eUninitialised Then
                e_F_LOGIN_MODE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_LOGIN_MODE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_BOOK_PSWD Then
            If e_F_REP_BOOK_PSWD = eFeatureSupportedState.eUninitialised Then
                e_F_REP_BOOK_PSWD = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_BOOK_PSWD = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_SECURITY_MODULE Then
            If e_F_SECURITY_MODULE = eFeatureSupportedState.eUninitialised Then
                e_F_SECURITY_MODULE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_SECURITY_MODULE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_EXPR_LOOKUP_EXTRA Then
            If e_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eUninitialised Then
                e_F_EXPR_LOOKUP_EXTRA = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CONTAINER_PROTECTION Then
            If e_F_CONTAINER_PROTECTION = eFeatureSupportedState.eUninitialised Then
                e_F_CONTAINER_PROTECTION = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CONTAINER_PROTECTION = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_COMSERVER_MODULE Then
            If e_F_COMSERVER_MODULE = eFeatureSupportedState.eUninitialised Then
                e_F_COMSERVER_MODULE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_COMSERVER_MODULE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CON_TYP_SUPPORT_FLAGS Then
            If e_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eUninitialised Then
                e_F_CON_TYP_SUPPORT_FLAGS = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CON_USE_DATE_TIME_FORMAT Then
            If e_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eUninitialised Then
                e_F_CON_USE_DATE_TIME_FORMAT = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_PVS_AUTO_CONNECT Then
            If e_F_PVS_AUTO_CONNECT = eFeatureSupportedState.eUninitialised Then
                e_F_PVS_AUTO_CONNECT = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_PVS_AUTO_CONNECT = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_SYS_CALSSIFICATION Then
            If e_F_SYS_CALSSIFICATION = eFeatureSupportedState.eUninitialised Then
                e_F_SYS_CALSSIFICATION = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_SYS_CALSSIFICATION = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_METABASE_VERSION Then
            If e_F_METABASE_VERSION = eFeatureSupportedState.eUninitialised Then
                e_F_METABASE_VERSION = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_METABASE_VERSION = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_OLAP_MODULE Then
            If e_F_OLAP_MODULE = eFeatureSupportedState.eUninitialised Then
                e_F_OLAP_MODULE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_OLAP_MODULE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_OEM_ID Then
            If e_F_OEM_ID = eFeatureSupportedState.eUninitialised Then
                e_F_OEM_ID = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_OEM_ID = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_ACCESS_LEVEL Then
            If e_F_REP_ACCESS_LEVEL = eFeatureSupportedState.eUninitialised Then
                e_F_REP_ACCESS_LEVEL = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_ACCESS_LEVEL = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_SECURITY_PARADIGM Then
            If e_F_SECURITY_PARADIGM = eFeatureSupportedState.eUninitialised Then
                e_F_SECURITY_PARADIGM = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_SECURITY_PARADIGM = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_GROUP_BY_ALIAS Then
            If e_F_GROUP_BY_ALIAS = eFeatureSupportedState.eUninitialised Then
                e_F_GROUP_BY_ALIAS = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_GROUP_BY_ALIAS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REP_UDF_SET1 Then
            If e_F_REP_UDF_SET1 = eFeatureSupportedState.eUninitialised Then
                e_F_REP_UDF_SET1 = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REP_UDF_SET1 = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_ADD_XL_LINKS Then
            If e_F_ADD_XL_LINKS = eFeatureSupportedState.eUninitialised Then
                e_F_ADD_XL_LINKS = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_ADD_XL_LINKS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST Then
            If e_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = eFeatureSupportedState.eUninitialised Then
                e_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_DATA_PUMP Then
            If e_F_DATA_PUMP = eFeatureSupportedState.eUninitialised Then
                e_F_DATA_PUMP = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_DATA_PUMP = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REPORT_VERSIONING Then
            If e_F_REPORT_VERSIONING = eFeatureSupportedState.eUninitialised Then
                e_F_REPORT_VERSIONING = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REPORT_VERSIONING = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_RENDER_METHOD Then
            If e_F_RENDER_METHOD = eFeatureSupportedState.eUninitialised Then
                e_F_RENDER_METHOD = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_RENDER_METHOD = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_ETL_LICENCE Then
            If e_F_ETL_LICENCE = eFeatureSupportedState.eUninitialised Then
                e_F_ETL_LICENCE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_ETL_LICENCE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_SAAS_LICENCE Then
            If e_F_SAAS_LICENCE = eFeatureSupportedState.eUninitialised Then
                e_F_SAAS_LICENCE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_SAAS_LICENCE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_LAST_NEWREPORT_AUTOIMPORTDATE Then
            If e_F_LAST_NEWREPORT_AUTOIMPORTDATE = eFeatureSupportedState.eUninitialised Then
                e_F_LAST_NEWREPORT_AUTOIMPORTDATE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_LAST_NEWREPORT_AUTOIMPORTDATE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_UNLOCKREPORTONCOPY Then
            If e_F_UNLOCKREPORTONCOPY = eFeatureSupportedState.eUninitialised Then
                e_F_UNLOCKREPORTONCOPY = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_UNLOCKREPORTONCOPY = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_EXTENDED_LOOKUP_SQL Then
            If e_F_EXTENDED_LOOKUP_SQL = eFeatureSupportedState.eUninitialised Then
                ' The state cached for F_EXTENDED_LOOKUP_SQL is the result of the probe for
                ' F_LAST_NEWREPORT_AUTOIMPORTDATE (34), the last_newreport_autoimportdate column
                ' of the master table. The two IDs therefore give the same answer, and
                ' GetFeatureSupportState has no Case of its own for ID 36.
                e_F_EXTENDED_LOOKUP_SQL = GetFeatureSupportState(F_LAST_NEWREPORT_AUTOIMPORTDATE)
            End If
            FeatureSupported = (e_F_EXTENDED_LOOKUP_SQL = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REPORT_IMPORTFILE_FILETIMESTAMP Then
            If e_F_REPORT_IMPORTFILE_FILETIMESTAMP = eFeatureSupportedState.eUninitialised Then
                ' This branch and several below pass the constant instead of FeatureID. Inside a
                ' branch the two hold the same value, so the probe is the same either way.
                e_F_REPORT_IMPORTFILE_FILETIMESTAMP = GetFeatureSupportState(F_REPORT_IMPORTFILE_FILETIMESTAMP)
            End If
            FeatureSupported = (e_F_REPORT_IMPORTFILE_FILETIMESTAMP = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_USE_VARIABLE_CACHING Then
            If e_F_USE_VARIABLE_CACHING = eFeatureSupportedState.eUninitialised Then
                e_F_USE_VARIABLE_CACHING = GetFeatureSupportState(F_USE_VARIABLE_CACHING)
            End If
            FeatureSupported = (e_F_USE_VARIABLE_CACHING = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_OBJECT_TENANTING Then
            If e_F_OBJECT_TENANTING = eFeatureSupportedState.eUninitialised Then
                e_F_OBJECT_TENANTING = GetFeatureSupportState(F_OBJECT_TENANTING)
            End If
            FeatureSupported = (e_F_OBJECT_TENANTING = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CONTAINER_PRE_SCRIPT Then
            If e_F_CONTAINER_PRE_SCRIPT = eFeatureSupportedState.eUninitialised Then
                ' GetFeatureSupportState has no Case for ID 40, so this stores eNotSupported from
                ' its Case Else. The same holds for IDs 41 to 44 and 46 to 51, so FeatureSupported
                ' returns False for all of them and GetFeatureOrUnsupportedValue hands back their
                ' defaults.
                e_F_CONTAINER_PRE_SCRIPT = GetFeatureSupportState(F_CONTAINER_PRE_SCRIPT)
            End If
            FeatureSupported = (e_F_CONTAINER_PRE_SCRIPT = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REPORT_VARS Then
            If e_F_REPORT_VARS = eFeatureSupportedState.eUninitialised Then
                e_F_REPORT_VARS = GetFeatureSupportState(F_REPORT_VARS)
            End If
            FeatureSupported = (e_F_REPORT_VARS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST Then
            If e_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = eFeatureSupportedState.eUninitialised Then
                e_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = GetFeatureSupportState(F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST)
            End If
            FeatureSupported = (e_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_SQL_PLANNER Then
            If e_F_SQL_PLANNER = eFeatureSupportedState.eUninitialised Then
                e_F_SQL_PLANNER = GetFeatureSupportState(F_SQL_PLANNER)
            End If
            FeatureSupported = (e_F_SQL_PLANNER = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REQUIRES_EXCEL_GENERATOR Then
            If e_F_REQUIRES_EXCEL_GENERATOR = eFeatureSupportedState.eUninitialised Then
                e_F_REQUIRES_EXCEL_GENERATOR = GetFeatureSupportState(F_REQUIRES_EXCEL_GENERATOR)
            End If
            FeatureSupported = (e_F_REQUIRES_EXCEL_GENERATOR = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_GENIE_LICENCE Then
            If e_F_GENIE_LICENCE = eFeatureSupportedState.eUninitialised Then
                e_F_GENIE_LICENCE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_GENIE_LICENCE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_VIRTUAL_DONGLE Then
            If e_F_VIRTUAL_DONGLE = eFeatureSupportedState.eUninitialised Then
                e_F_VIRTUAL_DONGLE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_VIRTUAL_DONGLE = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_SHOW_REP_IN_ROW_MASK_MODE_ONLY Then
            If e_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = eFeatureSupportedState.eUninitialised Then
                e_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REPORT_TYPING Then
            If e_F_REPORT_TYPING = eFeatureSupportedState.eUninitialised Then
                e_F_REPORT_TYPING = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REPORT_TYPING = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_CONNECTION_ISOLATION_LEVELS Then
            If e_F_CONNECTION_ISOLATION_LEVELS = eFeatureSupportedState.eUninitialised Then
                e_F_CONNECTION_ISOLATION_LEVELS = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_CONNECTION_ISOLATION_LEVELS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_SQL_PLANNER_HINTS Then
            If e_F_SQL_PLANNER_HINTS = eFeatureSupportedState.eUninitialised Then
                e_F_SQL_PLANNER_HINTS = GetFeatureSupportState(F_SQL_PLANNER_HINTS)
            End If
            FeatureSupported = (e_F_SQL_PLANNER_HINTS = eFeatureSupportedState.eSupported)
        ElseIf FeatureID = F_REST_BASED_UQE Then
            If e_F_REST_BASED_UQE = eFeatureSupportedState.eUninitialised Then
                e_F_REST_BASED_UQE = GetFeatureSupportState(FeatureID)
            End If
            FeatureSupported = (e_F_REST_BASED_UQE = eFeatureSupportedState.eSupported)
        Else
            ' An ID outside 1 to 51 returns False with no probe and no change of state.
            ' GetFeatureOrUnsupportedValue then raises an error for it.
            Return False
        End If
    End Function
    ''' <summary>
    ''' Puts the listed state fields back to eUninitialised so that each feature it covers is probed
    ''' afresh. FeatureSupported calls it once, before its first lookup. The Object return value is
    ''' never assigned, and the only caller, FeatureSupported, ignores it.
    ''' </summary>
    Private Function InitialiseDefaultFeatureSet() As Object
        e_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eUninitialised
        e_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eUninitialised
        e_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eUninitialised
        e_F_REP_CONSOLIDATOR = eFeatureSupportedState.eUninitialised
        e_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eUninitialised
        e_F_REP_RUN_ADDINS = eFeatureSupportedState.eUninitialised
        e_F_REPENT_FILT_TYPE = eFeatureSupportedState.eUninitialised
        e_F_LICENSE_TYPE = eFeatureSupportedState.eUninitialised
        e_F_GROUPS_DESC = eFeatureSupportedState.eUninitialised
        e_F_LOGIN_MODE = eFeatureSupportedState.eUninitialised
        e_F_REP_BOOK_PSWD = eFeatureSupportedState.eUninitialised
        e_F_SECURITY_MODULE = eFeatureSupportedState.eUninitialised
        e_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eUninitialised
        e_F_CONTAINER_PROTECTION = eFeatureSupportedState.eUninitialised
        e_F_COMSERVER_MODULE = eFeatureSupportedState.eUninitialised
        e_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eUninitialised
        e_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eUninitialised
        e_F_PVS_AUTO_CONNECT = eFeatureSupportedState.eUninitialised
        e_F_SYS_CALSSIFICATION = eFeatureSupportedState.eUninitialised
        e_F_METABASE_VERSION = eFeatureSupportedState.eUninitialised
        e_F_OLAP_MODULE = eFeatureSupportedState.eUninitialised
        e_F_OEM_ID = eFeatureSupportedState.eUninitialised
        e_F_REP_ACCESS_LEVEL = eFeatureSupportedState.eUninitialised
        e_F_SECURITY_PARADIGM = eFeatureSupportedState.eUninitialised
        e_F_GROUP_BY_ALIAS = eFeatureSupportedState.eUninitialised
        e_F_REP_UDF_SET1 = eFeatureSupportedState.eUninitialised
        e_F_ADD_XL_LINKS = eFeatureSupportedState.eUninitialised
        e_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = eFeatureSupportedState.eUninitialised
        e_F_DATA_PUMP = eFeatureSupportedState.eUninitialised
        e_F_REPORT_VERSIONING = eFeatureSupportedState.eUninitialised
        e_F_RENDER_METHOD = eFeatureSupportedState.eUninitialised
        e_F_ETL_LICENCE = eFeatureSupportedState.eUninitialised
        e_F_SAAS_LICENCE = eFeatureSupportedState.eUninitialised
        e_F_LAST_NEWREPORT_AUTOIMPORTDATE = eFeatureSupportedState.eUninitialised
        e_F_UNLOCKREPORTONCOPY = eFeatureSupportedState.eUninitialised
        e_F_EXTENDED_LOOKUP_SQL = eFeatureSupportedState.eUninitialised
        e_F_REPORT_IMPORTFILE_FILETIMESTAMP = eFeatureSupportedState.eUninitialised
        e_F_USE_VARIABLE_CACHING = eFeatureSupportedState.eUninitialised
        e_F_OBJECT_TENANTING = eFeatureSupportedState.eUninitialised
        e_F_CONTAINER_PRE_SCRIPT = eFeatureSupportedState.eUninitialised
        e_F_REPORT_VARS = eFeatureSupportedState.eUninitialised
        e_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = eFeatureSupportedState.eUninitialised
        e_F_SQL_PLANNER = eFeatureSupportedState.eUninitialised
        e_F_REQUIRES_EXCEL_GENERATOR = eFeatureSupportedState.eUninitialised
        e_F_GENIE_LICENCE = eFeatureSupportedState.eUninitialised
        e_F_VIRTUAL_DONGLE = eFeatureSupportedState.eUninitialised
        e_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = eFeatureSupportedState.eUninitialised
        e_F_REPORT_TYPING = eFeatureSupportedState.eUninitialised
        e_F_CONNECTION_ISOLATION_LEVELS = eFeatureSupportedState.eUninitialised
        e_F_REST_BASED_UQE = eFeatureSupportedState.eUninitialised
    End Function
    ''' <summary>
    ''' Turns the presence of a schema object into a feature state. Most Cases select one column
    ''' from the first row of a table: no error gives eSupported, a raised error gives
    ''' eNotSupported. The value read is thrown away, so the result depends only on whether
    ''' GData.GetDataValue raises, for example because the column or table does not exist.
    ''' </summary>
    Private Function GetFeatureSupportState(ByVal FeatureID As Integer) As eFeatureSupportedState
        Select Case FeatureID
            Case F_REP_OUTPUT_GENERATE
                ' Running any On Error statement clears the Err object, so Err.Number below
                ' reflects only the probe query. The same pattern repeats in the Cases that
                ' follow.
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [output_to] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REP_CLOSE_AFTER_RUN
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [close_on_completion] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REP_RUN_MACRO_POST
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [post_macros] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REP_CONSOLIDATOR
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [consolidator] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_CON_TYP_ADD_METHOD
                On Error Resume Next
                ' Features 5, 16, 21 and 25 each probe their own column of connection_type.
                ' Finding one of those columns says nothing about the others, and each result is
                ' cached on its own.
                GData.GetDataValue("SELECT TOP 1 [add_flags] FROM [connection_type];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REP_RUN_ADDINS
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [run_addins]  FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REPENT_FILT_TYPE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [filt_type] FROM [report_entity];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_LICENSE_TYPE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [lic_type] FROM [licence];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_GROUPS_DESC
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [description] FROM [groups];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_LOGIN_MODE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [login_mode] FROM [licence];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REP_BOOK_PSWD
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [book_pswd] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_SECURITY_MODULE
                On Error Resume Next
                ' The company table is probed here for one licence column and further down for the
                ' ETL, SaaS and Genie licence columns. Each column is tested separately, so they
                ' can differ within one database.
                GData.GetDataValue("SELECT TOP 1 [sec_licenses] FROM [company];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_EXPR_LOOKUP_EXTRA
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [lookup] FROM [expression];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_CONTAINER_PROTECTION
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [prot_stamp] FROM [container];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_COMSERVER_MODULE
                On Error Resume Next
                ' The column here is the id of the request table, so this probe tests whether that
                ' table can be queried at all rather than checking for an added column.
                ' F_OBJECT_TENANTING does the same with tenant_access.
                GData.GetDataValue("SELECT TOP 1 [id] FROM [request];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_CON_TYP_SUPPORT_FLAGS
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [literals_support] FROM [connection_type];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_CON_USE_DATE_TIME_FORMAT
                On Error Resume Next
                ' connection_info is probed for three independent columns: this one,
                ' is_pvs_auto_connect and use_variable_caching.
                GData.GetDataValue("SELECT TOP 1 [use_date_time_format] FROM [connection_info];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_PVS_AUTO_CONNECT
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [is_pvs_auto_connect] FROM [connection_info];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_SYS_CALSSIFICATION
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [system_code] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_METABASE_VERSION
                On Error Resume Next
                ' The master table carries four of the probed columns: metabase_version,
                ' oem_system_id, security_paradigm and last_newreport_autoimportdate.
                GData.GetDataValue("SELECT TOP 1 [metabase_version] FROM [master];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_OLAP_MODULE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [olap_type_id] FROM [connection_type];")
                ' Both conditions must hold: the olap_type_id probe must succeed and the running
                ' application's major version must be 6 or more. Example: an application at
                ' version 5.x, run against a database that has the column, still gets
                ' eNotSupported.
                If Err.Number = 0 And My.Application.Info.Version.Major >= 6 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_OEM_ID
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [oem_system_id] FROM [master];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REP_ACCESS_LEVEL
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [access_level] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_SECURITY_PARADIGM
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [security_paradigm] FROM [master];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_GROUP_BY_ALIAS
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [use_group_by_alias] FROM [connection_type];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REP_UDF_SET1
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [udf_int_1] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_ADD_XL_LINKS
                ' Both branches return eNotSupported, so this ID is never reported as supported;
                ' the version and IDE test only decides which of two identical results is
                ' returned.
                If AppVersion() >= "6.2.0.0" Or RunningInIDE() Then
                    Return eFeatureSupportedState.eNotSupported  'Fixed at PLEE level so we no longer need/want to modify links here.
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If

            Case F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST
                On Error Resume Next
                ' Probes a column of the same request table used for F_COMSERVER_MODULE, so this
                ' can only succeed where that table exists and also has the ExternalDataFile
                ' column.
                GData.GetDataValue("SELECT TOP 1 [ExternalDataFile] FROM [request];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_DATA_PUMP
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [pump_targ_sql] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REPORT_VERSIONING
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [functional_guid] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_RENDER_METHOD
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [render_method] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_ETL_LICENCE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [etl_licenses] FROM [company];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_SAAS_LICENCE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [saas_licenses] FROM [company];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_LAST_NEWREPORT_AUTOIMPORTDATE
                On Error Resume Next
                ' This probe also decides F_EXTENDED_LOOKUP_SQL, because that feature's branch in
                ' FeatureSupported passes ID 34 here.
                GData.GetDataValue("SELECT TOP 1 [last_newreport_autoimportdate] FROM [master];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_UNLOCKREPORTONCOPY
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [unlock_report_on_copy] FROM [report];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_REPORT_IMPORTFILE_FILETIMESTAMP 'This is to support use/non-use of filetimestamp for report consolidation.
                ' Unlike the other Cases, this one uses a jump. An error in the probe moves
                ' control to FNF, while a successful probe returns on the next line, before the
                ' label is reached.
                On Error GoTo FNF
                GData.GetDataValue("SELECT TOP 1 [importfile_filetimestamp] FROM [report];")
                Return eFeatureSupportedState.eSupported
' Reached only through the error jump, because the statement before the label always returns.
FNF:
                Return eFeatureSupportedState.eNotSupported
            Case F_USE_VARIABLE_CACHING
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [use_variable_caching] FROM [connection_info];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_OBJECT_TENANTING
                On Error Resume Next
                ' Probes the tenant_access table through its id column, so tenanting counts as
                ' supported whenever that table can be queried.
                GData.GetDataValue("SELECT TOP 1 [id] FROM [tenant_access];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            Case F_GENIE_LICENCE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [genie_licenses] FROM [company];")
                If Err.Number = 0 Then
                    Return eFeatureSupportedState.eSupported
                Else
                    Return eFeatureSupportedState.eNotSupported
                End If
            ' FeatureSupported reaches this for IDs 40 to 44 and 46 to 51, which have no probe
            ' above. It caches the eNotSupported returned here for the life of the process.
            Case Else
                Return eFeatureSupportedState.eNotSupported
        End Select
    End Function
    ''' <summary>
    ''' Gives callers one call per optional field. When FeatureSupported reports the feature as
    ''' present, it returns the field named by RawFeatureCode from oBrowse's recordset; otherwise it
    ''' returns the per-feature default below. Example: F_CONTAINER_PROTECTION (14), on a database
    ''' whose container table lacks prot_stamp, returns "00" without reading oBrowse. With the
    ''' column present and data loaded, it returns the value of whichever field the caller names.
    ''' Neither ByRef argument is changed here.
    ''' </summary>
    Public Function GetFeatureOrUnsupportedValue(ByRef oBrowse As PLLIB.IBrowsable, ByRef FeatureID As Integer, ByVal RawFeatureCode As String) As Object
        '   this function validates the requested data field against the supported feature
        '   id and if supported, returns a reference to the data field in the provided
        '   data object (oBrowse)

        If FeatureSupported(FeatureID) Then
            ' Return field from data object 
            If oBrowse.NoData Then
                ' A supported feature with no data loaded still yields DBNull.Value rather than
                ' the default below. Callers must therefore handle DBNull as well as the typed
                ' defaults.
                Return DBNull.Value
            Else
                ' RawData is cast to the ADO _Recordset type brought in by the ADOR import, and
                ' the field is read from the record under the cursor. RawFeatureCode must name a
                ' column in that recordset, because the support check never looks at this
                ' recordset.
                Return CType(oBrowse.RawData, _Recordset).Fields(RawFeatureCode).Value()
            End If
        Else
            ' Return a suitable default value for the requested feature
            Select Case FeatureID
                ' The defaults below are the values callers get when the column is missing, and
                ' their types vary by feature: "" for text, False for flags, and 0 or -1 for
                ' numbers. Changing a default's type can break callers that convert the result.
                Case F_REP_OUTPUT_GENERATE
                    ' The trailing numbers in these comments are the IDs of the features the Cases
                    ' belong to, matching the constants at the top of the module.
                    Return "" '          1
                Case F_REP_CLOSE_AFTER_RUN
                    Return False '       2
                Case F_REP_RUN_MACRO_POST
                    Return "" '          3
                Case F_REP_CONSOLIDATOR
                    Return False '       4
                Case F_CON_TYP_ADD_METHOD
                    Return "" '          5
                Case F_REP_RUN_ADDINS
                    Return "" '          6
                Case F_REPENT_FILT_TYPE
                    Return 0 '           7
                Case F_LICENSE_TYPE
                    Return 0 '           8
                Case F_GROUPS_DESC
                    Return "" '          9
                Case F_LOGIN_MODE
                    Return 0 '          10
                Case F_REP_BOOK_PSWD
                    Return "" '         11
                Case F_SECURITY_MODULE
                    Return False '      12
                Case F_EXPR_LOOKUP_EXTRA
                    Return "" '         13
                Case F_CONTAINER_PROTECTION
                    ' The container protection default is the two-character string "00", unlike
                    ' the empty-string defaults used for the other text features.
                    Return "00" '       14
                Case F_COMSERVER_MODULE
                    Return False '      15
                Case F_CON_TYP_SUPPORT_FLAGS
                    Return False '      16
                Case F_CON_USE_DATE_TIME_FORMAT
                    Return False '      17
                Case F_PVS_AUTO_CONNECT
                    Return False '      18
                Case F_SYS_CALSSIFICATION
                    Return False '      19
                Case F_METABASE_VERSION
                    ' Metabase version falls back to an empty string, not a number, when the
                    ' master table lacks the column.
                    Return ""
                Case F_OLAP_MODULE
                    Return False '      21
                Case F_OEM_ID
                    ' The OEM ID default is -1, the only negative default in this list.
                    Return -1 '         22
                Case F_REP_ACCESS_LEVEL
                    Return 0 '          23
                Case F_SECURITY_PARADIGM
                    Return 0 '          24
                Case F_GROUP_BY_ALIAS
                    Return 0 '          25
                Case F_REP_UDF_SET1
                    Return 0 '          26
                Case F_ADD_XL_LINKS
                    Return False '      27
                Case F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST
                    Return "" '         28
                Case F_DATA_PUMP
                    Return "" '         29
                Case F_REPORT_VERSIONING
                    Return "" '         30
                Case F_RENDER_METHOD
                    Return 0 '          31
                Case F_ETL_LICENCE
                    Return 0 '          32
                Case F_SAAS_LICENCE
                    Return 0 '          33
                Case F_LAST_NEWREPORT_AUTOIMPORTDATE
                    ' DBNull here matches what a supported feature returns when oBrowse has no
                    ' data, so both paths give callers the same empty marker.
                    Return DBNull.Value
                Case F_UNLOCKREPORTONCOPY
                    Return False
                Case F_EXTENDED_LOOKUP_SQL
                    ' ID 36 reaches this default whenever the probe for ID 34 failed, because
                    ' FeatureSupported takes its state from that probe.
                    Return False
                Case F_REPORT_IMPORTFILE_FILETIMESTAMP 'This is to support use/non-use of filetimestamp for report consolidation.
                    Return DBNull.Value 'just return as if the field is supported but empty!
                Case F_USE_VARIABLE_CACHING
                    Return False
                Case F_OBJECT_TENANTING
                    Return False
                ' IDs 40 to 44 and 46 to 51 always land in this part of the Select, since
                ' FeatureSupported never reports them as supported. Callers receive these
                ' defaults, and the recordset is never read for those IDs.
                Case F_CONTAINER_PRE_SCRIPT
                    Return ""
                Case F_REPORT_VARS
                    Return "" 'default to empty string for a variable list.
                Case F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST
                    Return "" 'default to empty string for a variable list.
                Case F_SQL_PLANNER
                    Return False 'just return as if the field is not supported
                Case F_REQUIRES_EXCEL_GENERATOR
                    Return False
                Case F_GENIE_LICENCE
                    ' Genie licence defaults to the number 0, like the ETL and SaaS licence
                    ' defaults above.
                    Return 0
                Case F_VIRTUAL_DONGLE
                    Return False
                Case F_SHOW_REP_IN_ROW_MASK_MODE_ONLY
                    Return False
                Case F_REPORT_TYPING
                    Return ""
                Case F_CONNECTION_ISOLATION_LEVELS
                    Return False
                Case F_SQL_PLANNER_HINTS
                    Return ""
                Case F_REST_BASED_UQE
                    Return False
                Case Else
                    ' Reached for any ID without a default above, such as unknown IDs.
                    ' FeatureSupported has already returned False for those, so the error is
                    ' raised instead of returning a value.
                    Err.Raise(vbObjectError, _
                                  "GetFeatureOrUnsupportedValue", _
                                  "Unknow feature ID")
            End Select
        End If

    End Function
    ''' <summary>
    ''' Returns True when a property get by name succeeds on TheObject, and False when the object
    ''' has no such member; any other failure raises an error. The check actually reads the property
    ''' late-bound, so any side effects of its getter run, and the value read is thrown away.
    ''' </summary>
    Public Function IsPropertyGetSupported(ByRef TheObject As Object, ByVal PropertyName As String) As Boolean
        '-- Checks for the presence of a named property on the supplied object.

        On Error GoTo ErrHand

        ' CallByName with CallType.Get passes no arguments, so only properties that can be read
        ' without arguments can pass this check.
        CallByName(TheObject, PropertyName, CallType.Get)

        IsPropertyGetSupported = True
        Exit Function

ErrHand:
        ' 438 is the Visual Basic error number for an object that does not support the named
        ' property or method. It is the one failure treated as a plain "no".
        If Err.Number = 438 Then
            IsPropertyGetSupported = False
        Else
            ' Any other error, including one thrown inside an existing getter, is replaced by a
            ' new vbObjectError error with a fixed source and message. The original number and
            ' text do not reach the caller.
            Err.Raise(vbObjectError, "IsPropertyGetSupported", "Unexpected Error trying to check for the existence of object property.")
        End If

    End Function

End Module
