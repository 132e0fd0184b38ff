Imports Microsoft.Win32

''' <summary>
''' Tells whether the database driver a connection format names is installed: the ODBC driver of
''' "Driver={...}" under the ODBC driver list of the registry, or the OLE DB provider of
''' "Provider=..." under its class name.
''' </summary>
Public Class FenveLinAccessDriverChecker

	Private mstrFormat As String

	Public Sub New(ByVal Format As String)
		mstrFormat = Format & ""
	End Sub

	Private Function FormatPart(ByVal Name As String) As String
		Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(mstrFormat, "(^|;)\s*" & Name & "\s*=\s*\{?([^;}]*)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
		If m.Success Then Return Trim(m.Groups(2).Value)
		Return ""
	End Function

	''' <summary>
	''' The registry key searched for: "SOFTWARE\ODBC\ODBCINST.INI\" and the driver name, or the
	''' provider's class name; "" when the format names neither.
	''' </summary>
	Public ReadOnly Property DriverRegistrySearchString() As String
		Get
			If FormatPart("Driver") <> "" Then Return "SOFTWARE\ODBC\ODBCINST.INI\" & FormatPart("Driver")
			Return FormatPart("Provider")
		End Get
	End Property

	''' <summary>
	''' 1 installed, 0 not installed, -1 unknown (the format names no driver or provider).
	''' </summary>
	Public Function IsDriverInstalled() As Integer
		Dim objKey As RegistryKey
		If DriverRegistrySearchString = "" Then Return -1
		If FormatPart("Driver") <> "" Then
			objKey = Registry.LocalMachine.OpenSubKey(DriverRegistrySearchString)
		Else
			objKey = Registry.ClassesRoot.OpenSubKey(DriverRegistrySearchString)
		End If
		If objKey Is Nothing Then Return 0
		objKey.Close()
		Return 1
	End Function

End Class
