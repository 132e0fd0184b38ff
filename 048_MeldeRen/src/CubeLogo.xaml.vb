' Code-behind for a WPF user control that plays storyboards from its XAML resources. The HoverCube
' storyboard restarts itself whenever it completes, and a mouse press plays ToPurple.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Media3D
Imports System.Windows.Media.Animation
Imports System.ComponentModel

Partial Public Class CubeLogo
    Inherits UserControl
    Implements INotifyPropertyChanged

    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private gSBHoverCube As Storyboard

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        gSBHoverCube = FindResource("HoverCube")
        ' Restarting on Completed makes HoverCube repeat each time it finishes, once something
        ' starts it.
        AddHandler gSBHoverCube.Completed, AddressOf gSBHoverCube_Completed
    End Sub
    Private Sub CubeButton_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles Me.MouseDown
        Dim oSB As Storyboard = FindResource("ToPurple")
        ' A SpeedRatio of 2 plays ToPurple in half its authored duration.
        oSB.SpeedRatio = 2
        oSB.Begin(Me)
    End Sub

    Private Sub gSBHoverCube_Completed()
        gSBHoverCube.Begin(Me)
    End Sub

    Private Sub CubeButton_MouseEnter(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseEnter
    End Sub

    Private Sub CubeButton_MouseLeave(sender As Object, e As Input.MouseEventArgs) Handles Me.MouseLeave
    End Sub
End Class
