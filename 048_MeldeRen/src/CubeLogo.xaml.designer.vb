Partial Public Class CubeLogo

    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Loads the view's markup, as the XAML compiler writes it for a view.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/MeldeRen;component/cubelogo.xaml", System.UriKind.Relative))
    End Sub

End Class
