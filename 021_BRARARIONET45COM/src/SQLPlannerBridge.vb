' Routes SQL and REST queries from the parent Bridge to external executer components loaded by
' file name from one directory. Each public method passes a DLL path, a type name and an argument
' array to the parent's GetObject, stores the returned executer in the shared objExec field,
' configures it through late-bound property sets and forwards the call, returning whatever the
' executer returns as Object. objExec holds only the executer from the most recent call. All
' methods share one error handler that rethrows the inner exception when there is one.
Option Explicit On

Public Class SQLPlannerBridge
#Region " Private Members "
    ''' <summary>
    ''' Declared As Object so every member access on it is late-bound and resolved at run time
    ''' against whichever executer type was loaded.
    ''' </summary>
    Private objExec As Object
    Private mobjParent As Bridge
    Private mstrPath As String
#End Region

    ''' <summary>
    ''' Path is joined to DLL names by plain concatenation, so it must already end with a directory
    ''' separator.
    ''' </summary>
    Public Sub New(ByRef Parent As Bridge, ByVal Path As String)
        mobjParent = Parent
        mstrPath = Path
    End Sub

    Public Function Execute(ByVal ConnectionString As String, ByVal SQL As String, ByVal ODBCJoinStyle As Boolean, ByVal NumberOfLeftJoinsSupported As Long, ByVal KeepWorkerDBAlive As Boolean, _
                            ByVal WorkerDBTypeID As Long) As Object
        Try
            ' WorkerDBTypeID 113 passes False as the executer's second constructor argument; every
            ' other value passes True, along with the connection string.
            If WorkerDBTypeID = 113 Then
                objExec = mobjParent.GetObject(mstrPath & "ALUNISQL.dll", "SQL_Planner.SQL_Execution.SQLExecuter", {ConnectionString, False})
            Else
                objExec = mobjParent.GetObject(mstrPath & "ALUNISQL.dll", "SQL_Planner.SQL_Execution.SQLExecuter", {ConnectionString, True})
            End If
            ' These options are set on the new instance before Execute, since they configure the
            ' executer that runs the query.
            objExec.Interactive = True
            objExec.ReturnADODBRecordset = True
            objExec.KeepWorkerDBAlive = KeepWorkerDBAlive
            objExec.ODBCStyleJoin = ODBCJoinStyle
            objExec.NumberOfLeftJoinsSupported = NumberOfLeftJoinsSupported     'BUG10401
            Return objExec.Execute(SQL)
        Catch ex As Exception
            Dim uex As Exception = New Exception
            If ex.InnerException IsNot Nothing Then uex = ex.InnerException Else uex = ex
            Throw uex
        End Try
    End Function

    Public Function ExportReport()
    End Function

    Public Function GetAPIEndpointAliases(ByVal RestAPIIntegrationAssembly As String, ByVal RestAPIIntegrationClassId As String, ByVal RestAPIKey As String, ByVal APIDefinitionPath As String, _
                              ByVal UserName As String, ByVal Password As String) As Object

        Try
            ' The REST executer is created with Nothing as its argument array, and GetTableNames
            ' receives the integration assembly, class id, definition path and credentials.
            objExec = mobjParent.GetObject(mstrPath & "ALUNISQLREST.dll", "Evdavia.UNISQLREST.SQL_Execution.RESTSQLExecuter", Nothing)
            Return objExec.GetTableNames(RestAPIIntegrationAssembly, RestAPIIntegrationClassId, APIDefinitionPath, UserName, Password)
        Catch ex As Exception
            Dim uex As Exception = New Exception
            If ex.InnerException IsNot Nothing Then uex = ex.InnerException Else uex = ex
            Throw uex
        End Try
    End Function

    Public Function GetAPIEndpointColumns(ByVal RestAPIIntegrationAssembly As String, ByVal RestAPIIntegrationClassId As String, ByVal RestAPIKey As String, ByVal APIDefinitionPath As String, _
                                          ByVal UserName As String, ByVal Password As String, ByVal EndPointAlias As String) As Object
        Try
            objExec = mobjParent.GetObject(mstrPath & "ALUNISQLREST.dll", "Evdavia.UNISQLREST.SQL_Execution.RESTSQLExecuter", Nothing)
            ' Same setup as GetAPIEndpointAliases, but asks GetFieldNames for the columns of a
            ' single EndPointAlias.
            Return objExec.GetFieldNames(RestAPIIntegrationAssembly, RestAPIIntegrationClassId, APIDefinitionPath, UserName, Password, EndPointAlias)
        Catch ex As Exception
            Dim uex As Exception = New Exception
            If ex.InnerException IsNot Nothing Then uex = ex.InnerException Else uex = ex
            Throw uex
        End Try
    End Function

    Public Function ExecuteRESTBasicAuth(ByVal RestAPIIntegrationAssembly As String, ByVal RestAPIIntegrationClassId As String, ByVal RestAPIKey As String, ByVal APIDefinitionPath As String, _
                                        ByVal UserName As String, ByVal Password As String, ByVal SQL As String) As Object
        Try
            objExec = mobjParent.GetObject(mstrPath & "ALUNISQLREST.dll", "Evdavia.UNISQLREST.SQL_Execution.RESTSQLExecuter", Nothing)
            ' Both REST execute methods call a member named Execute; late binding picks the
            ' overload at run time from the arguments, seven here with user name and password
            ' versus six with an access token.
            Return objExec.Execute(RestAPIIntegrationAssembly, RestAPIIntegrationClassId, RestAPIKey, APIDefinitionPath, UserName, Password, SQL)
        Catch ex As Exception
            Dim uex As Exception = New Exception
            If ex.InnerException IsNot Nothing Then uex = ex.InnerException Else uex = ex
            Throw uex
        End Try
    End Function

    Public Function ExecuteRESTAccessToken(ByVal RestAPIIntegrationAssembly As String, ByVal RestAPIIntegrationClassId As String, ByVal RestAPIKey As String, ByVal APIDefinitionPath As String, _
                                        ByVal AccessToken As String, ByVal SQL As String) As Object
        Try
            objExec = mobjParent.GetObject(mstrPath & "ALUNISQLREST.dll", "Evdavia.UNISQLREST.SQL_Execution.RESTSQLExecuter", Nothing)
            Return objExec.Execute(RestAPIIntegrationAssembly, RestAPIIntegrationClassId, RestAPIKey, APIDefinitionPath, AccessToken, SQL)
        Catch ex As Exception
            Dim uex As Exception = New Exception
            If ex.InnerException IsNot Nothing Then uex = ex.InnerException Else uex = ex
            Throw uex
        End Try
    End Function

    ''' <summary>
    ''' Same setup as Execute but loads ALVIPSQL.dll and also sets the VIP data path and encryption
    ''' settings before running the query.
    ''' </summary>
    Public Function ExecuteVIP(ByVal ConnectionString As String, ByVal SQL As String, ByVal ODBCJoinStyle As Boolean, _
                               ByVal NumberOfLeftJoinsSupported As Long, ByVal KeepWorkerDBAlive As Boolean, ByVal WorkerDBTypeID As Long, _
                               ByVal VIPPath As String, _
                               ByVal UseEncryption As Boolean, ByVal EncryptionKey As String) As Object
        Try
            If WorkerDBTypeID = 113 Then
                objExec = mobjParent.GetObject(mstrPath & "ALVIPSQL.dll", "SQL_Planner.SQL_Execution.SQLExecuter", {ConnectionString, False})
            Else
                objExec = mobjParent.GetObject(mstrPath & "ALVIPSQL.dll", "SQL_Planner.SQL_Execution.SQLExecuter", {ConnectionString, True})
            End If

            objExec.Interactive = True
            objExec.ReturnADODBRecordset = True
            objExec.KeepWorkerDBAlive = KeepWorkerDBAlive
            objExec.ODBCStyleJoin = ODBCJoinStyle
            objExec.NumberOfLeftJoinsSupported = NumberOfLeftJoinsSupported     'BUG10401

            ' These extra settings are applied after the shared options and before Execute, so the
            ' query runs with them in place.
            objExec.VIPDataPath = VIPPath
            objExec.UseEncryption = UseEncryption
            objExec.EncryptionKey = EncryptionKey

            ' Assigning to the function name returns the value just as Return does, because
            ' nothing else runs after it on success.
            ExecuteVIP = objExec.Execute(SQL)

        Catch ex As Exception
            Dim uex As Exception = New Exception
            If ex.InnerException IsNot Nothing Then uex = ex.InnerException Else uex = ex
            Throw uex
        End Try
    End Function
End Class
