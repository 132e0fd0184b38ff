' Hosts a what-if analysis view whose data object, a cWhatIf, is read from the DataContext of
' gridData. On load it plays an intro storyboard and sets the localized texts. When the storyboard
' finishes it queues engine initialization at idle priority, then hides the loading text. Moving a
' group slider re-analyzes that group and pushes the value to its children, and a flag makes child
' sliders ignore their own changes meanwhile. Pressing the header stores the press point in the
' header's Tag, and a timer keeps raising ControlMoved while that point is set; several scroll
' handlers keep the header and group lists aligned with the data list.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports MeldeRen.Evdavia.Engines
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Partial Public Class WhatIf
    Inherits UserControl

    Public Event CloseClick()
    Public Event MinimizeClick()
    ''' <summary>
    ''' Carries the point where the header was pressed, relative to the header, not the current
    ''' mouse position.
    ''' </summary>
    Public Event ControlMoved(ByVal ClickPosition As Windows.Point)
    ''' <summary>
    ''' Re-raises ControlMoved while a drag is active, so the host keeps getting moves even when no
    ''' mouse-move event arrives.
    ''' </summary>
    Private gDTTimer As DispatcherTimer
    ''' <summary>
    ''' True only while sliderMain_ValueChanged runs, so any child slider change raised during that
    ''' call skips its own analysis.
    ''' </summary>
    Private gBlnUpdatingChildren As Boolean

    Public ReadOnly Property DataSource As cWhatIf
        Get
            ' CType throws if the DataContext holds another type, and it returns Nothing when no
            ' DataContext is set.
            Return CType(gridData.GetValue(System.Windows.FrameworkElement.DataContextProperty), cWhatIf)
        End Get
    End Property

    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If modCommon.IsEvo = True Or modCommon.IsPartner = True Then
            modCommon.MakeEvo(Me)
        End If

    End Sub

    Private Sub WhatIf_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        'INTRO MEEEEEEEE!!!!
        Dim sb As Storyboard = CType(Me.Resources("IntroMe"), Storyboard)
        ' Removing before adding leaves a single Completed handler even if Loaded fires again, so
        ' engine initialization is not queued twice.
        RemoveHandler sb.Completed, AddressOf IntroMe_Completed
        AddHandler sb.Completed, AddressOf IntroMe_Completed
        sb.Begin(Me)

        textBlock.Text = GetResValue("WHAT_IF_ANALYZER_WHATIF", "What-If-Analyzer")
        btnReset.Content = GetResValue("RESET_WHATIF", "Reset")
        textBlock1.Text = GetResValue("SLIDE_TO_VIEW_WHATIF", "Slide to view")
        tbLoading.Text = GetResValue("LOADING_WHATIF", "Loading...")

        gDTTimer = New DispatcherTimer
        ' 50 ms gives up to 20 ControlMoved events per second during a drag.
        gDTTimer.Interval = TimeSpan.FromMilliseconds(50)
        AddHandler gDTTimer.Tick, AddressOf gDTTimer_Tick

    End Sub

    Private Sub IntroMe_Completed()

        Dim BackgroundDelegate As New TheDelegate(AddressOf InitDataSourceDispatcher)
        ' ApplicationIdle lets pending rendering finish first, so the intro and the loading text
        ' appear before InitEngine occupies the UI thread.
        Dispatcher.BeginInvoke(BackgroundDelegate, System.Windows.Threading.DispatcherPriority.ApplicationIdle)

    End Sub

    Private Sub InitDataSourceDispatcher()
        DataSource.InitEngine()
        ' Runs only after InitEngine returns, so the loading text stays visible for the whole
        ' initialization and remains if InitEngine throws.
        tbLoading.Visibility = Windows.Visibility.Collapsed
        Cursor = System.Windows.Input.Cursors.Arrow
    End Sub

    Public Delegate Sub TheDelegate()

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        Dim sb As Storyboard = CType(Me.Resources("OutroMe"), Storyboard)
        ' Same single-handler pattern as the intro, so CloseClick is raised once, after the outro
        ' has finished.
        RemoveHandler sb.Completed, AddressOf OutroMe_Completed
        AddHandler sb.Completed, AddressOf OutroMe_Completed
        sb.Begin(Me)

    End Sub

    Private Sub OutroMe_Completed()
        RaiseEvent CloseClick()
    End Sub


    Private Sub Slider_Changed(ByRef sender As Object)
        lstMain.SelectedItem = sender
    End Sub

    Private Sub InnerSlider_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim slider As Slider = sender
        Dim label As Label = slider.Tag
        ' The slider's Tag must hold the Label, and a Value of 12.5 shows as "12.5%" in the
        ' current culture's number format.
        label.Content = slider.Value & "%"
    End Sub

    Private Sub Inner_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)
        Dim lst As ListBox = sender
        ' Clearing the selection right away keeps inner list items from showing a selected state.
        lst.SelectedIndex = -1
    End Sub

    Private Sub grid_PreviewMouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)


    End Sub

    Private Sub svMain_ScrollChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.ScrollChangedEventArgs)

        Dim h As Double = e.HorizontalOffset
        Dim t As Thickness = CType(Me.Resources("BigDescThickness"), Thickness)
        ' Thickness is a structure, so the changed copy must be written back to the resource;
        ' scrolling 120 pixels right makes Left 120.
        t.Left = h
        Me.Resources("BigDescThickness") = t

    End Sub

    Private Sub lstInner_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim lst As ListBox = CType(sender, ListBox)
        lst.SelectedIndex = -1
    End Sub

    Private Sub gridHeader_PreviewMouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles gridHeader.PreviewMouseLeftButtonDown
        ' A non-Nothing Tag means a drag is active, and a second press while it is set cancels the
        ' drag instead of restarting it.
        If gridHeader.Tag Is Nothing Then
            gridHeader.Tag = New Windows.Point(e.GetPosition(sender).X, e.GetPosition(sender).Y)
            gDTTimer.Start()
        Else
            gridHeader.Tag = Nothing
        End If

    End Sub

    Private Sub gDTTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Stopping before raising and restarting after keeps ticks from piling up behind a slow
        ' handler, and once Tag is cleared the timer stays stopped until the next press.
        sender.Stop()
        If gridHeader.Tag IsNot Nothing Then
            RaiseEvent ControlMoved(gridHeader.Tag)
            sender.Start()
        End If

    End Sub

    Private Sub gridHeader_PreviewMouseLeftButtonUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles gridHeader.PreviewMouseLeftButtonUp

        ' Releasing ends the drag, and the timer then stops on its next tick.
        gridHeader.Tag = Nothing

    End Sub

    Private Sub gridHeader_PreviewMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles gridHeader.PreviewMouseMove

        If gridHeader.Tag IsNot Nothing Then
            RaiseEvent ControlMoved(gridHeader.Tag)
        End If

    End Sub

    Private Sub Button_PreviewMouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles btnClose.PreviewMouseLeftButtonDown, btnMinimize.PreviewMouseLeftButtonDown, btnReset.PreviewMouseLeftButtonDown

        ' Clears any drag state this press may have set, so pressing these buttons does not move
        ' the control.
        gridHeader.Tag = Nothing

    End Sub

    Private Sub ColumnData_Scrolled(ByVal sender As Object, ByVal e As System.Windows.Controls.ScrollChangedEventArgs)

        If e.HorizontalChange <> 0 Then
            ' Expects the ListBox template's first visual child to be a Border wrapping the
            ' ScrollViewer, and the data list drives the header list horizontally and the group
            ' list vertically.
            Dim oViewer As ScrollViewer = CType(CType(VisualTreeHelper.GetChild(lstColumnHeaders, 0), Border).Child, ScrollViewer)
            oViewer.ScrollToHorizontalOffset(e.HorizontalOffset)
        End If

        If e.VerticalChange <> 0 Then
            Dim oViewer As ScrollViewer = CType(CType(VisualTreeHelper.GetChild(lstGroups, 0), Border).Child, ScrollViewer)
            oViewer.ScrollToVerticalOffset(e.VerticalOffset)
        End If

    End Sub

    Private Sub ListboxInner_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs)

        Dim lst As ListBox = sender
        lst.SelectedIndex = -1

    End Sub

    Private Sub CancelScroll(ByVal sender As Object, ByVal e As System.Windows.Controls.ScrollChangedEventArgs)
        ' Snaps the sender back to the data list's offsets whenever it scrolls on its own, so only
        ' lstColumnData can move it.
        Dim oViewer1 As ScrollViewer = CType(CType(VisualTreeHelper.GetChild(lstColumnData, 0), Border).Child, ScrollViewer)
        Dim oViewer2 As ScrollViewer = CType(sender, ScrollViewer)

        If e.VerticalChange <> 0 Then
            oViewer2.ScrollToVerticalOffset(oViewer1.VerticalOffset)
        End If

        If e.HorizontalChange <> 0 Then
            oViewer2.ScrollToHorizontalOffset(oViewer1.HorizontalOffset)
        End If
    End Sub

    Private Sub gridItem_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)

        ' Tag holds the row index, and selecting it in both lists highlights the same row on both
        ' sides.
        Dim index As Integer = sender.Tag
        lstGroups.SelectedIndex = index
        lstColumnData.SelectedIndex = index
        lstColumnData.Focus()
    End Sub

    Private Sub gridItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        lstColumnData.Focus()
    End Sub

    Private Sub sliderMain_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim index As Integer = sender.Tag
        Dim value As Double = sender.Value

        gBlnUpdatingChildren = True

        ' The group is analyzed before its children are updated, and the flag stays set across
        ' both calls.
        DataSource.AnalyzeGroup(index, value)
        DataSource.UpdateChildValues(index, value)

        gBlnUpdatingChildren = False

    End Sub

    Private Sub sliderChild_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        If gBlnUpdatingChildren = False Then
            Dim index As Integer = sender.Tag
            ' The group index comes from Tag and the column index from AttachedTag.
            Dim childIndex As Integer = AttachedTag.GetObjectTag(sender)
            Dim value As Double = sender.Value

            DataSource.AnalyzeGroupColumn(index, childIndex, value)
        End If

    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnReset.Click
        DataSource.ResetValues()
    End Sub

    Private Sub btnMinimize_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        RaiseEvent MinimizeClick()
    End Sub

    Private Sub Group_EnterValue(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim menuitem As MenuItem
        menuitem = CType(sender, MenuItem)

        Dim menu As ContextMenu
        menu = CType(menuitem.Parent, ContextMenu)

        Dim g As Grid

        g = CType(menu.PlacementTarget, Grid)

        Dim s As Slider
        ' Expects the context menu to be opened on a Grid whose second child is the slider, and
        ' setting Value to 0 raises that slider's ValueChanged only when the value was not already
        ' 0.
        s = CType(g.Children(1), Slider)

        If s IsNot Nothing Then
            s.Value = 0
        End If

    End Sub

End Class
