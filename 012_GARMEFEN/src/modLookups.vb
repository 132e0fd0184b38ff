''' <summary>
''' Reads a lookup file as CRLF-separated lines, passes that array through Array1DTo2D, and returns
''' Nothing when DoesFileExist reports no file.
''' </summary>
Module modLookups

    Function GetLookupFromFile(ByVal FileName As String)

        If DoesFileExist(FileName, True) Then
            GetLookupFromFile = Split(GetFileAsString(FileName), vbCrLf)
            GetLookupFromFile = Array1DTo2D(GetLookupFromFile, False)
        Else
            GetLookupFromFile = Nothing
        End If

    End Function


End Module
