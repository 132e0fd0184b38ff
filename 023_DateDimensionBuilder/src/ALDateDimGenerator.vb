Imports System.Data.Common
Imports FENVELIN
Imports GARMEFEN

''' <summary>
''' Writes a date-dimension table: one row per day for a number of years from FromDate, which is
''' taken as the first day of a financial year. Days that match a row of the public holiday table
''' (day and month, in every year when its years are empty or 0, else in the years it lists) are
''' flagged with the holiday's name.
''' </summary>
Public Class ALDateDimGenerator

    Private mstrConnectionString As String
    Private mstrTableName As String
    Private mdatFromDate As Date
    Private mlngYears As Long
    Private mblnDropTable As Boolean
    Private mblnDeleteAllFirst As Boolean
    Private mstrPublicHolidayTableName As String
    Private mblnSQLServerMode As Boolean

    Public Sub New(ByVal ConnectionString As String, ByVal TableName As String, ByVal FromDate As Date, ByVal Years As Long, ByVal DropTable As Boolean, ByVal DeleteAllFirst As Boolean, ByVal PublicHolidayTableName As String, ByVal SQLServerMode As Boolean)
        mstrConnectionString = ConnectionString
        mstrTableName = TableName
        mdatFromDate = FromDate.Date
        mlngYears = Years
        mblnDropTable = DropTable
        mblnDeleteAllFirst = DeleteAllFirst
        mstrPublicHolidayTableName = PublicHolidayTableName
        mblnSQLServerMode = SQLServerMode
    End Sub

    ''' <summary>
    ''' Drops the table first when asked, creates it when missing, and replaces the rows of the
    ''' generated days (all rows when DeleteAllFirst), in one transaction.
    ''' </summary>
    Public Sub Generate()
        Dim datTo As Date = mdatFromDate.AddYears(CInt(mlngYears))
        Dim objData As New CData(mstrConnectionString)

        If mblnDropTable AndAlso objData.TableExists(mstrTableName) Then objData.ExecTransaction("DROP TABLE " & mstrTableName)
        If Not objData.TableExists(mstrTableName) Then objData.ExecTransaction(GetCreateTableSQL())

        Dim lstHolidays As New ArrayList
        If objData.TableExists(mstrPublicHolidayTableName) Then lstHolidays = New ALPublicHoliday(mstrConnectionString, mstrPublicHolidayTableName).GetListOf()

        Dim con As DbConnection = objData.Connection
        Dim trn As DbTransaction = con.BeginTransaction()
        Try
            Dim cmd As DbCommand = con.CreateCommand()
            cmd.Transaction = trn
            If mblnDeleteAllFirst Then
                cmd.CommandText = "DELETE FROM " & mstrTableName
            Else
                cmd.CommandText = "DELETE FROM " & mstrTableName & " WHERE date_key >= " & DateKey(mdatFromDate) & " AND date_key < " & DateKey(datTo)
            End If
            cmd.ExecuteNonQuery()

            Dim strCols As String = "date_key"
            Dim strVals As String = "?"
            For i As Integer = 0 To ALDateDim.Columns.GetUpperBound(0)
                strCols &= ", " & ALDateDim.Columns(i, 0)
                strVals &= ", ?"
            Next
            cmd.CommandText = "INSERT INTO " & mstrTableName & " (" & strCols & ") VALUES (" & strVals & ")"

            Dim datDay As Date = mdatFromDate
            Do While datDay < datTo
                Dim objDay As ALDateDim = GetDay(datDay, lstHolidays)
                cmd.Parameters.Clear()
                AddParameter(cmd, DateKey(datDay))
                For i As Integer = 0 To ALDateDim.Columns.GetUpperBound(0)
                    AddParameter(cmd, CallByName(objDay, ALDateDim.Columns(i, 1), CallType.Get))
                Next
                cmd.ExecuteNonQuery()
                datDay = datDay.AddDays(1)
            Loop
            trn.Commit()
        Catch
            trn.Rollback()
            Throw
        Finally
            objData.DisConnect()
        End Try
    End Sub

    ''' <summary>
    ''' The financial year starts on the month and day of FromDate and is named by the calendar
    ''' year it ends in; its months are periods 1 to 12 and its weeks count from its first day.
    ''' </summary>
    Private Function GetDay(ByVal datDay As Date, ByVal lstHolidays As ArrayList) As ALDateDim
        Dim objDay As New ALDateDim(mstrConnectionString, mstrTableName)
        Dim intYearsIn As Integer = CInt(Math.Floor(DateDiff(DateInterval.Month, mdatFromDate, datDay) / 12))
        If mdatFromDate.AddYears(intYearsIn) > datDay Then intYearsIn -= 1
        Dim datFinStart As Date = mdatFromDate.AddYears(intYearsIn)
        With objDay
            .Datevalue = datDay
            .FinYear = datFinStart.AddYears(1).AddDays(-1).Year
            .FinMonth = CInt(DateDiff(DateInterval.Month, datFinStart, datDay)) + If(datDay.Day < datFinStart.Day, 0, 1)
            .FinMonthTxt = "P" & .FinMonth.ToString("00")
            .FinQuarter = (.FinMonth - 1) \ 3 + 1
            .FinQuarterTxt = "Q" & .FinQuarter
            .FinDayOfYear = CInt((datDay - datFinStart).TotalDays) + 1
            .FinWeekOfYear = (.FinDayOfYear - 1) \ 7 + 1
            .CalendarYear = datDay.Year
            .CalendarMonthOfYear = datDay.Month
            .CalendarMonthOfYearTxt = "P" & datDay.Month.ToString("00")
            .CalendarQuarter = (datDay.Month - 1) \ 3 + 1
            .CalendarQuarterTxt = "Q" & .CalendarQuarter
            .MonthName = Microsoft.VisualBasic.MonthName(datDay.Month)
            .MonthNameShort = Microsoft.VisualBasic.MonthName(datDay.Month, True)
            .CalendarWeekOfYear = DatePart(DateInterval.WeekOfYear, datDay)
            .CalendarDayOfYear = datDay.DayOfYear
            .CalendarDayOfMonth = datDay.Day
            .DayName = WeekdayName(Weekday(datDay))
            .DayNameShort = WeekdayName(Weekday(datDay), True)
            .IsWeekDay = If(datDay.DayOfWeek = DayOfWeek.Saturday Or datDay.DayOfWeek = DayOfWeek.Sunday, "N", "Y")
            .PublicHoliday = "N"
            .PublicHolidayName = ""
            For Each objHoliday As ALPublicHoliday In lstHolidays
                Dim strYears As String = Trim(objHoliday.Years & "")
                If objHoliday.Day = datDay.Day AndAlso objHoliday.Month = datDay.Month AndAlso
                   (strYears = "" OrElse strYears = "0" OrElse Array.IndexOf(Split(Replace(strYears, " ", ""), ","), CStr(datDay.Year)) >= 0) Then
                    .PublicHoliday = "Y"
                    .PublicHolidayName = objHoliday.Name
                End If
            Next
        End With
        Return objDay
    End Function

    Private Function GetCreateTableSQL() As String
        Dim strSQL As String = "CREATE TABLE " & mstrTableName & " (date_key INTEGER NOT NULL PRIMARY KEY"
        For i As Integer = 0 To ALDateDim.Columns.GetUpperBound(0)
            Select Case ALDateDim.Columns(i, 2)
                Case CData.SQLFormatEnum.eDate
                    strSQL &= ", " & ALDateDim.Columns(i, 0) & If(mblnSQLServerMode, " DATETIME", " DATE")
                Case CData.SQLFormatEnum.eNumber
                    strSQL &= ", " & ALDateDim.Columns(i, 0) & " INTEGER"
                Case Else
                    strSQL &= ", " & ALDateDim.Columns(i, 0) & " VARCHAR(50)"
            End Select
        Next
        Return strSQL & ")"
    End Function

    Private Shared Function DateKey(ByVal datDay As Date) As Integer
        Return datDay.Year * 10000 + datDay.Month * 100 + datDay.Day
    End Function

    Private Shared Sub AddParameter(ByVal cmd As DbCommand, ByVal Value As Object)
        Dim prm As DbParameter = cmd.CreateParameter()
        prm.Value = Value
        cmd.Parameters.Add(prm)
    End Sub

End Class
