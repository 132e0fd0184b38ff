''' <summary>
''' Exception carrying a caller-supplied message about an invalid group calculation.
''' </summary>
Public Class GroupCalculationInvalidException
    Inherits System.Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

End Class
