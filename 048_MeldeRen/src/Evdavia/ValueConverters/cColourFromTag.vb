' Turns a string tag from a binding into a WPF background brush. Convert hands the value to
' GetLinearBrushFromTag, which picks a System.Drawing colour for each tag. DataItem and CalcItem
' switch on modCommon.IsEvo(). GetGradientFromColor then turns that colour into a dark-to-white
' gradient. GetBrushFromTag and GetSolidColourFromColor map the same tags to flat brushes instead.
' Each call builds a new brush, and ConvertBack returns the value unchanged.
Imports System.Globalization
Imports System.Windows.Data
Namespace Evdavia.ValueConverters
Public Class cColourFromTag
    Implements IValueConverter

    ''' <summary>
    ''' The Object value is narrowed to String at the call. A Nothing value compares as an empty
    ''' string, matches no case and ends at the white default.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return GetLinearBrushFromTag(value)
    End Function

    ''' <summary>
    ''' Uses the same tag table as GetLinearBrushFromTag, but DataItem and CalcItem keep fixed
    ''' colours whatever modCommon.IsEvo() returns, and the result is a flat SolidColorBrush.
    ''' </summary>
    Private Function GetBrushFromTag(ByVal Tag As String) As Windows.Media.SolidColorBrush
        Select Case Tag
            Case "DataItem" : Return GetSolidColourFromColor(System.Drawing.Color.PowderBlue)
            Case "CalcItem" : Return GetSolidColourFromColor(System.Drawing.Color.RoyalBlue)
            Case "LYellow" : Return GetSolidColourFromColor(System.Drawing.Color.LightYellow)
            Case "LBlue" : Return GetSolidColourFromColor(System.Drawing.Color.LightBlue)
            Case "Orange" : Return GetSolidColourFromColor(System.Drawing.Color.Orange)
            Case "Green" : Return GetSolidColourFromColor(System.Drawing.Color.LimeGreen)
            Case "Red" : Return GetSolidColourFromColor(System.Drawing.Color.Tomato)
            Case "Purple" : Return GetSolidColourFromColor(System.Drawing.Color.Magenta)
            Case "Yellow" : Return GetSolidColourFromColor(System.Drawing.Color.Yellow)
            Case "Turq" : Return GetSolidColourFromColor(System.Drawing.Color.Turquoise)

            Case Else
                Return GetSolidColourFromColor(System.Drawing.Color.White)
        End Select
    End Function

    Private Function GetSolidColourFromColor(ByVal BaseColor As System.Drawing.Color) As Windows.Media.SolidColorBrush
        ' System.Drawing.Color and WPF Color are separate types. Copying A, R, G and B byte for
        ' byte keeps the colour and its alpha identical.
        Dim NewColor As Windows.Media.Color = Windows.Media.Color.FromArgb(BaseColor.A, BaseColor.R, BaseColor.G, BaseColor.B)
        Return New Windows.Media.SolidColorBrush(NewColor)
    End Function

    Private Function GetLinearBrushFromTag(ByVal Tag As String) As System.Windows.Media.LinearGradientBrush
        Select Case Tag
            ' modCommon.IsEvo() is read on every conversion. These two tags get Brown and Black
            ' when it is true, and PowderBlue and RoyalBlue otherwise.
            Case "DataItem" : Return GetGradientFromColor(If(modCommon.IsEvo(), System.Drawing.Color.Brown, System.Drawing.Color.PowderBlue))
            Case "CalcItem" : Return GetGradientFromColor(If(modCommon.IsEvo(), System.Drawing.Color.Black, System.Drawing.Color.RoyalBlue))
            Case "LYellow" : Return GetGradientFromColor(System.Drawing.Color.LightYellow)
            Case "LBlue" : Return GetGradientFromColor(System.Drawing.Color.LightBlue)
            Case "Orange" : Return GetGradientFromColor(System.Drawing.Color.Orange)
            Case "Green" : Return GetGradientFromColor(System.Drawing.Color.LimeGreen)
            Case "Red" : Return GetGradientFromColor(System.Drawing.Color.Tomato)
            Case "Purple" : Return GetGradientFromColor(System.Drawing.Color.Magenta)
            Case "Yellow" : Return GetGradientFromColor(System.Drawing.Color.Yellow)
            Case "Turq" : Return GetGradientFromColor(System.Drawing.Color.Turquoise)
            Case Else : Return GetGradientFromColor(System.Drawing.Color.White)
        End Select
    End Function

    Private Function GetGradientFromColor(ByVal BaseColor As System.Drawing.Color) As Windows.Media.LinearGradientBrush
        ' The gradient starts from the darkened shade rather than from BaseColor itself, so even
        ' the White default fades from a grey to white.
        Dim RefColor As System.Drawing.Color = System.Windows.Forms.ControlPaint.Dark(BaseColor)
        Dim DarkColor As Windows.Media.Color = Windows.Media.Color.FromArgb(RefColor.A, RefColor.R, RefColor.G, RefColor.B)
        ' Points are relative to the element's bounds. The axis runs from just below the top
        ' centre to just above the bottom centre, tilted about 6 degrees (dx 0.104 over dy 0.994).
        ' The dark shade is at the top and white at the bottom.
        Dim StartPoint As Windows.Point = New Windows.Point(0.448, 0.003)
        Dim EndPoint As Windows.Point = New Windows.Point(0.552, 0.997)
        Return New Windows.Media.LinearGradientBrush(DarkColor, Windows.Media.Colors.White, StartPoint, EndPoint)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
