Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

#Region "Interfaces"

''' <summary>
''' Specifies methods that allow to retrieve specific details  (column values) 
''' of the Account table based on specific <see cref="UniqueAccountId"/> values.  
''' </summary>
''' <remarks>
''' These methods should be used, for example, to retrieve details  (column values) 
'''  of 'new' or 'missing' Accounts after comparing two versions of the 
'''  Account table.
''' </remarks>
Public Interface INewAccountsConfiguration

    ''' <summary>
    ''' Returns  <see cref="IResultSet"/> that contains specific details  
    ''' (column values) of the Account table based on specific 
    ''' <see cref="UniqueAccountId"/> values.  
    ''' </summary>
    ''' <param name="reportDB">Database instance; cannot be null.</param>
    ''' <param name="newAccountKeys">List of <see cref="UniqueAccountId"/>
    ''' instances; can be empty (or null) but not usefull.</param>
    ''' <returns>IResultSet; not null but can be empty.</returns>
    Function GetNewAccountDetails(ByVal reportDB As Data.MemoryDB.Database,
                          ByVal newAccountKeys As List(Of UniqueAccountId)) _
                           As Data.MemoryDB.IResultSet

End Interface

''' <summary>
''' Specifies methods that allow to retrieve specific details  (column values) 
''' of the Account table based on specific <see cref="UniqueAccountId"/> values.  
''' </summary>
''' <remarks>
''' These methods should be used, for example, to retrieve details  (column values) 
'''  of 'new' or 'missing' Accounts after comparing two versions of the 
'''  Account table.
''' </remarks>
Public Interface IMissingAccountsConfiguration

    ''' <summary>
    ''' Returns  <see cref="IResultSet"/> that contains specific details  
    ''' (column values) of the Account table based on specific 
    ''' <see cref="UniqueAccountId"/> values.  
    ''' </summary>
    ''' <param name="reportDB">Database instance; cannot be null.</param>
    ''' <param name="missingAccountKeys">List of <see cref="UniqueAccountId"/>
    ''' instances; can be empty (or null) but not usefull.</param>
    ''' <returns>IResultSet; not null but can be empty.</returns>
    Function GetMissingAccountDetails(ByVal reportDB As Data.MemoryDB.Database,
                                      ByVal missingAccountKeys As List(Of UniqueAccountId)) _
                                       As Data.MemoryDB.IResultSet

End Interface

''' <summary>
''' Specifies methods that allow retrieving ReportingTree details.
''' </summary>
Public Interface IReportingTreeConfiguration

    Function GetPreviewForDimensionalReportingUnit(ByVal reportDB As Data.MemoryDB.Database, ByVal dimensionalReportTreeUnit As Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity) As Data.MemoryDB.IResultSet

    ''' <summary>
    ''' Retrieve an array with unique dimension values matching dimension value rule definition in 
    ''' given dimensionType.
    ''' </summary>
    ''' <remarks>
    '''
    ''' Legal values for dimensionValueRule and corresponding return values are:
    '''  *          - wildcard
    '''  ?          - wilcard
    '''  Select(...) - new style ("...", >..., <..., >=..., <=... are valid elements. Prefix <CostCentre> for part of dimension value string pattern
    '''  .<CostCentre> - old style ("...", >..., <..., >=... <=... are valid elements
    '''  >1000| <900 - old style
    '''  900-999    - old style
    '''  "100",  "102" - old style
    ''' </remarks>
    Function GetDimensionValuesMatchingRule(ByVal dimensionType As String,
                                            ByVal dimensionValueRule As String) As Object()

End Interface

#End Region

#Region "ENumerations"
''' <summary>
''' Values are set explicitly so they stay fixed if members are reordered; ColumnAndRow is 0 and
''' so is the default.
''' </summary>
Public Enum AnchorType

    ColumnAndRow = 0
    ColumnOnly = 1
    RowOnly = 2
    None = 3

End Enum

Public Enum Arrow
    ''' <summary>
    ''' Each inverted style is its colour's value plus one: even values are plain, odd values
    ''' are inverted.
    ''' </summary>
    Black = 0
    BlackInverted = 1
    Green = 2
    GreenInverted = 3

End Enum
#End Region

Public Enum Status
    ''' <summary>
    ''' None comes first with value 0, so a Status not yet set is neither Failed nor Passed.
    ''' </summary>
    None
    Failed
    Passed
End Enum

''' <summary>
''' Friend limits this IToken to the declaring assembly; it is a separate type from the GLPeriod
''' and GLYear IToken interfaces.
''' </summary>
Friend Interface IToken

    ''' <summary>
    ''' All arguments are ByRef, so an implementation can write back to the caller's variables;
    ''' instanceifmatch and toadvancebyiffound carry results out, and pos and chars may also be
    ''' reassigned.
    ''' </summary>
    Function Match(ByRef pos As Integer, ByRef chars As Char(), ByRef instanceifmatch As IToken, ByRef toadvancebyiffound As Integer) As Boolean

    ReadOnly Property TokenString As String
    ReadOnly Property TokenStartPosition As Integer
    ReadOnly Property TokenEndPosition As Integer

End Interface
