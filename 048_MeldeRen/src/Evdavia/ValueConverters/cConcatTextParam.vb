' Joins the bound value's text with the converter parameter's text, so "Total" with parameter ":"
' gives "Total:"; converting back always yields an empty string.
Imports System.Windows.Data

Namespace Evdavia.ValueConverters

Public Class cConcatTextParam
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

        Return CStr(value) + CStr(parameter)

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return ""
    End Function
End Class
End Namespace
