Imports System.Collections.Generic


''' <summary>
''' Caches the matching rows in the fact table for a particular dimensional rules element. The element is uniquely identified by the dimensional membership.
''' Different dimensional rules subroutines can generate the same final SQL leading to cache hits being encountered during lookups.
''' </summary>
''' <remarks></remarks>
Friend Class ReportingTreeDimensionalUnitMatchingRowsCache

    Inherits FinancialCacheBase(Of String, List(Of Integer))

#Region "Constants"


#End Region

End Class
