''' <summary>
''' Reads and writes named settings in an INI file, and both directions default the section to
''' "Main". The constructor builds the path from the application directory, adds a backslash only
''' when one is missing, then appends the upper-cased assembly name and ".INI". If that file is
''' absent, it raises the NO_INI_FILE error with the path. Assigning ININame afterwards redirects
''' later reads and writes, and that new path gets no existence check.
''' </summary>
Friend Class CControl
    Private strINIFile As String
    Public Property ININame() As String
        Get
            ININame = strINIFile

        End Get
        Set(ByVal Value As String)
            strINIFile = Value
        End Set
    End Property

    Public ReadOnly Property Setting(ByVal Name As String, Optional ByVal Section As String = "Main") As String
        Get
            'get the setting from the .ini file
            Setting = GetINIString(Section, Name, strINIFile)
        End Get
    End Property
    Private Sub Class_Initialize()
        strINIFile = My.Application.Info.DirectoryPath
        strINIFile = strINIFile & IIf(Microsoft.VisualBasic.Right(strINIFile, 1) = "\", "", "\")
        strINIFile = strINIFile & UCase$(My.Application.Info.AssemblyName) & ".INI"

        If Not DoesFileExist(strINIFile, False) Then
            GLOB.CControl.Errors("NO_INI_FILE").RaiseMe(strINIFile)
        End If
    End Sub

    Public Sub New()
        Class_Initialize()
    End Sub

    Public Sub SaveSetting(ByVal Name As String, ByVal Value As String, Optional ByVal Section As String = "Main")
        Call SaveINISetting(Section, Name, Value, strINIFile)
    End Sub
End Class
