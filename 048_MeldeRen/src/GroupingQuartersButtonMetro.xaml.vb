' A WPF user control with four quarter toggle buttons and two half-year toggle buttons. Each half
' button is kept in step with its pair of quarters: clicking a half copies its state to both
' quarters, and changing a quarter updates the half only while the sibling quarter is checked.
' Every click raises its own event carrying ButtonText, a fixed number, and the original sender
' and arguments, then marks the routed event handled. Captions are built once on Loaded from
' ButtonText plus a looked-up label.
Imports System.Windows
Imports System.Windows.Controls.Primitives

Partial Public Class GroupingQuartersButtonMetro

#Region "Dependency Properties"

    ''' <summary>
    ''' Defaults to an empty string. Captions read it only on Loaded, so a later change reaches
    ''' event arguments but not captions.
    ''' </summary>
    Public Shared ReadOnly ButtonTextProperty As DependencyProperty = DependencyProperty.Register("ButtonText", GetType(String), GetType(GroupingQuartersButtonMetro), New FrameworkPropertyMetadata(String.Empty))

    Public Property ButtonText() As String
        Get
            Return CStr(GetValue(ButtonTextProperty))
        End Get
        Set(ByVal value As String)
            SetValue(ButtonTextProperty, value)
        End Set
    End Property

#End Region

#Region "Events"

    ''' <summary>
    ''' The Integer argument is a constant per event: 1 to 4 for the quarter events and 1 or 2 for
    ''' the half events.
    ''' </summary>
    Public Event Quarter1_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event Quarter2_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event Quarter3_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event Quarter4_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event Half1_Click(ByVal Text As String, ByVal HalfNumber As Integer, ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
    Public Event Half2_Click(ByVal Text As String, ByVal HalfNumber As Integer, ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

#End Region

#Region "Public Methods"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets quarter 1 from code without raising Quarter1_Click. For example, with Q2 checked,
    ''' SetQtr1(True) checks half 1 and SetQtr1(False) clears it. With Q2 unchecked, half 1 is left
    ''' as it was.
    ''' </summary>
    Public Sub SetQtr1(ByVal value As Boolean)
        tbQtr1.IsChecked = value
        'Change the halfyear button
        If tbQtr2.IsChecked Then
            tbHalf1.IsChecked = tbQtr1.IsChecked
        End If
    End Sub

    ''' <summary>
    ''' Same rule as SetQtr1, with quarter 1 as the sibling.
    ''' </summary>
    Public Sub SetQtr2(ByVal value As Boolean)
        tbQtr2.IsChecked = value
        'Change the halfyear button
        If tbQtr1.IsChecked Then
            tbHalf1.IsChecked = tbQtr2.IsChecked
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the second half, with quarter 4 as the sibling.
    ''' </summary>
    Public Sub SetQtr3(ByVal value As Boolean)
        tbQtr3.IsChecked = value
        'Change the halfyear button
        If tbQtr4.IsChecked Then
            tbHalf2.IsChecked = tbQtr3.IsChecked
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the second half, with quarter 3 as the sibling.
    ''' </summary>
    Public Sub SetQtr4(ByVal value As Boolean)
        tbQtr4.IsChecked = value
        'Change the halfyear button
        If tbQtr3.IsChecked Then
            tbHalf2.IsChecked = tbQtr4.IsChecked
        End If
    End Sub

#End Region

#Region "EventHandlers"

    ''' <summary>
    ''' Click fires after the toggle has flipped IsChecked, so the half copies the new state.
    ''' </summary>
    Private Sub tbQtr1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbQtr1.Click
        'Change the halfyear button
        If tbQtr2.IsChecked Then
            tbHalf1.IsChecked = tbQtr1.IsChecked
        End If
        ' Raised after the half is updated, so handlers see the final states.
        RaiseEvent Quarter1_Click(ButtonText, 1, sender, e)
        ' Stops the click from bubbling to parent elements.
        e.Handled = True
    End Sub

    Private Sub tbQtr2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbQtr2.Click
        'Change the halfyear button
        If tbQtr1.IsChecked Then
            tbHalf1.IsChecked = tbQtr2.IsChecked
        End If
        RaiseEvent Quarter2_Click(ButtonText, 2, sender, e)
        e.Handled = True
    End Sub

    Private Sub tbQtr3_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbQtr3.Click
        'Change the halfyear button
        If tbQtr4.IsChecked Then
            tbHalf2.IsChecked = tbQtr3.IsChecked
        End If
        RaiseEvent Quarter3_Click(ButtonText, 3, sender, e)
        e.Handled = True
    End Sub

    Private Sub tbQtr4_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbQtr4.Click
        'Change the halfyear button
        If tbQtr3.IsChecked Then
            tbHalf2.IsChecked = tbQtr4.IsChecked
        End If
        RaiseEvent Quarter4_Click(ButtonText, 4, sender, e)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Setting the quarters' IsChecked from code does not fire their Click handlers, so only
    ''' Half1_Click is raised here.
    ''' </summary>
    Private Sub tbHalf1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbHalf1.Click
        tbQtr1.IsChecked = tbHalf1.IsChecked
        tbQtr2.IsChecked = tbHalf1.IsChecked
        RaiseEvent Half1_Click(ButtonText, 1, sender, e)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Mirrors tbHalf1_Click for quarters 3 and 4.
    ''' </summary>
    Private Sub tbHalf2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbHalf2.Click
        tbQtr3.IsChecked = tbHalf2.IsChecked
        tbQtr4.IsChecked = tbHalf2.IsChecked
        RaiseEvent Half2_Click(ButtonText, 2, sender, e)
        e.Handled = True
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Each caption is ButtonText, a space, and the GetResValue result for a key with a second
    ''' argument. For example, ButtonText "Sales" gives "Sales Q1" when the lookup yields "Q1". An
    ''' empty ButtonText still leaves the leading space.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        ' set correct text
        tbQtr1.Content = ButtonText & " " & GetResValue("EVDAVIAWIZARD_QTR1", "Q1")
        tbQtr2.Content = ButtonText & " " & GetResValue("EVDAVIAWIZARD_QTR2", "Q2")
        tbQtr3.Content = ButtonText & " " & GetResValue("EVDAVIAWIZARD_QTR3", "Q3")
        tbQtr4.Content = ButtonText & " " & GetResValue("EVDAVIAWIZARD_QTR4", "Q4")
        tbHalf1.Content = ButtonText & " " & GetResValue("EVDAVIAWIZARD_QTR1AND2", "Q1 & Q2")
        tbHalf2.Content = ButtonText & " " & GetResValue("EVDAVIAWIZARD_QTR3AND4", "Q3 & Q4")

    End Sub

#End Region

End Class
