' Multi-binding converter that returns Visible only when values(0) is True and values(1) is False.
' When both are Booleans and either values(1) is True or values(0) is False, it returns Collapsed.
' If either value is not a Boolean, it returns Visible.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Evdavia.ValueConverters

Public Class TextInputToVisibilityConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IMultiValueConverter.Convert
        If TypeOf (values(0)) Is Boolean AndAlso TypeOf (values(1)) Is Boolean Then
            Dim DefaultIsOn As Boolean = CBool(values(0))
            Dim Invert As Boolean = Not DefaultIsOn

            Dim HasText As Boolean = CBool(values(1))

            If HasText OrElse Invert Then
                Return (Visibility.Collapsed)
            End If
        End If
        Return (Visibility.Visible)
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        ' Only one-way bindings can use it, because ConvertBack always throws.
        Throw New NotImplementedException
    End Function

End Class
End Namespace
