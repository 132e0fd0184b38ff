' Wraps the kernel32 ANSI temp-path and temp-file-name calls to give the Windows temporary folder
' and a new unique temporary file name, cutting the fixed-length buffers the API fills at their
' first null.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Namespace PLSERIAL
Module modWinTempFiles
	'Windows Temporary Files Functions
	
	'**Public API declarations for temporary files**
	
	Private Declare Function GetTempPath Lib "kernel32"  Alias "GetTempPathA"(ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
	Private Declare Function GetTempFileName Lib "kernel32"  Alias "GetTempFileNameA"(ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer
	
	'**Public Wrapper Functions**
	
	Public Function CreateTempFile(ByRef sPrefix As String) As String
		Dim sTmpPath As New VB6.FixedLengthString(512)
		Dim sTmpName As New VB6.FixedLengthString(576)
		Dim nRet As Integer
		nRet = GetTempPath(512, sTmpPath.Value)
		' GetTempPath returns the path length, or a larger required size when 512 is too small, so
		' only 1 to 511 goes on.
		If (nRet > 0 And nRet < 512) Then
			' A unique value of 0 makes the API choose the name itself and create the file.
			nRet = GetTempFileName(sTmpPath.Value, sPrefix, 0, sTmpName.Value)
			If nRet <> 0 Then CreateTempFile = Left(sTmpName.Value, InStr(sTmpName.Value, vbNullChar) - 1)
		End If
	End Function
	
	Public Function WinTempPath() As String
		Dim sTmpPath As New VB6.FixedLengthString(1048)
		Dim nRet As Integer
		sTmpPath.Value = Space(1048)
		nRet = GetTempPath(1048, sTmpPath.Value)
		If nRet Then sTmpPath.Value = Left(sTmpPath.Value, InStr(sTmpPath.Value, vbNullChar) - 1)
		WinTempPath = Trim(sTmpPath.Value)
	End Function
	
End Module
End Namespace
