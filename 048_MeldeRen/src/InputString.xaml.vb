' Sets the OK and Cancel captions through GetResValue when loaded, leaving the description label
' to the hosting form.
Partial Public Class InputString
   
    Private Sub UserControl_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
      
        btnOK.Content = GetResValue("OK_INPUTSTRING", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTSTRING", "Cancel")

    End Sub

End Class
