''' <summary>
''' Caption and a text box to type into. There is nothing to pick from, so the browse button is
''' hidden.
''' </summary>
Public Class ucALEnterText
    Inherits ucInheritableSelectControl

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Caption As String)
        MyBase.New(Caption)
    End Sub
    Public Sub New(ByVal Caption As String, ByVal Value As String)
        MyBase.New(Caption, Value)
    End Sub

    Public Overrides Sub SelectData()
    End Sub

    Protected Overrides ReadOnly Property Selectable() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
