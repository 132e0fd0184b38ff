' Labels the control's two radio buttons and its OK and Cancel buttons after it loads, looking
' each caption up by a resource key that is given along with English default text.
#Region " Imports "

Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Media.Animation

#End Region

''' <summary>
''' This control lists the reporting trees that are currently available.
''' </summary>
Partial Public Class ReportingTreeSelect


    ''' <summary>
    ''' Handling Loaded means the named XAML elements already exist when their captions are set.
    ''' </summary>
    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        radCreateNew.Content = GetResValue("CREATE_NEW_REPORT_TREE_REPORTINGTREESELECT", "Create New Report Tree")
        radEditExisting.Content = GetResValue("EDIT_EXISTING_REPORT_TREE_REPORTINGTREESELECT", "Edit Existing Report Tree")
        btnOK.Content = GetResValue("OK_REPORTINGTREESELECT", "OK")
        btnCancel.Content = GetResValue("CANCEL_REPORTINGTREESELECT", "Cancel")
    End Sub
End Class
