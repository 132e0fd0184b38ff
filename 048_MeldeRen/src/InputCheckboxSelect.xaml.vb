''' <summary>
''' Interaction logic for InputCheckboxSelect.xaml
''' </summary>
Partial Public Class InputCheckboxSelect
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Returns the icsBackend set as the DataContext of LayoutRoot; CType gives Nothing when no
    ''' context is set and throws when the context is of another type.
    ''' </summary>
    Public ReadOnly Property DataSource() As icsBackend
        Get
            Return CType(LayoutRoot.DataContext, icsBackend)
        End Get
    End Property


    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' The backend is loaded before the captions are set; each caption is looked up by a
        ' resource key, with its English text passed as the second argument.
        DataSource.LoadDataSource()
        lblDescription.Content = GetResValue("SELECT_A_VALUE_INPUTCHECKBOXSELECT", "Select a Value")
        btnOK.Content = GetResValue("OK_INPUTCHECKBOXSELECT", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTCHECKBOXSELECT", "Cancel")
    End Sub


    Private Sub checkBox_Checked(sender As Object, e As System.Windows.RoutedEventArgs)

    End Sub
End Class
