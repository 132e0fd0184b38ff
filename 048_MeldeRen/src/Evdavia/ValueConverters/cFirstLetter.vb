' Shows only the first character of a bound value, and ConvertBack returns the value unchanged.
Imports System.Globalization
Imports System.Windows.Data
Namespace Evdavia.ValueConverters
Public Class cFirstLetter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Left caps the length at one, so an empty string comes back empty.
        Return Microsoft.VisualBasic.Left(value, 1)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
