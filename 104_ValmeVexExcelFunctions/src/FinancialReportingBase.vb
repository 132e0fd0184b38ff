' Serves as the shared base for Excel worksheet functions that report on general ledger data
' loaded from the workbook into an in-memory store. Account lookups start from a link operand, a
' company, optional attribute name/value pairs and an optional reporting tree unit path. They pass
' through GetLinkAccounts and GetReportingTreeUnitAccounts, whose results are kept in store caches
' under upper-cased composite keys. All state is Shared: mode flags, a queue of named function
' calls run ahead of real formula evaluation, a list of accounts touched by formulas, and cached
' drill-down and master-detail data. Reflection over derived classes finds which functions support
' drill-down, so formulas can be scanned for them.
#Region "Namespace Imports"

Imports Evdavia.NET.ReportingTrees
Imports Evdavia.NET.ReportTreeInterfaces
Imports ExcelDna.Integration
Imports ValmeVex.Data.MemoryDB
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Financial

#End Region

Public MustInherit Class FinancialReportingBase

    ' Unit test workbook for unit testing Excel formulas
    Private Shared mobjUnitTestWB As Object

    ''' <summary>
    ''' Link text meaning every account: IsLinkMatch accepts any account number for it, and
    ''' GetGLLinkExpression substitutes it for empty link text.
    ''' </summary>
    Friend Const WILDCARD_ALL As String = "*"

#Region "Transaction drilldown"

    ''' <summary>
    ''' These mode flags are Shared, so every derived function class and every call sees the same
    ''' values, and a change made for one calculation pass affects all formulas until it is reset.
    ''' </summary>
    Private Shared mblnDrillMode As Boolean
    Private Shared mblnGLCacheFunctionCallMode As Boolean
    Private Shared mblnCacheFormulaAccountsMode As Boolean
    Private Shared mblnGLRuleEngineInvoked As Boolean
    ''' <summary>
    ''' Delayed writing starts switched on, and only code in this assembly can change it through the
    ''' Friend setter of WriteDelayed. The queue that follows keeps each call under its name, in the
    ''' order added, until ClearFunctionCallCache empties it.
    ''' </summary>
    Private Shared mblnDelayedWriteMode As Boolean = True

    'This list is used for caching glooup function calls,
    'Its used to call and cache the gl functions before actual
    'excel formula calls are made.
    Private Shared mlstCachedFunctionCalls As New List(Of Tuple(Of String, Func(Of Object))) ' List of GL function calls

    ''' <summary>
    ''' Memoises parsed year expressions in a Static dictionary that lasts for the process, so each
    ''' distinct text is parsed once and the same instance is returned to every caller. The default
    ''' string comparer is case-sensitive, so differently cased text is parsed and stored
    ''' separately, and nothing is ever evicted. A Nothing text makes the dictionary lookup throw
    ''' ArgumentNullException.
    ''' </summary>
    Protected Shared Function GetGLYearExpression(GLYearExpressionText As String) As GLYear.GLYearExpresssion
        Static glyearExpressions As Dictionary(Of String, GLYear.GLYearExpresssion)
        If glyearExpressions Is Nothing Then
            glyearExpressions = New Dictionary(Of String, GLYear.GLYearExpresssion)
        End If
        Dim gly As GLYear.GLYearExpresssion = Nothing
        If Not glyearExpressions.TryGetValue(GLYearExpressionText, gly) Then
            gly = New GLYear.GLYearExpresssion(GLYearExpressionText)
            glyearExpressions.Add(GLYearExpressionText, gly)
        End If
        Return gly
    End Function

    ''' <summary>
    ''' Applies the same memoisation as GetGLYearExpression to period expression text: each text is
    ''' parsed once and then shared from a Static dictionary that is never cleared.
    ''' </summary>
    Protected Shared Function GetGLPeriodExpression(GLPeriodExpressionText As String) As GLPeriod.GLPeriodExpresssion
        Static glperiodExpressions As Dictionary(Of String, GLPeriod.GLPeriodExpresssion)
        If glperiodExpressions Is Nothing Then
            glperiodExpressions = New Dictionary(Of String, GLPeriod.GLPeriodExpresssion)
        End If
        Dim glp As GLPeriod.GLPeriodExpresssion = Nothing
        If Not glperiodExpressions.TryGetValue(GLPeriodExpressionText, glp) Then
            glp = New GLPeriod.GLPeriodExpresssion(GLPeriodExpressionText)
            glperiodExpressions.Add(GLPeriodExpressionText, glp)
        End If
        Return glp
    End Function

    ''' <summary>
    ''' Memoises link expressions. Empty or Nothing text is first replaced by the all-accounts
    ''' wildcard, so blank input and "*" share one cached expression.
    ''' </summary>
    Protected Shared Function GetGLLinkExpression(GLLinkExpressionText As String) As GLLinkExpression
        If String.IsNullOrEmpty(GLLinkExpressionText) Then
            GLLinkExpressionText = WILDCARD_ALL
        End If
        Static linkExpressions As Dictionary(Of String, GLLinkExpression)
        If linkExpressions Is Nothing Then
            linkExpressions = New Dictionary(Of String, GLLinkExpression)
        End If
        Dim glLinkExpression As GLLinkExpression = Nothing
        If Not linkExpressions.TryGetValue(GLLinkExpressionText, glLinkExpression) Then
            glLinkExpression = New GLLinkExpression(GLLinkExpressionText)
            linkExpressions.Add(GLLinkExpressionText, glLinkExpression)
        End If
        Return glLinkExpression
    End Function

    ''' <summary>
    ''' Asks the store to drop some least-recently-used cache memory and raises
    ''' ThisAddIn.MemoryReclaimed if the store reports that anything was freed. This method only
    ''' sets the flag and never clears it. Callers protect the cache keys they are about to use
    ''' before calling it, so the reclaim does not evict those entries.
    ''' </summary>
    Private Shared Sub TryReclaimMemoryIfRAMAboveThreshold()
        Dim tryMemoryReclaim As Boolean = False
        If ThisAddIn.CurrentWBMemStore.FreeSomeCacheLRUMemory() Then
            tryMemoryReclaim = True
        End If
        If tryMemoryReclaim Then
            ThisAddIn.MemoryReclaimed = True
        End If
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Runs a findaccount query on the specified gllink and attribute list,
    'optionally using a specified reporting tree unit as a filter.
    ' treeUnitPath can include a "*" wildcard character e.g. ROOT.REVENUE.*
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetMatchingAccounts(ByRef gllinkOperand As GLLinkOperand,
                                               Company As String,
                                               treeUnitPath As String,
                                               ParamArray AttributesAndFilters() As Object) As Dictionary(Of String, Account)
        ' This reads the store as it stands, without the load that GetWBMemStore can trigger. The
        ' GetLinkAccounts and GetReportingTreeUnitAccounts calls below do go through
        ' GetWBMemStore.
        Dim objMemStore As MemStore = ThisAddIn.CurrentWBMemStore
        Dim istrKey As String
        Dim accountsMatching As Dictionary(Of String, Account) = Nothing
        Dim accountsMatchingByLinkOnly As Dictionary(Of String, Account) = Nothing
        Dim accountsMatchingReportingTreeUnit As Dictionary(Of String, Account)
        Dim isGLRuleEngineInvoked As Boolean

        ' The shared flag is raised on every call and never lowered here. The local flag records
        ' whether this call placed deletion protections that the Finally block must remove.
        GLRuleEngineInvoked = True
        isGLRuleEngineInvoked = False

        ' A blank or whitespace-only path means no tree filter, so the result is only the link,
        ' company and attribute match.
        If String.IsNullOrEmpty(treeUnitPath) OrElse treeUnitPath.Trim() = String.Empty Then
            Try
                ' Under memory pressure, the link cache key is protected before LRU memory is
                ' freed, so the reclaim cannot evict the entry GetLinkAccounts is about to read or
                ' fill. The Finally block removes the protections even when the lookup throws.
                If MemoryMonitor.RAMAboveReclaimThreshold Then
                    istrKey = GetLinkAccountsCacheKey(gllinkOperand, Company, AttributesAndFilters)
                    GetWBMemStore().LinkAccountsCache.ProtectFromDeletion(istrKey)
                    isGLRuleEngineInvoked = True
                    TryReclaimMemoryIfRAMAboveThreshold()
                End If
                accountsMatching = GetLinkAccounts(gllinkOperand, Company, AttributesAndFilters)
            Catch ex As Exception
                Throw
            Finally
                If isGLRuleEngineInvoked Then
                    GetWBMemStore().LinkAccountsCache.RemoveDeletionProtections()
                End If
            End Try
        Else
            ' Builds the combined cache key: link text and company joined by ^, then one
            ' ^{name}=value segment per attribute pair, then the path, all upper-cased. For link
            ' "4000", company "c1", pair ("type","p") and path "root.rev", the key is
            ' "4000^C1^{TYPE}=P^ROOT.REV". An odd-length pair array adds no segments, and
            ' GetLinkAccounts then ignores those filters too.
            Dim aaskey As String = String.Join("^", {gllinkOperand.Text, Company})
            If AttributesAndFilters IsNot Nothing AndAlso AttributesAndFilters.Length Mod 2 = 0 Then
                For i = LBound(AttributesAndFilters) To UBound(AttributesAndFilters) Step 2
                    aaskey = aaskey & "^{" & AttributesAndFilters(i) & "}=" & AttributesAndFilters(i + 1)
                Next
            End If
            Dim istorekey As String = String.Join("^", {aaskey, treeUnitPath})
            If Not String.IsNullOrEmpty(istorekey) Then
                istorekey = istorekey.ToUpper
            End If
            ' On a cache miss, both component lookups run under the same protect, reclaim and
            ' unprotect pattern as the branch above, with the tree unit key protected as well.
            If Not objMemStore.GLLinkAndReportingTreeUnitAccountsCache.GetEntry(istorekey, accountsMatching) Then
                Try
                    If MemoryMonitor.RAMAboveReclaimThreshold Then
                        Dim cacheKey As String = GetLinkAccountsCacheKey(gllinkOperand, Company, AttributesAndFilters)
                        Dim treeunitcacheKey As String = GetReportingTreeUnitAccountsCacheKey(treeUnitPath)
                        GetWBMemStore().LinkAccountsCache.ProtectFromDeletion(cacheKey)
                        GetWBMemStore().ReportingTreeUnitAccountsCache.ProtectFromDeletion(treeunitcacheKey)
                        isGLRuleEngineInvoked = True
                        TryReclaimMemoryIfRAMAboveThreshold()
                    End If
                    accountsMatching = New Dictionary(Of String, Account)
                    accountsMatchingByLinkOnly = GetLinkAccounts(gllinkOperand, Company, AttributesAndFilters)
                    accountsMatchingReportingTreeUnit = GetReportingTreeUnitAccounts(treeUnitPath)
                    ' Need results with both matches
                    For Each reclink As String In accountsMatchingByLinkOnly.Keys
                        ' Both dictionaries are keyed by the store's company-plus-account key, so
                        ' a shared key means the same account. The result keeps the link-match
                        ' entries whose key also appears in the tree unit's set, which is their
                        ' intersection.
                        If accountsMatchingReportingTreeUnit.ContainsKey(reclink) Then
                            accountsMatching.Add(reclink, accountsMatchingByLinkOnly(reclink))
                        End If
                    Next
                    ' Only the intersection is stored under the combined key; the two component
                    ' results stay in their own caches, where other formulas can reuse them.
                    objMemStore.GLLinkAndReportingTreeUnitAccountsCache.AddEntry(istorekey, accountsMatching)
                Catch ex As Exception
                    Throw
                Finally
                    If isGLRuleEngineInvoked Then
                        GetWBMemStore().LinkAccountsCache.RemoveDeletionProtections()
                        GetWBMemStore().ReportingTreeUnitAccountsCache.RemoveDeletionProtections()
                    End If
                End Try
            End If
        End If
        ' While formula accounts are being collected, every matched account is appended to the
        ' shared list, duplicates included. GetCachedAccountsForFomulas removes the duplicates
        ' when the list is read.
        If CacheFormulaAccountsMode Then
            CacheAccounts(accountsMatching.Values.ToArray)
        End If
        Return accountsMatching
    End Function

    ''' <summary>
    ''' Parses through the memoised GetCSVStringAsListOfValues and boxes each string, which gives
    ''' the Object array shape that ParamArray attribute arguments take.
    ''' </summary>
    Protected Shared Function GetCSVStringAsObjectArray(csvString As String) As Object()
        Dim csvlst = GetCSVStringAsListOfValues(csvString)
        Return csvlst.Select(Function(x) CObj(x)).ToArray()
    End Function

    Protected Friend Shared Property DrillMode() As Boolean
        Get
            Return mblnDrillMode
        End Get
        Set(value As Boolean)
            ' Switching drill mode on first clears the stored transaction drill-down object, so
            ' each session starts with none. Switching it off leaves that object in place.
            If value Then
                'So reset the transaction drilldown function for each new
                'drilldown session - the spec states for this to happen
                'on toggle
                SetTransactionDrillDown(Nothing)
            End If
            mblnDrillMode = value
        End Set
    End Property

    ''' <summary>
    ''' Empties the queue, so names registered in an earlier pass no longer block new
    ''' CacheFunctionCall registrations.
    ''' </summary>
    Friend Shared Sub ClearFunctionCallCache()
        mlstCachedFunctionCalls.Clear()
    End Sub

    ''' <summary>
    ''' Queues a call to run later through ExecuteCachedFunctionCalls. Only the first delegate
    ''' registered under a name is kept, so registering the same name again, even with a different
    ''' delegate, is ignored until ClearFunctionCallCache runs.
    ''' </summary>
    Public Shared Sub CacheFunctionCall(func As Func(Of Object), Name As String)

        Dim FunctionAlreadyCached As Boolean = False
        For Each cachedFunctionCall In mlstCachedFunctionCalls
            If cachedFunctionCall.Item1 = Name Then FunctionAlreadyCached = True : Exit For
        Next
        If Not FunctionAlreadyCached Then
            mlstCachedFunctionCalls.Add(New Tuple(Of String, Func(Of Object))(Name, func))
        End If
    End Sub

    ''' <summary>
    ''' Returns the accounts gathered while CacheFormulaAccountsMode was on, with duplicates removed
    ''' by Distinct. The shared list itself is left untouched.
    ''' </summary>
    Protected Friend Shared Function GetCachedAccountsForFomulas() As List(Of Account)
        Return mlstAccountsUsed.Distinct.ToList()
    End Function

    Protected Friend Shared Property CacheFormulaAccountsMode As Boolean
        Get
            Return mblnCacheFormulaAccountsMode
        End Get
        Set(value As Boolean)
            ' Turning the mode on empties the collected list, so each collection pass starts
            ' fresh. Turning it off keeps the list so it can still be read.
            mblnCacheFormulaAccountsMode = value
            If mblnCacheFormulaAccountsMode Then
                mlstAccountsUsed.Clear()
            End If
        End Set
    End Property

    Protected Friend Shared Property WriteDelayed() As Boolean
        Get
            Return mblnDelayedWriteMode
        End Get
        Friend Set(value As Boolean)
            mblnDelayedWriteMode = value
        End Set
    End Property

    ''' <summary>
    ''' GetMatchingAccounts raises this flag on every call and never lowers it, so after resetting
    ''' it to False a caller can tell whether any account matching has happened since.
    ''' </summary>
    Protected Friend Shared Property GLRuleEngineInvoked() As Boolean
        Get
            Return mblnGLRuleEngineInvoked
        End Get
        Set(value As Boolean)
            mblnGLRuleEngineInvoked = value
        End Set
    End Property

    Protected Friend Shared Property CacheFunctionCallMode As Boolean
        Get
            Return mblnGLCacheFunctionCallMode
        End Get
        Set(value As Boolean)
            mblnGLCacheFunctionCallMode = value
        End Set
    End Property

    ''' <summary>
    ''' Runs every queued delegate in registration order and discards what each returns. The queue
    ''' is kept, so a second call runs them all again. An exception from one delegate stops the ones
    ''' after it.
    ''' </summary>
    Friend Shared Sub ExecuteCachedFunctionCalls()
        For Each cachedFunctionCall In mlstCachedFunctionCalls
            cachedFunctionCall.Item2.Invoke()
        Next
    End Sub

    ''' <summary>
    ''' Stores the object that GetTransactionDrillDown returns. Passing Nothing clears it, which
    ''' DrillMode does when it is switched on.
    ''' </summary>
    Public Shared Sub SetTransactionDrillDown(transactionDrillDown As AccountTransactionDrillDownBase)
        mobjTransDrillDown = transactionDrillDown
    End Sub

    Friend Shared Function GetTransactionDrillDown() As Object
        Return mobjTransDrillDown
    End Function
#End Region

    Private Shared mlstDrillDownToBalancesFunctions As List(Of String)

    Friend Shared ReadOnly Property DrillDownToBalancesFunctions() As List(Of String)
        Get
            ' The list is built on first read and then reused. Because an empty list is treated
            ' like an unbuilt one, the reflection scan repeats on every read while no qualifying
            ' function has been found.
            If mlstDrillDownToBalancesFunctions Is Nothing OrElse mlstDrillDownToBalancesFunctions.Count = 0 Then
                mlstDrillDownToBalancesFunctions = New List(Of String)
                ' Step thru methods throug all assemblies, looking for Excel functions that can support drilldown to Account Balances
                For Each assemblyref In AppDomain.CurrentDomain.GetAssemblies()
                    For Each typ In AttributeUtilities.GetLoadableTypes(assemblyref)
                        Dim baseType As Type = typ.BaseType
                        ' Only types whose direct base class is this one are scanned; classes that
                        ' derive through an intermediate class are skipped.
                        If baseType IsNot Nothing AndAlso baseType Is GetType(FinancialReportingBase) Then
                            ' Considers public Shared methods declared on the type itself. A
                            ' method counts only when it carries both the Excel-DNA ExcelFunction
                            ' attribute and CanDrillDownToBalance, and the CLR method name is what
                            ' gets recorded.
                            For Each methodinfo In typ.GetMethods(Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public)
                                Dim excelAttributes As Object() = methodinfo.GetCustomAttributes(GetType(ExcelDna.Integration.ExcelFunctionAttribute), False)
                                ' Length is used here as a Boolean, so any non-zero attribute
                                ' count is True.
                                If excelAttributes IsNot Nothing AndAlso excelAttributes.Length Then
                                    Dim drillDownAttributes As Object() = methodinfo.GetCustomAttributes(GetType(CanDrillDownToBalanceAttribute), False)
                                    If drillDownAttributes IsNot Nothing AndAlso drillDownAttributes.Length Then
                                        mlstDrillDownToBalancesFunctions.Add(methodinfo.Name)
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next
            End If
            Return mlstDrillDownToBalancesFunctions
        End Get
    End Property

    Private Shared mlstDrillDownToTransactionsFunctions As List(Of String)

    Friend Shared ReadOnly Property DrillDownToTransactionsFunctions() As List(Of String)
        Get
            ' Runs the same lazy reflection scan as DrillDownToBalancesFunctions but selects
            ' methods marked CanDrillDownToTransactions. An empty result again causes a rescan on
            ' the next read.
            If mlstDrillDownToTransactionsFunctions Is Nothing OrElse mlstDrillDownToTransactionsFunctions.Count = 0 Then
                mlstDrillDownToTransactionsFunctions = New List(Of String)
                ' Step thru methods throug all assemblies, looking for Excel functions that can support drilldown to Account TransactionsForFinancialReporting
                For Each assemblyref In AppDomain.CurrentDomain.GetAssemblies()
                    For Each typ In AttributeUtilities.GetLoadableTypes(assemblyref)
                        Dim baseType As Type = typ.BaseType
                        If baseType IsNot Nothing AndAlso baseType Is GetType(FinancialReportingBase) Then
                            For Each methodinfo In typ.GetMethods(Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public)
                                Dim excelAttributes As Object() = methodinfo.GetCustomAttributes(GetType(ExcelDna.Integration.ExcelFunctionAttribute), False)
                                If excelAttributes IsNot Nothing AndAlso excelAttributes.Length Then
                                    Dim drillDownAttributes As Object() = methodinfo.GetCustomAttributes(GetType(CanDrillDownToTransactionsAttribute), False)
                                    If drillDownAttributes IsNot Nothing AndAlso drillDownAttributes.Length Then
                                        mlstDrillDownToTransactionsFunctions.Add(methodinfo.Name)
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next
            End If
            Return mlstDrillDownToTransactionsFunctions
        End Get
    End Property

    Friend Shared Function GetWBMemStore(Optional ByVal loadDataIfNotLoaded As Boolean = True) As MemStore
        ' Loads workbook data into the store only when asked to, when it is not yet loaded, and
        ' when no earlier load has failed. A failed load is therefore not retried here, which is
        ' why AssertWorkbookValid checks LoadFailed. The workbook comes from GetExcelWorkbook, so
        ' a unit-test workbook takes precedence.
        If ((loadDataIfNotLoaded AndAlso Not ThisAddIn.CurrentWBMemStore.Loaded) And Not ThisAddIn.CurrentWBMemStore.LoadFailed) Then
            ThisAddIn.CurrentWBMemStore.LoadDataFromExcel(GetExcelWorkbook())
        End If
        Return ThisAddIn.CurrentWBMemStore
    End Function

#Region "Drilldown error info"

    Private Shared mexDrillDownToBalanceError As Exception = Nothing

    ''' <summary>
    ''' Records the error instead of throwing it; the error is read back later through
    ''' DrillDownToBalanceError.
    ''' </summary>
    Protected Shared Sub ThrowDrillDownToBalanceError(err As Exception)
        mexDrillDownToBalanceError = err
    End Sub

    ''' <summary>
    ''' Clears any recorded error before storing the result set, so a successful evaluation replaces
    ''' an earlier failure. The store is loaded first if needed.
    ''' </summary>
    Protected Shared Sub AddResultSetForDrillDownToAccountBalanceLevel(resultSet As IResultSet)
        mexDrillDownToBalanceError = Nothing
        GetWBMemStore().AddDrillToAccountBalanceLevelResultSet(resultSet)
    End Sub

    Friend Shared ReadOnly Property DrillDownToBalanceError() As Exception
        Get
            Return mexDrillDownToBalanceError
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Passing an empty tree path sends GetMatchingAccounts down its link-only branch. Distinct is
    ''' needed because results are keyed by company plus account key, so the same AccountKey can
    ''' appear once per company.
    ''' </summary>
    Protected Shared Function GetMatchingAccountKeysList(ByRef gllinkOperand As GLLinkOperand,
                                          Company As String,
                                          ParamArray AttributesAndFilters() As Object) As List(Of String)
        ' Run a findaccount query on the specified gllink
        Return GetMatchingAccounts(gllinkOperand, Company, "", AttributesAndFilters).Values.
            Select(Function(acc) acc.AccountKey).
            Distinct.
            ToList()
    End Function

    ''' <summary>
    ''' Adds a tree unit filter to the search; a blank path behaves exactly like the overload above.
    ''' </summary>
    Protected Shared Function GetMatchingAccountKeysList(ByRef gllinkOperand As GLLinkOperand,
                                      Company As String,
                                      treeUnitPath As String,
                                      ParamArray AttributesAndFilters() As Object) As List(Of String)
        ' Run a findaccount query on the specified gllink
        Return GetMatchingAccounts(gllinkOperand, Company, treeUnitPath, AttributesAndFilters).Values.
            Select(Function(acc) acc.AccountKey).
            Distinct.
            ToList()
    End Function

    ''' <summary>
    ''' Collects the accounts matched while CacheFormulaAccountsMode is on; the list is emptied
    ''' whenever that mode is switched on.
    ''' </summary>
    Private Shared mlstAccountsUsed As New List(Of Account)

    Private Shared Sub CacheAccounts(ByVal accounts() As Account)
        mlstAccountsUsed.AddRange(accounts)
    End Sub

#Region "Master Detail Block"

    ''' <summary>
    ''' Holds a single set of arguments. Each CacheMasterDetailBlockArguments call overwrites the
    ''' previous set, and ClearCachedMasterDetailBlockArguments sets it back to Nothing.
    ''' </summary>
    Private Shared mobjCachedMasterDetailBlockFormulaArguments As GLMasterDetailBlockArguments

    Friend Shared Sub ClearCachedMasterDetailBlockArguments()
        mobjCachedMasterDetailBlockFormulaArguments = Nothing
    End Sub

    Friend Shared ReadOnly Property CachedMasterDetailBlockArguments() As GLMasterDetailBlockArguments
        Get
            Return mobjCachedMasterDetailBlockFormulaArguments
        End Get
    End Property

    ''' <summary>
    ''' Packs a master-detail block formula's arguments into one object that
    ''' CachedMasterDetailBlockArguments returns later. Only the most recent call's arguments are
    ''' kept.
    ''' </summary>
    Protected Shared Sub CacheMasterDetailBlockArguments(ByVal excludeZeroRows As Boolean,
                                                         sortByAccountNumber As Boolean,
                                                         extendBoxedBorders As Boolean,
                                                         masterDetailBlockRange As Microsoft.Office.Interop.Excel.Range,
                                                         ByVal accountNumberColumn As Microsoft.Office.Interop.Excel.Range,
                                                         ByVal accountRule As Object,
                                                         ByVal reportingTreeUnitPath As String,
                                                         ByVal company As String,
                                                         ByVal accountAttributeValuePairs() As Object)
        mobjCachedMasterDetailBlockFormulaArguments =
            New GLMasterDetailBlockArguments(excludeZeroRows,
                                             sortByAccountNumber,
                                             extendBoxedBorders,
                                             masterDetailBlockRange,
                                             accountNumberColumn,
                                             accountRule,
                                             reportingTreeUnitPath,
                                             company,
                                             accountAttributeValuePairs)
    End Sub

#End Region

    ''' <summary>
    ''' Array form of GetMatchingAccountKeysList, with the same link-only search and the same
    ''' de-duplication of account keys across companies.
    ''' </summary>
    Protected Shared Function GetMatchingAccountKeysArray(ByRef gllinkOperand As GLLinkOperand,
                                          Company As String,
                                          ParamArray AttributesAndFilters() As Object) As String()
        ' Run a findaccount query on the specified gllink
        Return GetMatchingAccounts(gllinkOperand, Company, "", AttributesAndFilters).Values.
            Select(Function(acc) acc.AccountKey).
            Distinct.
            ToArray()
    End Function

    Protected Shared Function GetMatchingAccountKeysArray(ByRef gllinkOperand As GLLinkOperand,
                                      Company As String,
                                      treeUnitPath As String,
                                      ParamArray AttributesAndFilters() As Object) As String()
        ' Run a findaccount query on the specified gllink
        Return GetMatchingAccounts(gllinkOperand, Company, treeUnitPath, AttributesAndFilters).Values.
            Select(Function(acc) acc.AccountKey).
            Distinct.
            ToArray()
    End Function

    ''' <summary>
    ''' These wrappers read the store through GetWBMemStore, so the first call in a session can
    ''' trigger the workbook data load.
    ''' </summary>
    Protected Shared Function GetAccount(ByVal accountNumber As String, ByVal companyCode As String) As Account
        Return GetWBMemStore().GetAccount(accountNumber, companyCode)
    End Function
    Protected Shared Function GetCompanyName(ByVal companyCode As String) As String
        Return GetWBMemStore().GetCompanyName(companyCode)
    End Function
    Protected Shared Function GetCurrentYear(ByVal companyCode As String) As String
        Return GetWBMemStore().GetCurrentYear(companyCode)
    End Function
    Protected Shared Function GetCurrentPeriod(ByVal companyCode As String) As String
        Return GetWBMemStore().GetCurrentPeriod(companyCode)
    End Function
    Protected Shared Function GetCompanies() As List(Of String)
        Return GetWBMemStore().Companies
    End Function
    ''' <summary>
    ''' Reading this property also loads the store on first access.
    ''' </summary>
    Public Shared ReadOnly Property ReportDB As Database
        Get
            Return GetWBMemStore().ReportDB
        End Get
    End Property

#Region "Utility"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Returns a list of positions of each occurrence of a substring (searchFor)
    ' in another string (searchIn)
    ' Positions are "character" based ie. 0 indexed
    ' If zero occurrencess of the substring are present then the returned
    ' list will contain zero items
    ' Returned positions will be in ascending order. If overlapping occurrences
    ' of the substring are found a substring occurrence may be represented
    ' twice in the returned list i.e. substrings will be overlapped 
    ' letter by letter i.e. try search for "xxx" in "xxxxx" in the Immediate Window
    ' to see your Result list.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Shared Function GetSubStringPositions(ByVal searchFor As String,
                                                  ByVal searchIn As String) As List(Of Integer)
        ' Each search resumes just after the previous match, so matches never overlap. For
        ' example, "xxx" in "xxxxx" gives [0], and ",," in "a,,,b" gives [1]. Empty or Nothing
        ' input on either side gives an empty list.
        Dim ret As List(Of Integer) = New List(Of Integer)
        Dim lensi As Integer = 0
        If String.IsNullOrEmpty(searchIn) OrElse String.IsNullOrEmpty(searchFor) Then
            Return ret
        End If
        lensi = searchIn.Length

        Dim istri As Integer = 0
        Do
            istri = searchIn.IndexOf(searchFor, istri)
            If istri < 0 Then
                Exit Do
            Else
                ret.Add(istri)
                istri = istri + searchFor.Length
            End If
        Loop While istri <= lensi
        Return ret
    End Function

    ''' <summary>
    ''' Throws with a localised message naming the argument when the value is Nothing or empty. A
    ''' whitespace-only value passes.
    ''' </summary>
    Protected Friend Shared Sub AssertFunctionParameterNotEmpty(ByVal val As String, ByVal argName As String)
        If String.IsNullOrEmpty(val) Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_FUNCTION_ARG_EMPTY", argName))
        End If
    End Sub

    ''' <summary>
    ''' Throws with a localised message naming the argument when NumberUtilities.IsInt rejects the
    ''' text.
    ''' </summary>
    Protected Friend Shared Sub AssertIsInt(ByVal val As String, ByVal argName As String)
        If Not NumberUtilities.IsInt(val) Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_FUNCTION_ARG_ISNOT_NUMBER", argName))
        End If
    End Sub

    ''' <summary>
    ''' Builds the text shown in a cell when evaluation fails. Out-of-memory errors get a fixed
    ''' message without the exception text; any other error has its message inserted into the
    ''' general template.
    ''' </summary>
    Protected Friend Shared Function GetFunctionEvalErrorString(ByVal ex As Exception) As String
        Dim ms As String
        If TypeOf ex Is OutOfMemoryException Then
            ms = StringResourceTable.GetStringByResourceID("ERR_FUNCTIONERROR_EXCEL_CELL_OUTOFMEMORY_MESSAGE", "")
        Else
            ms = StringResourceTable.GetStringByResourceID("ERR_FUNCTIONERROR_EXCEL_CELL_MESSAGE", ex.Message)
        End If
        Return ms
    End Function

    ''' <summary>
    ''' When the workbook is not valid for these functions, the store is asked to assert validity
    ''' without loading any data. Otherwise the data is loaded if needed, and a recorded load
    ''' failure becomes an exception that carries the store's failure message.
    ''' </summary>
    Protected Friend Shared Sub AssertWorkbookValid()
        If Not ThisAddIn.CurrentWorkbookIsValidForSageExcelFunctions Then
            GetWBMemStore(loadDataIfNotLoaded:=False).AssertWorkbookValidForDataModel(ThisAddIn.CurrentWorkbook)
        Else
            Dim instMemStore = GetWBMemStore(loadDataIfNotLoaded:=True)
            If instMemStore.LoadFailed Then
                Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_DATALOAD_FAILED", instMemStore.LoadFailedErrorMessage))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the store's key for company, year and period, upper-cases it, and looks up the fiscal
    ''' period. It returns the period's start date as yyyy-MM-dd text, or Nothing when there is no
    ''' such period.
    ''' </summary>
    Protected Friend Shared Function GetFiscalPeriodStartDate(ByVal Company As String,
                                                    ByVal Year As Long,
                                                    ByVal Month As Long) As String

        Dim instMemStore As MemStore = GetWBMemStore()
        Dim fp As FiscalPeriod = Nothing
        Dim sfpk As String = instMemStore.GetFiscalPeriodStoreKey(Company, Year, Month)
        sfpk = sfpk.ToUpper()
        If instMemStore.FiscalPeriods.TryGetValue(sfpk, fp) Then
            Return fp.StartDate.ToString("yyyy-MM-dd")
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Does the same lookup as GetFiscalPeriodStartDate but returns the period's end date, in the
    ''' same format, or Nothing.
    ''' </summary>
    Protected Friend Shared Function GetFiscalPeriodEndDate(ByVal Company As String,
                                                            ByVal Year As Long,
                                                            ByVal Month As Long) As String

        Dim instMemStore As MemStore = GetWBMemStore()
        Dim fp As FiscalPeriod = Nothing
        Dim sfpk As String = instMemStore.GetFiscalPeriodStoreKey(Company, Year, Month)
        sfpk = sfpk.ToUpper()
        If instMemStore.FiscalPeriods.TryGetValue(sfpk, fp) Then
            Return fp.EndDate.ToString("yyyy-MM-dd")
        Else
            Return Nothing
        End If

    End Function

    Protected Friend Shared ReadOnly Property ExcelApplication As Microsoft.Office.Interop.Excel.Application
        Get
            ' Reaches the Excel application through the add-in's current workbook, which must be
            ' set when this property is read.
            Return ThisAddIn.CurrentWorkbook.Application
        End Get
    End Property

    ''' <summary>
    ''' A workbook set here replaces the active workbook in GetExcelWorkbook, and therefore in data
    ''' loads, until ClearUnitTestWorkbook resets it.
    ''' </summary>
    Friend Shared Sub SetUnitTestWorkbook(wb As Object)
        mobjUnitTestWB = wb
    End Sub

    Friend Shared Sub ClearUnitTestWorkbook()
        mobjUnitTestWB = Nothing
    End Sub

    Friend Shared Function GetExcelWorkbook() As Object
        If mobjUnitTestWB IsNot Nothing Then
            Return mobjUnitTestWB
        Else
            Return ExcelDnaUtil.Application.ActiveWorkbook
        End If
    End Function

#End Region

#Region "IEnumerable extensions"

    ''' <summary>
    ''' Checks name/value pairs at even and odd positions against the account's attributes,
    ''' upper-casing names and values on both sides so case is ignored. An attribute the account
    ''' lacks does not exclude it; only a present attribute with a different value does. Nothing,
    ''' empty or odd-length filter arrays match every account. For example, the pair ("type","p")
    ''' matches an account whose TYPE is "P" and also one with no TYPE.
    ''' </summary>
    Private Shared Function IsAttribsFilterMatch(ByRef acc As Account,
                                  ParamArray AttributesAndFilters() As Object)
        Dim FilterMatch As Boolean = True
        If AttributesAndFilters IsNot Nothing AndAlso AttributesAndFilters.Length Mod 2 = 0 Then
            For i = LBound(AttributesAndFilters) To UBound(AttributesAndFilters) Step 2
                If acc.Attributes.ContainsKey(StringUtilities.SafeValToStringUpper(AttributesAndFilters(i))) Then
                    If StringUtilities.SafeValToStringUpper(acc.Attributes(StringUtilities.SafeValToStringUpper(AttributesAndFilters(i)))) <> StringUtilities.SafeValToStringUpper(AttributesAndFilters(i + 1)) Then
                        FilterMatch = False : Exit For
                    End If
                End If
            Next
        End If
        Return FilterMatch ' For Account to show in results the filter must match all the ones given.
    End Function

#End Region

    ''' <summary>
    ''' Produces the link-only key: link text and company joined by ^, then ^{name}=value for each
    ''' attribute pair, all upper-cased. For example, "4000", "c1" and ("type","p") give
    ''' "4000^C1^{TYPE}=P". An odd-length pair array adds nothing, consistent with
    ''' IsAttribsFilterMatch ignoring it.
    ''' </summary>
    Private Shared Function GetLinkAccountsCacheKey(ByRef gllinkOperand As GLLinkOperand,
                                                   ByRef Company As String,
                                                   ParamArray AttributesAndFilters() As Object) As String
        Dim aaskey As String = String.Join("^", {gllinkOperand.Text, Company})
        If AttributesAndFilters IsNot Nothing AndAlso AttributesAndFilters.Length Mod 2 = 0 Then
            For i = LBound(AttributesAndFilters) To UBound(AttributesAndFilters) Step 2
                aaskey = aaskey & "^{" & AttributesAndFilters(i) & "}=" & AttributesAndFilters(i + 1)
            Next
        End If
        If Not String.IsNullOrEmpty(aaskey) Then
            aaskey = aaskey.ToUpper
        End If

        Return aaskey

    End Function

    ''' <summary>
    ''' Returns accounts matching a link operand, company and attribute filters, taking them from
    ''' LinkAccountsCache when present. On a miss, it takes candidates either from the store's
    ''' substring cache or from all store accounts. It then filters them by company and attributes
    ''' and keys the results by company plus account key.
    ''' </summary>
    Friend Shared Function GetLinkAccounts(ByRef gllinkOperand As GLLinkOperand,
                                           ByRef Company As String,
                                           ParamArray AttributesAndFilters() As Object) As Dictionary(Of String, Account)
        Dim objMemStore As MemStore = GetWBMemStore()
        Dim oobjAccount As Account
        Dim blnIncludeAccount As Boolean
        Dim accountsMatching As Dictionary(Of String, Account) = Nothing
        Dim useFullAccountNumbersOnly As Boolean = ThisAddIn.CurrentWorkbookFinancialEngineConfig.UseFullAccountNumbersOnly
        Dim istrKey As String
        Dim linkacckeys As Dictionary(Of String, List(Of Account))
        Dim accountsList As List(Of Account)
        Dim isFullOrPartAccountNumber As Boolean

        istrKey = GetLinkAccountsCacheKey(gllinkOperand, Company, AttributesAndFilters)
        objMemStore.LinkAccountsCache.GetEntry(istrKey, accountsMatching)
        If accountsMatching Is Nothing Then
            accountsMatching = New Dictionary(Of String, Account)
            linkacckeys = Nothing
            blnIncludeAccount = False
            isFullOrPartAccountNumber = False
            accountsList = Nothing
            ' The substring cache is used only for a non-empty full-or-part number without a
            ' wildcard, and only when the config allows partial numbers. The cache is chosen by
            ' text length, so "40" is looked up in the length-2 cache.
            If TypeOf gllinkOperand Is GLFullOrPartAccountNumber _
                AndAlso Not useFullAccountNumbersOnly _
                AndAlso Not String.IsNullOrEmpty(gllinkOperand.Text) Then
                isFullOrPartAccountNumber = Not DirectCast(gllinkOperand, GLFullOrPartAccountNumber).HasWildcard
                If isFullOrPartAccountNumber Then
                    ' Get the cache specfic to this substring length
                    linkacckeys = objMemStore.GetAccountSubstringCache(gllinkOperand.Text.Length)
                End If
            End If
            If isFullOrPartAccountNumber AndAlso Not useFullAccountNumbersOnly _
                            AndAlso linkacckeys IsNot Nothing Then
                Dim sKey As String = ""
                If Not String.IsNullOrEmpty(gllinkOperand.Text) Then
                    sKey = gllinkOperand.Text.ToUpper()
                End If
                ' The lookup uses the upper-cased text. When no entry exists, accountsList stays
                ' Nothing and the empty dictionary is what gets cached.
                linkacckeys.TryGetValue(sKey, accountsList)
            Else
                accountsList = objMemStore.Accounts
            End If
            ' The dictionary is registered under its key before it is filled.
            objMemStore.LinkAccountsCache.AddEntry(istrKey, accountsMatching)
            ' Need to add to the collection.. 
            If accountsList IsNot Nothing Then
                For Each oobjAccount In accountsList
                    ' Accounts from the substring cache count as link matches without further
                    ' testing; accounts from the full list must pass IsLinkMatch.
                    If isFullOrPartAccountNumber Then
                        blnIncludeAccount = True
                    Else
                        blnIncludeAccount = IsLinkMatch(gllinkOperand, oobjAccount.AccountNumber)

                    End If
                    If blnIncludeAccount Then
                        ' An empty or Nothing company accepts every company; otherwise companies
                        ' are compared ignoring case.
                        If Len(Company) <= 0 OrElse String.Compare(oobjAccount.Company, Company, True) = 0 Then
                            ' The double negation reduces to this: include the account when
                            ' IsAttribsFilterMatch returns True.
                            If Not CBool(Not IsAttribsFilterMatch(oobjAccount, AttributesAndFilters)) Then ' Check against the attributes and filters
                                accountsMatching.Add(objMemStore.GetAccountStoreKey(oobjAccount.Company, oobjAccount.AccountKey), oobjAccount)
                            End If
                        End If
                    End If
                Next
            End If
        End If

        Return accountsMatching

    End Function

    ''' <summary>
    ''' The tree unit cache key is just the upper-cased path, so paths that differ only in case
    ''' share one entry.
    ''' </summary>
    Private Shared Function GetReportingTreeUnitAccountsCacheKey(treeUnitPath As String) As String
        Dim istorekey As String = treeUnitPath
        If Not String.IsNullOrEmpty(istorekey) Then
            istorekey = istorekey.ToUpper
        End If

        Return istorekey
    End Function

    ''' <summary>
    ''' Resolves the unit once by path, tests every store account against it, and caches the result
    ''' under the upper-cased path, so later calls with the same path skip the scan.
    ''' </summary>
    Friend Shared Function GetReportingTreeUnitAccounts(treeUnitPath As String) As Dictionary(Of String, Account)
        Dim objMemStore As MemStore = GetWBMemStore()
        Dim reportingUnit As ReportTreeEntity
        Dim accountsMatching As Dictionary(Of String, Account) = Nothing
        Dim istorekey As String

        istorekey = GetReportingTreeUnitAccountsCacheKey(treeUnitPath)
        If Not objMemStore.ReportingTreeUnitAccountsCache.GetEntry(istorekey, accountsMatching) Then
            accountsMatching = New Dictionary(Of String, Account)
            ' Need to add to the collection..
            reportingUnit = ReportingTreeUnitMatcher.GetReportTreeUnitByPath(treeUnitPath)
            For Each oobjAccount In objMemStore.Accounts
                If ReportingTreeUnitMatcher.IsAccountMatchForReportingUnit(reportingUnit, oobjAccount.AccountNumber, oobjAccount.Company) Then
                    accountsMatching.Add(objMemStore.GetAccountStoreKey(oobjAccount.Company, oobjAccount.AccountKey), oobjAccount)
                End If
            Next
            objMemStore.ReportingTreeUnitAccountsCache.AddEntry(istorekey, accountsMatching)
        End If

        Return accountsMatching

    End Function

    Private Shared Function IsLinkMatch(ByRef gllinkOperand As GLLinkOperand, ByRef accnr As String) As Boolean
        Dim link_match As Boolean = False
        ' An exact case-insensitive match or the "*" wildcard always matches. Otherwise,
        ' full-or-part and range operands use their own IsMatch, but only when the config does not
        ' require full account numbers. Any other operand type, or that setting, gives False.
        If String.Compare(gllinkOperand.Text, accnr, True) = 0 Or gllinkOperand.Text = WILDCARD_ALL Then
            ' Dont need to use a linkmatcher here as this is direct match on link
            link_match = True
        Else
            If Not ThisAddIn.CurrentWorkbookFinancialEngineConfig.UseFullAccountNumbersOnly Then
                If TypeOf (gllinkOperand) Is GLFullOrPartAccountNumber Then
                    link_match = DirectCast(gllinkOperand, GLFullOrPartAccountNumber).IsMatch(accnr)
                ElseIf TypeOf gllinkOperand Is GLAccountRange Then
                    link_match = DirectCast(gllinkOperand, GLAccountRange).IsMatch(accnr)
                End If
            End If
        End If
        Return link_match

    End Function

    ''' <summary>
    ''' Holds the object set by SetTransactionDrillDown; DrillMode resets it to Nothing when
    ''' switched on.
    ''' </summary>
    Private Shared mobjTransDrillDown As AccountTransactionDrillDownBase


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Counts how many times a drilldown to balance supported gl function
    'appears inside the supplied formula.
    'Only "active" (not inside a text string etc.) gl functions are counted
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetFormulaDrillDownToBalanceSupportedGLFunctionCount(formula As String) As Integer
        ' Copies the formula without the contents of quoted strings: bInQuotes starts True, flips
        ' at each quote, and characters are kept only while it is True. The copy is upper-cased.
        ' Then, repeatedly, the first listed name followed by "(" is replaced once by "(" and
        ' counted. For =GLA(1)+GLA(2)&"GLA(" with GLA listed, the copy is =GLA(1)+GLA(2)&"" and
        ' the count is 2.
        If String.IsNullOrEmpty(formula) Then Return 0
        Dim cnt As Integer = 0
        Dim fwo As String = ""
        Dim bInQuotes As Boolean = True
        For inx As Integer = 0 To formula.Length - 1
            If formula(inx) = """" Then
                bInQuotes = Not bInQuotes
                fwo = fwo & """"
            ElseIf bInQuotes Then
                fwo = fwo & formula(inx)
            End If
        Next
        fwo = fwo.ToUpper
        Dim bContinue As Boolean = True
        While bContinue
            bContinue = False
            For Each name As String In DrillDownToBalancesFunctions
                ' Replacing the match consumes it, so restarting from the top of the list cannot
                ' count the same occurrence twice.
                If Not String.IsNullOrEmpty(name) AndAlso fwo.IndexOf(name.ToUpper & "(") >= 0 Then
                    fwo = Replace(fwo, name.ToUpper & "(", "(", 1, 1)
                    cnt = cnt + 1
                    bContinue = True
                    Exit For
                End If
            Next
        End While
        Return cnt
    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Counts how many times a drilldown to transaction supported gl function
    'appears inside the supplied formula.
    'Only "active" (not inside a text string etc.) gl functions are counted
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetFormulaDrillDownToTransactionSupportedGLFunctionCount(formula As String) As Integer
        ' Uses the same quote-stripping and repeated counting as
        ' GetFormulaDrillDownToBalanceSupportedGLFunctionCount, but with the transaction
        ' drill-down function names.
        If String.IsNullOrEmpty(formula) Then Return 0
        Dim cnt As Integer = 0
        Dim fwo As String = ""
        Dim bInQuotes As Boolean = True
        For inx As Integer = 0 To formula.Length - 1
            If formula(inx) = """" Then
                bInQuotes = Not bInQuotes
                fwo = fwo & """"
            ElseIf bInQuotes Then
                fwo = fwo & formula(inx)
            End If
        Next
        fwo = fwo.ToUpper
        Dim bContinue As Boolean = True
        While bContinue
            bContinue = False
            For Each name As String In DrillDownToTransactionsFunctions
                If Not String.IsNullOrEmpty(name) AndAlso fwo.IndexOf(name.ToUpper & "(") >= 0 Then
                    fwo = Replace(fwo, name.ToUpper & "(", "(", 1, 1)
                    cnt = cnt + 1
                    bContinue = True
                    Exit For
                End If
            Next
        End While
        Return cnt
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Splits a csv string into its values, returns a list of values.
    ' needs to handle case when a value contains a comma by ignoring
    ' comma's in values i.e. ignoring those commas where two commas
    ' appear together.
    ' But if list contains an empty string then a single empty string
    ' is returned
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Shared mdicCsvString As Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Splits on single commas and treats a doubled comma as a literal comma. Results are memoised
    ''' per input in a shared dictionary that is never cleared; the empty string is not stored. For
    ''' "a,,b,c", the comma pair starts at [1] and single commas are at [1,2,4]. The commas at 1 and
    ''' 2 fall inside the pair and are dropped, leaving [4], so the values are "a,b" and "c".
    ''' </summary>
    Protected Shared Function GetCSVStringAsListOfValues(csvString As String) As List(Of String)
        Dim lstRet As List(Of String) = Nothing
        Dim lsti As List(Of Integer)
        Dim lstc As List(Of Integer)
        Dim lenstr As Integer = 0
        Dim stri As String

        If mdicCsvString Is Nothing Then
            mdicCsvString = New Dictionary(Of String, List(Of String))
        End If

        ' A memoised list is returned as the same instance to every caller that passes that
        ' string.
        If mdicCsvString.TryGetValue(csvString, lstRet) Then
            Return lstRet
        End If

        lsti = New List(Of Integer)
        lstc = New List(Of Integer)
        lenstr = 0
        lstRet = New List(Of String)
        If String.IsNullOrEmpty(csvString) Then
            lstRet.Add("")
        Else
            lenstr = csvString.Length
            lstc = GetSubStringPositions(",,", csvString)
            lsti = GetSubStringPositions(",", csvString)
            Dim bOvlp As Boolean
            ' Removes one single-comma position at a time and restarts the scan, because RemoveAt
            ' shifts the later indexes. A position is dropped when it lies on either character of
            ' a comma pair.
            Do
                bOvlp = False
                For istri As Integer = 0 To lsti.Count - 1
                    For istrc As Integer = 0 To lstc.Count - 1
                        If lsti(istri) >= lstc(istrc) AndAlso lsti(istri) <= lstc(istrc) + ",,".Length - 1 Then
                            lsti.RemoveAt(istri)
                            bOvlp = True
                            Exit For
                        End If
                    Next
                    If bOvlp Then Exit For
                Next
            Loop While bOvlp
            stri = ""
            If lsti.Count = 0 Then
                stri = csvString.Replace(",,", ",")
                lstRet.Add(stri)
            Else
                Dim strtidx As Integer = 0
                For idx As Integer = 0 To lsti.Count - 1
                    ' A comma at position 0 gives an empty leading value; otherwise the value runs
                    ' from the previous start up to this comma. After the last comma the remainder
                    ' is added, or an empty value when the string ends in a comma.
                    If lsti(idx) = 0 Then
                        stri = ""
                        strtidx = ",".Length
                    Else
                        stri = csvString.Substring(strtidx, lsti(idx) - strtidx)
                        strtidx = lsti(idx) + ",".Length
                    End If
                    ' Doubled commas inside each value are turned back into single ones.
                    stri = stri.Replace(",,", ",")
                    lstRet.Add(stri)
                    If idx = lsti.Count - 1 Then
                        If lsti(idx) = lenstr - ",".Length Then
                            stri = ""
                        Else
                            stri = csvString.Substring(lsti(idx) + ",".Length)
                        End If
                        stri = stri.Replace(",,", ",")
                        lstRet.Add(stri)
                    End If
                Next
            End If
            ' With more than one value, empty values are discarded, so "a," gives just "a". The
            ' input "," first yields two empty values, which this step reduces to none and then to
            ' a single empty string.
            If lstRet.Count > 1 Then
                Dim noemp As List(Of String) = New List(Of String)
                For Each s As String In lstRet
                    If Not String.IsNullOrEmpty(s) Then noemp.Add(s)
                Next
                lstRet = noemp
                If lstRet.Count = 0 Then
                    lstRet.Add("")
                End If
            End If

            mdicCsvString.Add(csvString, lstRet)
        End If
        Return lstRet
    End Function

    Protected Shared Function GetReportDBTableRowsMatchingDimensionalReportingTreeUnit(ByVal reportTreeUnit As ReportTreeEntity,
                                                                                      ByVal tableName As String,
                                                                                      ByVal companyColumn As String,
                                                                                      ByVal dimensionKeyColumn As String,
                                                                                      ByVal dimensionValueColumn As String) _
                                                                                      As Integer()

        ' A missing unit returns an empty row array without calling the matcher.
        If reportTreeUnit Is Nothing Then Return {}

        Return ReportingTreeUnitMatcher.GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnit(reportTreeUnit, tableName, companyColumn, dimensionKeyColumn, dimensionValueColumn).ToArray()

    End Function

    Protected Shared Function GetReportDBTableRowsMatchingDimensionalReportingTreeUnitPath(ByVal reportTreeUnitPath As String,
                                                                                           ByVal tableName As String,
                                                                                           ByVal companyColumn As String,
                                                                                           ByVal dimensionKeyColumn As String,
                                                                                           ByVal dimensionValueColumn As String) _
                                                                                           As Integer()

        ' A blank or whitespace-only path returns no rows without consulting the matcher.
        If String.IsNullOrWhiteSpace(reportTreeUnitPath) Then Return {}

        Return ReportingTreeUnitMatcher.GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnitPath(reportTreeUnitPath, tableName, companyColumn, dimensionKeyColumn, dimensionValueColumn).ToArray()

    End Function

    Protected Shared Function GetReportDBTableRowsMatchingDimensionalReportingTreeUnitPathMultiDimension(ByVal reportTreeUnitPath As String,
                                                                                          ByVal tableName As String,
                                                                                          ByVal companyColumn As String,
                                                                                          ByVal dimensionKeyColumns As String(),
                                                                                          ByVal dimensionValueColumns As String()) _
                                                                                          As Integer()

        ' Multi-column variant: the parallel arrays of dimension key and value columns are passed
        ' straight to the matcher, and a blank path returns no rows.
        If String.IsNullOrWhiteSpace(reportTreeUnitPath) Then Return {}

        Return ReportingTreeUnitMatcher.GetReportDBTableRowsMatchingDimensionalReportingTreeReportingUnitPath2(reportTreeUnitPath, tableName, companyColumn, dimensionKeyColumns, dimensionValueColumns).ToArray()

    End Function

    Protected Shared Function GetTableRowsMatchingMultiDimensionRule(ByVal dimensionRule As String,
                                                                             ByVal tableName As String,
                                                                             ByVal companyColumn As String,
                                                                             ByVal dimensionKeyColumns As String(),
                                                                             ByVal dimensionValueColumns As String()) _
                                                                             As Integer()

        ' A blank or whitespace-only rule returns no rows; otherwise the matcher's row indexes are
        ' returned unchanged.
        If String.IsNullOrWhiteSpace(dimensionRule) Then Return {}

        Return ReportingTreeUnitMatcher.GetTableRowsMatchingMultiDimensionRule(dimensionRule, tableName, companyColumn, dimensionKeyColumns, dimensionValueColumns)

    End Function

End Class
