''' <summary>
''' Captures the options and Excel ranges that describe one master/detail block, and turns the
''' account-rule argument into text once, at construction. That argument may be missing, a cell
''' reference or a literal value. The constructor also computes the block's inclusive row and column
''' bounds from its range, and the read-only properties return these stored values.
''' IsTheFirstRowInTheDynamicRangeATemplateRow combines the rule reference with those bounds to test
''' whether the rule cell lies in the block's first row.
''' </summary>
Friend Class GLMasterDetailBlockArguments

    Public Sub New(excludeZeroRows As Boolean,
                   sortByAccountNumber As Boolean,
                   extendBoxedBorders As Boolean,
                   masterDetailBlockRange As Microsoft.Office.Interop.Excel.Range,
                   accountNumberColumn As Microsoft.Office.Interop.Excel.Range,
                   accountRuleValueOrReference As Object,
                   reportingTreeUnitPath As String,
                   company As String,
                   accountAttributeValuePairs As Object())

        _excludeZeroRows = excludeZeroRows
        _sortByAccountNumber = sortByAccountNumber
        _extendBoxedBorders = extendBoxedBorders
        _masterDetailBlockRange = masterDetailBlockRange
        _accountNumberColumn = accountNumberColumn
        _accountRule = accountRuleValueOrReference
        _reportingTreeUnitPath = reportingTreeUnitPath
        _company = company
        _accountAttributeValuePairs = accountAttributeValuePairs

        ' An omitted argument arrives as ExcelMissing, so it is treated like Nothing and gives
        ' empty rule text.
        If _accountRule Is Nothing OrElse TypeOf _accountRule Is ExcelDna.Integration.ExcelMissing Then
            _accountRuleText = ""
        Else
            ' Only a single-cell reference is read for its value; a multi-cell reference leaves
            ' the rule text empty.
            If TypeOf _accountRule Is Microsoft.Office.Interop.Excel.Range Then
                _accountRuleText = ""
                Dim accountRuleReferenceTemp As Microsoft.Office.Interop.Excel.Range = _accountRule
                If accountRuleReferenceTemp.Rows.Count = 1 AndAlso accountRuleReferenceTemp.Columns.Count = 1 Then
                    ' The cell value is converted to String on assignment, and an empty cell
                    ' yields Nothing, which the next line replaces with an empty string.
                    _accountRuleText = accountRuleReferenceTemp.Value(Type.Missing)
                    If _accountRuleText Is Nothing Then _accountRuleText = ""
                End If
            Else
                ' Literal arguments such as typed text or numbers are used through their string
                ' form.
                _accountRuleText = _accountRule.ToString()
            End If
        End If


        ' Bounds are inclusive and fixed here, so later changes to the range are not reflected.
        ' For example, a block starting at row 5 with 3 rows gives LastRow 5+3-1 = 7, and starting
        ' at column 3 with 4 columns gives LastColumn 6.
        Dim DynamicRangeInfoFirstRow As Integer = masterDetailBlockRange.Row
        Dim DynamicRangeInfoLastRow As Integer = masterDetailBlockRange.Row + masterDetailBlockRange.Rows.Count - 1
        Dim DynamicRangeInfoFirstColumn As Integer = masterDetailBlockRange.Column
        Dim DynamicRangeInfoLastColumn As Integer = masterDetailBlockRange.Column + masterDetailBlockRange.Columns.Count - 1
        _dynamicRangeInfo = New DynamicRangeInfo With {.FirstRow = DynamicRangeInfoFirstRow,
                                                       .LastRow = DynamicRangeInfoLastRow,
                                                       .FirstColumn = DynamicRangeInfoFirstColumn,
                                                       .LastColumn = DynamicRangeInfoLastColumn}
    End Sub

    Public ReadOnly Property ExcludeZeroRows As Boolean
        Get
            Return _excludeZeroRows
        End Get
    End Property

    Public ReadOnly Property ExtendBoxedBorders As Boolean
        Get
            Return _extendBoxedBorders
        End Get
    End Property

    Public ReadOnly Property SortByAccountNumber As Boolean
        Get
            Return _sortByAccountNumber
        End Get
    End Property

    Public ReadOnly Property MasterDetailBlockRange As Microsoft.Office.Interop.Excel.Range
        Get
            Return _masterDetailBlockRange
        End Get
    End Property

    Public ReadOnly Property AccountNumberColumn As Microsoft.Office.Interop.Excel.Range
        Get
            Return _accountNumberColumn
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored argument only when it was a cell reference, so a literal rule yields
    ''' Nothing here even though AccountRule has its text.
    ''' </summary>
    Public ReadOnly Property AccountRuleReference As Microsoft.Office.Interop.Excel.Range
        Get
            If _accountRule IsNot Nothing AndAlso TypeOf _accountRule Is Microsoft.Office.Interop.Excel.Range Then
                Return _accountRule
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property AccountRule As String
        Get
            Return _accountRuleText
        End Get
    End Property

    Public ReadOnly Property ReportingTreeUnitPath As String
        Get
            Return _reportingTreeUnitPath
        End Get
    End Property

    Public ReadOnly Property Company As String
        Get
            Return _company
        End Get
    End Property

    Public ReadOnly Property AccountAttributeValuePairs As Object()
        Get
            Return _accountAttributeValuePairs
        End Get
    End Property

    Public ReadOnly Property DynamicRangeInfo As DynamicRangeInfo
        Get
            Return _dynamicRangeInfo
        End Get
    End Property

    ''' <summary>
    ''' True only for a single-cell rule reference lying in the block's first row and within its
    ''' columns. For example, with the block B5:E9, a rule in C5 gives True, while C6 or A5 gives
    ''' False.
    ''' </summary>
    Public ReadOnly Property IsTheFirstRowInTheDynamicRangeATemplateRow As Boolean
        Get
            Dim result As Boolean = False
            If AccountRuleReference IsNot Nothing AndAlso TypeOf AccountRuleReference Is Microsoft.Office.Interop.Excel.Range AndAlso AccountRuleReference.Rows.Count = 1 AndAlso AccountRuleReference.Columns.Count = 1 AndAlso AccountRuleReference.Row = DynamicRangeInfo.FirstRow AndAlso
               AccountRuleReference.Column >= DynamicRangeInfo.FirstColumn AndAlso AccountRuleReference.Column <= DynamicRangeInfo.LastColumn Then
                result = True
            End If

            Return result
        End Get
    End Property

    Private _excludeZeroRows As Boolean
    Private _extendBoxedBorders As Boolean
    Private _masterDetailBlockRange As Microsoft.Office.Interop.Excel.Range
    Private _accountNumberColumn As Microsoft.Office.Interop.Excel.Range
    ''' <summary>
    ''' Keeps the raw argument so AccountRuleReference can still return the range after
    ''' _accountRuleText has been derived from it.
    ''' </summary>
    Private _accountRule As Object
    Private _accountRuleText As String
    Private _reportingTreeUnitPath As String
    Private _company As String
    Private _accountAttributeValuePairs As Object()
    Private _sortByAccountNumber As Boolean
    Private _dynamicRangeInfo As DynamicRangeInfo
End Class
