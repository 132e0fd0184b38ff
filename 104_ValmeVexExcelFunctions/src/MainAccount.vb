''' <summary>
''' Holds the descriptive text of one main account as auto-implemented string properties with no
''' logic, each starting as Nothing until assigned.
''' </summary>
Friend Class MainAccount
    Public Sub New()

    End Sub

#Region "Properties"

    Public Property Company() As String
    Public Property MainAccountCode() As String
    Public Property Description() As String
    Public Property AccountCategoryDesc() As String
    Public Property AccountGroupDesc() As String
    Public Property AccountTypeDesc() As String
    Public Property CashFlowsType() As String

#End Region

End Class
