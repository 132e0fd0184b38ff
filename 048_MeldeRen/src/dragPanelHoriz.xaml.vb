' Draws a hand-cursor panel whose text, colours and extra string data are dependency properties,
' and which can show a selected state. Setting PanelSelected runs ToggleSelected, which switches
' between a black glow with a heavier outline and a plain gray border. MetroMode is read only when
' the control loads, where it squares the rectangle's corners, so it must be set before Loaded
' fires.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Markup
Public Class dragPanelHoriz
    Inherits UserControl

#Region "Panel MV Code"
    ''' <summary>
    ''' Registered without metadata, so Text, RawData, TextColor and BackgroundColor all default to
    ''' Nothing.
    ''' </summary>
    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(dragPanelHoriz))
    Public Property Text() As String
        Get
            Return GetValue(TextProperty)
        End Get
        Set(ByVal Value As String)
            SetValue(TextProperty, Value)
        End Set
    End Property

    Public Shared ReadOnly RawDataProperty As DependencyProperty = DependencyProperty.Register("RawData", GetType(String), GetType(dragPanelHoriz))
    Public Property RawData() As String
        Get
            Return GetValue(RawDataProperty)
        End Get
        Set(ByVal Value As String)
            SetValue(RawDataProperty, Value)
        End Set
    End Property

    Public Shared ReadOnly TextColorProperty As DependencyProperty = DependencyProperty.Register("TextColor", GetType(Brush), GetType(dragPanelHoriz))
    Public Property TextColor() As Brush
        Get
            Return GetValue(TextColorProperty)
        End Get
        Set(ByVal Value As Brush)
            SetValue(TextColorProperty, Value)
        End Set
    End Property

    Public Shared ReadOnly BackgroundColorProperty As DependencyProperty = DependencyProperty.Register("BackgroundColor", GetType(Brush), GetType(dragPanelHoriz))
    Public Property BackgroundColor() As Brush
        Get
            Return GetValue(BackgroundColorProperty)
        End Get
        Set(ByVal Value As Brush)
            SetValue(BackgroundColorProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Plain field rather than a dependency property, so it cannot be bound or styled; the visuals
    ''' change only through the setter.
    ''' </summary>
    Private _PanelSelected As Boolean
    Public Property PanelSelected As Boolean
        Get
            Return _PanelSelected
        End Get
        Set(value As Boolean)
            _PanelSelected = value
            ToggleSelected(value)
        End Set
    End Property

    Private _MetroMode As Boolean
    Public Property MetroMode As Boolean
        Get
            Return _MetroMode
        End Get
        Set(value As Boolean)
            _MetroMode = value
        End Set
    End Property

    ''' <summary>
    ''' A shadow with zero depth and zero direction sits centred under the control, so the 8-pixel
    ''' blur shows as a black halo on every side. At the same time the outline grows from 1 to 1.5
    ''' thick.
    ''' </summary>
    Private Sub ToggleSelected(Selected As Boolean)
        If Selected Then
            Dim myDropShadowEffect As New System.Windows.Media.Effects.DropShadowEffect()
            myDropShadowEffect.Direction = 0
            myDropShadowEffect.ShadowDepth = 0
            myDropShadowEffect.BlurRadius = 8
            myDropShadowEffect.Color = Colors.Black
            Effect = myDropShadowEffect
            ' A new brush is built on each call rather than reused.
            BorderBrush = New SolidColorBrush(Colors.Black)
            rectFill.StrokeThickness = 1.5
        Else
            Effect = Nothing
            BorderBrush = New SolidColorBrush(Colors.Gray)
            rectFill.StrokeThickness = 1
        End If
    End Sub

#End Region
    Public Sub New()
        InitializeComponent()

        Me.Cursor = System.Windows.Input.Cursors.Hand
        ' The unselected look is not applied here. Until PanelSelected is set, the border and
        ' outline keep whatever the markup gives them.
        MetroMode = False
    End Sub

    Private Sub dragPanel_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' This only switches the corners to square. Clearing MetroMode and reloading does not
        ' restore the original radii.
        If MetroMode Then
            rectFill.RadiusX = 0
            rectFill.RadiusY = 0
        End If

    End Sub
End Class
