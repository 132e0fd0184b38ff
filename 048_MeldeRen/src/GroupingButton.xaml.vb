' User control whose code only loads its markup through InitializeComponent.
Imports System.Windows.Controls
Imports System.Windows.Markup
Public Class GroupingButton
    Inherits UserControl


    Public Sub New()
        InitializeComponent()
    End Sub


End Class
