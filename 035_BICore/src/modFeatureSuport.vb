Option Strict Off
Option Explicit On
''' <summary>
''' Decides whether the open metabase and the running edition support each optional feature, and
''' caches each answer for the rest of the process. A caller passes one of the F_ constants to
''' FeatureSupported. Its first call resets the cache. After that, GetFeatureSupportState runs only
''' while that feature's state field is still eUninitialised, and it usually decides by trying a
''' one-row SELECT of a single column or table. A few branches also apply an edition test on every
''' call, outside the cache. GetFeatureOrUnsupportedValue builds on FeatureSupported: it reads the
''' feature's column from a browse's recordset, or returns a per-feature fallback value when the
''' feature is missing. The remaining functions answer edition questions straight from the Is…
''' edition checks and, for BICore, from gIntegrator.FeatureSupport flags.
''' </summary>
Module modFeatureSuport
	
	''' <summary>
	''' Feature IDs are matched by value in FeatureSupported, GetFeatureSupportState and
	''' GetFeatureOrUnsupportedValue, so each must be unique. A new feature needs a constant, a
	''' state field, a branch in FeatureSupported, a probe case and a fallback value. Without a
	''' fallback, GetFeatureOrUnsupportedValue raises whenever the feature is unsupported.
	''' </summary>
	Public Const F_REP_OUTPUT_GENERATE As Integer = 1
	Public Const F_REP_CLOSE_AFTER_RUN As Integer = 2
	Public Const F_REP_RUN_MACRO_POST As Integer = 3
	
	''' <summary>
	''' The values run from 1 to 51 with no repeats. IDs are only ever tested for equality, so the
	''' order and the gaps between groups of constants carry no meaning.
	''' </summary>
	Public Const F_REP_CONSOLIDATOR As Integer = 4
	Public Const F_CON_TYP_ADD_METHOD As Integer = 5
	Public Const F_REP_RUN_ADDINS As Integer = 6
    Public Const F_REPENT_FILT_TYPE As Integer = 7
    ''' <summary>
    ''' F_LICENSE_TYPE and F_LOGIN_MODE are both decided by columns of the licence table, each
    ''' probed by its own query.
    ''' </summary>
    Public Const F_LICENSE_TYPE As Integer = 8
    Public Const F_GROUPS_DESC As Integer = 9
    Public Const F_LOGIN_MODE As Integer = 10
    Public Const F_REP_BOOK_PSWD As Integer = 11
    ''' <summary>
    ''' F_SECURITY_MODULE, F_ETL_LICENCE, F_SAAS_LICENCE and F_GENIE_LICENCE are all decided by
    ''' columns of the company table.
    ''' </summary>
    Public Const F_SECURITY_MODULE As Integer = 12
    Public Const F_EXPR_LOOKUP_EXTRA As Integer = 13
    Public Const F_CONTAINER_PROTECTION As Integer = 14
    ''' <summary>
    ''' Decided by whether the request table exists at all. F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST
    ''' probes a column of the same table, so this one can be supported while that one is not.
    ''' </summary>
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
	''' These three are Short while the rest are Integer. They widen when compared with the Integer
	''' FeatureID, so matching works the same.
	''' </summary>
	Public Const F_LAST_NEWREPORT_AUTOIMPORTDATE As Short = 34
	Public Const F_UNLOCKREPORTONCOPY As Short = 35
	Public Const F_EXTENDED_LOOKUP_SQL As Short = 36
	Public Const F_REPORT_IMPORTFILE_FILETIMESTAMP As Integer = 37
	Public Const F_USE_VARIABLE_CACHING As Integer = 38
	''' <summary>
	''' Decided by the existence of the tenant_access table. SupportsTenanting, near the end of the
	''' module, is a separate edition-based answer and is not combined with this one.
	''' </summary>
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
    ''' <summary>
    ''' Decided by a column of connection_info. SupportsIsolationLevels answers from the edition and
    ''' the integrator flag instead, and nothing here joins the two answers.
    ''' </summary>
    Public Const F_CONNECTION_ISOLATION_LEVELS As Integer = 49
    Public Const F_SQL_PLANNER_HINTS As Integer = 50
    ''' <summary>
    ''' 51 is the highest ID in use. A new feature should take an unused value, because both the
    ''' ElseIf chain and the Select Case statements act on the first branch whose value is equal.
    ''' </summary>
    Public Const F_REST_BASED_UQE As Integer = 51


	''' <summary>
	''' eUninitialised must stay 0. A state field that has never been assigned then reads as "not
	''' yet probed". Either other value means a probe already ran and its answer is final.
	''' </summary>
	Private Enum eFeatureSupportedState
		eUninitialised = 0
		eSupported = 1
		''' <summary>
		''' Every probe error maps to this value. A missing column, a missing table and any other
		''' failure of the query all give the same cached answer.
		''' </summary>
		eNotSupported = 2
	End Enum


	''' <summary>
	''' One cached probe result per feature ID, named after its constant.
	''' </summary>
	Private mo_F_REP_OUTPUT_GENERATE As eFeatureSupportedState
	Private mo_F_REP_CLOSE_AFTER_RUN As eFeatureSupportedState
	Private mo_F_REP_RUN_MACRO_POST As eFeatureSupportedState

	Private mo_F_REP_CONSOLIDATOR As eFeatureSupportedState
	Private mo_F_CON_TYP_ADD_METHOD As eFeatureSupportedState
    Private mo_F_REP_RUN_ADDINS As eFeatureSupportedState
    Private mo_F_REPENT_FILT_TYPE As eFeatureSupportedState
    Private mo_F_LICENSE_TYPE As eFeatureSupportedState
    Private mo_F_GROUPS_DESC As eFeatureSupportedState
    Private mo_F_LOGIN_MODE As eFeatureSupportedState
    Private mo_F_REP_BOOK_PSWD As eFeatureSupportedState
    Private mo_F_SECURITY_MODULE As eFeatureSupportedState
    Private mo_F_EXPR_LOOKUP_EXTRA As eFeatureSupportedState
    Private mo_F_CONTAINER_PROTECTION As eFeatureSupportedState
    Private mo_F_COMSERVER_MODULE As eFeatureSupportedState
    Private mo_F_CON_TYP_SUPPORT_FLAGS As eFeatureSupportedState
    Private mo_F_CON_USE_DATE_TIME_FORMAT As eFeatureSupportedState
    Private mo_F_PVS_AUTO_CONNECT As eFeatureSupportedState
    Private mo_F_SYS_CALSSIFICATION As eFeatureSupportedState
    Private mo_F_METABASE_VERSION As eFeatureSupportedState
    Private mo_F_OLAP_MODULE As eFeatureSupportedState
    Private mo_F_OEM_ID As eFeatureSupportedState
    Private mo_F_REP_ACCESS_LEVEL As eFeatureSupportedState
    Private mo_F_SECURITY_PARADIGM As eFeatureSupportedState
    Private mo_F_GROUP_BY_ALIAS As eFeatureSupportedState
    Private mo_F_REP_UDF_SET1 As eFeatureSupportedState
    Private mo_F_ADD_XL_LINKS As eFeatureSupportedState
    Private mo_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST As eFeatureSupportedState
    Private mo_F_DATA_PUMP As eFeatureSupportedState
    Private mo_F_REPORT_VERSIONING As eFeatureSupportedState
    Private mo_F_RENDER_METHOD As eFeatureSupportedState
    Private mo_F_ETL_LICENCE As eFeatureSupportedState
    Private mo_F_SAAS_LICENCE As eFeatureSupportedState
	Private mo_F_LAST_NEWREPORT_AUTOIMPORTDATE As eFeatureSupportedState
	Private mo_F_UNLOCKREPORTONCOPY As eFeatureSupportedState
	Private mo_F_EXTENDED_LOOKUP_SQL As eFeatureSupportedState
	Private mo_F_REPORT_IMPORTFILE_FILETIMESTAMP As eFeatureSupportedState
	Private mo_F_USE_VARIABLE_CACHING As eFeatureSupportedState
	Private mo_F_OBJECT_TENANTING As eFeatureSupportedState
	Private mo_F_CONTAINER_PRE_SCRIPT As eFeatureSupportedState
	Private mo_F_REPORT_VARS As eFeatureSupportedState
	Private mo_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST As eFeatureSupportedState
	Private mo_F_SQL_PLANNER As eFeatureSupportedState
	Private mo_F_REQUIRES_EXCEL_GENERATOR As eFeatureSupportedState
    Private mo_F_GENIE_LICENCE As eFeatureSupportedState
    Private mo_F_VIRTUAL_DONGLE As eFeatureSupportedState
    Private mo_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY As eFeatureSupportedState
    Private mo_F_REPORT_TYPING As eFeatureSupportedState
    Private mo_F_CONNECTION_ISOLATION_LEVELS As eFeatureSupportedState
    Private mo_F_SQL_PLANNER_HINTS As eFeatureSupportedState
    ''' <summary>
    ''' A Module's fields are shared, so there is one cache for the whole process. Every caller and
    ''' every metabase opened in the process shares these same fields.
    ''' </summary>
    Private mo_F_REST_BASED_UQE As eFeatureSupportedState

    ''' <summary>
    ''' Set once by FeatureSupported after the cache reset. Nothing in this module sets it back to
    ''' False.
    ''' </summary>
    Private DefaultsInitialised As Boolean
	
	
	''' <summary>
	''' Returns True only when the feature's cached state is eSupported and, for a few IDs, the
	''' edition also allows it. The first call for an ID runs its probe; later calls make no
	''' database round trip. An ID that matches no branch returns False without probing or caching.
	''' </summary>
	Public Function FeatureSupported(ByVal FeatureID As Integer) As Boolean

        ' Runs only once per process. After this, each cached state is only ever filled in and
        ' never cleared, so the first answer for a feature, supported or not, holds for the rest
        ' of the run. This stays true even if the metabase is upgraded or a different database is
        ' opened later.
        If Not DefaultsInitialised Then
            ' Module fields already start at 0, which is eUninitialised. So the reset on the first
            ' call leaves the cache exactly as it found it, and no probe has run before this
            ' point.
            InitialiseDefaultFeatureSet()
            ' Set after the reset, so every later call goes straight to the branch tests.
            DefaultsInitialised = True
        End If

        ' Each branch fills its own cache field from GetFeatureSupportState only while the field
        ' is still eUninitialised, then compares it with eSupported.
        If FeatureID = F_REP_OUTPUT_GENERATE Then
            ' Trace for ID 1: on the first call the field is 0, so the probe runs and stores 1
            ' (eSupported) or 2 (eNotSupported). The next call finds a non-zero value and only
            ' compares it, with no query.
            If mo_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eUninitialised Then mo_F_REP_OUTPUT_GENERATE = GetFeatureSupportState(FeatureID)
            FeatureSupported = (mo_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eSupported)
            ' Exit Function returns at once here and in each branch below. With ElseIf, no later
            ' branch would run anyway.
            Exit Function
        ElseIf FeatureID = F_REP_CLOSE_AFTER_RUN Then
            If mo_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eUninitialised Then mo_F_REP_CLOSE_AFTER_RUN = GetFeatureSupportState(FeatureID)
            ' The first = assigns the function result; the second is a comparison. The result is
            ' the Boolean test of the cached state.
            FeatureSupported = mo_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_REP_RUN_MACRO_POST Then
            If mo_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eUninitialised Then mo_F_REP_RUN_MACRO_POST = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eSupported
            Exit Function


        ElseIf FeatureID = F_REP_CONSOLIDATOR Then
            ' Each branch reads and writes only its own field. Probing one feature never fills in
            ' the cache for another, even when both test columns of the same table.
            If mo_F_REP_CONSOLIDATOR = eFeatureSupportedState.eUninitialised Then mo_F_REP_CONSOLIDATOR = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REP_CONSOLIDATOR = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_CON_TYP_ADD_METHOD Then

            If mo_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eUninitialised Then mo_F_CON_TYP_ADD_METHOD = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_REP_RUN_ADDINS Then
            If mo_F_REP_RUN_ADDINS = eFeatureSupportedState.eUninitialised Then mo_F_REP_RUN_ADDINS = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REP_RUN_ADDINS = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_REPENT_FILT_TYPE Then
            If mo_F_REPENT_FILT_TYPE = eFeatureSupportedState.eUninitialised Then mo_F_REPENT_FILT_TYPE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REPENT_FILT_TYPE = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_LICENSE_TYPE Then
            ' This branch and the login mode branch both query the licence table. Each still costs
            ' its own round trip the first time it is asked.
            If mo_F_LICENSE_TYPE = eFeatureSupportedState.eUninitialised Then mo_F_LICENSE_TYPE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_LICENSE_TYPE = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_GROUPS_DESC Then
            If mo_F_GROUPS_DESC = eFeatureSupportedState.eUninitialised Then mo_F_GROUPS_DESC = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_GROUPS_DESC = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_LOGIN_MODE Then
            If mo_F_LOGIN_MODE = eFeatureSupportedState.eUninitialised Then mo_F_LOGIN_MODE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_LOGIN_MODE = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_REP_BOOK_PSWD Then
            If mo_F_REP_BOOK_PSWD = eFeatureSupportedState.eUninitialised Then mo_F_REP_BOOK_PSWD = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REP_BOOK_PSWD = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_SECURITY_MODULE Then
            If mo_F_SECURITY_MODULE = eFeatureSupportedState.eUninitialised Then mo_F_SECURITY_MODULE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_SECURITY_MODULE = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_EXPR_LOOKUP_EXTRA Then
            If mo_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eUninitialised Then mo_F_EXPR_LOOKUP_EXTRA = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_CONTAINER_PROTECTION Then
            If mo_F_CONTAINER_PROTECTION = eFeatureSupportedState.eUninitialised Then mo_F_CONTAINER_PROTECTION = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_CONTAINER_PROTECTION = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_COMSERVER_MODULE Then
            If mo_F_COMSERVER_MODULE = eFeatureSupportedState.eUninitialised Then mo_F_COMSERVER_MODULE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_COMSERVER_MODULE = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_CON_TYP_SUPPORT_FLAGS Then
            If mo_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eUninitialised Then mo_F_CON_TYP_SUPPORT_FLAGS = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_CON_USE_DATE_TIME_FORMAT Then
            If mo_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eUninitialised Then mo_F_CON_USE_DATE_TIME_FORMAT = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_PVS_AUTO_CONNECT Then
            If mo_F_PVS_AUTO_CONNECT = eFeatureSupportedState.eUninitialised Then mo_F_PVS_AUTO_CONNECT = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_PVS_AUTO_CONNECT = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_SYS_CALSSIFICATION Then
            If mo_F_SYS_CALSSIFICATION = eFeatureSupportedState.eUninitialised Then mo_F_SYS_CALSSIFICATION = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_SYS_CALSSIFICATION = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_METABASE_VERSION Then
            ' The answer only says whether the metabase_version column exists. No stored version
            ' number is read or compared here.
            If mo_F_METABASE_VERSION = eFeatureSupportedState.eUninitialised Then mo_F_METABASE_VERSION = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_METABASE_VERSION = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_OLAP_MODULE Then
            If mo_F_OLAP_MODULE = eFeatureSupportedState.eUninitialised Then mo_F_OLAP_MODULE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_OLAP_MODULE = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_OEM_ID Then
            ' Supported only means the oem_system_id column exists. When it does not,
            ' GetFeatureOrUnsupportedValue gives -1 for this ID.
            If mo_F_OEM_ID = eFeatureSupportedState.eUninitialised Then mo_F_OEM_ID = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_OEM_ID = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_REP_ACCESS_LEVEL Then
            If mo_F_REP_ACCESS_LEVEL = eFeatureSupportedState.eUninitialised Then mo_F_REP_ACCESS_LEVEL = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REP_ACCESS_LEVEL = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_SECURITY_PARADIGM Then
            If mo_F_SECURITY_PARADIGM = eFeatureSupportedState.eUninitialised Then mo_F_SECURITY_PARADIGM = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_SECURITY_PARADIGM = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_GROUP_BY_ALIAS Then
            If mo_F_GROUP_BY_ALIAS = eFeatureSupportedState.eUninitialised Then mo_F_GROUP_BY_ALIAS = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_GROUP_BY_ALIAS = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_REP_UDF_SET1 Then
            If mo_F_REP_UDF_SET1 = eFeatureSupportedState.eUninitialised Then mo_F_REP_UDF_SET1 = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REP_UDF_SET1 = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_ADD_XL_LINKS Then
            If mo_F_ADD_XL_LINKS = eFeatureSupportedState.eUninitialised Then mo_F_ADD_XL_LINKS = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_ADD_XL_LINKS = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST Then
            If mo_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = eFeatureSupportedState.eUninitialised Then mo_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_DATA_PUMP Then
            If mo_F_DATA_PUMP = eFeatureSupportedState.eUninitialised Then mo_F_DATA_PUMP = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_DATA_PUMP = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_REPORT_VERSIONING Then
            If mo_F_REPORT_VERSIONING = eFeatureSupportedState.eUninitialised Then mo_F_REPORT_VERSIONING = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REPORT_VERSIONING = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_RENDER_METHOD Then
            If mo_F_RENDER_METHOD = eFeatureSupportedState.eUninitialised Then mo_F_RENDER_METHOD = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_RENDER_METHOD = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_ETL_LICENCE Then
            If mo_F_ETL_LICENCE = eFeatureSupportedState.eUninitialised Then mo_F_ETL_LICENCE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_ETL_LICENCE = eFeatureSupportedState.eSupported
            Exit Function
        ElseIf FeatureID = F_SAAS_LICENCE Then
            ' Like the ETL branch above, this one is decided by a column of the company table.
            If mo_F_SAAS_LICENCE = eFeatureSupportedState.eUninitialised Then mo_F_SAAS_LICENCE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_SAAS_LICENCE = eFeatureSupportedState.eSupported
            Exit Function


		ElseIf FeatureID = F_LAST_NEWREPORT_AUTOIMPORTDATE Then 
			' The three Short constants are compared here against the Integer FeatureID. The Short
			' values widen to Integer, so 34, 35 and 36 match exactly as the other IDs do.
			If mo_F_LAST_NEWREPORT_AUTOIMPORTDATE = eFeatureSupportedState.eUninitialised Then mo_F_LAST_NEWREPORT_AUTOIMPORTDATE = GetFeatureSupportState(FeatureID)
			FeatureSupported = mo_F_LAST_NEWREPORT_AUTOIMPORTDATE = eFeatureSupportedState.eSupported
			Exit Function

		ElseIf FeatureID = F_UNLOCKREPORTONCOPY Then 
			If mo_F_UNLOCKREPORTONCOPY = eFeatureSupportedState.eUninitialised Then mo_F_UNLOCKREPORTONCOPY = GetFeatureSupportState(FeatureID)
			FeatureSupported = mo_F_UNLOCKREPORTONCOPY = eFeatureSupportedState.eSupported
			Exit Function

		ElseIf FeatureID = F_EXTENDED_LOOKUP_SQL Then 
			If mo_F_EXTENDED_LOOKUP_SQL = eFeatureSupportedState.eUninitialised Then mo_F_EXTENDED_LOOKUP_SQL = GetFeatureSupportState(F_LAST_NEWREPORT_AUTOIMPORTDATE) 
			FeatureSupported = mo_F_EXTENDED_LOOKUP_SQL = eFeatureSupportedState.eSupported
			Exit Function

		ElseIf FeatureID = F_REPORT_IMPORTFILE_FILETIMESTAMP Then 
			' From here the probe call passes the constant itself rather than FeatureID. Inside
			' the branch the two are equal, so GetFeatureSupportState picks the same case either
			' way.
			If mo_F_REPORT_IMPORTFILE_FILETIMESTAMP = eFeatureSupportedState.eUninitialised Then mo_F_REPORT_IMPORTFILE_FILETIMESTAMP = GetFeatureSupportState(F_REPORT_IMPORTFILE_FILETIMESTAMP)
			FeatureSupported = mo_F_REPORT_IMPORTFILE_FILETIMESTAMP = eFeatureSupportedState.eSupported
			Exit Function

		ElseIf FeatureID = F_USE_VARIABLE_CACHING Then 
			If mo_F_USE_VARIABLE_CACHING = eFeatureSupportedState.eUninitialised Then mo_F_USE_VARIABLE_CACHING = GetFeatureSupportState(F_USE_VARIABLE_CACHING)
            FeatureSupported = mo_F_USE_VARIABLE_CACHING = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_OBJECT_TENANTING Then
            ' Only the tenant_access table probe is cached. SupportsTenanting is not consulted on
            ' this path.
            If mo_F_OBJECT_TENANTING = eFeatureSupportedState.eUninitialised Then mo_F_OBJECT_TENANTING = GetFeatureSupportState(F_OBJECT_TENANTING)
            FeatureSupported = mo_F_OBJECT_TENANTING = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_CONTAINER_PRE_SCRIPT Then
            If mo_F_CONTAINER_PRE_SCRIPT = eFeatureSupportedState.eUninitialised Then mo_F_CONTAINER_PRE_SCRIPT = GetFeatureSupportState(F_CONTAINER_PRE_SCRIPT)
            FeatureSupported = mo_F_CONTAINER_PRE_SCRIPT = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_REPORT_VARS Then
            ' The edition check for report variables sits inside the probe case, so it is cached
            ' with the column result. Contrast the SQL planner branch below, which tests the
            ' edition again on every call.
            If mo_F_REPORT_VARS = eFeatureSupportedState.eUninitialised Then mo_F_REPORT_VARS = GetFeatureSupportState(F_REPORT_VARS)
            FeatureSupported = mo_F_REPORT_VARS = eFeatureSupportedState.eSupported
            Exit Function


        ElseIf FeatureID = F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST Then
            ' SupportConsolidationConnections is evaluated once, during the probe, and its answer
            ' is folded into the cached state.
            If mo_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = eFeatureSupportedState.eUninitialised Then mo_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = GetFeatureSupportState(F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST)
            FeatureSupported = mo_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_SQL_PLANNER Then
            If mo_F_SQL_PLANNER = eFeatureSupportedState.eUninitialised Then mo_F_SQL_PLANNER = GetFeatureSupportState(F_SQL_PLANNER)
            ' VB binds the comparison tighter than And, so this reads (cached state = eSupported)
            ' And Not IsAllarixBI(). Only the column probe is cached. The edition test runs again
            ' on every call, so on AllarixBI this returns False even when the column exists.
            FeatureSupported = mo_F_SQL_PLANNER = eFeatureSupportedState.eSupported And Not IsAllarixBI()
            Exit Function

        ElseIf FeatureID = F_REQUIRES_EXCEL_GENERATOR Then
            If mo_F_REQUIRES_EXCEL_GENERATOR = eFeatureSupportedState.eUninitialised Then mo_F_REQUIRES_EXCEL_GENERATOR = GetFeatureSupportState(F_REQUIRES_EXCEL_GENERATOR)
            ' Same shape as the SQL planner branch: the cached column probe is combined with an
            ' edition test that runs on every call. Under IsAllarixBI55 this returns False
            ' whatever the probe found.
            FeatureSupported = mo_F_REQUIRES_EXCEL_GENERATOR = eFeatureSupportedState.eSupported And Not IsAllarixBI55()
            Exit Function

        ElseIf FeatureID = F_GENIE_LICENCE Then
            ' Branches from here go back to passing FeatureID, which is equal to the branch's
            ' constant.
            If mo_F_GENIE_LICENCE = eFeatureSupportedState.eUninitialised Then mo_F_GENIE_LICENCE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_GENIE_LICENCE = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_VIRTUAL_DONGLE Then
            If mo_F_VIRTUAL_DONGLE = eFeatureSupportedState.eUninitialised Then mo_F_VIRTUAL_DONGLE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_VIRTUAL_DONGLE = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_SHOW_REP_IN_ROW_MASK_MODE_ONLY Then
            If mo_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = eFeatureSupportedState.eUninitialised Then mo_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_REPORT_TYPING Then
            If mo_F_REPORT_TYPING = eFeatureSupportedState.eUninitialised Then mo_F_REPORT_TYPING = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REPORT_TYPING = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_CONNECTION_ISOLATION_LEVELS Then
            ' Only the metabase column is consulted. SupportsIsolationLevels is a separate
            ' edition-based answer.
            If mo_F_CONNECTION_ISOLATION_LEVELS = eFeatureSupportedState.eUninitialised Then mo_F_CONNECTION_ISOLATION_LEVELS = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_CONNECTION_ISOLATION_LEVELS = eFeatureSupportedState.eSupported
            Exit Function

        ElseIf FeatureID = F_SQL_PLANNER_HINTS Then
            If mo_F_SQL_PLANNER_HINTS = eFeatureSupportedState.eUninitialised Then mo_F_SQL_PLANNER_HINTS = GetFeatureSupportState(F_SQL_PLANNER_HINTS)
            ' Same pattern: the cached probe result is combined with an edition test that is not
            ' cached, so AllarixBI always gets False here.
            FeatureSupported = mo_F_SQL_PLANNER_HINTS = eFeatureSupportedState.eSupported And Not IsAllarixBI()
            Exit Function

        ElseIf FeatureID = F_REST_BASED_UQE Then
            ' This cached answer comes from a file check, not a query. A DLL placed in the
            ' directory after the first call is not noticed during this run.
            If mo_F_REST_BASED_UQE = eFeatureSupportedState.eUninitialised Then mo_F_REST_BASED_UQE = GetFeatureSupportState(FeatureID)
            FeatureSupported = mo_F_REST_BASED_UQE = eFeatureSupportedState.eSupported
            Exit Function

        End If
	End Function

	''' <summary>
	''' Puts every cached state back to eUninitialised, so the next query for each feature probes
	''' again. The return value is never set, and the caller ignores it.
	''' </summary>
	Private Function InitialiseDefaultFeatureSet() As Object

		' Each line writes 0, the eUninitialised value. No field depends on another, so the order
		' of the assignments does not matter.
		mo_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eUninitialised
		mo_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eUninitialised
		mo_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eUninitialised
		mo_F_REP_CONSOLIDATOR = eFeatureSupportedState.eUninitialised
		mo_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eUninitialised
        mo_F_REP_RUN_ADDINS = eFeatureSupportedState.eUninitialised
        mo_F_REPENT_FILT_TYPE = eFeatureSupportedState.eUninitialised
        mo_F_LICENSE_TYPE = eFeatureSupportedState.eUninitialised
        mo_F_GROUPS_DESC = eFeatureSupportedState.eUninitialised
        mo_F_LOGIN_MODE = eFeatureSupportedState.eUninitialised
        mo_F_REP_BOOK_PSWD = eFeatureSupportedState.eUninitialised
        mo_F_SECURITY_MODULE = eFeatureSupportedState.eUninitialised
        mo_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eUninitialised
        mo_F_CONTAINER_PROTECTION = eFeatureSupportedState.eUninitialised
        mo_F_COMSERVER_MODULE = eFeatureSupportedState.eUninitialised
        mo_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eUninitialised
        mo_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eUninitialised
        mo_F_PVS_AUTO_CONNECT = eFeatureSupportedState.eUninitialised
        mo_F_SYS_CALSSIFICATION = eFeatureSupportedState.eUninitialised
        mo_F_METABASE_VERSION = eFeatureSupportedState.eUninitialised
        mo_F_OLAP_MODULE = eFeatureSupportedState.eUninitialised
        mo_F_OEM_ID = eFeatureSupportedState.eUninitialised
        mo_F_REP_ACCESS_LEVEL = eFeatureSupportedState.eUninitialised
        mo_F_SECURITY_PARADIGM = eFeatureSupportedState.eUninitialised
        mo_F_GROUP_BY_ALIAS = eFeatureSupportedState.eUninitialised
        mo_F_REP_UDF_SET1 = eFeatureSupportedState.eUninitialised
        mo_F_ADD_XL_LINKS = eFeatureSupportedState.eUninitialised
        mo_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = eFeatureSupportedState.eUninitialised
        mo_F_DATA_PUMP = eFeatureSupportedState.eUninitialised
        mo_F_REPORT_VERSIONING = eFeatureSupportedState.eUninitialised
        mo_F_RENDER_METHOD = eFeatureSupportedState.eUninitialised
        mo_F_ETL_LICENCE = eFeatureSupportedState.eUninitialised
        mo_F_SAAS_LICENCE = eFeatureSupportedState.eUninitialised
        mo_F_LAST_NEWREPORT_AUTOIMPORTDATE = eFeatureSupportedState.eUninitialised
        mo_F_UNLOCKREPORTONCOPY = eFeatureSupportedState.eUninitialised
        mo_F_EXTENDED_LOOKUP_SQL = eFeatureSupportedState.eUninitialised
        mo_F_REPORT_IMPORTFILE_FILETIMESTAMP = eFeatureSupportedState.eUninitialised
        mo_F_USE_VARIABLE_CACHING = eFeatureSupportedState.eUninitialised
        mo_F_OBJECT_TENANTING = eFeatureSupportedState.eUninitialised
        mo_F_CONTAINER_PRE_SCRIPT = eFeatureSupportedState.eUninitialised
        mo_F_REPORT_VARS = eFeatureSupportedState.eUninitialised
        mo_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = eFeatureSupportedState.eUninitialised
        mo_F_SQL_PLANNER = eFeatureSupportedState.eUninitialised
        mo_F_REQUIRES_EXCEL_GENERATOR = eFeatureSupportedState.eUninitialised
        mo_F_GENIE_LICENCE = eFeatureSupportedState.eUninitialised
        mo_F_VIRTUAL_DONGLE = eFeatureSupportedState.eUninitialised
        mo_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = eFeatureSupportedState.eUninitialised
        mo_F_REPORT_TYPING = eFeatureSupportedState.eUninitialised
        mo_F_CONNECTION_ISOLATION_LEVELS = eFeatureSupportedState.eUninitialised
        mo_F_REST_BASED_UQE = eFeatureSupportedState.eUninitialised
    End Function

	''' <summary>
	''' Decides one feature. Most cases run a SELECT TOP 1 of a single column, which only succeeds
	''' when that table and column exist. Some cases add an edition or program-version condition. A
	''' probe error never escapes from here; it becomes eNotSupported.
	''' </summary>
	Private Function GetFeatureSupportState(ByVal FeatureID As Integer) As eFeatureSupportedState
		
		' Each Case runs exactly one probe and sets the result. The function returns after End
		' Select, and FeatureSupported stores the result in the matching field.
		Select Case FeatureID
			' Trace: on a metabase whose report table has no output_to column, the SELECT raises.
			' Resume Next skips on, Err.Number is non-zero, and the case returns eNotSupported,
			' which is 2.
			Case F_REP_OUTPUT_GENERATE
				' Resume Next stays in force until the function returns, so Err.Number can be read
				' right after the call. An error in one case cannot leak into another, because
				' each call runs a single case.
				On Error Resume Next
                ' Only whether the call raises matters; the returned value is thrown away. Any
                ' error raised here, not just a missing column, becomes eNotSupported. That answer
                ' is then cached for the run. Every probe case below follows this pattern.
                GData.GetDataValue("SELECT TOP 1 [output_to] FROM [report];")

				' Err.Number is tested immediately after the probe call, so it reflects that call
				' and no later statement.
				If Err.Number = 0 Then
					GetFeatureSupportState = eFeatureSupportedState.eSupported
				Else
					GetFeatureSupportState = eFeatureSupportedState.eNotSupported
				End If
				
			Case F_REP_CLOSE_AFTER_RUN
				On Error Resume Next
                ' close_on_completion on the report table decides F_REP_CLOSE_AFTER_RUN.
                GData.GetDataValue("SELECT TOP 1 [close_on_completion] FROM [report];")

				If Err.Number = 0 Then
					GetFeatureSupportState = eFeatureSupportedState.eSupported
				Else
					GetFeatureSupportState = eFeatureSupportedState.eNotSupported
				End If
				
				
			Case F_REP_RUN_MACRO_POST
				On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [post_macros] FROM [report];")

				If Err.Number = 0 Then
					GetFeatureSupportState = eFeatureSupportedState.eSupported
				Else
					GetFeatureSupportState = eFeatureSupportedState.eNotSupported
				End If
				
			Case F_REP_CONSOLIDATOR
				On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [consolidator] FROM [report];")

				If Err.Number = 0 Then
					GetFeatureSupportState = eFeatureSupportedState.eSupported
				Else
					GetFeatureSupportState = eFeatureSupportedState.eNotSupported
				End If
				
			Case F_CON_TYP_ADD_METHOD
				On Error Resume Next
                ' This feature is decided by the add_flags column of connection_type. The column
                ' name differs from the constant's name, so look for the column when changing the
                ' schema.
                GData.GetDataValue("SELECT TOP 1 [add_flags] FROM [connection_type];")

				If Err.Number = 0 Then
					GetFeatureSupportState = eFeatureSupportedState.eSupported
				Else
					GetFeatureSupportState = eFeatureSupportedState.eNotSupported
				End If
				
			Case F_REP_RUN_ADDINS
				On Error Resume Next
                ' The extra space before FROM makes no difference to the query.
                GData.GetDataValue("SELECT TOP 1 [run_addins]  FROM [report];")

				If Err.Number = 0 Then
					GetFeatureSupportState = eFeatureSupportedState.eSupported
				Else
					GetFeatureSupportState = eFeatureSupportedState.eNotSupported
				End If
				
			Case F_REPENT_FILT_TYPE
				On Error Resume Next
                ' The filt_type column of report_entity decides this feature. It is one of the few
                ' probes on a table other than report, company, master, container or the
                ' connection tables.
                GData.GetDataValue("SELECT TOP 1 [filt_type] FROM [report_entity];")

				If Err.Number = 0 Then
					GetFeatureSupportState = eFeatureSupportedState.eSupported
				Else
					GetFeatureSupportState = eFeatureSupportedState.eNotSupported
				End If
				
			Case F_LICENSE_TYPE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [lic_type] FROM [licence];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_GROUPS_DESC
                On Error Resume Next
                ' Only the presence of the description column on groups is tested. No group rows
                ' need to exist.
                GData.GetDataValue("SELECT TOP 1 [description] FROM [groups];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_LOGIN_MODE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [login_mode] FROM [licence];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If


            Case F_REP_BOOK_PSWD
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [book_pswd] FROM [report];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SECURITY_MODULE
                On Error Resume Next
                ' The sec_licenses column decides F_SECURITY_MODULE. When it is missing,
                ' GetFeatureOrUnsupportedValue gives False, not the 0 used by the ETL, SaaS and
                ' Genie licence fallbacks.
                GData.GetDataValue("SELECT TOP 1 [sec_licenses] FROM [company];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_EXPR_LOOKUP_EXTRA
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [lookup] FROM [expression];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_CONTAINER_PROTECTION
                On Error Resume Next
                ' The prot_stamp column of container decides F_CONTAINER_PROTECTION. Its fallback
                ' is the two-character "00".
                GData.GetDataValue("SELECT TOP 1 [prot_stamp] FROM [container];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_COMSERVER_MODULE
                On Error Resume Next
                ' Selecting the id column tests that the request table exists, rather than a newly
                ' added column.
                GData.GetDataValue("SELECT TOP 1 [id] FROM [request];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_CON_TYP_SUPPORT_FLAGS
                On Error Resume Next
                ' The literals_support column decides F_CON_TYP_SUPPORT_FLAGS. Three features
                ' probe connection_type: add_flags, literals_support and use_group_by_alias.
                GData.GetDataValue("SELECT TOP 1 [literals_support] FROM [connection_type];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_CON_USE_DATE_TIME_FORMAT
                On Error Resume Next
                ' The first of several probes on connection_info. Auto-connect, variable caching
                ' and isolation levels each test a different column of that table.
                GData.GetDataValue("SELECT TOP 1 [use_date_time_format] FROM [connection_info];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_PVS_AUTO_CONNECT
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [is_pvs_auto_connect] FROM [connection_info];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SYS_CALSSIFICATION
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [system_code] FROM [report];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_METABASE_VERSION
                On Error Resume Next
                ' Only the existence of the column is checked. The value returned from master is
                ' discarded.
                GData.GetDataValue("SELECT TOP 1 [metabase_version] FROM [master];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_OLAP_MODULE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [olap_type_id] FROM [connection_type];")

                ' Needs both the column and a program major version of 6 or above. For example,
                ' version 5.9 with the column present still gives eNotSupported.
                If Err.Number = 0 And My.Application.Info.Version.Major >= 6 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_OEM_ID
                On Error Resume Next
                ' oem_system_id lives in master, alongside metabase_version, security_paradigm and
                ' last_newreport_autoimportdate. Each of those is probed by its own query.
                GData.GetDataValue("SELECT TOP 1 [oem_system_id] FROM [master];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REP_ACCESS_LEVEL
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [access_level] FROM [report];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SECURITY_PARADIGM
                On Error Resume Next
                ' The security_paradigm column in master decides this feature. Its fallback is 0.
                GData.GetDataValue("SELECT TOP 1 [security_paradigm] FROM [master];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_GROUP_BY_ALIAS
                On Error Resume Next
                ' The use_group_by_alias column of connection_type decides F_GROUP_BY_ALIAS. Its
                ' fallback is 0.
                GData.GetDataValue("SELECT TOP 1 [use_group_by_alias] FROM [connection_type];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REP_UDF_SET1
                On Error Resume Next
                ' Only udf_int_1 is probed for this feature.
                GData.GetDataValue("SELECT TOP 1 [udf_int_1] FROM [report];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_ADD_XL_LINKS
                If AppVersion() >= "6.2.0.0" Or RunningInIDE() Then
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST
                On Error Resume Next
                ' The ExternalDataFile column of the request table decides this feature. The COM
                ' server feature only needs the request table itself.
                GData.GetDataValue("SELECT TOP 1 [ExternalDataFile] FROM [request];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_DATA_PUMP
                On Error Resume Next
                ' The pump_targ_sql column of report decides F_DATA_PUMP. Its fallback is an empty
                ' string.
                GData.GetDataValue("SELECT TOP 1 [pump_targ_sql] FROM [report];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REPORT_VERSIONING
                On Error Resume Next
                ' The functional_guid column decides F_REPORT_VERSIONING. The feature and column
                ' names differ.
                GData.GetDataValue("SELECT TOP 1 [functional_guid] FROM [report];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_RENDER_METHOD
                On Error Resume Next
                ' The render_method column of report decides F_RENDER_METHOD. Its fallback is 0.
                GData.GetDataValue("SELECT TOP 1 [render_method] FROM [report];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_ETL_LICENCE
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [etl_licenses] FROM [company];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SAAS_LICENCE
                On Error Resume Next
                ' Same shape as the ETL licence case, on the saas_licenses column.
                GData.GetDataValue("SELECT TOP 1 [saas_licenses] FROM [company];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_LAST_NEWREPORT_AUTOIMPORTDATE
                On Error Resume Next
                ' A column of master decides this feature. When it is missing,
                ' GetFeatureOrUnsupportedValue gives DBNull.
                GData.GetDataValue("SELECT TOP 1 [last_newreport_autoimportdate] FROM [master];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_UNLOCKREPORTONCOPY
                On Error Resume Next
                ' The unlock_report_on_copy column of report decides F_UNLOCKREPORTONCOPY.
                GData.GetDataValue("SELECT TOP 1 [unlock_report_on_copy] FROM [report];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REPORT_IMPORTFILE_FILETIMESTAMP
                ' This case jumps instead of resuming. On success the state is set here, then set
                ' again at L0, because execution falls through the label with Err.Number still 0.
                ' On failure, control lands at L0 with the error number set, giving eNotSupported.
                On Error GoTo L0
                GData.GetDataValue("SELECT TOP 1 [importfile_filetimestamp] FROM [report];")
                GetFeatureSupportState = eFeatureSupportedState.eSupported
L0:
                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_USE_VARIABLE_CACHING
                On Error Resume Next
                ' The use_variable_caching column of connection_info decides this feature.
                GData.GetDataValue("SELECT TOP 1 [use_variable_caching] FROM [connection_info];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_OBJECT_TENANTING
                On Error Resume Next
                ' Tests that the tenant_access table exists. Its contents are not used.
                GData.GetDataValue("SELECT TOP 1 [id] FROM [tenant_access];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If



            Case F_GENIE_LICENCE
                On Error Resume Next
                ' The genie_licenses column of company decides F_GENIE_LICENCE. Its fallback is 0,
                ' like the ETL and SaaS licence features.
                GData.GetDataValue("SELECT TOP 1 [genie_licenses] FROM [company];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_CONTAINER_PRE_SCRIPT
                On Error Resume Next
                ' Only exec_pre_use_script on container is probed here. The edition condition
                ' comes after it.
                GData.GetDataValue("SELECT TOP 1 [exec_pre_use_script] FROM [container];")

                ' Here the edition test is part of the cached state, unlike the SQL planner
                ' branches in FeatureSupported. Any edition other than these three caches
                ' eNotSupported even when the column exists.
                If Err.Number = 0 And (IsAllarixBI() Or IsEvdaviaSTD() Or IsBICore()) Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If


            Case F_REPORT_VARS
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [report_vars] FROM [report];")
                ' The edition test is cached together with the probe. Only AllarixBI and
                ' EvdaviaSTD can ever report this feature.
                If Err.Number = 0 And (IsAllarixBI() Or IsEvdaviaSTD()) Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST
                On Error Resume Next
                ' extra_1 on report decides the consolidation catalog list. The SQL planner hints
                ' case probes a column with the same name on container, so the two answers are
                ' independent.
                GData.GetDataValue("SELECT TOP 1 [extra_1] FROM [report];")
                ' Also gated on the edition list in SupportConsolidationConnections, and that
                ' result is cached along with the probe.
                If Err.Number = 0 And SupportConsolidationConnections() Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If


            Case F_SQL_PLANNER
                On Error Resume Next
                GData.GetDataValue("SELECT TOP 1 [cahce_db_type_id] FROM [connection_type];")
                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REQUIRES_EXCEL_GENERATOR
                On Error Resume Next
                ' The extra_int_1 column on report is probed for the Excel generator. The
                ' IsAllarixBI55 test is applied later, in FeatureSupported.
                GData.GetDataValue("SELECT TOP 1 [extra_int_1] FROM [report];")
                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_VIRTUAL_DONGLE
                On Error Resume Next
                ' Tests that the bi_virtual_dongle table exists. Its rows are not used.
                GData.GetDataValue("SELECT TOP 1 [id] FROM [bi_virtual_dongle];")
                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SHOW_REP_IN_ROW_MASK_MODE_ONLY
                On Error Resume Next
                ' extra_int_2 on report decides this feature. Its fallback is False.
                GData.GetDataValue("SELECT TOP 1 [extra_int_2] FROM [report];")
                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REPORT_TYPING
                On Error Resume Next
                ' extra_3 on report decides F_REPORT_TYPING. Its fallback is an empty string.
                GData.GetDataValue("SELECT TOP 1 [extra_3] FROM [report];")
                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_CONNECTION_ISOLATION_LEVELS
                On Error Resume Next
                ' extra_3_int on connection_info decides the isolation levels feature. Its
                ' fallback is False.
                GData.GetDataValue("SELECT TOP 1 [extra_3_int] FROM [connection_info];")
                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SQL_PLANNER_HINTS
                On Error Resume Next
                ' Only the column is cached here. The AllarixBI condition is applied in
                ' FeatureSupported on every call.
                GData.GetDataValue("SELECT TOP 1 [extra_1] FROM [container];")

                If Err.Number = 0 Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REST_BASED_UQE
                On Error Resume Next
                ' Unlike every other case, this checks the application's install directory, not
                ' the metabase. The answer reflects whether that DLL file was present the first
                ' time the feature was asked for.
                If DoesFileExist(WrapPath(My.Application.Info.DirectoryPath) & "ALUNISQLREST.DLL", False) Then
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            ' IDs with no probe are reported as not supported, and the caller caches that like any
            ' other answer.
            Case Else
                GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                Exit Function
		End Select
	End Function
	
	''' <summary>
	''' Reads a feature's column from the current row of a browsable object. When the feature is
	''' unsupported it gives a typed fallback instead, so callers need no separate check.
	''' RawFeatureCode is the field name in the underlying ADO recordset.
	''' </summary>
	Public Function GetFeatureOrUnsupportedValue(ByRef oBrowse As PLLIB.IBrowsable, ByRef FeatureID As Integer, ByVal RawFeatureCode As String) As Object
		
		' On the first request for an ID, this call may run its database probe. For the SQL
		' planner, Excel generator and planner hints IDs, it also runs an edition check every
		' time. FeatureID is ByRef, but nothing here assigns to it.
		If FeatureSupported(FeatureID) Then
			' When the browse reports no data, DBNull is returned and no field is read.
			If oBrowse.NoData Then
                GetFeatureOrUnsupportedValue = System.DBNull.Value
			Else
				' Reached only when the probe found the column. A RawFeatureCode that names a
				' different field is not checked here.
				GetFeatureOrUnsupportedValue = CType(oBrowse.RawData, ADOR._Recordset).Fields(RawFeatureCode).Value
			End If
			
		Else
			
			
			' The fallback's type differs per feature: empty string, False, 0, -1, "00" or DBNull.
			' Callers must not assume one type across features. Features that pass the probe but
			' fail an edition test, such as the SQL planner ones, also land here.
			Select Case FeatureID
				Case F_REP_OUTPUT_GENERATE
					' Example: asking for F_REP_OUTPUT_GENERATE on a metabase without output_to
					' gives "" rather than DBNull.
					GetFeatureOrUnsupportedValue = ""
					
				Case F_REP_CLOSE_AFTER_RUN
					' A Boolean False, so a caller using the value as a condition treats the
					' missing column as switched off.
					GetFeatureOrUnsupportedValue = False
					
				Case F_REP_RUN_MACRO_POST
					GetFeatureOrUnsupportedValue = ""
					
				Case F_REP_CONSOLIDATOR
					GetFeatureOrUnsupportedValue = False
					
				Case F_CON_TYP_ADD_METHOD
					GetFeatureOrUnsupportedValue = ""
					
				Case F_REP_RUN_ADDINS
					GetFeatureOrUnsupportedValue = ""
					
				Case F_REPENT_FILT_TYPE
					GetFeatureOrUnsupportedValue = 0
					
				Case F_LICENSE_TYPE
					' F_LICENSE_TYPE and F_LOGIN_MODE, both probed on the licence table, both fall
					' back to the number 0.
					GetFeatureOrUnsupportedValue = 0
					
				Case F_GROUPS_DESC
					GetFeatureOrUnsupportedValue = ""
					
				Case F_LOGIN_MODE
					GetFeatureOrUnsupportedValue = 0
					
				Case F_REP_BOOK_PSWD
					GetFeatureOrUnsupportedValue = ""
					
				Case F_SECURITY_MODULE
					GetFeatureOrUnsupportedValue = False
					
				Case F_EXPR_LOOKUP_EXTRA
					GetFeatureOrUnsupportedValue = ""
					
				Case F_CONTAINER_PROTECTION
					' A two-character string, not "". Code reading this value gets "00" when the
					' feature is unsupported.
					GetFeatureOrUnsupportedValue = "00"
					
				Case F_COMSERVER_MODULE
					' False is returned even though this feature's probe tests a table, not a
					' column.
					GetFeatureOrUnsupportedValue = False
					
				Case F_CON_TYP_SUPPORT_FLAGS
					GetFeatureOrUnsupportedValue = False
					
				Case F_CON_USE_DATE_TIME_FORMAT
					GetFeatureOrUnsupportedValue = False
					
				Case F_PVS_AUTO_CONNECT
					GetFeatureOrUnsupportedValue = False
					
				Case F_SYS_CALSSIFICATION
					GetFeatureOrUnsupportedValue = False
					
				Case F_METABASE_VERSION
					' The metabase version falls back to an empty string, not a number. A caller
					' converting it to a number gets "" when the column is absent.
					GetFeatureOrUnsupportedValue = ""
					
				Case F_OLAP_MODULE
					' Reached even when olap_type_id exists, if the program's major version is
					' below 6.
					GetFeatureOrUnsupportedValue = False
					
				Case F_OEM_ID
					' -1 rather than the 0 used by most numeric fallbacks.
					GetFeatureOrUnsupportedValue = - 1
					
				Case F_REP_ACCESS_LEVEL
					GetFeatureOrUnsupportedValue = 0
					
				Case F_SECURITY_PARADIGM
					GetFeatureOrUnsupportedValue = 0
					
				Case F_GROUP_BY_ALIAS
					' The group-by-alias fallback is the number 0, not False, although its name
					' reads like a flag.
					GetFeatureOrUnsupportedValue = 0
					
				Case F_REP_UDF_SET1
					GetFeatureOrUnsupportedValue = 0
					
				Case F_ADD_XL_LINKS
					GetFeatureOrUnsupportedValue = False
					
				Case F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST
					GetFeatureOrUnsupportedValue = ""
					
				Case F_DATA_PUMP
					GetFeatureOrUnsupportedValue = ""
					
				Case F_REPORT_VERSIONING
					GetFeatureOrUnsupportedValue = ""
					
				Case F_RENDER_METHOD
					' render_method falls back to the number 0.
					GetFeatureOrUnsupportedValue = 0
					
				Case F_ETL_LICENCE
					' ETL and SaaS licence counts fall back to 0, while the security module
					' licence falls back to False.
					GetFeatureOrUnsupportedValue = 0
					
				Case F_SAAS_LICENCE
					GetFeatureOrUnsupportedValue = 0
					
					
				Case F_LAST_NEWREPORT_AUTOIMPORTDATE
                    ' DBNull, the same value an empty browse gives on the supported path, so
                    ' callers handle both alike.
                    GetFeatureOrUnsupportedValue = System.DBNull.Value
					
				Case F_UNLOCKREPORTONCOPY
					GetFeatureOrUnsupportedValue = False
					
				Case F_EXTENDED_LOOKUP_SQL
					GetFeatureOrUnsupportedValue = False
					
				Case F_REPORT_IMPORTFILE_FILETIMESTAMP 
                    ' Same DBNull fallback as the auto-import date, which matches the NoData
                    ' result on the supported path.
                    GetFeatureOrUnsupportedValue = System.DBNull.Value
					
				Case F_USE_VARIABLE_CACHING
					GetFeatureOrUnsupportedValue = False
					
				Case F_OBJECT_TENANTING
					GetFeatureOrUnsupportedValue = False
					
				Case F_CONTAINER_PRE_SCRIPT
					' Editions outside AllarixBI, EvdaviaSTD and BICore get "" here even when
					' exec_pre_use_script exists.
					GetFeatureOrUnsupportedValue = ""
					
				Case F_REPORT_VARS
					' Any edition other than AllarixBI and EvdaviaSTD gets "" for report
					' variables, whatever the probe found.
					GetFeatureOrUnsupportedValue = ""
					
				Case F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST
					' Also returned when SupportConsolidationConnections was False at probe time,
					' even if extra_1 exists.
					GetFeatureOrUnsupportedValue = ""
					
					
				Case F_SQL_PLANNER
					GetFeatureOrUnsupportedValue = False
					
				Case F_REQUIRES_EXCEL_GENERATOR
					' Under IsAllarixBI55, this False is returned whatever the extra_int_1 probe
					' found.
					GetFeatureOrUnsupportedValue = False
					
                Case F_GENIE_LICENCE
                    ' Genie, ETL and SaaS licence counts all fall back to 0.
                    GetFeatureOrUnsupportedValue = 0

                Case F_VIRTUAL_DONGLE
                    GetFeatureOrUnsupportedValue = False

                Case F_SHOW_REP_IN_ROW_MASK_MODE_ONLY
                    GetFeatureOrUnsupportedValue = False

                Case F_REPORT_TYPING
                    GetFeatureOrUnsupportedValue = ""

                Case F_CONNECTION_ISOLATION_LEVELS
                    GetFeatureOrUnsupportedValue = False

                Case F_SQL_PLANNER_HINTS
                    ' The planner hints fall back to "", while the SQL planner itself falls back
                    ' to False. The two are not interchangeable.
                    GetFeatureOrUnsupportedValue = ""

                Case F_REST_BASED_UQE
                    ' Returned whenever the REST DLL was absent at the first check in this run.
                    GetFeatureOrUnsupportedValue = False

                Case Else
					' Reached only for an unsupported ID that has no fallback entry. Supported IDs
					' return earlier and never get here.
					Err.Raise(vbObjectError, "GetFeatureOrUnsupportedValue", "Unknow feature ID")
			End Select
			
		End If
	End Function
	
	''' <summary>
	''' Tests for a property by actually reading it through late binding, so the getter runs with
	''' whatever effects it has. The value read is thrown away.
	''' </summary>
	Public Function IsPropertyGetSupported(ByRef TheObject As Object, ByVal PropertyName As String) As Boolean
        ' The handler also catches errors raised inside the property getter, not only a missing
        ' member.
        On Error GoTo IsPropertyGetSupported_Error

        ' The getter is called with no arguments, and its result is discarded.
        CallByName(TheObject, PropertyName, CallType.Get)

        ' True means the read completed without error. It says nothing about the value the
        ' property holds.
        IsPropertyGetSupported = True
        Exit Function

IsPropertyGetSupported_Error:

		' Error 438 means the object has no such property or method. Only this code is taken as
		' "not there".
		If Err.Number = 438 Then
			' Only the 438 case reports False. Every other error path ends in the raise below.
			IsPropertyGetSupported = False
			Exit Function
		End If
		
        ' Any other error is replaced by a generic vbObjectError. The original number and message
        ' are not passed on.
        Err.Raise(vbObjectError, "IsPropertyGetSupported", "Unexpected Error trying to check for the existence of object property.")
    End Function
	
	''' <summary>
	''' Depends only on the edition checks, not on the metabase. Nothing is cached, and each call
	''' runs both tests, since Or does not stop at the first True.
	''' </summary>
	Public Function FeatureSupportXMLRenderingDefault() As Boolean
        ' True only for the EvdaviaSTD and BICore editions.
        FeatureSupportXMLRenderingDefault = IsEvdaviaSTD() Or IsBICore()
    End Function
	
	''' <summary>
	''' For BICore, the answer comes from gIntegrator.FeatureSupport.Community on every call.
	''' Nothing here caches it.
	''' </summary>
	Public Function FeatureIncludeCommunity() As Boolean
		' AllarixBI is tested first, so it yields False even if IsBICore is also true. Under
		' BICore the integrator's flag decides. Every other edition gets True.
		If IsAllarixBI() Then
			FeatureIncludeCommunity = False 
		ElseIf IsBICore() Then 
			FeatureIncludeCommunity = gIntegrator.FeatureSupport.Community
		Else
			FeatureIncludeCommunity = True
		End If
	End Function
	
	''' <summary>
	''' Unlike FeatureIncludeCommunity, AllarixBI is not singled out here and gets True.
	''' </summary>
	Public Function FeatureIncludeDirectQuery() As Boolean
		' Only BICore defers to the integrator; all other editions get True.
		If IsBICore() Then 
			FeatureIncludeDirectQuery = gIntegrator.FeatureSupport.DirectQuery
		Else
			FeatureIncludeDirectQuery = True
		End If
	End Function
	
	''' <summary>
	''' Unlike FeatureIncludeDirectQuery, the non-BICore answer here is False, not True.
	''' </summary>
	Public Function SupportsReportProtection() As Boolean
		' Any edition other than BICore returns the Boolean default, False.
		If IsBICore() Then 
			SupportsReportProtection = gIntegrator.FeatureSupport.ReportProtection
		End If
	End Function
	
	''' <summary>
	''' Independent of the F_OBJECT_TENANTING probe of the tenant_access table. This answer depends
	''' only on the edition and the integrator flag.
	''' </summary>
	Public Function SupportsTenanting() As Boolean
		' Any edition other than BICore returns the Boolean default, False.
		If IsBICore() Then 
			SupportsTenanting = gIntegrator.FeatureSupport.Tenanting
		End If
	End Function
	
	''' <summary>
	''' VB's Or evaluates every operand, so all seven edition checks run on each call even when the
	''' first one is true.
	''' </summary>
	Public Function SupportConsolidationConnections() As Boolean
		' A fixed edition list; any edition not named here gets False. The consolidation catalog
		' list probe also depends on this list.
		If IsAllarixBI() _
		Or IsBICore() _
		Or IsEvdaviaSTD() _
		Or IsEvdaviaSYP() _
		Or IsEvdaviaSBO() _
		Or IsEvdaviaACP() _
		Or IsEvdaviaDCS() _
		Then 
			' The consolidation catalog list probe caches this result, so a later change in these
			' checks does not reach a feature that has already been probed.
			SupportConsolidationConnections = True
		Else
			SupportConsolidationConnections = False 
		End If
	End Function

    ''' <summary>
    ''' F_CONNECTION_ISOLATION_LEVELS in FeatureSupported checks the metabase column. This function
    ''' checks the edition and the integrator flag, and the two are not combined here.
    ''' </summary>
    Public Function SupportsIsolationLevels() As Boolean
        ' Any edition other than BICore returns the Boolean default, False.
        If IsBICore() Then
            SupportsIsolationLevels = gIntegrator.FeatureSupport.ConnectionIsolationLevels
        End If
    End Function
End Module
