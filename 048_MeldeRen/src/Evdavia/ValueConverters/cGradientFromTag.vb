' Turns a string tag into a vertical gradient brush for WPF backgrounds. Convert sends the tag to
' GetCleverBrushFromTag, which picks a System.Drawing colour, with DataItem and CalcItem switching
' on modCommon.IsEvo. GetLinearGradientFromColor builds a pale-to-full-colour fade from that
' colour, while unknown tags get a white-to-black brush directly. GetBrushFromTag and
' GetColourBrushFromTag hold another table, including BalSheetTag and IncStateTag, that yields
' two-colour gradients or flat brushes. A new brush is built on every call, and ConvertBack
' returns the value unchanged.
Imports System.Globalization
Imports System.Windows.Data
Namespace Evdavia.ValueConverters
Public Class cGradientFromTag
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' The Object value becomes the String tag here. Nothing compares as an empty string and
        ' falls to the white-to-black default.
        Return GetCleverBrushFromTag(value)
    End Function

    Private Function GetBrushFromTag(ByVal Tag As String) As Windows.Media.LinearGradientBrush
        Select Case Tag
            ' The angle constructor puts White at offset 0 and the tag colour at offset 1. A
            ' 90-degree angle runs the axis downward, so the fill is white at the top and coloured
            ' at the bottom.
            Case "BalSheetTag" : Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Red, 90)
            Case "IncStateTag" : Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Green, 90)
            Case "Orange" : Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Orange, 90)
            Case "Green" : Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.LimeGreen, 90)
            Case "Red" : Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Red, 90)
            Case "Purple" : Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Magenta, 90)
            Case "Yellow" : Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Yellow, 90)
            Case "Turq" : Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Turquoise, 90)

            Case Else
                Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Black, 90)
        End Select
    End Function

    Private Function GetCleverBrushFromTag(ByVal Tag As String) As Windows.Media.LinearGradientBrush
        Select Case Tag
            ' modCommon.IsEvo is read at each conversion. DataItem and CalcItem get Chocolate and
            ' Orange when it is true, and LightBlue and RoyalBlue otherwise.
            Case "DataItem" : Return GetLinearGradientFromColor(If(modCommon.IsEvo, System.Drawing.Color.Chocolate, System.Drawing.Color.LightBlue))
            Case "CalcItem" : Return GetLinearGradientFromColor(If(modCommon.IsEvo, System.Drawing.Color.Orange, System.Drawing.Color.RoyalBlue))
            Case "LYellow" : Return GetLinearGradientFromColor(System.Drawing.Color.LightYellow)
            Case "LBlue" : Return GetLinearGradientFromColor(System.Drawing.Color.LightBlue)
            Case "Orange" : Return GetLinearGradientFromColor(System.Drawing.Color.Orange)
            Case "Green" : Return GetLinearGradientFromColor(System.Drawing.Color.LimeGreen)
            Case "Red" : Return GetLinearGradientFromColor(System.Drawing.Color.Tomato)
            Case "Purple" : Return GetLinearGradientFromColor(System.Drawing.Color.Magenta)
            Case "Yellow" : Return GetLinearGradientFromColor(System.Drawing.Color.Yellow)
            Case "Turq" : Return GetLinearGradientFromColor(System.Drawing.Color.Turquoise)
            Case Else
                    ' Unknown tags bypass GetLinearGradientFromColor and get a plain
                    ' white-to-black vertical brush built with a 90-degree angle.
                    Return New System.Windows.Media.LinearGradientBrush(System.Windows.Media.Colors.White, System.Windows.Media.Colors.Black, 90)
        End Select
    End Function

    Private Function GetLinearGradientFromColor(ByVal Color As System.Drawing.Color) As Windows.Media.LinearGradientBrush
        Dim DarkColor As System.Drawing.Color = Color
        ' ControlPaint derives lighter and darker shades from the tag colour. Each shade is then
        ' copied channel by channel, alpha included, into a WPF Color.
        Dim LightLightColor As System.Drawing.Color = System.Windows.Forms.ControlPaint.LightLight(DarkColor)
        Dim LightColor As System.Drawing.Color = System.Windows.Forms.ControlPaint.Light(DarkColor)
        Dim DarkDarkColor As System.Drawing.Color = System.Windows.Forms.ControlPaint.Dark(DarkColor)
        Dim DarkDarkDarkColor As System.Drawing.Color = System.Windows.Forms.ControlPaint.DarkDark(DarkColor)

        Dim pc_ll As System.Windows.Media.Color = System.Windows.Media.Color.FromArgb(LightLightColor.A, LightLightColor.R, LightLightColor.G, LightLightColor.B)
        Dim vc_l As System.Windows.Media.Color = System.Windows.Media.Color.FromArgb(LightColor.A, LightColor.R, LightColor.G, LightColor.B)
        Dim pc_d As System.Windows.Media.Color = System.Windows.Media.Color.FromArgb(DarkColor.A, DarkColor.R, DarkColor.G, DarkColor.B)
        Dim pc_dd As System.Windows.Media.Color = System.Windows.Media.Color.FromArgb(DarkDarkColor.A, DarkDarkColor.R, DarkDarkColor.G, DarkDarkColor.B)
        Dim vc_ddd As System.Windows.Media.Color = System.Windows.Media.Color.FromArgb(DarkDarkDarkColor.A, DarkDarkDarkColor.R, DarkDarkDarkColor.G, DarkDarkDarkColor.B)

        Dim pc_w As System.Windows.Media.Color = System.Windows.Media.Colors.White

        ' The palest shade sits at offset 0 and the unchanged tag colour at offset 0.5. With the
        ' default pad spread, everything past halfway along the axis stays the solid tag colour.
        Dim gs_ll As System.Windows.Media.GradientStop = New Windows.Media.GradientStop(pc_ll, 0.0)
        Dim gs_d As System.Windows.Media.GradientStop = New Windows.Media.GradientStop(pc_d, 0.5)

        Dim gsc As Windows.Media.GradientStopCollection = New Windows.Media.GradientStopCollection()
        gsc.Add(gs_ll)
        gsc.Add(gs_d)

        ' Points are relative to the bounds and overshoot them vertically. Offset 0 sits at y =
        ' -0.1, and offset 0.5 sits at y = -0.1 + 0.5 × 1.35 = 0.575. So the visible top edge is
        ' already about 7% (0.1 / 1.35) into the fade, and the lower 42% of the element is solid
        ' colour.
        Dim StartPoint As Windows.Point = New Windows.Point(0.5, -0.1)
        Dim EndPoint As Windows.Point = New Windows.Point(0.5, 1.25)

        Return New Windows.Media.LinearGradientBrush(gsc, StartPoint, EndPoint)
    End Function

    ''' <summary>
    ''' Flat-brush counterpart of GetBrushFromTag, with the same tags and a black fallback instead
    ''' of a white-to-black fade.
    ''' </summary>
    Private Function GetColourBrushFromTag(ByVal Tag As String) As Windows.Media.SolidColorBrush
        Select Case Tag
            Case "BalSheetTag" : Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Red)
            Case "IncStateTag" : Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Green)
            Case "Orange" : Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Orange)
            Case "Green" : Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LimeGreen)
            Case "Red" : Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Red)
            Case "Purple" : Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Magenta)
            Case "Yellow" : Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Yellow)
            Case "Turq" : Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Turquoise)

            Case Else
                Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)
        End Select
    End Function

    ''' <summary>
    ''' Returns whatever the target sends back, untouched, so a brush written back never becomes a
    ''' tag string.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
End Namespace
