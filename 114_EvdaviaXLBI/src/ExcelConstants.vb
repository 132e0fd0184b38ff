' Stands in for the Excel constants the renderer passes to Excel by name (Excel's own numbers).
Public Enum EnumBorderIndex
    xlEdgeLeft = 7
    xlEdgeTop = 8
    xlEdgeBottom = 9
    xlEdgeRight = 10
End Enum

Public Enum EnumBorderLineStyle
    xlContinuous = 1
    xlDash = -4115
    xlDashDot = 4
    xlDashDotDot = 5
    xlDot = -4118
    xlDouble = -4119
    xlLineStyleNone = -4142
    xlSlantDashDot = 13
End Enum

Public Enum EnumHorizontalAlignment
    xlLeft = -4131
    xlRight = -4152
    xlCenter = -4108
End Enum

Public Enum EnumVerticalAlignment
    xlTop = -4160
    xlBottom = -4107
    xlCenter = -4108
End Enum

Friend Module XlApplicationInternational
    Public Const xlDecimalSeparator As Integer = 3
    Public Const xlListSeparator As Integer = 5
End Module

Namespace Global.ALXLBISDK
    Public Enum ALPivotFieldOrientation
        ALPivotPageField = 3
    End Enum

    Public Enum ALInsertShiftDirection
        ALShiftDown = -4121
    End Enum
End Namespace
