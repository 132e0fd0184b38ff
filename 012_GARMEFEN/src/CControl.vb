''' <summary>
''' Settings read from an INI file: the file named, or with "" the program's own INI file (the
''' upper-cased assembly name with .INI, beside the program).
''' </summary>
Public Class CControl

	Private mstrINIFile As String

	Public Sub New(ByVal INIFile As String)
		If INIFile = "" Then
			INIFile = System.IO.Path.Combine(My.Application.Info.DirectoryPath, UCase(My.Application.Info.AssemblyName) & ".INI")
		End If
		mstrINIFile = INIFile
	End Sub

	Public ReadOnly Property ININame() As String
		Get
			Return mstrINIFile
		End Get
	End Property

	''' <summary>
	''' "" when the setting is missing.
	''' </summary>
	Default Public ReadOnly Property Setting(ByVal Name As String, Optional ByVal Section As String = "Main") As String
		Get
			Return GetINIString(Section, Name, mstrINIFile) & ""
		End Get
	End Property

End Class
