' Subtracts the parameter from the bound number, both parsed by modCommon's helper, so 150 with
' "20" gives 130. ConvertBack adds the parameter back, 130 + 20 = 150, making the pair exact
' inverses.
Imports System.Windows

Imports System.Windows.Data
Imports System.Globalization

Namespace Evdavia.ValueConverters

Public Class cDoubleMinusParam
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(value) - modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(parameter)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(value) + modCommon.GetDoubleFromStringWithPointAsDecimalSymbol(parameter)
    End Function
End Class
End Namespace
