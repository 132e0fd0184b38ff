Imports System.Collections.Generic

''' <summary>
''' Caches fetched GLLink accounts for reporting tree units. This cache stores the dimensional makeup of the different GL Link accounts
''' so that if a given GL Link account is in Two or more different Reporting Tree units, the dimensional makeup of the Account must be
''' Applied to the Account for the particular unit.
''' </summary>
''' <remarks></remarks>
Friend Class GLLinkAndReportingTreeUnitAccountsCache

    Inherits FinancialCacheBase(Of String, Dictionary(Of String, Account))

#Region "Constants"


#End Region

End Class
