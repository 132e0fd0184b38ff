''' <summary>
''' Result for one worksheet: its name, whether the GL rule engine ran during its recalculation, and
''' the accounts judged missing. The list passed in is kept by reference, so the caller's list and
''' MissingAccounts are the same object. An empty list together with GLRuleEngineInvoked False means
''' the result was not determined.
''' </summary>
Class MissingAccountsInfo
    Private _worksheetName As String
    Private _invokedGLRuleEngine As Boolean
    Private _missingAccounts As New List(Of Account)

    Sub New(worksheetName As String, invokedGLRuleEngine As Boolean, missingAccounts As List(Of Account))
        _worksheetName = worksheetName
        _invokedGLRuleEngine = invokedGLRuleEngine
        _missingAccounts = missingAccounts
    End Sub

    ReadOnly Property WorksheetName As String
        Get
            Return _worksheetName
        End Get
    End Property

    ReadOnly Property GLRuleEngineInvoked As Boolean
        Get
            Return _invokedGLRuleEngine
        End Get
    End Property

    ReadOnly Property MissingAccounts As List(Of Account)
        Get
            Return _missingAccounts
        End Get
    End Property
End Class
