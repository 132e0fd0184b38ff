''' <summary>
''' Wraps one INI file for reading and saving named settings. The constructor derives the file path
''' from the running application, and both the default Setting property and SaveSetting use that
''' path, with section Main unless another is given.
''' </summary>
Friend Class CControl
    Private strINIFile As String
    Public Property ININame() As String
        Get
            Return strINIFile
        End Get
        Set(Value As String)
            strINIFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Because this is the default property, obj("Key") reads Key from section Main and obj("Key",
    ''' "Other") reads it from section Other.
    ''' </summary>
    Default Public ReadOnly Property Setting(Name As String, Optional Section As String = "Main") As String
        Get
            Return GetINIString(Section, Name, strINIFile)
        End Get
    End Property
    Private Sub Class_Initialize()
        strINIFile = My.Application.Info.DirectoryPath
        ' Builds <app dir>\<ASSEMBLYNAME>.INI. For example, D:\Tools with assembly plplugd gives
        ' D:\Tools\PLPLUGD.INI. The IIf adds a backslash only when the directory lacks one, so it
        ' never doubles.
        strINIFile = strINIFile & IIf(Right(strINIFile, 1) = "\", "", "\")
        strINIFile = strINIFile & UCase(My.Application.Info.AssemblyName) & ".INI"
        ' A missing file is passed, with its full path, to the NO_INI_FILE error entry. ININame
        ' can still point the object elsewhere afterwards.
        If Not DoesFileExist(strINIFile, False) Then
            GLOB.CControl.Errors("NO_INI_FILE").RaiseMe(strINIFile)
            Exit Sub
        End If
    End Sub
    Public Sub New()
        Class_Initialize()
    End Sub
    Public Sub SaveSetting(Name As String, Value As String, Optional Section As String = "Main")
        Call SaveINISetting(Section, Name, Value, strINIFile)
    End Sub
End Class
