' Works out, for each worksheet in a list, which of the supplied accounts were not used by that
' sheet's formulas during a forced recalculation. Start hands off to a new thread running Begin.
' Begin switches Excel to manual calculation, recalculates one sheet with formula-account caching
' on, and queues SheetCalculationComplete as an Excel macro. That step compares the cached
' accounts with all accounts, restores the calculation mode and records the result. It then queues
' either the next sheet or Complete, which passes every collected result to the completion
' callback. Sheets are processed strictly one after another, tracked by _nextIndex.
Imports System.Threading
Imports ExcelDna.Integration
Imports Microsoft.Office.Interop.Excel

Class MissingAccountsFetcher
    'Simulate the full sheet calculate to obtain the missing accounts for each sheet
    Private _missingInfos As New List(Of MissingAccountsInfo)
    Private _determineMissingAccountsForWorksheets As List(Of Worksheet)
    Private _onCompleteCallback As Action(Of List(Of MissingAccountsInfo))
    Private _onSheetFetchCompleteCallback As Action(Of MissingAccountsInfo)
    ''' <summary>
    ''' Captured again in Begin for each sheet and restored in SheetCalculationComplete, so the
    ''' user's mode is put back between sheets.
    ''' </summary>
    Private _originalCalculationState As XlCalculation
    ''' <summary>
    ''' Index of the sheet in progress, read both on the Begin thread and in the queued macros.
    ''' </summary>
    Private _nextIndex As Integer
    Private _allAccounts As List(Of Account)

    Public Sub New(allAccounts As List(Of Account), determineMissingAccountsForWorksheets As List(Of Worksheet), onSheetFetchCompleteCallback As Action(Of MissingAccountsInfo), onCompleteCallback As Action(Of List(Of MissingAccountsInfo)))
        _allAccounts = allAccounts
        _determineMissingAccountsForWorksheets = determineMissingAccountsForWorksheets
        _onSheetFetchCompleteCallback = onSheetFetchCompleteCallback
        _onCompleteCallback = onCompleteCallback
    End Sub

    ''' <summary>
    ''' Clearing GLRuleEngineInvoked first means that afterwards the flag reflects only this sheet's
    ''' calculation.
    ''' </summary>
    Private Sub StartSheetRecalculate(sheetToCalculate As Worksheet)
        'Do a complete calculate of the tab to determine missing accounts
        FinancialReportingBase.GLRuleEngineInvoked = False
        FinancialReportingBase.CacheFormulaAccountsMode = True
        sheetToCalculate.Application.Calculation = XlCalculation.xlCalculationManual
        ' Turning EnableCalculation off and on makes Excel treat the sheet's formulas as needing
        ' recalculation, so Calculate evaluates them all rather than only changed cells. A sheet
        ' with calculation disabled is skipped and its flag stays False, which gives it an empty
        ' missing list.
        If sheetToCalculate.EnableCalculation Then
            sheetToCalculate.EnableCalculation = False
            sheetToCalculate.EnableCalculation = True
            sheetToCalculate.Calculate()
        End If
    End Sub

    Private Sub Begin()
        _originalCalculationState = _determineMissingAccountsForWorksheets.First.Application.Calculation
        StartSheetRecalculate(_determineMissingAccountsForWorksheets(_nextIndex))
        ' The completion step is queued to run as an Excel macro on Excel's main thread, rather
        ' than running on this background thread.
        ExcelAsyncUtil.QueueAsMacro(Sub() SheetCalculationComplete())
    End Sub

    Private Sub Complete()
        _onCompleteCallback(_missingInfos)
    End Sub

    ''' <summary>
    ''' Builds a set of composite keys from the cached formula accounts, then returns every supplied
    ''' account whose key is not in that set. A key is AccountKey, AccountNumber and Company joined
    ''' by "&lt;-&gt;", with Nothing taken as empty and the result upper-cased. For example, key
    ''' "a1", number Nothing and company "x" give "A1&lt;-&gt;&lt;-&gt;X", so matching ignores case.
    ''' </summary>
    Private Function GetMissingAccounts() As List(Of Account)
        If Not FinancialReportingBase.GLRuleEngineInvoked Then
            'Rules that do not use the GL (ie only use MAPPING) do not set the missing accounts form formulas in cache
            ' Since we therefore cannot determine if there are any missing accounts we treat this as "Not Determined"
            Return New List(Of Account)
        End If

        Dim missingAccounts As List(Of Account) = New List(Of Account)()

        Dim accountsForFormulas = FinancialReportingBase.GetCachedAccountsForFomulas()
        Dim hashSets As HashSet(Of String) = New HashSet(Of String)()
        For Each accountForFormula In accountsForFormulas
            Dim compositeKeyA = String.Join("<->",
                                            If(accountForFormula.AccountKey Is Nothing, "", accountForFormula.AccountKey),
                                            If(accountForFormula.AccountNumber Is Nothing, "", accountForFormula.AccountNumber),
                                            If(accountForFormula.Company Is Nothing, "", accountForFormula.Company))
            If (Not String.IsNullOrEmpty(compositeKeyA)) Then
                compositeKeyA = compositeKeyA.ToUpper()
                If Not hashSets.Contains(compositeKeyA) Then
                    hashSets.Add(compositeKeyA)
                End If
            End If
        Next

        ' Order follows _allAccounts, and duplicate accounts there are each reported if their key
        ' is absent.
        For Each account In _allAccounts
            Dim compositeKey = String.Join("<->",
                                           If(account.AccountKey Is Nothing, "", account.AccountKey),
                                           If(account.AccountNumber Is Nothing, "", account.AccountNumber),
                                           If(account.Company Is Nothing, "", account.Company))
            If (Not String.IsNullOrEmpty(compositeKey)) Then
                compositeKey = compositeKey.ToUpper()

                If Not hashSets.Contains(compositeKey) Then
                    missingAccounts.Add(account)
                End If
            End If
        Next
        Return missingAccounts
    End Function

    Private Sub SheetCalculationComplete()
        ' The sheet name is read before _nextIndex is incremented below, so it names the sheet
        ' that was just calculated.
        Dim missingAccountInfo As New MissingAccountsInfo(_determineMissingAccountsForWorksheets(_nextIndex).Name,
                                                          FinancialReportingBase.GLRuleEngineInvoked,
                                                          GetMissingAccounts())
        FinancialReportingBase.CacheFormulaAccountsMode = False
        _determineMissingAccountsForWorksheets.First.Application.Calculation = _originalCalculationState
        _missingInfos.Add(missingAccountInfo)
        _nextIndex += 1
        ' With three sheets, finishing the third raises _nextIndex to 3, which is above 2, so
        ' Complete is queued instead of another sheet.
        If _nextIndex > _determineMissingAccountsForWorksheets.Count - 1 Then
            ExcelAsyncUtil.QueueAsMacro(Sub() Complete())
        Else
            ExcelAsyncUtil.QueueAsMacro(Sub() StartCheckMissingAccountsInSheet())
        End If
    End Sub

    ''' <summary>
    ''' Each sheet starts on a fresh thread running Begin, so this returns at once and the Excel
    ''' calls in Begin run off the caller's thread.
    ''' </summary>
    Private Sub StartCheckMissingAccountsInSheet()
        Dim t As System.Threading.Thread
        Dim ts As System.Threading.ThreadStart
        ts = New ThreadStart(AddressOf Begin)
        t = New System.Threading.Thread(ts)
        t.Start()
    End Sub

    ''' <summary>
    ''' Throws for a null or empty list. Otherwise it returns before any sheet is processed, and the
    ''' results arrive only through the callbacks.
    ''' </summary>
    Public Sub Start()
        _nextIndex = 0

        If _determineMissingAccountsForWorksheets Is Nothing OrElse _determineMissingAccountsForWorksheets.Count = 0 Then
            Throw New Exception("Expected at least one worksheet to check for missing accounts")
        End If
        StartCheckMissingAccountsInSheet()
    End Sub
End Class
