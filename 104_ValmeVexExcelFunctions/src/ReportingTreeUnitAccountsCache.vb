Imports System.Collections.Generic

''' <summary>
''' Caches basic account information from the datasource. This information must then be sorted and processed before it can be used
''' We hash the basic account information by the ReportingTreeUnitKey so that we have it available for later use.
''' </summary>
''' <remarks></remarks>
Friend Class ReportingTreeUnitAccountsCache

    Inherits FinancialCacheBase(Of String, Dictionary(Of String, Account))

#Region "Constants"


#End Region

End Class
