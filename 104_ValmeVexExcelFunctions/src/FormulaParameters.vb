#Region "ENumerations"
''' <summary>
''' Values are implicit, 0 to 4 in declaration order, so None is the default; inserting a member
''' renumbers those below it.
''' </summary>
Public Enum FormulaParameters
    None
    ''' <summary>
    ''' Represents a range in the spreadsheet whose dimensions depend on it input parameters. For example the NIOF should expand from the top left to the bottom right of the table itself.
    ''' </summary>
    DynamicRange
    ''' <summary>
    ''' Represents the column containing the AccountNumber or the AccountRange, EG Select(C) in ={GLAccountValue(Select(C))}
    ''' </summary>
    AccountNumberColumn
    ''' <summary>
    ''' Represents an accounting formula rule which is used to determine which values should be included EG. Select(>990) in ={GLAccountValue("B1", Select(>990))}
    ''' </summary>
    AccountRule
    ExcludeZeroRows
End Enum
#End Region
