''' <summary>
''' Runs external expand and compress programs as hidden processes and turns their exit codes into
''' True or a raised error. Each function builds a quoted command line and waits on ShellAndWait for
''' the exit code. It then maps that code to a message, and on failure raises vbObjectError with the
''' full command appended to the message.
''' </summary>
Module modCompress

    Public Function Uncompress(ExpandEXE As String, CABFile As String, DestFile As String, Optional ExpandAllIfMultiFileCAB As Boolean = False, Optional OutputRedirectionFile As String = "") As Boolean
        Dim strCommand As String
        Dim lngErrorLevel As Long
        Dim strError As String

        strError = ""

        Call modCommonExtensionsIII.DoesFileExist(ExpandEXE, True)
        ' Each of the three paths is wrapped in double quotes so that paths containing spaces stay
        ' single arguments.
        strCommand = """" & ExpandEXE & """ """ & CABFile & """ """ & DestFile & """"

        If ExpandAllIfMultiFileCAB Then
            ' The -F:* switch selects every file in the cabinet instead of a single one.
            strCommand = strCommand & " -F:*"
        End If
        If OutputRedirectionFile > "" Then
            strCommand = strCommand & " > """ & OutputRedirectionFile & """"
        End If

        ' Redirection with > is a shell feature, so when an output file is given the command runs
        ' through the comspec interpreter with /c and an extra pair of outer quotes; otherwise it
        ' is launched directly.
        If OutputRedirectionFile > "" Then
            lngErrorLevel = ShellAndWait(Environ("comspec") & " /c """ & strCommand & """", vbHide)
        Else
            lngErrorLevel = ShellAndWait(strCommand, vbHide)
        End If

        ' Exit code 0 leaves strError empty and counts as success, while 1 and -1 get fixed
        ' messages; any other code is reported with its number, so 5 gives "Unknown error. Exit
        ' Code = 5".
        Select Case lngErrorLevel
            Case 1
                strError = "No files specified."
            Case -1
                strError = "Can't open input file."
            Case 0
            Case Else
                strError = "Unknown error. Exit Code = " & lngErrorLevel
        End Select

        If Len(strError) > 0 Then
            strError = "Expand.exe Error: " & strError & vbCrLf & _
                       "  The command specified was " & strCommand
            Uncompress = False
            'we raise an error because we want ot be able to trap specific
            'causes, and we need to know the user-specified DestFile
            Err.Raise(vbObjectError, "EXPAND", _
                            strError)
        Else
            Uncompress = True
        End If

    End Function

    Public Function Compress(CompressEXE As String, ToCompress As String, CompressedFile As String) As Boolean

        Dim strCommand As String
        Dim strError As String
        Dim lngErrorLevel As Long
        Dim blnCabArc As Boolean

        strError = ""

        ' The match is a case-insensitive substring test, so any path containing CABARC.EXE uses
        ' CabArc's N syntax with the cabinet before the source; otherwise the source comes first.
        If InStr(UCase$(CompressEXE), "CABARC.EXE") Then
            blnCabArc = True
            strCommand = CompressEXE & " N """ & CompressedFile & """ """ & ToCompress & """"
        Else
            strCommand = CompressEXE & " """ & ToCompress & """ """ & CompressedFile & """"
        End If

        lngErrorLevel = ShellAndWait(strCommand, vbHide)

        If blnCabArc Then
            ' For CabArc, only exit code 1 is treated as failure, and other nonzero codes pass as
            ' success.
            Select Case lngErrorLevel
                Case 0
                Case 1
                    strError = "Unknown error."
            End Select
        Else
            Select Case lngErrorLevel
                Case 1
                    strError = "No files specified."
                Case -1
                    strError = "Can't open input file."
                Case 0
                Case Else
                    strError = "Unknown error."
            End Select
        End If

        If Len(strError) > 0 Then
            ' The message names the tool according to which command syntax was chosen above.
            strError = IIf(blnCabArc, "CabArc.exe", "Compress.exe") & _
                       " Error: " & strError & vbCrLf & _
                       "  The command specified was " & _
                       strCommand
            Compress = False
            Err.Raise(vbObjectError, "COMPRESS", _
                        strError)
        Else
            Compress = True
        End If

    End Function

End Module
