Option Strict Off
Option Explicit On

''' <summary>
''' Page helpers for the page views of the main window and the about windows: the area the pages
''' show their content in, and finding, making and removing pages by name.
''' </summary>
Module RadPageViewHelper

    Public Function GetContentAreaTop(ByVal PageView As Telerik.WinControls.UI.RadPageView) As Integer
        Return PageView.Top + PageView.DisplayRectangle.Top
    End Function

    Public Function GetContentAreaLeft(ByVal PageView As Telerik.WinControls.UI.RadPageView) As Integer
        Return PageView.Left + PageView.DisplayRectangle.Left
    End Function

    Public Function GetContentAreaWidth(ByVal PageView As Telerik.WinControls.UI.RadPageView) As Integer
        Return PageView.DisplayRectangle.Width
    End Function

    Public Function GetContentAreaHeight(ByVal PageView As Telerik.WinControls.UI.RadPageView) As Integer
        Return PageView.DisplayRectangle.Height
    End Function

    Private Function FindPage(ByVal PageView As Telerik.WinControls.UI.RadPageView, ByVal Name As String) As Telerik.WinControls.UI.RadPageViewPage
        Dim i As Integer
        For i = 0 To PageView.Pages.Count - 1
            If PageView.Pages(i).Name = Name Then Return PageView.Pages(i)
        Next
        Return Nothing
    End Function

    Public Function DoesPageViewContainPage(ByVal PageView As Telerik.WinControls.UI.RadPageView, ByVal Name As String) As Boolean
        Return FindPage(PageView, Name) IsNot Nothing
    End Function

    Public Sub RemovePageViewPageIfFound(ByVal PageView As Telerik.WinControls.UI.RadPageView, ByVal Name As String)
        Dim oPage As Telerik.WinControls.UI.RadPageViewPage = FindPage(PageView, Name)
        If oPage IsNot Nothing Then PageView.Controls.Remove(oPage)
    End Sub

    Public Function CreatePageViewPage(ByVal Name As String, ByVal Text As String) As Telerik.WinControls.UI.RadPageViewPage
        Dim oPage As New Telerik.WinControls.UI.RadPageViewPage
        oPage.Name = Name
        oPage.Text = Text
        Return oPage
    End Function

End Module
