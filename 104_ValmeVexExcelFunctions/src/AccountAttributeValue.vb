''' <summary>
''' Class holds the Account attribute value as a linked set between the Company and Code. This represents a distinctive Account Attribute Value
''' </summary>
Friend Class AccountAttributeValue

    ''' <summary>
    ''' Both properties start as Nothing, so callers must set Company and Value after
    ''' construction.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Company property for this instance
    ''' </summary>
    Public Property Company As String

    ''' <summary>
    ''' Attribute value code property for this instance
    ''' </summary>
    Public Property Value As String

End Class
