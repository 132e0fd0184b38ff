''' <summary>
''' Wraps Windows shell and network calls so the user can pick a folder, a network computer or a
''' file, and can turn a mapped-drive path into its UNC form. GetUserSelectPath and
''' GetBrowseNetworkWorkstation fill a BROWSEINFO, show the shell browse dialog and free the
''' returned item ID list with CoTaskMemFree. GetFileName drives the open dialog of a new
''' frmCommonDialog and keeps the last file and folder in static variables between calls. PathToUNC
''' checks whether a drive-letter path is on a network drive and, if so, replaces the drive with the
''' share name from GetUNCPathOFDriveLetter, which raises an error on any non-zero WNetGetConnection
''' result.
''' </summary>
Module modCommonDialogII
    ''' <summary>
    ''' Sets the capacity of the path buffer and of the display-name buffer the shell writes into.
    ''' </summary>
    Const MAX_PATH = 260
    ''' <summary>
    ''' Shell folder ID of the Network folder, used as the root when browsing for a computer.
    ''' </summary>
    Const CSIDL_NETWORK As Long = &H12
    Const BIF_RETURNONLYFSDIRS As Short = 1
    Const BIF_DONTGOBELOWDOMAIN As Short = 2
    Const BIF_STATUSTEXT As Short = 4
    Const BIF_RETURNFSANCESTORS As Short = 8
    Const BIF_EDITBOX As Short = 16
    Const BIF_VALIDATE As Short = 32 ' insist on valid result (or CANCEL)
    Const BIF_USENEWUI As Short = 64
    Const BIF_BROWSEFORCOMPUTER As Short = &H1000  ' Browsing for Computers. 
    Const BIF_BROWSEFORPRINTER As Short = &H2000  ' Browsing for Printers 
    Const BIF_BROWSEINCLUDEFILES As Short = &H4000  ' Browsing for Everything 


    ''' <summary>
    ''' The shell reads these fields in this order. lpfn and lParam are never set in this module, so
    ''' no browse callback is installed.
    ''' </summary>
    Private Structure BROWSEINFO
        Dim hwndOwner As IntPtr
        Dim pidlRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfn As BrowseCB
        Dim lParam As IntPtr
        Dim iImage As Integer
    End Structure
    Private Delegate Function BrowseCB _
 (ByVal hWnd As IntPtr, ByVal uMsg As Integer, _
 ByVal lParam As Integer, ByVal lpData As Integer) _
 As Integer
    Private Declare Function SHBrowseForFolder Lib "shell32" _
     (ByRef lpbi As BROWSEINFO) As IntPtr

    ''' <summary>
    ''' Writes the file system path of the item ID list into the StringBuilder. The caller must size
    ''' the buffer first.
    ''' </summary>
    Private Declare Function SHGetPathFromIDList Lib "shell32" _
     (ByVal pidl As IntPtr, _
      ByVal pszPath As System.Text.StringBuilder) As Integer

    Private Declare Function SHGetSpecialFolderLocation Lib "shell32" _
     (ByVal hwndOwner As IntPtr, _
      ByVal nFolder As Integer, _
      ByRef pidl As Integer) As Integer

    Private Declare Sub CoTaskMemFree Lib "ole32" (ByVal pv As IntPtr)

    Private Declare Function lstrcat Lib "kernel32" _
     Alias "lstrcatA" (ByVal lpString1 As String, _
      ByVal lpString2 As String) As Long

    ''' <summary>
    ''' Given a local name such as "Z:", writes the remote share name into lpszRemoteName and reads
    ''' the buffer size from cbRemoteName.
    ''' </summary>
    Private Declare Function WNetGetConnection Lib "mpr.dll" _
     Alias "WNetGetConnectionA" _
      (ByVal lpszLocalName As String, _
       ByVal lpszRemoteName As String, ByRef cbRemoteName As Integer) As Integer
    ''' <summary>
    ''' Returns the chosen folder's path, or Nothing when the dialog is cancelled because the result
    ''' is then never assigned. With MapToUNC set, a pick such as "Z:\Data" on a mapped network
    ''' drive is rewritten through PathToUNC to the share path followed by "\Data".
    ''' </summary>
    Public Function GetUserSelectPath(ByVal Title As String, ByVal OwnerWindowHWND As Long, Optional ByVal BIF_Flags As Long = BIF_RETURNONLYFSDIRS, Optional ByVal MapToUNC As Boolean = False) As String
        Dim lgReturned As Long
        Dim lpIDList As Long
        Dim spath As System.Text.StringBuilder
        Dim myReturnPath As String
        Dim myTitle As String
        Dim funcTitle As String
        Dim myBrowseInfo As BROWSEINFO
        funcTitle = Title
        With myBrowseInfo
            .hwndOwner = OwnerWindowHWND
            .lpszTitle = funcTitle
            .ulFlags = BIF_Flags
        End With
        ' SHBrowseForFolder returns an item ID list for the chosen folder, or zero on cancel.
        lpIDList = SHBrowseForFolder(myBrowseInfo)
        If lpIDList <> 0 Then
            spath = New System.Text.StringBuilder(MAX_PATH)
            lgReturned = SHGetPathFromIDList(lpIDList, spath)
            ' The list is freed only after SHGetPathFromIDList has read it. Freeing it earlier
            ' would hand the shell released memory.
            CoTaskMemFree(New IntPtr(lpIDList))
            myReturnPath = spath.ToString
            If MapToUNC Then
                myReturnPath = PathToUNC(myReturnPath)
            End If
            GetUserSelectPath = myReturnPath
        End If
    End Function
    ''' <summary>
    ''' Browses from the Network folder down and returns the chosen computer's display name. Returns
    ''' Nothing if the Network root cannot be resolved or the user cancels.
    ''' </summary>
    Private Function GetBrowseNetworkWorkstation(ByVal hwnd As Long) As String
        Dim RetVal As Long
        Dim PIDRoot As Long
        Dim myBrowseInfo As BROWSEINFO
        ' the title displayed at the top of the dialog
        Dim myTitle As String
        RetVal = SHGetSpecialFolderLocation(hwnd, CSIDL_NETWORK, PIDRoot)
        If RetVal = 0 Then
            myTitle = "Select a network computer."
            With myBrowseInfo
                .pidlRoot = PIDRoot
                ' Gives the display-name field a 260-character buffer for the shell to write the
                ' chosen name into.
                .pszDisplayName = Space(MAX_PATH)
                .lpszTitle = myTitle
                .ulFlags = BIF_BROWSEFORCOMPUTER
            End With
            Dim pidlSelected As IntPtr = SHBrowseForFolder(myBrowseInfo)
            If pidlSelected <> IntPtr.Zero Then
                ' A computer has no file system path, so its name is read from the display-name
                ' field instead of through SHGetPathFromIDList.
                GetBrowseNetworkWorkstation = myBrowseInfo.pszDisplayName
                CoTaskMemFree(pidlSelected)
            End If
            ' free the memory the shell used to create the selectpath.
            CoTaskMemFree(PIDRoot)
        End If
    End Function
    ''' <summary>
    ''' Public entry point for picking a network computer. The window handle is passed through as
    ''' the owner.
    ''' </summary>
    Public Function UserSelectMachine(ByVal hwnd As Long) As String
        UserSelectMachine = GetBrowseNetworkWorkstation(hwnd)
    End Function
    ''' <summary>
    ''' Takes a drive name such as "Z:" and returns its DriveType from
    ''' My.Computer.FileSystem.GetDriveInfo.
    ''' </summary>
    Private Function DriveType(ByVal strDriveName As String) As IO.DriveType
        Return My.Computer.FileSystem.GetDriveInfo(strDriveName).DriveType()
    End Function

    Public Function GetFileName(ByVal Mode As String, Optional ByVal Filter As String = "", Optional ByVal InitialDir As String = "", Optional ByVal DialogTitle As String = "", Optional ByVal DefaultExt As String = "", Optional ByVal DefaultFileName As String = "", Optional ByVal MapToUNC As Boolean = False)
        ' These statics persist across calls and are shared by every caller. A non-empty
        ' DefaultFileName or InitialDir replaces them before the dialog opens.
        Static gstrLastFileName As String
        Static gstrLastDir As String

        Dim x As Object
        Dim myFileDialog As New RALVORIX.frmCommonDialog
        'Set any temporary defaults
        If DefaultFileName <> "" Then
            gstrLastFileName = DefaultFileName
        End If
        If InitialDir <> "" Then
            gstrLastDir = InitialDir
        End If
        With myFileDialog.openDialog
            .Filter = Filter
            .FileName = DefaultFileName
            'Get all the parameters set
            If DefaultExt <> "" Then
                .DefaultExt = DefaultExt
            End If
            If DialogTitle <> "" Then
                .Title = DialogTitle
            End If
            If gstrLastDir <> "" Then
                .InitialDirectory = gstrLastDir
            End If

            'set defaults to or last chances
            .FileName = gstrLastFileName

            Select Case Mode
                Case "OPEN"
                    .CheckPathExists = True
                    .CheckFileExists = True
                    .ReadOnlyChecked = False
                    ' RestoreDirectory makes the dialog put back the process's current directory
                    ' after the user browses.
                    .RestoreDirectory = True
                    .ShowReadOnly = False
                    If .ShowDialog() = DialogResult.OK Then
                        gstrLastFileName = .FileName
                        If MapToUNC Then
                            gstrLastFileName = PathToUNC(gstrLastFileName)
                        End If
                        ' The remembered folder comes from the dialog's local path, not from the
                        ' UNC form, so the next call starts where the user last browsed.
                        gstrLastDir = IO.Path.GetDirectoryName(.FileName)
                        x = gstrLastFileName
                    Else
                        x = Nothing
                    End If
                Case "SAVE"
                    .ShowDialog()
            End Select
        End With
        ' A new host form is created on every call and disposed here, so only the statics carry
        ' over between calls.
        myFileDialog.Close()
        myFileDialog.Dispose()
        myFileDialog = Nothing
        Return x
    End Function

    ''' <summary>
    ''' Trims the path and rewrites it only when the second character is a colon and the drive is a
    ''' network drive. Any other path comes back trimmed and otherwise unchanged.
    ''' </summary>
    Public Function PathToUNC(ByVal Path As String) As String
        Dim strDrive As String
        Dim strPath2 As String

        Path = Trim(Path)

        If Mid(Path, 2, 1) = ":" Then
            strDrive = Left(Path, 2)
            If DriveType(strDrive) = IO.DriveType.Network Then
                strPath2 = Mid(Path, 3)
                ' Makes sure a backslash separates the share from the rest. For example, "Z:"
                ' alone gives an empty remainder, which becomes "\", so the result is the share
                ' name followed by "\".
                If Left(strPath2, 1) <> "\" Then
                    strPath2 = "\" & strPath2
                End If
                Path = GetUNCPathOFDriveLetter(strDrive) & strPath2
            End If
        Else
            Path = Path
        End If
        PathToUNC = Path
    End Function
    'Gets the UNC path of a UNC drive letter
    '*******************************************************
    Private Function GetUNCPathOFDriveLetter(ByVal strDriveLetter As String) As String
        Dim myPathTo As String, strMessage As String

        Dim lngResult As Long

        myPathTo = strDriveLetter

        '  Fill MyReturnPath
        '  with spaces
        Dim MyReturnPath As String = New System.Text.StringBuilder().Insert(0, " ", 1000).ToString
        Dim lngBufLen As Long

        lngBufLen = Len(MyReturnPath)
        lngResult = WNetGetConnection(myPathTo, MyReturnPath, lngBufLen)


        'Clean the returned path
        '********************************************************************
        Select Case lngResult
            Case 0 'No error
                ' do nothing
            Case 1200
                strMessage = "Bad Device"
            Case 1201
                strMessage = "Connection Un-Available"
            Case 1202
            Case 1208
                strMessage = "Extended Error"
            Case 234
                strMessage = "More Data"
            Case 50
                strMessage = "Feature not Supported"
            Case 1203
                strMessage = "No Network Available or Bad Path"
            Case 1222
                strMessage = "No Network Available"
            Case 2250
                strMessage = "Not Connected"
        End Select

        If lngResult <> 0 Then
            Err.Raise(vbObjectError, "GetUNCPath", strMessage)
        Else
            ' Cuts the result at the first null character, which drops the terminator and the
            ' leftover space padding.
            lngBufLen = InStr(MyReturnPath, Chr(0))
            If lngBufLen > 0 Then
                MyReturnPath = Left(MyReturnPath, lngBufLen - 1)
            End If
            GetUNCPathOFDriveLetter = MyReturnPath
        End If

    End Function

End Module
