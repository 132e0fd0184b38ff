''' <summary>
''' Provides shared helpers: one derives a smaller regular-weight font for grids, and the others
''' show warning or information message boxes. One error overload localizes its title through
''' modLangResource.GetResValue.
''' </summary>
Module modCommon

    Public Function GetSmallerGridFont(font As System.Drawing.Font) As System.Drawing.Font
        ' The font's own Size is reused as points, so a font set in another unit changes scale.
        ' Bold or italic styling is dropped: 8.25 becomes 7.75 point regular.
        Return New System.Drawing.Font(font.FontFamily, font.Size - 0.5, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)      ' Attempt a font that's slightly smaller, but not ridiculously so.
    End Function

    Public Sub ucErrorHandler(message As String)
        MessageBox.Show(message, modLangResource.GetResValue("WINUIREPTREE_ERRMSG_UNEXPECTEDERR", "An unexpected error has occurred"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub


    Public Sub ucErrorHandler(header As String, message As String)
        MessageBox.Show(message, header, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub


    Public Sub ucAppInfo(header As String, message As String)
        MessageBox.Show(message, header, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Module
