' Appends a timestamped entry to a log file named after the running executable, and falls back to
' the Windows event log when that file cannot be written.
Imports System.IO
Imports System.Windows.Forms

Module modLog

    Public Sub LogEvent(ByVal strLogMessage As String, ByVal strType As String)
        Dim strLogFile As String

        ' The log sits next to the program: an executable named Tool.exe logs to Tool.log in the
        ' same folder.
        strLogFile = Path.ChangeExtension(Application.ExecutablePath, ".log")

        Try
            Using w As StreamWriter = File.AppendText(strLogFile)

                LogError(strLogMessage, strType, w)
                w.Close()
            End Using
        Catch
            ' Any failure to write the file lands here. The event source is created on first use,
            ' and the entry records both the log file path and the message that could not be
            ' logged.
            Dim errEventLog As New EventLog()
            If Not EventLog.SourceExists("Evdavia Web Application") Then
                EventLog.CreateEventSource("Evdavia Web Application", "Evdavia Web Application Log")
            End If
            errEventLog.Source = "Evdavia Web Application"
            Dim strErrMessage As String = Err.Description
            errEventLog.WriteEntry("Unable to log to " & strLogFile & " due to the following error: " & strErrMessage & Environment.NewLine & _
                                "Attempted to log the following: " & strLogMessage, EventLogEntryType.Error)
        End Try
    End Sub

    Private Sub LogError(ByVal logMessage As String, ByVal strType As String, ByVal w As TextWriter)
        ' strType is written twice, so a type of Error gives the line "Error: Error". The time,
        ' the date, the message and a separator line follow it.
        w.Write(vbNewLine & strType & ": ")
        w.WriteLine(strType)
        w.WriteLine("{0} {1}", DateTime.Now.ToLongTimeString, _
                    DateTime.Now.ToLongDateString())
        w.WriteLine("  :")
        w.WriteLine("  :{0}", logMessage)
        w.WriteLine("-------------------------------")
        ' Update the underlying file.
        w.Flush()
    End Sub
End Module
