' An exception whose Message returns the text passed to its constructor instead of the base
' message.
Imports System.ComponentModel

Public Class UserError
    Inherits Exception
    Dim _message As String = ""
    Public Sub New(ByVal Message As String)
        _message = Message
    End Sub
    Public Overrides ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property
End Class
