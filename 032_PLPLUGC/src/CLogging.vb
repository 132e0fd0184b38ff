Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports PLPLUGC.modCommonExtensions
Imports PLPLUGC.modCommonExtensionsIII
Imports PLPLUGC.modPLPLUGC
''' <summary>
''' Writes messages and formatted error entries to one log file. The path must be set before
''' anything is logged.
''' </summary>
Class CLogging

    Public Enum eLogErrorStyles
        eSimple = 1
    End Enum

    Private mstrLogFile As String


    ' *************************************************************************************************
    ' Routine:      SetLogFile
    ' Arguments:    value - full path of the log file
    '               KillIfExists - delete the file if it already exists
    ' Description:  Sets the active log file
    ' *************************************************************************************************
    Sub SetLogFile(ByVal value As String, Optional ByVal KillIfExists As Boolean = False)
        ' The path is stored even when the file is not deleted. KillIfExists removes an existing
        ' file so the log starts empty.
        mstrLogFile = value

        If KillIfExists Then
            If DoesFileExist(mstrLogFile, False) Then
                Kill(mstrLogFile)
            End If
        End If
    End Sub

    ' *************************************************************************************************
    ' Routine:      LogMessage
    ' Arguments:    Message - item to log
    ' Description:  Appends the message to the log file.
    ' *************************************************************************************************
    Public Sub LogMessage(ByVal strMessage As String)
        ' An unset path is reported through FILE_NOT_SET before any write is attempted.
        If Len(mstrLogFile) = 0 Then
            GLOB.CData.Errors("FILE_NOT_SET").RaiseMe()
        End If
        SaveStringAsFile(strMessage, mstrLogFile, True)
    End Sub

    ' *************************************************************************************************
    ' Routine:      LogError
    ' Arguments:    Number - Native Error Number
    '               Source - Generating Library/Object
    '               Description - Error Description
    '               Style - Log Error Style
    ' Description:  Logs specified info in the desired style to format to the associated log.
    '               The default style is eSimple.
    ' *************************************************************************************************
    Sub LogError(ByVal lngNumber As Long, ByVal strSource As String, ByVal strDescription As String, Optional ByVal style As eLogErrorStyles = eLogErrorStyles.eSimple)
        ' Only eSimple writes an entry. Any other style value writes nothing.
        If style = eLogErrorStyles.eSimple Then
            ' Inserting "-" 100 times gives a rule of 100 hyphens above and below the time stamp.
            LogMessage(New Text.StringBuilder(100).Insert(0, "-", 100).ToString)
            LogMessage("Error Logged At: " & Now)
            LogMessage(New Text.StringBuilder(100).Insert(0, "-", 100).ToString)
            LogMessage("Native Error Number: [" & lngNumber & "]")
            LogMessage("Source Library: [" & strSource & "]")
            LogMessage("Error Text: [" & strDescription & "]")
            LogMessage(vbCrLf) ' add blank line
        End If
    End Sub

    ' *************************************************************************************************
    ' Routine:      LogFileName
    ' Description:  Returns the full path name of the currently active logfile.
    ' *************************************************************************************************
    ReadOnly Property LogFileName() As String
        Get
            LogFileName = mstrLogFile
        End Get
    End Property

End Class
