' Writes diagnostic traces to log files. Numbered trace messages and name/value entries go to two
' separate CLogging instances. Each is created on first use and placed in the user data folder or,
' when IsAllarixBI is true, the shared folder. Module-level counters number the lines in each log
' and keep rising across calls. TraceTimer records a start time, TraceUnreleasedObjects reports
' which globals are Nothing, and DebugObject passes objects to an external debugger only while
' tracing is on.
Option Strict Off
Option Explicit On


Module modTracing

    ''' <summary>
    ''' gLogger and lCnt serve TraceLogMsg, and gSessionLogger and lSessionCnt serve TraceVariables,
    ''' so each log numbers its own lines.
    ''' </summary>
    Private gLogger As CLogging
    Private lCnt As Integer
    Private gSessionLogger As CLogging
    Private lSessionCnt As Integer
    ''' <summary>
    ''' The start tick and procedure name that TraceTimer records when EndProc is False.
    ''' </summary>
    Private gD1 As Integer
    Private gdMsg As String

    Public Sub TraceLogMsg(ByVal msg As String, Optional ByVal ActionType As String = "CALL ROUTINE")
        ' Errors are skipped, so a failure creating the logger or writing a line does not reach
        ' the caller.
        On Error Resume Next

        'In the main Initialize create and Initialize the logger
        If gLogger Is Nothing Then
            gLogger = New CLogging
            ' The log file name is the assembly name plus "_Trace.log"; only the folder differs
            ' between the two branches.
            If Not IsAllarixBI() Then
                gLogger.SetLogFile(WrapPath((GetUserDataFolder)) & My.Application.Info.AssemblyName & "_Trace.log", True)
            Else
                gLogger.SetLogFile(WrapPath(GetRaltazaBXSharedFolder()) & My.Application.Info.AssemblyName & "_Trace.log", True)
            End If

        End If

        lCnt = lCnt + 1
        ' For example, the third call with the default action type writes "3", tab, "CALL
        ' ROUTINE", tab, the message, " - " and the long time string.
        gLogger.LogMessage(CStr(lCnt) & vbTab & ActionType & vbTab & msg & " - " & Date.Now.ToLongTimeString)


    End Sub

    Public Sub TraceVariables(ByVal Name As String, ByVal value As String)
        ' There is no On Error Resume Next here, unlike TraceLogMsg, so errors from creating or
        ' writing the session log reach the caller.
        If gSessionLogger Is Nothing Then
            gSessionLogger = New CLogging
            If Not IsAllarixBI() Then
                gSessionLogger.SetLogFile(WrapPath((GetUserDataFolder)) & My.Application.Info.AssemblyName & "_Session.log", True)
            Else
                gSessionLogger.SetLogFile(WrapPath(GetRaltazaBXSharedFolder()) & My.Application.Info.AssemblyName & "_Session.log", True)
            End If
        End If

        lSessionCnt = lSessionCnt + 1
        ' Each entry is the counter, the name and the value, separated by tabs.
        gSessionLogger.LogMessage(CStr(lSessionCnt) & vbTab & Name & vbTab & value)
    End Sub


    Public Sub TraceTimer(ByVal ProcName As String, Optional ByVal EndProc As Boolean = False)

        Dim sTimerCaps As TIMECAPS

        timeGetDevCaps(sTimerCaps, Len(sTimerCaps))

        If Not EndProc Then
            ' timeGetTime gives milliseconds since system start. Call this once with EndProc False
            ' before calling it with True.
            gD1 = timeGetTime()
            gdMsg = ProcName

        Else
            Dim lngEndTime As Integer = timeGetTime()
        End If

    End Sub

    Public Sub TraceUnreleasedObjects(ByVal TraceFile As String)

        ' Each line records whether one global is Nothing, written as True or False by
        ' Boolean-to-string concatenation.
        SaveStringAsFile("GLOB Released : " & (GLOB Is Nothing), TraceFile, True)

        SaveStringAsFile("GData Released : " & (GData Is Nothing), TraceFile, True)

        SaveStringAsFile("GAPP Released : " & (GAPP Is Nothing), TraceFile, True)

        SaveStringAsFile("goIxsaNixFactory Released : " & (goIxsaNixFactory Is Nothing), TraceFile, True)

        SaveStringAsFile("GSesh Released : " & (GSesh Is Nothing), TraceFile, True)

        SaveStringAsFile("GSysVars Released : " & (GSysVars Is Nothing), TraceFile, True)

        SaveStringAsFile("GWSVariables Released : " & (GWSVariables Is Nothing), TraceFile, True)

        SaveStringAsFile("GProfiler Released : " & (GProfiler Is Nothing), TraceFile, True)

        SaveStringAsFile("ErrorStack Released : " & (ErrorStack Is Nothing), TraceFile, True)

        SaveStringAsFile("gobjUIConsole Released : " & (gobjUIConsole Is Nothing), TraceFile, True)

        SaveStringAsFile("GSECURER_REP Released : " & (GSECURER_REP Is Nothing), TraceFile, True)

        SaveStringAsFile("GSECURER_FLD Released : " & (GSECURER_FLD Is Nothing), TraceFile, True)


        SaveStringAsFile("GSECURER_CON Released : " & (GSECURER_CON Is Nothing), TraceFile, True)


        SaveStringAsFile("GSECURER_CNT Released : " & (GSECURER_CNT Is Nothing), TraceFile, True)


        SaveStringAsFile("GSECURER_ROT Released : " & (GSECURER_ROT Is Nothing), TraceFile, True)


        SaveStringAsFile("GSECURER_CTP Released : " & (GSECURER_CTP Is Nothing), TraceFile, True)


        'Make sure there are no unloaded forms that may be remaining
        SaveStringAsFile("Forms Count : " & My.Application.OpenForms.Count, TraceFile, True)

    End Sub


    Public Sub DebugObject(ByRef TheObject As Object, Optional ByVal Context As String = "", Optional ByVal Extra As String = "")

        Dim objectDebugger As Object

        ' Nothing is created or called unless tracing is on.
        If gblnTracing Then

            objectDebugger = TryGetObject("PLDEBUG.CDebugger", False, "CANT_GET_OBJECT")

            If Not (objectDebugger Is Nothing) Then
                ' Late-bound call, which works because Option Strict is Off; if TryGetObject
                ' returned Nothing the object is not passed anywhere.
                objectDebugger.DebugObject(TheObject, Context, Extra)
            End If

        End If

    End Sub


    Public Function GetSourcesafeProjectFolder() As String

        GetSourcesafeProjectFolder = "C:\VSS\CORE71\BI_CORE\"

    End Function

    ''' <summary>
    ''' Whether tracing is on for this run; the trace snap-in mode turns it on.
    ''' </summary>
    Public Property Tracing() As Boolean
        Get
            ' The same gblnTracing flag gates DebugObject.
            Return gblnTracing
        End Get
        Set(ByVal Value As Boolean)
            gblnTracing = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes a window or control event to the trace log.
    ''' </summary>
    Public Sub TraceEvent(ByVal msg As String)
        ' Event lines share the trace log and its counter with TraceLogMsg calls, told apart only
        ' by the "EVENT" action type.
        TraceLogMsg(msg, "EVENT")
    End Sub

End Module
