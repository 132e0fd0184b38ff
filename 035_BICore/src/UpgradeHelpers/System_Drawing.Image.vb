Imports BICore
Imports System.Drawing

Namespace Global.UpgradeHelpers
Public Module System_Drawing_Image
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
                Return Drawing.Icon.FromHandle(iconHandle)

            End Using

        End If

    End Function

End Module
End Namespace
