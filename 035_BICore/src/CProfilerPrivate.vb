Option Strict Off
Option Explicit On

''' <summary>
''' Execution profile of a run: each progress event with its time, written as a tab-separated
''' line to a profile file in the user data folder.
''' </summary>
Friend Class CProfilerPrivate
    Private mstrProfilePath As String

    Public Sub New()
        SetProfilePath()
    End Sub

    ''' <summary>
    ''' Starts a new profile file, named by the time of the call.
    ''' </summary>
    Public Sub SetProfilePath()
        mstrProfilePath = WrapPath(GetUserDataFolder()) & "Profile_" & Strings.Format(Now, "yyyyMMdd_HHmmss") & ".txt"
    End Sub

    Public Function GetProfilePath() As String
        Return mstrProfilePath
    End Function

    Public Sub LogEvent(ByVal EventText As String, ByVal EventTime As Date)
        System.IO.File.AppendAllText(mstrProfilePath, Strings.Format(EventTime, "yyyy/MM/dd HH:mm:ss") & vbTab & EventText & vbCrLf)
    End Sub
End Class
