Option Strict Off
Option Explicit On

''' <summary>
''' File properties.
''' </summary>
Friend Module modFilePropertiesExtensions

    ''' <summary>
    ''' The time the file was last written.
    ''' </summary>
    Public Function GetFileModTime(ByVal FileName As String) As Date
        Return System.IO.File.GetLastWriteTime(FileName)
    End Function

End Module
