Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmAboutReportTools
    Inherits System.Windows.Forms.Form

    Private Declare Function RegOpenKeyEx _
        Lib "advapi32" _
        Alias "RegOpenKeyExA" ( _
            ByVal hKey As Integer, _
            ByVal lpSubKey As String, _
            ByVal ulOptions As Integer, _
            ByVal samDesired As Integer, _
            ByRef phkResult As Integer) As Integer

    Private Declare Function RegQueryValueEx _
        Lib "advapi32" _
        Alias "RegQueryValueExA" ( _
            ByVal hKey As Integer, _
            ByVal lpValueName As String, _
            ByVal lpReserved As Integer, _
            ByRef lpType As Integer, _
            ByVal lpData As String, _
            ByRef lpcbData As Integer) As Integer

    Private Declare Function RegCloseKey _
        Lib "advapi32" ( _
            ByVal hKey As Integer) As Integer

    Const READ_CONTROL As Integer = &H20000
    Const SYNCHRONIZE As Integer = &H100000
    Const KEY_QUERY_VALUE As Integer = &H1
    Const KEY_SET_VALUE As Integer = &H2
    Const KEY_CREATE_SUB_KEY As Integer = &H4
    Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
    Const KEY_NOTIFY As Integer = &H10
    Const KEY_CREATE_LINK As Integer = &H20
    ''' <summary>
    ''' These are the query, set, create, enumerate, notify and link rights plus READ_CONTROL, with
    ''' the SYNCHRONIZE bit cleared.
    ''' </summary>
    Const KEY_ALL_ACCESS As Double = _
             ((KEY_QUERY_VALUE + KEY_SET_VALUE _
                + KEY_CREATE_SUB_KEY + KEY_ENUMERATE_SUB_KEYS _
                + KEY_NOTIFY + KEY_CREATE_LINK + READ_CONTROL) AND (Not _
                SYNCHRONIZE))

    Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Const ERROR_SUCCESS As Short = 0
    Const REG_SZ As Short = 1                         ' Unicode nul terminated string
    Const REG_DWORD As Short = 4                      ' 32-bit number

    ''' <summary>
    ''' This key holds only the folder of the system information tool, while the MSINFO key below
    ''' holds the full program path.
    ''' </summary>
    Const gREGKEYSYSINFOLOC As String = _
         "SOFTWARE\Microsoft\Shared Tools Location"
    Const gREGVALSYSINFOLOC As String = "MSINFO"
    Const gREGKEYSYSINFO As String = _
          "SOFTWARE\Microsoft\Shared Tools\MSINFO"
    Const gREGVALSYSINFO As String = "PATH"

    Public ShellAboutDetailsString As String


    Private Sub cmdSysInfo_Click()
        StartSysInfo()
    End Sub
    Private Sub cmdDetails_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDetails.Click
        ' A failing Shell shows the error and leaves the dialog open. The dialog closes only after
        ' a successful launch.
        On Error GoTo SHELLERROR

        Shell(ShellAboutDetailsString, vbNormalFocus)
        Me.Close()
        Exit Sub
SHELLERROR:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")
    End Sub

    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
    Private Sub frmAboutReportTools_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' All visible texts are replaced from GRES, so the designer texts never show at run time.
        Me.Text = GRES.HEADER_ABOUT_REPORT_TOOLS
        lblVersion.Text = "Version : " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        lblTitle.Text = GRES.LBLREPORTTOOLS
        lblNoReportLoaded.Text = GRES.MSG_REPORT_TOOLS_UNLOADED
        cmdDetails.Text = GRES.BTN_CAP_DETAILS
        cmdOK.Text = GRES.cmdOk
    End Sub

    Public Sub StartSysInfo()
        Dim SysInfoPath As String

        On Error GoTo SysInfoErr
        ' Try To Get System Info Program Path\Name From Registry...
        If GetKeyValue(HKEY_LOCAL_MACHINE, gREGKEYSYSINFO, _
                       gREGVALSYSINFO, SysInfoPath) Then
            ' Try To Get System Info Program Path Only From Registry...
        ElseIf GetKeyValue(HKEY_LOCAL_MACHINE, _
                           gREGKEYSYSINFOLOC, gREGVALSYSINFOLOC, _
                           SysInfoPath) Then
            ' Validate Existance Of Known 32 Bit File Version
            If Dir(SysInfoPath & "\MSINFO32.EXE") <> "" Then
                ' The fallback value is a folder, so the program name is appended and must exist
                ' there. The full path read first is used without an existence check.
                SysInfoPath = SysInfoPath & "\MSINFO32.EXE"

                ' Error - File Can Not Be Found...
            Else
                GoTo SysInfoErr
            End If
            ' Error - Registry Entry Can Not Be Found...
        Else
            GoTo SysInfoErr
        End If

        ' Any Shell failure also ends in SysInfoErr with the same generic message.
        Call Shell(SysInfoPath, vbNormalFocus)

        Exit Sub
SysInfoErr:
        MsgBox("System Information Is Unavailable At This Time", _
               vbOKOnly)

    End Sub
    ''' <summary>
    ''' Returns True only when the key opens and the value reads. Otherwise KeyVal is set to "" and
    ''' False is returned.
    ''' </summary>
    Function GetKeyValue( _
      ByRef KeyRoot As Integer, _
      ByRef KeyName As String, _
      ByRef SubKeyRef As String, _
      ByRef KeyVal As String) As Boolean

        Dim i As Integer              ' Loop Counter
        Dim rc As Integer             ' Return Code
        Dim hKey As Integer           ' Handle To An Open Registry key
        Dim hDepth As Integer
        Dim KeyValType As Integer     ' Data Type Of A Registry Key
        Dim tmpVal As String          ' Temporary Storage For A Registry Key Value
        Dim KeyValSize As Integer     ' Size Of Registry Key Variable

        '----------------------------------------------------’
        ' Open RegKey Under KeyRoot {HKEY_LOCAL_MACHINE...}
        '----------------------------------------------------’
        rc = RegOpenKeyEx(KeyRoot, KeyName, 0, KEY_QUERY_VALUE, hKey) '::OpenRegKey

        If (rc <> ERROR_SUCCESS) Then GoTo GetKeyError          ' Handle Error...

        ' KeyValSize goes in as the buffer size and comes back as the number of bytes written. A
        ' value that does not fit makes the query fail.
        tmpVal = New String(Chr(0), 1024)                  ' Allocate Variable Space
        KeyValSize = 1024                                       ' Mark Variable Size

        '----------------------------------------------------’
        ' Retrieve Registry Key Value...
        '----------------------------------------------------’
        rc = RegQueryValueEx(hKey, SubKeyRef, 0, _
                      KeyValType, tmpVal, KeyValSize)    ' Get/Create Key Value

        If (rc <> ERROR_SUCCESS) Then GoTo GetKeyError          ' Handle Errors

        ' Win95 Adds Null Terminated String...
        If (Asc(Mid(tmpVal, KeyValSize, 1)) = 0) Then
            ' Null Found, Extract From String
            tmpVal = Strings.Left(tmpVal, KeyValSize - 1)
        Else
            ' Win NT Does NOT Null Terminate String...
            tmpVal = Strings.Left(tmpVal, KeyValSize)
            ' Null Not Found, Extract String Only
        End If
        '----------------------------------------------------’
        ' Determine Key Value Type For Conversion...
        '----------------------------------------------------’
        Select Case KeyValType                                  ' Search Data Types...
            Case REG_SZ                               ' String Registry Key Data Type
                KeyVal = tmpVal                                     ' Copy String Value
            Case REG_DWORD                            ' Double Word Registry Key Data Type
                ' The bytes are read last to first, so the little-endian DWORD is built most
                ' significant byte first before being parsed as &h.
                For i = Len(tmpVal) To 1 Step -1                  ' Convert Each Bit
                    KeyVal = KeyVal + _
                      Strings.Right("0" & Hex(Asc(Mid(tmpVal, i, 1))), 2)    ' Build Value Char. By Char.
                Next
                KeyVal = VB6.Format("&h" + KeyVal)                ' Convert Double Word To String
        End Select

        GetKeyValue = True                                 ' Return Success
        rc = RegCloseKey(hKey)                             ' Close Registry Key
        Exit Function                                      ' Exit

GetKeyError:        ' Cleanup After An Error Has Occured...
        KeyVal = ""                                        ' Set Return Val To Empty String
        GetKeyValue = False                                ' Return Failure
        rc = RegCloseKey(hKey)                             ' Close Registry Key
    End Function

End Class
