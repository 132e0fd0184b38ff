' Stands in for Format of Microsoft.VisualBasic.Compatibility.VB6.Support of the VB6 compatibility
' library: VB6's Format with VB6's date tokens (d, m, y, h, n, s, w, q, AM/PM; m after an hour
' token is minutes; case-insensitive), VB6's named formats and its numeric formats.
Imports System.Globalization
Imports System.Text

Namespace VB6

    Partial Public Module Support

        Private ReadOnly NamedFormats As String() = {"general number", "currency", "fixed", "standard", "percent", "scientific",
            "yes/no", "true/false", "on/off", "general date", "long date", "medium date", "short date", "long time", "medium time", "short time"}

        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "",
                               Optional ByVal DayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday,
                               Optional ByVal WeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If Style Is Nothing Then Style = ""
            Dim Value As Object = Expression

            If TypeOf Value Is String Then
                Dim Text As String = CStr(Value)
                If IsDateStyle(Style) AndAlso IsDate(Text) Then
                    Value = CDate(Text)
                ElseIf IsNumeric(Text) Then
                    Value = CDbl(Text)
                Else
                    Return Text
                End If
            End If

            If Array.IndexOf(NamedFormats, Style.ToLowerInvariant()) >= 0 Then Return Strings.Format(Value, Style)
            If Style = "" Then Return CStr(Value)
            If TypeOf Value Is Date Then Return FormatDate(CDate(Value), Style, DayOfWeek, WeekOfYear)
            If IsDateStyle(Style) AndAlso IsNumeric(Value) Then Return FormatDate(Date.FromOADate(CDbl(Value)), Style, DayOfWeek, WeekOfYear)
            If IsNumeric(Value) Then Return Strings.Format(Value, Style)
            Return CStr(Value)
        End Function

        ''' <summary>True when the style holds a date or time token outside quotes and escapes.</summary>
        Private Function IsDateStyle(ByVal Style As String) As Boolean
            Dim i As Integer = 0
            While i < Style.Length
                Dim c As Char = Style(i)
                If c = """"c Then
                    i = Style.IndexOf(""""c, i + 1)
                    If i < 0 Then Return False
                ElseIf c = "\"c Then
                    i += 1
                ElseIf "dmyhnswqc".IndexOf(Char.ToLowerInvariant(c)) >= 0 Then
                    Return True
                End If
                i += 1
            End While
            Return False
        End Function

        Private Function RunLength(ByVal Style As String, ByVal Start As Integer) As Integer
            Dim c As Char = Char.ToLowerInvariant(Style(Start))
            Dim n As Integer = 1
            While Start + n < Style.Length AndAlso Char.ToLowerInvariant(Style(Start + n)) = c
                n += 1
            End While
            Return n
        End Function

        Private Function FormatDate(ByVal Value As Date, ByVal Style As String, ByVal DayOfWeek As FirstDayOfWeek, ByVal WeekOfYear As FirstWeekOfYear) As String
            Dim dtf As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
            Dim Lower As String = Style.ToLowerInvariant()
            Dim TwelveHour As Boolean = Lower.Contains("am/pm") OrElse Lower.Contains("a/p") OrElse Lower.Contains("ampm")
            Dim sb As New StringBuilder()
            Dim LastWasHour As Boolean = False
            Dim i As Integer = 0

            While i < Style.Length
                Dim c As Char = Style(i)
                Dim lc As Char = Char.ToLowerInvariant(c)
                Dim n As Integer = RunLength(Style, i)

                If c = """"c Then
                    Dim EndQuote As Integer = Style.IndexOf(""""c, i + 1)
                    If EndQuote < 0 Then EndQuote = Style.Length
                    sb.Append(Style, i + 1, EndQuote - i - 1)
                    i = EndQuote + 1
                    Continue While
                ElseIf c = "\"c Then
                    If i + 1 < Style.Length Then sb.Append(Style(i + 1))
                    i += 2
                    Continue While
                ElseIf Lower.Substring(i).StartsWith("am/pm") Then
                    Dim s As String = If(Value.Hour < 12, "AM", "PM")
                    sb.Append(If(Style.Substring(i, 2) = "am", s.ToLowerInvariant(), s))
                    i += 5
                    Continue While
                ElseIf Lower.Substring(i).StartsWith("a/p") Then
                    Dim s As String = If(Value.Hour < 12, "A", "P")
                    sb.Append(If(c = "a"c, s.ToLowerInvariant(), s))
                    i += 3
                    Continue While
                ElseIf Lower.Substring(i).StartsWith("ampm") Then
                    sb.Append(If(Value.Hour < 12, dtf.AMDesignator, dtf.PMDesignator))
                    i += 4
                    Continue While
                End If

                Select Case lc
                    Case "d"c
                        n = Math.Min(n, 6)
                        Select Case n
                            Case 1 : sb.Append(Value.Day)
                            Case 2 : sb.Append(Value.Day.ToString("00"))
                            Case 3 : sb.Append(dtf.GetAbbreviatedDayName(Value.DayOfWeek))
                            Case 4 : sb.Append(dtf.GetDayName(Value.DayOfWeek))
                            Case 5 : sb.Append(Value.ToString(dtf.ShortDatePattern, dtf))
                            Case 6 : sb.Append(Value.ToString(dtf.LongDatePattern, dtf))
                        End Select
                        LastWasHour = False
                    Case "m"c
                        n = Math.Min(n, 4)
                        If LastWasHour AndAlso n <= 2 Then
                            sb.Append(If(n = 1, Value.Minute.ToString(), Value.Minute.ToString("00")))
                        Else
                            Select Case n
                                Case 1 : sb.Append(Value.Month)
                                Case 2 : sb.Append(Value.Month.ToString("00"))
                                Case 3 : sb.Append(dtf.GetAbbreviatedMonthName(Value.Month))
                                Case 4 : sb.Append(dtf.GetMonthName(Value.Month))
                            End Select
                        End If
                        LastWasHour = False
                    Case "y"c
                        If n >= 4 Then
                            n = 4 : sb.Append(Value.Year.ToString("0000"))
                        ElseIf n >= 2 Then
                            n = 2 : sb.Append((Value.Year Mod 100).ToString("00"))
                        Else
                            sb.Append(Value.DayOfYear)
                        End If
                        LastWasHour = False
                    Case "h"c
                        n = Math.Min(n, 2)
                        Dim h As Integer = Value.Hour
                        If TwelveHour Then
                            h = h Mod 12
                            If h = 0 Then h = 12
                        End If
                        sb.Append(If(n = 1, h.ToString(), h.ToString("00")))
                        LastWasHour = True
                    Case "n"c
                        n = Math.Min(n, 2)
                        sb.Append(If(n = 1, Value.Minute.ToString(), Value.Minute.ToString("00")))
                        LastWasHour = False
                    Case "s"c
                        n = Math.Min(n, 2)
                        sb.Append(If(n = 1, Value.Second.ToString(), Value.Second.ToString("00")))
                        LastWasHour = False
                    Case "w"c
                        n = Math.Min(n, 2)
                        If n = 1 Then
                            sb.Append(Weekday(Value, DayOfWeek))
                        Else
                            sb.Append(DatePart(DateInterval.WeekOfYear, Value, DayOfWeek, WeekOfYear))
                        End If
                        LastWasHour = False
                    Case "q"c
                        n = 1
                        sb.Append((Value.Month - 1) \ 3 + 1)
                        LastWasHour = False
                    Case "c"c
                        n = 1
                        sb.Append(Strings.Format(Value, "General Date"))
                        LastWasHour = False
                    Case "t"c
                        If n >= 5 Then
                            n = 5 : sb.Append(Value.ToString(dtf.LongTimePattern, dtf))
                        Else
                            sb.Append(Style, i, n)
                        End If
                    Case "/"c
                        n = 1 : sb.Append(dtf.DateSeparator)
                    Case ":"c
                        n = 1 : sb.Append(dtf.TimeSeparator)
                    Case Else
                        n = 1 : sb.Append(c)
                End Select
                i += n
            End While
            Return sb.ToString()
        End Function

    End Module

End Namespace
