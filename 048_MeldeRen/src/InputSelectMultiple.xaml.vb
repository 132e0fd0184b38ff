' Keeps each list entry's checkbox and its ListBoxItem selection in step, and clears the selection
' and fills in localized captions on load. Checking or unchecking a box walks up the visual tree
' to the ListBoxItem that contains it and selects or deselects that item. A selection change sets
' the checkbox of the selected item to match. Clicks that land on a Border are swallowed before
' the list sees them. DataSource reads the list's DataContext as InputSelectMultipleData.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Interaction logic for InputSelectMultiple.xaml
''' </summary>
Partial Class InputSelectMultiple
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Gets a reference to the data source
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DataSource() As InputSelectMultipleData
        Get
            ' CType throws if the DataContext holds any other type.
            Return CType(Me.lstInput.DataContext, InputSelectMultipleData)
        End Get
    End Property

    ''' <exclude/>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        lblDescription.Content = GetResValue("SELECT_A_VALUE_INPUTSELECT", "Select a Value")
        btnOK.Content = GetResValue("OK_INPUTSELECT", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTSELECT", "Cancel")
        ' Index -1 means no item starts out selected, so no box starts out checked.
        lstInput.SelectedIndex = -1
    End Sub

    Private Sub chkItem_Checked(sender As Object, e As RoutedEventArgs)
        Dim pObject As DependencyObject = CType(e.OriginalSource, CheckBox)
        ' The checkbox sits inside the item's template, so parents are climbed one level at a time
        ' until the containing ListBoxItem is reached.
        While Not TypeOf pObject Is ListBoxItem
            pObject = VisualTreeHelper.GetParent(pObject)
        End While
        Dim pItem As ListBoxItem = pObject
        pItem.IsSelected = True
    End Sub

    Private Sub chkItem_Unchecked(sender As Object, e As RoutedEventArgs)
        Dim pObject As DependencyObject = CType(e.OriginalSource, CheckBox)
        While Not TypeOf pObject Is ListBoxItem
            pObject = VisualTreeHelper.GetParent(pObject)
        End While
        Dim pItem As ListBoxItem = pObject
        pItem.IsSelected = False
    End Sub

    Private Sub lstInput_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Returns early when nothing is selected or when the selected item is not itself a
        ' ListBoxItem.
        Dim lstItem As ListBoxItem = TryCast(Me.lstInput.SelectedItem, ListBoxItem)
        If lstItem Is Nothing Then Return
        Dim chk As CheckBox = lstItem.FindName("chkItem")
        If lstItem.IsSelected Then
            chk.IsChecked = True
        Else
            chk.IsChecked = False
        End If
    End Sub

    Private Sub lstInput_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        ' Marking the press handled keeps the ListBox from treating a click on an item's border as
        ' a selection click.
        If TypeOf e.OriginalSource Is Border Then
            e.Handled = True
        End If
    End Sub

End Class
