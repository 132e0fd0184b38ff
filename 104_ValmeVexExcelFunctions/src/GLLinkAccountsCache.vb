Imports System.Collections.Generic

''' <summary>
''' Caches fetched GLLink Accounts. This cache stores the GLLink accounts
''' </summary>
''' <remarks></remarks>
Friend Class GLLinkAccountsCache

    Inherits FinancialCacheBase(Of String, Dictionary(Of String, Account))

#Region "Constants"


#End Region

End Class
