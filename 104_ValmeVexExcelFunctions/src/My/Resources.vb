Namespace My.Resources

    ''' <summary>
    ''' The add-in's images. The image files are not at hand: each is a blank placeholder of its size.
    ''' </summary>
    Friend Module Resources
        Private Function Blank(ByVal width As Integer, ByVal height As Integer) As Bitmap
            Return New Bitmap(width, height)
        End Function

        Friend ReadOnly Property back As Bitmap = Blank(16, 16)
        Friend ReadOnly Property back_hover As Bitmap = Blank(16, 16)
        Friend ReadOnly Property ExcelRange As Bitmap = Blank(16, 16)
        Friend ReadOnly Property ForwardArrow As Bitmap = Blank(16, 16)
        Friend ReadOnly Property ForwardArrowGreen As Bitmap = Blank(16, 16)
        Friend ReadOnly Property ForwardArrowGreenInvert As Bitmap = Blank(16, 16)
        Friend ReadOnly Property ForwardArrowInvert As Bitmap = Blank(16, 16)
        Friend ReadOnly Property greyX As Bitmap = Blank(16, 16)
        Friend ReadOnly Property lightGreyX As Bitmap = Blank(16, 16)
        Friend ReadOnly Property help_large As Bitmap = Blank(24, 24)
        Friend ReadOnly Property help_large_hover2 As Bitmap = Blank(24, 24)
        Friend ReadOnly Property ICON_SELECT_ITEM As Bitmap = Blank(16, 16)
        Friend ReadOnly Property IMG_GLACCOUNTSET_GLLINKITEM_BROWSE As Bitmap = Blank(16, 16)
        Friend ReadOnly Property minus As Bitmap = Blank(14, 14)
        Friend ReadOnly Property minusGrey As Bitmap = Blank(14, 14)
        Friend ReadOnly Property minusInvert As Bitmap = Blank(14, 14)
        Friend ReadOnly Property plus As Bitmap = Blank(14, 14)
        Friend ReadOnly Property plusGrey As Bitmap = Blank(14, 14)
        Friend ReadOnly Property plusInvert As Bitmap = Blank(14, 14)
        Friend ReadOnly Property reporttreeicon As Bitmap = Blank(16, 16)
    End Module
End Namespace
