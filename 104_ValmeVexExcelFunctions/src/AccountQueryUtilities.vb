Imports ValmeVex.Data.MemoryDB
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration

''' <summary>
''' Reads account rows from a memory database through the load query of the "ACCOUNTS" domain
''' object.
''' </summary>
Friend Class AccountQueryUtilities

    Private _memstore As MemStore
    Private _config As RDAConfiguration

#Region "Constructor"

    Public Sub New(memstore As MemStore, config As RDAConfiguration)
        _memstore = memstore
        _config = config
    End Sub

#End Region

#Region "SdfGetAccounts"


    ''' <summary>
    ''' Returns the first domain object named "ACCOUNTS", ignoring case. Returns Nothing when
    ''' the configuration, model or object list is missing, or when no object matches.
    ''' </summary>
    Private Function GetAccountsDataObjectConfig() As ReportingDomainObjectConfig
        Dim accountsDataObjectConfig As ReportingDomainObjectConfig = Nothing
        If _config IsNot Nothing AndAlso _config.ReportingDomainModel IsNot Nothing AndAlso _config.ReportingDomainModel.DomainObjects IsNot Nothing Then
            For Each domainObj In _config.ReportingDomainModel.DomainObjects
                If Not String.IsNullOrEmpty(domainObj.Name) AndAlso domainObj.Name.ToUpper() = "ACCOUNTS" Then
                    accountsDataObjectConfig = domainObj
                    Exit For
                End If
            Next
        End If
        Return accountsDataObjectConfig
    End Function

    ''' <summary>
    ''' Returns Nothing when the accounts configuration, its LoadQuery or its Properties is
    ''' missing, so callers must check the result.
    ''' </summary>
    Public Function GetAccountDetails(reportDB As Database, accountKeysForWhichToGetData As List(Of UniqueAccountId)) As Global.ValmeVex.Data.MemoryDB.IResultSet
        Dim resultSet As Global.ValmeVex.Data.MemoryDB.IResultSet = Nothing

        Dim accountsDataObjectConfig As ReportingDomainObjectConfig = GetAccountsDataObjectConfig()

        If accountsDataObjectConfig IsNot Nothing AndAlso _
            accountsDataObjectConfig.LoadQuery IsNot Nothing AndAlso _
            accountsDataObjectConfig.Properties IsNot Nothing Then

            Dim companyColName As String = "", accountKeyColName As String = "", accountNumberColName As String = ""
            Dim allColNames As New List(Of String)

            'Create company, accountKey and accountnumber predicates and column names for the select statement
            Dim companyValuesPredicate As New List(Of String)
            Dim accountKeyValuesPredicate As New List(Of String)
            Dim accountNumberValuesPredicate As New List(Of String)

            'Loop through uniqueAccountIDs passed in and collect the Company and accountKeys in their own list
            For Each uniqueAcctId In accountKeysForWhichToGetData
                ' The Contains checks keep each value once, in order of first appearance, so
                ' the IN lists hold no duplicates.
                If Not companyValuesPredicate.Contains(uniqueAcctId.Company) Then
                    companyValuesPredicate.Add(uniqueAcctId.Company)
                End If
                If Not accountKeyValuesPredicate.Contains(uniqueAcctId.AccountKey) Then
                    accountKeyValuesPredicate.Add(uniqueAcctId.AccountKey)
                End If
                If Not accountNumberValuesPredicate.Contains(uniqueAcctId.AccountNumber) Then
                    accountNumberValuesPredicate.Add(uniqueAcctId.AccountNumber)
                End If
            Next

            'Loop through account properties=configColumns to build out a list of account columns needed. 
            For Each domainObjProperty In accountsDataObjectConfig.Properties
                ' Every property must have a non-Nothing Name, or ToUpper throws.
                ' DataSourceName holds a SELECT alias at this point.
                Dim domainObjectProperty As String = domainObjProperty.Name.ToUpper()
                Select Case domainObjectProperty
                    Case "COMPANY"
                        companyColName = domainObjProperty.DataSourceName
                    Case "ACCOUNTKEY"
                        accountKeyColName = domainObjProperty.DataSourceName
                    Case "ACCOUNTNUMBER"
                        accountNumberColName = domainObjProperty.DataSourceName
                End Select
            Next

            'Loop through accounts select clause columns (by that i mean the actual database/sql columns) so that we can eventually build out 
            'an ISDK select statement off the select query of the accounts dataobject
            For Each configSelectColumn In accountsDataObjectConfig.LoadQuery.SELECTColumns
                allColNames.Add(configSelectColumn.Name)
                ' This maps the alias to the underlying column, because the query runs against
                ' the table itself. For example, alias "Co" on column "CMP" makes
                ' companyColName "CMP". The match is case-sensitive, and a name with no
                ' matching alias is left unchanged.
                If configSelectColumn.AliasName = companyColName Then companyColName = configSelectColumn.Name
                If configSelectColumn.AliasName = accountKeyColName Then accountKeyColName = configSelectColumn.Name
                If configSelectColumn.AliasName = accountNumberColName Then accountNumberColName = configSelectColumn.Name
            Next

            Dim accountsTable As String = accountsDataObjectConfig.LoadQuery.FROM.TableName

            ' Company and account key are filtered as two separate IN lists. A row passes when
            ' its company is in one set and its key is in the other, so the rows whose pair was
            ' not requested are then removed, ignoring case as the IN lists do. DISTINCT drops
            ' repeated rows.
            resultSet = reportDB.SELECT.DISTINCT.COLUMNS(allColNames.ToArray()).FROM(accountsTable).
                                WHERE.COLUMN(companyColName).IN(companyValuesPredicate.ToArray()).
                                        AND.COLUMN(accountKeyColName).IN(accountKeyValuesPredicate.ToArray()).Execute()
            Dim companyIndex As Integer = allColNames.IndexOf(companyColName), accountKeyIndex As Integer = allColNames.IndexOf(accountKeyColName)
            resultSet.Rows.RemoveAll(Function(row) Not accountKeysForWhichToGetData.Exists(Function(id) _
                String.Compare(Convert.ToString(row.Values(companyIndex)), If(id.Company, ""), True) = 0 AndAlso _
                String.Compare(Convert.ToString(row.Values(accountKeyIndex)), If(id.AccountKey, ""), True) = 0))
        End If

        Return resultSet
    End Function

#End Region

End Class
