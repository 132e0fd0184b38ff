' The range selector control's type: which kind of range a selection is taken as.
Public Class CRangeSelector
    Public Enum eRangeSelectType
        eBlock = 1
        eColumn = 2
        eRow = 3
        eCell = 4
        eMultipleColumns = 5
    End Enum
End Class
