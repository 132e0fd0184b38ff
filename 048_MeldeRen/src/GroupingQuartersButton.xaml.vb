' A WPF user control with four quarter toggle buttons and two half toggle buttons, where the first
' half covers quarters 1 and 2 and the second half covers quarters 3 and 4. Clicking a half sets
' both of its quarters to the half's state. Clicking or setting a quarter copies its state to its
' half only while the sibling quarter is checked, so a half becomes checked once both quarters
' are. Every click raises a matching event and marks the routed event handled. Button labels are
' filled from GetResValue when the control loads.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Ink
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Color

Partial Public Class GroupingQuartersButton
    Inherits UserControl

    ''' <summary>
    ''' The default is an empty string. Every event passes this value as its Text argument, so a
    ''' handler shared by several controls can tell which one raised it.
    ''' </summary>
    Public Shared ReadOnly ButtonTextProperty As DependencyProperty = _
        DependencyProperty.Register("ButtonText", GetType(String), GetType(GroupingQuartersButton), New FrameworkPropertyMetadata(""))

    Public Property ButtonText() As String
        Get
            Return GetValue(ButtonTextProperty)
        End Get
        Set(ByVal value As String)
            SetValue(ButtonTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Programmatic counterpart of the click logic that raises no event. Example: with Qtr2
    ''' checked, SetQtr1(True) checks Half1 and SetQtr1(False) unchecks it. With Qtr2 unchecked,
    ''' Half1 is left unchanged.
    ''' </summary>
    Sub SetQtr1(ByVal value As Boolean)
        tbQtr1.IsChecked = value

        If tbQtr2.IsChecked Then
            tbHalf1.IsChecked = tbQtr1.IsChecked
        End If
    End Sub

    Sub SetQtr2(ByVal value As Boolean)
        tbQtr2.IsChecked = value

        If tbQtr1.IsChecked Then
            tbHalf1.IsChecked = tbQtr2.IsChecked
        End If

    End Sub

    Sub SetQtr3(ByVal value As Boolean)
        tbQtr3.IsChecked = value

        If tbQtr4.IsChecked Then
            tbHalf2.IsChecked = tbQtr3.IsChecked
        End If
    End Sub

    Sub SetQtr4(ByVal value As Boolean)
        tbQtr4.IsChecked = value

        If tbQtr3.IsChecked Then
            tbHalf2.IsChecked = tbQtr4.IsChecked
        End If
    End Sub

    ''' <summary>
    ''' ToggleButton flips IsChecked before it raises Click, so tbQtr1.IsChecked already holds the
    ''' new state here.
    ''' </summary>
    Private Sub tbQtr1_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbQtr1.Click
        If tbQtr2.IsChecked Then
            tbHalf1.IsChecked = tbQtr1.IsChecked
        End If

        RaiseEvent Quarter1_Click(Me.ButtonText, 1, sender, e)
        ' Stops the routed Click from bubbling to this control's ancestors, so outer handlers see
        ' only the custom events.
        e.Handled = True
    End Sub

    Private Sub tbQtr2_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbQtr2.Click
        If tbQtr1.IsChecked Then
            tbHalf1.IsChecked = tbQtr2.IsChecked
        End If
        RaiseEvent Quarter2_Click(Me.ButtonText, 2, sender, e)
        e.Handled = True
    End Sub

    Private Sub tbQtr3_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbQtr3.Click
        If tbQtr4.IsChecked Then
            tbHalf2.IsChecked = tbQtr3.IsChecked
        End If
        RaiseEvent Quarter3_Click(Me.ButtonText, 3, sender, e)
        e.Handled = True
    End Sub

    Private Sub tbQtr4_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbQtr4.Click
        If tbQtr3.IsChecked Then
            tbHalf2.IsChecked = tbQtr4.IsChecked
        End If
        RaiseEvent Quarter4_Click(Me.ButtonText, 4, sender, e)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Each event carries ButtonText, the fixed quarter number 1 to 4, and the original sender and
    ''' arguments.
    ''' </summary>
    Public Event Quarter1_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As RoutedEventArgs)
    Public Event Quarter2_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As RoutedEventArgs)
    Public Event Quarter3_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As RoutedEventArgs)
    Public Event Quarter4_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As RoutedEventArgs)

    Public Event Half1_Click(ByVal Text As String, ByVal HalfNumber As Integer, ByVal sender As Object, ByVal e As RoutedEventArgs)
    Public Event Half2_Click(ByVal Text As String, ByVal HalfNumber As Integer, ByVal sender As Object, ByVal e As RoutedEventArgs)

    ''' <summary>
    ''' Forces both quarters to the half's new state. Quarter events are not raised for these
    ''' changes, so listeners get only Half1_Click.
    ''' </summary>
    Private Sub tbHalf1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbHalf1.Click
        tbQtr1.IsChecked = tbHalf1.IsChecked
        tbQtr2.IsChecked = tbHalf1.IsChecked
        RaiseEvent Half1_Click(Me.ButtonText, 1, sender, e)
        e.Handled = True
    End Sub

    Private Sub tbHalf2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbHalf2.Click
        tbQtr3.IsChecked = tbHalf2.IsChecked
        tbQtr4.IsChecked = tbHalf2.IsChecked
        RaiseEvent Half2_Click(Me.ButtonText, 2, sender, e)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Each label passes GetResValue a resource key and a default text.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        tbQtr1.Content = GetResValue("QTR1_GROUPINGQUARTERSBUTTON", "Qtr 1")
        tbQtr2.Content = GetResValue("QTR2_GROUPINGQUARTERSBUTTON", "Qtr 2")
        tbQtr3.Content = GetResValue("QTR3_GROUPINGQUARTERSBUTTON", "Qtr 3")
        tbQtr4.Content = GetResValue("QTR4_GROUPINGQUARTERSBUTTON", "Qtr 4")
        tbHalf1.Content = GetResValue("HALF_1_GROUPINGQUARTERSBUTTON", "1st Half")
        tbHalf2.Content = GetResValue("HALF_2_GROUPINGQUARTERSBUTTON", "2nd Half")
    End Sub
End Class
