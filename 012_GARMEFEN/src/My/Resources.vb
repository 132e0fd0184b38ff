Namespace My.Resources

    ''' <summary>
    ''' The balance-check queries of ALWorkingSetBalanceChecks: %1 is the value column summed over
    ''' the general ledger, all accounts for the trial balance, the balance-sheet accounts for the
    ''' balance sheet. Each nets to zero when the books balance.
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property BalanceCheckTB_SQL As String = "SELECT SUM(general_ledger_fact.%1) FROM general_ledger_fact"
        Friend ReadOnly Property BalanceCheckBS_SQL As String = "SELECT SUM(general_ledger_fact.%1) FROM general_ledger_fact INNER JOIN account_dim ON general_ledger_fact.account_code = account_dim.account_code WHERE account_dim.account_type = 'BS'"
    End Module
End Namespace
