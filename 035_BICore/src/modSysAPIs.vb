Module modSysAPIs
	' *****************************************
	'             System API Functions
	' *****************************************

	' The following APIs are mostly "kernel" level functions
	'
	' ***********************************************************************
	'         System API Function and Type Definitions
	'               These were taken from the API Text Viewer program
	' ***********************************************************************

	' *****************************************
	'      System APIs
	' *****************************************
	Public Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
	Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal sBuffer As String, ByRef lSize As Integer) As Integer
	Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
	Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
	' Used only in the GetShortFolderName function.
	' This is a totally optional function.  Not needed to be used
	' to do anything with System Values.
	Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

	''' <summary>
	''' The empty body never runs; the attribute routes calls to shell32, and Unicode matches that
	''' export's wide-string parameter.
	''' </summary>
	<System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="SetCurrentProcessExplicitAppUserModelID", CharSet:=System.Runtime.InteropServices.CharSet.Unicode)>
	Public Sub SetCurrentProcessExplicitAppUserModelID(ByVal AppID As String)
	End Sub

	'UPGRADE_WARNING: Structure TIMECAPS may require marshalling attributes to be passed as an argument in this Declare statement. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="7E834027-0D42-463A-9A16-03111780BE66"'
	Public Declare Function timeGetDevCaps Lib "winmm.dll" (ByRef lpTimeCaps As TIMECAPS, ByVal uSize As Integer) As Integer
	Public Declare Function timeGetTime Lib "winmm.dll" Alias "timeGetTime" () As Integer
	Public Declare Function timeBeginPeriod Lib "winmm.dll" Alias "timeBeginPeriod" (ByVal uPeriod As Integer) As Integer

	Private Declare Sub GetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME)
	''' <summary>
	''' Eight 16-bit fields in this exact order, matching the native layout that GetSystemTime
	''' fills.
	''' </summary>
	Private Structure SYSTEMTIME
		Dim wYear As Short
		Dim wMonth As Short
		Dim wDayOfWeek As Short
		Dim wDay As Short
		Dim wHour As Short
		Dim wMinute As Short
		Dim wSecond As Short
		Dim wMilliseconds As Short
	End Structure
	'UPGRADE_WARNING: Structure TIMECAPS may require marshalling attributes to be passed as an argument in this Structure. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="7E834027-0D42-463A-9A16-03111780BE66"'
	Public Structure TIMECAPS
		Dim wPeriodMin As Integer
		Dim wPeriodMax As Integer
	End Structure

	Public Sub SetAppUserModelID(ByVal mode As String)
		' Windows groups taskbar buttons by this ID, e.g. mode "Admin" gives "BICore.Admin"; it
		' must be set before the first window is shown.
		SetCurrentProcessExplicitAppUserModelID($"BICore.{mode}")
	End Sub

	' Returns the value of the OS user name
	Public Function GetOSUserName() As String
		Dim sBuffer As New VB6.FixedLengthString(25)
		Dim lSize As Integer
		Dim r As Integer

		' Call the GetUserName API to get the user's logon name.
		' If GetUserName returns a non-zero value, lSize contains
		' the length of the null-terminated string returned in
		' sBuffer.  Otherwise, the call to GetUserName failed.

		lSize = 25

		' Where the Windows DLL can't be loaded the framework gives the same name.
		Try
			r = GetUserName(sBuffer.Value, lSize)
		Catch ex As DllNotFoundException
			sBuffer.Value = Environment.UserName & Chr(0)
		End Try

		' Everything from the first null terminator on is dropped; a name that does not fit 25
		' characters with its terminator makes the call fail.
		GetOSUserName = Left(sBuffer.Value, InStr(sBuffer.Value, Chr(0)) - 1)
	End Function
	' Returns the Name used to login to the Workstation on the Network

	Public Function GetWorkstationName() As String


		Dim ComputerName As String
		Dim ret As Integer
		Dim BuffSize As Integer

		' The ComputerName variable will contain the ComputerName
		ComputerName = Space(16)

		' Set the BuffSize to the Max Buffer Size
		BuffSize = Len(ComputerName)

		' The API Call expects the BuffSize as a Numeric, so use Len(ComputerName) to get
		' the length for the Buffer, and convert the String to a Numeric if it returns zero
		' Where the Windows DLL can't be loaded the framework gives the same name.
		Try
			ret = GetComputerName(ComputerName, BuffSize)
		Catch ex As DllNotFoundException
			ComputerName = Environment.MachineName & Chr(0)
			ret = 1
		End Try
		' 16 characters hold a 15-character computer name plus terminator; the cut happens before
		' ret is checked.
		ComputerName = Left(ComputerName, InStr(ComputerName, Chr(0)) - 1)

		' If the API returns 0 then an error occurred or no workstation name found
		If ret = 0 Then
			Err.Raise(1, "GetWorkstationName", "Could not retrieve the Workstation Name.")
		End If

		GetWorkstationName = Trim(ComputerName)
	End Function
	' Returns the current System Directory

	Public Function GetSystemDir() As String
		Dim sBuffer As New VB6.FixedLengthString(256)
		Dim Size As Short

		' The return is the length copied without the terminator, so Left keeps just the path; a
		' failed call returns 0 and gives "".
		Size = GetSystemDirectory(sBuffer.Value, 256)
		GetSystemDir = Left(sBuffer.Value, Size)

	End Function
	' Returns the current Windows Directory

	Public Function GetWindowsDir() As String
		Dim sBuffer As New VB6.FixedLengthString(256)
		Dim Size As Short

		Size = GetWindowsDirectory(sBuffer.Value, 256)
		GetWindowsDir = Left(sBuffer.Value, Size)

	End Function
	' Returns the current time of day with milliseconds

	Public Function TimeToMillisecond() As String
		Dim ST As SYSTEMTIME
		On Error Resume Next
		Call GetSystemTime(ST)
		' Hours, minutes and seconds are local time from Now, the milliseconds come from the UTC
		' clock; parts are not zero-padded, e.g. 9:5:3:347.
		TimeToMillisecond = Hour(Now) & ":" & Minute(Now) & ":" & Second(Now) & ":" & ST.wMilliseconds

	End Function


	Private dc As Double

	Public Function NowToMilliSecond() As Double
		Dim ST As SYSTEMTIME
		On Error Resume Next ' Incase of user manipulating sys clock
		Call GetSystemTime(ST)
		' Seconds since midnight UTC with the milliseconds joined as the fraction text, then
		' converted: 10:02:05.347 gives 36125.347. Drops to near zero at midnight UTC.
		dc = 3600 * ST.wHour + 60 * ST.wMinute + ST.wSecond & "." & VB6.Format(ST.wMilliseconds, "000")
		NowToMilliSecond = dc
	End Function

	' This function returns the short folder name from the full path name.
	' This is only used as a part of the MRU function and adds no value.
	' Specified is the Full Path of the Executable ..\test\app.exe, and the result returned
	' is '..\test\',  Convert 'C:\Program Files\App.exe' into 'C:\PROGRA~1'
	' The long path name is returned if for any reason the short path name can not be
	' determined i.e on an un-floppied a:\
	Public Function GetShortFolderName(ByRef sFile As String) As String
		Dim sTmp As New VB6.FixedLengthString(67)
		Dim lpl As Integer

		lpl = GetShortPathName(sFile, sTmp.Value, Len(sTmp.Value))
		' lpl is the short path's length without terminator; a return of 0 leaves an empty string.
		GetShortFolderName = Left(sTmp.Value, lpl)

	End Function
End Module
