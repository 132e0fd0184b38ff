''' <summary>
''' Enumerates ODBC data sources and lets the user pick one. DSNListMatching allocates an ODBC
''' environment and fetches sources one after another until a call stops returning success. It keeps
''' each source whose description matches the requested type, or every source for "All", in a
''' growing 3-by-n array. UserSelectDSN hands that array to frmSelectDSN and returns the chosen
''' name.
''' </summary>
Module modDSN

    Private Const SQL_SUCCESS As Long = 0
    Private Const SQL_FETCH_NEXT As Long = 1

    Public Function GetDSNList(Optional ByVal Driver As String = "All")
        Return DSNListMatching(Driver)
    End Function
    ''' <summary>
    ''' Returns Nothing when nothing matches or allocation fails, because the array is created only
    ''' on the first match. Example: "sql server" becomes "SQL SERVER" and matches the description
    ''' "SQL Server".
    ''' </summary>
    Public Function DSNListMatching(Optional ByVal sDSNType As String = "All") As Array

        Dim hEnv As Integer
        Dim sDSN As String
        Dim sDesc As String
        Dim lenDSN As Integer
        Dim lenDesc As Integer
        Dim lErr As Integer
        Dim sSampleDSN As String
        Dim sSampleDesc As String
        Dim vDSNList As Object

        ' Both 1024-space buffers match the maximum lengths passed to SQLDataSources, and the
        ' returned lengths trim them.
        sDSN = New System.Text.StringBuilder().Insert(0, " ", 1024).ToString()
        sDesc = New System.Text.StringBuilder().Insert(0, " ", 1024).ToString()

        sDSNType = UCase(sDSNType)

        If SQLAllocEnv(hEnv) <> -1 Then
            ' lErr starts at 0, so the first fetch always runs; any non-success result, including
            ' end of list, ends the loop.
            Do Until lErr <> SQL_SUCCESS
                lErr = SQLDataSources(hEnv, SQL_FETCH_NEXT, sDSN, 1024, lenDSN, _
                sDesc, 1024, lenDesc)
                If lErr <> SQL_SUCCESS Then Exit Do
                sSampleDSN = Left(sDSN, lenDSN)
                sSampleDesc = Left(sDesc, lenDesc)
                If sDSNType = UCase(sSampleDesc) Or sDSNType = "ALL" Then
                    ' Entries with an empty name are skipped.
                    If sSampleDSN > "" Then
                        If Not IsArray(vDSNList) Then
                            ' The first match creates column 0, and each later match adds one
                            ' column while Preserve keeps the earlier ones.
                            ReDim vDSNList(2, 0)
                        Else
                            ReDim Preserve vDSNList(2, UBound(vDSNList, 2) + 1)
                        End If
                        ' Row 0 holds the column's own index, so the third match stores 2; rows 1
                        ' and 2 hold name and description.
                        vDSNList(0, UBound(vDSNList, 2)) = UBound(vDSNList, 2)
                        vDSNList(1, UBound(vDSNList, 2)) = sSampleDSN
                        vDSNList(2, UBound(vDSNList, 2)) = sSampleDesc
                    End If
                End If
            Loop
            ' The environment is freed only inside the branch where allocation succeeded.
            SQLFreeEnv(hEnv)
        End If

        DSNListMatching = vDSNList

    End Function

    ''' <summary>
    ''' Returns the upper bound of the given dimension, or lDefault when UBound raises, for example
    ''' on a Nothing value.
    ''' </summary>
    Private Function zUUBound(ByVal avValues As Object, _
            Optional ByVal lDimension As Long = 1, _
            Optional ByVal lDefault As Long = 0) _
            As Long

        ' This function implements a safe UBound function
        ' It will fail only if the array has not been initialized.

        Dim lNewVal As Long

        On Error GoTo HandleErr

        lNewVal = UBound(avValues, CInt(lDimension))

        zUUBound = lNewVal

        On Error GoTo 0

        Exit Function

HandleErr:
        zUUBound = lDefault
    End Function

    Public Function UserSelectDSN() As String

        Dim values As New frmSelectDSN
        Dim retval As Array
        retval = GetDSNList()

        values.Build(retval)
        ' Both an OK result and a selection are needed; otherwise the function returns Nothing.
        If values.ShowDialog() = DialogResult.OK AndAlso values.lvwDSN.SelectedItems.Count > 0 Then
            UserSelectDSN = values.lvwDSN.SelectedItems(0).Text
        End If
        values.Dispose()
    End Function

    Private Declare Function SQLDataSources Lib "ODBC32.DLL" (ByVal henv As Integer, ByVal fDirection As Integer, ByVal szDSN As String, ByVal cbDSNMax As Integer, ByRef pcbDSN As Integer, ByVal szDescription As String, ByVal cbDescriptionMax As Integer, ByRef pcbDescription As Integer) As Integer

    Private Declare Function SQLAllocEnv Lib "ODBC32.DLL" (ByRef env As Integer) As Integer

    Private Declare Function SQLFreeEnv Lib "ODBC32.DLL" (ByVal env As Integer) As Integer

    Private Declare Function GetSystemDirectoryA Lib "kernel32" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

End Module
