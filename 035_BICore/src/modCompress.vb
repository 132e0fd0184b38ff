Module modCompress

    ''' <summary>
    '''     expands the given .cab file (normally uses expand.exe for XP's expand.dll).
    ''' </summary>
    ''' <param name="ExpandEXE"> path to expand.exe (XP's DLL) to use.</param>
    ''' <param name="CABFile"> the path to the .cab file to extract.</param>
    ''' <param name="DestFile"> path to either file or directory to extract to.</param>
    ''' <param name="OutputRedirectionFile">  the file to redirect ouput to</param>
    ''' <returns>True or False.</returns>
    Public Function Uncompress(ExpandEXE As String, CABFile As String, DestFile As String,
                               Optional ByVal ExpandAllIfMultiFileCAB As Boolean = False,
                               Optional ByVal OutputRedirectionFile As String = "") As Boolean

        ' A trailing backslash is removed so it does not sit directly before the closing quote
        ' added below, where command-line parsing would read it as an escaped quote.
        If Right(DestFile, 1) = "\" Then DestFile = Left(DestFile, Len(DestFile) - 1)

        Dim CMDLine As String
        CMDLine =
            """" & ExpandEXE & """ " & """" & CABFile & """ " &
            IIf(ExpandAllIfMultiFileCAB, "-F:* ", "") & """" & DestFile & """"
        ' Any non-empty OutputRedirectionFile appends a shell redirection; an empty one adds
        ' nothing.
        If OutputRedirectionFile > "" Then CMDLine = CMDLine & " > """ & OutputRedirectionFile & """"

        'use expand.exe
        Dim ExitCode As Integer

        If OutputRedirectionFile > "" Then
            ExitCode = ShellAndWait(Environ("comspec") & " /c """ & CMDLine & """", AppWinStyle.Hide)
        Else
            ExitCode = ShellAndWait(CMDLine, AppWinStyle.Hide)
        End If


        Dim ExitCodeDescription As String
        ' Only exit code 0 leaves ExitCodeDescription unset, and Len of an unset string is 0, so 0
        ' is the sole success.
        Select Case ExitCode
            Case 1
                ExitCodeDescription = "No files specified."
            Case -1
                ExitCodeDescription = "Can't open input file."
            Case 0
            Case Else
                ExitCodeDescription = "Unknown error. Exit Code = " & ExitCode
        End Select
        If Len(ExitCodeDescription) > 0 Then
            'Expand.exe returned an error. Can manage these errors here.
            ExitCodeDescription = "Expand.exe Error: " & ExitCodeDescription & vbCrLf &
                                  "  The command specified was " & CMDLine
            Uncompress = False
            ' Failure raises vbObjectError with the full command line in the description, so
            ' callers see True or an error, never a returned False.
            Err.Raise(vbObjectError, "EXPAND", ExitCodeDescription)
        Else
            Uncompress = True
        End If
        Exit Function
    End Function

    ''' <summary>
    '''     pass in a file to compress and a .cab file to send it to
    ''' </summary>
    ''' <param name="CompressEXE"> path to compress.exe.</param>
    ''' <param name="ToCompress"> file to compress.</param>
    ''' <param name="CompressedFile"> compressed file name.</param>
    ''' <returns>True or False.</returns>
    Public Function Compress(CompressEXE As String, ToCompress As String, CompressedFile As String) As Boolean


        If Not DoesFileExist(CompressEXE, False) Then _
            Err.Raise(vbObjectError, "Compress", "The file [" & CompressEXE & "] does not exist.")

        'CommandLine
        Dim CMDLine As String

        'Return Code
        Dim ExitCode As Integer

        'Meaning of return code
        Dim ExitCodeDescription As String

        Dim CABMethod As Boolean

        ' The match ignores case and may occur anywhere in the path, so C:\Tools\cabarc.exe
        ' selects the CabArc syntax with the archive named before the input.
        If InStr(UCase(CompressEXE), "CABARC.EXE") Then
            CABMethod = True
            CMDLine = """" & CompressEXE & """ N " & """" & CompressedFile & """ """ & ToCompress & """"
        Else
            CMDLine = """" & CompressEXE & """ """ & ToCompress & """ """ & CompressedFile & """"
        End If

        ExitCode = ShellAndWait(CMDLine, AppWinStyle.Hide)

        'get the exit code;
        'Handle the return code
        If CABMethod Then
            ' With CabArc only exit code 1 counts as an error; any other code is treated as
            ' success.
            Select Case ExitCode
                Case 1
                    ExitCodeDescription = "Unknown error."
                Case 0
                    'success.
            End Select
        Else
            Select Case ExitCode
                Case 1
                    ExitCodeDescription = "No files specified."
                Case -1
                    ExitCodeDescription = "Can't open input file."
                Case 0
                Case Else
                    ExitCodeDescription = "Unknown error."
            End Select
        End If

        'if the routine return an error code(not 0)
        If Len(ExitCodeDescription) > 0 Then
            ' Compress.exe check this code.
            ExitCodeDescription = IIf(CABMethod, "CabArc.exe", "Compress.exe") & " Error: " & ExitCodeDescription & vbCrLf &
                                  "  The command specified was " & CMDLine
            Compress = False
            Err.Raise(vbObjectError, "COMPRESS", ExitCodeDescription)

        Else
            Compress = True
        End If

        Exit Function
    End Function

    ''' <summary>
    '''     get cab file list
    ''' </summary>
    ''' <param name="ExpandEXE">path to expand exe.</param>
    ''' <param name="CABFile">cabinet file path.</param>
    ''' <returns>file list</returns>
    Public Function GetCabFileList(ExpandEXE As String, CABFile As String)
        Dim CMDLine As String
        Dim TempFile As String
        TempFile = CreateTempFile("alc")
        CMDLine = """" & ExpandEXE & """ -D " & """" & CABFile & """ > """ & TempFile & """"

        Dim ExitCode As Integer
        Dim ExitCodeDescription As String

        ' The command goes through the command interpreter because the > redirection into TempFile
        ' is a shell feature. The whole command is quoted once more, as the interpreter strips the
        ' outer pair.
        ExitCode = ShellAndWait(Environ("comspec") & " /c """ & CMDLine & """", AppWinStyle.Hide)

        Select Case ExitCode
            Case 1
                ExitCodeDescription = "No files specified."
            Case -1
                ExitCodeDescription = "Can't open input file."
            Case 0
            Case Else
                ExitCodeDescription = "Unknown error."
        End Select
        If Len(ExitCodeDescription) > 0 Then
            ' Expand.exe handle th code
            ExitCodeDescription = "Expand.exe Error: " & ExitCodeDescription & vbCrLf & "  The command specified was " &
                                  CMDLine
            Err.Raise(vbObjectError, "EXPAND", ExitCodeDescription)
        End If


        Dim strDir As String
        Dim pos, startpos, endpos As Integer
        Dim entryName As String
        Dim CabContents As Object

        strDir = GetFileAsString(TempFile)

        ' A failed delete is ignored, since the listing has already been read into memory.
        On Error Resume Next

        Kill(TempFile)

        On Error GoTo 0

        ' Each entry is the cabinet path exactly as passed, a colon, then the name, matched
        ' without case; "C:\a.cab: r.rpt" yields "r.rpt".
        pos = InStr(1, strDir, CABFile & ":", vbTextCompare)

        Do While pos

            startpos = pos + Len(CABFile & ":")
            ' An entry runs up to the next carriage return.
            endpos = InStr(pos, strDir, vbCr, vbBinaryCompare)

            entryName = Mid(strDir, startpos, endpos - startpos)

            entryName = LTrim(entryName)

            ' The array grows by one per entry; if nothing matches, CabContents stays Nothing and
            ' that is returned.
            If Not IsArray(CabContents) Then
                ReDim CabContents(0)
            Else
                ReDim Preserve CabContents(UBound(CabContents) + 1)
            End If

            CabContents(UBound(CabContents)) = entryName

            pos = InStr(endpos + 1, strDir, CABFile & ":", vbTextCompare)
        Loop


        GetCabFileList = CabContents
        Exit Function
    End Function

    Private Function GetFileAsString(strFile As String)
        Dim StreamNum As Integer
        StreamNum = FreeFile()

        FileOpen(StreamNum, strFile, OpenMode.Input)
        Try
            ' The whole file is read in one call, using LOF as the length.
            GetFileAsString = InputString(StreamNum, LOF(StreamNum))
        Finally
            FileClose(StreamNum)
        End Try
        Exit Function
    End Function

    ''' <summary>
    ''' compresses the given file as GZIP.
    ''' </summary>
    Public Sub CompressFileToGZIP(ByVal SrcFile As String, ByVal EncKey As String)
        Dim oALCOMP As Object = TryGetObject("ALCOMP.ALCOMP", True, "CANT_GET_OBJECT")

        Dim fn As Integer = FreeFile()

        ' Errors from CompressFile are passed on to the caller.
        On Error GoTo 0

        oALCOMP.CompressFile(SrcFile, EncKey)

        oALCOMP = Nothing

    End Sub

End Module
