Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media.Animation


Partial Public Class imgWizardControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Swaps imgWizard for imgWoody. imgWizard1 is left as it is.
    ''' </summary>
    Public Sub MakeWoody()
        Me.imgWizard.Opacity = 0
        Me.imgWoody.Opacity = 1
    End Sub
End Class
