Option Strict Off
Option Explicit On

''' <summary>
''' Window rectangles and the screen's twips-per-pixel scale; the user32 and kernel32 calls that
''' place, style and activate windows and follow launched processes, with their constants.
''' </summary>
Friend Module modWindowAPIs

    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Public Const GWL_STYLE As Integer = -16
    Public Const WS_MAXIMIZEBOX As Integer = &H10000
    Public Const WS_MINIMIZEBOX As Integer = &H20000
    Public Const WS_SYSMENU As Integer = &H80000
    Public Const HH_DISPLAY_TOPIC As Integer = 0

    ' Accelerator modifier and virtual keys for the command bars' key bindings
    Public Const FCONTROL As Integer = &H8
    Public Const VK_F2 As Integer = &H71
    Public Const VK_F5 As Integer = &H74
    Public Const VK_F12 As Integer = &H7B
    Public Const VK_C As Integer = &H43
    Public Const VK_O As Integer = &H4F
    Public Const VK_R As Integer = &H52
    Public Const VK_V As Integer = &H56

    ''' <summary>Light yellow as an OLE colour (RGB 255, 255, 192).</summary>
    Public Const LIGHT_YELLOW As Integer = &HC0FFFF

    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const SWP_NOSIZE As UInteger = &H1
    Private Const SWP_NOMOVE As UInteger = &H2
    Private Const SWP_NOZORDER As UInteger = &H4
    Private Const PROCESS_QUERY_INFORMATION As Integer = &H400
    Private Const SYNCHRONIZE As Integer = &H100000

    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As UInteger) As Boolean
    Public Declare Auto Function FindWindow Lib "user32" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function GetWindowLongPtr Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
    Public Declare Function SetWindowLongPtr Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As UIntPtr, ByVal lParam As IntPtr) As IntPtr
    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    Public Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    Public Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Integer, ByRef lpExitCode As Integer) As Integer
    Public Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Public Declare Function HTMLHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer

    Public Sub Sleep(ByVal dwMilliseconds As Integer)
        Threading.Thread.Sleep(dwMilliseconds)
    End Sub

    ''' <summary>The window that holds a window of this program; 0 when it has none.</summary>
    Public Function GetParent(ByVal hWnd As Integer) As Integer
        Dim ctl As Control = Control.FromHandle(New IntPtr(hWnd))
        Return If(ctl Is Nothing OrElse ctl.Parent Is Nothing, 0, ctl.Parent.Handle.ToInt32)
    End Function

    ''' <summary>Places a window of this program within the window that holds it; one that fills its
    ''' holder is left where the holder's layout puts it.</summary>
    Public Function MoveWindow(ByVal hWnd As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
        Dim ctl As Control = Control.FromHandle(New IntPtr(hWnd))
        If ctl IsNot Nothing AndAlso ctl.Dock <> DockStyle.Fill Then ctl.SetBounds(X, Y, nWidth, nHeight)
        Return ctl IsNot Nothing
    End Function

    ''' <summary>A window's rectangle on the screen.</summary>
    Public Function GetWindowRect(ByVal hWnd As Integer, ByRef lpRect As RECT) As Integer
        Dim ctl As Control = Control.FromHandle(New IntPtr(hWnd))
        If ctl Is Nothing Then Return 0
        Dim r As Drawing.Rectangle = If(ctl.Parent Is Nothing, ctl.Bounds, ctl.Parent.RectangleToScreen(ctl.Bounds))
        lpRect.Left = r.Left : lpRect.Top = r.Top : lpRect.Right = r.Right : lpRect.Bottom = r.Bottom
        Return 1
    End Function

    ''' <summary>Activates the form that owns the window handle.</summary>
    Public Function SetActiveWindow(ByVal hWnd As Integer) As Integer
        Dim frm As Form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If frm IsNot Nothing Then frm.Activate()
        Return hWnd
    End Function

    Public Function GetCurrentProcessId() As Integer
        Return System.Diagnostics.Process.GetCurrentProcess().Id
    End Function

    ''' <summary>The process that owns a window.</summary>
    Public Function GetProcessID(ByVal hWnd As Integer) As Integer
        GetWindowThreadProcessId(hWnd, GetProcessID)
    End Function

    ''' <summary>A handle a process's exit code can be read through; CloseHandle frees it.</summary>
    Public Function GetProcessHandle(ByVal ProcessID As Integer) As Integer
        Return OpenProcess(PROCESS_QUERY_INFORMATION Or SYNCHRONIZE, 0, ProcessID)
    End Function

    Public Sub SetTopMostWindow(ByVal hWnd As Integer, ByVal TopMost As Boolean)
        SetWindowPos(hWnd, If(TopMost, HWND_TOPMOST, HWND_NOTOPMOST), 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    End Sub

    Public Sub SetWindowOnTop(ByVal hWnd As IntPtr)
        SetTopMostWindow(hWnd.ToInt32, True)
    End Sub

    ''' <summary>Places a window at screen co-ordinates, keeping its size and z-order.</summary>
    Public Sub MoveWindowAbsolute(ByVal hWnd As Integer, ByVal Left As Integer, ByVal Top As Integer)
        SetWindowPos(hWnd, 0, Left, Top, 0, 0, SWP_NOSIZE Or SWP_NOZORDER)
    End Sub

    ''' <summary>Brings the window with this title to the front, when there is one.</summary>
    Public Sub ActivateWindow(ByVal Caption As String)
        Try
            AppActivate(Caption)
        Catch ex As ArgumentException
        End Try
    End Sub

    Public Function TitleBarHeight() As Integer
        Return SystemInformation.CaptionHeight
    End Function

    Public Function TwipsPerPixelX() As Single
        Return 1440.0F / ScreenDpi(True)
    End Function

    Public Function TwipsPerPixelY() As Single
        Return 1440.0F / ScreenDpi(False)
    End Function

    Private Function ScreenDpi(ByVal Horizontal As Boolean) As Single
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Return If(Horizontal, g.DpiX, g.DpiY)
        End Using
    End Function

    ' The version resource of a file (LibVersion): the fixed part, with each version number in
    ' its low and high words as the file stores them.
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure VS_FIXEDFILEINFO
        Public dwSignature As Integer
        Public dwStrucVersionl As Short
        Public dwStrucVersionh As Short
        Public dwFileVersionMSl As Short
        Public dwFileVersionMSh As Short
        Public dwFileVersionLSl As Short
        Public dwFileVersionLSh As Short
        Public dwProductVersionMSl As Short
        Public dwProductVersionMSh As Short
        Public dwProductVersionLSl As Short
        Public dwProductVersionLSh As Short
        Public dwFileFlagsMask As Integer
        Public dwFileFlags As Integer
        Public dwFileOS As Integer
        Public dwFileType As Integer
        Public dwFileSubtype As Integer
        Public dwFileDateMS As Integer
        Public dwFileDateLS As Integer
    End Structure

    Public Const VS_FF_DEBUG As Integer = &H1
    Public Const VS_FF_PRERELEASE As Integer = &H2
    Public Const VS_FF_PATCHED As Integer = &H4
    Public Const VS_FF_PRIVATEBUILD As Integer = &H8
    Public Const VS_FF_INFOINFERRED As Integer = &H10
    Public Const VS_FF_SPECIALBUILD As Integer = &H20

    Public Const VFT_APP As Integer = &H1
    Public Const VFT_DLL As Integer = &H2
    Public Const VFT_DRV As Integer = &H3
    Public Const VFT_VXD As Integer = &H5
    Public Const VFT_STATIC_LIB As Integer = &H7
    Public Const VFT2_UNKNOWN As Integer = &H0
    Public Const VFT2_DRV_PRINTER As Integer = &H1
    Public Const VFT2_DRV_KEYBOARD As Integer = &H2
    Public Const VFT2_DRV_LANGUAGE As Integer = &H3
    Public Const VFT2_DRV_DISPLAY As Integer = &H4
    Public Const VFT2_DRV_MOUSE As Integer = &H5
    Public Const VFT2_DRV_NETWORK As Integer = &H6
    Public Const VFT2_DRV_SYSTEM As Integer = &H7
    Public Const VFT2_DRV_INSTALLABLE As Integer = &H8
    Public Const VFT2_DRV_SOUND As Integer = &H9
    Public Const VFT2_DRV_COMM As Integer = &HA

    Public Declare Auto Function GetFileVersionInfoSize Lib "version.dll" (ByVal lptstrFilename As String, ByRef lpdwHandle As IntPtr) As Integer
    Public Declare Auto Function GetFileVersionInfo Lib "version.dll" (ByVal lptstrFilename As String, ByVal dwHandle As IntPtr, ByVal dwLen As Integer, ByVal lpData As IntPtr) As Boolean
    Public Declare Auto Function VerQueryValue Lib "version.dll" (ByVal pBlock As IntPtr, ByVal lpSubBlock As System.Text.StringBuilder, ByRef lplpBuffer As IntPtr, ByRef puLen As Integer) As Boolean

End Module
