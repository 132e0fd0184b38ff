' Helpers for building SQL text: detecting a WHERE keyword in a join string, and turning doubled
' single quotes back into single ones except in SQL-92 date and time escapes.
Option Strict Off
Option Explicit On


Module modSchema

    Public Function DoesContainWhereClause(ByVal Join As String) As Boolean
        Join = UCase(Join)
        ' WHERE is matched case-insensitively only with a space or CRLF on each side, so a tab, or
        ' WHERE at the very start, is not detected.
        DoesContainWhereClause = InStr(Join, " WHERE ") > 0 Or InStr(Join, vbCrLf & "WHERE ") > 0 Or InStr(Join, " WHERE" & vbCrLf) > 0 Or InStr(Join, vbCrLf & "WHERE" & vbCrLf) > 0
    End Function

    Public Const ANSI_92_HOLDER As String = "ANSI92"
    Public Const SQL_92_DATE_ESCAPE_SEQ As String = "{d 'YYYY-MM-DD'}"
    Public Const SQL_92_TIME_ESCAPE_SEQ As String = "{t 'hh:mm:ss'}"
    Public Const SQL_92_DATETIME_ESCAPE_SEQ As String = "{ts 'YYYY-MM-DD hh:mm:ss'}"

    Public Function ReplaceSingleQuotes(ByVal Value As Object) As Object
        ' Values starting with {d ', {t ' or {ts ' keep their quotes; others have '' replaced by
        ' ', so O''Brien becomes O'Brien.
        If Not (Value Like Left(SQL_92_DATE_ESCAPE_SEQ, 4) & "*" Or Value Like Left(SQL_92_TIME_ESCAPE_SEQ, 4) & "*" Or Value Like Left(SQL_92_DATETIME_ESCAPE_SEQ, 5) & "*") Then Value = Replace(Value, "''", "'")
        ReplaceSingleQuotes = Value
    End Function

End Module
