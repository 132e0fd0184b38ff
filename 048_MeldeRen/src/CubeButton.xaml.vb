' Shows a cube-shaped button with front and side text, and tracks its look as a string in
' contentPresenter2.Tag with three values: empty (at rest), "SPUN" (hovered) and "CLICKED"
' (toggled on). Mouse enter and mouse leave play the ToPurple and ToFrontQuick storyboards to move
' between rest and hovered. Each mouse down switches the clicked state on or off. While the button
' is clicked, the Completed handler restarts HoverCube so that it repeats.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Controls
Imports System.Windows.Input


Public Class CubeButton
    Inherits System.Windows.Controls.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    Private gStrContentFront As String
    Private gStrContentSide As String
    Private gSBHoverCube As Storyboard

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property ContentFront As String
        Get
            Return gStrContentFront
        End Get
        Set(value As String)
            ' The setter writes the value straight into contentPresenter2, so the face updates at
            ' once without binding.
            gStrContentFront = value
            contentPresenter2.Content = value
        End Set
    End Property

    Public Property ContentSide As String
        Get
            Return gStrContentSide
        End Get
        Set(value As String)
            gStrContentSide = value
            contentPresenter5.Content = value
        End Set
    End Property

  
    Public Sub New()
        Me.InitializeComponent()
        ContentFront = ""
        ContentSide = ""
        ' This has to run after InitializeComponent, because the XAML resources only exist from
        ' then on. The Completed hook is attached once here and drives the repeat in
        ' gSBHoverCube_Completed.
        gSBHoverCube = Me.FindResource("HoverCube")
        AddHandler gSBHoverCube.Completed, AddressOf gSBHoverCube_Completed

        Return

    End Sub

    Private Sub CubeButton_MouseDown(sender As Object, e As MouseButtonEventArgs) _
         Handles MyBase.MouseDown
        ' A second click turns the toggle off and returns the faces to the normal brush.
        If contentPresenter2.Tag = "CLICKED" Then

            border1.Background = Me.Resources("CubeFaceBackground")
            border2.Background = Me.Resources("CubeFaceBackground")
            border3.Background = Me.Resources("CubeFaceBackground")
            border4.Background = Me.Resources("CubeFaceBackground")
            border5.Background = Me.Resources("CubeFaceBackground")
            border6.Background = Me.Resources("CubeFaceBackground")


            ellipseGlow.Visibility = Visibility.Hidden

            Dim bc As New BrushConverter
            Dim grayBrush As Brush = bc.ConvertFrom("#FF292929")
            MyBase.Foreground = grayBrush

            ' The state becomes "SPUN" and not empty, so the next MouseLeave still plays
            ' ToFrontQuick and turns the cube back to its front.
            contentPresenter2.Tag = "SPUN"
            Return
        Else
            border1.Background = Me.Resources("CubeFaceBackgroundBlue")
            border2.Background = Me.Resources("CubeFaceBackgroundBlue")
            border3.Background = Me.Resources("CubeFaceBackgroundBlue")
            border4.Background = Me.Resources("CubeFaceBackgroundBlue")
            border5.Background = Me.Resources("CubeFaceBackgroundBlue")
            border6.Background = Me.Resources("CubeFaceBackgroundBlue")


            ellipseGlow.Visibility = Visibility.Visible


            ' Passing Me lets the storyboard resolve its target names inside this control.
            gSBHoverCube.Begin(Me)

            Me.Foreground = Brushes.WhiteSmoke
            contentPresenter2.Tag = "CLICKED"

            Return
        End If

    End Sub

    ''' <summary>
    ''' HoverCube restarts only while the state is "CLICKED". After an unclick, the current run
    ''' finishes and the animation stops.
    ''' </summary>
    Private Sub gSBHoverCube_Completed()

        If contentPresenter2.Tag = "CLICKED" Then
            gSBHoverCube.Begin(Me)

        End If

    End Sub

    Private Sub CubeButton_MouseEnter(sender As Object, e As MouseEventArgs) _
          Handles MyBase.MouseEnter
        ' While the button is clicked, hovering leaves the cube where it is.
        If Not contentPresenter2.Tag = "CLICKED" Then
            Dim SBToPurple As Storyboard = Me.FindResource("ToPurple")
            SBToPurple.SpeedRatio = 2
            SBToPurple.Begin(Me)
            contentPresenter2.Tag = "SPUN"
        End If
    End Sub

    Private Sub CubeButton_MouseLeave(sender As Object, e As MouseEventArgs) _
            Handles MyBase.MouseLeave
        ' Only a hovered cube turns back, so a clicked cube keeps its position when the pointer
        ' leaves.
        If contentPresenter2.Tag = "SPUN" Then
            Dim SBToFrontQuick As Storyboard = Me.FindResource("ToFrontQuick")
            SBToFrontQuick.SpeedRatio = 1.5
            SBToFrontQuick.Begin(Me)
            contentPresenter2.Tag = ""
        End If
    End Sub

End Class
