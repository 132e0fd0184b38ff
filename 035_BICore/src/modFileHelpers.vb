Option Strict Off
Option Explicit On

''' <summary>
''' Path, folder, file and process helpers the core calls by name, and the checks of the
''' Windows version and session it runs on.
''' </summary>
Module modFileHelpers

    ''' <summary>
    ''' Keeps everything up to and including the last backslash: "C:\a\b.txt" gives "C:\a\". A path
    ''' with no backslash gives "".
    ''' </summary>
    Public Function StripPathFromFile(ByVal FullPath As String) As String
        Dim lngPos As Integer = InStrRev(FullPath, "\")
        If lngPos > 0 Then StripPathFromFile = Left(FullPath, lngPos) Else StripPathFromFile = ""
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash: "C:\a\b.txt" gives "b.txt", and "C:\a\" gives "".
    ''' </summary>
    Public Function StripFileFromPath(ByVal FullPath As String) As String
        StripFileFromPath = Mid(FullPath, InStrRev(FullPath, "\") + 1)
    End Function

    ''' <summary>
    ''' Text after the last dot of a file name, "" when it has none.
    ''' </summary>
    Public Function GetFileExtension(ByVal FileName As String) As String
        If InStrRev(FileName, ".") > InStrRev(FileName, "\") Then GetFileExtension = Mid(FileName, InStrRev(FileName, ".") + 1) Else GetFileExtension = ""
    End Function

    ''' <summary>
    ''' The file name without its folder and without its extension.
    ''' </summary>
    Public Function GetFileNameWithoutExtension(ByVal FileName As String) As String
        Dim strName As String = StripFileFromPath(FileName)
        If InStrRev(strName, ".") > 0 Then strName = Left(strName, InStrRev(strName, ".") - 1)
        GetFileNameWithoutExtension = strName
    End Function

    ''' <summary>
    ''' Makes one folder whose parent exists.
    ''' </summary>
    Public Sub CreateFolder(ByVal Path As String)
        MkDir(Path)
    End Sub

    ''' <summary>
    ''' Makes a folder and every missing folder above it. Returns False when it can't; with
    ''' IgnoreErrors False the failure is raised instead.
    ''' </summary>
    Public Function CreateFolderRecursive(ByVal Path As String, Optional ByVal IgnoreErrors As Boolean = False) As Boolean
        Try
            IO.Directory.CreateDirectory(Path)
            Return True
        Catch ex As Exception
            If Not IgnoreErrors Then Throw
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when a file can be written to and deleted from the folder.
    ''' </summary>
    Public Function ReadWriteFolderAccess(ByVal Path As String) As Boolean
        Dim strProbe As String = WrapPath(Path) & GetGUID() & ".tmp"
        Try
            IO.File.WriteAllText(strProbe, "")
            IO.File.Delete(strProbe)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies a file, trying again (a second apart) while the source or target is locked.
    ''' </summary>
    Public Sub FileCopyRepeatAttempts(ByVal Source As String, ByVal Destination As String, Optional ByVal Attempts As Integer = 3)
        Dim i As Integer
        For i = 1 To Attempts
            Try
                FileCopy(Source, Destination)
                Exit Sub
            Catch ex As IO.IOException
                If i = Attempts Then Throw
                Threading.Thread.Sleep(1000)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Copies the files of a folder that match the pattern into another folder, which is made
    ''' when missing.
    ''' </summary>
    Public Sub CopyFilesToFolder(ByVal SourceFolder As String, ByVal Pattern As String, ByVal TargetFolder As String, ByVal Overwrite As Boolean, ByVal Attempts As Integer)
        CreateFolderRecursive(TargetFolder)
        For Each strFile As String In IO.Directory.GetFiles(SourceFolder, Pattern)
            If Overwrite Or Not IO.File.Exists(WrapPath(TargetFolder) & IO.Path.GetFileName(strFile)) Then
                FileCopyRepeatAttempts(strFile, WrapPath(TargetFolder) & IO.Path.GetFileName(strFile), Math.Max(Attempts, 1))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The names of the sub-folders of a folder, as an array (Nothing when it has none).
    ''' </summary>
    Public Function GetFolders(ByVal Path As String) As Object
        Dim arr() As String = IO.Directory.GetDirectories(Path).Select(Function(d) IO.Path.GetFileName(d)).ToArray()
        If arr.Length > 0 Then GetFolders = arr Else GetFolders = Nothing
    End Function

    ''' <summary>
    ''' The names of the files that match a path with wildcards, as an array (Nothing when none).
    ''' </summary>
    Public Function GetFileList(ByVal PathPattern As String) As Object
        Dim arr() As String = IO.Directory.GetFiles(StripPathFromFile(PathPattern), StripFileFromPath(PathPattern)).Select(Function(f) IO.Path.GetFileName(f)).ToArray()
        If arr.Length > 0 Then GetFileList = arr Else GetFileList = Nothing
    End Function

    ''' <summary>
    ''' The user's temporary folder, ending in a backslash.
    ''' </summary>
    Public Function WinTempPath() As String
        WinTempPath = WrapPath(IO.Path.GetTempPath())
    End Function

    ''' <summary>
    ''' Makes an empty temporary file and returns its full name; the prefix starts the name.
    ''' </summary>
    Public Function CreateTempFile(ByVal sPrefix As String) As String
        CreateTempFile = WinTempPath() & sPrefix & Hex(Environment.TickCount And &HFFFF) & ".tmp"
        IO.File.WriteAllText(CreateTempFile, "")
    End Function

    ''' <summary>
    ''' Runs a command line, waits for it and returns its exit code.
    ''' </summary>
    Public Function ShellAndWait(ByVal CommandLine As String, ByVal WindowStyle As AppWinStyle) As Integer
        Dim oProc As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessById(Shell(CommandLine, WindowStyle))
        oProc.WaitForExit()
        ShellAndWait = oProc.ExitCode
    End Function

    ''' <summary>
    ''' The file name of this program, as workbooks and shortcuts name it.
    ''' </summary>
    Public Function GetEvdaviaEXEPAth() As String
        GetEvdaviaEXEPAth = My.Application.Info.AssemblyName & ".exe"
    End Function

    Public Function IsThisWinXPOrLater() As Boolean
        IsThisWinXPOrLater = Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version >= New Version(5, 1)
    End Function

    Public Function IsThisWinVistaOrLater() As Boolean
        IsThisWinVistaOrLater = Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6
    End Function

    Public Function IsThisTerminalServer() As Boolean
        IsThisTerminalServer = SystemInformation.TerminalServerSession
    End Function

    Public Function GetWindowsVersion() As String
        GetWindowsVersion = Environment.OSVersion.VersionString
    End Function

End Module
