' Holds one in-memory store that worksheet functions read from. It defines the tables of a
' MemoryDB Database from the configured data model and fills the dimension and measure tables from
' workbook sheets, which are either raw-data ranges or list-object tables. It then runs each
' domain object's load query against that database to build account, company, settings and
' fiscal-period lookups, keyed by upper-cased strings joined with a caret. LoadDataFromExcel
' drives the whole sequence, guarded by loading, loaded and failed flags, and raises progress
' events as it goes. Lookup methods and caches then serve callers until the next reload, and
' online status comes from probing a persisted file path named in the current workbook.
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports ValmeVex.Data.MemoryDB
Imports System.Reflection
Imports System.Text
Imports System.Net.NetworkInformation

''' <summary> Class representing an individual in-memory store. </summary>
Friend Class MemStore

#Region "Member Variable Declarations"
    'The store is loaded with any required data e.g. Account, Company and Ledgerlinks. It is in the form of a dictionary whos 
    'key is a combination of data from individual objects.
    Private mlstCompanies As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Keyed by GetAccountStoreKey(company, AccountKey), so company "c1" with key "a10" is stored
    ''' under "C1^A10". Only LoadAccountsFromList fills it, and that method throws on a repeated key
    ''' rather than overwriting.
    ''' </summary>
    Private mdictAccounts As Dictionary(Of String, Account) = New Dictionary(Of String, Account)
    'list used for enumerating accounts more efficiently (no conversion from dict.values to list on each enumeration method invocation).
    Private mlstAccounts As List(Of Account) = New List(Of Account)
    ''' <summary>
    ''' This and the next three caches, plus the dimensional rule cache, are replaced with fresh
    ''' instances at the start of every LoadDataFromExcel run, so results computed from earlier data
    ''' are not reused after a reload.
    ''' </summary>
    Private mobjLinkAccountsCache As GLLinkAccountsCache = New GLLinkAccountsCache()
    Private mobjReportingTreeUnitAccountsCache As ReportingTreeUnitAccountsCache = New ReportingTreeUnitAccountsCache()
    Private mobjGLLinkAndReportingTreeUnitAccountsCache As GLLinkAndReportingTreeUnitAccountsCache = New GLLinkAndReportingTreeUnitAccountsCache()
    ''' <summary>
    ''' Unlike the caches around it, LoadDataFromExcel does not replace this one; it is emptied only
    ''' through ClearAccountSubLenCache. Its entries are keyed by prefix length, and each holds the
    ''' grouping built by GetAccountSubstringCache.
    ''' </summary>
    Private mobjAccSubLenCache As AccountsSubstringCache = New AccountsSubstringCache()
    Private mobjDimensionalReportingTreeUnitMatchingRowsCache As ReportingTreeDimensionalUnitMatchingRowsCache = New ReportingTreeDimensionalUnitMatchingRowsCache()
    Private mobjDimensionalRuleMatchingRowsCache As DimensionalRuleMatchingRowsCache = New DimensionalRuleMatchingRowsCache()

    ''' <summary>
    ''' Keyed by company^year^period from GetFiscalPeriodStoreKey, so company "c1", year 1, period 3
    ''' is stored under "C1^1^3". LoadFiscalPeriodsFromList replaces the whole dictionary on each
    ''' load.
    ''' </summary>
    Private mdictFiscalPeriodInfo As Dictionary(Of String, FiscalPeriod) = New Dictionary(Of String, FiscalPeriod)


    ''' <summary>
    ''' The load path never touches this list; it changes only through the clear, add and get
    ''' DrillToAccountBalanceLevel methods below.
    ''' </summary>
    Private mlstDrillToAccountBalanceLevelResultSets As List(Of IResultSet) = New List(Of IResultSet)


    ''' <summary>
    ''' Keyed by the upper-cased company code, and the first settings object for a company wins. The
    ''' parallel list keeps every object exactly as it was supplied, duplicates included.
    ''' </summary>
    Private mdictFinancialSettings As Dictionary(Of String, FinancialSettings) = New Dictionary(Of String, FinancialSettings)
    Private mlstFinancialSettings As List(Of FinancialSettings) = New List(Of FinancialSettings)
    Private mlstAccountAttribNames As List(Of String) = New List(Of String)

    ''' <summary>
    ''' A single builder shared by every GetStoreKey call. Its length is reset to zero before each
    ''' key is built rather than a new builder being allocated.
    ''' </summary>
    Private mobjKeyBuilder As StringBuilder = New StringBuilder()
    ''' <summary>
    ''' Created in the constructor and exposed as ReportDB. SetupMemDBFromDWDataModel adds its
    ''' tables once, the Load*TableFromExcel methods add rows, and the domain-object load queries
    ''' read from it.
    ''' </summary>
    Private mobjReportDB As Database


    Public Const KEY_DELIMITER As String = "^"

    Private mstrID As String


    ''' <summary>
    ''' Loaded is set only at the end of a successful load. LoadFailed and its message are set in
    ''' the catch blocks. Once LoadFailed is true, LoadDataFromExcel returns at once, and no code
    ''' here sets it back to false.
    ''' </summary>
    Private mblnLoaded As Boolean
    Private mblnLoadFailed As Boolean
    Private mstrLoadFailedErrorMessage As String

    'Events for progress updates, we dont want to notify the user too early that loading is complete
    'Offline a store may be loaded in memory then a connection is found the data must be refreshed, the user should not get the progress indicator etc
    Friend Event LoadStart()
    Friend Event ProgressStart(ByVal heading As String)
    Friend Event LoadProgress(ByVal percentage As Integer, ByVal status As String)
    Friend Event LoadComplete()
    Friend Event ProgressComplete(ByVal heading As String)
    ''' <summary>
    ''' The handler sets cancelExceptionBubble to True to stop LoadDataFromExcel from rethrowing. If
    ''' it leaves the value False, the original exception propagates to the caller.
    ''' </summary>
    Friend Event LoadError(ByVal ex As Exception, ByRef cancelExceptionBubble As Boolean) 'passes the cancelExceptionBubble byref to allow the handler code to control whether the exception is to be passed on or not
    ''' <summary>
    ''' Raised only by Database_AboveThresholdWarningEventHandler, which relays the database's
    ''' memory threshold warning.
    ''' </summary>
    Friend Event LoadWarning(ByVal warning As String)
    ''' <summary>
    ''' Latches to True the first time isOnline finds the persisted path unreachable. isOnline never
    ''' sets it back to False; only a caller using the setter can.
    ''' </summary>
    Private _wasOffline As Boolean
    Public Property wasOffline() As Boolean
        Get
            Return _wasOffline
        End Get
        Set(ByVal value As Boolean)
            _wasOffline = value
        End Set
    End Property

    ''' <summary>
    ''' May be Nothing after construction. AssertWorkbookValidForDataModel then fills it from the
    ''' configuration of the worksheet function on the call stack.
    ''' </summary>
    Private mobjRDAConfig As RDAConfiguration
    Dim mobjReportingTreeConfigInstance As IReportingTreeConfiguration
    ''' <summary>
    ''' The flag is set before workbook validation runs. If validation throws, the tables stay
    ''' defined and a later load does not add them a second time.
    ''' </summary>
    Dim mblnMemDBSetupDone As Boolean = False  ' To ensure Excel Workbook for porntial model tables is validated only once
    ''' <summary>
    ''' LoadDataFromExcel clears this in its Finally block, so the flag never stays set after a
    ''' failed load.
    ''' </summary>
    Dim mblnLoading As Boolean = False  ' To ensure that if memory store is already loading, then we don't run a second data load

    Private helper As GeneralHelperFunctions = New GeneralHelperFunctions()
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Requires the ExcelDna application object, so the store must be created inside the Excel
    ''' host. The database's AboveThresholdWarning event is routed to the handler that raises
    ''' LoadWarning. No reporting tree configuration is kept.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal config As RDAConfiguration)
        mstrID = id
        mobjRDAConfig = config

        mobjExcelMemInfo = New Diagnostics.ExcelMemInfo(ExcelDna.Integration.ExcelDnaUtil.Application)
        mobjReportDB = New Database(mobjExcelMemInfo)
        AddHandler mobjReportDB.AboveThresholdWarning, AddressOf Database_AboveThresholdWarningEventHandler

        mobjReportingTreeConfigInstance = Nothing

    End Sub

    ''' <summary>
    ''' Performs the same database and warning setup as the two-argument constructor, and also keeps
    ''' the supplied reporting tree configuration.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal config As RDAConfiguration, ByVal reportingTreeConfigInstance As IReportingTreeConfiguration)
        mstrID = id
        mobjRDAConfig = config

        mobjExcelMemInfo = New Diagnostics.ExcelMemInfo(ExcelDna.Integration.ExcelDnaUtil.Application)
        mobjReportDB = New Database(mobjExcelMemInfo)
        AddHandler mobjReportDB.AboveThresholdWarning, AddressOf Database_AboveThresholdWarningEventHandler

        mobjReportingTreeConfigInstance = reportingTreeConfigInstance

    End Sub
#End Region

#Region "Methods to interact with store"

    ''' <summary>
    ''' Every read probes the filesystem through CanAccessNewPersistedPath, so it is not a cheap
    ''' flag read. If the probe throws, the error can be reported through ThisAddIn.ShowError.
    ''' </summary>
    Public ReadOnly Property isOnline() As Boolean
        Get
            Dim onlineStatus = CanAccessNewPersistedPath()
            ' Only a False result touches wasOffline, so a later successful read leaves the
            ' earlier offline mark in place.
            If Not onlineStatus Then
                wasOffline = Not onlineStatus
            End If
            Return onlineStatus
        End Get
    End Property

    Public ReadOnly Property ID() As String
        Get
            Return mstrID
        End Get
    End Property

    Public ReadOnly Property Config() As RDAConfiguration
        Get
            Return mobjRDAConfig
        End Get
    End Property

    Public ReadOnly Property Companies() As List(Of String)
        Get
            Return mlstCompanies
        End Get
    End Property
    Public ReadOnly Property Settings() As List(Of FinancialSettings)
        Get
            Return mlstFinancialSettings
        End Get

    End Property
    Public ReadOnly Property FiscalPeriods() As Dictionary(Of String, FiscalPeriod)
        Get
            Return mdictFiscalPeriodInfo
        End Get

    End Property

    Friend ReadOnly Property Accounts() As List(Of Account)
        Get
            'public function used mainly for reporting functions like GetAccountName(), 
            'used during enumeration, does not need to be a dict used to retreive single items.
            If (mlstAccounts.Count = 0) Then 'CMXD- RDP1688 Changes to support numeral ordering of account numbers
                ' The list is built only when it is empty, on first read, and is sorted by
                ' AccountNumber as a string. Later reads return the same list until accounts are reloaded.
                For Each objAcc As Account In mdictAccounts.Values
                    mlstAccounts.Add(objAcc)
                Next
                ' Because the ordering is by string, account "10" sorts before "9". If no accounts
                ' are loaded, the list stays empty and this rebuild is attempted again on every
                ' read. LoadAccountsFromList swaps in a new empty list, which forces a rebuild
                ' after a reload.
                mlstAccounts = (From itm As Account In mlstAccounts Order By itm.AccountNumber).ToList()
            End If
            Return mlstAccounts
        End Get
    End Property
    ''' <summary>
    ''' These getters return the cache instances current at the time of the call. LoadDataFromExcel
    ''' replaces the instances, so a caller that kept a reference across a reload holds the old
    ''' cache.
    ''' </summary>
    Friend ReadOnly Property LinkAccountsCache() As GLLinkAccountsCache
        Get
            Return mobjLinkAccountsCache
        End Get
    End Property

    Friend ReadOnly Property ReportingTreeUnitAccountsCache As ReportingTreeUnitAccountsCache
        Get
            Return mobjReportingTreeUnitAccountsCache
        End Get
    End Property

    Friend ReadOnly Property GLLinkAndReportingTreeUnitAccountsCache() As GLLinkAndReportingTreeUnitAccountsCache
        Get
            Return mobjGLLinkAndReportingTreeUnitAccountsCache
        End Get
    End Property


    Friend ReadOnly Property ReportingTreeDimensionalUnitMatchingRowsCache() As ReportingTreeDimensionalUnitMatchingRowsCache
        Get
            Return mobjDimensionalReportingTreeUnitMatchingRowsCache
        End Get
    End Property

    Friend ReadOnly Property DimensionalRuleMatchingRowsCache() As DimensionalRuleMatchingRowsCache
        Get
            Return mobjDimensionalRuleMatchingRowsCache
        End Get
    End Property

    ''' <summary>
    ''' Setting this back to False lets LoadDataFromExcel run again, provided LoadFailed is not set.
    ''' </summary>
    Public Property Loaded() As Boolean
        Get
            Return mblnLoaded
        End Get
        Set(ByVal value As Boolean)
            mblnLoaded = value
        End Set
    End Property

    Public ReadOnly Property LoadFailed() As Boolean
        Get
            Return mblnLoadFailed
        End Get
    End Property

    Public ReadOnly Property LoadFailedErrorMessage() As String
        Get
            Return mstrLoadFailedErrorMessage
        End Get
    End Property

    ' ResultSets support for DrillToAccountBalanceLevel where one row of a ResultSet has the complete info needed for a Journal Entry posting
    Public Sub ClearDrillToAccountBalanceLevelResultSets()
        mlstDrillToAccountBalanceLevelResultSets.Clear()
    End Sub

    Public Sub AddDrillToAccountBalanceLevelResultSet(ByVal drillResultSet As IResultSet)
        mlstDrillToAccountBalanceLevelResultSets.Add(drillResultSet)
    End Sub

    ''' <summary>
    ''' ToArray returns a new array, so result sets added or cleared afterwards do not change an
    ''' array already handed out.
    ''' </summary>
    Public Function GetDrillToAccountBalanceLevelResultSets() As IResultSet()
        Return (mlstDrillToAccountBalanceLevelResultSets.ToArray())
    End Function

    ''' <summary>
    ''' The key goes through GetStoreKey, which upper-cases it, so "c1" and "C1" find the same
    ''' settings. A Nothing code becomes the key "". Any code without loaded settings throws with a
    ''' localized message that includes the code.
    ''' </summary>
    Friend Function GetCurrentYear(ByVal companyCode As String) As String
        Dim objFinSetting As FinancialSettings = Nothing
        Dim strFinSetKey As String = GetFinancialSettingsStoreKey(companyCode)
        If mdictFinancialSettings.TryGetValue(strFinSetKey, objFinSetting) Then
            Return objFinSetting.CurrentYear
        Else
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_NO_CURRENT_YEAR_FOUND_FOR_COMPANY", {companyCode}))
        End If
    End Function

    Friend Function GetCompanyName(ByVal companyCode As String) As String
        Dim objFinSetting As FinancialSettings = Nothing
        Dim strFinSetKey As String = GetFinancialSettingsStoreKey(companyCode)
        ' For a Nothing or empty code, this returns every settings object's company name joined
        ' with commas, so two companies named "North" and "South" give "North,South". The key
        ' computed above is not used in this branch.
        If String.IsNullOrEmpty(companyCode) Then
            Dim lstCompanyNames As List(Of String) = New List(Of String)

            For Each objFinSetting In mdictFinancialSettings.Values
                lstCompanyNames.Add(objFinSetting.CompanyName)
            Next
            Return (String.Join(",", lstCompanyNames.ToArray()))
        ElseIf mdictFinancialSettings.TryGetValue(strFinSetKey, objFinSetting) Then
            Return objFinSetting.CompanyName
        Else
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_NO_COMPANYNAME_FOUND_FOR_COMPANY", {companyCode}))
        End If
    End Function

    ''' <summary>
    ''' Uses the same upper-cased key lookup as GetCurrentYear, and throws a localized error when
    ''' the company has no settings.
    ''' </summary>
    Friend Function GetCurrentPeriod(ByVal companyCode As String) As String
        Dim objFinSetting As FinancialSettings = Nothing
        Dim strFinSetKey As String = GetFinancialSettingsStoreKey(companyCode)
        If mdictFinancialSettings.TryGetValue(strFinSetKey, objFinSetting) Then
            Return objFinSetting.CurrentPeriod
        Else
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_NO_CURRENT_PERIOD_FOUND_FOR_COMPANY", {companyCode}))
        End If
    End Function

    ''' <summary>
    ''' A linear scan over every account that matches on AccountNumber and Company, not on the
    ''' AccountKey used as the dictionary key. It returns the first match in dictionary enumeration
    ''' order, or Nothing when no account matches.
    ''' </summary>
    Friend Function GetAccount(ByVal accountNumber As String, ByVal companyCode As String) As Account
        Dim objRetAcc As Account = Nothing
        For Each objAcc As Account In mdictAccounts.Values
            If objAcc.AccountNumber = accountNumber AndAlso objAcc.Company = companyCode Then
                objRetAcc = objAcc
                Exit For
            End If
        Next
        Return objRetAcc
    End Function

    ''' <summary>
    ''' Joins the parts with KEY_DELIMITER, writes Nothing or empty parts as empty segments, and
    ''' upper-cases the result. For example, ("c1", Nothing, "x") becomes "C1^^X". A Nothing array
    ''' gives "", while a single Nothing element also gives "".
    ''' </summary>
    Private Function GetStoreKey(ByVal ParamArray keyParts() As String) As String
        Dim strKey As String = ""
        If Not (keyParts Is Nothing) Then
            mobjKeyBuilder.Length = 0I
            For intCount As Integer = 0I To keyParts.Length - 1I
                If intCount > 0I Then
                    mobjKeyBuilder.Append(KEY_DELIMITER)
                End If
                If String.IsNullOrEmpty(keyParts(intCount)) Then
                    mobjKeyBuilder.Append("")
                Else
                    mobjKeyBuilder.Append(keyParts(intCount))
                End If

            Next
            strKey = mobjKeyBuilder.ToString()
            ' Every stored key and every lookup key passes through this method, so the
            ' upper-casing makes all store lookups insensitive to case.
            strKey = strKey.ToUpper()
        End If
        Return strKey

    End Function

    Friend Function GetFinancialSettingsStoreKey(ByVal companyCode As String) As String
        Return (GetStoreKey(companyCode))
    End Function

    Friend Function GetFiscalPeriodStoreKey(ByVal companyCode As String, ByVal Year As Integer, ByVal Period As Integer) As String
        Return (GetStoreKey(companyCode, CStr(Year), CStr(Period)))
    End Function

    Friend Function GetAccountStoreKey(ByVal companyCode As String, ByVal accountKey As String) As String
        Return (GetStoreKey(companyCode, accountKey))
    End Function

    ''' <summary>
    ''' Returns the member name when the lambda body is a plain member access. When the body is a
    ''' unary node, such as a boxing Convert, it removes every "Convert(" and ")" from the node's
    ''' text, splits on ".", and joins all segments but the first. For example, "Convert(x.A.B)"
    ''' yields "A.B". Any other body kind returns "".
    ''' </summary>
    Private Function GetPropName(Of T)(ByVal expressionWithProperty As System.Linq.Expressions.Expression(Of System.Func(Of T, Object))) As String
        If TypeOf (expressionWithProperty.Body) Is System.Linq.Expressions.MemberExpression Then
            Return DirectCast(expressionWithProperty.Body, System.Linq.Expressions.MemberExpression).Member.Name
        ElseIf TypeOf (expressionWithProperty.Body) Is System.Linq.Expressions.UnaryExpression Then
            Dim strRetName As String = DirectCast(expressionWithProperty.Body, System.Linq.Expressions.UnaryExpression).ToString().Replace("Convert(", "").Replace(")", "")
            Dim strWithoutEntity As String = ""
            'remove  the entity name at the beginning of the string returned which is everything before the period (i.e. Ledgerlink.ID or Budget.AccountKey)
            Dim strParts() As String = strRetName.Split(New String() {"."}, StringSplitOptions.None)
            For intPart As Integer = 1 To strParts.Length - 1
                If strWithoutEntity <> "" Then
                    strWithoutEntity &= "."
                End If
                strWithoutEntity &= strParts(intPart)
            Next
            Return strWithoutEntity
        End If
        Return ""
    End Function

#End Region


    ''' <summary>
    ''' Groups accounts by the upper-cased first len characters of AccountNumber, builds each length
    ''' only once, and caches it. With len 2, accounts "4000", "41x" and "4" give "40" holding
    ''' [4000] and "41" holding [41x]; "4" is left out because it is too short. Each list follows
    ''' the order of Accounts. Call ClearAccountSubLenCache after accounts change, since a reload
    ''' does not clear this cache.
    ''' </summary>
    Friend Function GetAccountSubstringCache(ByVal len As Integer) As Dictionary(Of String, List(Of Account))
        Dim dictAccSubLenCache As Dictionary(Of String, List(Of Account)) = Nothing
        Dim objAcc As Account
        If Not mobjAccSubLenCache.GetEntry(len, dictAccSubLenCache) Then
            dictAccSubLenCache = New Dictionary(Of String, List(Of Account))
            For Each objAcc In Me.Accounts
                If objAcc.AccountNumber.Length >= len Then
                    Dim strAccLen As String = objAcc.AccountNumber.Substring(0I, len)
                    ' Because of the length check, only len 0 gives an empty prefix here; in that
                    ' case every account is grouped under the key "".
                    If Not String.IsNullOrEmpty(strAccLen) Then
                        strAccLen = strAccLen.ToUpper()
                    End If
                    Dim lstAccounts As List(Of Account) = Nothing
                    If Not dictAccSubLenCache.TryGetValue(strAccLen, lstAccounts) Then
                        lstAccounts = New List(Of Account)
                        dictAccSubLenCache.Add(strAccLen, lstAccounts)
                    End If
                    lstAccounts.Add(objAcc)
                End If
            Next
            mobjAccSubLenCache.AddEntry(len, dictAccSubLenCache)
        End If
        Return dictAccSubLenCache
    End Function


    ''' <summary>
    ''' Builds a new dictionary instead of clearing the old one. When several periods share a
    ''' company, year and period, the first is kept and the rest are skipped silently, whereas
    ''' accounts throw on duplicates.
    ''' </summary>
    Private Sub LoadFiscalPeriodsFromList(ByVal fiscalPeriods As List(Of FiscalPeriod))
        'build store from collection of objects
        mdictFiscalPeriodInfo = New Dictionary(Of String, FiscalPeriod)()
        For Each objFiscalPeriod As FiscalPeriod In fiscalPeriods
            If Not mdictFiscalPeriodInfo.ContainsKey(GetFiscalPeriodStoreKey(objFiscalPeriod.Company, objFiscalPeriod.Year, objFiscalPeriod.Period)) Then
                mdictFiscalPeriodInfo.Add(GetFiscalPeriodStoreKey(objFiscalPeriod.Company, objFiscalPeriod.Year, objFiscalPeriod.Period), objFiscalPeriod)
            End If
        Next
    End Sub

    Private Sub LoadSettingsFromList(ByVal settings As List(Of FinancialSettings))

        'build store from collection of objects
        mdictFinancialSettings = New Dictionary(Of String, FinancialSettings)()
        ' Stores the caller's list reference itself, so Settings returns that same list object.
        mlstFinancialSettings = settings
        For Each objFinSettings As FinancialSettings In settings
            If Not mdictFinancialSettings.ContainsKey(GetFinancialSettingsStoreKey(objFinSettings.Company)) Then
                mdictFinancialSettings.Add(GetFinancialSettingsStoreKey(objFinSettings.Company), objFinSettings)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps only the company codes, sorted with the default string comparison. Duplicate codes are
    ''' not removed.
    ''' </summary>
    Private Sub LoadCompaniesFromList(ByVal companies As List(Of Company))
        mlstCompanies = (From x In companies Select x.Code).ToList()
        mlstCompanies.Sort()
    End Sub

    ''' <summary>
    ''' Rebuilds the account dictionary and resets the sorted list so that Accounts rebuilds it on
    ''' its next read, and returns how many accounts were stored. A repeated company and AccountKey
    ''' pair throws a duplicate-key exception that carries the position IndexOf finds for that
    ''' object. Any failure sets LoadFailed and the message before rethrowing, leaving the
    ''' dictionary partly filled.
    ''' </summary>
    Private Function LoadAccountsFromList(ByVal accounts As List(Of Account)) As Long
        Dim intRecordsSuccessfullyLoaded As Integer
        Try
            Dim strKey As String = ""
            intRecordsSuccessfullyLoaded = 0

            mdictAccounts = New Dictionary(Of String, Account)()
            mlstAccounts = New List(Of Account)
            mlstAccountAttribNames = New List(Of String)

            'build store from collection of objects
            For Each objAccount As Account In accounts
                strKey = GetAccountStoreKey(objAccount.Company, objAccount.AccountKey)
                If Not mdictAccounts.ContainsKey(strKey) Then
                    mdictAccounts.Add(strKey, objAccount)
                Else
                    Throw New DuplicateDataObjectMemCacheKeyException("Accounts", accounts.IndexOf(objAccount), {"AccountKey", "Company"}, {objAccount.AccountKey, objAccount.Company})
                End If
                intRecordsSuccessfullyLoaded += 1
            Next

            LoadAccountsFromList = intRecordsSuccessfullyLoaded

        Catch objOOMEx As OutOfMemoryException
            mblnLoadFailed = True
            ' An out-of-memory failure records a fixed localized message instead of the exception
            ' text.
            mstrLoadFailedErrorMessage = StringResourceTable.GetStringByResourceID("ERR_FUNCTIONERROR_EXCEL_CELL_OUTOFMEMORY_MESSAGE", {""})
            Throw objOOMEx
        Catch ex As Exception
            mblnLoadFailed = True
            mstrLoadFailedErrorMessage = ex.Message
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Walks the stack frames from the outermost inward and stops at frame 1, so frame 0, this
    ''' method, is never examined. The first method found with ExcelDna's ExcelFunction attribute is
    ''' therefore the outermost such function on the stack. Returns Nothing when none is present.
    ''' </summary>
    Private Function GetCallingRDAFunction() As MethodBase

        Dim objCallerMethod As MethodBase = Nothing
        Dim currStackTrace As StackTrace = New StackTrace()
        For frameNr As Integer = currStackTrace.FrameCount - 1 To 1 Step -1
            Dim currStackframe As StackFrame = currStackTrace.GetFrame(frameNr)
            Dim objFrameMethod As MethodBase = currStackframe.GetMethod()
            Dim oA() As Object = objFrameMethod.GetCustomAttributes(GetType(ExcelDna.Integration.ExcelFunctionAttribute), False)
            If Not oA Is Nothing AndAlso oA.Length > 0 Then
                objCallerMethod = objFrameMethod
                Exit For
            End If
        Next
        Return objCallerMethod

    End Function

    ''' <summary>
    ''' A configuration passed to the constructor always takes precedence. Otherwise the
    ''' configuration is looked up by the name of the calling worksheet function, and the result is
    ''' Nothing when the call does not come from one.
    ''' </summary>
    Private Function GetConfigFromCallingRDAFunction() As RDAConfiguration

        If Not mobjRDAConfig Is Nothing Then
            Return mobjRDAConfig
        End If

        Dim objConfig As RDAConfiguration
        objConfig = Nothing

        Dim objCallerMethod As MethodBase = GetCallingRDAFunction()
        If Not objCallerMethod Is Nothing Then
            objConfig = ThisAddIn.GetRDAConfigurationForRDAFunctionName(objCallerMethod.Name)
        End If

        Return objConfig

    End Function

    ''' <summary>
    ''' Remembers the first validation exception. After that, every call to
    ''' AssertWorkbookValidForDataModel rethrows the same exception object without inspecting the
    ''' workbook again, for the lifetime of this store.
    ''' </summary>
    Dim cx As Exception

    ''' <summary>
    ''' Needs a configuration, either from the constructor or found through the calling function,
    ''' because the workbook check reads its DataModel.
    ''' </summary>
    Friend Sub AssertWorkbookValidForDataModel(ByVal workbook As Object)

        If (Not cx Is Nothing) Then Throw cx

        If mobjRDAConfig Is Nothing Then
            mobjRDAConfig = GetConfigFromCallingRDAFunction()
        End If

        ' Now check the workbook and see if it is valid for Excel Functions

        Dim workbookinfo As New ExcelFunctionsWorkbookInfo(workbook, mobjRDAConfig.DataModel)

        ' The two specific checks run only when the workbook reports itself invalid. Missing sheet
        ' data is reported before the licence check, and either failure is remembered in cx before
        ' it is thrown.
        If Not (workbookinfo.IsValidForExcelFunctions()) Then

            If Not workbookinfo.HasSheetDataForAllDataModelTables() Then

                Dim e As New MissingDataModelTablesWorksheetsException(workbookinfo.GetDataModelTablesWithNoSheetData())

                cx = e

                Throw e

            End If

            If Not workbookinfo.HasReportDesignerLicense() Then
                Dim e As New ReportDesignerNotLicensedException
                cx = e
                Throw e
            End If

        End If

    End Sub

    Friend ReadOnly Property ReportDB() As Database
        Get
            Return (mobjReportDB)
        End Get
    End Property
    ''' <summary>
    ''' Adds one table per configured dimension table and per measure table, with columns in
    ''' configuration order. Dimension tables map "text" to String, "int" to Integer, "date" to
    ''' DateTime, and anything else to String. Measure tables list dimension columns first and then
    ''' measure columns, and the loaders build their rows in that same order. This must run only
    ''' once per Database, which mblnMemDBSetupDone enforces.
    ''' </summary>
    Private Sub SetupMemDBFromDWDataModel()

        '' Add tables and columns as per DataModel in RDA Config.
        '' Currently the MemoryDB table needs to be setup because it is tightly bound to XMLSelect query
        '' We need to decouple that later to ensure this is a more optimal implementation of an in-memory database
        ' add Dimension definitions from the Configuration
        For Each dimtbl As ConfigDimensionTable In mobjRDAConfig.DataModel.DimensionTables
            Dim columnTypes As New List(Of Type)
            For Each dimtblcol In dimtbl.DimensionColumns
                If dimtblcol.DataType = "text" Then
                    columnTypes.Add(GetType(String))
                ElseIf dimtblcol.DataType = "int" Then
                    columnTypes.Add(GetType(Integer))
                ElseIf dimtblcol.DataType = "date" Then
                    columnTypes.Add(GetType(DateTime))
                Else
                    columnTypes.Add(GetType(String))
                End If
            Next
            ' The name and type arrays are parallel, so the n-th name gets the n-th type.
            mobjReportDB.AddTable(dimtbl.Name, dimtbl.DimensionColumns.Select(Function(dimtblcol) dimtblcol.Name).ToArray(),
                                       columnTypes.ToArray)


        Next


        ' add MeasureTables from the Configuration
        For Each mtbl As ConfigMeasureTable In mobjRDAConfig.DataModel.MeasureTables
            Dim mnames = (From dimtblcol In mtbl.DimensionColumns Select dimtblcol.Name).ToList
            mnames.AddRange((From mtblcol In mtbl.MeasureColumns Select mtblcol.Name).ToList)
            Dim mtypes As New List(Of Type)
            For Each dimtblcol In mtbl.DimensionColumns
                ' In measure tables only "date" gets its own type; "int" and any other data type
                ' fall through to String.
                If dimtblcol.DataType = "text" Then
                    mtypes.Add(GetType(String))
                ElseIf dimtblcol.DataType = "date" Then
                    mtypes.Add(GetType(DateTime))
                Else
                    mtypes.Add(GetType(String))
                End If
            Next
            ' Appends one Double per measure column, so three measure columns add three Double
            ' entries after the dimension types.
            mtypes.AddRange(Enumerable.Repeat(Of Type)(GetType(System.Double), mtbl.MeasureColumns.Length))

            mobjReportDB.AddTable(mtbl.Name, mnames.ToArray, mtypes.ToArray)
        Next

    End Sub

    ''' <summary>
    ''' Range.Value gives a scalar for a single cell and a 1-based two-dimensional array otherwise.
    ''' A scalar is wrapped in a 1x1 array whose lower bounds are 1, so callers can always index it
    ''' as (row, 1).
    ''' </summary>
    Private Function GetRangeValueAsArray(ByVal rangeValue As Object) As Object(,)
        If Not TypeOf (rangeValue) Is Object(,) Then ' Only a single cell is selected. 
            Dim inputValues As Object(,) = DirectCast(Array.CreateInstance(GetType(Object), New Integer() {1I, 1I}, New Integer() {1I, 1I}), Object(,))
            inputValues(1I, 1I) = rangeValue
            Return inputValues
        End If
        Return DirectCast(rangeValue, Object(,))

    End Function

    ''' <summary>
    ''' Reads each configured column into a whole-column array, where index 1 is the header and data
    ''' runs from index 2 to dbMaxardRows. On raw-data sheets a column is found by treating its
    ''' DataSourceColumn as a range name. On table sheets the list column is matched by header text,
    ''' ignoring case. Each data row becomes one table row: dimension values in configuration order,
    ''' then measure values.
    ''' </summary>
    Private Sub LoadMeasureTableFromExcel(ByVal workbook As Microsoft.Office.Interop.Excel.Workbook, ByVal tblconfig As ConfigMeasureTable)
        Dim lstDimColValues As New List(Of Object(,)) ' To hold the multiple column headers as an array.
        Dim lstMeasureColValues As New List(Of Object(,)) ' To hold the multiple column headers as an array.


        Dim objWS As Microsoft.Office.Interop.Excel.Worksheet
        Dim objMemDBTable As ITable
        Dim dbMaxardRows As Integer


        objMemDBTable = mobjReportDB.GetTable(tblconfig.Name)

        Dim blnRawDataSheet As Boolean = False
        objWS = workbook.Worksheets(tblconfig.DataSourceName)
        blnRawDataSheet = ExcelFunctionsWorkbookInfo.IsSheetRawDataSheet(objWS)

        Dim blnTableDataSheet As Boolean = ExcelFunctionsWorkbookInfo.IsSheetTableDataSheet(objWS)

        Dim objLO As Microsoft.Office.Interop.Excel.ListObject = Nothing

        If blnRawDataSheet Then
            ' Raw-data columns are read from sheet row 1 down to this count, so row 1 is treated
            ' as the header and skipped when rows are built.
            dbMaxardRows = objWS.Range("RawData").Rows.Count
        Else
            objLO = ExcelFunctionsWorkbookInfo.GetSheetDataTable(objWS)
            ' Adding one for the header row keeps the indexing the same as the raw-data case. For
            ' example, 50 list rows give 51, and data sits at indices 2 to 51.
            dbMaxardRows = objLO.ListRows.Count + 1
        End If

            ' get the Dim Values
            For Each mdimcol In tblconfig.DimensionColumns
                If blnRawDataSheet Then
                    Dim intIdx As Integer
                    'deal with new approach and new format rawdata sheets
                    intIdx = objWS.Range(mdimcol.DataSourceColumn).Column
                    ' The column index comes from the named range, but the rows always start at
                    ' sheet row 1 regardless of where that range begins.
                    lstDimColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(1I, intIdx), objWS.Cells(dbMaxardRows, intIdx)).Value))
                Else
                    'loop through the columns until we find the one with the matching name but we have to convert the columnname to upper before doing the test
                    'for case independent matching
                    For i As Integer = 1 To objLO.ListColumns.Count
                        Dim objLC As Microsoft.Office.Interop.Excel.ListColumn = objLO.ListColumns(i)
                        If Not String.IsNullOrEmpty(objLC.Name) Then
                            ' Exactly one header must match each configured column for the row
                            ' values to line up with the table's columns. The row width is taken
                            ' from how many arrays were collected.
                            If objLC.Name.ToUpper() = mdimcol.DataSourceColumn.ToUpper() Then
                                Dim intIdx As Integer
                                ' HeaderRowRange.Column is the sheet column of the table's first
                                ' column, so the i-th list column sits at that plus i-1. For a
                                ' table starting in column 3, i=2 gives sheet column 4.
                                intIdx = objLO.HeaderRowRange.Column + (i - 1)
                                lstDimColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(objLO.HeaderRowRange.Row, intIdx), objWS.Cells(objLO.HeaderRowRange.Row + dbMaxardRows - 1I, intIdx)).Value))
                            End If
                        End If
                    Next

                End If

                ' Converts each data cell of the column just read in place, leaving the header
                ' untouched. A blank cell (Nothing) becomes 0, 2.5 becomes 2 because VB rounds
                ' half to even, and non-numeric text throws an InvalidCastException.
                If mdimcol.DataType = "int" Then
                    Dim redimarray As Object(,)
                    redimarray = lstDimColValues.Item(lstDimColValues.Count - 1I)
                    For intRedimCount As Integer = 2I To dbMaxardRows
                        redimarray(intRedimCount, 1I) = CType((redimarray(intRedimCount, 1I)), Integer)
                    Next
                End If

            Next

        For Each mfinancecol In tblconfig.MeasureColumns
            If blnRawDataSheet Then
                Dim intIdx As Integer
                intIdx = objWS.Range(mfinancecol.DataSourceColumn).Column
                lstMeasureColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(1I, intIdx), objWS.Cells(dbMaxardRows, intIdx)).Value))
            Else
                For i As Integer = 1 To objLO.ListColumns.Count
                    Dim objLC As Microsoft.Office.Interop.Excel.ListColumn = objLO.ListColumns(i)
                    If Not String.IsNullOrEmpty(objLC.Name) Then
                        If objLC.Name.ToUpper() = mfinancecol.DataSourceColumn.ToUpper() Then
                            Dim intIdx As Integer
                            intIdx = objLO.HeaderRowRange.Column + (i - 1)
                            lstMeasureColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(objLO.HeaderRowRange.Row, intIdx), objWS.Cells(objLO.HeaderRowRange.Row + dbMaxardRows - 1I, intIdx)).Value))
                        End If
                    End If
                Next

            End If
        Next

        ''-- START ADDING THE ROWS OF DATA ---\\

        Dim intColCount As Integer = lstDimColValues.Count + lstMeasureColValues.Count
        Dim intCurrentRow As Integer = 0I

        ' Measure values are passed on exactly as read from the sheet, with no numeric conversion
        ' in this method.
        For rowix As Integer = 2I To dbMaxardRows

            intCurrentRow = 0I
            Dim objRowValues(-1) As Object
            ReDim objRowValues(intColCount - 1I)

            ' First all the Dimensions (All the Dimensions are considered a GROUPBY and "Dimension"s
            For Each dimarr As Object(,) In lstDimColValues
                objRowValues(intCurrentRow) = dimarr(rowix, 1I)
                intCurrentRow += 1I
            Next

            ' Next all the numeric measures
            For Each mesarr As Object(,) In lstMeasureColValues
                objRowValues(intCurrentRow) = mesarr(rowix, 1I)
                intCurrentRow += 1I
            Next

            If Not objRowValues Is Nothing Then
                objMemDBTable.AddRow(objRowValues)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True as soon as any dimension column is marked as a cross-tab pivot, which sends the
    ''' table to the cross-tab loader.
    ''' </summary>
    Private Function IsCrossTabMeasureTable( _
                ByVal measureTable As ConfigMeasureTable) As Boolean
        Dim dimColumn As ConfigDimensionColumn
        Dim isCrossTab As Boolean = False

        For Each dimColumn In measureTable.DimensionColumns
            If dimColumn.IsCrossTabPivot Then
                isCrossTab = True
                Exit For
            End If
        Next

        Return isCrossTab

    End Function

    ' This loads a crosstab measure table like the Budget forms
    Private Sub LoadMeasureTableFromExcelCrossTab(ByVal workbook As Microsoft.Office.Interop.Excel.Workbook, ByVal tblconfig As ConfigMeasureTable)
        ' Unpivots a cross-tab sheet. A pivot dimension has no source column; instead, each unique
        ' pivot value yields one pass over all data rows, with that value written into the pivot
        ' column. For example, pivot values Q1 and Q2 mapped to columns Amt1 and Amt2 turn a row
        ' with Amt1=5 and Amt2=0 into one row (…, "Q1", 5). The Q2 row is dropped unless
        ' DontIgnoreZeroRowsOnLoad is set.
        Dim lstDimColValues As New List(Of Object(,)) ' To hold the multiple column headers as an array.
        Dim lstMeasureColValues As New List(Of Object(,)) ' To hold the multiple column headers as an array.


        Dim objWS As Microsoft.Office.Interop.Excel.Worksheet
        Dim objMemDBTable As ITable
        Dim dbMaxardRows As Integer

        objMemDBTable = mobjReportDB.GetTable(tblconfig.Name)

        Dim blnRawDataSheet As Boolean = False
        objWS = workbook.Worksheets(tblconfig.DataSourceName)
        blnRawDataSheet = ExcelFunctionsWorkbookInfo.IsSheetRawDataSheet(objWS)

        Dim blnTableDataSheet As Boolean = ExcelFunctionsWorkbookInfo.IsSheetTableDataSheet(objWS)

        Dim objLO As Microsoft.Office.Interop.Excel.ListObject = Nothing


        If blnRawDataSheet Then
            dbMaxardRows = objWS.Range("RawData").Rows.Count
        Else
            objLO = ExcelFunctionsWorkbookInfo.GetSheetDataTable(objWS)
            dbMaxardRows = objLO.ListRows.Count + 1
        End If

        ' get the Dim Values
        For Each mdimcol In tblconfig.DimensionColumns

            ' The Nothing placeholder holds the pivot column's position, so the dimension order in
            ' each row still matches the table schema.
            If mdimcol.IsCrossTabPivot Then
                lstDimColValues.Add(Nothing)
            Else

                If blnRawDataSheet Then
                    Dim intIdx As Integer
                    'deal with new approach and new format rawdata sheets
                    intIdx = objWS.Range(mdimcol.DataSourceColumn).Column
                    lstDimColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(1I, intIdx), objWS.Cells(dbMaxardRows, intIdx)).Value))
                Else
                    'loop through the columns until we find the one with the matching name but we have to convert the columnname to upper before doing the test
                    'for case independent matching
                    For i As Integer = 1 To objLO.ListColumns.Count
                        Dim objLC As Microsoft.Office.Interop.Excel.ListColumn = objLO.ListColumns(i)
                        If Not String.IsNullOrEmpty(objLC.Name) Then
                            If objLC.Name.ToUpper() = mdimcol.DataSourceColumn.ToUpper() Then
                                Dim intIdx As Integer
                                intIdx = objLO.HeaderRowRange.Column + (i - 1)
                                lstDimColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(objLO.HeaderRowRange.Row, intIdx), objWS.Cells(objLO.HeaderRowRange.Row + dbMaxardRows - 1I, intIdx)).Value))
                            End If
                        End If
                    Next

                End If

                ' The int conversion applies only to non-pivot columns, because pivot columns have
                ' no array to convert.
                If mdimcol.DataType = "int" Then
                    Dim redimarray As Object(,)
                    redimarray = lstDimColValues.Item(lstDimColValues.Count - 1I)
                    For intRedimCount As Integer = 2I To dbMaxardRows
                        redimarray(intRedimCount, 1I) = CType((redimarray(intRedimCount, 1I)), Integer)
                    Next
                End If

            End If
        Next

        ' Get a unique list of pivot value names 
        'In the case of pivot value name collisions in cross tab, the first name mapped to the pivot value 
        'is the one used.  Also, no double quotes are used for the names.
        Dim dictPivotValuesWithColumnNames As Dictionary(Of String, List(Of String)) = _
            GetUniquePivotValuesWithColumnsFromMeasureTableCrossTabs(tblconfig)

        ' Loop through the unique pivot value names 
        For Each pivotValueName As String In dictPivotValuesWithColumnNames.Keys

            Dim lstPivotValueColumnNames As List(Of String)

            ' The list holds one source column name per measure column, in configuration order,
            ' for this pivot value.
            lstPivotValueColumnNames = dictPivotValuesWithColumnNames(pivotValueName)

            ' Clear out the column list
            lstMeasureColValues.Clear()

            ' The measure arrays are rebuilt for each pivot value, because each pivot value reads
            ' different sheet columns.
            For Each mfinancecol As String In lstPivotValueColumnNames

                If blnRawDataSheet Then
                    Dim intIdx As Integer
                    ' On raw-data sheets the cross-tab column name is treated as a range name, in
                    ' the same way as DataSourceColumn in the plain loader.
                    intIdx = objWS.Range(mfinancecol).Column
                    lstMeasureColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(1I, intIdx), objWS.Cells(dbMaxardRows, intIdx)).Value))
                Else
                    For i As Integer = 1 To objLO.ListColumns.Count
                        Dim objLC As Microsoft.Office.Interop.Excel.ListColumn = objLO.ListColumns(i)
                        If Not String.IsNullOrEmpty(objLC.Name) Then
                            If objLC.Name.ToUpper() = mfinancecol.ToUpper() Then
                                Dim intIdx As Integer
                                intIdx = objLO.HeaderRowRange.Column + (i - 1)
                                lstMeasureColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(objLO.HeaderRowRange.Row, intIdx), objWS.Cells(objLO.HeaderRowRange.Row + dbMaxardRows - 1I, intIdx)).Value))
                            End If
                        End If
                    Next
                End If
            Next

            '-- START ADDING THE ROWS OF DATA ---\\

            Dim intColCount As Integer = lstDimColValues.Count + lstMeasureColValues.Count
            Dim intCurrentRow As Integer = 0I
            ' The name reads inversely. The flag stays True while every measure in the row is zero
            ' or blank, and becomes False once a non-zero measure is found, which marks the row to
            ' keep.
            Dim shouldAddRow As Boolean = True

            For rowix As Integer = 2I To dbMaxardRows

                intCurrentRow = 0I
                Dim objRowValues(-1) As Object
                ReDim objRowValues(intColCount - 1I)

                ' First all the Dimensions (All the Dimensions are considered a GROUPBY and "Dimension"s

                ' Check for nulls in the dims.
                For Each dimarr As Object(,) In lstDimColValues

                    If (dimarr Is Nothing) Then

                        ' Each pivot dimension slot receives the current pivot value's name, for
                        ' example "Q1".
                        objRowValues(intCurrentRow) = pivotValueName

                    Else

                        objRowValues(intCurrentRow) = dimarr(rowix, 1I)

                    End If

                    intCurrentRow += 1I

                Next

                If (Not objRowValues Is Nothing) Then

                    shouldAddRow = True
                    For Each mesarr As Object(,) In lstMeasureColValues

                        ' Testing for Nothing first means blank cells are never compared with 0.
                        ' Any non-blank value that is not zero marks the row to keep.
                        If Not (mesarr(rowix, 1I) Is Nothing) AndAlso (mesarr(rowix, 1I) <> 0) Then

                            ' Add the values

                            objRowValues(intCurrentRow) = mesarr(rowix, 1I)

                            ' A non-zero value means the row is to be added

                            shouldAddRow = False

                        Else

                            objRowValues(intCurrentRow) = mesarr(rowix, 1I)

                            ' Replace any nulls with 0s

                            If (objRowValues(intCurrentRow) Is Nothing) Then

                                ' Blank measures are stored as 0.0, so rows that are added never
                                ' carry Nothing in a measure column. A non-blank zero keeps the
                                ' value that was read.
                                objRowValues(intCurrentRow) = 0.0

                            End If

                        End If

                        intCurrentRow += 1I

                    Next

                    ' Check the flag to see if the row should be added to the table and dont ignore zero rows flag is false

                    If (tblconfig.DontIgnoreZeroRowsOnLoad) Then
                        ' With the flag set, every row is added, including rows whose measures are
                        ' all zero or blank.
                        objMemDBTable.AddRow(objRowValues)
                    Else

                        ' Without the flag, only rows with at least one non-zero measure reach the
                        ' table.
                        If (Not shouldAddRow) Then

                            objMemDBTable.AddRow(objRowValues)

                        End If

                    End If

                End If

            Next

            ''-- END LOADING Crosstabs Data ---\\

        Next

    End Sub

    ''' <summary>
    ''' Collects the PivotValue names across all cross-tabs, removing duplicates regardless of case
    ''' and keeping the first spelling seen. For each name it then lists one column per measure
    ''' column. A measure without a CrossTabName uses its own DataSourceColumn; otherwise it uses
    ''' the column of the named cross-tab whose pivot value matches. For example, cross-tab T (Q1 to
    ''' Amt1, Q2 to Amt2) with measures M1 on T and M2 on column Z gives Q1 with [Amt1, Z] and Q2
    ''' with [Amt2, Z].
    ''' </summary>
    Private Function GetUniquePivotValuesWithColumnsFromMeasureTableCrossTabs( _
                    ByVal measureTable As ConfigMeasureTable) As Dictionary(Of String, List(Of String))

        Dim dictPivotValuesWithColumns As New Dictionary(Of String, List(Of String))
        Dim dictUniquePivotValues As Dictionary(Of String, String)

        ' Get a unique list of pivot value names with no double quotes
        If (measureTable.DataSourceCrossTabs Is Nothing) Then

            ' With no cross-tabs the dictionary is empty, so the cross-tab loader runs no passes
            ' and adds no rows.
            Return dictPivotValuesWithColumns

        End If

        dictUniquePivotValues = New Dictionary(Of String, String)

        For Each configCrossTab As ConfigCrossTab In measureTable.DataSourceCrossTabs

            If Not configCrossTab.Columns Is Nothing Then

                For Each crosTabColumn As ConfigCrossTabColumn In configCrossTab.Columns

                    Dim pivotValueName As String = crosTabColumn.PivotValue
                    Dim upperPivotValueName As String

                    ' Nothing or empty pivot values are skipped, so they never become pivot names.
                    If Not String.IsNullOrEmpty(pivotValueName) Then

                        upperPivotValueName = pivotValueName.ToUpper()

                        ' Don't add the same pivot value no matter what case

                        If Not dictUniquePivotValues.ContainsKey(upperPivotValueName) Then

                            dictUniquePivotValues.Add(upperPivotValueName, pivotValueName)

                        End If

                    End If

                Next

            End If

        Next

        For Each pivotValueName As String In dictUniquePivotValues.Values

            Dim lstColumns As New List(Of String)

            dictPivotValuesWithColumns.Add(pivotValueName, lstColumns)

            ' Loop through the columns 
            For Each mfinancecol As ConfigMeasureColumn In measureTable.MeasureColumns

                ' Stays empty when the cross-tab has no column for this pivot value.
                Dim columnName As String = ""

                If (String.IsNullOrEmpty(mfinancecol.CrossTabName)) Then

                    columnName = mfinancecol.DataSourceColumn

                Else

                    ' Loop through the crosstab associated with the measure column 

                    Dim crossTab As ConfigCrossTab = Nothing

                    For Each ct As ConfigCrossTab In measureTable.DataSourceCrossTabs

                        ' Cross-tab names are matched ignoring case, and the first matching
                        ' cross-tab is used.
                        If (ct.Name.ToUpper() = mfinancecol.CrossTabName.ToUpper()) Then

                            crossTab = ct
                            Exit For

                        End If

                    Next

                    ' Loop through the columns of the crosstab to get the column for the given pivot value

                    For Each crosTabColumn As ConfigCrossTabColumn In crossTab.Columns

                        If (crosTabColumn.PivotValue.ToUpper() = pivotValueName.ToUpper()) Then

                            columnName = crosTabColumn.DataSourceColumn

                            Exit For

                        End If

                    Next

                End If

                lstColumns.Add(columnName)

            Next

        Next

        Return (dictPivotValuesWithColumns)

    End Function

    ''' <summary>
    ''' Locates columns in the same way as the measure loader. It then converts "int" cells in place
    ''' to Integer, where blank becomes 0, and "text" cells to String, where a numeric 12 read from
    ''' Excel becomes "12" and blank stays Nothing. Every data row is added, including rows that are
    ''' entirely blank.
    ''' </summary>
    Private Sub LoadDimensionTableFromExcel(ByVal workbook As Microsoft.Office.Interop.Excel.Workbook, ByVal tblconfig As ConfigDimensionTable)
        Dim lstDimColValues As New List(Of Object(,)) ' To hold the multiple column headers as an array.


        Dim objWS As Microsoft.Office.Interop.Excel.Worksheet
        Dim objMemDBTable As ITable
        Dim dbMaxardRows As Integer

        objMemDBTable = mobjReportDB.GetTable(tblconfig.Name)

        Dim blnRawDataSheet As Boolean = False
        objWS = workbook.Worksheets(tblconfig.DataSourceName)
        blnRawDataSheet = ExcelFunctionsWorkbookInfo.IsSheetRawDataSheet(objWS)

        Dim blnTableDataSheet As Boolean = ExcelFunctionsWorkbookInfo.IsSheetTableDataSheet(objWS)

        Dim objLO As Microsoft.Office.Interop.Excel.ListObject = Nothing

        If blnRawDataSheet Then
            dbMaxardRows = objWS.Range("RawData").Rows.Count
        Else
            objLO = ExcelFunctionsWorkbookInfo.GetSheetDataTable(objWS)
            dbMaxardRows = objLO.ListRows.Count + 1
        End If

        ' get the Dim Values
        For Each mdimcol In tblconfig.DimensionColumns

            If blnRawDataSheet Then
                Dim intIdx As Integer
                'deal with new approach and new format rawdata sheets
                intIdx = objWS.Range(mdimcol.DataSourceColumn).Column
                lstDimColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(1I, intIdx), objWS.Cells(dbMaxardRows, intIdx)).Value))
            Else
                'loop through the columns until we find the one with the matching name but we have to convert the columnname to upper before doing the test
                'for case independent matching
                For i As Integer = 1 To objLO.ListColumns.Count
                    Dim objLC As Microsoft.Office.Interop.Excel.ListColumn = objLO.ListColumns(i)
                    If Not String.IsNullOrEmpty(objLC.Name) Then
                        If objLC.Name.ToUpper() = mdimcol.DataSourceColumn.ToUpper() Then
                            Dim intIdx As Integer
                            intIdx = objLO.HeaderRowRange.Column + (i - 1)
                            lstDimColValues.Add(GetRangeValueAsArray(objWS.Range(objWS.Cells(objLO.HeaderRowRange.Row, intIdx), objWS.Cells(objLO.HeaderRowRange.Row + dbMaxardRows - 1I, intIdx)).Value))
                        End If
                    End If
                Next

            End If

            If mdimcol.DataType = "int" Then
                Dim redimarray As Object(,)
                redimarray = lstDimColValues.Item(lstDimColValues.Count - 1I)
                For intRedimCount As Integer = 2I To dbMaxardRows
                    redimarray(intRedimCount, 1I) = CType((redimarray(intRedimCount, 1I)), Integer)
                Next
            End If

            If mdimcol.DataType = "text" Then
                Dim redimarray As Object(,)
                redimarray = lstDimColValues.Item(lstDimColValues.Count - 1I)
                For intRedimCount As Integer = 2I To dbMaxardRows
                    redimarray(intRedimCount, 1I) = CType((redimarray(intRedimCount, 1I)), String)
                Next
            End If

        Next

        '-- START ADDING THE ROWS OF DATA ---\\
        Dim lstMemDBRow As New List(Of Object)

        For rowix As Integer = 2I To dbMaxardRows

            ' The same list is reused for every row; ToArray gives each AddRow call its own array,
            ' so clearing the list does not alter rows already added.
            lstMemDBRow.Clear()

            ' First all the Dimensions (All the Dimensions are considered a GROUPBY and "Dimension"s
            For Each dimarr As Object(,) In lstDimColValues
                lstMemDBRow.Add(dimarr(rowix, 1I))
            Next

            objMemDBTable.AddRow(lstMemDBRow.ToArray())

        Next

    End Sub

    ''' <summary>
    ''' Acts only when the domain is named FINANCIALS, ignoring case, and the object has a name, at
    ''' least one property and a load query. It recognises four object names: ACCOUNTS, COMPANIES,
    ''' SETTINGS and FISCALYEARDETAILS; any other name is ignored without error. For each recognised
    ''' name it runs the load query against ReportDB and fills the new objects by reflection,
    ''' mapping property Name to result column DataSourceName.
    ''' </summary>
    Private Sub LoadDomainObjectFromExcel(ByVal domainName As String, ByVal domainObject As ReportingDomainObjectConfig)
        If Not String.IsNullOrEmpty(domainName) AndAlso
            Not domainObject Is Nothing AndAlso Not String.IsNullOrEmpty(domainObject.Name) AndAlso
            Not domainObject.Properties Is Nothing AndAlso domainObject.Properties.Length <> 0 AndAlso
            Not domainObject.LoadQuery Is Nothing Then

            If domainName.ToUpper() = "FINANCIALS" Then

                If domainObject.Name.ToUpper() = "ACCOUNTS" Then
                    Dim lstAccounts As New List(Of Account)

                    ' The query reads the tables in ReportDB, which is why LoadDataFromExcel
                    ' processes domain objects only after all tables have been loaded.
                    Dim objResultSet = XMLSELECTQueryProcessor.Execute(domainObject.LoadQuery, Me.ReportDB, Nothing, Nothing)

                    For Each row In objResultSet.Rows
                        Dim acc = New Account

                        For Each prop In domainObject.Properties
                            ' For the ATTRIBUTES property, DataSourceName is a comma-separated
                            ' list of columns. Each column's value is stored as a string in
                            ' Attributes under the upper-cased column name, so "Region,Type"
                            ' yields the keys "REGION" and "TYPE".
                            If prop.Name.ToUpper() = "ATTRIBUTES" Then
                                For Each strColName As String In prop.DataSourceName.Split(New String() {","}, StringSplitOptions.None)
                                    acc.Attributes.Add(StringUtilities.SafeValToStringUpper(strColName), CStr(row.Values(Array.IndexOf(objResultSet.ColumnNames, strColName))))
                                Next
                            Else
                                ' GetProperty matches the property name exactly, so the configured
                                ' name must match the Account property's spelling and case. The
                                ' column value must also be assignable to that property's type.
                                Dim propinfo = GetType(Account).GetProperty(prop.Name)
                                propinfo.SetValue(acc, row.Values(Array.IndexOf(objResultSet.ColumnNames, prop.DataSourceName)), Nothing)
                            End If
                        Next
                        lstAccounts.Add(acc)
                    Next
                    ' A duplicate account key makes this call throw, and the exception reaches
                    ' LoadDataFromExcel's handler, which marks the whole load as failed.
                    LoadAccountsFromList(lstAccounts)
                End If

                If domainObject.Name.ToUpper() = "COMPANIES" Then
                    Dim lstCompanies As New List(Of Company)

                    Dim objResultSet = XMLSELECTQueryProcessor.Execute(domainObject.LoadQuery, Me.ReportDB, Nothing, Nothing)

                    For Each row In objResultSet.Rows
                        Dim objCompany = New Company
                        For Each prop In domainObject.Properties
                            Dim propinfo = GetType(Company).GetProperty(prop.Name)
                            propinfo.SetValue(objCompany, row.Values(Array.IndexOf(objResultSet.ColumnNames, prop.DataSourceName)), Nothing)
                        Next
                        lstCompanies.Add(objCompany)
                    Next
                    LoadCompaniesFromList(lstCompanies)
                End If
                If domainObject.Name.ToUpper() = "SETTINGS" Then
                    Dim lstSettings As New List(Of FinancialSettings)

                    Dim objResultSet = XMLSELECTQueryProcessor.Execute(domainObject.LoadQuery, Me.ReportDB, Nothing, Nothing)

                    For Each row In objResultSet.Rows
                        Dim setting = New FinancialSettings
                        For Each prop In domainObject.Properties
                            Dim propinfo = GetType(FinancialSettings).GetProperty(prop.Name)
                            propinfo.SetValue(setting, row.Values(Array.IndexOf(objResultSet.ColumnNames, prop.DataSourceName)), Nothing)
                        Next
                        lstSettings.Add(setting)
                    Next
                    LoadSettingsFromList(lstSettings)
                End If
                If domainObject.Name.ToUpper() = "FISCALYEARDETAILS" Then
                    Dim lstFiscalPeriods As New List(Of FiscalPeriod)

                    Dim objResultSet = XMLSELECTQueryProcessor.Execute(domainObject.LoadQuery, Me.ReportDB, Nothing, Nothing)

                    For Each row In objResultSet.Rows
                        Dim objFiscalPeriod = New FiscalPeriod
                        For Each prop In domainObject.Properties
                            Dim propinfo = GetType(FiscalPeriod).GetProperty(prop.Name)
                            propinfo.SetValue(objFiscalPeriod, row.Values(Array.IndexOf(objResultSet.ColumnNames, prop.DataSourceName)), Nothing)
                        Next
                        lstFiscalPeriods.Add(objFiscalPeriod)
                    Next
                    LoadFiscalPeriodsFromList(lstFiscalPeriods)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Loads everything in a fixed order: table definitions and workbook check once, fresh caches,
    ''' dimension tables, measure tables, then domain objects. Progress is the share of steps
    ''' finished before each step. With 2 dimension tables, 3 measure tables and 4 domain objects
    ''' there are 9 steps, and the fourth step reports 3/9*100, which is passed on as 33. If all
    ''' three lists are Nothing, no step runs, so nothing is divided by a zero step total.
    ''' </summary>
    Public Sub LoadDataFromExcel(ByVal objWB As Microsoft.Office.Interop.Excel.Workbook)

        ' A store that is loading, already loaded or marked failed returns without doing anything.
        ' Because nothing here clears LoadFailed, a failed store does not load again.
        If mblnLoading OrElse Loaded OrElse LoadFailed Then ' no need to run data load again as data is already loading.
            Return
        End If

        Try
            mblnLoading = True

            Dim loadOperationMaxSteps As Integer 'enables a more accurate reporting of the percentage of tables loaded aids user perception of preloader movement
            Dim loadOperationCurrentStep As Integer 'incremented at the end of each load operation 

            loadOperationMaxSteps = 0
            'define load operation/steps we are running, increment max counter to align with the tables and columns we will be needing to load

            If Not mblnMemDBSetupDone Then
                SetupMemDBFromDWDataModel()
                mblnMemDBSetupDone = True
                ' Validation runs after the tables are defined. If it throws, control goes to the
                ' catch below, which sets LoadFailed.
                AssertWorkbookValidForDataModel(objWB)
            End If
            ' Replacing the caches before loading means lookups made after the reload start empty.
            ' The account substring cache is not included here.
            mobjLinkAccountsCache = New GLLinkAccountsCache()
            mobjReportingTreeUnitAccountsCache = New ReportingTreeUnitAccountsCache()
            mobjGLLinkAndReportingTreeUnitAccountsCache = New GLLinkAndReportingTreeUnitAccountsCache()
            mobjDimensionalReportingTreeUnitMatchingRowsCache = New ReportingTreeDimensionalUnitMatchingRowsCache()
            mobjDimensionalRuleMatchingRowsCache = New DimensionalRuleMatchingRowsCache()

            If Not mobjRDAConfig.DataModel.DimensionTables Is Nothing Then
                loadOperationMaxSteps += mobjRDAConfig.DataModel.DimensionTables.Length
            End If
            If Not mobjRDAConfig.DataModel.MeasureTables Is Nothing Then
                loadOperationMaxSteps += mobjRDAConfig.DataModel.MeasureTables.Length
            End If
            If Not mobjRDAConfig.ReportingDomainModel Is Nothing AndAlso Not mobjRDAConfig.ReportingDomainModel.DomainObjects Is Nothing Then
                loadOperationMaxSteps += mobjRDAConfig.ReportingDomainModel.DomainObjects.Length
            End If


            RaiseEvent LoadStart()

            loadOperationCurrentStep = 0
            If Not mobjRDAConfig.DataModel.DimensionTables Is Nothing Then
                '' load each of the dimension tables into the In memory SQL db
                For Each tblconfig In mobjRDAConfig.DataModel.DimensionTables
                    ' Progress is reported before the table loads, so the percentage shows the
                    ' work already completed, not the work including this table.
                    RaiseEvent LoadProgress((loadOperationCurrentStep / loadOperationMaxSteps) * 100, tblconfig.Name)
                    LoadDimensionTableFromExcel(objWB, tblconfig)
                    loadOperationCurrentStep += 1
                Next
            End If
            If Not mobjRDAConfig.DataModel.MeasureTables Is Nothing Then
                For Each tblconfig In mobjRDAConfig.DataModel.MeasureTables
                    'FRC-215, FRC-617 DataSourceName
                    If tblconfig.DataSourceName Is Nothing Then
                        ' A measure table without DataSourceName is skipped but still counted as a
                        ' step, keeping the percentages in line with the step total. That table
                        ' simply stays empty.
                        loadOperationCurrentStep += 1
                        Continue For
                    End If
                    RaiseEvent LoadProgress((loadOperationCurrentStep / loadOperationMaxSteps) * 100, tblconfig.Name)
                    If (IsCrossTabMeasureTable(tblconfig)) Then
                        LoadMeasureTableFromExcelCrossTab(objWB, tblconfig)
                    Else
                        LoadMeasureTableFromExcel(objWB, tblconfig)
                    End If
                    loadOperationCurrentStep += 1
                Next
            End If
            If Not mobjRDAConfig.ReportingDomainModel Is Nothing AndAlso Not mobjRDAConfig.ReportingDomainModel.DomainObjects Is Nothing Then
                For Each domainobject In mobjRDAConfig.ReportingDomainModel.DomainObjects
                    RaiseEvent LoadProgress((loadOperationCurrentStep / loadOperationMaxSteps) * 100, domainobject.Name)
                    ' Domain objects read the tables loaded above through their queries, so this
                    ' loop has to come last.
                    LoadDomainObjectFromExcel(mobjRDAConfig.ReportingDomainModel.Name, domainobject)
                    loadOperationCurrentStep += 1
                Next
            End If

            ' 100 is reported at the end regardless of how many tables were skipped.
            RaiseEvent LoadProgress(100, "")

            ' Loaded is set before LoadComplete is raised, so handlers already see the store as
            ' loaded.
            Loaded = True
            RaiseEvent LoadComplete()

            Try
                Me.LaunchMemStoreDebugger()
            Catch ex As Exception
                'Ignore because the debugger is only for internal GL functions team debugging purposes
            End Try

        Catch ex As Exception
            ' Any failure marks the store as failed and records a message; out-of-memory failures
            ' get the fixed resource text. Loaded stays False and tables may be partly filled. A
            ' LoadError handler can swallow the exception through the ByRef flag; otherwise the
            ' bare Throw rethrows it with its original stack trace.
            mblnLoadFailed = True
            If TypeOf (ex) Is OutOfMemoryException Then
                mstrLoadFailedErrorMessage = StringResourceTable.GetStringByResourceID("ERR_FUNCTIONERROR_EXCEL_CELL_OUTOFMEMORY_MESSAGE", {""})
            Else
                mstrLoadFailedErrorMessage = ex.Message
            End If
            'if there are no LoadError event handlers we really do not want to unloadminimised let's bubble the exception 
            'if the UI has implemented an error event handler the exception will be non-bubbling, more information see UnloadMinimised comment
            Dim cancelExceptionBubble As Boolean = False
            RaiseEvent LoadError(ex, cancelExceptionBubble)
            If Not cancelExceptionBubble Then
                Throw
            End If
        Finally
            ' Runs on success, on a swallowed error and on a rethrown error alike, so a later call
            ' is never blocked by a stale loading flag.
            mblnLoading = False
        End Try
    End Sub

    Friend Sub ClearReportingTreesCache()

        ' Clears only the three caches tied to reporting tree units. The link-account and
        ' dimensional rule caches keep their contents.
        mobjGLLinkAndReportingTreeUnitAccountsCache.Clear()
        mobjReportingTreeUnitAccountsCache.Clear()
        mobjDimensionalReportingTreeUnitMatchingRowsCache.Clear()

    End Sub

    Friend Sub ClearAccountSubLenCache()
        mobjAccSubLenCache.Clear()
    End Sub

    ' This method gives some more opportunities to remove useful cache LRU content for a memory store that is no longer being used by currently displayed workbooks
    Friend Function FreeSomeCacheLRUMemory() As Boolean
        Dim lrumemoryfreed As Boolean = False

        ' VB's Or does not short-circuit, so ClearNonProtected runs on all five caches even after
        ' one returns True. The result is True if any of them freed something.
        lrumemoryfreed = lrumemoryfreed Or
            mobjLinkAccountsCache.ClearNonProtected() Or
            mobjGLLinkAndReportingTreeUnitAccountsCache.ClearNonProtected() Or
            mobjReportingTreeUnitAccountsCache.ClearNonProtected() Or
            mobjDimensionalReportingTreeUnitMatchingRowsCache.ClearNonProtected() Or
            mobjDimensionalRuleMatchingRowsCache.ClearNonProtected()

        Return lrumemoryfreed
    End Function

#Region "Drilldown exclusions"
    Private Sub ClearExclusions()
    End Sub

#End Region

#Region "Store initialisation"
    Public Sub Initialise()
    End Sub

#End Region
    ''' <summary>
    ''' Assigned in both constructors before the database is created, because the Database
    ''' constructor takes it and the warning handler reads its TotalPhysicalMemory.
    ''' </summary>
    Private WithEvents mobjExcelMemInfo As Diagnostics.ExcelMemInfo
    ''' <summary>
    ''' Picks one of three localized warnings: the 64-bit operating system message first, otherwise
    ''' one of two 32-bit messages chosen by comparing TotalPhysicalMemory with 2572. The chosen
    ''' message is passed on through LoadWarning.
    ''' </summary>
    Public Sub Database_AboveThresholdWarningEventHandler()
        If Environment.Is64BitOperatingSystem Then
            RaiseEvent LoadWarning(StringResourceTable.GetStringByResourceID("WARNING_LARGE_DATA_64BIT", {""}))
        ElseIf mobjExcelMemInfo.TotalPhysicalMemory >= 2572 Then
            RaiseEvent LoadWarning(StringResourceTable.GetStringByResourceID("WARNING_LARGE_DATA_32BIT_ABOVE3GB", {""}))
        Else
            RaiseEvent LoadWarning(StringResourceTable.GetStringByResourceID("WARNING_LARGE_DATA_32BIT_NOT_ABOVE3GB", {""}))
        End If
    End Sub
    ''' <summary>
    ''' Looks for a debugging-tools assembly in the add-in directory and does nothing when the file
    ''' is absent. When it exists, it creates the class through GetObject and calls Launch on it
    ''' late-bound, passing this store's database. Any failure is wrapped in a new exception holding
    ''' the full inner details, which LoadDataFromExcel catches and ignores.
    ''' </summary>
    Public Sub LaunchMemStoreDebugger()
        Dim oAcc As Object
        Try

            Dim applicationPath As String = My.Application.Info.DirectoryPath

            applicationPath = IOUtilities.WrapPath(applicationPath) & "Evdavia.NET.DebugTools.dll"

            If IO.File.Exists(applicationPath) Then
                oAcc = GetObject(applicationPath, " Evdavia.NET.DebugTools.Data", Nothing)
                oAcc.Launch(Me.mobjReportDB)
                If oAcc Is Nothing Then Throw New Exception("Evdavia.NET.DebugTools component not loaded")
            End If
        Catch ex As Exception
            Throw New Exception("Exception occurred instantiating Evdavia.NET.DebugTools:" & Environment.NewLine & Environment.NewLine & ex.ToString())
        Finally
            'Release the Com components
            oAcc = Nothing
        End Try
    End Sub

#Region "Get Object"
    ''' <summary>
    ''' A path containing a backslash is used as given; any other name is resolved against the
    ''' application directory. The assembly is loaded with Assembly.LoadFrom. With no arguments, the
    ''' class is created with a case-insensitive type name; with arguments, the match is
    ''' case-sensitive and the arguments go to the constructor. A missing file, a load failure or a
    ''' failed creation each throws a new exception carrying the inner message.
    ''' </summary>
    Public Function GetObject(ByVal Assembly As String, ByVal ClassID As String, Optional ByVal argstopass As Object() = Nothing) As Object
        Dim mobjAssembly As System.Reflection.Assembly
        Dim object_instance As Object
        Try
            Dim assemblyLocation As String
            If Assembly.Contains("\") Then
                assemblyLocation = Assembly

            Else
                'assemblies loaded externally from 
                assemblyLocation = My.Application.Info.DirectoryPath & "\" & Assembly
            End If
            If (System.IO.File.Exists(assemblyLocation)) Then
                Try
                    mobjAssembly = System.Reflection.Assembly.LoadFrom(assemblyLocation)
                Catch ap_Ex As Exception
                    Throw New Exception(String.Format("Could not load the assembly {0}. \n\l \n\l {1}", assemblyLocation, ap_Ex.Message))

                End Try
                Try
                    If argstopass Is Nothing Then
                        object_instance = mobjAssembly.CreateInstance(ClassID, True)
                    Else
                        object_instance = mobjAssembly.CreateInstance(ClassID, False, BindingFlags.CreateInstance, Nothing, argstopass, Nothing, Nothing)

                    End If
                    If (object_instance Is Nothing) Then
                        Throw New Exception(String.Format("Failed to get an instance of the Class {0} from {1}", ClassID, assemblyLocation))
                    End If
                    ' Jumps past the Else branch to the Ret label, where the result is assigned.
                    GoTo Ret
                Catch ap_ex As Exception
                    ' This catch also wraps the "Failed to get an instance" exception thrown just
                    ' above, so that message reaches callers nested inside this one.
                    Throw New Exception(String.Format("Coluld not load the Class {0} from the the assembly {1}. \n\l \n\l  {2}", ClassID, assemblyLocation, ap_ex.Message))

                End Try

            Else
                Throw New Exception(String.Format("The assembly {0} could not be found.", assemblyLocation))

            End If

Ret:
            mobjAssembly = Nothing
            If object_instance Is Nothing Then
                GetObject = Nothing
            Else
                GetObject = object_instance
            End If

        Catch ex As Exception
            'Log error
            Throw ex

        Finally
            'release reference to all items we have created in this scope
            mobjAssembly = Nothing
            ' Clearing the locals here does not affect the return value, which was already
            ' assigned to GetObject.
            object_instance = Nothing

        End Try
    End Function
#End Region


#Region "Get if the environment is online or not"
    ''' <summary>
    ''' Checks filesystem to see if new lmdb file is networked and available.
    ''' Built for checking online/offline state changes and dynamically adjusting the state of the system.
    ''' </summary>
    ''' <returns>If path to network file is available</returns>
    Public Function CanAccessNewPersistedPath() As Boolean
        ' Returns True only when a persisted path is configured, its directory is reachable and
        ' the file exists there. CheckPersistancePathAvailable turns its own failures into False,
        ' so only errors from the FileInfo check below reach ShowError.
        Dim dbFilePath As String = ""
        Try
            If CheckPersistancePathAvailable(dbFilePath) Then
                Return New System.IO.FileInfo(dbFilePath).Exists()
            End If
        Catch ex As Exception
            ThisAddIn.ShowError(New ErrorOccured("Cannot Connect", ex.Message))
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Signals the no-network case by throwing rather than returning False. The caller,
    ''' CheckPersistancePathAvailable, converts that exception into False.
    ''' </summary>
    Private Function CheckNetworkStatusIsActive() As Boolean
        If (Not NetworkInterface.GetIsNetworkAvailable()) Then
            Throw New Exception("No Network Available")
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Paths starting with "//" or "\\" always need the network. Local drive letters need it only
    ''' when DriveInfo reports a network drive. The root must then exist. The method returns True or
    ''' throws; it never returns False.
    ''' </summary>
    Private Function CheckIfDriveIsAvailableForGivenDirectory(ByVal directoryToCheck As System.IO.DirectoryInfo) As Boolean
        If Not (directoryToCheck.FullName.StartsWith("//") Or directoryToCheck.FullName.StartsWith("\\")) Then
            Dim drive = New System.IO.DriveInfo(directoryToCheck.Root.FullName)
            If drive.DriveType = System.IO.DriveType.Network Then
                CheckNetworkStatusIsActive()
            End If
        Else
            CheckNetworkStatusIsActive()
        End If
        If Not directoryToCheck.Root.Exists Then
            Throw New Exception("Given Drive does not exist on this Computer, Please Contact Administrator")
        Else : Return True
        End If
    End Function


    ''' <summary>
    ''' The path is returned ByRef so the caller can examine the file itself. An empty path, an
    ''' unreachable directory or any exception along the way yields False.
    ''' </summary>
    Private Function CheckPersistancePathAvailable(ByRef persistedDBPath As String) As Boolean
        Try
            persistedDBPath = GetPersistencePath()
            If String.IsNullOrEmpty(persistedDBPath) Then Return False
            Dim objLMDBFileInfo = New System.IO.FileInfo(persistedDBPath)
            Dim objLMDBFileDirectory = objLMDBFileInfo.Directory
            CheckIfDriveIsAvailableForGivenDirectory(objLMDBFileDirectory)
            ' An existing directory means success. Otherwise the exception thrown next is caught
            ' below and turned into False.
            If objLMDBFileDirectory.Exists Then Return True
            Throw New Exception("Directory Cannot be reached")
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a path only when the current workbook defines the name ENG_BI_REPOS_PATH, appending
    ''' "budget.lmdb" to the workbook's metadata path. Otherwise it returns "", which makes the
    ''' availability check return False.
    ''' </summary>
    Private Function GetPersistencePath() As String
        Dim defaultReposPath As String = ""
        If (ExcelUtilities.DoesNameExistInWorkbook("ENG_BI_REPOS_PATH", ThisAddIn.CurrentWorkbook)) Then
            Dim objBIWB As BIWorkbookInfo = New BIWorkbookInfo(ThisAddIn.CurrentWorkbook)
            defaultReposPath = IOUtilities.WrapPath(objBIWB.MetaDataPath) & "budget.lmdb"
        End If

        Return defaultReposPath
    End Function
#End Region

End Class
