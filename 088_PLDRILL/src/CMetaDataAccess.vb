' Opens an ADO connection to a repository database and runs SQL against it, returning either a
' single value or an open recordset. Connect must be called first, because both query methods pass
' the Connection field and only Connect creates it. SVDConn turns a bare file path into a full OLE
' DB connection string, choosing the provider from the file extension and the Is64Bit flag.
Imports VB = Microsoft.VisualBasic

Class CMetaDataAccess

    Private Connection As ADODB.Connection
    Sub New()
    End Sub
#Region " Public Methods "

    ''' <summary>
    ''' Each call replaces the Connection field with a new connection and does not close any earlier
    ''' one.
    ''' </summary>
    Public Sub Connect(ByVal RepositoryFile As String, Optional ByVal Is64Bit As Boolean = False)
        Connection = New ADODB.Connection
        With Connection
            .ConnectionString = SVDConn(RepositoryFile, Is64Bit)
            .Open()
        End With
    End Sub
    Public Function GetDataValue(ByVal SQL As String) As Object
        Dim Recordset As ADODB.Recordset
        Recordset = New ADODB.Recordset
        ' A keyset cursor is used so that RecordCount reports the real row count. A forward-only
        ' cursor reports -1, which would make the check below skip every result.
        Recordset.Open(SQL, Connection, ADODB.CursorTypeEnum.adOpenKeyset, -1)

        If Recordset.RecordCount > 0 Then
            Recordset.MoveFirst()
            ' Only the first field of the first row is returned, passed through MapNull with an
            ' empty-string default. A query with no rows gives Nothing instead.
            GetDataValue = modDrillBuild.MapNull(Recordset.Fields(0).Value, "")
        Else
            GetDataValue = Nothing
        End If
        Recordset.Close()
    End Function

    Public Function GetDataRecordset(ByVal strSQL As String) As Object
        Dim oRST As ADODB.Recordset
        oRST = New ADODB.Recordset
        oRST.Open(strSQL, Connection, ADODB.CursorTypeEnum.adOpenKeyset, -1)
        ' The recordset is returned still open, and closing it is left to the caller.
        GetDataRecordset = oRST
    End Function
#End Region
#Region " Utility functions "

    ''' <summary>
    ''' For example, repo.mdb with useACE False becomes the Jet provider prefix, then Data
    ''' Source=repo.mdb; and then the password property. A path ending in .sdf, in any case and
    ''' after trimming, gets the SQL Server Compact provider instead.
    ''' </summary>
    Private Function SVDConn(Optional ByRef strSVDConn As String = "", Optional ByVal useACE As Boolean = False) As String
        Dim blnView As Boolean
        Dim strConn As String
        Dim blnSDF As Boolean
        Dim lngBegin As Integer
        Dim lngEnd As Integer
        Dim strTable As String
        Dim blnExcel As Boolean
        If VB.LCase(VB.Trim(strSVDConn)) Like "*.sdf" Then
            blnSDF = True
        End If

        If blnSDF = True Then
            strConn = strSVDConn
            strConn = Trim(strConn)
            ' Only the first eight characters, "Provider", are compared. Any input that already
            ' starts with Provider is treated as a full connection string and gets no prefix.
            If UCase(VB.Left(strConn, 8)) <> UCase(VB.Left("Provider=Microsoft.SQLSERVER.CE.OLEDB.3.5;Data Source=", 8)) Then
                strConn = "Provider=Microsoft.SQLSERVER.CE.OLEDB.3.5;Data Source=" & strConn
            End If
            ' A trailing semicolon is ensured so that the password property appended next stands
            ' as a separate key.
            If VB.Right(strConn, 1) <> ";" Then
                strConn = strConn & ";"
            End If
            strConn = strConn & "SSCE:Database Password='@@SVD_PASSWORD@@';"
            strConn = Replace(strConn, "@@SVD_PASSWORD@@", "YOUR_DATABASE_PASSWORD")
        Else
            strConn = strSVDConn
            strConn = Trim(strConn)
            If useACE Then
                If UCase(VB.Left(strConn, 8)) <> UCase(VB.Left("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=", 8)) Then
                    strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strConn
                End If
            Else
                If UCase(VB.Left(strConn, 8)) <> UCase(VB.Left("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=", 8)) Then
                    strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strConn
                End If
            End If

            If VB.Right(strConn, 1) <> ";" Then
                strConn = strConn & ";"
            End If
            strConn = strConn & "Jet OLEDB:Database Password=@@SVD_PASSWORD@@;"
            strConn = Replace(strConn, "@@SVD_PASSWORD@@", "YOUR_DATABASE_PASSWORD")
        End If
        SVDConn = strConn
    End Function



#End Region

    Private Sub Class_Terminate_Renamed()
        If Not (Connection Is Nothing) Then
            If Connection.State = ADODB.ObjectStateEnum.adStateOpen Then
                Connection.Close()
                Connection = Nothing
            End If
        End If
    End Sub
End Class
