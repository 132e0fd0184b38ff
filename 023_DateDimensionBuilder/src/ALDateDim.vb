Imports FENVELIN

''' <summary>
''' One day of a date-dimension table that ALDateDimGenerator wrote, keyed by date_key (the date as
''' yyyymmdd). The table name comes from the caller.
''' </summary>
Public Class ALDateDim
    Inherits CDataEntity

    Private mstrTableName As String

    Public Property Datevalue As Date
    Public Property FinYear As Integer
    Public Property FinQuarter As Integer
    Public Property FinQuarterTxt As String
    Public Property FinMonth As Integer
    Public Property FinMonthTxt As String
    Public Property FinWeekOfYear As Integer
    Public Property FinDayOfYear As Integer
    Public Property CalendarYear As Integer
    Public Property CalendarQuarter As Integer
    Public Property CalendarQuarterTxt As String
    Public Property CalendarMonthOfYear As Integer
    Public Property CalendarMonthOfYearTxt As String
    Public Property MonthName As String
    Public Property MonthNameShort As String
    Public Property CalendarWeekOfYear As Integer
    Public Property CalendarDayOfYear As Integer
    Public Property CalendarDayOfMonth As Integer
    Public Property DayName As String
    Public Property DayNameShort As String
    Public Property PublicHoliday As String
    Public Property PublicHolidayName As String
    Public Property IsWeekDay As String

    Public Sub New(ByVal ConnectionString As String, ByVal TableName As String)
        MyBase.New(TableName, "date_key", "ID", ConnectionString, True)
        mstrTableName = TableName
    End Sub

    ''' <summary>
    ''' The table's columns, in the order ALDateDimGenerator creates and fills them (after
    ''' date_key): column name, property name, SQL format.
    ''' </summary>
    Friend Shared ReadOnly Columns As Object(,) = {
        {"date_value", "Datevalue", CData.SQLFormatEnum.eDate},
        {"fin_year", "FinYear", CData.SQLFormatEnum.eNumber},
        {"fin_quarter", "FinQuarter", CData.SQLFormatEnum.eNumber},
        {"fin_quarter_txt", "FinQuarterTxt", CData.SQLFormatEnum.eString},
        {"fin_month", "FinMonth", CData.SQLFormatEnum.eNumber},
        {"fin_month_txt", "FinMonthTxt", CData.SQLFormatEnum.eString},
        {"fin_week_of_year", "FinWeekOfYear", CData.SQLFormatEnum.eNumber},
        {"fin_day_of_year", "FinDayOfYear", CData.SQLFormatEnum.eNumber},
        {"calendar_year", "CalendarYear", CData.SQLFormatEnum.eNumber},
        {"calendar_quarter", "CalendarQuarter", CData.SQLFormatEnum.eNumber},
        {"calendar_quarter_txt", "CalendarQuarterTxt", CData.SQLFormatEnum.eString},
        {"calendar_month_of_year", "CalendarMonthOfYear", CData.SQLFormatEnum.eNumber},
        {"calendar_month_of_year_txt", "CalendarMonthOfYearTxt", CData.SQLFormatEnum.eString},
        {"month_name", "MonthName", CData.SQLFormatEnum.eString},
        {"month_name_short", "MonthNameShort", CData.SQLFormatEnum.eString},
        {"calendar_week_of_year", "CalendarWeekOfYear", CData.SQLFormatEnum.eNumber},
        {"calendar_day_of_year", "CalendarDayOfYear", CData.SQLFormatEnum.eNumber},
        {"calendar_day_of_month", "CalendarDayOfMonth", CData.SQLFormatEnum.eNumber},
        {"day_name", "DayName", CData.SQLFormatEnum.eString},
        {"day_name_short", "DayNameShort", CData.SQLFormatEnum.eString},
        {"public_holiday", "PublicHoliday", CData.SQLFormatEnum.eString},
        {"public_holiday_name", "PublicHolidayName", CData.SQLFormatEnum.eString},
        {"is_week_day", "IsWeekDay", CData.SQLFormatEnum.eString}}

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New ALDateDim(ConnectionString, mstrTableName)
    End Function

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        For i As Integer = 0 To Columns.GetUpperBound(0)
            AddFieldPropertyMap(Columns(i, 0), Columns(i, 1), Columns(i, 2))
        Next
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        SetMasterRelationShip = Nothing
    End Function

End Class
