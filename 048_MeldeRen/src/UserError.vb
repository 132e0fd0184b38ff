''' <summary>
''' Message returns the text passed to the constructor rather than the base Exception message.
''' </summary>
Public Class UserError : Inherits Exception
    Private _message As String = ""
    Public Sub New(ByVal Message As String)
        _message = Message
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return _message
        End Get
    End Property
End Class
