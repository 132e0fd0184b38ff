''' <summary>
''' Dialog to select a report tree which can then be modified
''' </summary>
Partial Class ReportingTreeSelect
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Each label is fetched from modResource by its resource key, with English text supplied as
    ''' the second argument, so the two options and both buttons get their captions once the control
    ''' has loaded.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        Me.radCreateNew.Content = modResource.GetResValue("CREATE_NEW_REPORT_TREE_REPORTINGTREESELECT", "Create New Report Tree")
        Me.radEditExisting.Content = modResource.GetResValue("EDIT_EXISTING_REPORT_TREE_REPORTINGTREESELECT", "Edit Existing Report Tree")
        Me.btnOK.Content = modResource.GetResValue("OK_REPORTINGTREESELECT", "OK")
        Me.btnCancel.Content = modResource.GetResValue("CANCEL_REPORTINGTREESELECT", "Cancel")
    End Sub

End Class
