Option Strict Off
Option Explicit On

''' <summary>
''' Where the calling shell wants the core's windows: its parent window and the top-left corner
''' (from the command line's window entries).
''' </summary>
Public Class CShellUIInfo
    Public HWND_Parent As IntPtr
    Public UI_Left As Integer
    Public UI_Top As Integer
End Class
