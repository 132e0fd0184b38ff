' Validates and saves the wizard's report layout, and runs the sliding grouping panels that tick
' period items in the field list. DoSaveLayout checks the user's choices, copies the columns and
' rows from the drag hosts and the grouping fields into DataSource, and then calls
' DataSource.SaveLayout once an Excel application can be acquired. The four grouping buttons use
' their Tag as an open flag ("X" open, "" closed), so opening one panel first closes any other.
' Each panel is built fresh on open and shown in borderGrouping. borderGrouping.Tag tells the
' animation-completed handler whether to keep that panel or remove it.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports Evdavia.XLBI.ReportColumn

Partial Public Class WizardReportLayoutMetro
    Inherits UserControl
    Implements iMenuChild


#Region "Members"

#End Region


    ''' <summary>
    ''' Returns True only if every check passes, no exception occurs, Excel is acquired and
    ''' DataSource.SaveLayout succeeds. Most failed checks only set blnRet, so several messages can
    ''' appear in one call. A missing mandatory layout option returns at once.
    ''' </summary>
    Private Function DoSaveLayout(Silent As Boolean) As Boolean
        Dim blnRet As Boolean = True
        Try
            Mouse.SetCursor(Cursors.Wait)
            ' The primary row grouping field is required only for a new report.
            If gBlnNewReport AndAlso String.IsNullOrEmpty(Me.RowGroupingField1) Then
                ShowMessage(GetResValue("ROW_GROUPING_FIELD_NOT_SET_WIZARDREPORTLAYOUT_DOSAVELAYOUT", "The primary Row Grouping Field has not been Set."), "OpenRowGrouping1")
                ' Each failing check resets the cursor itself, because the Excel block that also
                ' resets it is skipped when blnRet is False.
                Mouse.SetCursor(Cursors.Arrow)
                blnRet = False
            End If
            For Each item In Me.DataSource.LayoutOptions
                If item.IsMandatory AndAlso String.IsNullOrEmpty(item.DisplaySelectedValues) Then

                    Dim msg As String = GetResValue("EVDAVIAWIZARD_SPECIFYVALUELAYOUTOPTION", "You must specify a value for the layout option " & item.DisplayName & ".")

                    ShowMessage(String.Format(msg, item.DisplayName), "LayoutOptions")

                    ' Returning here skips the column, row and group-by checks below, so only this
                    ' message is shown.
                    Mouse.SetCursor(System.Windows.Input.Cursors.Arrow)
                    Return False
                End If
            Next
            If ddcHost.Children.Count = 0 Then
                ShowMessage(GetResValue("SELECT_COLUMN_FIELD_WIZARDREPORTLAYOUT_DOSAVELAYOUT", "You must select at least one Column field."), "ColumnsZero")
                Mouse.SetCursor(Cursors.Arrow)
                blnRet = False
            End If
            If ddcvHostRows.Children.Count = 0 Then
                ShowMessage(GetResValue("SELECT_ROW_FIELD_WIZARDREPORTLAYOUT_DOSAVELAYOUT", "You must select at least one Row field."), "RowsZero")
                Mouse.SetCursor(Cursors.Arrow)
                blnRet = False
            End If
            ' Only the result of this call decides the check; the message shows
            ' SegmentFieldDisplay in both placeholders.
            If HasGroupByHorizontalAndUsedViaParameterAndNoValuesSelected() Then
                ShowMessage(String.Format(GetResValue("SELECT_GROUPBY_VALUES_WIZARDREPORTLAYOUT_DOSAVELAYOUT", "You must select at least one value for {0} from Layout Options because you have selected {1} for Group By"), SegmentFieldDisplay, SegmentFieldDisplay), "NoGroupByValuesSelected")
                Mouse.SetCursor(Cursors.Arrow)
                blnRet = False
            End If
            ' DataSource is changed only when every check passed, so a rejected save leaves its
            ' lists as they were.
            If blnRet = True Then
                ' Each list is cleared and rebuilt in the order of the host's children, so that
                ' order becomes the saved column order.
                Me.DataSource.MeasureColumns.Clear()
                For Each vItem As dragPanel In Me.ddcHost.Children
                    ' A panel counts as a spacer when its Name contains the spacer marker. Spacers
                    ' are saved by their Text, and field panels by their RawData.
                    If vItem.Name.Contains("ddPanelSp___Spacer") Then
                        Me.DataSource.MeasureColumns.Add(GetSimpleRC(vItem.Text, ReportColumnType.Spacer))
                    Else
                        Me.DataSource.MeasureColumns.Add(GetSimpleRC(vItem.RawData, ReportColumnType.Normal))
                    End If
                Next
                Me.DataSource.LeftColumns.Clear()
                For Each vItem As dragPanel In Me.ddcHostLeft.Children
                    If vItem.Name.Contains("ddPanelSp___Spacer") Then
                        Me.DataSource.LeftColumns.Add(GetSimpleRC(vItem.Text, ReportColumnType.Spacer))
                    Else
                        Me.DataSource.LeftColumns.Add(GetSimpleRC(vItem.RawData, ReportColumnType.Normal))
                    End If
                Next
                Me.DataSource.Rows.Clear()
                ' Row panels are dragPanelHoriz instances, unlike the dragPanel column panels, so
                ' a different type of child here would fail the cast and reach the Catch.
                For Each vItem As dragPanelHoriz In Me.ddcvHostRows.Children
                    If vItem.Name.Contains("ddPanelSp___Spacer") Then
                        Me.DataSource.Rows.Add(GetSimpleRC(vItem.Text, ReportColumnType.Spacer))
                    Else
                        Me.DataSource.Rows.Add(GetSimpleRC(vItem.RawData, ReportColumnType.Normal))
                    End If
                Next
                Me.DataSource.PageField = Me.PageField
                Me.DataSource.SegmentField = Me.SegmentField
                Me.DataSource.FilterField = Me.Filter
                Me.DataSource.RowGroupingField2 = Me.RowGroupingField2
                Me.DataSource.RowGroupingField3 = Me.RowGroupingField3
                Me.DataSource.PageFieldDisplay = Me.PageFieldDisplay
                Me.DataSource.SegmentFieldDisplay = Me.SegmentFieldDisplay
                Me.DataSource.RowGroupingField2Display = Me.RowGroupingField2Display
                Me.DataSource.RowGroupingField3Display = Me.RowGroupingField3Display
                Me.DataSource.ReportingTreeField = Me.ReportingTreeField
                ' The global report filename is used only when DataSource has none yet and the
                ' global one is not empty, so an existing filename is never overwritten.
                If String.IsNullOrEmpty(Me.DataSource.GetReportDefinitionFilename()) AndAlso Not String.IsNullOrEmpty(gStrReportFilename) Then Me.DataSource.SetReportDefinitionFilename(gStrReportFilename)
            End If
        Catch ex As Exception
            ' Any exception during checking or copying is reported, and the Excel save is skipped.
            AppErrorHandler(ex.Message, "DoSaveLayout1")
            blnRet = False
        End Try
        If blnRet = True Then
            ' The Excel object is not passed to SaveLayout. The save goes ahead only when the
            ' application can be obtained for the add-in's workbook.
            Dim oExcelApplication As Object = Nothing
            Try
                Try
                    oExcelApplication = GetExcelApplication(Globals.ThisAddIn.WorkbookName)
                Catch ex As Exception
                    ' On failure, oExcelApplication stays Nothing, so the Else branch below sets
                    ' the result to False.
                    MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("ERROR_ACQUIRING_EXCEL1_MODCOMMON_EXECUTEREPORT", "Error Acquiring Excel"))
                End Try
                If oExcelApplication IsNot Nothing Then
                    If Me.DataSource.SaveLayout(Silent) = False Then blnRet = False
                    oExcelApplication = Nothing
                Else
                    blnRet = False
                End If
                Mouse.SetCursor(Cursors.Arrow)
            Catch ex As Exception
                AppErrorHandler(ex.Message, "DoSaveLayout2")
                blnRet = False
            Finally
                ' The reference is dropped, and then a full collection and finalizer run are
                ' forced, so the Excel object is let go before the method returns.
                oExcelApplication = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.WaitForFullGCComplete()
            End Try
        End If
        Return blnRet
    End Function
    ''' <summary>
    ''' Maps ReportColumnType to the simple column type: Normal stays Normal, and any other value
    ''' becomes Spacer. IIf evaluates both branches and returns Object, so CType converts it back.
    ''' </summary>
    Private Function GetSimpleRC(Name As String, Type As ReportColumnType) As ReportColumnSimple
        Return New ReportColumnSimple(Name, CType(IIf(Type = ReportColumnType.Normal, ReportColumnSimple.eReportColumnSimpleType.Normal, ReportColumnSimple.eReportColumnSimpleType.Spacer), ReportColumnSimple.eReportColumnSimpleType))
    End Function

    ''' <summary>
    ''' Reloads the measure columns, then the left columns, then the rows.
    ''' </summary>
    Private Sub btnLoad_Click(sender As Object, e As RoutedEventArgs)
        Me.LoadMeasureColumns()
        Me.LoadLeftColumns()
        Me.LoadRows()

    End Sub

    ''' <summary>
    ''' The context menu's PlacementTarget is the toggle button it was opened on. Underscores in its
    ''' content become spaces before the sign is toggled; for example, "Net_Sales" is passed as "Net
    ''' Sales".
    ''' </summary>
    Private Sub tbThis_ContextMenu_SwitchSign_Click(sender As Object, e As RoutedEventArgs)
        Dim thisTB As ToggleButton = CType(CType(sender, MenuItem).Parent, ContextMenu).PlacementTarget
        Dim strContent As String = thisTB.Content
        strContent = strContent.Replace("_", " ")
        Me.DataSource.ToggleGroupSetSign(strContent)
    End Sub

    Private Sub tbThis_ContextMenu_AddTextColumn_Click(sender As Object, e As RoutedEventArgs)
        Dim thisTB As ToggleButton = CType(CType(sender, MenuItem).Parent, ContextMenu).PlacementTarget
        ' A button that is already checked is ignored, so the same field is not added twice.
        ' Otherwise it is marked checked and a panel for it is added to the left column host.
        If Not thisTB.IsChecked Then
            thisTB.IsChecked = True
            AddPanelNew(ddcHostLeft, "LeftColumn", thisTB)
        End If
    End Sub
#Region "IMenuChild Implementation"

#Region "Member Functions"

#End Region

#End Region

    ''' <summary>
    ''' Marking the preview event handled stops the right-button press from being processed further
    ''' down the list and its items.
    ''' </summary>
    Private Sub lstDataItems_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs) Handles lstDataItems.PreviewMouseRightButtonDown
        e.Handled = True
    End Sub
    Private Sub lstCustomItems_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
    End Sub

    Private Sub lstRowDataItems_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
    End Sub
    Private Sub lstRowCustomItems_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' An empty Tag means this panel is closed. Before opening, any other open grouping or quarters
    ''' panel is closed. A second click on an open button closes its panel.
    ''' </summary>
    Private Sub btnGrouping_Click(sender As Object, e As RoutedEventArgs) Handles btnGrouping.Click
        If btnGrouping.Tag = "" Then
            ' CloseBorderGrouping resets both grouping buttons, and CloseBorderGroupingQ resets
            ' both quarter buttons, so one close call covers a pair.
            If btnGroupingCustom.Tag <> "" Then CloseBorderGrouping()
            If btnQuarters.Tag <> "" Then CloseBorderGroupingQ()
            If btnQuartersCustom.Tag <> "" Then CloseBorderGroupingQ()
            OpenBorderGrouping(False)
        Else
            CloseBorderGrouping()
        End If
    End Sub
    Private Sub btnGroupingCustom_Click(sender As Object, e As RoutedEventArgs) Handles btnGroupingCustom.Click
        If btnGroupingCustom.Tag = "" Then
            If btnGrouping.Tag <> "" Then CloseBorderGrouping()
            If btnQuarters.Tag <> "" Then CloseBorderGroupingQ()
            If btnQuartersCustom.Tag <> "" Then CloseBorderGroupingQ()
            OpenBorderGrouping(True)
        Else
            CloseBorderGrouping()
        End If
    End Sub

    Private Sub btnQuarters_Click(sender As Object, e As RoutedEventArgs) Handles btnQuarters.Click
        If btnQuarters.Tag = "" Then
            If btnGrouping.Tag <> "" Then CloseBorderGrouping()
            If btnGroupingCustom.Tag <> "" Then CloseBorderGrouping()
            If btnQuartersCustom.Tag <> "" Then CloseBorderGroupingQ()
            OpenBorderGroupingQ(False)
        Else
            CloseBorderGroupingQ()
        End If
    End Sub

    Private Sub btnQuartersCustom_Click(sender As Object, e As RoutedEventArgs) Handles btnQuartersCustom.Click
        If btnQuartersCustom.Tag = "" Then
            If btnGrouping.Tag <> "" Then CloseBorderGrouping()
            If btnGroupingCustom.Tag <> "" Then CloseBorderGrouping()
            If btnQuarters.Tag <> "" Then CloseBorderGroupingQ()
            OpenBorderGroupingQ(True)
        Else
            CloseBorderGroupingQ()
        End If
    End Sub

    ''' <summary>
    ''' The Custom flag picks which button is marked open and is passed on to the animation. The
    ''' blocker rectangle is shown only for grouping panels, not for quarter panels.
    ''' </summary>
    Private Sub OpenBorderGrouping(Custom As Boolean)
        If Custom = True Then
            btnGroupingCustom.Tag = "X"
            btnGroupingCustom.IsChecked = True
        Else
            btnGrouping.Tag = "X"
            btnGrouping.IsChecked = True
        End If
        rectBlockerMessage.Visibility = System.Windows.Visibility.Visible
        AnimateBorderGrouping(True, Custom)
    End Sub
    ''' <summary>
    ''' Hides the blocker, starts the shrink animation and clears both grouping buttons' checked
    ''' state and Tag, whichever of them was open.
    ''' </summary>
    Private Sub CloseBorderGrouping()
        rectBlockerMessage.Visibility = System.Windows.Visibility.Collapsed
        AnimateBorderGrouping(False)
        btnGrouping.IsChecked = False
        btnGrouping.Tag = ""
        btnGroupingCustom.IsChecked = False
        btnGroupingCustom.Tag = ""
    End Sub
    Private Sub OpenBorderGroupingQ(Custom As Boolean)
        If Custom = True Then
            btnQuartersCustom.Tag = "X"
            btnQuartersCustom.IsChecked = True
        Else
            btnQuarters.Tag = "X"
            btnQuarters.IsChecked = True
        End If
        AnimateBorderGroupingQ(True, Custom)
    End Sub
    ''' <summary>
    ''' Unlike CloseBorderGrouping, this leaves the blocker rectangle as it is.
    ''' </summary>
    Private Sub CloseBorderGroupingQ()
        AnimateBorderGroupingQ(False)

        btnQuarters.IsChecked = False
        btnQuarters.Tag = ""
        btnQuartersCustom.IsChecked = False
        btnQuartersCustom.Tag = ""
    End Sub
    ''' <summary>
    ''' Opening builds a new quarters panel and grows borderGrouping to that panel's Height over 0.3
    ''' seconds. Closing shrinks it to 0. Custom is accepted but not read here.
    ''' </summary>
    Private Sub AnimateBorderGroupingQ(ByVal Open As Boolean, Optional Custom As Boolean = False)
        Dim animation As System.Windows.Media.Animation.DoubleAnimation
        Dim MilliSeconds As Double = 0.3

        If Open Then

            Dim GroupingCenter As GroupingCenterQuarters = CreateGroupingControlQ()

            Dim tempTop As Double = borderGrouping.GetValue(Canvas.TopProperty)

            animation = New System.Windows.Media.Animation.DoubleAnimation(GroupingCenter.Height, TimeSpan.FromSeconds(MilliSeconds))

            ' A non-Nothing Tag (the border's Canvas.Top) marks the border as open. The completed
            ' handler reads it to decide whether to keep the child.
            borderGrouping.Tag = tempTop
        Else
            animation = New System.Windows.Media.Animation.DoubleAnimation(0, TimeSpan.FromSeconds(MilliSeconds))

            ' Nothing marks a close, so the completed handler removes the panel once the shrink
            ' ends. If the border is reopened before then, Tag is set again and the new panel is
            ' kept.
            borderGrouping.Tag = Nothing
        End If

        AddHandler animation.Completed, AddressOf BorderGroupingAnimated
        ' Starting a new animation on Height replaces any one still running, so quick open and
        ' close clicks end at the last target.
        borderGrouping.BeginAnimation(FrameworkElement.HeightProperty, animation)

    End Sub

    Private Sub AnimateBorderGrouping(ByVal Open As Boolean, Optional Custom As Boolean = False)
        Dim animation As System.Windows.Media.Animation.DoubleAnimation
        Dim MilliSeconds As Double = 0.3

        If Open Then

            ' The panel is built and attached before the animation starts, because its Height is
            ' the target the border grows to.
            Dim GroupingCenter As GroupingCenterMetro = CreateGroupingControl()

            Dim tempTop As Double = borderGrouping.GetValue(Canvas.TopProperty)

            animation = New System.Windows.Media.Animation.DoubleAnimation(GroupingCenter.Height, TimeSpan.FromSeconds(MilliSeconds))

            borderGrouping.Tag = tempTop
        Else
            animation = New System.Windows.Media.Animation.DoubleAnimation(0, TimeSpan.FromSeconds(MilliSeconds))

            borderGrouping.Tag = Nothing
        End If

        AddHandler animation.Completed, AddressOf BorderGroupingAnimated
        borderGrouping.BeginAnimation(FrameworkElement.HeightProperty, animation)
    End Sub

    ''' <summary>
    ''' Builds a grouping panel over the current list box and connects its close, select, group and
    ''' period events to this control's handlers. It also installs it as the border's child. The
    ''' second argument is True only when that list box is the text item list.
    ''' </summary>
    Private Function CreateGroupingControl() As GroupingCenterMetro
        Dim Grouping As New GroupingCenterMetro
        Dim lb As ListBox
        lb = GetListBox("")
        Grouping.InitGroupingCenter(lb, lb.Name = "lstDataItemsText")
        AddHandler Grouping.CloseClick, AddressOf GroupingCloseClick
        AddHandler Grouping.SelectAll, AddressOf GroupingSelectAll
        AddHandler Grouping.DeselectAll, AddressOf GroupingDeselectAll
        AddHandler Grouping.GroupSelect, AddressOf GroupingGroupSelect
        AddHandler Grouping.MultiGroupSelect, AddressOf GroupingMultiGroupSelect
        AddHandler Grouping.QuarterSelect, AddressOf GroupingQuarterClick
        AddHandler Grouping.HalfSelect, AddressOf GroupingHalfClick

        borderGrouping.Child = Grouping

        ' Resets the border's scale to 1:1, so the new panel is shown at full size.
        borderGrouping.RenderTransform = New System.Windows.Media.ScaleTransform(1, 1)

        Return Grouping
    End Function

    ''' <summary>
    ''' The quarters panel connects only the close, quarter and half events. Its close routes to
    ''' CloseBorderGroupingQ, not CloseBorderGrouping.
    ''' </summary>
    Private Function CreateGroupingControlQ() As GroupingCenterQuarters
        Dim Grouping As New GroupingCenterQuarters
        Dim lb As ListBox
        lb = GetListBox("")
        Grouping.InitGroupingCenter(lb, lb.Name = "lstDataItemsText")
        AddHandler Grouping.CloseClick, AddressOf GroupingQCloseClick
        AddHandler Grouping.QuarterSelect, AddressOf GroupingQuarterClick
        AddHandler Grouping.HalfSelect, AddressOf GroupingHalfClick

        borderGrouping.Child = Grouping

        borderGrouping.RenderTransform = New System.Windows.Media.ScaleTransform(1, 1)

        Return Grouping
    End Function
    ''' <summary>
    ''' Builds the quarter's month list, then checks or unchecks every matching period button in the
    ''' list box. Quarter "1" gives First 1, Last 3 and Periods "01,02,03". Quarter "4" gives
    ''' "10,11,12".
    ''' </summary>
    Private Sub GroupingQuarterClick(Text As String, Quarter As String, Checked As Boolean)
        Mouse.SetCursor(System.Windows.Input.Cursors.Wait)
        Dim First As Integer = 0
        Dim Last As Integer = 0
        Dim Periods As String = ""
        Select Case Quarter
            Case "1"
                First = 1
            Case "2"
                First = 4
            Case "3"
                First = 7
            Case "4"
                First = 10
        End Select
        Last = First + 2
        For index = First To Last
            ' Numbers below 10 get a leading zero, so periods compare as two-digit text.
            Periods = Periods + IIf(index < 10, "0" & index, index & "")
            If index <> Last Then Periods = Periods & ","
        Next
        For Each Selected In GetListBox("").Items

            ' ContainerFromItem returns Nothing for items with no generated container, such as
            ' virtualized items. Those items are skipped.
            Dim Item As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(Selected)

            If Not IsNothing(Item) Then

                Dim myTemplate As DataTemplate = Item.ContentTemplate
                ' The item's first visual child is taken as a Border whose Child is the
                ' ContentPresenter. The template's "tbThis" toggle button is then looked up
                ' through that presenter.
                Dim ContentPresenter As ContentPresenter = DirectCast(VisualTreeHelper.GetChild(Item, 0), Border).Child

                Dim tb As System.Windows.Controls.Primitives.ToggleButton = CType(myTemplate.FindName("tbThis", ContentPresenter), System.Windows.Controls.Primitives.ToggleButton)
                Dim tbContent As String = CStr(tb.Content)
                Dim tbContent2 As String = ToggleButtonExtra.GetContentTwo(tb)

                Dim tbName As String = ""
                If IsGroupItem(Text, tbContent, tbContent2, tbName) Then
                    If DoesArrayContain(Periods, tbName) Then 'tbName is one of the periods of the quarter
                        If Checked Then
                            ' A button is changed only when its state differs from the requested
                            ' one. ClickToggleButton then runs the same handling as a user click
                            ' for that button.
                            If Not tb.IsChecked Then
                                tb.IsChecked = True
                                ClickToggleButton(tb, "")
                            End If
                        Else
                            If (tb.IsChecked) = True Then
                                tb.IsChecked = False
                                ClickToggleButton(tb, "")
                            End If
                        End If
                    End If
                End If
            End If

        Next
        ' Only the standard grouping panel has selections to refresh. When the quarters panel is
        ' the child, this step is skipped.
        If Not borderGrouping.Child Is Nothing Then
            If TypeOf borderGrouping.Child Is GroupingCenterMetro Then
                Dim GC As GroupingCenterMetro = borderGrouping.Child
                GC.RefreshSelections(lstDataItems)
            End If
        End If
        Mouse.SetCursor(System.Windows.Input.Cursors.Arrow)
    End Sub
    ''' <summary>
    ''' Splits the comma list and compares exactly. For example, "03" is found in "01,02,03", but
    ''' "3" is not.
    ''' </summary>
    Private Function DoesArrayContain(StringArray As String, value As String) As Boolean

        Dim workArray() As String
        workArray = StringArray.Split(",")

        For index As Integer = 0 To workArray.Length - 1
            If workArray(index) = value Then Return True
        Next

        Return False
    End Function
    ''' <summary>
    ''' Same as the quarter handler but over six months. Half "1" gives "01,02,03,04,05,06", and
    ''' Half "2" gives First 7, Last 12 and "07,08,09,10,11,12".
    ''' </summary>
    Private Sub GroupingHalfClick(Text As String, Half As String, Checked As Boolean)
        Mouse.SetCursor(System.Windows.Input.Cursors.Wait)
        Dim First As Integer = 0
        Dim Last As Integer = 0
        Dim Periods As String = ""
        Select Case Half
            Case "1"
                First = 1
            Case "2"
                First = 7
        End Select
        Last = First + 5
        For index = First To Last
            Periods = Periods + IIf(index < 10, "0" & index, index & "")
            If index <> Last Then Periods = Periods & ","
        Next
        For Each Selected In GetListBox("").Items

            Dim Item As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(Selected)

            If Not IsNothing(Item) Then

                Dim myTemplate As DataTemplate = Item.ContentTemplate
                Dim ContentPresenter As ContentPresenter = DirectCast(VisualTreeHelper.GetChild(Item, 0), Border).Child

                Dim tb As System.Windows.Controls.Primitives.ToggleButton = CType(myTemplate.FindName("tbThis", ContentPresenter), System.Windows.Controls.Primitives.ToggleButton)
                Dim tbContent As String = CStr(tb.Content)
                Dim tbContent2 As String = ToggleButtonExtra.GetContentTwo(tb)

                Dim tbName As String = ""
                If IsGroupItem(Text, tbContent, tbContent2, tbName) Then
                    If DoesArrayContain(Periods, tbName) Then 'tbName is one of the periods of the half
                        If Checked Then
                            If Not tb.IsChecked Then
                                tb.IsChecked = True
                                ClickToggleButton(tb, "")
                            End If
                        Else
                            If (tb.IsChecked) = True Then
                                tb.IsChecked = False
                                ClickToggleButton(tb, "")
                            End If
                        End If
                    End If
                End If
            End If

        Next
        If Not borderGrouping.Child Is Nothing Then
            If TypeOf borderGrouping.Child Is GroupingCenterMetro Then
                Dim GC As GroupingCenterMetro = borderGrouping.Child
                GC.RefreshSelections(lstDataItems)
            End If
        End If
        Mouse.SetCursor(System.Windows.Input.Cursors.Arrow)
    End Sub
    ''' <summary>
    ''' Runs when a border animation completes. The child is removed only after a close, shown by
    ''' Tag being Nothing, so an open animation keeps its panel.
    ''' </summary>
    Private Sub BorderGroupingAnimated(ByVal sender As Object, ByVal e As EventArgs)

        If IsNothing(borderGrouping.Tag) Then
            borderGrouping.Child = Nothing
        End If
    End Sub
    Private Sub GroupingCloseClick()
        CloseBorderGrouping()
    End Sub
    Private Sub BorderGroupingAnimatedQ(ByVal sender As Object, ByVal e As EventArgs)

        If IsNothing(borderGrouping.Tag) Then
            borderGrouping.Child = Nothing
        End If
    End Sub
    Private Sub GroupingQCloseClick()
        CloseBorderGroupingQ()
    End Sub
    ''' <summary>
    ''' Checks every period button that has a generated container and is not already checked,
    ''' running the click handling for each. Items with no container are not changed.
    ''' </summary>
    Private Sub GroupingSelectAll()
        Mouse.SetCursor(System.Windows.Input.Cursors.Wait)
        For Each Selected In GetListBox("").Items

            Dim Item As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(Selected)

            If Not IsNothing(Item) Then

                Dim myTemplate As DataTemplate = Item.ContentTemplate
                Dim ContentPresenter As ContentPresenter = DirectCast(VisualTreeHelper.GetChild(Item, 0), Border).Child

                Dim tb As System.Windows.Controls.Primitives.ToggleButton = CType(myTemplate.FindName("tbThis", ContentPresenter), System.Windows.Controls.Primitives.ToggleButton)

                If Not tb.IsChecked Then
                    tb.IsChecked = True
                    ClickToggleButton(tb, "")
                End If
            End If

        Next
        Mouse.SetCursor(System.Windows.Input.Cursors.Arrow)
    End Sub

End Class
