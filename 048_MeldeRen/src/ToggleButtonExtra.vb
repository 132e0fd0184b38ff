' Registers attached dependency properties so that any WPF element can carry extra values set from
' XAML or code: four strings (two content texts, a colour tag and a name) and three Boolean flags.
' Each property pairs a shared registration with a Get and Set accessor named by the WPF
' convention, which XAML uses to find them. String properties default to an empty string and
' Boolean ones to False through their metadata. The Boolean getters go through the stored value's
' text form rather than casting it.
Imports System.Windows

Public Class ToggleButtonExtra


    ''' <summary>
    ''' Attached rather than owned, so the value lives on whichever element sets it, and
    ''' ToggleButtonExtra only names the owner.
    ''' </summary>
    Public Shared ReadOnly ContentThreeProperty As DependencyProperty =
      DependencyProperty.RegisterAttached("ContentThree", GetType(String), GetType(ToggleButtonExtra), New FrameworkPropertyMetadata(""))

    ''' <summary>
    ''' Returns the text stored on d, or the empty default when d has never set it.
    ''' </summary>
    Public Shared Function GetContentThree(d As DependencyObject) As String
        Return d.GetValue(ContentThreeProperty).ToString
    End Function

    Public Shared Sub SetContentThree(d As DependencyObject, value As String)
        d.SetValue(ContentThreeProperty, value)
    End Sub


    ''' <summary>
    ''' Same string pattern as ContentThree, with its own slot and empty default.
    ''' </summary>
    Public Shared ReadOnly ContentTwoProperty As DependencyProperty =
       DependencyProperty.RegisterAttached(
       "ContentTwo",
       GetType(String),
       GetType(ToggleButtonExtra),
       New FrameworkPropertyMetadata(""))

    Public Shared Function GetContentTwo(d As DependencyObject) As String
        Return d.GetValue(ContentTwoProperty).ToString
    End Function

    Public Shared Sub SetContentTwo(d As DependencyObject, value As String)
        d.SetValue(ContentTwoProperty, value)
    End Sub

    ''' <summary>
    ''' Same string pattern, kept as a plain string with an empty default.
    ''' </summary>
    Public Shared ReadOnly ColourTagProperty As DependencyProperty =
           DependencyProperty.RegisterAttached("ColourTag", GetType(String), GetType(ToggleButtonExtra), New FrameworkPropertyMetadata(""))

    Public Shared Function GetColourTag(d As DependencyObject) As String
        Return d.GetValue(ColourTagProperty).ToString
    End Function

    Public Shared Sub SetColourTag(d As DependencyObject, value As String)
        d.SetValue(ColourTagProperty, value)
    End Sub

    ''' <summary>
    ''' Boolean flag whose metadata default of False is what an element reports until SetSwitchSign
    ''' is called on it.
    ''' </summary>
    Public Shared ReadOnly SwitchSignProperty As DependencyProperty =
        DependencyProperty.RegisterAttached(
            "SwitchSign",
            GetType(Boolean),
            GetType(ToggleButtonExtra),
            New FrameworkPropertyMetadata(False))

    Public Shared Function GetSwitchSign(d As DependencyObject) As Boolean
        ' The stored Boolean becomes "True" or "False" and CBool parses it back, so an unset
        ' element yields False.
        Return CBool(d.GetValue(SwitchSignProperty).ToString)
    End Function

    Public Shared Sub SetSwitchSign(d As DependencyObject, value As Boolean)
        d.SetValue(SwitchSignProperty, value)
    End Sub


    Public Shared ReadOnly OriginalNameProperty As DependencyProperty =
          DependencyProperty.RegisterAttached(
          "OriginalName",
          GetType(String),
          GetType(ToggleButtonExtra),
          New FrameworkPropertyMetadata(""))

    Public Shared Function GetOriginalName(d As DependencyObject) As String
        Return d.GetValue(OriginalNameProperty).ToString
    End Function

    Public Shared Sub SetOriginalName(d As DependencyObject, value As String)
        d.SetValue(OriginalNameProperty, value)
    End Sub

    ''' <summary>
    ''' Same Boolean pattern as SwitchSign, with a default of False.
    ''' </summary>
    Public Shared ReadOnly IsPercentageProperty As DependencyProperty =
         DependencyProperty.RegisterAttached(
         "IsPercentage",
         GetType(Boolean),
         GetType(ToggleButtonExtra),
         New FrameworkPropertyMetadata(False))

    Public Shared Function GetIsPercentage(d As DependencyObject) As Boolean
        Return CBool(d.GetValue(IsPercentageProperty).ToString)
    End Function


    Public Shared Sub SetIsPercentage(d As DependencyObject, value As Boolean)
        d.SetValue(IsPercentageProperty, value)
    End Sub


    ''' <summary>
    ''' Same Boolean pattern again, read back through CBool like the other flags.
    ''' </summary>
    Public Shared ReadOnly IsVarianceProperty As DependencyProperty =
     DependencyProperty.RegisterAttached(
     "IsVariance",
     GetType(Boolean),
     GetType(ToggleButtonExtra),
     New FrameworkPropertyMetadata(False))

    Public Shared Function GetIsVariance(d As DependencyObject) As Boolean
        Return CBool(d.GetValue(IsVarianceProperty).ToString)
    End Function

    Public Shared Sub SetIsVariance(d As DependencyObject, value As Boolean)
        d.SetValue(IsVarianceProperty, value)
    End Sub


End Class
