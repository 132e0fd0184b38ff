' Shows Windows Forms open-file and folder-browser dialogs from a new frmCdlg on each call. The
' last file and folder are kept in module fields, so each dialog reopens where the previous one
' ended. Each function applies only the non-empty options, returns Nothing on Cancel and disposes
' the form. With MapToUNC, a chosen path on a mapped network drive is passed through PathToUNC,
' which rewrites it to the share name reported by WNetGetConnection.
Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic.VariantType

Module modCommonDialog

    ''' <summary>
    ''' Last folder picked in GetUserSelectPath, or the last InitialDir passed to it; it is
    ''' preselected in the next folder dialog.
    ''' </summary>
    Private mstrSavedUserSelectPath As String
    ''' <summary>
    ''' Last file chosen, or the last DefaultFileName given; it fills the file box of the next open
    ''' dialog.
    ''' </summary>
    Private mstrSavedOpenFileName As String
    Private mstrSavedDiskFilePath As String

    ''' <summary>
    ''' ANSI entry point; for a local device such as "Z:" it writes the remote name into the
    ''' caller's buffer and returns 0, otherwise a Win32 error code.
    ''' </summary>
    Private Declare Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" (ByVal lpszLocalName As String, ByVal lpszRemoteName As String, ByRef cbRemoteName As Integer) As Integer

    Public Function GetFileName(Optional ByVal Filter As String = "", Optional ByVal InitialDir As String = "", Optional ByVal DialogTitle As String = "", Optional ByVal DefaultExt As String = "", Optional ByVal DefaultFileName As String = "", Optional ByVal MapToUNC As Boolean = False, Optional ByVal CheckFileExists As Boolean = True, Optional ByVal CheckPathExists As Boolean = True)

        Dim oDialog As frmCdlg
        Dim FileInputStream As System.IO.FileStream
        oDialog = New frmCdlg
        ' Empty arguments keep the remembered values, so a call without DefaultFileName reopens on
        ' the previous file.
        If DefaultFileName <> "" Then
            mstrSavedOpenFileName = DefaultFileName
        End If
        If InitialDir <> "" Then
            mstrSavedDiskFilePath = InitialDir
        End If

        With oDialog.OpenFileDialog1

            .Filter = Filter
            If DefaultExt <> "" Then .DefaultExt = DefaultExt
            If DialogTitle <> "" Then .Title = DialogTitle
            If InitialDir <> "" Then .InitialDirectory = InitialDir
            .FileName = mstrSavedOpenFileName
            ' From here on, any error in the setting lines and in the rest of the function is
            ' skipped rather than raised.
            On Error Resume Next
            .CheckFileExists = CheckFileExists
            .ShowReadOnly = False
            .CheckPathExists = CheckPathExists

        End With
        ' Any result other than Cancel counts as a choice; the picked name, in UNC form when
        ' MapToUNC is set, is remembered for the next call.
        If oDialog.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            GetFileName = Nothing
        Else
            mstrSavedOpenFileName = oDialog.OpenFileDialog1.FileName
            If MapToUNC Then mstrSavedOpenFileName = PathToUNC(mstrSavedOpenFileName)
            mstrSavedDiskFilePath = oDialog.OpenFileDialog1.InitialDirectory
            GetFileName = mstrSavedOpenFileName

        End If
        oDialog.Dispose()
        oDialog = Nothing

    End Function
    Public Function GetUserSelectPath(Optional ByVal InitialDir As String = "", Optional ByVal DialogTitle As String = "", Optional ByVal ShowNewFolderButton As Boolean = False, Optional ByVal MapToUNC As Boolean = False)

        Dim oDialog As frmCdlg
        oDialog = New frmCdlg

        If InitialDir <> "" Then
            mstrSavedUserSelectPath = InitialDir
        End If

        With oDialog.FolderBrowserDialog1

            On Error Resume Next

            If mstrSavedUserSelectPath <> "" Then .SelectedPath = mstrSavedUserSelectPath
            If DialogTitle <> "" Then .Description = DialogTitle
            .ShowNewFolderButton = ShowNewFolderButton

        End With


        If oDialog.FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            GetUserSelectPath = Nothing
        Else
            ' The remembered folder holds the UNC form when MapToUNC is set, so the next dialog
            ' opens at that path.
            mstrSavedUserSelectPath = oDialog.FolderBrowserDialog1.SelectedPath

            If MapToUNC Then mstrSavedUserSelectPath = PathToUNC(mstrSavedUserSelectPath)
            GetUserSelectPath = mstrSavedUserSelectPath

        End If


        oDialog.Dispose()
        oDialog = Nothing

    End Function
    ''' <summary>
    ''' Only paths whose second character is a colon and whose drive reports as a network drive are
    ''' rewritten; all others come back trimmed but otherwise unchanged.
    ''' </summary>
    Public Function PathToUNC(ByVal Path As String) As String

        Path = Trim(Path)

        If Mid(Path, 2, 1) = ":" Then

            Dim mstrDriveLetter As String
            Dim mstrRestOfPath As String

            mstrDriveLetter = Left(Path, 2)

            If DriveType(mstrDriveLetter) = IO.DriveType.Network Then


                mstrRestOfPath = Mid(Path, 3)
                ' Ensures one separator between the share and the rest: "Z:data\f.txt" yields
                ' "\data\f.txt", appended to the share name of "Z:".
                If Left(mstrRestOfPath, 1) <> "\" Then mstrRestOfPath = "\" & mstrRestOfPath
                Path = GetUNCPathOFDriveLetter(mstrDriveLetter) & mstrRestOfPath


            End If


        Else

            Path = Path

        End If

        PathToUNC = Path


    End Function
    Private Function GetUNCPathOFDriveLetter(ByVal strDriveLetter As String) As String

        Dim strLocalName As String
        Dim strRemoteName As String

        Dim lngRemoteNameLen As Long
        Dim strErrText As String
        Dim lngErrFrom1 As Long

        strLocalName = strDriveLetter
        ' A 1000-space string serves as the output buffer, and its length is passed as the buffer
        ' size.
        strRemoteName = New System.Text.StringBuilder().Insert(0, " ", 1000).ToString
        lngRemoteNameLen& = Len(strRemoteName)
        lngErrFrom1& = WNetGetConnection(strLocalName, strRemoteName, lngRemoteNameLen)

Select_Results:

        Select Case lngErrFrom1&
            Case 0
                ''no error.

            Case 50
                strErrText = "Feature not Supported"

            Case 234
                strErrText = "More Data"

            Case 1200
                strErrText = "Bad Device"

            Case 1201
                strErrText = "Connection Un-Available"

            Case 1208
                strErrText = "Extended Error"

            Case 1203
                strErrText = "No Network Available or Bad Path"

            Case 1222
                strErrText = "No Network Available"

            Case 2250
                strErrText = "Not Connected"

        End Select

        ' Any nonzero result raises an error with source "GetUNCPath"; codes not listed above
        ' leave the message text unset.
        If lngErrFrom1& Then

            Err.Raise(vbObjectError, "GetUNCPath", strErrText)
            Exit Function

        Else

            ' The API writes a null-terminated string, so everything from the first null onward is
            ' padding and is cut off.
            lngErrFrom1& = InStr(strRemoteName, vbNullChar)

            If lngErrFrom1& > 0 Then
                strRemoteName = Left(strRemoteName, lngErrFrom1& - 1)
            End If

            GetUNCPathOFDriveLetter = strRemoteName
            Exit Function

        End If

    End Function
    Private Function DriveType(ByVal strDriveName As String) As IO.DriveType

        Return My.Computer.FileSystem.GetDriveInfo(strDriveName).DriveType

    End Function

End Module
