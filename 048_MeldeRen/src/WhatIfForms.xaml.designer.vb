Partial Public Class WhatIfForms

    Friend WithEvents border As Global.System.Windows.Controls.Border

    Friend WithEvents gridMain As Global.System.Windows.Controls.Grid

    Friend WithEvents gridData As Global.System.Windows.Controls.Grid

    Friend WithEvents lstGroups As Global.System.Windows.Controls.ListBox

    Friend WithEvents lstColumnHeaders As Global.System.Windows.Controls.ListBox

    Friend WithEvents lstColumnData As Global.System.Windows.Controls.ListBox

    Friend WithEvents btnReset As Global.System.Windows.Controls.Button

    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Loads the view's markup, as the XAML compiler writes it for a view.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/MeldeRen;component/whatifforms.xaml", System.UriKind.Relative))
    End Sub

End Class
