Option Strict Off
Option Explicit On

''' <summary>
''' Enums the object model, the security set-up and the start use for values stored in the
''' metabase. Each names values the code already stores elsewhere: report.consolidator
''' (CXLentGroup.enumReportTypes), report_entity.report_entity_type_id (enumRptEntityGroups),
''' group_detail.member_type, connection_type.sql_standard_id (OBJ_SQL_STYLE_n less one) and the
''' object types PLSecurerFactory.GetSecurer switches on.
''' </summary>
Module modBICoreEnums

    ''' <summary>Values of report.consolidator.</summary>
    Public Enum ReportTypes
        eStandard = CXLentGroup.enumReportTypes.eNormalReport
        eQuery = CXLentGroup.enumReportTypes.eSubQueryReport
        ePerspective = CXLentGroup.enumReportTypes.eUnionReport
        eCubeDef = CXLentGroup.enumReportTypes.eCubeDef
        ePump = CXLentGroup.enumReportTypes.eETLDataPump
        eTransform = CXLentGroup.enumReportTypes.eETLScript
        ePumpTransform = CXLentGroup.enumReportTypes.eETLDBCloner
        eDocument = CXLentGroup.enumReportTypes.eFusionXML
    End Enum

    ''' <summary>The ETL report kinds among report.consolidator.</summary>
    Public Enum eDataMartType
        eDataPump = CXLentGroup.enumReportTypes.eETLDataPump
        eActionScript = CXLentGroup.enumReportTypes.eETLScript
        eSSISPackage = CXLentGroup.enumReportTypes.eETLPackage
    End Enum

    ''' <summary>Values of report_entity.report_entity_type_id.</summary>
    Public Enum enumCXLentReportEntityType
        eDisplayField = enumRptEntityGroups.eDisplay
        eFilter = enumRptEntityGroups.eFilter
        eFixedExpression = enumRptEntityGroups.eParameter
        eSortOrder = enumRptEntityGroups.eSort
        eGroupBy = enumRptEntityGroups.eAggFilter
        eauxSort = enumRptEntityGroups.eAggParameter
        eReport = enumRptEntityGroups.eUnionChildReport
        eDimension = enumRptEntityGroups.eCubeDefDimension
        eMeasure = enumRptEntityGroups.eCubeDefMeasure
        eLevel = enumRptEntityGroups.eCubeDefLevel
    End Enum

    Public Enum eRptEntityTypes
        eRptEntity_SourceContainer = enumRptEntityGroups.eSourceContainer
        eRptEntity_Display = enumRptEntityGroups.eDisplay
        eRptEntity_Column = enumRptEntityGroups.eDisplay
        eRptEntity_Filter = enumRptEntityGroups.eFilter
        eRptEntity_Parameter = enumRptEntityGroups.eParameter
        eRptEntity_Aggregate = enumRptEntityGroups.eSort
        eRptEntity_AggregateFilter = enumRptEntityGroups.eAggFilter
        eRptEntity_AggregateParameter = enumRptEntityGroups.eAggParameter
        eRptEntity_UnionedReport = enumRptEntityGroups.eUnionChildReport
        eRptEntity_CubeDefDimension = enumRptEntityGroups.eCubeDefDimension
    End Enum

    ''' <summary>The entity groups of a report that its creation steps seek.</summary>
    Public Enum eChildrenModes
        eDisplayAttachment = enumRptEntityGroups.eDisplay
        eUnionReportAttachment = enumRptEntityGroups.eUnionChildReport
        eCubeViewAttachment = enumRptEntityGroups.eCubeColDimension
        eCubeDimorMeasAttachment = enumRptEntityGroups.eCubeDefDimension
    End Enum

    Public Enum eRepEntities
        eDerivedFrom = enumRptEntityGroups.eUnionChildReport
    End Enum

    ''' <summary>group_detail.member_type: 1 for reports, 2 for cube definitions.</summary>
    Public Enum GroupMemberTypes
        eReportGTStrict = 1
        eReportGT = 2
    End Enum

    ''' <summary>connection_type.sql_standard_id, as CJoinTool.TranslateToSQL takes it.</summary>
    Public Enum eSQLSTANDARDS
        eSQLStandards_GENERIC = 0
        eSQLStandards_Providex = 8
    End Enum

    ''' <summary>The object types PLSecurerFactory.GetSecurer hands an asserter for.</summary>
    Public Enum eSecurerManagers
        eReportOutputTypeAccessMode = eMetaDataObjectType.Root
        eConfigAccessMode = eMetaDataObjectType.Connection
        eCategoryAccessMode = eMetaDataObjectType.Container
        eFieldAccessMode = eMetaDataObjectType.Folder
        eReportAccessMode = eMetaDataObjectType.Report
        eReportOutputTypeAdminMode = eMetaDataObjectType.AdminRoot
        eAdminAccessMode = eMetaDataObjectType.AdminConnection
        eAdminMode = eMetaDataObjectType.AdminContainer
        eChartManager = eMetaDataObjectType.AdminConnType
    End Enum

    ''' <summary>The kind GetDataTypeAttribute gives for "TYPE".</summary>
    Public Enum eFieldTypeGeneral
        eOther = 0
        eString = 1
        eNumber = 2
        eDate = 3
    End Enum

    ''' <summary>The ADO field types a field list gives FieldFactory.</summary>
    Public Enum trnFieldTypes
        adInteger = ADODB.DataTypeEnum.adInteger
        adVarChar = ADODB.DataTypeEnum.adVarChar
    End Enum

    ''' <summary>Halt waits until the error window is closed; Continue goes on at once.</summary>
    Public Enum eShowPLError
        [Continue] = 0
        Halt = 1
    End Enum

    ''' <summary>The registry roots the timebomb keeps its keys under.</summary>
    Public Enum ROOTKEY_USER
        HKEY_CURRENT_USER = modRegistry.HKEY_CURRENT_USER
        HKEY_LOCAL_MACHINE = modRegistry.HKEY_LOCAL_MACHINE
    End Enum

    ''' <summary>Modules the main window starts with elevation asked for.</summary>
    Public Enum eVistaElavateModes
        eLaunchBackup = 1
    End Enum

End Module
