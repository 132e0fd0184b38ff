Imports FENVELIN

''' <summary>
''' Checks made before a request is handed to the core.
''' </summary>
Friend Module Assertions

    ''' <summary>
    ''' Throws unless the repository's request queue holds the request.
    ''' </summary>
    Friend Sub RequestAssertions(ByVal ConnectionString As String, ByVal RequestID As Long)
        Dim cd As New CData(ConnectionString)
        Dim cmd As Common.DbCommand = cd.Connection.CreateCommand()
        cmd.CommandText = "SELECT COUNT(*) FROM request WHERE id = ?"
        Dim prm As Common.DbParameter = cmd.CreateParameter()
        prm.Value = RequestID
        cmd.Parameters.Add(prm)
        cd.Connection.Open()
        Dim lngCount As Long = CLng(cmd.ExecuteScalar())
        cd.DisConnect()
        If lngCount = 0 Then Throw New Exception("Request " & RequestID & " does not exist in the repository")
    End Sub

End Module
