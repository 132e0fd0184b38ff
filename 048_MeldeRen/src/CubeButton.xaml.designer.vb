Partial Public Class CubeButton

    '''<summary>
    '''ellipseGlow control.
    '''</summary>
    Friend WithEvents ellipseGlow As Global.System.Windows.Shapes.Ellipse

    '''<summary>
    '''perspectiveCamera control.
    '''</summary>
    Friend WithEvents perspectiveCamera As Global.System.Windows.Media.Media3D.PerspectiveCamera

    '''<summary>
    '''modelVisual3D control.
    '''</summary>
    Friend WithEvents modelVisual3D As Global.System.Windows.Media.Media3D.ModelVisual3D

    '''<summary>
    '''plane1 control.
    '''</summary>
    Friend WithEvents plane1 As Global.System.Windows.Media.Media3D.Viewport2DVisual3D

    '''<summary>
    '''border1 control.
    '''</summary>
    Friend WithEvents border1 As Global.System.Windows.Controls.Border

    '''<summary>
    '''contentPresenter1 control.
    '''</summary>
    Friend WithEvents contentPresenter1 As Global.System.Windows.Controls.ContentPresenter

    '''<summary>
    '''plane2 control.
    '''</summary>
    Friend WithEvents plane2 As Global.System.Windows.Media.Media3D.Viewport2DVisual3D

    '''<summary>
    '''border2 control.
    '''</summary>
    Friend WithEvents border2 As Global.System.Windows.Controls.Border

    '''<summary>
    '''contentPresenter2 control.
    '''</summary>
    Friend WithEvents contentPresenter2 As Global.System.Windows.Controls.ContentPresenter

    '''<summary>
    '''plane3 control.
    '''</summary>
    Friend WithEvents plane3 As Global.System.Windows.Media.Media3D.Viewport2DVisual3D

    '''<summary>
    '''border3 control.
    '''</summary>
    Friend WithEvents border3 As Global.System.Windows.Controls.Border

    '''<summary>
    '''contentPresenter3 control.
    '''</summary>
    Friend WithEvents contentPresenter3 As Global.System.Windows.Controls.ContentPresenter

    '''<summary>
    '''plane4 control.
    '''</summary>
    Friend WithEvents plane4 As Global.System.Windows.Media.Media3D.Viewport2DVisual3D

    '''<summary>
    '''border4 control.
    '''</summary>
    Friend WithEvents border4 As Global.System.Windows.Controls.Border

    '''<summary>
    '''contentPresenter4 control.
    '''</summary>
    Friend WithEvents contentPresenter4 As Global.System.Windows.Controls.ContentPresenter

    '''<summary>
    '''plane5 control.
    '''</summary>
    Friend WithEvents plane5 As Global.System.Windows.Media.Media3D.Viewport2DVisual3D

    '''<summary>
    '''border5 control.
    '''</summary>
    Friend WithEvents border5 As Global.System.Windows.Controls.Border

    '''<summary>
    '''contentPresenter5 control.
    '''</summary>
    Friend WithEvents contentPresenter5 As Global.System.Windows.Controls.ContentPresenter

    '''<summary>
    '''plane6 control.
    '''</summary>
    Friend WithEvents plane6 As Global.System.Windows.Media.Media3D.Viewport2DVisual3D

    '''<summary>
    '''border6 control.
    '''</summary>
    Friend WithEvents border6 As Global.System.Windows.Controls.Border

    '''<summary>
    '''contentPresenter6 control.
    '''</summary>
    Friend WithEvents contentPresenter6 As Global.System.Windows.Controls.ContentPresenter

    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Loads the view's markup, as the XAML compiler writes it for a view.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/MeldeRen;component/cubebutton.xaml", System.UriKind.Relative))
    End Sub

End Class
