Partial Public Class WhatIfResource
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents btnReset As Global.System.Windows.Controls.Button

    Friend WithEvents textBlock As Global.System.Windows.Controls.TextBlock

    Friend WithEvents textBlock1 As Global.System.Windows.Controls.TextBlock

    Friend WithEvents tbLoading As Global.System.Windows.Controls.TextBlock

    Friend WithEvents gridData As Global.System.Windows.Controls.Grid

    Friend WithEvents lstGroups As Global.System.Windows.Controls.ListBox

    Friend WithEvents lstColumnHeaders As Global.System.Windows.Controls.ListBox

    Friend WithEvents lstColumnData As Global.System.Windows.Controls.ListBox

    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Loads the view's markup, as the XAML compiler writes it for a view.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/MeldeRen;component/whatifresource.xaml", System.UriKind.Relative))
    End Sub

End Class
