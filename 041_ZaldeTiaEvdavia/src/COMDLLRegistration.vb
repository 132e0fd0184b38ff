''' <summary>
''' Registers again the COM servers that sit beside this program: every DLL in its folder that is
''' not a .NET assembly goes through regsvr32.
''' </summary>
Friend Module COMDLLRegistration

    Public Sub RestoreCOMRegistration(ByVal RunSilent As Boolean)
        Dim strFolder As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        For Each strFile As String In IO.Directory.GetFiles(strFolder, "*.dll")
            If Not IsNETAssembly(strFile) Then
                Using p As Process = Process.Start("regsvr32", If(RunSilent, "/s ", "") & """" & strFile & """")
                    p.WaitForExit()
                    If p.ExitCode <> 0 Then Throw New Exception("regsvr32 could not register " & strFile)
                End Using
                If Not RunSilent Then Console.WriteLine("Registered " & strFile)
            End If
        Next
    End Sub

    Private Function IsNETAssembly(ByVal FileName As String) As Boolean
        Try
            Reflection.AssemblyName.GetAssemblyName(FileName)
            Return True
        Catch ex As BadImageFormatException
            Return False
        End Try
    End Function

End Module
