' Halves the bound number and subtracts the parameter, both parsed by modCommon's helper, so 200
' with "10" gives 90. ConvertBack reverses it, (90 + 10) * 2 = 200, so a two-way binding
' round-trips.
Imports System.Windows.Data
Imports System.Globalization

Namespace Evdavia.ValueConverters

Public Class cDoubleHalfedMinusParam
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(value) / 2 - modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(parameter)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return (modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(value) + modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(parameter)) * 2
    End Function
End Class
End Namespace
