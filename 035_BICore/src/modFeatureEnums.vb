Option Strict Off
Option Explicit On

''' <summary>
''' The names the callers give the feature IDs of modFeatureSuport. Each member is the F_ ID whose
''' probe checks the column or table the caller then reads or shows. A member with no such ID is 0,
''' which FeatureSupported answers with False.
''' </summary>
Module modFeatureEnums

    Public Enum eFeature
        ADD_IN_INVOKE_ON_REPORT_OPEN = F_REP_RUN_ADDINS
        APPLICATION_HARD_DEPENDENCY_ON_OBJECTS = 0
        AS400SpecificCode = F_CON_TYP_SUPPORT_FLAGS
        AddFlags = F_CON_TYP_ADD_METHOD
        CasualLookups = F_EXPR_LOOKUP_EXTRA
        CloakedLookupContainers = F_EXPR_LOOKUP_EXTRA
        CubeSupport = F_OLAP_MODULE
        FILE_EXPORT_SUPORT = F_REP_OUTPUT_GENERATE
        IxsaNixCubeSupport = F_SQL_PLANNER
        LOCK_SECURE_REPORTS = F_UNLOCKREPORTONCOPY
        PIVOT_MAX_ROWS = F_OLAP_MODULE
        REPORT_BLUEPRINT_TEMPLATING = F_REP_UDF_SET1
        REPORT_CLOSE_ON_COMPLETION = F_REP_CLOSE_AFTER_RUN
        REPORT_FUNCTIONAL_GUID = F_REPORT_VERSIONING
        REPORT_INTERNAL_REVISION = F_REPORT_VERSIONING
        REPORT_OPEN_BOOK_WITH_PASSWORD = F_REP_BOOK_PSWD
        REPORT_RUN_MACROS_ON_COMPLETION = F_REP_RUN_MACRO_POST
        SDK_MANIPULATION = F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST
        SubQueries = F_GROUP_BY_ALIAS
        USE_USER_LIST_SECURITY = F_SECURITY_PARADIGM
        eImportOutputAPI = F_OLAP_MODULE
        eRunningReportsInSecuredMode = F_SECURITY_MODULE
    End Enum

    ''' <summary>
    ''' The report columns the report list selects (CXLentReport.BrowseExecAndDelete).
    ''' </summary>
    Public Enum eFeatureConstants
        eAccessLevels = F_REP_ACCESS_LEVEL
        eAddins = F_REP_RUN_ADDINS
        eCloseOnCompletion = F_REP_CLOSE_AFTER_RUN
        eConsolidatedReports = F_REP_CONSOLIDATOR
        eConsolidator = F_REP_CONSOLIDATOR
        eCoreInterface = F_REPORT_VERSIONING
        eCubeAction = F_REQUIRES_EXCEL_GENERATOR
        eCubeChangePage = F_REPORT_TYPING
        eCubeFiles = F_OLAP_MODULE
        eCubeSecurity = F_SHOW_REP_IN_ROW_MASK_MODE_ONLY
        eDATATOOLSReports = F_DATA_PUMP
        eImageWriler = F_RENDER_METHOD
        eLIVE = F_UNLOCKREPORTONCOPY
        ePostMacros = F_REP_RUN_MACRO_POST
        ePubPass = F_REP_BOOK_PSWD
        eReportCategories = F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST
        eReportModule = F_SYS_CALSSIFICATION
        eSpooling = F_REP_OUTPUT_GENERATE
        eTemplateReports = F_REP_UDF_SET1
        eUDFsonSecondaryObjects = F_REP_UDF_SET1
    End Enum

    Public Enum eFeatureName
        fcAddPreUseScript = F_CONTAINER_PRE_SCRIPT
        fcBusinessInteligence_SQLPlanner = F_SQL_PLANNER
        fcDeprecateConnetion = F_OLAP_MODULE
        fcIncludeHintsForQueryOptimizer = F_SQL_PLANNER_HINTS
        fcPasswordProtectObjects = F_CONTAINER_PROTECTION
    End Enum

    Public Enum eBIXFeatures
        eCubeDefinitionFeature = F_OLAP_MODULE
        eCubeGenerationFeature = F_OLAP_MODULE
        eETLFeature = F_ETL_LICENCE
        eRichPermissionModel = F_SECURITY_PARADIGM
    End Enum

    Public Enum FeatureSet
        eAdditionalConnectionTypes = F_CON_TYP_SUPPORT_FLAGS
        eAutoAddReportsToRepository = F_LAST_NEWREPORT_AUTOIMPORTDATE
        eAutoAggregationPrecisionSetting = F_METABASE_VERSION
        eCachedExpressions = F_USE_VARIABLE_CACHING
        eDonglePasswords = F_VIRTUAL_DONGLE
        eETL = F_ETL_LICENCE
        eGenie = F_GENIE_LICENCE
        eOEMSystemMode = F_OEM_ID
        eSAAS = F_SAAS_LICENCE
    End Enum

    Public Enum eFeatureCodes
        eConsolidatorReport = F_REP_CONSOLIDATOR
        eCubeReport = F_OLAP_MODULE
        eExcelLinks = F_ADD_XL_LINKS
        eObjectDescription = F_GROUPS_DESC
        eUserLevelAccess = F_REP_ACCESS_LEVEL
    End Enum

    Public Enum eFeatures
        book_pswd = F_REP_BOOK_PSWD
        run_addins = F_REP_RUN_ADDINS
        supports_xml_render = F_RENDER_METHOD
        use_udf_int_1_for_co_report = F_REP_UDF_SET1
    End Enum

    Public Enum eFeatureGroups
        RenderMethods = F_RENDER_METHOD
        RestrictionsOnTopResults = F_OLAP_MODULE
    End Enum

    Public Enum eFeatureControl
        CascadeCubeCellStatusFlag = 0
        ResponseITransformProcessType = F_ETL_LICENCE
    End Enum

    Public Enum eFeatureSet
        eMultiCatalogTenantConsolidation = F_REPORT_CONSOLIDATION_VAR_CATALOG_LIST
    End Enum

    Public Enum eFeatureIDs
        efTenancy = F_OBJECT_TENANTING
    End Enum

    Public Enum enumFeatureSupport
        XLE_FEATURE_UNIONS_AND_SEQUENCE_IMPROVEMENT = F_REPORT_VARS
    End Enum

    Public Enum KUFeature
        MACHINE_TIME_MVD_BK_LCK = F_VIRTUAL_DONGLE
    End Enum

End Module

''' <summary>
''' The security features the login and the object model ask for.
''' </summary>
Friend Class BFF
    Public Enum jalleLixFeature
        SecurityUserLevels = F_REP_ACCESS_LEVEL
        SecurityOn = F_SECURITY_MODULE
        OLAP = F_OLAP_MODULE
        ETLStudio = F_ETL_LICENCE
        SaaSTool = F_SAAS_LICENCE
    End Enum
End Class
