' Sets the select control's description label and its OK and Cancel button captions from
' GetResValue when the control loads, passing English text as the default for each.
Imports System.Windows.Controls

Partial Public Class InputSelectMetro
    Inherits System.Windows.Controls.UserControl

    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        lblDescription.Content = GetResValue("SELECT_A_VALUE_INPUTSELECT", "Select a Value")
        btnOK.Content = GetResValue("OK_INPUTSELECT", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTSELECT", "Cancel")
    End Sub

End Class
