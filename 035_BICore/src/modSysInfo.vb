Module modSysInfo
	' --------------------------------------------------------------
	'  Accessing the registry is depicted in modRegistry.
	'  This file only handles calling MSINFO32 (System
	'  Information) from a VB6 program.  These declares and
	'  constants are only needed for this piece of code, however
	'  everything, including modRegistry, is inclded to make this
	'  module complete.
	'
	'  Note: Most Registry API declarations are Private, so if you
	'        want them to be more visible, just make them Public.
	' --------------------------------------------------------------

	' ***********************************************************************
	'         Registry API Function and Type Definitions
	'               These were taken from the API Text Viewer program
	' ***********************************************************************
	Private Declare Function RegOpenKeyEx Lib "advapi32" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
	Private Declare Function RegQueryValueEx Lib "advapi32" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
	Private Declare Function RegCloseKey Lib "advapi32" (ByVal hKey As Integer) As Integer

	' Security constants found in the MSDN Library, Platform SDK, Windows 95 platform
	Private Const READ_CONTROL As Integer = &H20000
	Private Const KEY_QUERY_VALUE As Integer = &H1
	Private Const KEY_SET_VALUE As Integer = &H2
	Private Const KEY_CREATE_SUB_KEY As Integer = &H4
	Private Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
	Private Const KEY_NOTIFY As Integer = &H10
	Private Const KEY_CREATE_LINK As Integer = &H20
	Private Const KEY_ALL_ACCESS As Double = KEY_QUERY_VALUE + KEY_SET_VALUE + KEY_CREATE_SUB_KEY + KEY_ENUMERATE_SUB_KEYS + KEY_NOTIFY + KEY_CREATE_LINK + READ_CONTROL

	' RefConstants
	Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
	Private Const ERROR_SUCCESS As Short = 0
	Private Const REG_SZ As Short = 1
	Private Const REG_DWORD As Short = 4

	' String Constants... Either define yourself or pass them in as parameters.
	Private Const gREGKEYSYSINFOLOC As String = "SOFTWARE\Microsoft\Shared Tools Location"
	''' <summary>
	''' Fallback: this value holds only the folder, so MSINFO32.EXE is appended and checked with
	''' Dir.
	''' </summary>
	Private Const gREGVALSYSINFOLOC As String = "MSINFO"
	''' <summary>
	''' Tried first: this value holds the full path of the program itself.
	''' </summary>
	Private Const gREGKEYSYSINFO As String = "SOFTWARE\Microsoft\Shared Tools\MSINFO"
	Private Const gREGVALSYSINFO As String = "PATH"


	' ***********************************************************************
	'         SysInfo Functionality
	' ***********************************************************************

	' Accesses the Microsoft SysInfo
	Public Sub StartSysInfo()
		Dim sSysInfoPath As String
		' Every failure, including Shell not finding the file, ends at the same message box.
		On Error GoTo SysInfoErr

		' Try to get System Info Program Path\Name from Registry...
		If Not GetKeyValue(HKEY_LOCAL_MACHINE, gREGKEYSYSINFO, gREGVALSYSINFO, sSysInfoPath, False) Then
			' Try to get System Info Program Path Only from Registry...
			If GetKeyValue(HKEY_LOCAL_MACHINE, gREGKEYSYSINFOLOC, gREGVALSYSINFOLOC, sSysInfoPath, False) Then
				' Validate Existance of Known 32 Bit File Version
				If Dir(sSysInfoPath & "\MSINFO32.EXE") <> "" Then
					sSysInfoPath = sSysInfoPath & "\MSINFO32.EXE"

					' Error - File can not be found...
				Else
					GoTo SysInfoErr
				End If

				' Error - Registry Entry can't be found...
			Else
				GoTo SysInfoErr
			End If
		End If
		' The path from the first registry value is not checked beforehand; a missing file raises
		' here and goes to the handler. vbNormalNoFocus opens a normal window but keeps focus
		' here, and Shell returns without waiting.
		Call Shell(sSysInfoPath, vbNormalNoFocus)

		' Without this the success path would fall through into the error message.
		Exit Sub
SysInfoErr:
		modMain.MsgBox("System Information Is Unavailable At This Time", MsgBoxStyle.OkOnly, "", "", 0)
	End Sub

End Module
