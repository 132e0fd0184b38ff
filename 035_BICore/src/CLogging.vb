' Sends log messages and error reports to one of two places. When the program runs in a
' report-request launch mode and the session holds a RequestID, they go to the status of that
' request. Otherwise they go to a log file whose path is set through SetLogFile. LogError writes a
' fixed block of lines through LogMessage, so every line passes the same destination check.
' SetLogFile must be called before any file logging, because LogMessage raises FILE_NOT_SET while
' the path is empty.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.IO



Friend Class CLogging
	
	Enum eLogErrorStyles
		eSimple = 1
	End Enum
	
	Private mstrLogFile As String
	
	''' <summary>
	''' Stores the path for later LogMessage calls; with KillIfExists an existing file is deleted
	''' first so the log starts empty, otherwise new text goes into the file already there.
	''' </summary>
	Sub SetLogFile(ByVal value As String, Optional ByVal KillIfExists As Boolean = False)
		mstrLogFile = value
		If KillIfExists Then
			If DoesFileExist(mstrLogFile) Then
				Kill(mstrLogFile)
			End If
		End If
	End Sub
    ''' <summary>
    ''' True only when a session object exists and its RequestID compares greater than the empty
    ''' string, that is, holds some text.
    ''' </summary>
    Private Function IsRequestIDSet() As Boolean
        Dim lb As Boolean = False
        If Not GSesh Is Nothing Then
            If GSesh("RequestID") > "" Then
                lb = True
            End If
        End If
        Return lb
    End Function
    Sub LogMessage(ByVal strMessage As String)

        '''''''''''''''''''''''''''''''''''''''''''''''
        'ADD LOGGING TO A REQUEST IF WE ARE RUNNING ON
        'REPORT REQUEST
        '''''''''''''''''''''''''''''''''''''''''''''''
        If ((eLaunchMode = eRunMode.eRunReportRequest Or eLaunchMode = eRunMode.eRunReportRequestCmd) And IsRequestIDSet()) Then

            'MySession.Item("RequestID") is a String
            'UpdateRequestStatus expects an integer
            On Error Resume Next
            ' A failure here, including a RequestID that CInt cannot turn into a number, is caught
            ' by On Error Resume Next and written to the application log instead, so it does not
            ' stop the caller.
            UpdateRequestStatus(CInt(GSesh("RequestID")), strMessage)
            If Err.Number <> 0 Then
                'Log that we could not post to the assigned request
                My.Application.Log.WriteEntry("Could not update Request [" & GSesh("RequestID") & "]. Message was: " & strMessage & vbNewLine & "Error was : Description : " & Err.Description & ". Number : " & Err.Number, TraceEventType.Error)
            End If
            ' Turns error trapping back on so later errors in this method are not swallowed.
            On Error GoTo 0
        Else
            If Len(mstrLogFile) = 0 Then
                GLOB.CData.Errors("FILE_NOT_SET").RaiseMe()
            End If

            Dim blResult As Boolean

            ' Only in BICore mode is the log file's folder created when missing; if creation
            ' fails, blResult is False and the message is dropped without any error.
            If IsBICore() Then
                Dim DirToCreate As String = StripPathFromFile(mstrLogFile)
                If Not Directory.Exists(DirToCreate) Then
                    If CreateFolderRecursive(DirToCreate) Then
                        blResult = True
                    Else
                        blResult = False
                    End If
                Else
                    blResult = True
                End If
            Else
                blResult = True
            End If

            If blResult Then
                SaveStringAsFile(strMessage, mstrLogFile, True)
            End If
        End If

    End Sub
	
	Sub LogError(ByRef lngNumber As Integer, Optional ByRef strSource As String = "", Optional ByRef strDescription As String = "", Optional ByVal style As eLogErrorStyles = eLogErrorStyles.eSimple)

        '''''''''''''''''''''''''''''''''''''''''''''''
        'ADD LOGGING TO A REQUEST IF WE ARE RUNNING ON
        'REPORT REQUEST
        '''''''''''''''''''''''''''''''''''''''''''''''
        If ((eLaunchMode = eRunMode.eRunReportRequest Or eLaunchMode = eRunMode.eRunReportRequestCmd) And IsRequestIDSet()) Then
            'MySession.Item("RequestID") is a String
            'UpdateRequestStatus expects an integer
            On Error Resume Next
            ' The request is marked eCompleteFail with the number and description; strSource is
            ' not passed on.
            UpdateRequestStatus(CInt(GSesh("RequestID")), , lngNumber, strDescription, eRequestStatus.eCompleteFail)
            If Err.Number <> 0 Then
                'Log that we could not post to the assigned request
                My.Application.Log.WriteEntry("Could not update Request [" & GSesh("RequestID") & "] with error. Error was: " & strDescription & vbNewLine & "Update Error was : Description : " & Err.Description & ". Number : " & Err.Number, TraceEventType.Error)
            End If
            On Error GoTo 0
        Else
            ' Only eSimple produces output, so any other style value writes nothing. For example,
            ' error 5 from "Lib" gives a 100-dash line, a timestamp and another dash line, then
            ' "Native Error Number: [5]", "Source Library: [Lib]", the text and a blank line. Each
            ' of these lines is written by its own LogMessage call.
            If style = eLogErrorStyles.eSimple Then
                LogMessage(New String("-"c, 100))
                LogMessage("Error Logged At: " & Now)
                LogMessage(New String("-"c, 100))
                LogMessage("Native Error Number: [" & lngNumber & "]")
                LogMessage("Source Library: [" & strSource & "]")
                LogMessage("Error Text: [" & strDescription & "]")
                LogMessage(vbNewLine)
            End If
        End If
    End Sub
	
	ReadOnly Property LogFileName() As String
		Get
			LogFileName = mstrLogFile
		End Get
	End Property
	
End Class
