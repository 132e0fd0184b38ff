Option Strict Off
Option Explicit On

Public Module modMetaDataEnum
    Public Enum LookupTypesEnum
        eNone = 0
        eDirectContainer = 1
        eSQLLookup = 2
        eDerivedBaseTable = 3
        eTextFile = 4
        eSQLLookupPair = 5
        eCSVList = 6
        eSQLLookupMultiselect = 7
        eSQLLookupPairMultiselect = 8
    End Enum

    Public Enum enumRptEntityGroups
        eNone = 0
        eSourceContainer = 1
        eDisplay = 2
        eFilter = 3
        eParameter = 4
        eSort = 5
        eOutputTo = 6
        eAggFilter = 7
        eAggParameter = 8
        ''' <summary>
        ''' GetUnionQueryChildren seeks the entity group by this value, so it has to stay 9.
        ''' </summary>
        eUnionChildReport = 9
    End Enum

    ''' <summary>
    ''' eLookupLiteral (0) is a lookup_type without a lookup: the value is typed in. As an
    ''' expression.is_raw_field value, eLookupSysVar (3) marks a system variable passed through to
    ''' the container.
    ''' </summary>
    Public Enum eLookupType
        eLookupLiteral = 0
        eLookupSysVar = 3
    End Enum
End Module
