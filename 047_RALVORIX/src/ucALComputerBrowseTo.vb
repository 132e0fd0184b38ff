''' <summary>
''' Select control whose button opens the shell's network-computer browser and puts the chosen
''' computer's name into the inherited text box; the constructors only forward caption and value.
''' </summary>
Public Class ucALComputerBrowseTo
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
        MyBase.TextBox1.Text = UserSelectMachine(0)
    End Sub

    Protected Overrides ReadOnly Property Selectable() As Boolean
        Get
            Return True
        End Get
    End Property
End Class
