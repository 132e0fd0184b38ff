Option Strict Off
Option Explicit On

''' <summary>
''' New globally unique identifiers as text.
''' </summary>
Friend Module modGUID

    ''' <summary>
    ''' A new GUID in registry form, e.g. {0F8FAD5B-D9CB-469F-A165-70867728950E}.
    ''' </summary>
    Public Function GetGUID() As String
        Return Guid.NewGuid().ToString("B").ToUpper()
    End Function

End Module
