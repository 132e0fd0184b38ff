' Shows a two-dimensional data array in a list-view window, sized to half the primary screen
' unless a size is given, and caches the data and headings on the form.
Imports System.Runtime.InteropServices

Module modEvdaviaGUI

    Function ShowArrayData(ByRef Data As Object, ByVal Title As String, Headings As Object, Optional ByVal AutoRowKey As Boolean = False, Optional ByRef Width As Integer = -1, Optional ByRef Height As Integer = -1, Optional ByRef WindowState As Integer = 0)
        Dim frmS_Data As New frmDisplayDataII

        ' -1 means half the primary screen. Because Width and Height are ByRef, the caller's
        ' variables receive the computed size.
        If Width = -1 Then Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2
        If Height = -1 Then Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2

        With frmS_Data

            .Text = Title
            .Width = Width
            .Height = Height
            .WindowState = WindowState

            CentreFormOnScreen(frmS_Data)
            Call ArrayToListView(frmS_Data.lstDisplayData, Data, -1, Headings, AutoRowKey, False, -1, True)

            ' The headings are rebased to the data's lower bound and made two-dimensional only
            ' after the list view has been filled, and the converted form is what gets cached.
            Headings = Array1DTo2D(Array1DChangeBase(Headings, LBound(Data)), False)

            .DataCache = Data
            .DataCacheHeadings = Headings

        End With

        frmS_Data.Show()
        ' Show opens the form modelessly, so the window stays open after the local reference is
        ' cleared.
        frmS_Data = Nothing
    End Function

End Module
