''' <summary>
''' Provides MakeSale, which takes a 64-bit customer ID and constructs a new sale object.
''' </summary>
Public Class CSAASSalesManager

    Public Function MakeSale(customerID As Int64) As CSAASSale
        Dim objNewSale As New CSAASSale

    End Function

End Class
