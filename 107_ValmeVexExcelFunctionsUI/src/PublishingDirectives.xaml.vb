' Sets the captions of this control's description text and its Test, OK and Cancel buttons when it
' loads. Each caption comes from GetResValue, which is passed a resource key and the English text
' written in the call.
Imports System.Windows.Controls
Imports System.Windows

Partial Public Class PublishingDirectives
    Inherits UserControl

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
    End Sub

    Private Sub UserControl_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles UserControl.Loaded
        ' The key ends in the control's name, so keys stay separate from those of other dialogs
        ' that also have OK and Cancel buttons.
        txtSendSelectedInstructions.Text = _
            GetResValue("SEND_SEL_DIST_INSTR_PUBLISHINGDIRECTIVES", "Send all selected distribution instructions " + _
            "when this workbook is automatically scheduled using a scheduler command.")
        btnTest.Content = GetResValue("TEST_PUBLISHINGDIRECTIVES", "Test")
        btnOK.Content = GetResValue("OK_PUBLISHINGDIRECTIVES", "OK")
        btnCancel.Content = GetResValue("CANCEL_PUBLISHINGDIRECTIVES", "Cancel")
    End Sub
End Class
