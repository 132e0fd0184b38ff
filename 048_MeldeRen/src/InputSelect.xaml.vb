' Sets the description label and OK and Cancel captions through GetResValue when the control
' loads, each with a resource key and a default text.
Partial Public Class InputSelect



    Private Sub UserControl_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        lblDescription.Content = GetResValue("SELECT_A_VALUE_INPUTSELECT", "Select a Value")
        btnOK.Content = GetResValue("OK_INPUTSELECT", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTSELECT", "Cancel")

    End Sub
End Class
