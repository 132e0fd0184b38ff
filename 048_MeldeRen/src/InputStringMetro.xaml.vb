' Sets the OK and Cancel button captions from GetResValue when the control loads, with English
' defaults.
Imports System.Windows.Controls

Partial Public Class InputStringMetro
    Inherits System.Windows.Controls.UserControl

    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        btnOK.Content = GetResValue("OK_INPUTSTRING", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTSTRING", "Cancel")

    End Sub

End Class
