' Test surface where each of two buttons shows, in a message box, the value that
' ToggleButtonExtra.GetContentTwo reads from a button.
Imports System.Windows

Public Class TestControl
    Inherits System.Windows.Controls.UserControl

    Private Sub btnTest_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnTest.Click
        MsgBox(ToggleButtonExtra.GetContentTwo(btnTest))
    End Sub

    ''' <summary>
    ''' tbTest passes the event sender through the local wrapper, while btnTest passes its own
    ''' field.
    ''' </summary>
    Private Sub tbTest_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles tbTest.Click
        MsgBox(GetContentTwo(sender))
    End Sub

    Private Function GetContentTwo(sender As Object) As String
        Return ToggleButtonExtra.GetContentTwo(sender)
    End Function


End Class
