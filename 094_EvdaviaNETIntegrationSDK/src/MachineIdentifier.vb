' Reads the processor ID of the first WMI Win32_Processor instance and returns it as a string,
' then disposes the WMI objects.
Imports System.Management
Public Module MachineIdentifier
    Public Function GetProcessorID() As String
        Dim query As ManagementObject
        Dim result As String = String.Empty
        Dim processorInfo As New ManagementClass("win32_processor")
        Dim searcher As ManagementObjectCollection = processorInfo.GetInstances()

        Try
            ' Only the first instance is read, since the loop exits at once; with no instances the
            ' empty string is returned.
            For Each query In searcher
                If result = "" Then
                    result = query.Properties("processorID").Value.ToString
                    Exit For
                End If
            Next

            Return result.ToString

        Catch ex As Exception
            Throw ex
        Finally
            ' Errors raised while disposing are caught here, so they do not replace the returned
            ' value or an exception thrown above.
            Try
                Call processorInfo.Dispose()
                Call searcher.Dispose()
                processorInfo = Nothing
                searcher = Nothing
                GC.Collect()
            Catch ex As Exception
            End Try
        End Try
    End Function
End Module
