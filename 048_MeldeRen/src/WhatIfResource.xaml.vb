' WPF code-behind for a what-if panel whose data and analysis live in the cWhatIf object held as
' the DataContext of gridData. On load it sets localized captions and queues engine initialisation
' at idle priority. Slider events pass group and column values to the data source. A flag stops
' child sliders from running their own analysis while a main slider is pushing values down to
' them. Scroll handlers keep the column-header and group lists aligned with the data list, and
' several handlers clear list selections so rows never stay highlighted.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports MeldeRen.Evdavia.Engines
Imports System.Windows.Controls

Public Class WhatIfResource

#Region "declarations"

    ''' <summary>
    ''' True only while sliderMain_ValueChanged is updating a group and its children, so
    ''' sliderChild_ValueChanged returns early during that window.
    ''' </summary>
    Dim gBlnUpdatingChildren As Boolean

#End Region

#Region "properties"

    Public ReadOnly Property DataSource As cWhatIf
        Get
            ' The DataContext is implicitly converted to cWhatIf, so a context of any other type
            ' throws here.
            Return gridData.DataContext
        End Get
    End Property

#End Region

#Region "event handlers"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        If Globals.ThisAddIn.ThemeLoaded Then LoadTheme(Me)

    End Sub

    Private Sub WhatIfResource_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim d As New TheDelegate(AddressOf InitDataSourceDispatcher)
        ' ApplicationIdle runs InitEngine only after layout and rendering finish, so the loading
        ' text set below is already visible when the work starts.
        Dispatcher.BeginInvoke(d, System.Windows.Threading.DispatcherPriority.ApplicationIdle)
        btnReset.Content = GetResValue("RESET_WHATIFRESOURCE", "Reset")
        textBlock1.Text = GetResValue("SLIDE_TO_VIEW_WHATIFRESOURCE", "Slide to view")
        tbLoading.Text = GetResValue("LOADING_WHATIFRESOURCE", "Loading...")
    End Sub
    Delegate Sub TheDelegate()

    Private Sub InitDataSourceDispatcher()
        ' If InitEngine fails, the text block stays visible with the no-document message at
        ' two-thirds of its font size, for example 18 becomes 12.
        If DataSource.InitEngine() Then
            tbLoading.Visibility = Visibility.Collapsed
        Else
            tbLoading.Text = GetResValue("NO_DOCUMENT_LOADED_WHATIFRESOURCE_INITDATASOURCEDISPATCHER", "No Document Loaded")
            tbLoading.FontSize = tbLoading.FontSize / 1.5
        End If

        ' Resets the cursor on both the success and failure paths.
        Cursor = Input.Cursors.Arrow
    End Sub

    Private Sub Slider_Changed(ByRef sender As Object)

    End Sub

    Private Sub InnerSlider_ValueChanged(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim sldThis As Slider = sender
        ' Each slider's Tag holds the Label that shows its value, so a value of 25 is displayed as
        ' "25%".
        DirectCast(sldThis.Tag, Label).Content = sldThis.Value & "%"
    End Sub

    Private Sub Inner_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        CType(sender, ListBox).SelectedIndex = -1
    End Sub

    Private Sub grid_PreviewMouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs)

    End Sub

    Private Sub svMain_ScrollChanged(sender As Object, e As System.Windows.Controls.ScrollChangedEventArgs)
        Dim dblHorizontalOffset As Double = e.HorizontalOffset
        ' Thickness is a structure, so the copy is changed and then written back into Resources,
        ' which updates the shared resource. A horizontal offset of 120 gives Left = 120.
        Dim thk As Thickness = Resources("BigDescThickness")
        thk.Left = dblHorizontalOffset
        Resources("BigDescThickness") = thk
    End Sub

    Private Sub lstInner_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
        CType(sender, ListBox).SelectedIndex = -1
    End Sub

    Private Sub ColumnData_Scrolled(sender As Object, e As System.Windows.Controls.ScrollChangedEventArgs)
        ' lstColumnData drives the other lists: a horizontal scroll moves the column headers and a
        ' vertical scroll moves the groups. Each ListBox's first visual child is taken to be a
        ' Border that wraps its ScrollViewer.
        If Not e.HorizontalChange = 0 Then
            Dim sv As ScrollViewer = DirectCast(VisualTreeHelper.GetChild(lstColumnHeaders, 0), Border).Child
            sv.ScrollToHorizontalOffset(e.HorizontalOffset)
        End If
        If Not e.VerticalChange = 0 Then
            Dim sv As ScrollViewer = DirectCast(VisualTreeHelper.GetChild(lstGroups, 0), Border).Child
            sv.ScrollToVerticalOffset(e.VerticalOffset)
        End If
    End Sub

    Private Sub ListboxInner_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        CType(sender, ListBox).SelectedIndex = -1
    End Sub

    Private Sub CancelScroll(sender As Object, e As System.Windows.Controls.ScrollChangedEventArgs)
        ' Snaps any scroll of the sending viewer back to lstColumnData's offsets, so only the data
        ' list can drive scrolling.
        Dim svSender As ScrollViewer = DirectCast(VisualTreeHelper.GetChild(lstColumnData, 0), Border).Child
        Dim svScrolled As ScrollViewer = sender
        If Not e.VerticalChange = 0 Then
            svScrolled.ScrollToVerticalOffset(svSender.VerticalOffset)
        End If
        If Not e.HorizontalChange = 0 Then
            svScrolled.ScrollToHorizontalOffset(svSender.HorizontalOffset)
        End If
    End Sub

    Private Sub gridItem_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs)
        ' Tag holds the row index, so hovering a row selects the same row in both lists.
        Dim iIndex As Integer = sender.Tag
        lstGroups.SelectedIndex = iIndex
        lstColumnData.SelectedIndex = iIndex
        lstColumnData.Focus()
    End Sub

    Private Sub gridItem_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        lstColumnData.Focus()
    End Sub

    Private Sub sliderMain_ValueChanged(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim iIndex As Integer = sender.Tag
        Dim dblValue As Double = sender.Value

        ' The flag is set before AnalyzeGroup and cleared after UpdateChildValues, so any child
        ' handler that fires in between does nothing.
        gBlnUpdatingChildren = True
        DataSource.AnalyzeGroup(iIndex, dblValue)
        DataSource.UpdateChildValues(iIndex, dblValue)
        gBlnUpdatingChildren = False

    End Sub

    Private Sub sliderChild_ValueChanged(sender As Object, e As System.Windows.RoutedEventArgs)

        If gBlnUpdatingChildren Then Return

        Dim iIndex As Integer = sender.Tag
        ' The row index comes from Tag and the column index from the AttachedTag attached
        ' property.
        Dim iColumnIndex As Integer = AttachedTag.GetObjectTag(sender)
        Dim dblValue As Double = sender.Value

        DataSource.AnalyzeGroupColumn(iIndex, iColumnIndex, dblValue)

    End Sub

    Private Sub btnReset_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnReset.Click

        DataSource.ResetValues()

    End Sub

    Private Sub Group_EnterValue(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Walks from the clicked menu item to its ContextMenu and then to the Grid it opened on,
        ' whose second child is read as the slider and reset to 0.
        Dim myContextMenu As ContextMenu = DirectCast((DirectCast(sender, MenuItem)).Parent, ContextMenu)
        Dim myPopupGrid As Grid = myContextMenu.PlacementTarget
        Dim mySlider As Slider = myPopupGrid.Children.Item(1)

        If mySlider IsNot Nothing Then mySlider.Value = 0
    End Sub

#End Region

End Class
