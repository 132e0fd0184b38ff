Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

''' <summary>
''' The disk the main menu plays as its intro: ShowDisk fades the disk in and raises Completed
''' when it is fully shown, so the menu can follow.
''' </summary>
Public Class IntroDiskNew
    Inherits UserControl

    Public Event Completed()

    Public Sub New()
        Content = New DiskIcon()
        Opacity = 0
    End Sub

    Public Sub ShowDisk()
        Dim fadeIn As New DoubleAnimation(0, 1, TimeSpan.FromSeconds(1))
        AddHandler fadeIn.Completed, Sub() RaiseEvent Completed()
        BeginAnimation(OpacityProperty, fadeIn)
    End Sub

End Class
