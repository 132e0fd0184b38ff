Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports BICoreAPI.Core
''' <summary>
''' Stays hidden and exists only to host imgCache for icon conversion.
''' </summary>
Friend Class frmImageBuffer
	Inherits System.Windows.Forms.Form
	
    Public Function GetIDispPictureToSafeFormIcon(ByVal PictureX As System.Drawing.Image) As Object
        '*******************************************************************************
        'Name: frmImageBuffer.GetIDispPictureToSafeFormIcon
        'Inputs: IdispPicture
        'Outputs: Icon
        'Description: Converts a StdPicture Object to a Microsoft Visual Basic Form
        '             Icon Object. Uses the imgCache control to convert in order to
        '             prevent the ActiveX message loop from becoming locked.
        '*******************************************************************************
        imgCache.Images.Add("X", PictureX)
        ' The lookup is by key, so the cache must be cleared before the next call, or the first
        ' stored "X" would be returned.
        GetIDispPictureToSafeFormIcon = UpgradeHelpers.System_Drawing_Image.ToIcon(imgCache.Images.Item("X")) 'get the converted icon object
        'clear the cache
        imgCache.Images.Clear()
        Return GetIDispPictureToSafeFormIcon
    End Function
End Class
