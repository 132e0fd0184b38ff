''' <summary>
''' Declares two empty attribute classes that act only as markers and carry no data.
''' </summary>
Public Class CanDrillDownToBalanceAttribute
    Inherits Attribute
End Class

Public Class CanDrillDownToTransactionsAttribute
    Inherits Attribute
End Class
