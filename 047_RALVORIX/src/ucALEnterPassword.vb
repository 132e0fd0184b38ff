''' <summary>
''' Caption and a text box whose characters are masked.
''' </summary>
Public Class ucALEnterPassword
    Inherits ucALEnterText

    Public Sub New()
        MyBase.New()
        TextBox1.UseSystemPasswordChar = True
    End Sub
    Public Sub New(ByVal Caption As String)
        MyBase.New(Caption)
        TextBox1.UseSystemPasswordChar = True
    End Sub
    Public Sub New(ByVal Caption As String, ByVal Value As String)
        MyBase.New(Caption, Value)
        TextBox1.UseSystemPasswordChar = True
    End Sub
End Class
