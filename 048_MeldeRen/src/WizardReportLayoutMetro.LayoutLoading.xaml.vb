' Loads a saved or new report layout into the wizard's column, left-column and row pickers and the
' grouping fields. InitMenuChild queues the engine initialisation on the dispatcher at
' ApplicationIdle and then, for an existing report, queues the measure-column, left-column, row
' and extra-field loads. The column loads replay the stored layout: each matching list item's
' toggle button is checked and its list's click handler is run through ClickToggleButton. The
' completion handlers share gIntLoadCompleteCount and clear gBlnLoadingLayout once three loads
' have finished. Tag strings such as "DataColumn" or "RowGroup" are how the helpers pick a list or
' handler.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports MeldeRen.Evdavia.Engines
Imports Blacklight.Wpf.Controls
Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl
    Implements iMenuChild
    ''' <summary>
    ''' Picks the list box for a tag. With no tag it reads the attached Tag of the selected
    ''' tcRowColumns tab and IsCustomItemSelected: "Columns" gives lstDataItems or lstCustomItems,
    ''' "Rows" gives lstRowDataItems or lstRowCustomItems, and any other tab gives lstDataItemsText.
    ''' With a tag, "RowGroup" and "RowGroupCustom" map to the row lists, and an unrecognised tag
    ''' falls back to lstDataItems.
    ''' </summary>
    Private Function GetListBox(Optional Tag As String = "") As ListBox
        ' Desc:     This function will correctly identify and return the listbox.
        ' Parms:    Tag, String, "" = Columns Base Listbox
        '                        LeftColumn = LeftColumns Base Listbox
        '                        DataColumn = Columns Listbox
        '                        CalcColumn = Columns Custom Listbox
        If Tag = "" Then
            Dim scurrentTag As String
            ' This reads the attached Tag property of the tab, not its Header, so the XAML tag
            ' values must be exactly "Columns" or "Rows".
            scurrentTag = AttachedProperties.GetTag(tcRowColumns.SelectedItem)
            If scurrentTag = "Columns" Then
                If IsCustomItemSelected = False Then
                    Return Me.lstDataItems
                Else
                    Return lstCustomItems
                End If
            ElseIf scurrentTag = "Rows" Then
                If IsCustomItemSelected = False Then
                    Return Me.lstRowDataItems
                Else
                    Return lstRowCustomItems
                End If
            Else
                Return lstDataItemsText
            End If
        Else
            Select Case Tag
                Case "LeftColumn"
                    Return Me.lstDataItemsText
                Case "DataColumn"
                    Return lstDataItems
                Case "CalcColumn"
                    Return lstCustomItems
                Case "RowGroup"
                    Return lstRowDataItems
                Case "RowGroupCustom"
                    Return lstRowCustomItems
                Case Else
                    Return lstDataItems
            End Select
        End If
    End Function
    Private Function GetDDPHost(Optional Tag As String = "") As DragDockPanelHostCustom
        ' Desc:     This function will correctly identify and return the DDP Host.
        ' Parms:    Tag, String, "" = Columns Base Listbox
        '                        LeftColumn = LeftColumns Base Listbox
        '                        DataColumn = Columns Listbox
        '                        CalcColumn = Columns Custom Listbox
        If Tag = "" Then
            Dim item As TabItem = tcRowColumns.SelectedItem
            If item.Header = "Columns" Then
                Return Nothing
            ElseIf item.Header = "Rows" Then
                Return Nothing
            End If
        Else
            Select Case Tag
                Case "LeftColumn"
                    Return Nothing
                Case "DataColumn"
                    Return Nothing
                Case "CalcColumn"
                    Return Nothing
                Case "RowGroup"
                    Return Nothing
                Case "RowGroupCustom"
                    Return Nothing
                Case Else
            End Select
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the group flag to the tag string that GetListBox and ClickToggleButton understand: True
    ''' gives "RowGroup" and False gives "DataColumn".
    ''' </summary>
    Private Function GetTag(ByVal Group As Boolean) As String
        If Group = True Then
            Return "RowGroup"
        Else
            Return "DataColumn"
        End If
    End Function
    ''' <summary>
    ''' Returns the stored row-panel width when Group is True and the column-panel width otherwise.
    ''' </summary>
    Private Function GetWidth(ByVal Group As Boolean) As Double
        If Group = True Then
            Return dblRowPanelWidth
        Else
            Return dblColumnPanelWidth
        End If
    End Function
    ''' <summary>
    ''' Returns the stored row-panel height when Group is True and the column-panel height
    ''' otherwise.
    ''' </summary>
    Private Function GetHeight(ByVal Group As Boolean) As Double
        If Group = True Then
            Return dblRowPanelHeight
        Else
            Return dblColumnPanelHeight
        End If
    End Function
    ''' <summary>
    ''' Runs the click handler that matches the tag, with a new RoutedEventArgs, so its side effects
    ''' happen as if the user had clicked. The no-tag case uses the same tab and
    ''' IsCustomItemSelected rules as GetListBox. Unlike GetListBox, an unrecognised explicit tag
    ''' runs no handler at all.
    ''' </summary>
    Private Sub ClickToggleButton(ByRef tbTemp As ToggleButton, Optional Tag As String = "")
        ' Desc:     Clicks the correct toggle button based on selection.

        If Tag = "" Then
            Dim scurrentTag As String
            scurrentTag = AttachedProperties.GetTag(Me.tcRowColumns.SelectedItem)
            If scurrentTag = "Columns" Then
                If IsCustomItemSelected = False Then
                    ' Click the toggle symbol for this item to update attached properties.
                    Me.ToggleButton_Click(tbTemp, New RoutedEventArgs)
                Else
                    Me.CustomToggleButton_Click(tbTemp, New RoutedEventArgs)
                End If
            ElseIf scurrentTag = "Rows" Then
                If IsCustomItemSelected = False Then
                    Me.RowToggleButton_Click(tbTemp, New RoutedEventArgs)
                Else
                    Me.RowCustomToggleButton_Click(tbTemp, New RoutedEventArgs)
                End If
            Else
                Me.ToggleButtonTC_Click(tbTemp, New RoutedEventArgs)
            End If
        Else
            Select Case Tag
                Case "LeftColumn"
                    Me.ToggleButtonTC_Click(tbTemp, New RoutedEventArgs)
                Case "DataColumn"
                    Me.ToggleButton_Click(tbTemp, New RoutedEventArgs)
                Case "CalcColumn"
                    Me.CustomToggleButton_Click(tbTemp, New RoutedEventArgs)
                Case "RowGroup"
                    Me.RowToggleButton_Click(tbTemp, New RoutedEventArgs)
                Case "RowGroupCustom"
                    Me.RowCustomToggleButton_Click(tbTemp, New RoutedEventArgs)
                Case Else
            End Select
        End If
    End Sub
    Private Sub ResizePanel(Optional Tag As String = "")
        If Tag = "" Then
            Dim item As TabItem = tcRowColumns.SelectedItem
            If item.Header = "Columns" Then
            End If
        Else
            Select Case Tag
                Case "LeftColumn"
                Case "DataColumn"
                Case "CalcColumn"
                Case "RowGroup"
                Case "RowGroupCustom"
                Case Else
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Restyles every non-spacer panel in Host whose Tag is "DataColumn", "LeftColumn" or
    ''' "RowGroup". Host.Tag becomes "X" when switch is True and "" otherwise. When switch is on,
    ''' Tag is appended to the resource key; for example, Tag "A" yields
    ''' "DragDockPanelStyleColumnsCollapsedA" or "DragDockPanelStyleColumnsCollapsedRowsA".
    ''' </summary>
    Private Sub SwitchSkins(ByRef Host As DragDockPanelHostCustom, ByVal switch As Boolean, ByVal Tag As String, Optional Vertical As Boolean = False)
        Host.Tag = IIf(switch, "X", "")
        For Each panel As DragDockPanel In Host.Children
            ' Spacer panels are recognised only by this substring in their Name, and their style
            ' is never changed here.
            Dim blnNameContains As Boolean = panel.Name.Contains("ddPanelSp___Spacer")
            If switch Then
                If blnNameContains = False Then
                    ' CStr turns a Nothing tag into "", so untagged panels go to Case Else and
                    ' keep their style, as do "CalcColumn" and "RowGroupCustom" panels.
                    Select Case CStr(panel.Tag)
                        Case "DataColumn", "LeftColumn"
                            panel.Style = Me.Resources("DragDockPanelStyleColumnsCollapsed" & Tag)
                        Case "RowGroup"
                            panel.Style = Me.Resources("DragDockPanelStyleColumnsCollapsedRows" & Tag)
                        Case Else
                            Continue For
                    End Select
                End If
            Else
                If blnNameContains = False Then
                    Select Case CStr(panel.Tag)
                        Case "DataColumn", "LeftColumn"
                            panel.Style = Me.Resources("DragDockPanelStyleColumnsCollapsed")
                        Case "RowGroup"
                            panel.Style = Me.Resources("DragDockPanelStyleColumnsCollapsedRows")
                        Case Else
                            Continue For
                    End Select
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Does a linear search of Host's children and returns the first panel with exactly this Name,
    ''' or Nothing if none matches.
    ''' </summary>
    Private Function GetPanel(ByRef Host As DragDockPanelHostCustom, ByVal Name As String) As DragDockPanel
        Dim ddpPanel As DragDockPanel = Nothing
        For Each dockPanel As DragDockPanel In Host.Children
            If dockPanel.Name = Name Then
                ddpPanel = dockPanel
                Exit For
            End If
        Next
        Return ddpPanel
    End Function
    Private Sub borderColumns_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles borderColumns.PreviewMouseMove
    End Sub
    Private Sub borderLeftColumns_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles borderLeftColumns.PreviewMouseMove
    End Sub
    Private Sub borderRows_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles borderRows.PreviewMouseMove

    End Sub
    ''' <summary>
    ''' Entry point when the wizard page is shown. The wait cursor and gBlnLoading stay set until
    ''' the row load finishes; for a new report they are reset here because nothing is replayed.
    ''' </summary>
    Private Sub InitMenuChild() Implements iMenuChild.InitMenuChild
        Me.Cursor = Cursors.Wait
        gBlnLoading = True
        Dim blnNewReport As Boolean = gBlnNewReport
        Dim FillData As New TheDelegate(AddressOf InitDataSourceDispatcher)
        ' BeginInvoke returns at once. Items of equal priority run in the order they were queued,
        ' so the engine initialisation runs before the layout loads queued below.
        Me.Dispatcher.BeginInvoke(FillData, System.Windows.Threading.DispatcherPriority.ApplicationIdle)
        If gBlnNewReport Then
            Me.Cursor = Cursors.Arrow
            gBlnLoading = False
            gBlnLoadingLayout = False
        Else
            ' Start loading .  When all are completed then turn gBlnLoadingLayout to false.
            gBlnLoadingLayout = True
            ' The counter is reset before any load is queued, so the three completion handlers
            ' count from zero for this report.
            gIntLoadCompleteCount = 0
            FillData = New TheDelegate(AddressOf LoadMeasureColumnsDispatcher)
            ' LoadExtraFields is queued last but has no completion handler, so it does not count
            ' toward the three needed to clear gBlnLoadingLayout.
            Me.Dispatcher.BeginInvoke(FillData, System.Windows.Threading.DispatcherPriority.ApplicationIdle)
            FillData = New TheDelegate(AddressOf LoadLeftColumnsDispatcher)
            Me.Dispatcher.BeginInvoke(FillData, System.Windows.Threading.DispatcherPriority.ApplicationIdle)
            FillData = New TheDelegate(AddressOf LoadRowsDispatcher)
            Me.Dispatcher.BeginInvoke(FillData, System.Windows.Threading.DispatcherPriority.ApplicationIdle)
            FillData = New TheDelegate(AddressOf LoadExtraFields)
            Me.Dispatcher.BeginInvoke(FillData, System.Windows.Threading.DispatcherPriority.ApplicationIdle)
        End If
        ' The handlers are attached synchronously, before any of the queued loads have run.
        AddHandler DataSource.LayoutSaved, AddressOf DataSource_LayoutSaved
        AddHandler DataSource.LayoutSaveError, AddressOf DataSource_LayoutSaveError
        Me.rectColorRight.Fill = Brushes.Black
        Me.rectColorLeft.Fill = Brushes.Black
        RaiseEvent BringFormToFront()
    End Sub
#Region "Loading"
    ''' <summary>
    ''' Opens the report file in the engine, then loads the group markers. Errors are reported only
    ''' while the main wizard window exists; otherwise they are swallowed.
    ''' </summary>
    Private Sub InitDataSourceDispatcher()
        Try
            DataSource.InitEngine(gStrReportFilename, gBlnNewReport)
            LoadGroupMarkers()
        Catch ex As Exception
            If Globals.ThisAddIn.mainWizardMetro IsNot Nothing Then
                AppErrorHandler(ex.Message, "InitDataSource")
            End If
        End Try
    End Sub
    ' Handling of the measure columns loading
    Private Sub LoadMeasureColumnsDispatcher()
        LoadMeasureColumns()
        Dim FillData As New TheDelegate(AddressOf LoadMeasureColumnsComplete)
        ' Background outranks ApplicationIdle in the dispatcher, so this completion runs before
        ' the other loads that are still queued at ApplicationIdle.
        ddcHost.Dispatcher.BeginInvoke(FillData, System.Windows.Threading.DispatcherPriority.Background)
    End Sub
    Private Sub LoadMeasureColumnsComplete()
        ' The measure, left-column and row completions each add one here. The third one to finish
        ' clears gBlnLoadingLayout, whichever order they run in.
        gIntLoadCompleteCount += 1
        If gIntLoadCompleteCount >= 3 Then
            gBlnLoadingLayout = False
        End If
    End Sub
    ' Handling of the left columns loading
    Private Sub LoadLeftColumnsDispatcher()
        LoadLeftColumns()
        Dim FillData As New TheDelegate(AddressOf LoadLeftColumnsComplete)
        ' SystemIdle is the lowest dispatcher priority, so this completion waits until the
        ' ApplicationIdle loads and any higher-priority work have drained.
        ddcHostLeft.Dispatcher.BeginInvoke(FillData, System.Windows.Threading.DispatcherPriority.SystemIdle)
    End Sub
    Private Sub LoadLeftColumnsComplete()
        gIntLoadCompleteCount += 1
        If gIntLoadCompleteCount >= 3 Then
            gBlnLoadingLayout = False
        End If
    End Sub
    ' Handling of the rows loading
    Private Sub LoadRowsDispatcher()
        LoadRows()
    End Sub
    ''' <summary>
    ''' Removes the row loading icon, restores the cursor and clears gBlnLoading, then counts as one
    ''' of the three completions.
    ''' </summary>
    Private Sub LoadRowsComplete()
        loadIconRows.Visibility = Windows.Visibility.Collapsed
        gridRowsGroup.Children.Remove(loadIconRows)
        Me.Cursor = Cursors.Arrow
        gBlnLoading = False
        gIntLoadCompleteCount += 1
        If gIntLoadCompleteCount >= 3 Then
            gBlnLoadingLayout = False
        End If
        ' RowGroupingField1 is filled by LoadExtraFields. When its row set no longer exists, the
        ' fourth tab (index 3) is selected and the user is told that the set will be removed.
        If Not DoesRowSetExist(RowGroupingField1) Then
            Me.tcRowColumns.SelectedIndex = 3
            ShowMessage(GetResValue("EVDAVIAWIZARD_ROWSETMISSING", "The currently selected Row Set not longer exists and will be removed."), "RowSetMissing")
        End If
    End Sub
    ' Handling of the loading of extra fields
    Private Sub LoadExtraFields()
        ' Copies the page, segment, filter, row-grouping and reporting-tree settings from
        ' DataSource into this control's fields, then renders each setting. An empty value shows
        ' "(none)" as both text and tooltip. A set value shows a trimmed display text with the
        ' full text as tooltip, and its select button becomes "Clear" with Tag "X".
        Try
            Dim strNone As String = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")

            PageField = DataSource.PageField
            SegmentField = DataSource.SegmentField
            Filter = (DataSource.FilterField)
            RowGroupingField1 = (DataSource.RowGroupingField1)
            RowGroupingField2 = (DataSource.RowGroupingField2)
            RowGroupingField3 = (DataSource.RowGroupingField3)
            PageFieldDisplay = DataSource.PageFieldDisplay
            SegmentFieldDisplay = (DataSource.SegmentFieldDisplay)
            RowGroupingField1Display = (DataSource.RowGroupingField1Display)
            RowGroupingField2Display = (DataSource.RowGroupingField2Display)
            RowGroupingField3Display = (DataSource.RowGroupingField3Display)
            ReportingTreeField = (DataSource.ReportingTreeField)

            ' if invalid reporting tree.
            If DataSource.InvalidReportingTree Then
                ' The flag is reset after the message so that a later load does not show it again.
                ShowMessage(DataSource.ReportingTreeMissingMsg, "")
                ' Set it to false so another msg box is not shown again.
                DataSource.InvalidReportingTree = False
            End If
            ' Set Page Field
            If String.IsNullOrEmpty(PageField) Then
                ' Desc:     Page Field is empty.
                Me.tbPageFieldDesc.Text = strNone
                Me.tbPageFieldDesc.ToolTip = strNone
            Else
                ' There is already a page field set. It will now be displayed on the system.
                Me.tbPageFieldDesc.Text = TrimLongGroupingName(PageFieldDisplay)
                Me.tbPageFieldDesc.ToolTip = PageFieldDisplay
                Me.btnSelectPageField.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                Me.btnSelectPageField.Tag = "X"
            End If
            ' Set Segment Field
            If String.IsNullOrEmpty(SegmentField) Then
                ' Desc:     Segment Field is empty.
                Me.tbGroupColumnsDesc.Text = strNone
                Me.tbGroupColumnsDesc.ToolTip = strNone
            Else
                ' There is already a segment field set. It will now be displayed on the system.
                Me.tbGroupColumnsDesc.Text = TrimLongGroupingName(SegmentFieldDisplay)
                Me.tbGroupColumnsDesc.ToolTip = SegmentFieldDisplay
                Me.btnSelectColumnGroup.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                Me.btnSelectColumnGroup.Tag = "X"
            End If
            ' Set Data Filter.
            If String.IsNullOrEmpty(Filter) Then
                ' Desc:     Data Filter is empty.
                Me.tbDataFilterDesc.Text = strNone
                Me.tbDataFilterDesc.ToolTip = strNone
            Else
                ' There is already a Data Filter set. It will now be displayed on the system.
                Me.tbDataFilterDesc.Text = TrimLongGroupingName(Filter)
                Me.tbDataFilterDesc.ToolTip = Filter
                Me.btnSelectDataFilter.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                Me.btnSelectDataFilter.Tag = "X"
            End If
            ' Set Row 1
            If String.IsNullOrEmpty(RowGroupingField1) Then
                ' Desc:     Row Group 1 is empty.
                Me.tbRowGroup1Desc.Text = strNone
                Me.tbRowGroup1Desc.ToolTip = strNone
            Else
                ' There is already a Row Group 1 setup. It will now be displayed on the system.
                Me.tbRowGroup1Desc.Text = TrimLongGroupingName(RowGroupingField1Display)
                Me.tbRowGroup1Desc.ToolTip = RowGroupingField1Display
            End If
            ' Set Row 2
            If String.IsNullOrEmpty(RowGroupingField2) Then
                ' Desc:     Row Group 2 is empty.
                Me.tbRowGroup2Desc.Text = strNone
                Me.tbRowGroup2Desc.ToolTip = strNone
            Else
                ' There is already a Row Group 2 setup. It will now be displayed on the system.
                Me.tbRowGroup2Desc.Text = TrimLongGroupingName(RowGroupingField2Display)
                Me.tbRowGroup2Desc.ToolTip = RowGroupingField2Display
                Me.btnSelectR2.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                Me.btnSelectR2.Tag = "X"
            End If
            ' Set Row 3
            If String.IsNullOrEmpty(RowGroupingField3) Then
                ' Desc:     Row Group 3 is empty.
                Me.tbRowGroup3Desc.Text = strNone
                Me.tbRowGroup3Desc.ToolTip = strNone
            Else
                ' There is already a Row Group 3 setup. It will now be displayed on the system.
                Me.tbRowGroup3Desc.Text = TrimLongGroupingName(RowGroupingField3Display)
                Me.tbRowGroup3Desc.ToolTip = RowGroupingField3Display
                Me.btnSelectR3.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                Me.btnSelectR3.Tag = "X"
            End If
            ' Set Reporting Tree Field

            If String.IsNullOrEmpty(ReportingTreeField) Then
                ' Desc:     Reporting Tree Field is empty.
                Me.tbReportingTreeDesc.Text = strNone
                Me.tbReportingTreeDesc.ToolTip = strNone
            Else
                ' There is already a reporting tree set. It will now be displayed on the system.
                Me.tbReportingTreeDesc.Text = ReportingTreeField
                Me.tbReportingTreeDesc.ToolTip = ReportingTreeField
                Me.btnSelectReportingTree.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                Me.btnSelectReportingTree.Tag = "X"
            End If
        Catch ex As Exception
            If Globals.ThisAddIn.mainWizardMetro IsNot Nothing Then
                AppErrorHandler(ex.Message, "LoadExtraFields")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Renders a setter in its empty state: title and border are dimmed to 0.6 opacity and the
    ''' value reads "(none)".
    ''' </summary>
    Private Sub LoadBlankSetter(ByRef TextblockTitle As System.Windows.Controls.TextBlock, ByRef BorderField As System.Windows.Controls.Border, ByRef TextblockValue As System.Windows.Controls.TextBlock)
        ' Desc:     Page Field is empty.
        Dim strNone As String = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
        TextblockTitle.Opacity = 0.6
        BorderField.Opacity = 0.6
        TextblockValue.Text = strNone
        TextblockValue.ToolTip = strNone
    End Sub
    ''' <summary>
    ''' Renders a setter in its set state: full-opacity title, border at 0.9, trimmed text with the
    ''' full value as tooltip, and a "Clear" button tagged "X".
    ''' </summary>
    Private Sub LoadSetterValue(ByRef TextblockTitle As System.Windows.Controls.TextBlock, ByRef BorderField As System.Windows.Controls.Border, ByRef TextblockValue As System.Windows.Controls.TextBlock, ByRef ButtonSelect As System.Windows.Controls.Button, ByVal SetterValue As Object)
        ' There is already a page field set. It will now be displayed on the system.
        TextblockTitle.Opacity = 1.0
        BorderField.Opacity = 0.9
        TextblockValue.Text = TrimLongGroupingName(SetterValue)
        TextblockValue.ToolTip = SetterValue
        ButtonSelect.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
        ButtonSelect.Tag = "X"
    End Sub
    ' Rows Collapse 
    Private Sub RowsCollapse()

    End Sub
    ' Layout for measure columns has changed load the data
    Private Sub LoadMeasureColumns()
        ' Replays the saved measure-column layout onto ddcHost. It first switches to tab 2 and
        ' flips the inner column tabs 1 then 0, calling UpdateLayout after each, so both lists are
        ' laid out before GetToggleButton looks up their items. gBlnLoadingTabControl is True only
        ' while these selections are changed in code.
        Try
            gBlnLoadingTabControl = True
            If tcRowColumns.SelectedIndex <> 2 Then
                tcRowColumns.SelectedIndex = 2
                tcRowColumns.UpdateLayout()
            End If
            tcColumns.SelectedIndex = 1
            tcColumns.UpdateLayout()
            tcColumns.SelectedIndex = 0
            tcColumns.UpdateLayout()
            lstDataItems.UpdateLayout()
            lstCustomItems.UpdateLayout()
            ' The outer tab control is returned to the first tab once the lists have been laid
            ' out.
            tcRowColumns.SelectedIndex = 0
            gBlnLoadingTabControl = False

            ' clear children and sync the drag dock panel canvas to the report layout
            ddcHost.ClearChildren()
            Dim blnFound As Boolean = False
            ' loop through the columns in this group
            For Each colItem As ReportColumnSimple In DataSource.MeasureColumns
                ' try to find the columns on the worksheet.
                blnFound = False
                ' Spacers have no id.  If the type is spacer then just add a spacer.
                If colItem.Type = ReportColumnSimple.eReportColumnSimpleType.Spacer Then
                    ' A spacer is added directly, without matching any list item.
                    AddSpacerPanelNew(ddcHost, "DataColumn", GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
                Else
                    ' check the data columns list
                    For intCount As Integer = 0 To DataSource.DataColumns.Count - 1
                        ' when the column is found add the column
                        If DataSource.DataColumns(intCount).Name = colItem.Name Then
                            Dim tbTemp As ToggleButton = GetToggleButton(lstDataItems.Items(intCount), lstDataItems)
                            ' IsChecked is set before the handler runs because setting it in code
                            ' raises no Click, and the handler reads the checked state to add the
                            ' panel.
                            tbTemp.IsChecked = True
                            ClickToggleButton(tbTemp, "DataColumn")
                            blnFound = True
                            Exit For
                        End If
                    Next
                    ' check the custom columns list
                    If blnFound = False Then
                        For intCount As Integer = 0 To DataSource.CustomColumns.Count - 1
                            If DataSource.CustomColumns(intCount).Name = colItem.Name Then
                                Dim tbTemp As ToggleButton = GetToggleButton(lstCustomItems.Items(intCount), lstCustomItems)
                                tbTemp.IsChecked = True
                                ClickToggleButton(tbTemp, "CalcColumn")
                                blnFound = True
                                Exit For
                            End If
                        Next
                    End If
                End If

            Next
            ' Build group item radio buttons
            spGroupItems.Children.Clear()
            ' The "all" button (group type 1) starts checked, and one unchecked button is added
            ' for each category.
            spGroupItems.Children.Add(getGroupRadioButton(GetResValue("EVDAVIAWIZARD_GROUPITEMS_ALL", "all"), 1))
            For Each category As String In DataSource.Categories
                spGroupItems.Children.Add(getGroupRadioButton(category, 0))
            Next
        Catch ex As Exception
            If Globals.ThisAddIn.mainWizardMetro IsNot Nothing Then
                AppErrorHandler(ex.Message, "LoadMeasureColumns")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds a grouping radio button. groupType 1 is checked and tagged "all", 2 is tagged
    ''' "other", and any other value gets an empty tag. The Checked handler is attached after
    ''' IsChecked is set, so the initial check of the "all" button does not fire
    ''' rbColumnGrouping_Click.
    ''' </summary>
    Private Function getGroupRadioButton(value As String, groupType As Integer) As RadioButton
        Dim rb As New RadioButton
        rb.Content = value
        rb.Margin = New Thickness(2, 0, 2, 0)
        rb.FontSize = 13.333
        rb.VerticalAlignment = VerticalAlignment.Center
        rb.IsChecked = IIf(groupType = 1, True, False)
        If groupType = 1 Then
            rb.Tag = "all"
        ElseIf groupType = 2 Then
            rb.Tag = "other"
        Else
            rb.Tag = ""
        End If

        rb.Style = Me.Resources("GroupingRadioButtonStyle")
        AddHandler rb.Checked, AddressOf rbColumnGrouping_Click

        Return rb
    End Function
    ' Layout for left columns has changed load the data
    Private Sub LoadLeftColumns()
        ' Replays the saved left columns onto ddcHostLeft. If tab 1 is not selected, it visits
        ' tabs 1 and 2 with UpdateLayout and ends on tab 0. If tab 1 is already selected, no
        ' switching happens and the control stays on tab 1.
        Try
            gBlnLoadingTabControl = True
            If tcRowColumns.SelectedIndex <> 1 Then
                tcRowColumns.SelectedIndex = 1
                tcRowColumns.UpdateLayout()
                tcRowColumns.SelectedIndex = 2
                tcRowColumns.UpdateLayout()
                tcRowColumns.SelectedIndex = 0
            End If
            gBlnLoadingTabControl = False
            lstDataItemsText.UpdateLayout()

            ' clear children and sync the drag dock panel canvas to the report layout
            ddcHostLeft.ClearChildren()
            ' loop through the columns in this group
            For Each colItem As ReportColumnSimple In DataSource.LeftColumns
                ' Matching relies on DataSource.TextColumns and lstDataItemsText.Items sharing the
                ' same order. A saved column with no match is skipped.
                For intCount As Integer = 0 To DataSource.TextColumns.Count - 1
                    ' when the column is found add the column
                    If DataSource.TextColumns(intCount).Name = colItem.Name Then
                        Dim tbTemp As ToggleButton = GetToggleButton(lstDataItemsText.Items(intCount), lstDataItemsText)
                        tbTemp.IsChecked = True
                        ' The explicit "LeftColumn" tag routes to ToggleButtonTC_Click no matter
                        ' which tab is showing.
                        ClickToggleButton(tbTemp, "LeftColumn")
                        Exit For
                    End If
                Next
            Next

        Catch ex As Exception
            If Globals.ThisAddIn.mainWizardMetro IsNot Nothing Then
                AppErrorHandler(ex.Message, "LoadLeftColumns")
            End If
        End Try
    End Sub
#End Region
End Class
