' Code-behind for the Block XAML element; creating it only loads the markup.
Public Partial Class Block

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
