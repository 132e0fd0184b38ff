''' <summary>
''' Provides data access helpers: a CData bound to the configuration connection string, lookup of a
''' working set by numeric id or by guid, and a table of compatible DLL versions. SVDConnSysConfig
''' builds the connection string, for SQL Server from the publisher settings or for a Jet database
''' from the session or a supplied path. ConfigData uses that string. GetWorkingSetByGUID queries
''' through ConfigData to map a guid to an id, then GetWorkingSet loads and positions the working
''' set.
''' </summary>
Module modAuditor

#Region "Config Data"

    ''' <summary>
    ''' Each call returns a new CData configured with the connection string as it stands at that
    ''' moment.
    ''' </summary>
    Public Function ConfigData() As CData
        Dim Cfg As CData

        Cfg = New CData
        Cfg.ConnectionString = SVDConnSysConfig()

        Return Cfg
    End Function
#End Region

#Region "Working Set"
    Public Function GetWorkingSet(ByVal ID As Integer) As CXLentWorkingSet
        Dim wset As PLLIB.IBrowsable

        wset = New CXLentWorkingSet
        ' Refresh runs before SSeek, so the seek searches freshly loaded data.
        wset.Refresh()
        wset.SSeek(ID)
        GetWorkingSet = wset
        wset = Nothing
    End Function

    Public Function GetWorkingSetByGUID(ByVal GUID As String) As CXLentWorkingSet
        Dim wsid As Integer
        ' Single quotes are doubled so that a guid containing a quote stays inside the SQL
        ' literal.
        wsid = ConfigData.GetDataValue("SELECT id FROM working_set WHERE guid_key = '" & Replace(GUID, "'", "''") & "'")

        ' An id of zero or less counts as not found, and the function then returns Nothing.
        If wsid > 0 Then
            Return GetWorkingSet(wsid)
        End If
        Return Nothing
    End Function
#End Region
    Public Function SVDConnSysConfig(Optional ByRef strSVDConnSysConfig As String = "") As String
        Dim sconn As String
        If GSesh("SQLSVD") Then
            Dim sOwnerServerTEMP As String
            sOwnerServerTEMP = GSesh("SQLServer")
            sOwnerServerTEMP = modIxsaNixAdmin.GAPP("SQLServer", "Publisher")
            sconn = modIxsaNixAdmin.GAPP("SQLConn", "Publisher")

            ' Both parts get a trailing ";" so they join into pairs, e.g. server SRV1 and database
            ' SVD give "Server=SRV1;Database=SVD;".
            If Right(sconn, 1) <> ";" Then
                sconn = sconn & ";"
            End If
            If Right(sOwnerServerTEMP, 1) <> ";" Then
                sOwnerServerTEMP = sOwnerServerTEMP & ";"
            End If

            SVDConnSysConfig = "Driver={SQL Server};Server=" & sOwnerServerTEMP & "Database=" & sconn & "Uid=sa;Pwd=YOUR_SQL_PASSWORD;"
        Else
            ' An empty argument falls back to the session's ConnSVDConfig value.
            If strSVDConnSysConfig = "" Then
                sconn = GSesh("ConnSVDConfig")
            Else
                sconn = strSVDConnSysConfig
            End If

            sconn = Trim(sconn)

            ' Only the first 8 characters are compared, ignoring case. Any string that starts with
            ' "provider" is kept as it is, and anything else is treated as a bare file path, e.g.
            ' C:\d\svd.mdb becomes "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\d\svd.mdb;".
            If UCase(Left(sconn, 8)) <> UCase(Left("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=", 8)) Then
                sconn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sconn
            End If

            If Right(sconn, 1) <> ";" Then
                sconn = sconn & ";"
            End If

            sconn = sconn & "Jet OLEDB:Database Password=@@SVD_PASSWORD@@;"
            sconn = Replace(sconn, "@@SVD_PASSWORD@@", "YOUR_DB_PASSWORD")

            SVDConnSysConfig = sconn
        End If
    End Function


    Public Function LoadWorkingSetVariableFromDB(ByVal SQL As String, ByVal WorkingSetID As Integer)
        Static sCache As String
        Dim wset As CXLentWorkingSet

        If SQL > "" Then
            If Not (sCache > "") Then
                wset = GetWorkingSet(WorkingSetID)
                wset.CacheAllWorkingSetVariables()
                wset = Nothing
            End If
        Else
        End If

    End Function

#Region "PP Limits"

    ''' <summary>
    ''' Matched after removing ".DLL". Any name not listed gets 6.0.5, the same as GALVALIO.
    ''' </summary>
    Public Function GetCompatableAuditorDLLVersions(ByVal DLLName As String) As String
        DLLName = Replace(DLLName, ".DLL", "")
        Select Case DLLName
            Case "PLPLUGD", "PLPLUGE", "PLDRILL", "OBVOLOR"
                Return "6.5.1"

            Case "GALVALIO"
                Return "6.0.5"

            Case Else
                Return "6.0.5"
        End Select
    End Function

#End Region


End Module
