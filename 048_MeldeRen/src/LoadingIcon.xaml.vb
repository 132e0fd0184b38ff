''' <summary>
''' Control whose only code initialises its XAML-defined components.
''' </summary>
Public Class LoadingIcon

    Sub New()
        InitializeComponent()
    End Sub

End Class 
