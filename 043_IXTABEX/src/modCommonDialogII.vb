Option Strict Off
Option Explicit On

''' <summary>
''' Wraps the shell folder and computer browse dialogs, the file open dialog, and mapping of
''' network drive letters to UNC paths.
''' </summary>
Module modCommonDialogII
	
	'API declarations for GetUserSelectPath
	Private Declare Function SHBrowseForFolder Lib "shell32" (ByRef lpbi As BROWSEINFO) As IntPtr
	Private Declare Function SHGetPathFromIDList Lib "shell32" (ByVal pidl As IntPtr, ByVal pszPath As System.Text.StringBuilder) As Integer
	Private Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwndOwner As IntPtr, ByVal nFolder As Integer, ByRef pidl As Integer) As Integer
	Private Declare Sub CoTaskMemFree Lib "ole32" (ByVal pv As IntPtr)
	Private Declare Function lstrcat Lib "kernel32"  Alias "lstrcatA"(ByVal lpString1 As String, ByVal lpString2 As String) As Long
	Private Const MAX_PATH As Integer = 260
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
       Private Const CSIDL_NETWORK As Long = &H12S
	Private Const BIF_RETURNONLYFSDIRS As Short = 1
	Private Const BIF_DONTGOBELOWDOMAIN As Short = 2
	Private Const BIF_STATUSTEXT As Short = 4
	Private Const BIF_RETURNFSANCESTORS As Short = 8
	Private Const BIF_EDITBOX As Short = 16
	Private Const BIF_VALIDATE As Short = 32
	Private Const BIF_USENEWUI As Short = 64
	Private Const BIF_BROWSEFORCOMPUTER As Short = &H1000s
	Private Const BIF_BROWSEFORPRINTER As Short = &H2000s
	Private Const BIF_BROWSEINCLUDEFILES As Short = &H4000s
	''' <summary>
	''' These values persist between GetFileName calls, so the last chosen file prefills the
	''' next dialog.
	''' </summary>
	Dim gsDefaultFileName As String
       Dim gsInitialDir As String
       Private Declare Function WNetGetConnection Lib "mpr.dll"  Alias "WNetGetConnectionA"(ByVal lpszLocalName As String, ByVal lpszRemoteName As String, ByRef cbRemoteName As Integer) As Integer

       Private Delegate Function BrowseCB(ByVal hWnd As IntPtr, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer) As Integer

	''' <summary>
	''' Returns Nothing when the user cancels, because the result is assigned only for a nonzero
	''' pidl. Flags are combined with Or.
	''' </summary>
	Public Function GetUserSelectPath(ByVal Title As String, ByVal OwnerWindowHWND As Long, Optional ByVal BIF_Flags As Long = BIF_RETURNONLYFSDIRS, Optional ByVal MapToUNC As Boolean = False) As String

		Dim lRet As Long
		Dim sPath As String
		Dim tBinfo As BROWSEINFO
		Dim buff As System.Text.StringBuilder

		'Bit-wise "or" BIF_Flags values which determine
		'what options the user will have
		tBinfo.hwndOwner = OwnerWindowHWND
		tBinfo.lpszTitle = Title
		tBinfo.ulFlags = BIF_Flags
		' SHBrowseForFolder returns zero when the dialog is cancelled.
		lRet = SHBrowseForFolder(tBinfo)

		'API returns a pidl--this
		'converts the pidl to a string file system path


		If lRet Then

			' MAX_PATH (260) characters is the size SHGetPathFromIDList writes into.
			buff = New System.Text.StringBuilder(MAX_PATH)
			SHGetPathFromIDList(lRet, buff)
			CoTaskMemFree(New IntPtr(lRet))

			sPath = buff.ToString()

			'If local drive selected, map path to UNC path string
			If MapToUNC Then sPath = PathToUNC(sPath)

			'Return value of function
			GetUserSelectPath = sPath

		End If

	End Function

	''' <summary>
	''' Browsing is rooted at the Network folder and only computers can be picked. Returns
	''' Nothing on cancel or when the Network folder cannot be located.
	''' </summary>
	Private Function GetBrowseNetworkWorkstation(ByVal hwnd As Long) As String

		Dim bResults As IntPtr
		Dim iRet As Integer
		Dim tBrowseInfo As BROWSEINFO
		Dim iNetRootPIDL As Long
		Dim sTitle As String

		' A result of 0 means success.
		iRet = SHGetSpecialFolderLocation(hwnd, CSIDL_NETWORK, iNetRootPIDL)
		If iRet = 0 Then

			sTitle = "Select a network computer."

			With tBrowseInfo

				.pidlRoot = iNetRootPIDL
				' The shell writes the selected item's display name into this field, so it
				' must hold MAX_PATH characters beforehand.
				.pszDisplayName = Space(MAX_PATH)
				.lpszTitle = sTitle
				.ulFlags = BIF_BROWSEFORCOMPUTER

			End With

			bResults = SHBrowseForFolder(tBrowseInfo)

			If bResults <> IntPtr.Zero Then

				' With BIF_BROWSEFORCOMPUTER the chosen computer name is read from
				' pszDisplayName, not from a path.
				GetBrowseNetworkWorkstation = tBrowseInfo.pszDisplayName
				CoTaskMemFree(bResults)

			End If

			' The root pidl is freed only when SHGetSpecialFolderLocation succeeded, which is
			' the only case where it was allocated.
			CoTaskMemFree(iNetRootPIDL)

		End If

	End Function


	Public Function UserSelectMachine(ByVal hwnd As Long) As String

		UserSelectMachine = GetBrowseNetworkWorkstation(hwnd)
	End Function

	Private Function DriveType(ByVal strDriveName As String) As IO.DriveType
		DriveType = My.Computer.FileSystem.GetDriveInfo(strDriveName).DriveType
	End Function

       Public Function GetFileName(ByVal Mode As String, Optional ByVal Filter As String = "", Optional ByVal InitialDir As String = "", Optional ByVal DialogTitle As String = "", Optional ByVal DefaultExt As String = "", Optional ByVal DefaultFileName As String = "", Optional ByVal MapToUNC As Boolean = False) As Object

           Dim d As New frmCommonDialog()

           'Override properties (if the optional values were passed in)
           If DefaultFileName <> "" Then
               gsDefaultFileName = DefaultFileName
           End If

           If InitialDir <> "" Then
               gsInitialDir = InitialDir
           End If

           'Setup the openDialog
           With d.openDialog
               'Set the filter property to be passed in parameter
               .Filter = Filter
               'Set the default filename to be passed in parameter
               .FileName = DefaultFileName
               'Set the DefaultEXT to the parameter
               If DefaultExt <> "" Then .DefaultExt = DefaultExt
               'Check DialogTitle param and use it if it was specified
               If DialogTitle <> "" Then .Title = DialogTitle
               'Start in the given folder, else in the folder of the last chosen file
               If gsInitialDir <> "" Then .InitialDirectory = gsInitialDir
               'Automatically fill-in the name of the file from the
               'Global variable gsDefaultFileName.
               .FileName = gsDefaultFileName

               ' A Mode other than "OPEN" or "SAVE" shows no dialog and returns Nothing.
               Select Case Mode
                   Case "OPEN"
                       'Set flags for open mode
                       .CheckPathExists = True
                       .CheckFileExists = True
                       .ReadOnlyChecked = False
                       ' The process current directory is restored after the dialog closes, so
                       ' relative paths elsewhere do not shift.
                       .RestoreDirectory = True
                       .ShowReadOnly = False

                       'Show the Open dialog which returns the dialog
                       If .ShowDialog = DialogResult.OK Then
                           gsDefaultFileName = .FileName
                           ' The UNC form is both returned and remembered for the next call.
                           If MapToUNC Then gsDefaultFileName = PathToUNC(gsDefaultFileName)
                           gsInitialDir = IO.Path.GetDirectoryName(.FileName)
                           'If user clicks ok, then return the files name
                           GetFileName = gsDefaultFileName
                       Else
                           GetFileName = Nothing
                       End If
                   Case "SAVE"
                       ' The name saved to need not exist yet.
                       .CheckFileExists = False
                       If .ShowDialog = DialogResult.OK Then GetFileName = If(MapToUNC, PathToUNC(.FileName), .FileName)
               End Select
           End With
           d.Close()
           d.Dispose()
           d = Nothing

       End Function

	''' <summary>
	''' Only a path whose second character is ":" and whose drive is a network drive is
	''' rewritten. Any other path comes back trimmed. For example, "Z:\Data\a.txt" with Z:
	''' mapped to \\srv\share gives "\\srv\share\Data\a.txt".
	''' </summary>
	Public Function PathToUNC(ByVal Path As String) As String

		Dim ThisDrive As String
		Dim ThisRest As String

		Path = Trim(Path)

		'If 2nd character is :, assume it's a drive letter
		If Mid(Path, 2, 1) = ":" Then
			ThisDrive = Left(Path, 2)
			'If drive letter is mapped, return path to mapped drive
			If DriveType(ThisDrive) = IO.DriveType.Network Then
				ThisRest = Mid(Path, 3)
				' Adding the separator keeps "Z:Data" from running into the share name, so it
				' becomes "\\srv\share\Data".
				If Left(ThisRest, 1) <> "\" Then
					ThisRest = "\" & ThisRest
				End If
				Path = GetUNCPathOFDriveLetter(ThisDrive) & ThisRest
			End If
		Else
			Path = Path
		End If

		PathToUNC = Path

	End Function

	Private Function GetUNCPathOFDriveLetter(ByVal strDriveLetter As String) As String

		Dim sName As String
		Dim sMsg As String
		Dim lRet As Long
		sName = strDriveLetter
		' Note: Len(szBuffer) gives length of szBuffer in characters If we passed length in bytes we
		'      would use 2 * Len(szBuffer)
		Dim szBuffer As String = New System.Text.StringBuilder().Insert(0, " ", 1000).ToString()

		lRet = WNetGetConnection(sName, szBuffer, Len(szBuffer))
		' Codes not listed here raise the error below with an empty message.
		Select Case lRet
			Case 0
			Case 50
				sMsg = "Feature not Supported"
			Case 234
				sMsg = "More Data"
			Case 1200
				sMsg = "Bad Device"
			Case 1201
				sMsg = "Connection Un-Available"
			Case 1203
				sMsg = "No Network Available or Bad Path"
			Case 1208
				sMsg = "Extended Error"
			Case 1222
				sMsg = "No Network Available"
			Case 2250
                   sMsg = "Not Connected"
		End Select

		Select Case lRet
			Case 0
				Dim pos As Long
				' Everything from the first null onward is leftover padding. For example,
				' "\\srv\share" followed by a null and spaces is cut to "\\srv\share".
				pos = InStr(szBuffer, Chr(0), CompareMethod.Binary)
				If pos > 0 Then
					szBuffer = Left(szBuffer, pos - 1)
				End If
				GetUNCPathOFDriveLetter = szBuffer
			Case Else
				' PathToUNC does not catch this error, so it reaches the callers of
				' GetUserSelectPath or GetFileName when MapToUNC is set.
				Err.Raise(vbObjectError, "GetUNCPath", sMsg)
		End Select
	End Function
End Module
