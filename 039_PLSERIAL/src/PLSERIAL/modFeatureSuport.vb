Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports ADODB
Imports ADOR


Namespace PLSERIAL
''' <summary>
''' Every probe here goes through GData, so answers describe whichever database that
''' object reaches when a feature is first checked. Adding a feature needs five things: a new
''' constant, a cache field, a branch in FeatureSupported, a Case in GetFeatureSupportState and a
''' Case in GetFeatureOrUnsupportedValue. An ID missing from the probe Select is always reported
''' unsupported. An ID missing from the default Select raises an error whenever it is unsupported.
''' </summary>
Module modFeatureSuport
	
	' This module has been created to provide a consistent way of determining
	' whether the current "User Interface" supports a particular feature.
	
	' This is required as each piece of user interface may contain prompting
	' for information on areas that may not be supported in the base data
	' position it is talking to.
	' Each dialog / point of data entry should check this before prompting
	' for values that could be unsupported.
	
	' In addition, the various CRUD operations should check which features
	' are unsupported and 'unset' the values if required.
	
	
	' Note that the FeatureID's are arbitrary and a enumeration will provide
	' a 'sort of' Object / Enumeration capability.
	
	
	Private Enum eFeatureSupportedState
		''' <summary>
		''' This must stay 0. Module-level fields of this enum hold 0 before anything is assigned,
		''' and FeatureSupported relies on that to recognise a feature that has not been probed yet.
		''' </summary>
		eUninitialised = 0
		eSupported = 1
		eNotSupported = 2
	End Enum
	
	' Report features
	Public Const F_REP_OUTPUT_GENERATE As Integer = 1
	''' <summary>
	''' The numeric values are relied on elsewhere. GetFeatureSupportState matches 1 to 9 by literal
	''' number, and GetFeatureOrUnsupportedValue matches 1 to 36 the same way, so changing a value
	''' here breaks those matches without any compile error. Values must also stay unique, because
	''' each branch and Case tests a single number.
	''' </summary>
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
	''' These three are Short while the rest are Integer. They widen to Integer when compared with
	''' FeatureID or passed to GetFeatureSupportState, so the type difference does not change
	''' matching.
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

	' The features other modules test by name.
	Public Enum eFeatureSupportFlags
		eOEMSolutionSupported = F_OEM_ID
		eTenancy = F_OBJECT_TENANTING
	End Enum
	
	''' <summary>
	''' One cached state per feature ID. Each starts as eUninitialised and is set once by
	''' FeatureSupported from the result of GetFeatureSupportState.
	''' </summary>
	Private e_F_REP_OUTPUT_GENERATE As eFeatureSupportedState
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
	''' False until the first FeatureSupported call. Nothing in this module sets it back to False,
	''' so InitialiseDefaultFeatureSet runs at most once per process.
	''' </summary>
	Private DefaultsInitialised As Boolean
	
	''' <summary>
	''' Returns True when the connected database supports FeatureID. An ID that matches none of the
	''' branches below returns False without any query. The first call for a feature may run a
	''' database query, and the answer is kept in module-level fields for the life of the process. A
	''' database reached later through the same object is not probed again.
	''' </summary>
	Public Function FeatureSupported(ByVal FeatureID As Integer) As Boolean

	' Make sure that the defaults are initialised....
    If Not DefaultsInitialised Then
      ' Called once, before any cache field is read. The flag is set afterwards so that later
      ' calls skip this step.
      InitialiseDefaultFeatureSet()
      DefaultsInitialised = True
    End If

    If FeatureID = F_REP_OUTPUT_GENERATE Then
      ' The probe runs only while this field still holds eUninitialised. GetFeatureSupportState
      ' always returns eSupported or eNotSupported, so each feature queries the database at most
      ' once per process. Later calls are answered from the field.
      If e_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eUninitialised Then _
          e_F_REP_OUTPUT_GENERATE = GetFeatureSupportState(FeatureID)
      ' Only eSupported yields True; eNotSupported gives False.
      FeatureSupported = (e_F_REP_OUTPUT_GENERATE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REP_CLOSE_AFTER_RUN Then
      If e_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eUninitialised Then _
          e_F_REP_CLOSE_AFTER_RUN = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REP_CLOSE_AFTER_RUN = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REP_RUN_MACRO_POST Then
      If e_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eUninitialised Then _
          e_F_REP_RUN_MACRO_POST = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REP_RUN_MACRO_POST = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REP_CONSOLIDATOR Then
      If e_F_REP_CONSOLIDATOR = eFeatureSupportedState.eUninitialised Then _
          e_F_REP_CONSOLIDATOR = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REP_CONSOLIDATOR = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_CON_TYP_ADD_METHOD Then
      If e_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eUninitialised Then _
          e_F_CON_TYP_ADD_METHOD = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_CON_TYP_ADD_METHOD = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REP_RUN_ADDINS Then
      If e_F_REP_RUN_ADDINS = eFeatureSupportedState.eUninitialised Then _
          e_F_REP_RUN_ADDINS = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REP_RUN_ADDINS = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REPENT_FILT_TYPE Then
      If e_F_REPENT_FILT_TYPE = eFeatureSupportedState.eUninitialised Then _
          e_F_REPENT_FILT_TYPE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REPENT_FILT_TYPE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_LICENSE_TYPE Then
      If e_F_LICENSE_TYPE = eFeatureSupportedState.eUninitialised Then _
          e_F_LICENSE_TYPE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_LICENSE_TYPE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_GROUPS_DESC Then
      If e_F_GROUPS_DESC = eFeatureSupportedState.eUninitialised Then _
          e_F_GROUPS_DESC = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_GROUPS_DESC = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_LOGIN_MODE Then
      If e_F_LOGIN_MODE = eFeatureSupportedState.eUninitialised Then _
          e_F_LOGIN_MODE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_LOGIN_MODE = eFeatureSupportedState.eSupported)


    ElseIf FeatureID = F_REP_BOOK_PSWD Then
      If e_F_REP_BOOK_PSWD = eFeatureSupportedState.eUninitialised Then _
          e_F_REP_BOOK_PSWD = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REP_BOOK_PSWD = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_SECURITY_MODULE Then
      If e_F_SECURITY_MODULE = eFeatureSupportedState.eUninitialised Then _
          e_F_SECURITY_MODULE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_SECURITY_MODULE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_EXPR_LOOKUP_EXTRA Then
      If e_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eUninitialised Then _
          e_F_EXPR_LOOKUP_EXTRA = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_EXPR_LOOKUP_EXTRA = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_CONTAINER_PROTECTION Then
      If e_F_CONTAINER_PROTECTION = eFeatureSupportedState.eUninitialised Then _
          e_F_CONTAINER_PROTECTION = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_CONTAINER_PROTECTION = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_COMSERVER_MODULE Then
      If e_F_COMSERVER_MODULE = eFeatureSupportedState.eUninitialised Then _
          e_F_COMSERVER_MODULE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_COMSERVER_MODULE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_CON_TYP_SUPPORT_FLAGS Then
      If e_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eUninitialised Then _
          e_F_CON_TYP_SUPPORT_FLAGS = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_CON_TYP_SUPPORT_FLAGS = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_CON_USE_DATE_TIME_FORMAT Then
      If e_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eUninitialised Then _
          e_F_CON_USE_DATE_TIME_FORMAT = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_CON_USE_DATE_TIME_FORMAT = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_PVS_AUTO_CONNECT Then
      If e_F_PVS_AUTO_CONNECT = eFeatureSupportedState.eUninitialised Then _
          e_F_PVS_AUTO_CONNECT = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_PVS_AUTO_CONNECT = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_SYS_CALSSIFICATION Then
      If e_F_SYS_CALSSIFICATION = eFeatureSupportedState.eUninitialised Then _
          e_F_SYS_CALSSIFICATION = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_SYS_CALSSIFICATION = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_METABASE_VERSION Then
      If e_F_METABASE_VERSION = eFeatureSupportedState.eUninitialised Then _
          e_F_METABASE_VERSION = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_METABASE_VERSION = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_OLAP_MODULE Then
      If e_F_OLAP_MODULE = eFeatureSupportedState.eUninitialised Then _
          e_F_OLAP_MODULE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_OLAP_MODULE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_OEM_ID Then
      If e_F_OEM_ID = eFeatureSupportedState.eUninitialised Then _
          e_F_OEM_ID = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_OEM_ID = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REP_ACCESS_LEVEL Then
      If e_F_REP_ACCESS_LEVEL = eFeatureSupportedState.eUninitialised Then _
          e_F_REP_ACCESS_LEVEL = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REP_ACCESS_LEVEL = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_SECURITY_PARADIGM Then
      If e_F_SECURITY_PARADIGM = eFeatureSupportedState.eUninitialised Then _
          e_F_SECURITY_PARADIGM = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_SECURITY_PARADIGM = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_GROUP_BY_ALIAS Then
      If e_F_GROUP_BY_ALIAS = eFeatureSupportedState.eUninitialised Then _
          e_F_GROUP_BY_ALIAS = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_GROUP_BY_ALIAS = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REP_UDF_SET1 Then
      If e_F_REP_UDF_SET1 = eFeatureSupportedState.eUninitialised Then _
          e_F_REP_UDF_SET1 = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REP_UDF_SET1 = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_ADD_XL_LINKS Then
      If e_F_ADD_XL_LINKS = eFeatureSupportedState.eUninitialised Then _
          e_F_ADD_XL_LINKS = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_ADD_XL_LINKS = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST Then
      If e_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = eFeatureSupportedState.eUninitialised Then _
          e_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_USE_EXTERNAL_DATA_FILE_FOR_REQUEST = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_DATA_PUMP Then
      If e_F_DATA_PUMP = eFeatureSupportedState.eUninitialised Then _
          e_F_DATA_PUMP = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_DATA_PUMP = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REPORT_VERSIONING Then
      If e_F_REPORT_VERSIONING = eFeatureSupportedState.eUninitialised Then _
          e_F_REPORT_VERSIONING = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REPORT_VERSIONING = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_RENDER_METHOD Then
      If e_F_RENDER_METHOD = eFeatureSupportedState.eUninitialised Then _
          e_F_RENDER_METHOD = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_RENDER_METHOD = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_ETL_LICENCE Then
      If e_F_ETL_LICENCE = eFeatureSupportedState.eUninitialised Then _
          e_F_ETL_LICENCE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_ETL_LICENCE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_SAAS_LICENCE Then
      If e_F_SAAS_LICENCE = eFeatureSupportedState.eUninitialised Then _
          e_F_SAAS_LICENCE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_SAAS_LICENCE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_LAST_NEWREPORT_AUTOIMPORTDATE Then
      If e_F_LAST_NEWREPORT_AUTOIMPORTDATE = eFeatureSupportedState.eUninitialised Then _
          e_F_LAST_NEWREPORT_AUTOIMPORTDATE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_LAST_NEWREPORT_AUTOIMPORTDATE = eFeatureSupportedState.eSupported)
    ElseIf FeatureID = F_UNLOCKREPORTONCOPY Then
      If e_F_UNLOCKREPORTONCOPY = eFeatureSupportedState.eUninitialised Then _
          e_F_UNLOCKREPORTONCOPY = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_UNLOCKREPORTONCOPY = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = 36 Then
      If e_F_EXTENDED_LOOKUP_SQL = eFeatureSupportedState.eUninitialised Then _
          e_F_EXTENDED_LOOKUP_SQL = GetFeatureSupportState(F_LAST_NEWREPORT_AUTOIMPORTDATE)
      FeatureSupported = (e_F_EXTENDED_LOOKUP_SQL = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REPORT_IMPORTFILE_FILETIMESTAMP Then
      If e_F_REPORT_IMPORTFILE_FILETIMESTAMP = eFeatureSupportedState.eUninitialised Then _
          e_F_REPORT_IMPORTFILE_FILETIMESTAMP = GetFeatureSupportState(F_REPORT_IMPORTFILE_FILETIMESTAMP)
      FeatureSupported = (e_F_REPORT_IMPORTFILE_FILETIMESTAMP = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_USE_VARIABLE_CACHING Then
      If e_F_USE_VARIABLE_CACHING = eFeatureSupportedState.eUninitialised Then _
          e_F_USE_VARIABLE_CACHING = GetFeatureSupportState(F_USE_VARIABLE_CACHING)
      FeatureSupported = (e_F_USE_VARIABLE_CACHING = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_OBJECT_TENANTING Then
      If e_F_OBJECT_TENANTING = eFeatureSupportedState.eUninitialised Then _
          e_F_OBJECT_TENANTING = GetFeatureSupportState(F_OBJECT_TENANTING)
      FeatureSupported = (e_F_OBJECT_TENANTING = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_CONTAINER_PRE_SCRIPT Then
      If e_F_CONTAINER_PRE_SCRIPT = eFeatureSupportedState.eUninitialised Then _
          e_F_CONTAINER_PRE_SCRIPT = GetFeatureSupportState(F_CONTAINER_PRE_SCRIPT)
      FeatureSupported = (e_F_CONTAINER_PRE_SCRIPT = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REPORT_VARS Then
      If e_F_REPORT_VARS = eFeatureSupportedState.eUninitialised Then _
          e_F_REPORT_VARS = GetFeatureSupportState(F_REPORT_VARS)
      FeatureSupported = (e_F_REPORT_VARS = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST Then
      If e_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = eFeatureSupportedState.eUninitialised Then _
          e_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = GetFeatureSupportState(F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST)
      FeatureSupported = (e_F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_SQL_PLANNER Then
      If e_F_SQL_PLANNER = eFeatureSupportedState.eUninitialised Then _
          e_F_SQL_PLANNER = GetFeatureSupportState(F_SQL_PLANNER)
      FeatureSupported = (e_F_SQL_PLANNER = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REQUIRES_EXCEL_GENERATOR Then
      If e_F_REQUIRES_EXCEL_GENERATOR = eFeatureSupportedState.eUninitialised Then _
          e_F_REQUIRES_EXCEL_GENERATOR = GetFeatureSupportState(F_REQUIRES_EXCEL_GENERATOR)
      FeatureSupported = (e_F_REQUIRES_EXCEL_GENERATOR = eFeatureSupportedState.eSupported)
      
    ElseIf FeatureID = F_GENIE_LICENCE Then
      If e_F_GENIE_LICENCE = eFeatureSupportedState.eUninitialised Then _
          e_F_GENIE_LICENCE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_GENIE_LICENCE = eFeatureSupportedState.eSupported)
    
    ElseIf FeatureID = F_VIRTUAL_DONGLE Then
      If e_F_VIRTUAL_DONGLE = eFeatureSupportedState.eUninitialised Then _
          e_F_VIRTUAL_DONGLE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_VIRTUAL_DONGLE = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_SHOW_REP_IN_ROW_MASK_MODE_ONLY Then
      If e_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = eFeatureSupportedState.eUninitialised Then _
          e_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_SHOW_REP_IN_ROW_MASK_MODE_ONLY = eFeatureSupportedState.eSupported)

    ElseIf FeatureID = F_REPORT_TYPING Then
      If e_F_REPORT_TYPING = eFeatureSupportedState.eUninitialised Then _
          e_F_REPORT_TYPING = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REPORT_TYPING = eFeatureSupportedState.eSupported)
      
    ElseIf FeatureID = F_CONNECTION_ISOLATION_LEVELS Then
      If e_F_CONNECTION_ISOLATION_LEVELS = eFeatureSupportedState.eUninitialised Then _
          e_F_CONNECTION_ISOLATION_LEVELS = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_CONNECTION_ISOLATION_LEVELS = eFeatureSupportedState.eSupported)
      
    ElseIf FeatureID = F_SQL_PLANNER_HINTS Then
      If e_F_SQL_PLANNER_HINTS = eFeatureSupportedState.eUninitialised Then _
          e_F_SQL_PLANNER_HINTS = GetFeatureSupportState(F_SQL_PLANNER_HINTS)
      FeatureSupported = (e_F_SQL_PLANNER_HINTS = eFeatureSupportedState.eSupported)
      
    ElseIf FeatureID = F_REST_BASED_UQE Then
      If e_F_REST_BASED_UQE = eFeatureSupportedState.eUninitialised Then _
          e_F_REST_BASED_UQE = GetFeatureSupportState(FeatureID)
      FeatureSupported = (e_F_REST_BASED_UQE = eFeatureSupportedState.eSupported)

    End If

	End Function
	
	
	''' <summary>
	''' Sets the cached states to eUninitialised, the same value they hold before any assignment. It
	''' is private and reached only from FeatureSupported behind DefaultsInitialised, so it offers
	''' no way to force a feature to be probed again.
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
	''' Probes the connected database for the table or column behind FeatureID. Every path assigns
	''' eSupported or eNotSupported, so this never returns eUninitialised. That lets
	''' FeatureSupported treat any stored value as final.
	''' </summary>
	Private Function GetFeatureSupportState(ByVal FeatureID As Integer) As eFeatureSupportedState
		
		' This is the meat of the module.
		' This is where we actually implement the method by which we can
		' tell whether this copy of Designer supports the feature.
		
		' This is done with a cascading set of tests depending on the nature
		' of the Feature ID passed.
		' In addition we try to cater for run time varience in how to detect
		' that the feature is supported
		
		Select Case FeatureID
			
            ' The value the query returns is discarded; support depends only on whether the
            ' statement ran without raising. TOP 1 keeps each probe to at most one row. Cases 1 to
            ' 9 match by bare number and the later ones by constant name, so both forms must stay
            ' equal to the constant values.
            Case 1
                ' Resume Next keeps a failing query from propagating, so a missing table or column
                ' shows up only as a non-zero Err.Number on the test below. Any failure counts, a
                ' lost connection included, and the resulting eNotSupported is cached by
                ' FeatureSupported for the rest of the process.
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [output_to] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case 2
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [close_on_completion] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case 3
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [post_macros] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case 4
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [consolidator] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case 5
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [add_flags] FROM [connection_type];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case 6
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [run_addins]  FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case 7
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [filt_type] FROM [report_entity];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case 8
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [lic_type] FROM [licence];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case 9
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [description] FROM [groups];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_LOGIN_MODE
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [login_mode] FROM [licence];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REP_BOOK_PSWD
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [book_pswd] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SECURITY_MODULE
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [sec_licenses] FROM [company];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_EXPR_LOOKUP_EXTRA
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [lookup] FROM [expression];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_CONTAINER_PROTECTION
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [prot_stamp] FROM [container];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_COMSERVER_MODULE
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [id] FROM [request];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_CON_TYP_SUPPORT_FLAGS
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [literals_support] FROM [connection_type];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_CON_USE_DATE_TIME_FORMAT
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [use_date_time_format] FROM [connection_info];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_PVS_AUTO_CONNECT
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [is_pvs_auto_connect] FROM [connection_info];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SYS_CALSSIFICATION
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [system_code] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_METABASE_VERSION
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [metabase_version] FROM [master];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_OLAP_MODULE
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [olap_type_id] FROM [connection_type];")
                ' Both conditions must hold: the olap_type_id column must be readable, and the
                ' running application's major version must be at least 6. For example, version 5.4
                ' against a database that has the column still gets eNotSupported, and
                ' FeatureSupported caches that answer like any other.
                If Err.Number = 0 And My.Application.Info.Version.Major >= 6 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_OEM_ID
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [oem_system_id] FROM [master];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REP_ACCESS_LEVEL
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [access_level] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If


            Case F_SECURITY_PARADIGM
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [security_paradigm] FROM [master];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_GROUP_BY_ALIAS
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [use_group_by_alias] FROM [connection_type];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REP_UDF_SET1
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [udf_int_1] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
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
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [ExternalDataFile] FROM [request];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If
            Case F_DATA_PUMP
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [pump_targ_sql] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If
            Case F_REPORT_VERSIONING
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [functional_guid] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If
            Case F_RENDER_METHOD
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [render_method] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If
                
            Case F_ETL_LICENCE
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [etl_licenses] FROM [company];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_SAAS_LICENCE
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [saas_licenses] FROM [company];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If
            Case F_LAST_NEWREPORT_AUTOIMPORTDATE
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [last_newreport_autoimportdate] FROM [master];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_UNLOCKREPORTONCOPY
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [unlock_report_on_copy] FROM [report];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_REPORT_IMPORTFILE_FILETIMESTAMP
                ' This probe uses On Error GoTo instead of Resume Next. A failing query jumps
                ' straight to ErrTag and never reaches the eSupported assignment below it.
                On Error GoTo ErrTag
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [importfile_filetimestamp] FROM [report];")
                GetFeatureSupportState = eFeatureSupportedState.eSupported
                ' Exit Function is required on the success path. Without it, execution would fall
                ' through into ErrTag and overwrite eSupported with eNotSupported.
                Exit Function
' Reached only when the query raised an error. The result stays eNotSupported, and execution
' continues past End Select to the end of the function.
ErrTag:
                GetFeatureSupportState = eFeatureSupportedState.eNotSupported

            Case F_USE_VARIABLE_CACHING
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [use_variable_caching] FROM [connection_info];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_OBJECT_TENANTING
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [id] FROM [tenant_access];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If

            Case F_GENIE_LICENCE
                On Error Resume Next
                'UPGRADE_WARNING: Couldn't resolve default property of object modSerial.GData.GetDataValue(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                GData.GetDataValue("SELECT TOP 1 [genie_licenses] FROM [company];")
                If Err.Number = 0 Then 'No Error - Supported
                    GetFeatureSupportState = eFeatureSupportedState.eSupported
                Else 'Not Supported
                    GetFeatureSupportState = eFeatureSupportedState.eNotSupported
                End If
            ' A FeatureID without its own Case here is reported unsupported without touching the
            ' database. FeatureSupported then caches that answer exactly like a real probe result.
            Case Else
                GetFeatureSupportState = eFeatureSupportedState.eNotSupported

        End Select
		
	End Function
	
	
	''' <summary>
	''' Returns column RawFeatureCode from the current row of oBrowse when FeatureID is supported,
	''' or a fixed typed default when it is not. Callers can therefore read optional columns without
	''' checking support themselves. RawFeatureCode must name a column of oBrowse.RawData whenever
	''' the feature is supported. FeatureID is passed ByRef but is not changed here.
	''' </summary>
	Public Function GetFeatureOrUnsupportedValue(ByRef oBrowse As PLLIB.IBrowsable, ByRef FeatureID As Integer, ByVal RawFeatureCode As String) As Object
		
		' This may trigger the one-time database probe for FeatureID.
		If FeatureSupported(FeatureID) = True Then
			' With no current row there is nothing to read, so a supported feature gives DBNull
			' here. An unsupported feature gets the typed default chosen below instead, so callers
			' must handle both DBNull and the defaults.
			If oBrowse.NoData Then
                GetFeatureOrUnsupportedValue = System.DBNull.Value
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object oBrowse.RawData. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object oBrowse.RawData.Fields.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				GetFeatureOrUnsupportedValue = oBrowse.RawData.Fields(RawFeatureCode).Value
			End If
			
			' Without this exit, the value just read would be overwritten by the default chosen in
			' the Select below.
			Exit Function
			
		End If
		
        ' Determine what default value to return for the FeatureID passed.
        ' If there is no good default value, scream out an error!

        Select Case FeatureID

            ' Defaults follow the column type: an empty string for text, False for flags, 0 for
            ' numbers and DBNull for dates. Callers get a value of the same kind whether or not
            ' the column exists.
            Case 1 ' "output_to"
                GetFeatureOrUnsupportedValue = ""
            Case 2 ' "close_on_completion"
                GetFeatureOrUnsupportedValue = False
            Case 3 ' "post_macros"
                GetFeatureOrUnsupportedValue = ""
            Case 4 ' "consolidator"
                GetFeatureOrUnsupportedValue = False
            Case 5 ' "add_flags"
                GetFeatureOrUnsupportedValue = ""
            Case 6 ' "run_addins"
                GetFeatureOrUnsupportedValue = ""
            Case 7 ' "filt_type"
                GetFeatureOrUnsupportedValue = 0
            Case 8 ' "lic_type"
                GetFeatureOrUnsupportedValue = 0
            Case 9 ' "groups.description"
                GetFeatureOrUnsupportedValue = ""
            Case 10 ' "licence.login_mode"
                GetFeatureOrUnsupportedValue = 0
            Case 11 ' "report.book_pswd"
                GetFeatureOrUnsupportedValue = ""
            Case 12 ' "company.sec_licences"
                GetFeatureOrUnsupportedValue = False
            Case 13 ' "expression.lookup"
                GetFeatureOrUnsupportedValue = ""
            Case 14 ' "container.prot_stamp"
                ' This default is the two-character string "00", not a number, so callers
                ' comparing it must treat it as text.
                GetFeatureOrUnsupportedValue = "00"
            Case 15
                GetFeatureOrUnsupportedValue = False
            Case 16
                GetFeatureOrUnsupportedValue = False
            Case 17
                GetFeatureOrUnsupportedValue = False
            Case 18
                GetFeatureOrUnsupportedValue = False
            Case 19
                GetFeatureOrUnsupportedValue = False
            Case 20
                GetFeatureOrUnsupportedValue = ""
            Case 21
                GetFeatureOrUnsupportedValue = False
            Case 22
                ' This default is -1 rather than 0, so for this feature a 0 cannot be taken as the
                ' unsupported marker.
                GetFeatureOrUnsupportedValue = -1
            Case 23
                GetFeatureOrUnsupportedValue = 0
            Case 24
                GetFeatureOrUnsupportedValue = 0
            Case 25
                GetFeatureOrUnsupportedValue = 0
            Case 26
                GetFeatureOrUnsupportedValue = 0
            Case 27
                GetFeatureOrUnsupportedValue = False

            Case 28 ' external data file for UQE
                GetFeatureOrUnsupportedValue = ""
            Case 29 ' data pump
                GetFeatureOrUnsupportedValue = ""
            Case 30 ' report versioning
                GetFeatureOrUnsupportedValue = ""
            Case 31 ' render method package
                GetFeatureOrUnsupportedValue = 0 ' default as with other vals
            Case 32 ' etl licences
                GetFeatureOrUnsupportedValue = 0 ' default is none
            Case 33 ' saas licences
                GetFeatureOrUnsupportedValue = 0
            Case 34 ' last_newreport_autoimportdate
                ' DBNull rather than a date, which matches what the supported path returns when
                ' oBrowse has no data.
                GetFeatureOrUnsupportedValue = System.DBNull.Value
            Case 35 ' unlock_report_on_copy in report tbl
                GetFeatureOrUnsupportedValue = False
            Case 36 ' extended sql for user defined lookups
                GetFeatureOrUnsupportedValue = False
            Case F_REPORT_IMPORTFILE_FILETIMESTAMP
                GetFeatureOrUnsupportedValue = System.DBNull.Value
            Case F_USE_VARIABLE_CACHING
                GetFeatureOrUnsupportedValue = False
            Case F_OBJECT_TENANTING
                GetFeatureOrUnsupportedValue = False
            Case F_CONTAINER_PRE_SCRIPT
                GetFeatureOrUnsupportedValue = ""
            Case F_REPORT_VARS
                GetFeatureOrUnsupportedValue = ""
            Case F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST
                GetFeatureOrUnsupportedValue = ""
            Case F_SQL_PLANNER
                GetFeatureOrUnsupportedValue = False
            Case F_REQUIRES_EXCEL_GENERATOR
                GetFeatureOrUnsupportedValue = False
            Case F_GENIE_LICENCE ' genie licences
                GetFeatureOrUnsupportedValue = 0 ' default is none
            Case F_VIRTUAL_DONGLE 'license_type includes vdng?
                GetFeatureOrUnsupportedValue = False ' default is false
            Case F_SHOW_REP_IN_ROW_MASK_MODE_ONLY
                GetFeatureOrUnsupportedValue = False
            Case F_REPORT_TYPING
                GetFeatureOrUnsupportedValue = ""
            Case F_CONNECTION_ISOLATION_LEVELS 'iso_lev_ind present
                GetFeatureOrUnsupportedValue = False
            Case F_SQL_PLANNER_HINTS
                GetFeatureOrUnsupportedValue = "" ' hints
            Case F_REST_BASED_UQE
                GetFeatureOrUnsupportedValue = False ' uq_mode
            ' Reached for any ID not listed above, including valid feature constants that have no
            ' default here. The error is raised only when the feature is unsupported. A supported
            ' feature returns from the field read above and never gets this far, so a missing
            ' default can go unnoticed until a database lacks the feature.
            Case Else
                ' Must add new features to this function - raise an error
                Err.Raise(vbObjectError, "GetFeatureOrUnsupportedValue", "Unknow feature ID")

        End Select
		
	End Function
	
	
	''' <summary>
	''' Returns True if PropertyName can be read from TheObject through late binding. Returns False
	''' if the runtime reports error 438. The getter really runs and its value is discarded, so any
	''' side effect of reading the property happens during the check.
	''' </summary>
	Public Function IsPropertyGetSupported(ByRef TheObject As Object, ByVal PropertyName As String) As Boolean
		' Here we call the object we wish to test the property on by name.
		
		' Unfortunately there is no " Supports(PropertyName)" function in VB or .Net.
		' Collections don't implement this either.
		
		' All this procedure does is call the named property in a
		' On Error GoTo handler. If the error raised is a 438 then we hit a wall -
		' the property mentioned does not exist as a gettable member of the object.
		'
		' The VB runtime emits a 438 Error if a problem calling a property gets,
		' but no error for a sub or function with the same name.
		
		On Error GoTo Handler
		'UPGRADE_WARNING: Couldn't resolve default property of object TheObject. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		CallByName(TheObject, PropertyName, CallType.Get)
		
		' Reached only when the get call raised nothing.
		IsPropertyGetSupported = True
		Exit Function
		
' Any error number other than 438 is re-raised below as vbObjectError with a fixed message. The
' original number and description are not passed on to the caller.
Handler: 
		' 438 is the VB runtime's "object doesn't support this property or method" error. Only
		' this number is read as the property being absent.
		If Err.Number = 438 Then
			IsPropertyGetSupported = False
			Exit Function
		End If
		
		' Something unexpected has happened! Params may be required by the property,
		' so it's not quite so easy to check properties that could require Setting....
		
		Err.Raise(vbObjectError, "IsPropertyGetSupported", "Unexpected Error trying to check for the existence of object property.")
		Exit Function
		
	End Function
	
	
	''' <summary>
	''' The running program's version, e.g. 1.0.0.0.
	''' </summary>
	Public Function AppVersion() As String
		AppVersion = My.Application.Info.Version.ToString()
	End Function

	''' <summary>
	''' Always False: a .NET build never runs inside the VB6 IDE.
	''' </summary>
	Public Function RunningInIDE() As Boolean
		RunningInIDE = False
	End Function

End Module
End Namespace
