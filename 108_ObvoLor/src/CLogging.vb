' Writes messages to a log file whose path must first be set with SetLogFile, since LogMessage
' raises the FILE_NOT_SET error while the path is empty. LogError formats one error as a block of
' lines and sends each through LogMessage.
Option Explicit On
Friend Class CLogging
    Private mstrLogFile As String
    Enum eLogErrorStyles
        eSimple = 1
    End Enum
    '
    Public Sub SetLogFile(ByVal value As String, Optional ByVal KillIfExists As Boolean = False)
        mstrLogFile = value
        If KillIfExists Then
            ' With KillIfExists set, any existing file at the new path is deleted before logging
            ' begins.
            If DoesFileExist(mstrLogFile, False) Then
                Kill(mstrLogFile)
            End If
        End If
    End Sub
    '
    Public Sub LogMessage(ByVal strMessage As String)
        If Len(mstrLogFile) = 0 Then Call GLOB.CData.Errors("FILE_NOT_SET").RaiseMe()
        SaveStringAsFile(strMessage, mstrLogFile, True)
    End Sub
    '
    Public Sub LogError(ByVal lngNumber As Long, _
                        ByVal strSource As String, _
                        ByVal strDescription As String, _
                        Optional ByVal style As eLogErrorStyles = eLogErrorStyles.eSimple)
        ' Only the eSimple style produces output.
        If style = eLogErrorStyles.eSimple Then
            ' Inserting "-" 100 times gives a separator of 100 hyphens.
            LogMessage(New Text.StringBuilder(100).Insert(0, "-", 100).ToString)
            LogMessage("Error Logged At: " & Now)
            LogMessage(New Text.StringBuilder(100).Insert(0, "-", 100).ToString)
            LogMessage("Native Error Number: [" & lngNumber & "]")
            LogMessage("Source Library: [" & strSource & "]")
            LogMessage("Error Text: [" & strDescription & "]")
            LogMessage(vbCrLf)
        End If
    End Sub
    '
    ReadOnly Property LogFileName() As String
        Get
            LogFileName = mstrLogFile
        End Get
    End Property
End Class
