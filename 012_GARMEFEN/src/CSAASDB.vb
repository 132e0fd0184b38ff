' Resolves the connection string used by the entities and reports whether SQL Server is in use.
Imports FENVELIN
Public Class CSAASDB
    Private mstrConnStr As String
    Private mblnUsingSQLServer As Boolean

    ReadOnly Property ConnectionString As String
        Get
            Return mstrConnStr
        End Get
    End Property

    ReadOnly Property UsingSQLServer As Boolean
        Get
            Return mblnUsingSQLServer
        End Get
    End Property

    Public Sub New(Optional ByVal ConnectionString As String = "")
        ' Handles three cases. Empty or INI:-prefixed text is read through CConfiguration, along
        ' with its SQL Server flag. SVD:-prefixed text also goes through CConfiguration. Anything
        ' else is kept as given, and the flag stays at its default of False. A Nothing argument
        ' throws at Length.
        If (ConnectionString.Length > 0 And ConnectionString.StartsWith("INI:")) Or ConnectionString = "" Then

            Dim objConf As New CConfiguration(ConnectionString)
            mstrConnStr = objConf.SVDConnectionString
            mblnUsingSQLServer = objConf.UsingSQLServer
        ElseIf (ConnectionString.Length > 0 And ConnectionString.StartsWith("SVD:")) Then
            Dim objConf As New CConfiguration(ConnectionString)
            mstrConnStr = objConf.SVDConnectionString
            mblnUsingSQLServer = False
            'Ignore the SQLServer param in INI string and don't use SQL Server when using SVD:\\... 
        Else
            mstrConnStr = ConnectionString
        End If
    End Sub
End Class
