''' <summary>
''' Holds only a parameterless constructor that calls the base constructor.
''' </summary>
Public Class PLRepIn

    Public Sub New()
        MyBase.New()
    End Sub

End Class
