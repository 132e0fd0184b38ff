''' <summary>
''' Reports an exception by showing only its message in a message box under a fixed caption, with
''' caller-chosen buttons and icon, and returns the pressed button.
''' </summary>
Module ErrorHandler


    Public Function AppErrorHandle(ByRef ex As Exception, Optional ByVal DisplayTitle As String = "", _
    Optional ByVal MsgIcon As MessageBoxIcon = MessageBoxIcon.Exclamation, _
    Optional ByVal MsgBoxButtons As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult

        Dim result As DialogResult
        result = MessageBox.Show(ex.Message, "Date Dimension Builder", MsgBoxButtons, MsgIcon)
        Return result
    End Function

End Module
