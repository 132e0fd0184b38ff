Option Explicit On

Friend Module modResource

    'this flags tracing
    Public gblnTracing As Boolean

    '=============================================
    '  THIS IS THE INTERFACE TO SI.NET
    Public Const CLSID_COM_BRIDGE As String = "SI.NET4.COM.Bridge"

    Public Sub TraceLogMsg(msg As String, Optional ActionType As String = "CALL ROUTINE")
    End Sub


    '---------------------------------------------
    '   Get the string resource class
    '----------------------------------------------
    Public GRES As CResxGALVALIO

    ''' <summary>
    ''' Always returns False, so any caller that branches on this always takes its False path.
    ''' </summary>
    Public Function IsAllarixBI() As Boolean
        IsAllarixBI = False
    End Function

End Module
