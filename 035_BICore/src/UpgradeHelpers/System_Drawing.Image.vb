Imports BICore
Imports System.Drawing

Namespace Global.UpgradeHelpers
Public Module System_Drawing_Image
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    ''' <summary>Converts an image to an icon
    ''' </summary>
    Public Function ToIcon(ByVal instance As Image) As Icon
        If instance Is Nothing Then
            Return Nothing
        Else
            ' GetHicon belongs to Bitmap, so the image is copied first. The copy is disposed on
            ' return.
            Using bmp As Bitmap = New Bitmap(instance)
                ' Get an Hicon for this Bitmap.
                Dim iconHandle As IntPtr = bmp.GetHicon()
                Try
                    Return CType(Drawing.Icon.FromHandle(iconHandle).Clone(), Icon)
                Finally
                    ' The clone owns its own handle. Only Windows has user32 to release the
                    ' handle from GetHicon with; elsewhere the call would throw.
                    If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(iconHandle)
                End Try

            End Using

        End If

    End Function

End Module
End Namespace
