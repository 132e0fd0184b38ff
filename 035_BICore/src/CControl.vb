Option Strict Off
Option Explicit On

''' <summary>
''' The program's settings, read from and saved to its INI file beside the program (the upper-cased
''' assembly name with .INI); "Main" is the default section.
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

    Default Public ReadOnly Property Item(Name As String, Optional Section As String = "Main") As String
        Get
            Return GetINIString(Section, Name, strINIFile)
        End Get
    End Property

    ''' <summary>
    ''' A setting read the same way as Item (used for lists of property names and their values).
    ''' </summary>
    Public ReadOnly Property Properties(Name As String, Optional Section As String = "Main") As String
        Get
            Return GetINIString(Section, Name, strINIFile)
        End Get
    End Property

    Public Sub New()
        strINIFile = WrapPath(My.Application.Info.DirectoryPath) & UCase(My.Application.Info.AssemblyName) & ".INI"
        ' A missing INI is reported under NO_INI_FILE with the expected path.
        If Not DoesFileExist(strINIFile, False) Then
            GLOB.CControl.Errors("NO_INI_FILE").RaiseMe(strINIFile)
        End If
    End Sub

    Public Sub SaveSetting(Name As String, Value As String, Optional Section As String = "Main")
        Call SaveINISetting(Section, Name, Value, strINIFile)
    End Sub
End Class
