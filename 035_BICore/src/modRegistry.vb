' Reads and writes Windows registry settings for the running solution, mixing the managed
' My.Computer.Registry API (GetKeyValue, SetStringKeyValue) with direct advapi32 calls
' (SetKeyValue, GetRegKeyDataArray). Get_APP_SETTING_LOC maps a solution ID to the SOFTWARE subkey
' that solution's settings live under, and GetKeyValueEncrypted combines it with GetKeyValue and
' Unscramble to read protected values from HKEY_LOCAL_MACHINE. Root keys travel as the native
' HKEY_* integer values, and GetKeyRoot turns them into the root names the managed API expects.
' Native failures go through HandleRegError, which fetches the system message via RegGetLastError,
' traces it when gblnTracing is set, and raises it only when the caller asked for errors.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports System.Text

Module modRegistry

    ''' <summary>
    ''' Mirrors the native SECURITY_ATTRIBUTES layout so it can be copied into unmanaged memory for
    ''' RegCreateKeyEx; the Bool marshalling makes bInheritHandle a 4-byte BOOL, and nLength must
    ''' hold the marshalled size of the whole structure.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Dim nLength As UInteger
        Dim lpSecurityDescriptor As IntPtr
        <MarshalAs(UnmanagedType.Bool)> Dim bInheritHandle As Boolean
    End Structure
    ''' <summary>
    ''' Per-solution settings subkeys, all relative to a root key; Get_APP_SETTING_LOC picks one
    ''' from the solution ID, and the plain default is also its fallback for IDs it does not map.
    ''' </summary>
    Public Const APP_SETTING_LOC_DEFAULT As String = "SOFTWARE\Evdavia"
    Public Const APP_SETTING_LOC_DEFAULT_EV3 As String = "SOFTWARE\BICEvolution"
    Public Const APP_SETTING_LOC_DEFAULT_SG As String = "SOFTWARE\EvdaviaSG"
    Public Const APP_SETTING_LOC_DEFAULT_PASPAY As String = "SOFTWARE\BICPayroll"
    Public Const APP_SETTING_LOC_DEFAULT_ACP As String = "SOFTWARE\EvdaviaACP"
    Public Const APP_SETTING_LOC_DEFAULT_SBO As String = "SOFTWARE\EvdaviaSBO"
    Public Const APP_SETTING_LOC_DEFAULT_VIP As String = "SOFTWARE\EvdaviaVIP"
    Public Const APP_SETTING_LOC_DEFAULT_SYP As String = "SOFTWARE\EvdaviaSYP"
    Public Const APP_SETTING_LOC_DEFAULT_SBZ As String = "SOFTWARE\EvdaviaSBZ"
    Public Const APP_SETTING_LOC_DEFAULT_PARTNER2007 As String = "SOFTWARE\BICPartner2007"
    Public Const APP_SETTING_LOC_DEFAULT_PARTNER2009 As String = "SOFTWARE\BICPartner2009"
    Public Const APP_SETTING_LOC_DEFAULT_CICS As String = "SOFTWARE\EvdaviaCICS"
    Public Const APP_SETTING_LOC_DEFAULT_GM As String = "SOFTWARE\EvdaviaGM"
    Public Const APP_SETTING_LOC_DEFAULT_EXPRESS2007 As String = "SOFTWARE\BICXpress2007"
    Public Const APP_SETTING_LOC_DEFAULT_EXPRESS2009 As String = "SOFTWARE\BICXpress2009"
    Public Const APP_SETTING_LOC_DEFAULT_VIP_CLASSIC As String = "SOFTWARE\EvdaviaVIPC"
    Public Const APP_SETTING_LOC_DEFAULT_VIP_ESSENTIALS As String = "SOFTWARE\EvdaviaVIPE"
    Public Const APP_SETTING_LOC_DEFAULT_SBZ_VISIPAY As String = "SOFTWARE\EvdaviaSVP"
    Public Const APP_SETTING_LOC_DEFAULT_AUDITOR2007 As String = "SOFTWARE\BICAuditor"
    Public Const APP_SETTING_LOC_DEFAULT_BIENGINE As String = "SOFTWARE\BIEngine"
    Public Const APP_SETTING_LOC_DEFAULT_MYP As String = "SOFTWARE\EvdaviaMYP"
    Public Const APP_SETTING_LOC_DEFAULT_MYE As String = "SOFTWARE\EvdaviaMYE"
    Public Const APP_SETTING_LOC_DEFAULT_BSM As String = "SOFTWARE\EvdaviaBSM"
    Public Const APP_SETTING_LOC_DEFAULT_WGE As String = "SOFTWARE\EvdaviaWGE"
    Public Const APP_SETTING_LOC_DEFAULT_HDS As String = "SOFTWARE\EvdaviaHDS"
    Public Const APP_SETTING_LOC_DEFAULT_EVO_PAYROLL As String = "SOFTWARE\BICEvolutionPayroll"
    Public Const APP_SETTING_LOC_DEFAULT_DCS As String = "SOFTWARE\EvdaviaDCS"
    Public Const APP_SETTING_LOC_DEFAULT_SIM As String = "SOFTWARE\EvdaviaSIM"
    Public Const APP_SETTING_LOC_DEFAULT_BICORE As String = "SOFTWARE\BICore"
    Public Const APP_SETTING_LOC_DEFAULT_PARTNER_V11 As String = "SOFTWARE\BICPartnerV11"
    Public Const APP_SETTING_LOC_DEFAULT_EXPRESS_V11 As String = "SOFTWARE\BICXpressV11"
    Public Const APP_SETTING_LOC_DEFAULT_SAI_55 As String = "SOFTWARE\AllaRixBI55"
    Public Const APP_SETTING_LOC_DEFAULT_SAI_56 As String = "SOFTWARE\AllaRixBI56"
    Public Const APP_SETTING_LOC_DEFAULT_SAI_60 As String = "SOFTWARE\AllaRixBI60"

    ''' <summary>
    ''' Access-right bits for the native key calls; GetRegKeyDataArray opens with KEY_QUERY_VALUE
    ''' only, while SetKeyValue asks for KEY_ALL_ACCESS.
    ''' </summary>
    Private Const READ_CONTROL As Integer = &H20000
    Private Const KEY_QUERY_VALUE As Integer = &H1
    Private Const KEY_SET_VALUE As Integer = &H2
    Private Const KEY_CREATE_SUB_KEY As Integer = &H4
    Private Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
    Private Const KEY_NOTIFY As Integer = &H10
    Private Const KEY_CREATE_LINK As Integer = &H20
    ''' <summary>
    ''' 131135 is &amp;H2003F, that is READ_CONTROL (&amp;H20000) plus the six KEY_ bits above
    ''' (&amp;H1 + &amp;H2 + &amp;H4 + &amp;H8 + &amp;H10 + &amp;H20 = &amp;H3F).
    ''' </summary>
    Private Const KEY_ALL_ACCESS As Double = 131135
    Private Const REG_OPTION_NON_VOLATILE As Short = &H0S
    Private Const REG_OPTION_VOLATILE As Integer = &H1 'Key is not preserved when system is rebooted

    'Registry ERROR enum
    Private Const ERROR_SUCCESS As Short = 0
    ''' <summary>
    ''' Used as a local result code when SetKeyValue gets a ValType it does not handle, so the call
    ''' falls into the failure path instead of reporting success.
    ''' </summary>
    Private Const ERROR_INVALID_DATA As Short = 13

    'Key Root definitions
    Public Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Public Const HKEY_USERS As Integer = &H80000003

    ' Value Types
    Public Const REG_SZ As Short = 1                         ' Unicode null terminated string
    ''' <summary>
    ''' REG_SZ and REG_DWORD are the only two value types SetKeyValue writes; the private types
    ''' below serve only to label values listed by GetRegKeyDataArray.
    ''' </summary>
    Public Const REG_DWORD As Short = 4                      ' 32-bit number

    Private Const REG_BINARY As Short = 3                    ' Free form binary
    Private Const REG_DWORD_BIG_ENDIAN As Short = 5           ' 32-bit number
    Private Const REG_DWORD_LITTLE_ENDIAN As Short = 4        ' 32-bit number (same as REG_DWORD)
    Private Const REG_EXPAND_SZ As Short = 2                  ' Unicode null terminated string
    '                                                       ' (with environment variable references)
    Private Const REG_FULL_RESOURCE_DESCRIPTOR As Short = 9  ' Resource list in the resource map
    Private Const REG_LINK As Short = 6                      ' Symbolic Link (unicode)
    Private Const REG_MULTI_SZ As Short = 7                  ' Multiple Unicode strings
    Private Const REG_NONE As Short = 0                      ' No value type
    Private Const REG_RESOURCE_LIST As Short = 8             ' Resource list in the resource map
    Private Const REG_RESOURCE_REQUIREMENTS_LIST As Short = 10

    Private Const gREGKEYAPPPATH As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\"
    Private Const gREGVAL As String = "PATH"

    Public Const MAX_PATH As Short = 260

    'Registry API Calls
    '
    <DllImport("advapi32.dll", EntryPoint:="RegOpenKeyExW")>
    Public Function RegOpenKeyEx(<[In]()> ByVal hKey As IntPtr, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String, ByVal ulOptions As UInteger, ByVal samDesired As UInteger, ByRef phkResult As IntPtr) As Integer
    End Function
    <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW")>
    Public Function RegQueryValueEx(<[In]()> ByVal hKey As IntPtr, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal lpReserved As IntPtr, ByRef lpType As UInteger, ByVal lpData As IntPtr, ByRef lpcbData As UInteger) As Integer
    End Function
    <DllImport("advapi32.dll", EntryPoint:="RegCloseKey")>
    Public Function RegCloseKey(<[In]()> ByVal hKey As IntPtr) As Integer
    End Function
    <DllImport("advapi32.dll", EntryPoint:="RegEnumKeyW")>
    Public Function RegEnumKey(<[In]()> ByVal hKey As IntPtr, ByVal dwIndex As UInteger, <Out()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpName As StringBuilder, ByVal cchName As UInteger) As Integer
    End Function
    <DllImport("advapi32.dll", EntryPoint:="RegEnumKeyExW")>
    Private Function RegEnumKeyEx(<[In]()> ByVal hKey As IntPtr, ByVal dwIndex As UInteger, <Out()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpName As StringBuilder, ByRef lpcchName As UInteger, ByVal lpReserved As IntPtr, ByVal lpClass As IntPtr, ByVal lpcchClass As IntPtr, ByVal lpftLastWriteTime As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' lpData is declared ByRef Byte, so passing one array element hands the API the address of
    ''' that element and the data is written into the array from that index onward.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="RegEnumValueW")>
    Private Function RegEnumValue(<[In]()> ByVal hKey As IntPtr, ByVal dwIndex As UInteger, <Out()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As StringBuilder, ByRef lpcchValueName As UInteger, ByVal lpReserved As IntPtr, ByRef lpType As UInteger, ByRef lpData As Byte, ByRef lpcbData As UInteger) As Integer
    End Function
    <DllImport("advapi32.dll", EntryPoint:="RegQueryValueW")>
    Private Function RegQueryValue(<[In]()> ByVal hKey As IntPtr, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String, ByVal lpData As IntPtr, ByVal lpcbData As IntPtr) As Integer
    End Function
    <DllImport("advapi32.dll", EntryPoint:="RegCreateKeyExW")>
    Private Function RegCreateKeyEx(<[In]()> ByVal hKey As IntPtr, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String, ByVal Reserved As UInteger, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpClass As String, ByVal dwOptions As UInteger, ByVal samDesired As UInteger, <[In]()> ByVal lpSecurityAttributes As IntPtr, ByRef phkResult As IntPtr, ByVal lpdwDisposition As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Two declarations of the same native entry point: one marshals the data as a UTF-16 string,
    ''' the other passes a raw pointer so a 4-byte DWORD buffer can be written.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="RegSetValueExW")>
    Public Function RegSetValueExStr(<[In]()> ByVal hKey As IntPtr, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal Reserved As UInteger, ByVal dwType As UInteger, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpData As String, ByVal cbData As UInteger) As Integer
    End Function
    <DllImport("advapi32.dll", EntryPoint:="RegSetValueExW")>
    Public Function RegSetValueExLong(<[In]()> ByVal hKey As IntPtr, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal Reserved As UInteger, ByVal dwType As UInteger, <[In]()> ByVal lpData As IntPtr, ByVal cbData As UInteger) As Integer
    End Function
    <DllImport("advapi32.dll", EntryPoint:="RegDeleteKeyW")>
    Public Function RegDeleteKey(<[In]()> ByVal hKey As IntPtr, <[In]()> <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String) As Integer
    End Function
    'hKey            - The key opened in RegCreateKeyEx
    'lpValueName     - The NAME of the value to set or create
    'Reserved        - 0
    'dwType          - The TYPE of the value
    'lpData          - The VALUE to be stored
    'cbData          - The NUMBER of bytes to be stored

    'LastError
    Declare Function GetLastError Lib "kernel32.dll" () As Integer
    ''' <summary>
    ''' With FORMAT_MESSAGE_FROM_SYSTEM the text for dwMessageId is copied into lpBuffer, up to
    ''' nSize characters; the return value is the number of characters written.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="FormatMessageW")>
    Private Function FormatMessage(ByVal dwFlags As UInteger, ByVal lpSource As IntPtr, ByVal dwMessageId As UInteger, ByVal dwLanguageId As UInteger, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpBuffer As StringBuilder, ByVal nSize As UInteger, ByRef Arguments As IntPtr) As UInteger
    End Function
    Public Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000
    ''' <summary>
    ''' Used by RegGetLastError to reset the thread's last-error code after a message has been
    ''' looked up.
    ''' </summary>
    Private Declare Sub SetLastError Lib "kernel32.dll" (ByVal dwErrCode As Integer)

    Private ErrLast_Desc As String
    Private ErrLast_Num As Integer

    ''' <summary>
    ''' Builds a full path such as HKEY_LOCAL_MACHINE\&lt;KeyName&gt; and reads the value named
    ''' SubKeyRef through the managed registry API; on success the text is stored in the ByRef
    ''' KeyVal and True is returned, otherwise KeyVal is left as the caller passed it.
    ''' </summary>
    Public Function GetKeyValue(ByRef KeyRoot As Integer, ByRef KeyName As String, ByRef SubKeyRef As String, ByRef KeyVal As String, Optional ByVal RaiseError As Boolean = False) As Boolean

        Dim Ret As String
        Dim KeyString As String

        KeyString = GetKeyRoot(KeyRoot) & "\" & KeyName

        ' GetValue yields Nothing both when the key is absent and when the named value is absent,
        ' so both cases end up returning False; with Option Strict Off a non-string value is
        ' converted to text here.
        Ret = My.Computer.Registry.GetValue(KeyString, SubKeyRef, Nothing)

        If Ret Is Nothing Then
            Return False
        Else
            KeyVal = Ret
            Return True
        End If

    End Function
    ''' <summary>
    ''' Converts a native root value into the root name the managed API expects; any value not
    ''' listed falls back to HKEY_CURRENT_USER rather than failing.
    ''' </summary>
    Private Function GetKeyRoot(ByVal KeyRoot As Integer) As String

        Select Case KeyRoot

            Case HKEY_CLASSES_ROOT
                Return "HKEY_CLASSES_ROOT"

            Case HKEY_CURRENT_USER
                Return "HKEY_CURRENT_USER"

            Case HKEY_LOCAL_MACHINE
                Return "HKEY_LOCAL_MACHINE"

            Case HKEY_USERS
                Return "HKEY_USERS"
            Case Else
                Return "HKEY_CURRENT_USER"

        End Select

    End Function
    ''' <summary>
    ''' Writes KeyVal as a string value through the managed API; note that the value text comes
    ''' before the value name here, the reverse of GetKeyValue's argument order. Any exception is
    ''' swallowed and reported as False.
    ''' </summary>
    Public Function SetStringKeyValue(ByRef KeyRoot As Integer, ByRef KeyName As String, ByRef KeyVal As String, ByRef SubKeyRef As String, Optional ByVal RaiseError As Boolean = False) As Boolean

        Dim KeyString As String

        KeyString = GetKeyRoot(KeyRoot) & "\" & KeyName


        Try
            ' SetValue creates the key path if it does not yet exist, so no separate create step
            ' is needed.
            My.Computer.Registry.SetValue(KeyString, SubKeyRef, KeyVal)

        Catch ex As Exception

            Return False

        End Try

        Return True

    End Function
    ''' <summary>
    ''' Creates or opens KeyName under the native root KeyRoot and writes SubKey as either a REG_SZ
    ''' or a REG_DWORD value; returns True only when the value was written, and raises instead of
    ''' returning when RaiseError is set and a native call fails.
    ''' </summary>
    Public Function SetKeyValue(ByRef KeyRoot As Integer, ByRef KeyName As String, ByRef KeyVal As Object, ByRef ValType As Short, ByRef SubKey As String, Optional ByVal RaiseError As Boolean = False) As Boolean

        Dim ResultLng As Integer
        Dim ResultStr As String
        Dim dwDataType As Integer, lResult As Integer
        Dim lValueLength As Integer 'strings
        Dim hKey As IntPtr
        Dim dwRetVal As Integer
        Dim lpSA As SECURITY_ATTRIBUTES
        Dim lpdwDisposition As IntPtr
        Dim ptrSA As IntPtr
        Dim ErrMsg As String

        Dim dwordValue As Integer
        Dim param2 As Integer
        Dim ptrData As IntPtr

        '      dwDataType (Microsoft specifies the following values for dwDataType)
        '
        'REG_NONE                      (0)           No value type
        'REG_SZ                        (1)           Null-terminated string. Unicode or ANSI string
        'REG_EXPAND_SZ                 (2)           Null-terminated string (with environment variable references). Unicode or ANSI string
        'REG_BINARY                    (3)           Free form binary or any other data. Type of REG_BIN and can be of any length.
        'REG_DWORD, REG_DWORD_LITTLE_ENDIAN (32-bit value) (4)           32-bit number
        'REG_DWORD_BIG_ENDIAN         (5)           32-bit number. Big endian (the most significant byte is first)
        'REG_LINK                     (6)           Symbolic Link (Unicode)
        'REG_MULTI_SZ                 (7)           Multiple Unicode strings
        'REG_RESOURCE_LIST            (8)           Resource list
        'REG_FULL_RESOURCE_DESCRIPTOR (9)           Resource descriptor
        'REG_RESOURCE_REQUIREMENTS_LIST (10)        Resource requirements list.
        'REG_QWORD, REG_QWORD_LITTLE_ENDIAN  (11)           64-bit number (Win2K/XP or later)

        ' Security attributes
        '
        lpSA = New SECURITY_ATTRIBUTES

        With lpSA

            ' The native call checks this length, so it has to be the marshalled size, set before
            ' the structure is copied out.
            .nLength = Marshal.SizeOf(lpSA)
            .bInheritHandle = False
            .lpSecurityDescriptor = IntPtr.Zero

        End With

        TraceSetting(KeyName, "REG_SET")
        ' The structure is copied to unmanaged memory because RegCreateKeyEx takes it as a raw
        ' pointer; a zero security descriptor there means default security.
        ptrSA = Marshal.AllocHGlobal(Marshal.SizeOf(lpSA))
        Marshal.StructureToPtr(lpSA, ptrSA, False)

        lResult = RegCreateKeyEx(KeyRoot, KeyName, 0, "", 0, KEY_ALL_ACCESS, ptrSA, hKey, lpdwDisposition)
        ' The attributes are only read during the create call, so the buffer is released straight
        ' away, before any early exit can leak it.
        Marshal.FreeHGlobal(ptrSA)

        If lResult <> ERROR_SUCCESS Then
            TraceSetting(KeyName, "REG_SET_FAIL")
            ' A non-zero error number makes HandleRegError raise; passing 0 makes it only trace
            ' the failure.
            HandleRegError(lResult, "RegCreateKeyEx", If(RaiseError, lResult, 0))
        Else

            Select Case ValType

                Case REG_DWORD

                    ' Only Short or Integer values are written as a DWORD; they are widened to a
                    ' 32-bit integer first.
                    If VarType(KeyVal) = VariantType.Short Or VarType(KeyVal) = VariantType.Integer Then
                        dwordValue = CInt(KeyVal)
                        dwDataType = REG_DWORD
                        ' The DWORD is placed in a 4-byte unmanaged buffer and freed right after
                        ' the call, whether or not the write succeeded.
                        ptrData = Marshal.AllocHGlobal(4)
                        Marshal.WriteInt32(ptrData, dwordValue)
                        lResult = RegSetValueExLong(hKey, SubKey, 0, dwDataType, ptrData, 4)
                        Marshal.FreeHGlobal(ptrData)
                    End If

                Case REG_SZ

                    ResultStr = CStr(KeyVal)
                    dwDataType = REG_SZ
                    ' The byte count covers the characters plus one null terminator at two bytes
                    ' each, e.g. "abc" gives (3 + 1) * 2 = 8 bytes.
                    lValueLength = (Len(ResultStr) + 1) * 2
                    ResultStr = ResultStr & Chr(0)

                    ' Since cbData counts only one terminator, the native call stores the text up
                    ' to and including the first null.
                    lResult = RegSetValueExStr(hKey, SubKey, 0, dwDataType, ResultStr, lValueLength)

                Case Else

                    lResult = ERROR_INVALID_DATA

            End Select

            ' Traces the failure with the key and value, then reports it under the name of the
            ' native call that matches ValType.
            If lResult <> ERROR_SUCCESS Then

                TraceSetting(KeyName & " : " & KeyVal, "REG_SET_FAIL")

                If ValType = REG_DWORD Then
                    HandleRegError(lResult, "RegSetValueExLong", IIf(RaiseError, lResult, 0))
                ElseIf ValType = REG_SZ Then
                    HandleRegError(lResult, "RegSetValueExStr", IIf(RaiseError, lResult, 0))
                End If

            Else
                ' On success the handle is closed here and the function returns early, skipping
                ' the failure result below.
                TraceSetting(KeyName & " : " & KeyVal, "REG_SET")
                SetKeyValue = True
                dwRetVal = RegCloseKey(hKey)
                Exit Function
            End If

        End If

        ' Reached on every failure path, whether the key could not be created or the value could
        ' not be written.
        SetKeyValue = False

        dwRetVal = RegCloseKey(hKey)

    End Function
    'UPGRADE_NOTE: Str was upgraded to Str_Renamed.
    Public Function GetKeyValueEncrypted(ByVal Name As String, Optional ByVal DefaultIfBlank As String = "") As String

        Dim Str_Renamed As String
        Dim hKeyRoot As Integer
        Dim KeyPath As String

        ' Reads the named value from HKEY_LOCAL_MACHINE under the current solution's settings
        ' path, taken from the session's SolutionID.
        hKeyRoot = HKEY_LOCAL_MACHINE
        KeyPath = Get_APP_SETTING_LOC(GSesh("SolutionID"))

        If GetKeyValue(hKeyRoot, KeyPath, Name, Str_Renamed) Then

            Str_Renamed = Trim(Str_Renamed)
            ' A value that exists but is blank is returned as an empty string; DefaultIfBlank
            ' applies only when the value cannot be read at all.
            If Str_Renamed > "" Then
                Str_Renamed = Unscramble(Str_Renamed)
                ' The unscrambled text starts with five characters that are dropped, e.g.
                ' "abcdeValue" becomes "Value".
                Str_Renamed = Mid(Str_Renamed, 6)
            End If

        Else
            ' Reached when GetKeyValue finds no key or no value.
            Str_Renamed = DefaultIfBlank
        End If

        GetKeyValueEncrypted = Str_Renamed

    End Function
    ''' <summary>
    ''' Maps a solution ID to the SOFTWARE subkey holding its settings and wraps it with the
    ''' optional prefix and suffix.
    ''' </summary>
    Public Function Get_APP_SETTING_LOC(ByVal SolutionID As Integer, Optional LocPrefix As String = "", Optional LocSuffix As String = "") As String

        Dim ReturnString As String

        Select Case SolutionID
            Case StartupSolutionID.SID_BICORE
                ReturnString = APP_SETTING_LOC_DEFAULT
            Case StartupSolutionID.SID_BICSTART
                ' Both of these IDs share the plain default location.
                ReturnString = APP_SETTING_LOC_DEFAULT
            Case StartupSolutionID.SID_BICEVOLUTION
                ReturnString = APP_SETTING_LOC_DEFAULT_EV3
            Case StartupSolutionID.SID_SAGE5
                ReturnString = APP_SETTING_LOC_DEFAULT_SG
            Case StartupSolutionID.SID_EVDAVIAPAYROLL
                ReturnString = APP_SETTING_LOC_DEFAULT_PASPAY
            Case StartupSolutionID.SID_ACP
                ReturnString = APP_SETTING_LOC_DEFAULT_ACP
            Case StartupSolutionID.SID_SOLBASE_RES
                ReturnString = APP_SETTING_LOC_DEFAULT_SBO
            Case StartupSolutionID.SID_VIP
                ReturnString = APP_SETTING_LOC_DEFAULT_VIP
            Case StartupSolutionID.SID_SBANS
                ReturnString = APP_SETTING_LOC_DEFAULT_SYP
            Case StartupSolutionID.SID_SBANZ
                ReturnString = APP_SETTING_LOC_DEFAULT_SBZ
            Case StartupSolutionID.SID_BICPARTNER
                ReturnString = APP_SETTING_LOC_DEFAULT_PARTNER2007
            Case StartupSolutionID.SID_CICS
                ReturnString = APP_SETTING_LOC_DEFAULT_CICS
            Case StartupSolutionID.SID_GM
                ReturnString = APP_SETTING_LOC_DEFAULT_GM
            Case StartupSolutionID.SID_BIXPRESS
                ReturnString = APP_SETTING_LOC_DEFAULT_EXPRESS2007
            Case StartupSolutionID.SID_VIP_CLASSIC
                ReturnString = APP_SETTING_LOC_DEFAULT_VIP_CLASSIC
            Case StartupSolutionID.SID_VIP_ESSENTIALS
                ReturnString = APP_SETTING_LOC_DEFAULT_VIP_ESSENTIALS
            Case StartupSolutionID.SID_VISIPAY
                ReturnString = APP_SETTING_LOC_DEFAULT_SBZ_VISIPAY
            Case StartupSolutionID.SID_BIAUDITOR
                ReturnString = APP_SETTING_LOC_DEFAULT_AUDITOR2007
            Case StartupSolutionID.SID_BGP_2009
                ReturnString = APP_SETTING_LOC_DEFAULT_PARTNER2009
            Case StartupSolutionID.SID_EXPRESS_2009
                ReturnString = APP_SETTING_LOC_DEFAULT_EXPRESS2009
            Case StartupSolutionID.SID_BIENGINE
                ReturnString = APP_SETTING_LOC_DEFAULT_BIENGINE
            Case StartupSolutionID.SID_MYOB_PREMIER
                ReturnString = APP_SETTING_LOC_DEFAULT_MYP
            Case StartupSolutionID.SID_MYOB_ESSENTIALS
                ReturnString = APP_SETTING_LOC_DEFAULT_MYE
            Case StartupSolutionID.SID_BIZMAC_SUPERMARKET
                ReturnString = APP_SETTING_LOC_DEFAULT_BSM
            Case StartupSolutionID.SID_WORLDGEN_ESSENTIALS
                ReturnString = APP_SETTING_LOC_DEFAULT_WGE
            Case StartupSolutionID.SID_HDS_TRADING
                ReturnString = APP_SETTING_LOC_DEFAULT_HDS
            Case StartupSolutionID.SID_BIC_EVOLUTION_PAYROLL
                ReturnString = APP_SETTING_LOC_DEFAULT_EVO_PAYROLL
            Case StartupSolutionID.SID_DATACASH
                ReturnString = APP_SETTING_LOC_DEFAULT_DCS
            Case StartupSolutionID.SID_SIM
                ReturnString = APP_SETTING_LOC_DEFAULT_SIM
            Case StartupSolutionID.SID_SAGE50_US_2010
                ReturnString = APP_SETTING_LOC_DEFAULT_SAI_55
            Case StartupSolutionID.SID_SAGE50_US_2012
                ReturnString = APP_SETTING_LOC_DEFAULT_SAI_56
            Case StartupSolutionID.SID_SAGE50_US_2014
                ReturnString = APP_SETTING_LOC_DEFAULT_SAI_60
            Case StartupSolutionID.SID_MULTI_PRODUCT
                ' The multi-product ID defers to the integrator object when one is set, and uses
                ' the core location otherwise.
                If Not GIntegrator Is Nothing Then
                    ReturnString = GIntegrator.GetUserRegistryArea
                Else
                    ReturnString = APP_SETTING_LOC_DEFAULT_BICORE
                End If
            Case StartupSolutionID.SID_PARTNER_V11
                ReturnString = APP_SETTING_LOC_DEFAULT_PARTNER_V11
            Case StartupSolutionID.SID_EXPRESS_V11
                ReturnString = APP_SETTING_LOC_DEFAULT_EXPRESS_V11
            Case Else
                ' Any ID not listed above, including new ones, resolves to the plain default
                ' location.
                ReturnString = APP_SETTING_LOC_DEFAULT

        End Select

        ' The prefix and suffix are concatenated as given, so a suffix of "\Sub" yields the mapped
        ' path followed by "\Sub"; no separators are added.
        Return LocPrefix & ReturnString & LocSuffix

    End Function
    ''' <summary>
    ''' Sends the message to the trace log only while the global tracing flag is on, so registry
    ''' tracing costs nothing when it is off.
    ''' </summary>
    Private Sub TraceSetting(ByVal value As String, ByVal Action As String)
        If gblnTracing Then
            TraceLogMsg(value, Action)
        End If
    End Sub
    ''' <summary>
    ''' Returns the system message text for ErrorNumber, or an empty string when the system has no
    ''' text for it, and then clears the thread's last-error code.
    ''' </summary>
    Public Function RegGetLastError(Optional ByVal ErrorNumber As Integer = 0, Optional ByVal LastAPICalled As String = "last") As String
        Dim Result As UInteger
        ' The buffer is prefilled with 261 null characters so the end of the message can be found
        ' by searching for the first null.
        Dim ErrorMessage As System.Text.StringBuilder = New System.Text.StringBuilder(New String(Microsoft.VisualBasic.ChrW(0), 261))
        Result = FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, 0, ErrorNumber, 0, ErrorMessage, 261, 0)
        ' Keeps only the text before the first null; if FormatMessage wrote nothing, the first
        ' null is at position 1 and Left$ of 0 characters gives "".
        RegGetLastError = Left$(ErrorMessage.ToString, InStr(ErrorMessage.ToString, Chr(0)) - 1)
        SetLastError(0)
    End Function
    Private Sub HandleRegError(ByVal ErrNum As Integer, ByVal APIName As String, Optional ByRef RaiseErrorNum As Integer = 0)
        'Traces error in registry or throws error from a reg function
        Dim ErrMsg As String
        ErrMsg = RegGetLastError(ErrNum, APIName)
        ' The message takes the form "Registry Error : <API name> : <system text>", and the same
        ' text is used both for the trace and for a raised error.
        ErrMsg = "Registry Error : " & APIName & " : " & ErrMsg
        TraceSetting(ErrMsg, "REG_ERROR")
        ' The number raised is the caller's error code, so a native failure code becomes the VB
        ' error number.
        If (RaiseErrorNum <> 0) Then
            Err.Raise(RaiseErrorNum, "Registy", ErrMsg)
        End If
    End Sub
    ''' <summary>
    ''' Lists every value under key_name beneath a native root as a two-row array: row 0 holds value
    ''' names and row 1 holds the value data as text, one column per value. It returns Nothing when
    ''' the key has no values, or when it cannot be opened and ThrowError is off.
    ''' </summary>
    Public Function GetRegKeyDataArray(ByVal Section As Integer, ByVal key_name As String, Optional ByVal ThrowError As Boolean = False)

        Dim dtaRet As Microsoft.VisualBasic.Collection
        Dim KeysRet As Microsoft.VisualBasic.Collection
        Dim i As Integer
        Dim hKey As Integer
        Dim sName As String
        Dim iRes As Integer
        Dim lValueName As Integer
        Dim sBuffer As New StringBuilder
        Dim iBufSize As Integer
        Dim ix As Integer
        Dim lDataBufSize As Integer
        Dim lValueType As Integer
        Dim lDataValue As Long
        Dim sString As String
        Dim c1 As Integer
        Dim c2 As Integer
        Dim a As Object
        Dim lsDataValue As String
        Dim bRet As Integer
        ' Data is received from index 1, so indices 1 to 1024 give exactly the 1024 bytes
        ' announced in lDataBufSize.
        Dim ArrData(1024) As Byte

        dtaRet = New Microsoft.VisualBasic.Collection
        KeysRet = New Microsoft.VisualBasic.Collection

        ' Open Registry Key for enumerated objects
        '
        bRet = RegOpenKeyEx(Section, key_name, 0, KEY_QUERY_VALUE, hKey)

        ' The native calls return 0 on success, so any non-zero result means failure here.
        If bRet Then
            If ThrowError Then
                Err.Raise(vbObjectError, , "Error opening registry key")
            End If
        Else

            ' Enumerate children
            '
            i = 0
            Do
                ' Both sizes are in/out arguments that the API overwrites with the actual lengths,
                ' so they must be reset to the buffer sizes on every iteration.
                iBufSize = 1024
                sBuffer.Clear()
                sBuffer.Append(Space(iBufSize))
                lDataBufSize = 1024
                bRet = RegEnumValue(hKey, i, sBuffer, iBufSize, 0, lValueType, ArrData(1), lDataBufSize)
                ' Any non-zero result ends the loop, which includes the normal end of enumeration
                ' once the index passes the last value, and also a value whose name or data does
                ' not fit the buffers.
                If bRet Then
                    Exit Do
                End If
                ' On return iBufSize holds the name length in characters without its null, so this
                ' trims the padding spaces from the buffer.
                sString = Left$(sBuffer.ToString, iBufSize)

                sBuffer.Clear()
                sBuffer.Append(sString)

                lsDataValue = ""
                Select Case lValueType
                    Case REG_BINARY
                        lsDataValue = "[binary]"
                    Case REG_DWORD_LITTLE_ENDIAN
                        ' The DWORD is stored little-endian in ArrData(1) to ArrData(4), so
                        ' reading bytes 4, 3, 2, 1 puts the most significant byte first, e.g. 300
                        ' stored as 2C 01 00 00 is shown as the hex of 00, 00, 01, 2C.
                        lsDataValue = "&H" & VB6.Format(Hex(ArrData(4)), "00") & VB6.Format(Hex(ArrData(3)), "00") & VB6.Format(Hex(ArrData(2)), "00") & VB6.Format(Hex(ArrData(1)), "00")
                    Case REG_DWORD_BIG_ENDIAN
                        lsDataValue = "[dword big endian]"
                    Case REG_EXPAND_SZ
                        lsDataValue = "[expand sz]"
                    Case REG_FULL_RESOURCE_DESCRIPTOR
                        lsDataValue = "[full resource descriptor]"
                    Case REG_LINK
                        lsDataValue = "[link]"
                    Case REG_MULTI_SZ
                        lsDataValue = "[multi sz]"
                    Case REG_NONE
                        lsDataValue = "[none]"
                    Case REG_RESOURCE_LIST
                        lsDataValue = "[resource list]"
                    Case REG_RESOURCE_REQUIREMENTS_LIST
                        lsDataValue = "[resource requirements list]"
                    Case REG_SZ
                        lsDataValue = ""
                        ' The wide call returns UTF-16 data, two bytes a character, ending in a
                        ' two-byte null.
                        For x As Short = 1 To lDataBufSize - 3 Step 2
                            ' For "Hi" the data is 48 00 69 00 00 00 and lDataBufSize is 6, so x
                            ' takes 1 and 3 to give H and i, and the closing null pair is never
                            ' read; an empty string (2 bytes) runs no iterations.
                            lsDataValue = lsDataValue & ChrW(ArrData(x) + ArrData(x + 1) * 256)
                        Next
                End Select

                ' Create array to return
                '
                If Not IsArray(a) = True Then
                    ' The first value creates a 2-by-1 array; ReDim Preserve can only grow the
                    ' last dimension, which is why names and data are rows and each value adds a
                    ' column.
                    ReDim a(1, 0)
                Else
                    'UPGRADE_WARNING: Couldn't resolve default property of object a.
                    ReDim Preserve a(1, UBound(a, 2) + 1)
                End If
                ' UBound(a, 2) is the column just added, so each name and its data stay in the
                ' same column.
                a(0, UBound(a, 2)) = sString
                a(1, UBound(a, 2)) = lsDataValue
                i = i + 1
            Loop

            ' The key is closed only after the whole enumeration, and a failed close raises only
            ' when ThrowError is set.
            bRet = RegCloseKey(hKey)

            If bRet Then
                If ThrowError Then
                    Err.Raise(vbObjectError, , "Error closing key")
                End If
            End If
            ' If no value was enumerated, a was never dimensioned and Nothing is returned.
            GetRegKeyDataArray = a

        End If

    End Function

End Module
