' Multiplies the bound number by the parameter, both parsed by modCommon's helper, so a width of
' 400 with "0.25" gives 100; ConvertBack returns the value as it is, without dividing.
Imports System.Windows
Imports System.Windows.Data

Namespace Evdavia.ValueConverters

Public Class cWidthPercentageConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert

        Return modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(value) * modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(parameter)

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
