' Picks black or white text for a tag so that labels stay readable on the tag-coloured fills.
' Convert passes the tag to GetBrushFromTag, and ConvertBack passes values through unchanged.
Imports System.Globalization
Imports System.Windows.Data
Namespace Evdavia.ValueConverters
Public Class cForegroundFromTag
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return GetBrushFromTag(value)
    End Function

    Private Function GetBrushFromTag(ByVal Tag As String) As Windows.Media.SolidColorBrush
        ' Every branch, including Case Else, assigns the flag, so this initial False never decides
        ' the result.
        Dim DarkBackground As Boolean = False
        Select Case Tag
            Case "DataItem"
                DarkBackground = True
            Case "CalcItem"
                DarkBackground = False
            Case "LYellow"
                DarkBackground = True
            Case "LBlue"
                DarkBackground = True
            Case "Orange"
                DarkBackground = False
            Case "Green"
                DarkBackground = False
            Case "Red"
                DarkBackground = False
            Case "Purple"
                DarkBackground = False
            Case "Yellow"
                DarkBackground = True
            Case "Turq"
                DarkBackground = True

            ' An unknown tag gets black text, and so does a Nothing value, which compares as an
            ' empty string. This pairs with the white default fill.
            Case Else
                DarkBackground = True
        End Select

        ' A set flag gives black text and a clear flag gives white. For example, CalcItem, Red and
        ' Purple give white, while Yellow, LYellow and Turq give black.
        If DarkBackground Then
            Return New Windows.Media.SolidColorBrush(Windows.Media.Colors.Black)
        Else
            Return New Windows.Media.SolidColorBrush(Windows.Media.Colors.White)
        End If

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
