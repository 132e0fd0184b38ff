Namespace Global.UpgradeHelpers

    ''' <summary>
    ''' Turns an icon into an OLE picture: AxHost holds the framework's conversion.
    ''' </summary>
    Friend Class IconConverter
        Inherits System.Windows.Forms.AxHost

        Private Sub New()
            MyBase.New("00000000-0000-0000-0000-000000000000")
        End Sub

        Public Shared Function GetIPictureDispFromImage(ByVal Img As System.Drawing.Icon) As Object
            Return GetIPictureDispFromPicture(Img.ToBitmap())
        End Function
    End Class

End Namespace
