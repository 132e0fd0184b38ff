' Registers a file extension with Windows so the shell opens files of that type with a given
' executable. AssociateFiles writes three entries under HKEY_CLASSES_ROOT: a key named after the
' application, an extension key whose default value points at that key, and a shell\open\command
' entry under the application key that holds the quoted command line. Each key is created or
' opened with RegCreateKey, given its value with RegSetValue, and then closed before the next one
' is opened.
Option Compare Binary
Option Explicit On

Imports Microsoft.Win32

Module modAssociate

#Region "Constant Declarations"
    Private Declare Unicode Function RegCreateKey Lib "advapi32.dll" Alias "RegCreateKeyW" (ByVal hKey As IntPtr, ByVal lpSubKey As String, ByRef phkResult As IntPtr) As Integer
    Private Declare Unicode Function RegSetValue Lib "advapi32.dll" Alias "RegSetValueW" (ByVal hKey As IntPtr, ByVal lpSubKey As String, ByVal dwType As UInteger, ByVal lpData As String, ByVal cbData As UInteger) As Integer
    Private Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As IntPtr) As Integer

    Private Const ERROR_SUCCESS As Short = 0
    Private Const ERROR_BADDB As Short = 1
    Private Const ERROR_BADKEY As Short = 2
    Private Const ERROR_CANTOPEN As Short = 3
    Private Const ERROR_CANTREAD As Short = 4
    Private Const ERROR_CANTWRITE As Short = 5
    Private Const ERROR_OUTOFMEMORY As Short = 6
    Private Const ERROR_INVALID_PARAMETER As Short = 7
    Private Const ERROR_ACCESS_DENIED As Short = 8

    Private Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Private Const MAX_PATH As Short = 260
    Private Const REG_SZ As Short = 1
#End Region

#Region "Associate a file type (extension) with an application"
    Public Sub AssociateFiles(ByVal strApp As String, ByVal strExt As String, ByVal strEXE As String)

        ' Accepts "txt" or ".txt" and turns both into ".txt", because extension keys under
        ' HKEY_CLASSES_ROOT begin with a dot.
        If Left(strExt, 1) <> "." Then strExt = "." & strExt
        strEXE = Trim(strEXE)

        Dim KeyName As String
        Dim KeyValue As String
        Dim KeyHandle As Integer
        Dim Lret As Integer

        KeyName = strApp
        KeyValue = strApp
        Lret = RegCreateKey(CType(HKEY_CLASSES_ROOT, IntPtr), KeyName, KeyHandle)
        ' An empty subkey name makes RegSetValue write the default value of the key that was just
        ' opened.
        Lret = RegSetValue(KeyHandle, "", REG_SZ, KeyValue, 0)
        RegCloseKey(KeyHandle)

        KeyName = strExt
        ' The default value of the extension key names the application key, and this is how the
        ' shell links the extension to its open command.
        KeyValue = strApp
        Lret = RegCreateKey(CType(HKEY_CLASSES_ROOT, IntPtr), KeyName, KeyHandle)
        Lret = RegSetValue(KeyHandle, "", REG_SZ, KeyValue, 0)
        RegCloseKey(KeyHandle)

        KeyName = strApp
        ' The shell replaces %1 with the opened file's path, e.g. "C:\App\x.exe" "%1" for strEXE
        ' C:\App\x.exe. Both are quoted so that paths with spaces stay whole.
        KeyValue = """" & strEXE & """ ""%1"""
        Lret = RegCreateKey(CType(HKEY_CLASSES_ROOT, IntPtr), KeyName, KeyHandle)
        ' The subkey path "shell\open\command" creates the intermediate shell and open keys in one
        ' call.
        Lret = RegSetValue(KeyHandle, "shell\open\command", REG_SZ, KeyValue, MAX_PATH)
        RegCloseKey(KeyHandle)
    End Sub
#End Region

End Module
