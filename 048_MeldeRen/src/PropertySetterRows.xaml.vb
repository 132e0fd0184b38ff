' Shows a titled text box whose buttons do no work of their own and only raise events, so the
' hosting code decides what Set, Clear and Close mean; Set and Clear pass the control itself,
' letting one handler serve several rows. InitPropertySetter fills the title and value and can
' disable Clear, and passing False later does not re-enable it. CloseMe raises the same CloseClick
' as the close button, and on load the Set and Clear captions are looked up through modResource by
' key.
Public Partial Class PropertySetterRows
    Inherits System.Windows.Controls.UserControl

    Public Event CloseClick()
    Public Event SetClick(sender As Object)
    Public Event ClearClick(sender As PropertySetterRows)

    Private Sub btnClose_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        RaiseEvent CloseClick()
    End Sub

    Public Sub InitPropertySetter(Title As String, InitialValue As String, Optional DisableClear As Boolean = False)

        lblTitle.Content = Title
        txtValue.Text = InitialValue
        If DisableClear = True Then
            btnClear.IsEnabled = False
        End If
    End Sub

    Public Sub SetTextboxValue(value As String)
        txtValue.Text = value
    End Sub

    Public Sub CloseMe()
        RaiseEvent CloseClick()
    End Sub

    Private Sub btnSet_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnSet.Click
        RaiseEvent SetClick(Me)
    End Sub

    Private Sub btnClear_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnClear.Click
        RaiseEvent ClearClick(Me)
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        btnSet.Content = modResource.GetResValue("SELECT_PROPERTYSETTERROWS", "Select") 'Select
        btnClear.Content = modResource.GetResValue("CLEAR_PROPERTYSETTERROWS", "Clear") 'Clear
    End Sub
End Class
