' Captions the OK and Cancel buttons from localized resources once the control loads.
Option Strict Off
Option Explicit On

''' <summary>
''' Handles input of string dialog
''' </summary>
Partial Public Class InputString

    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles UserControl.Loaded
        ' The English default shows when the key has no resource string.
        btnOK.Content = GetResValue("OK_INPUTSELECT", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTSELECT", "Cancel")
    End Sub

End Class
