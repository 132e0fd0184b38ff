''' <summary>
''' Module de getExecutingPath
''' </summary>
Public Module AppPath
    ''' <summary>
    ''' get Application Exe Path
    ''' </summary>
    Public Function getExecutingPath() As String
        Dim sPath As String
        ' CodeBase is a URI; GetDirectoryName yields a backslash path starting with file:\.
        sPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)
        Dim bIsLocalFile As Boolean = sPath.ToLower.StartsWith("file:\")
        sPath = sPath.Replace("file:\", "")
        ' Where / separates folders the URI leaves file: before the path.
        If sPath.StartsWith("file:/") Then sPath = sPath.Substring(5)
        ' Without the prefix, a share path reads server\share\App and is not found, so the UNC \\
        ' is put back.
        If bIsLocalFile And Not System.IO.Directory.Exists(sPath) Then
            sPath = "\\" & sPath
        End If
        Return sPath

    End Function
    ''' <summary>
    ''' Get Application Exe Path
    ''' </summary>
    Public Function getExecutingPathII(ByRef objInteg As Integrator) As String
        Dim sPath As String

        sPath = getExecutingPath()
        Return sPath

    End Function
    ''' <summary>
    ''' remove path
    ''' </summary>
    Public Function StripPathFromFile(ByVal FullPath As String) As String
        Dim strTmp As String
        Dim lngPos As Long
        strTmp = StrReverse(FullPath)
        'Buscamos la pos de '\' 
        lngPos = InStr(strTmp, "\")
        ' Example: C:\dir\a.txt gives C:\dir\ with the trailing backslash, and a name with no
        ' backslash gives an empty string.
        If lngPos > 0 Then
            'extraemos el dato
            strTmp = Mid(strTmp, CInt(lngPos))
            'regresamos el dato al formato original
            strTmp = StrReverse(strTmp)
        Else
            'no existe el '\'
            strTmp = ""
        End If
        StripPathFromFile = strTmp
    End Function

    ''' <summary>
    ''' The Jet OLE DB provider that opens the repository file exists on Windows only; elsewhere the
    ''' file is a SQLite database reached through the SQLite ODBC driver. Nothing on Windows.
    ''' </summary>
    Friend Function RepositoryODBCConnectionString(ByVal RepositoryFolder As String) As String
        If Environment.OSVersion.Platform <> PlatformID.Unix Then Return Nothing
        Return "Driver=SQLite3;Database=" & RepositoryFolder.Replace("\", "/") & "/evdavia.svd"
    End Function

End Module
