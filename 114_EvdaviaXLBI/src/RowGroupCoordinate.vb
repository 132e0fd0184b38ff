' Holds one band of consecutive worksheet rows: its first and last row, its outline level, a
' raw-data flag and a free tag. RowGroupCoordinates builds, shifts and reads these bands. The
' class checks nothing, so callers must keep EndRow at or after StartRow.
Imports ALXLBISDK.XLBI

Public Class RowGroupCoordinate

    ''' <summary>
    ''' Both row numbers are inclusive; a one-row band has EndRow equal to StartRow, as set by
    ''' InsertRowBeforeCoord and AppendRow.
    ''' </summary>
    Private mlngStartRow As Long
    Private mlngEndRow As Long
    Private mblnIsRawData As Boolean
    Private mintLevel As Short
    Private mobjTempTag As Object

    Public Property StartRow As Long
        Get
            Return mlngStartRow
        End Get
        Set(Value As Long)
            mlngStartRow = Value
        End Set
    End Property

    Public Property EndRow As Long
        Get
            Return mlngEndRow
        End Get
        Set(Value As Long)
            mlngEndRow = Value
        End Set
    End Property

    Public Property IsRawData As Boolean
        Get
            Return mblnIsRawData
        End Get
        Set(Value As Boolean)
            mblnIsRawData = Value
        End Set
    End Property

    Public Property Level As Short
        Get
            Return mintLevel
        End Get
        Set(Value As Short)
            mintLevel = Value
        End Set
    End Property

    Public Property TempTag As Object
        Get
            Return mobjTempTag
        End Get
        Set(value As Object)
            mobjTempTag = value
        End Set
    End Property

End Class
