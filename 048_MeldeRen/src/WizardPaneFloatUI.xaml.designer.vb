Partial Public Class WizardPaneFloatUI

    Friend WithEvents btnOK As Global.System.Windows.Controls.Button

    Friend WithEvents textBlock As Global.System.Windows.Controls.TextBlock

    Friend WithEvents imageDynamic As Global.System.Windows.Controls.Image

    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Loads the view's markup, as the XAML compiler writes it for a view.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/MeldeRen;component/wizardpanefloatui.xaml", System.UriKind.Relative))
    End Sub

End Class
