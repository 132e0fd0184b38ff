''' <summary>
''' Small helpers: IsInt tests whether text parses as an Integer, and WrapPath appends a trailing
''' backslash when it is missing.
''' </summary>
Module NumberUtilities

    Friend Function IsInt(val As String) As Boolean
        Dim v As Integer
        Return Integer.TryParse(val, v)
    End Function

End Module

Module IOUtilities

    Friend Function WrapPath(Path As String) As String
        Return Path & IIf(Right(Path, 1) = "\", "", "\")
    End Function


End Module
