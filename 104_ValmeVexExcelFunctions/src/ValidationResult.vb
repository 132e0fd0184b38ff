''' <summary>
''' Carries a Status and a message describing an outcome; both setters are private, so after
''' construction only SetResult can change them.
''' </summary>
Public Class ValidationResult

    Private _status As Status
    Private _message As String

    Public Property Status As Status
        Get
            Return _status
        End Get
        Private Set(value As Status)
            _status = value
        End Set
    End Property

    Public Property Message As String
        Get
            Return _message
        End Get
        Private Set(value As String)
            _message = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Status.None with an empty message.
    ''' </summary>
    Public Sub New()
        Me.Status = Status.None
        Message = String.Empty
    End Sub

    Public Sub New(status As Status)
        Me.Status = status
        Message = String.Empty
    End Sub

    Public Sub New(_status As Status, _message As String)
        Me.Status = _status
        Message = _message
    End Sub
    ''' <summary>
    ''' Replaces both values together; leaving out the message resets it to empty rather than
    ''' keeping the previous text.
    ''' </summary>
    Public Sub SetResult(_status As Status, Optional _message As String = "")
        Me.Status = _status
        Message = _message
    End Sub

End Class
