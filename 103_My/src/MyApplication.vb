' Registers two components for COM when the application starts, then ends the process. The startup
' handler checks that the bridge assembly, regasm and a bundled regsvr32 exist. It then
' unregisters and re-registers the bridge with regasm, does the same for PLLIB.dll with regsvr32,
' and tests the bridge by creating it through COM. Each tool is waited on so the steps run in
' order, and any failure is shown in one message box.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            Try

                ' regasm is taken from the directory of the runtime this process runs on, so the
                ' registration matches that runtime.
                Dim RegAsmLocation As String = System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory() & "\regasm.exe"
                Dim BridgeLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\bicomponentsdotnet\COMBRIDGE\Evdavia.NET.COM.dll"
                Dim PlLibLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\bicomponents\PLLIB.dll"
                ' GetRootAppDirectory already ends in a backslash, so "C:\App" yields
                ' "C:\App\UR\regsvr32.exe".
                Dim RegSvr32Location As String = GetRootAppDirectory() & "UR\regsvr32.exe"

                If Not System.IO.File.Exists(BridgeLocation) Then
                    Throw New Exception(BridgeLocation & " is missing.")
                End If

                If Not System.IO.File.Exists(RegAsmLocation) Then
                    Throw New Exception(RegAsmLocation & " is missing.")
                End If

                If Not System.IO.File.Exists(RegSvr32Location) Then
                    Throw New Exception(RegSvr32Location & " is missing.")
                End If

                Dim RegAsmProc As New Process

                'Unregister the bridge before registration.

                Console.WriteLine("Registering " & BridgeLocation & "....")

                RegAsmProc.StartInfo.FileName = RegAsmLocation
                ' Chr(34) quotes the path so a folder name containing spaces reaches regasm as one
                ' argument.
                RegAsmProc.StartInfo.Arguments = Chr(34) & BridgeLocation & Chr(34) & " /unregister"
                RegAsmProc.Start()
                RegAsmProc.WaitForExit()

                'It is NOT an error if an assembly is not registered - we simply treat this
                '   as a "refresh". If we did not unregister it would prevent the register
                '   attempt.
                If RegAsmProc.ExitCode <> 0 Then
                    Throw New Exception("Unregistering " & BridgeLocation & " failed.")
                End If

                ' Register the bridge/interop assembly.
                Dim RegBridge As Process = Process.Start(RegAsmLocation, Chr(34) & BridgeLocation & Chr(34) & " /codebase")
                RegBridge.WaitForExit()
                If RegBridge.ExitCode <> 0 Then
                    Throw New Exception("Registering " & BridgeLocation & " failed.")
                End If

                ' Register PLLIB.dll
                Console.WriteLine("Registering " & PlLibLocation & "....")
                ' /s keeps regsvr32 from showing its own dialog, so only the exit code reports the
                ' result.
                Dim UnRegPlLib As Process = Process.Start(RegSvr32Location, Chr(34) & PlLibLocation & Chr(34) & " /u /s")
                UnRegPlLib.WaitForExit()
                If UnRegPlLib.ExitCode <> 0 Then
                    Throw New Exception("Unregistering " & PlLibLocation & " failed.")
                End If
                Dim RegPlLib As Process = Process.Start(RegSvr32Location, Chr(34) & PlLibLocation & Chr(34) & " /s")
                RegPlLib.WaitForExit()
                If RegPlLib.ExitCode <> 0 Then
                    Throw New Exception("Registering " & PlLibLocation & " failed.")
                End If

                ' Test whether the bridge was registered.
                Try
                    ' An empty server name means the local machine; an exception here means the
                    ' registration did not produce a creatable object.
                    CreateObject("Evdavia.NET.COM.Bridge", "")
                Catch
                    Throw New Exception(BridgeLocation & " was registered but still cannot be COM instantiated.")
                End Try

            Catch ex As Exception
                ' Success and failure both reach the Finally block, whose End terminates the
                ' application.
                MessageBox.Show(ex.Message, "Error registering DLL", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                End
            End Try


        End Sub

        Public Function GetRootAppDirectory()
            Return WrapPath(My.Application.Info.DirectoryPath)
        End Function

        Public Function WrapPath(ByVal Path As String) As String
            ' Appends a backslash only when it is absent: "C:\App" becomes "C:\App\", while
            ' "C:\App\" is returned unchanged.
            Return Path & IIf(Right(Path, 1) = "\", "", "\")
        End Function

    End Class


End Namespace
