''' <summary>
''' Holds one account's identifying strings and a per-account attribute dictionary; the constructor
''' sets Company to an empty string, while the other string properties start as Nothing.
''' </summary>
Public Class Account
    Public Property Company As String
    Public Property AccountTypeCode As String
    Public Property AccountKey As String
    Public Property AccountNumber As String
    Public Property AccountDescription As String
    Public ReadOnly Property Attributes As New Dictionary(Of String, String)

    Public Sub New()
        _Company = ""
    End Sub

End Class
