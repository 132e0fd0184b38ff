Imports System.Collections.Generic


''' <summary>
''' Caches fetched Accounts. This cache stores the Accounts under the variant field name that were fetched
''' from the underlying data source. The variant field name was extracted from the AccountSourceItems argument passed
''' to methods like GetGLLinkedAccounts
''' </summary>
''' <remarks></remarks>
Friend Class AccountsSubstringCache

    Inherits FinancialCacheBase(Of Integer, Dictionary(Of String, List(Of Account)))

#Region "Constants"


#End Region

End Class
