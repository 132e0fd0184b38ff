''' <summary>
''' Raises status-text and progress events for subscribers, then pumps pending window messages so
''' their UI can repaint mid-task.
''' </summary>
Public Class ProgressStatus

    Public Event Status(ByVal Stat As String)
    Public Sub SetStatus(ByVal Stat As String)
        'Raise event
        RaiseEvent Status(Stat)
        Application.DoEvents()

    End Sub


    Public Event Progress(ByVal Prog As Double)
    Public Sub SetProgress(ByVal Prog As Double)
        'Raise event
        RaiseEvent Progress(Prog)
        Application.DoEvents()
    End Sub


End Class
