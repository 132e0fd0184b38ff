' Appends "%" to the bound value's text, so 45 shows as "45%"; ConvertBack passes the edited value
' through unchanged, so any "%" left in it is kept.
Imports System.Windows.Data

Namespace Evdavia.ValueConverters

Public Class cPercentageString
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

        Return CStr(value & "%")

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
