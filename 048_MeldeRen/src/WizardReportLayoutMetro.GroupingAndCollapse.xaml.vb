' Drives the grouping selections and panel layout of the report layout wizard. The grouping
' methods walk the data list box's generated item containers to reach each item's template toggle
' button, set its checked state and then run ClickToggleButton on it, tidy the column host, and
' ask the grouping centre to refresh. ToggleCollapsed restyles and resizes every docked panel in a
' host between a compact layout and a full layout. LoadGroupMarkers fills the shared
' gLstGroupMarkers and gLstGroupMarkersIndex lists from data column names, and ApplyGroupingColour
' reads them, so it depends on LoadGroupMarkers having run first. OpenSelectionPanel fades in the
' selection grid, and its animation handler then shows the list that matches the requested
' selection type.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports Blacklight.Wpf.Controls

Partial Public Class WizardReportLayoutMetro
    Inherits UserControl

#Region "Drag Panel Code"

    ''' <summary>
    ''' Use this method to deselect all Rows, Filters and Columns
    ''' </summary>
    Private Sub GroupingDeselectAll()
        ' The wait cursor set through Mouse.SetCursor stays until the arrow is restored at the end
        ' of the loop.
        Mouse.SetCursor(Cursors.Wait)

        ' ContainerFromItem returns Nothing for items whose container has not been generated, so
        ' only items that have a generated container are visited and the rest are left unchanged.
        For Each itmThis In GetListBox("").Items
            Dim lbItem As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(itmThis)
            If Not IsNothing(lbItem) Then
                'Get the datatemplate of the ListItem (this will contain our TbThis control)
                Dim dtThis As DataTemplate = lbItem.ContentTemplate

                'Get the Content presenter (actual content rendering of the ListItem, needed to utilize FindName in the next step)
                Dim cpThis As ContentPresenter = CType(VisualTreeHelper.GetChild(lbItem, 0), Border).Child

                ' FindName must be given the presenter the template was applied to, because
                ' "tbThis" exists only inside the namescope of that template instance.
                Dim tb = CType(dtThis.FindName("tbThis", cpThis), ToggleButton)
                ' The checked state is changed before ClickToggleButton is called, so the click
                ' logic runs with the button already unchecked, just as after a user click.
                If tb.IsChecked Then
                    tb.IsChecked = False
                    ClickToggleButton(tb, "")
                End If
            End If
        Next

        Mouse.SetCursor(Cursors.Arrow)
    End Sub

    ''' <summary>
    ''' Only items that IsGroupItem matches against Content are changed, and only when their state
    ''' differs from Checked, so ClickToggleButton runs once for each real change.
    ''' </summary>
    Private Sub GroupingGroupSelect(Content As String, Checked As Boolean)
        Mouse.SetCursor(Cursors.Wait)

        For Each itmThis In GetListBox("").Items
            Dim lbItem As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(itmThis)
            If Not IsNothing(lbItem) Then
                'Get the datatemplate of the ListItem (this will contain our TbThis control)
                Dim dtThis As DataTemplate = lbItem.ContentTemplate

                'Get the Content presenter (actual content rendering of the ListItem, needed to utilize FindName in the next step)
                Dim cpThis As ContentPresenter = CType(VisualTreeHelper.GetChild(lbItem, 0), Border).Child

                Dim tb = CType(dtThis.FindName("tbThis", cpThis), ToggleButton)

                'Is Group Marker
                Dim tbContent As String = tb.Content
                ' The second content value is read from the ToggleButtonExtra attached property
                ' and passed to IsGroupItem along with the visible content.
                Dim tbContentTwo As String = ToggleButtonExtra.GetContentTwo(tb)
                If IsGroupItem(Content, tbContent, tbContentTwo, "") Then
                    If Checked Then
                        If Not tb.IsChecked Then
                            tb.IsChecked = True
                            ClickToggleButton(tb, "")
                        End If
                    Else
                        If tb.IsChecked Then
                            tb.IsChecked = False
                            ClickToggleButton(tb, "")
                        End If
                    End If
                End If
            End If
        Next

        'If there are more than only one column there will be checks after de-selecting, so remove the group columns
        Dim boolNoCols As Boolean = False
        ' boolNoCols becomes True as soon as one panel without the spacer name is found. For
        ' example, a host holding only two spacer panels leaves it False, and the host is cleared
        ' below, while a single data panel keeps the host as it is.
        For Each ddThis As dragPanel In ddcHost.Children
            If Not ddThis.Name.Contains("ddPanelSp___Spacer") Then
                boolNoCols = True
                Exit For
            End If
        Next

        If Not boolNoCols Then btnClearAllMeasureColumns_Click(Me, New RoutedEventArgs)

        ' borderGrouping can hold other content, so the refresh runs only when its child is a
        ' GroupingCenterMetro.
        If Not borderGrouping.Child Is Nothing AndAlso TypeOf borderGrouping.Child Is GroupingCenterMetro Then
            Dim GroupingCenter = CType(borderGrouping.Child, GroupingCenterMetro)
            GroupingCenter.RefreshSelections(lstDataItems)
        End If

        Mouse.SetCursor(Cursors.Arrow)
    End Sub

    ''' <summary>
    ''' Group IDs are handled in ascending order from 1 to 12, so the panels added by
    ''' ClickToggleButton come out grouped by ID rather than in list order.
    ''' </summary>
    Private Sub GroupingMultiGroupSelect(Content As List(Of String), Checked As Boolean)
        Mouse.SetCursor(Cursors.Wait)

        For iCntGroupIDs As Integer = 1 To 12
            For Each Item In Content
                For Each itmThis In GetListBox("").Items
                    ' GetToggleButton returns Nothing for items with no generated container or no
                    ' applied template, and those items are skipped.
                    Dim tb = GetToggleButton(itmThis, "")
                    If Not IsNothing(tb) Then
                        'Is Group Marker
                        Dim tbContent As String = tb.Content
                        Dim tbContentTwo As String = ToggleButtonExtra.GetContentTwo(tb)
                        Dim tbGroupID As String = ""
                        ' The group ID is read back from tbGroupID after IsGroupItem returns true,
                        ' and it must convert to an integer for the comparison with the current
                        ' pass.
                        If IsGroupItem(Item, tbContent, tbContentTwo, tbGroupID) Then
                            If CInt(tbGroupID) = iCntGroupIDs Then
                                If Checked Then
                                    If Not tb.IsChecked Then
                                        tb.IsChecked = True
                                        ClickToggleButton(tb, "")
                                    End If
                                Else
                                    If tb.IsChecked Then
                                        tb.IsChecked = False
                                        ClickToggleButton(tb, "")
                                    End If
                                End If
                                ' This leaves only the item loop, so for each content string at
                                ' most one button is changed in each group ID pass.
                                Exit For
                            End If
                        End If
                    End If
                Next
            Next

            ' When checking, one spacer panel is appended after each ID pass, which adds twelve
            ' spacers in all and separates the groups in ddcHost.
            If Checked Then
                AddSpacerPanelNew(ddcHost, "DataColumn", GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
            End If
        Next

        'If there are more than only one column there will be checks after de-selecting, so remove the group columns
        Dim boolNoCols As Boolean = False
        For Each ddThis As dragPanel In ddcHost.Children
            If Not ddThis.Name.Contains("ddPanelSp___Spacer") Then
                boolNoCols = True
                Exit For
            End If
        Next

        If Not boolNoCols Then btnClearAllMeasureColumns_Click(Me, New RoutedEventArgs)

        If Not borderGrouping.Child Is Nothing AndAlso TypeOf borderGrouping.Child Is GroupingCenterMetro Then
            Dim GroupingCenter = CType(borderGrouping.Child, GroupingCenterMetro)
            GroupingCenter.RefreshSelections(lstDataItems)
        End If

        Mouse.SetCursor(Cursors.Arrow)
    End Sub

    ''' <summary>
    ''' Unlike the inline lookup in GroupingDeselectAll, this checks that the container has visual
    ''' children first, so it returns Nothing rather than failing when the template is not yet
    ''' applied.
    ''' </summary>
    Private Function GetToggleButton(source As Object, Optional Tag As String = "") As ToggleButton
        Dim tbThis As ToggleButton = Nothing
        'Get the container for the ListItem
        Dim lbItem As ListBoxItem = GetListBox(Tag).ItemContainerGenerator.ContainerFromItem(source)
        If Not IsNothing(lbItem) Then
            'Get the datatemplate of the ListItem (this will contain our TbThis control)
            Dim dtThis As DataTemplate = lbItem.ContentTemplate

            If VisualTreeHelper.GetChildrenCount(lbItem) > 0 Then

                'Get the Content presenter (actual content rendering of the ListItem, needed to utilize FindName in the next step)
                Dim cpThis As ContentPresenter = CType(VisualTreeHelper.GetChild(lbItem, 0), Border).Child

                tbThis = CType(dtThis.FindName("tbThis", cpThis), ToggleButton)
            End If
        End If

        Return tbThis
    End Function

    ''' <summary>
    ''' Performs the same lookup as the overload above, but against a list box the caller supplies
    ''' instead of one resolved through GetListBox.
    ''' </summary>
    Private Function GetToggleButton(source As Object, ByRef ListBox As ListBox) As ToggleButton
        Dim tbThis As ToggleButton = Nothing
        'Get the container for the ListItem
        Dim lbItem As ListBoxItem = ListBox.ItemContainerGenerator.ContainerFromItem(source)
        If Not IsNothing(lbItem) Then
            'Get the datatemplate of the ListItem (this will contain our TbThis control)
            Dim dtThis As DataTemplate = lbItem.ContentTemplate

            If VisualTreeHelper.GetChildrenCount(lbItem) > 0 Then

                'Get the Content presenter (actual content rendering of the ListItem, needed to utilize FindName in the next step)
                Dim cpThis As ContentPresenter = CType(VisualTreeHelper.GetChild(lbItem, 0), Border).Child

                tbThis = CType(dtThis.FindName("tbThis", cpThis), ToggleButton)
            End If
        End If

        Return tbThis
    End Function

    Private Sub btnToggleCollapsed_Click(sender As Object, e As RoutedEventArgs) Handles btnToggleCollapsed.Click

    End Sub

    Private Sub btnToggleCollapsedText_Click(sender As Object, e As RoutedEventArgs) Handles btnToggleCollapsedText.Click

    End Sub

    Private Sub btnToggleCollapsedRows_Click(sender As Object, e As RoutedEventArgs) Handles btnToggleCollapsedRows.Click

    End Sub

    Private Sub ResetToggles()

    End Sub

    ''' <summary>
    ''' Switch the control between 'Collapsed (True) and 'Expanded,Collapsed' (False)
    ''' </summary>
    ''' <param name="Host"></param>
    ''' <param name="switch"></param>
    Private Sub ToggleCollapsed(ByRef Host As DragDockPanelHostCustom, [switch] As Boolean, Optional Vertical As Boolean = False)
        ' The host's Tag records the state, "X" for collapsed and empty for expanded, so it can be
        ' read without measuring panel sizes.
        Host.Tag = IIf([switch], "X", "")

        For Each ddThis As DragDockPanel In Host.Children
            ' Spacers are recognised by a name substring, and they get spacer styles whatever
            ' their Tag holds.
            Dim boolIsSpacer As Boolean = ddThis.Name.Contains("ddPanelSp___Spacer")
            If [switch] Then

                ' Every panel in a collapsed host gets the same size, and the orientation alone
                ' decides between the row dimensions and the column dimensions.
                If Vertical Then
                    ddThis.Width = dblCollapsedRowPanelWidth
                    ddThis.Height = dblCollapsedRowPanelHeight
                Else
                    ddThis.Width = dblCollapsedColumnPanelWidth
                    ddThis.Height = dblCollapsedColumnPanelHeight
                End If

                If boolIsSpacer Then
                    If Vertical Then
                        ddThis.Style = Me.Resources("DragDockPanelStyleColumnsCollapsedRowsSpacer")
                    Else
                        ddThis.Style = Me.Resources("DragDockPanelStyleColumnsCollapsedSpacer")
                    End If
                Else
                    ' A panel whose Tag matches none of these cases keeps its current style while
                    ' still taking the collapsed size and margin.
                    Select Case CStr(ddThis.Tag)
                        Case "DataColumn", "LeftColumn"
                            ddThis.Style = Me.Resources("DragDockPanelStyleColumnsCollapsed")
                        Case "CalcColumn"
                            ddThis.Style = Me.Resources("DragDockPanelStyleColumnsCollapsedCustom")
                        Case "RowGroup"
                            ddThis.Style = Me.Resources("DragDockPanelStyleColumnsCollapsedRows")
                        Case "RowGroupCustom"
                            ddThis.Style = Me.Resources("DragDockPanelStyleColumnsCollapsedCustomRows")
                    End Select
                End If

                ddThis.Margin = thkCollapsedPanelMargin
            Else
                ' Expanding first resets every panel to the column height, then row groups
                ' override both width and height. A panel with any other Tag keeps its collapsed
                ' width.
                ddThis.Height = dblColumnPanelHeight

                Select Case CStr(ddThis.Tag)
                    Case "DataColumn", "CalcColumn"
                        ddThis.Width = dblColumnPanelWidth
                    Case "LeftColumn"
                        ddThis.Width = dblLeftColumnPanelWidth
                    Case "RowGroup", "RowGroupCustom"
                        ddThis.Width = dblRowPanelWidth
                        ddThis.Height = dblRowPanelHeight
                End Select

                If boolIsSpacer Then
                    ddThis.Style = Me.Resources("DragDockPanelStyleSpacerTile")
                Else
                    Select Case CStr(ddThis.Tag)
                        Case "DataColumn", "RowGroup", "LeftColumn"
                            ddThis.Style = Me.Resources("DragDockPanelStyleColumns")
                        Case "CalcColumn", "RowGroupCustom"
                            ddThis.Style = Me.Resources("DragDockPanelStyleCalcColumns")
                    End Select
                End If

                ' Only row and column panels get their expanded margin back, and LeftColumn and
                ' untagged panels keep the collapsed margin.
                Select Case CStr(ddThis.Tag)
                    Case "RowGroup", "RowGroupCustom"
                        ddThis.Margin = thkRowPanelMargin
                    Case "DataColumn", "CalcColumn"
                        ddThis.Margin = thkColumnPanelMargin
                End Select
            End If
        Next

        ' The host is scaled by fixed factors, dividing to collapse and multiplying to expand. For
        ' example, a width of 560 collapses to 200 and returns to 560, but two calls with the same
        ' switch value compound the change. An unset (NaN) size stays NaN.
        If Vertical Then
            If [switch] Then
                Host.Height = Host.Height / 2.4
            Else
                Host.Height = Host.Height * 2.4
            End If
        Else
            If [switch] Then
                Host.Width = Host.Width / 2.8
            Else
                Host.Width = Host.Width * 2.8
            End If
        End If

        ' UpdateLayout forces measure and arrange to run at once, so the new sizes are applied
        ' before the method returns.
        Host.UpdateLayout()
    End Sub

    Private Sub btnToggleCollapsedAll_Click(sender As Object, e As RoutedEventArgs) Handles btnToggleCollapsedAll.Click

    End Sub

    ''' <summary>
    ''' The Algorithm that searches for and find any group markers (Group Markers)
    ''' </summary>
    Private Sub LoadGroupMarkers()
        ' Both lists are rebuilt on every call, so markers from an earlier data source do not
        ' carry over.
        gLstGroupMarkers = New List(Of String)
        gLstGroupMarkersIndex = New List(Of Integer)

        'First scan for group items in all of the data columns (Grand Total if Group Total is missing)
        For Each cDataColumn In DataSource.DataColumns


            'Grand Totals means no group markers are in play and everything is grouped together
            'We want to avoid the grand total columns
            Dim strLastCharacterCheck As String = cDataColumn.Name
            ' Names shorter than two characters cannot end in "12". A name ending in
            ' "12" loses those two characters, so "Sales12" gives the marker "Sales".
            If strLastCharacterCheck.EndsWith("12", System.StringComparison.Ordinal) Then
                Dim strThePreMarker As String = strLastCharacterCheck.Substring(0, strLastCharacterCheck.Length - 2)
                gLstGroupMarkers.Add(strThePreMarker)
            Else
                ' Replace removes every occurrence of "_12_", so "Region_12_Total" gives the
                ' marker "RegionTotal".
                If strLastCharacterCheck.Contains("_12_") Then
                    Dim strThePreMarker As String = strLastCharacterCheck.Replace("_12_", "")
                    gLstGroupMarkers.Add(strThePreMarker)
                End If
            End If
        Next

        ' The index list runs parallel to the markers and holds their positions, so three markers
        ' give 0, 1 and 2.
        For i As Integer = 0 To gLstGroupMarkers.Count - 1
            gLstGroupMarkersIndex.Add(i)
        Next
    End Sub

    ''' <summary>
    ''' Picks the first marker whose removal from TBContent, together with all underscores, leaves a
    ''' number, and colours the panel by that marker's position. With the markers ["Sales"],
    ''' "Sales_3" becomes "3", which is numeric, so index 0 gives the style
    ''' "DragDockPanelStyleColumnsCollapsedGreen".
    ''' </summary>
    Private Sub ApplyGroupingColour(TBContent As String, ByRef DDPanel As DragDockPanel)
        Dim strStyle As String = "DragDockPanelStyleColumnsCollapsed"
        Dim strColour As String = ""

        For i As Integer = 0 To gLstGroupMarkers.Count - 1
            Dim strClause1 As String = gLstGroupMarkers(i)

            Dim tbContentsReplace As String = TBContent.Replace(strClause1, "").Replace("_", "")
            ' IsNumeric is False for an empty remainder, so content that equals a marker exactly
            ' gets no colour from it.
            If IsNumeric(tbContentsReplace) Then
                Select Case gLstGroupMarkersIndex(i)
                    Case 0
                        strColour = "Green"
                    Case 1
                        strColour = "Yellow"
                    Case 2
                        strColour = "Red"
                    Case 3
                        strColour = "Purple"
                    Case 4
                        strColour = "Turq"
                    Case 5
                        strColour = "Orange"
                    Case 6
                        strColour = ""
                End Select

                ' Position 6 and above, or content that matches no marker, leaves strColour empty,
                ' and the plain collapsed style is used.
                If strColour = "" Then Exit For
                Exit For
            End If
        Next

        ' The resource key is the base style name followed by the colour name.
        DDPanel.Style = Me.Resources(strStyle & strColour)
    End Sub

#End Region

#Region "Clear row and column buttons"

    ''' <summary>
    ''' Besides handling the button click, this is also called directly by the grouping methods,
    ''' with Me and a new RoutedEventArgs, to empty the column host.
    ''' </summary>
    Private Sub btnClearAllMeasureColumns_Click(sender As Object, e As RoutedEventArgs) Handles btnClearAllMeasureColumns.Click
        Me.Cursor = Cursors.Wait
        ddcHost.ClearChildren()
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub btnClearAllRowsColumns_Click(sender As Object, e As RoutedEventArgs) Handles btnClearAllRowsColumns.Click
        Me.Cursor = Cursors.Wait
        ' Clears only the row host, and ddcHost is left as it is.
        ddcvHostRows.ClearChildren()
        Me.Cursor = Cursors.Arrow
    End Sub

#End Region

#Region "Option Grid Selections"
    ''' <summary>
    ''' Row sets are refreshed from the active workbook before they are counted, so the empty check
    ''' reflects the workbook as it is now. Only the RowSets type is refused when the count is zero.
    ''' </summary>
    Private Sub OpenSelectionPanel(selectionType As gridSelect_SelectionTypes, ByRef PSetter As Object, Optional ByRef SetButton As Button = Nothing)
        Me.DataSource.RefreshRowSets(Globals.ThisAddIn.Application.ActiveWorkbook)
        Dim intCountRowSets As Short = Me.DataSource.RowSets.Count
        If selectionType = gridSelect_SelectionTypes.RowSets And intCountRowSets = 0 Then
            ShowMessage(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_NOROWSETS", "No RowSets listed. Please go to RowSets and add new row sets."), "")
            Exit Sub
        End If

        ' The blocker rectangle keeps PSetter and canvasTopButtons keeps SetButton in their Tags,
        ' so they remain available while the top buttons and row buttons are locked.
        gridSelect.IsHitTestVisible = True
        rectBlocker.Tag = PSetter
        rectBlocker.Visibility = Windows.Visibility.Visible
        borderHeading.Tag = "X"
        btnClearAllRowsColumns.IsHitTestVisible = False
        btnAddSpacerRows.IsHitTestVisible = False
        canvasTopButtons.Tag = SetButton
        canvasTopButtons.IsEnabled = False

        ' Fades the grid's opacity to 1 over 300 ms, and the matching list is shown only once the
        ' fade completes.
        Dim daOpacity As New System.Windows.Media.Animation.DoubleAnimation(1, TimeSpan.FromMilliseconds(300))
        AddHandler daOpacity.Completed, AddressOf daOpacity_Completed
        ' The selection type is stored in the grid's Tag before the animation starts, because the
        ' completion handler reads it from there.
        gridSelect.Tag = selectionType
        gridSelect.BeginAnimation(UIElement.OpacityProperty, daOpacity)
    End Sub

    Private Sub daOpacity_Completed(sender As Object, e As EventArgs)
        If CBool(gridSelect.Tag) AndAlso TypeOf gridSelect.Tag Is gridSelect_SelectionTypes Then
            ' Each selection type sets the heading text from resources, shows its own list and
            ' scrolls that list back to the top.
            Select Case CType(gridSelect.Tag, gridSelect_SelectionTypes)
                Case gridSelect_SelectionTypes.RowSets
                    txtSelectField1.Text = GetResValue("EVDAVIAWIZARD_SELECT_A_ROWSET", "Select a Row Set")
                    lstRowSetsSelect.Visibility = Windows.Visibility.Visible
                    GetScrollViewer(lstRowSetsSelect).ScrollToTop()
                Case gridSelect_SelectionTypes.GroupByFields
                    txtSelectField1.Text = GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUTMETRO_SELECT_GROUPBY_FIELD", "Select a Group By Field")
                    lstHorizontalGroupByItemsSelect.Visibility = Windows.Visibility.Visible
                    GetScrollViewer(lstHorizontalGroupByItemsSelect).ScrollToTop()
                Case gridSelect_SelectionTypes.OthersMaybeTheseAreColumns
                    txtSelectField1.Text = GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUT_SELECT_A_FIELD", "Select a field")
                    lstDataItemsSelect.Visibility = Windows.Visibility.Visible
                    GetScrollViewer(lstDataItemsSelect).ScrollToTop()
            End Select
        Else
            ' The general field list is shown whenever the Tag does not pass the check above.
            lstDataItemsSelect.Visibility = Windows.Visibility.Visible
            GetScrollViewer(lstDataItemsSelect).ScrollToTop()
        End If
        ' The Tag is cleared after use, so a completion without a new selection type falls back to
        ' the field list.
        gridSelect.Tag = Nothing
    End Sub

#End Region

End Class
