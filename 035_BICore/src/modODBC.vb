' Builds a list of installed ODBC drivers from the value names under
' HKLM\Software\ODBC\ODBCINST.INI\ODBC Drivers, keeping only names that match a Like pattern.
' Matches are returned in a two-dimensional Object array, one column per driver. If any key is
' missing or nothing matches, the result is Nothing.
Imports Microsoft.Win32

Module modODBC

    Function GetODBCDriverList(Optional ByVal DriverFilter As String = "*") As Object

        Dim colAllDrivers As New System.Collections.Generic.List(Of String)

        Dim Info As String

        Dim hkODBC As RegistryKey
        Dim hkKeyStore As RegistryKey
        Dim hkDrivers As RegistryKey
        Dim hkInst As RegistryKey

        Dim lngDriverNo As Integer

        'Open Registry Key ODBC Drivers


        hkODBC = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software")
        GetODBCDriverList = Nothing
        ' Starting at -1 puts the first match in column 0.
        lngDriverNo = -1

        If Not hkODBC Is Nothing Then
            hkKeyStore = hkODBC.OpenSubKey("ODBC")
            If Not hkKeyStore Is Nothing Then
                hkInst = hkKeyStore.OpenSubKey("ODBCINST.INI")
                If Not hkInst Is Nothing Then
                    hkDrivers = hkInst.OpenSubKey("ODBC Drivers")
                    If Not hkDrivers Is Nothing Then
                        For Each Info In hkDrivers.GetValueNames()
                            colAllDrivers.Add(Info)
                            ' Like uses wildcard patterns, so the default "*" keeps every driver
                            ' and "SQL*" keeps only names that begin with SQL.
                            If Info Like DriverFilter Then
                                lngDriverNo = lngDriverNo + 1
                                If lngDriverNo = 0 Then
                                    ' Rows run 0 to 3 and row 0 is never filled. Drivers are the
                                    ' columns because ReDim Preserve can only grow the last
                                    ' dimension. For example, two matches give an array bounded
                                    ' (3,1), and column 1 holds 1, the name and the name again.
                                    ReDim GetODBCDriverList(3, 0)
                                Else
                                    ReDim Preserve GetODBCDriverList(3, lngDriverNo)
                                End If

                                DirectCast(GetODBCDriverList, Object(,))(1, lngDriverNo) = lngDriverNo
                                DirectCast(GetODBCDriverList, Object(,))(2, lngDriverNo) = Info
                                DirectCast(GetODBCDriverList, Object(,))(3, lngDriverNo) = Info
                            End If
                        Next
                    End If
                    ' If the ODBC Drivers key is missing, hkDrivers is Nothing, and the exception
                    ' from Close is swallowed here.
                    Try
                        hkDrivers.Close()
                    Catch
                    End Try
                    hkInst.Close()
                End If
                hkKeyStore.Close()
            End If
            hkODBC.Close()
        End If

    End Function


End Module
