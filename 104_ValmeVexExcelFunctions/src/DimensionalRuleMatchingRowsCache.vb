Imports System.Collections.Generic


''' <summary>
''' Caches the matching rows in the fact table for a particular dimensional rules subroutine. The subroutine is looked up using the final SQL from which it is generated. 
''' Different dimensional rules subroutines can generate the same final SQL leading to cache hits being encountered during lookups.
''' </summary>
''' <remarks></remarks>
Friend Class DimensionalRuleMatchingRowsCache

    Inherits FinancialCacheBase(Of String, List(Of Integer))

#Region "Constants"


#End Region

End Class
