' True maps to Visible and False to Collapsed, so a hidden element takes no layout space.
' ConvertBack returns True only for Visible, so both Collapsed and Hidden read back as False.
Imports System.Windows

Imports System.Windows.Data
Imports System.Globalization

Namespace Evdavia.ValueConverters

Public Class cVisibilityFromBoolean
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return IIf(value, Visibility.Visible, Visibility.Collapsed)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return IIf(value = Visibility.Visible, True, False)
    End Function
End Class
End Namespace
