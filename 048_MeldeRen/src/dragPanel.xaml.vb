' A WPF user control that shows a clickable panel, holding text, a raw string payload and two
' brushes as dependency properties so XAML can bind to them. Setting PanelSelected stores the flag
' and restyles the control at once. MetroMode is read only when the control loads, where it
' squares off the corners of rectFill.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class dragPanel
    Inherits UserControl

    Private _PanelSelected As Boolean

    ''' <summary>
    ''' The wrappers below only call GetValue and SetValue, so values set through bindings or styles
    ''' reach the same storage.
    ''' </summary>
    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(dragPanel))
    Public Shared ReadOnly RawDataProperty As DependencyProperty = DependencyProperty.Register("RawData", GetType(String), GetType(dragPanel))
    Public Shared ReadOnly TextColorProperty As DependencyProperty = DependencyProperty.Register("TextColor", GetType(System.Windows.Media.Brush), GetType(dragPanel))
    Public Shared ReadOnly BackgroundColorProperty As DependencyProperty = DependencyProperty.Register("BackgroundColor", GetType(System.Windows.Media.Brush), GetType(dragPanel))

    Public Property Text As String
        Get
            Return CStr(GetValue(TextProperty))
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    Public Property RawData As String
        Get
            Return CStr(GetValue(RawDataProperty))
        End Get
        Set(value As String)
            SetValue(RawDataProperty, value)
        End Set
    End Property

    Public Property TextColor As System.Windows.Media.Brush
        Get
            Return GetValue(TextColorProperty)
        End Get
        Set(value As System.Windows.Media.Brush)
            SetValue(TextColorProperty, value)
        End Set
    End Property

    Public Property BackgroundColor As System.Windows.Media.Brush
        Get
            Return GetValue(BackgroundColorProperty)
        End Get
        Set(value As System.Windows.Media.Brush)
            SetValue(BackgroundColorProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' This is a plain field rather than a dependency property, so it cannot be a binding target,
    ''' and only this setter triggers the restyle.
    ''' </summary>
    Public Property PanelSelected() As Boolean
        Get
            Return _PanelSelected
        End Get
        Set(value As Boolean)
            _PanelSelected = value
            ToggleSelected(value)
        End Set
    End Property

    Public Property MetroMode() As Boolean
    ''' <summary>
    ''' A shadow with zero depth and zero direction adds an even 8-unit black glow on every edge
    ''' rather than an offset shadow.
    ''' </summary>
    Private Sub ToggleSelected(Selected As Boolean)
        Dim objDropShadow As System.Windows.Media.Effects.DropShadowEffect

        If Selected = True Then
            objDropShadow = New System.Windows.Media.Effects.DropShadowEffect()
            With objDropShadow
                .Direction = 0
                .ShadowDepth = 0
                .BlurRadius = 8
                .Color = Windows.Media.Colors.Black
            End With
            Me.Effect = objDropShadow
            Me.BorderBrush = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Black)
            Me.rectFill.StrokeThickness = 1.5
        Else
            ' Unselected clears the glow, uses a gray border and returns the outline from 1.5 to
            ' 1.
            Me.Effect = Nothing
            Me.BorderBrush = New Windows.Media.SolidColorBrush(Windows.Media.Colors.Gray)
            Me.rectFill.StrokeThickness = 1
        End If

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Me.Cursor = System.Windows.Input.Cursors.Hand
        ' To take effect, MetroMode must be set after construction but before Loaded fires.
        MetroMode = False

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Only sets the radii to zero; turning MetroMode off later does not restore the rounded
    ''' corners.
    ''' </summary>
    Private Sub dragPanel_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If MetroMode Then
            Me.rectFill.RadiusX = 0
            Me.rectFill.RadiusY = 0
        End If
    End Sub
End Class
