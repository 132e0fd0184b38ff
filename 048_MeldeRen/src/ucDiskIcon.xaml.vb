''' <summary>
''' Clicking the icon shows a thank-you label that widens over 0.5 s, stays for 1.5 s and fades over
''' 0.5 s, about 2.5 s in total.
''' </summary>
Public Class DiskIcon

    Private Const LabelMessage As String = "Thank you for using Contoso!"
    Private Const LabelWidth As Double = 205
    Private Const LabelShowHideTime As Double = 0.5
    Private Const LabelDisplayTime As Double = 1.5
    Private dtCloser As System.Windows.Threading.DispatcherTimer
    Private gBlnWidening As Boolean
    Private gBlnShowTooltip As Boolean


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        gBlnShowTooltip = True
    End Sub
    Public Property ShowTooltip() As Boolean
        Get
            Return gBlnShowTooltip
        End Get
        Set(value As Boolean)
            gBlnShowTooltip = value
        End Set
    End Property
    Private Sub DiskIcon_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseDown
        If gBlnShowTooltip Then
            ' The "ON" tag is set only when the widening finishes and is cleared when the fade
            ' starts; together with the widening flag the guard covers the widening and display periods.
            If Not gBlnWidening AndAlso (IsNothing(dtCloser) OrElse Not dtCloser.Tag = "ON") Then
                'if dtCloser is Nothing or if dtCloser is not already on, then
                Dim pos As System.Windows.Point = System.Windows.Input.Mouse.GetPosition(Me)
                'create a Label
                Dim l As New System.Windows.Controls.Label
                'make it's width start at zero, I want it to have a dynamic effect
                l.Width = 0
                'position it over to the right of the mouseposition
                l.SetValue(System.Windows.Controls.Canvas.LeftProperty, pos.X + 10)
                ' Left and Top take effect only because LayoutRoot is a Canvas.
                l.SetValue(System.Windows.Controls.Canvas.TopProperty, pos.Y)
                'set the text for the label
                l.Content = LabelMessage
                'just give it a small border
                l.BorderThickness = New System.Windows.Thickness(1)
                'not needed, but I did want to custom color the Label
                Dim c1 As System.Windows.Media.Color = System.Windows.Media.Color.FromArgb(200, 3, 110, 165)
                Dim c2 As System.Windows.Media.Color = System.Windows.Media.Color.FromArgb(200, 89, 164, 201)
                l.Background = New System.Windows.Media.SolidColorBrush(c1)
                l.BorderBrush = New System.Windows.Media.SolidColorBrush(c2)
                l.Foreground = System.Windows.Media.Brushes.White
                'lets throw in a custom font as well for the heck of it.
                l.FontFamily = New System.Windows.Media.FontFamily("./Fonts/#Calibri")
                l.FontSize = 14
                'now tag the canvas with a value that tells me the position
                'in the Canvas's children collection where I added this Label
                Me.LayoutRoot.Tag = Me.LayoutRoot.Children.Add(l)
                'Create a animation on the Width property.
                'This animation will increase the label's width
                'from 0 to LabelWidth over the period of LabelShowHideTime
                'Note that these double values are all constants.
                Dim da As New System.Windows.Media.Animation.DoubleAnimation(LabelWidth, TimeSpan.FromSeconds(LabelShowHideTime))
                AddHandler da.Completed, AddressOf LabelShown
                gBlnWidening = True
                'attach the animation to this element
                l.BeginAnimation(System.Windows.Controls.Label.WidthProperty, da)
            End If
        End If
    End Sub
    Private Sub LabelShown()
        gBlnWidening = False
        'the label has been displayed and we are now starting a Timer
        'It will kill the Label after LabelDisplayTime seconds
        dtCloser = New System.Windows.Threading.DispatcherTimer
        dtCloser.Interval = TimeSpan.FromSeconds(LabelDisplayTime)
        AddHandler dtCloser.Tick, AddressOf dtCloser_Tick
        dtCloser.Tag = "ON"
        'starting the timer
        dtCloser.Start()
    End Sub
    Private Sub dtCloser_Tick()
        'kill the timer and remove it's tag
        dtCloser.Stop()
        ' Clearing the tag here lets the next click add a fresh label while this one is still
        ' fading.
        dtCloser.Tag = ""
        'from the canvas's tag I know where I put the label in its children collection
        Dim index As Integer = LayoutRoot.Tag
        'get the label based on index
        Dim l As System.Windows.Controls.Label = LayoutRoot.Children(index)
        'Create a animation on the Opacity property.
        'This animation will decrease the label's opacity
        'to 0 over the period LabelShowHideTime
        Dim da As New System.Windows.Media.Animation.DoubleAnimation(0, TimeSpan.FromSeconds(LabelShowHideTime))
        'start the animation
        l.BeginAnimation(System.Windows.Controls.Label.OpacityProperty, da)
    End Sub

End Class
