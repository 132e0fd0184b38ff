Option Strict Off
Option Explicit On

''' <summary>
''' Window rectangles and the screen's twips-per-pixel scale.
''' </summary>
Friend Module modWindowAPIs

    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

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

End Module
