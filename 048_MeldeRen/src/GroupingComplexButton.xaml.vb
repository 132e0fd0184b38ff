' Wraps a toggle-style inner control, tbTest, whose template holds a check box, and exposes both
' states as dependency properties. Left clicks copy tbTest's state into IsButtonChecked and
' re-raise Click from this control. Right clicks flip the inner check box and mirror it into
' IsCheckBoxChecked. The check box is reached by walking tbTest's visual tree, so tbTest's
' template must already be applied.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Markup
Public Class GroupingComplexButton
    Inherits UserControl


    ''' <summary>
    ''' Defaults are an empty string and False.
    ''' </summary>
    Public Shared ReadOnly ButtonTextProperty As DependencyProperty = DependencyProperty.Register("ButtonText", GetType(String), GetType(GroupingComplexButton), New FrameworkPropertyMetadata(""))
    Public Shared ReadOnly IsButtonCheckedProperty As DependencyProperty = DependencyProperty.Register("IsButtonChecked", GetType(Boolean), GetType(GroupingComplexButton), New FrameworkPropertyMetadata(False))
    Public Shared ReadOnly IsCheckBoxCheckedProperty As DependencyProperty = DependencyProperty.Register("IsCheckBoxChecked", GetType(Boolean), GetType(GroupingComplexButton), New FrameworkPropertyMetadata(False))

    Public Property ButtonText() As String
        Get
            Return GetValue(ButtonTextProperty)
        End Get
        Set(ByVal Value As String)
            SetValue(ButtonTextProperty, Value)
        End Set
    End Property
    Public Property IsButtonChecked() As Boolean
        Get
            ' The boxed Boolean is turned into its string form, "True" or "False", and then back
            ' into a Boolean.
            Return CBool(CStr(GetValue(IsButtonCheckedProperty)))
        End Get
        Set(ByVal Value As Boolean)
            ' Only this CLR setter pushes the value into tbTest; bindings and markup set the
            ' dependency property directly and skip this line.
            SetValue(IsButtonCheckedProperty, Value)
            tbTest.IsChecked = Value
        End Set
    End Property
    Public Property IsCheckBoxChecked() As Boolean
        Get
            Return CBool(CStr(GetValue(IsCheckBoxCheckedProperty)))
        End Get
        Set(ByVal Value As Boolean)
            SetValue(IsCheckBoxCheckedProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Raised after a left click, with this control rather than tbTest as the sender.
    ''' </summary>
    Public Event Click(sender As Object, e As RoutedEventArgs)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Changes tbTest alone; this code updates IsButtonChecked only in tbTest_Click or through its
    ''' own setter.
    ''' </summary>
    Public Sub CheckButton()
        tbTest.IsChecked = True
    End Sub
    Public Sub UnCheckButton()
        tbTest.IsChecked = False
    End Sub

    Public Sub CheckInnerCheckBox()
        GetTbTestCheckBox.IsChecked = True
    End Sub
    Public Sub UnCheckInnerCheckBox()
        GetTbTestCheckBox.IsChecked = False
    End Sub

    Private Sub tbTest_Click(sender As Object, e As RoutedEventArgs) Handles tbTest.Click
        ' tbTest.IsChecked is a nullable Boolean, and it is narrowed to Boolean here.
        IsButtonChecked = tbTest.IsChecked
        RaiseEvent Click(Me, e)
        ' Marking the click handled stops tbTest's routed Click from bubbling past this control,
        ' so outside listeners use the Click event above instead.
        e.Handled = True
    End Sub
    Private Sub tbTest_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles tbTest.MouseRightButtonDown
        With GetTbTestCheckBox()
            .IsChecked = Not .IsChecked
            IsCheckBoxChecked = .IsChecked
        End With
        ' Handled keeps the right button press from being processed further up the tree.
        e.Handled = True
    End Sub
    Private Function GetTbTestCheckBox() As CheckBox
        Dim grid As DataTemplate = tbTest.ContentTemplate

        ' Assumes tbTest's first visual child is a Border whose Child is a Grid with the check box
        ' first. Any other template fails these casts, and calling before the template is applied
        ' fails in GetChild.
        Return CType(CType(VisualTreeHelper.GetChild(tbTest, 0), Border).Child, Grid).Children(0)

    End Function
    ''' <summary>
    ''' Keeps IsCheckBoxChecked in step whenever the check box changes, including changes made by
    ''' the CheckInnerCheckBox and UnCheckInnerCheckBox methods.
    ''' </summary>
    Private Sub checkBox_Checked(sender As Object, e As RoutedEventArgs)
        IsCheckBoxChecked = CType(sender, CheckBox).IsChecked
        e.Handled = True
    End Sub
    Private Sub checkBox_UnChecked(sender As Object, e As RoutedEventArgs)
        IsCheckBoxChecked = CType(sender, CheckBox).IsChecked
        e.Handled = True
    End Sub
    Private Sub checkBox_Click(sender As Object, e As RoutedEventArgs)
    End Sub
End Class
