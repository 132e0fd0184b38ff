Imports Microsoft.Win32

''' <summary>
''' Lets the COM bridge wrapper run out of process in the system's DLL surrogate: its class gets
''' an AppID (the class id itself) whose DllSurrogate value is empty.
''' </summary>
Friend Module COMSurrogate

    Private Const PROG_ID As String = "SICOMBridgeWrapper"

    Public Sub RegisterCOMBridgeWrapperSurrogate()
        Dim strCLSID As String = BridgeCLSID()
        Using classKey As RegistryKey = Registry.ClassesRoot.CreateSubKey("CLSID\" & strCLSID)
            classKey.SetValue("AppID", strCLSID)
        End Using
        Using appKey As RegistryKey = Registry.ClassesRoot.CreateSubKey("AppID\" & strCLSID)
            appKey.SetValue("DllSurrogate", "")
        End Using
    End Sub

    Public Sub UnRegisterCOMBridgeWrapperSurrogate()
        Dim strCLSID As String = BridgeCLSID()
        Using classKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & strCLSID, True)
            If classKey IsNot Nothing Then classKey.DeleteValue("AppID", False)
        End Using
        Registry.ClassesRoot.DeleteSubKeyTree("AppID\" & strCLSID, False)
    End Sub

    Private Function BridgeCLSID() As String
        Using progIdKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(PROG_ID & "\CLSID")
            If progIdKey Is Nothing Then Throw New Exception(PROG_ID & " is not registered")
            Return CStr(progIdKey.GetValue(""))
        End Using
    End Function

End Module
