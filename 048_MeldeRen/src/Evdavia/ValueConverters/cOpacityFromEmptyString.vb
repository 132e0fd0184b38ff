' Maps an empty string to opacity 0.33 and any other value to 0, so the element shows faintly only
' while the bound text is empty; ConvertBack always returns an empty string.
Imports System.Windows.Data
Imports System.Windows

Namespace Evdavia.ValueConverters

Public Class cOpacityFromEmptyString
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

        Return IIf(value = "", 0.33, 0)

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return ""
    End Function
End Class
End Namespace
