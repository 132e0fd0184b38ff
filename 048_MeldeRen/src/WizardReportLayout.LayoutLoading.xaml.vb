' Restores a saved report layout into the wizard's column, left-column and row panels, and fills
' in the page, segment, filter, row-grouping and reporting-tree fields. InitMenuChild queues the
' work on the dispatcher at ApplicationIdle: first engine initialisation, then, for an existing
' report, the measure-column, left-column, row and extra-field loaders. Each column loader selects
' its tab and forces layout, clears its panel host, then re-checks the list toggle button of every
' saved column and replays that button's click handler through ClickToggleButton. The three
' completion handlers each add one to gIntLoadCompleteCount, and the third one clears
' gBlnLoadingLayout. The helpers pick the list box or click handler from the selected tab's
' attached Tag and the context button whose Tag is "X".
Imports Blacklight.Wpf.Controls
Imports MeldeRen.Evdavia.Engines
Imports System.Windows.Media.Animation
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Ink
Imports System.Windows
Imports ValmeVex.Data
Imports System.Windows.Input
Imports MeldeRen.Evdavia.Publishing
Imports ValmeVex.ExcelFunctions
Imports ALXLBISDK
Partial Public Class WizardReportLayout
    Inherits UserControl
    Implements iMenuChild
#Region "General Section"

    ''' <summary>
    ''' Tags on the context buttons act as flags, with "X" marking the active one. When neither
    ''' grouping button is marked, the quarters pair decides; otherwise the grouping pair does. For
    ''' example, btnGrouping.Tag = "" and btnGroupingCustom.Tag = "X" gives GroupingCustom.
    ''' </summary>
    Private Function GetSelectedButton() As eContextButton
        If btnGrouping.Tag = "" And btnGroupingCustom.Tag = "" Then
            If btnQuarters.Tag = "X" Then
                GetSelectedButton = eContextButton.Quarters
            Else
                GetSelectedButton = eContextButton.QuartersCustom
            End If
        Else
            If btnGrouping.Tag = "X" Then
                GetSelectedButton = eContextButton.Grouping
            Else
                GetSelectedButton = eContextButton.GroupingCustom
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns False only for the two non-custom buttons, Quarters and Grouping, so any other enum
    ''' value counts as custom.
    ''' </summary>
    Private Function IsCustomItemSelected() As Boolean
        Dim selectedbutton As eContextButton
        selectedbutton = GetSelectedButton()
        Select Case selectedbutton
            Case eContextButton.Quarters, eContextButton.Grouping
                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' With no Tag, the list comes from the selected tab's attached Tag. "Columns" and "Rows" pick
    ''' their standard or custom list by IsCustomItemSelected, and any other tab gets
    ''' lstDataItemsText. With a Tag, the list comes from the same names ClickToggleButton uses, and
    ''' an unknown Tag falls back to lstDataItems.
    ''' </summary>
    Private Function GetListBox(Optional ByVal Tag As String = "") As ListBox
        If Tag = "" Then
            Dim currentTag As String
            currentTag = CStr(AttachedProperties.GetTag(DirectCast(tcRowColumns.SelectedItem, TabItem)))
            If currentTag = "Columns" Then
                If Not IsCustomItemSelected() Then
                    GetListBox = lstDataItems
                Else
                    GetListBox = lstCustomItems
                End If
            Else
                If currentTag = "Rows" Then
                    If Not IsCustomItemSelected() Then
                        GetListBox = lstRowDataItems
                    Else
                        GetListBox = lstRowCustomItems
                    End If
                Else
                    GetListBox = lstDataItemsText
                End If
            End If
        Else
            Select Case Tag
                Case "LeftColumn"
                    GetListBox = lstDataItemsText
                Case "DataColumn"
                    GetListBox = lstDataItems
                Case "CalcColumn"
                    GetListBox = lstCustomItems
                Case "RowGroup"
                    GetListBox = lstRowDataItems
                Case "RowGroupCustom"
                    GetListBox = lstRowCustomItems
                Case Else
                    GetListBox = lstDataItems
            End Select
        End If
    End Function

    Private Function GetDDPHost(Optional ByVal Tag As String = "") As DragDockPanelHostCustom
        If Tag = "" Then
            Dim currentTI As TabItem
            currentTI = DirectCast(tcRowColumns.SelectedItem, TabItem)
            If currentTI.Header = "Columns" Then
                GetDDPHost = Nothing
            Else
                If currentTI.Header = "Rows" Then
                    GetDDPHost = Nothing
                End If
            End If
        Else
            Select Case Tag
                Case "LeftColumn"
                    GetDDPHost = Nothing
                Case "DataColumn"
                    GetDDPHost = Nothing
                Case "CalcColumn"
                    GetDDPHost = Nothing
                Case "RowGroup"
                    GetDDPHost = Nothing
                Case "RowGroupCustom"
                    GetDDPHost = Nothing
            End Select
        End If
    End Function

    ''' <summary>
    ''' Maps the group flag to the panel tag used by ClickToggleButton and GetListBox: True gives
    ''' "RowGroup" (row panels), False gives "DataColumn".
    ''' </summary>
    Private Function GetTag(ByVal Group As Boolean) As String
        If Group Then
            GetTag = "RowGroup"
        Else
            GetTag = "DataColumn"
        End If
    End Function

    ''' <summary>
    ''' Uses the same group flag as GetTag, so a row panel gets the row width and a column panel
    ''' gets the column width.
    ''' </summary>
    Private Function GetWidth(ByVal Group As Boolean) As Double
        If Group Then
            GetWidth = dblRowPanelWidth
        Else
            GetWidth = dblColumnPanelWidth
        End If
    End Function

    ''' <summary>
    ''' Pairs with GetWidth: True gives the row panel height, False gives the column panel height.
    ''' </summary>
    Private Function GetHeight(ByVal Group As Boolean) As Double
        If Group Then
            GetHeight = dblRowPanelHeight
        Else
            GetHeight = dblColumnPanelHeight
        End If
    End Function

    ''' <summary>
    ''' Replays a toggle button's click by calling the matching handler directly with a fresh
    ''' RoutedEventArgs, so restoring a layout runs the same code as a user click. It routes the
    ''' same way as GetListBox: with no Tag it uses the selected tab plus IsCustomItemSelected; with
    ''' a Tag, "LeftColumn" goes to ToggleButtonTC_Click, "DataColumn" to ToggleButton_Click,
    ''' "CalcColumn" to CustomToggleButton_Click and the two row tags to the row handlers. Unlike
    ''' GetListBox, an unknown explicit Tag calls nothing.
    ''' </summary>
    Private Sub ClickToggleButton(ByRef tbTemp As ToggleButton, Optional ByVal Tag As String = "")
        If Tag = "" Then
            Dim mtag As String
            mtag = CStr(AttachedProperties.GetTag(DirectCast(tcRowColumns.SelectedItem, TabItem)))
            If mtag = "Columns" Then
                If Not IsCustomItemSelected() Then
                    ToggleButton_Click(tbTemp, New RoutedEventArgs())
                Else
                    CustomToggleButton_Click(tbTemp, New RoutedEventArgs())
                End If
            Else
                If mtag = "Rows" Then
                    If Not IsCustomItemSelected() Then
                        RowToggleButton_Click(tbTemp, New RoutedEventArgs())
                    Else
                        RowCustomToggleButton_Click(tbTemp, New RoutedEventArgs())
                    End If
                Else
                    ToggleButtonTC_Click(tbTemp, New RoutedEventArgs())
                End If
            End If
        Else
            Select Case Tag
                Case "LeftColumn"
                    ToggleButtonTC_Click(tbTemp, New RoutedEventArgs())
                Case "DataColumn"
                    ToggleButton_Click(tbTemp, New RoutedEventArgs())
                Case "CalcColumn"
                    CustomToggleButton_Click(tbTemp, New RoutedEventArgs())
                Case "RowGroup"
                    RowToggleButton_Click(tbTemp, New RoutedEventArgs())
                Case "RowGroupCustom"
                    RowCustomToggleButton_Click(tbTemp, New RoutedEventArgs())
            End Select
        End If
    End Sub

    Private Sub ResizePanel(Optional ByVal Tag As String = "")
        If Tag = "" Then
            Dim currentTI As TabItem
            currentTI = DirectCast(tcRowColumns.SelectedItem, TabItem)
            If currentTI.Header = "Columns" Then
            End If
        Else
            Select Case Tag
                Case "LeftColumn"
                Case "DataColumn"
                Case "CalcColumn"
                Case "RowGroup"
                Case "RowGroupCustom"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Host.Tag records the switch state as "X" or "". Each child is cast to DragDockPanel, so
    ''' every child of Host must be one. Spacer panels, found by the "ddPanelSp___Spacer" substring
    ''' in their name, keep their style. Only panels tagged DataColumn, LeftColumn or RowGroup are
    ''' restyled. When switching on, the Tag argument is appended to the resource key, so Tag "1"
    ''' selects "DragDockPanelStyleColumnsCollapsed1" for a data column.
    ''' </summary>
    Private Sub SwitchSkins(ByRef Host As DragDockPanelHostCustom, ByVal [switch] As Boolean, ByVal Tag As String, Optional ByVal Vertical As Boolean = False)
        Dim aPanel As DragDockPanel
        Host.Tag = IIf([switch], "X", "")
        For Each aPanel In Host.Children
            Dim mBlnSpacer As Boolean
            mBlnSpacer = aPanel.Name.Contains("ddPanelSp___Spacer")
            If [switch] Then
                If mBlnSpacer Then
                Else
                    Select Case CStr(aPanel.Tag)
                        Case "DataColumn", "LeftColumn"
                            aPanel.Style = DirectCast(Me.Resources.Item("DragDockPanelStyleColumnsCollapsed" & Tag), Style)
                        Case "RowGroup"
                            aPanel.Style = DirectCast(Me.Resources.Item("DragDockPanelStyleColumnsCollapsedRows" & Tag), Style)
                    End Select
                End If
            Else
                If mBlnSpacer Then
                Else
                    ' When switching off, DataColumn, LeftColumn and RowGroup panels are reset to
                    ' their base styles.
                    Select Case CStr(aPanel.Tag)
                        Case "DataColumn", "LeftColumn"
                            aPanel.Style = DirectCast(Me.Resources.Item("DragDockPanelStyleColumnsCollapsed"), Style)
                        Case "RowGroup"
                            aPanel.Style = DirectCast(Me.Resources.Item("DragDockPanelStyleColumnsCollapsedRows"), Style)
                    End Select
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the first child whose Name matches exactly, or Nothing when no child matches, so
    ''' callers must check the result.
    ''' </summary>
    Private Function GetPanel(ByRef Host As DragDockPanelHostCustom, ByVal Name As String) As DragDockPanel
        Dim aPanel As DragDockPanel
        Dim mDDP As DragDockPanel

        For Each aPanel In Host.Children
            If aPanel.Name = Name Then
                mDDP = aPanel
                Exit For
            End If
        Next
        GetPanel = mDDP
    End Function

#End Region 'End of General Section

    Private Sub borderColumns_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles borderColumns.PreviewMouseMove

    End Sub

    Private Sub borderLeftColumns_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles borderLeftColumns.PreviewMouseMove

    End Sub

    Private Sub borderRows_PreviewMouseMove(sender As Object, e As MouseEventArgs) Handles borderRows.PreviewMouseMove

    End Sub

#Region "Implement iMenuChild"
    ''' <summary>
    ''' Sets the wait cursor and gBlnLoading before queuing anything. Work items queued at the same
    ''' dispatcher priority run in queue order, so InitDataSourceDispatcher runs before the loaders
    ''' that read DataSource.
    ''' </summary>
    Private Sub iMenuChild_InitMenuChild() Implements iMenuChild.InitMenuChild
        Me.Cursor = Cursors.Wait

        gBlnLoading = True
        Dim blnNewReport As Boolean = gBlnNewReport

        Dim newDelegate As New TheDelegate(AddressOf InitDataSourceDispatcher)
        Me.Dispatcher.BeginInvoke(newDelegate, Threading.DispatcherPriority.ApplicationIdle)

        ' A new report has no saved layout to restore, so the cursor and both loading flags are
        ' reset at once, while engine initialisation still runs from the queue.
        If gBlnNewReport Then
            Me.Cursor = Cursors.Arrow
            gBlnLoading = False
            gBlnLoadingLayout = False
        Else
            ' The counter must be zero before the loaders are queued, because the measure-column,
            ' left-column and row completions each add one and the third one clears
            ' gBlnLoadingLayout. LoadExtraFields does not take part in the count.
            gBlnLoadingLayout = True
            gIntLoadCompleteCount = 0

            newDelegate = New TheDelegate(AddressOf LoadMeasureColumnsDispatcher)
            Me.Dispatcher.BeginInvoke(newDelegate, Threading.DispatcherPriority.ApplicationIdle)

            newDelegate = New TheDelegate(AddressOf LoadLeftColumnsDispatcher)
            Me.Dispatcher.BeginInvoke(newDelegate, Threading.DispatcherPriority.ApplicationIdle)

            newDelegate = New TheDelegate(AddressOf LoadRowsDispatcher)
            Me.Dispatcher.BeginInvoke(newDelegate, Threading.DispatcherPriority.ApplicationIdle)

            newDelegate = New TheDelegate(AddressOf LoadExtraFields)
            Me.Dispatcher.BeginInvoke(newDelegate, Threading.DispatcherPriority.ApplicationIdle)
        End If
        ' The save events are hooked on every call, for new and existing reports alike.
        AddHandler DataSource.LayoutSaved, AddressOf DataSource_LayoutSaved
        AddHandler DataSource.LayoutSaveError, AddressOf DataSource_LayoutSaveError

        RaiseEvent BringFormToFront()
    End Sub

    ''' <summary>
    ''' The engine is initialised from the global report file name and new-report flag, and group
    ''' markers are loaded after it. Any failure goes to AppErrorHandler only while the main wizard
    ''' exists; otherwise it is swallowed.
    ''' </summary>
    Private Sub InitDataSourceDispatcher()
        Try
            DataSource.InitEngine(gStrReportFilename, gBlnNewReport)
            Call LoadGroupMarkers()
        Catch ex As Exception
            If Not Globals.ThisAddIn.mainWizard Is Nothing Then
                AppErrorHandler(ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Else
                ' Just exit.
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The completion is queued at Background, which ranks above ApplicationIdle. It therefore runs
    ''' before the left-column, row and extra-field loaders that are still waiting.
    ''' </summary>
    Private Sub LoadMeasureColumnsDispatcher()
        LoadMeasureColumns()
        Dim newDelegate As New TheDelegate(AddressOf LoadMeasureColumnsComplete)
        ddcHost.Dispatcher.BeginInvoke(newDelegate, Threading.DispatcherPriority.Background)
    End Sub

    ''' <summary>
    ''' Completions can arrive in any order. Using &gt;= 3 rather than a fixed last caller means
    ''' whichever finishes third ends the layout-loading state.
    ''' </summary>
    Private Sub LoadMeasureColumnsComplete()
        gIntLoadCompleteCount += 1
        If gIntLoadCompleteCount >= 3 Then
            gBlnLoadingLayout = False
        End If
    End Sub

    ''' <summary>
    ''' The completion is queued at SystemIdle, the lowest priority, so it runs only after all other
    ''' pending dispatcher work, including the remaining ApplicationIdle loaders.
    ''' </summary>
    Private Sub LoadLeftColumnsDispatcher()
        LoadLeftColumns()
        Dim newDelegate As New TheDelegate(AddressOf LoadLeftColumnsComplete)
        ddcHostLeft.Dispatcher.BeginInvoke(newDelegate, Threading.DispatcherPriority.SystemIdle)
    End Sub

    Private Sub LoadLeftColumnsComplete()
        gIntLoadCompleteCount += 1
        If gIntLoadCompleteCount >= 3 Then
            gBlnLoadingLayout = False
        End If
    End Sub

    ''' <summary>
    ''' LoadRowsComplete is not queued from here. The row work continues in the LoadRowItem chain
    ''' that LoadRows starts.
    ''' </summary>
    Private Sub LoadRowsDispatcher()
        LoadRows()
    End Sub

    ''' <summary>
    ''' This completion also hides and removes the row loading icon, restores the arrow cursor and
    ''' clears gBlnLoading. For an existing report, the wait cursor set in InitMenuChild lasts until
    ''' the rows are done.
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
    End Sub

    ''' <summary>
    ''' Copies the stored field settings from DataSource into the form's properties, then shows each
    ''' one. An empty value shows the localized "(none)" text. A set value shows a trimmed display
    ''' name, puts the full name in the tooltip, and switches the field's select button to "Clear"
    ''' with Tag "X".
    ''' </summary>
    Private Sub LoadExtraFields()
        Try
            Dim strNone1 As String = modResource.GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")

            PageField = DataSource.PageField
            SegmentField = DataSource.SegmentField
            Filter = DataSource.FilterField
            RowGroupingField1 = DataSource.RowGroupingField1
            RowGroupingField2 = DataSource.RowGroupingField2
            RowGroupingField3 = DataSource.RowGroupingField3

            PageFieldDisplay = DataSource.PageFieldDisplay
            SegmentFieldDisplay = DataSource.SegmentFieldDisplay
            RowGroupingField1Display = DataSource.RowGroupingField1Display
            RowGroupingField2Display = DataSource.RowGroupingField2Display
            RowGroupingField3Display = DataSource.RowGroupingField3Display

            ReportingTreeField = DataSource.ReportingTreeField

            ' The missing-reporting-tree message is shown once, and the flag is reset so a later
            ' load does not repeat it.
            If DataSource.InvalidReportingTree Then
                ShowMessage(DataSource.ReportingTreeMissingMsg, "")
                DataSource.InvalidReportingTree = False
            End If

            If String.IsNullOrEmpty(PageField) Then
                tbPageFieldDesc.Text = strNone1
                tbPageFieldDesc.ToolTip = strNone1
            Else
                tbPageFieldDesc.Text = TrimLongGroupingName(PageFieldDisplay)
                tbPageFieldDesc.ToolTip = PageFieldDisplay

                btnSelectPageField.Content = modResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                btnSelectPageField.Tag = "X"
            End If

            If String.IsNullOrEmpty(SegmentField) Then
                tbGroupColumnsDesc.Text = strNone1
                tbGroupColumnsDesc.ToolTip = strNone1
            Else
                tbGroupColumnsDesc.Text = TrimLongGroupingName(SegmentFieldDisplay)
                tbGroupColumnsDesc.ToolTip = SegmentFieldDisplay

                btnSelectColumnGroup.Content = modResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                btnSelectColumnGroup.Tag = "X"
            End If

            ' The filter has no separate display value, so the raw filter text is both trimmed for
            ' display and used whole as the tooltip.
            If String.IsNullOrEmpty(Filter) Then
                tbDataFilterDesc.Text = strNone1
                tbDataFilterDesc.ToolTip = strNone1
            Else
                tbDataFilterDesc.Text = TrimLongGroupingName(Filter)
                tbDataFilterDesc.ToolTip = Filter

                btnSelectDataFilter.Content = modResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                btnSelectDataFilter.Tag = "X"
            End If

            ' Row grouping field 1 only updates its text and tooltip. Its select button is left
            ' unchanged, unlike fields 2 and 3.
            If String.IsNullOrEmpty(RowGroupingField1) Then
                tbRowGroup1Desc.Text = strNone1
                tbRowGroup1Desc.ToolTip = strNone1
            Else
                tbRowGroup1Desc.Text = TrimLongGroupingName(RowGroupingField1Display)
                tbRowGroup1Desc.ToolTip = RowGroupingField1Display
            End If

            If String.IsNullOrEmpty(RowGroupingField2) Then
                tbRowGroup2Desc.Text = strNone1
                tbRowGroup2Desc.ToolTip = strNone1
            Else
                tbRowGroup2Desc.Text = TrimLongGroupingName(RowGroupingField2Display)
                tbRowGroup2Desc.ToolTip = RowGroupingField2Display

                btnSelectR2.Content = modResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                btnSelectR2.Tag = "X"
            End If

            If String.IsNullOrEmpty(RowGroupingField3) Then
                tbRowGroup3Desc.Text = strNone1
                tbRowGroup3Desc.ToolTip = strNone1
            Else
                tbRowGroup3Desc.Text = TrimLongGroupingName(RowGroupingField3Display)
                tbRowGroup3Desc.ToolTip = RowGroupingField3Display

                btnSelectR3.Content = modResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                btnSelectR3.Tag = "X"
            End If

            ' The reporting tree name is shown untrimmed, unlike the other fields.
            If String.IsNullOrEmpty(ReportingTreeField) Then
                tbReportingTreeDesc.Text = strNone1
                tbReportingTreeDesc.ToolTip = strNone1
            Else
                tbReportingTreeDesc.Text = ReportingTreeField
                tbReportingTreeDesc.ToolTip = ReportingTreeField

                btnSelectReportingTree.Content = modResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                btnSelectReportingTree.Tag = "X"
            End If


        Catch ex As Exception
            If Not Globals.ThisAddIn.mainWizard Is Nothing Then
                AppErrorHandler(ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Else
                ' Just exit.
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Dims the title and field border to 0.6 opacity and shows the localized "(none)" text in both
    ''' the value and its tooltip.
    ''' </summary>
    Private Sub LoadBlankSetter(ByRef TextblockTitle As TextBlock, ByRef BorderField As Border, ByRef TextblockValue As TextBlock)
        Dim strNone1 As String = modResource.GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")

        TextblockTitle.Opacity = 0.6
        BorderField.Opacity = 0.6
        TextblockValue.Text = strNone1
        TextblockValue.ToolTip = strNone1
    End Sub

    ''' <summary>
    ''' Opposite of LoadBlankSetter: it restores full title opacity, shows the trimmed value with
    ''' the full value in its tooltip, and turns the select button into a "Clear" button tagged "X",
    ''' the same marking LoadExtraFields uses.
    ''' </summary>
    Private Sub LoadSetterValue(ByRef TextblockTitle As TextBlock, ByRef BorderField As Border, ByRef TextblockValue As TextBlock, ByRef ButtonSelect As Button, ByVal SetterValue As Object)
        TextblockTitle.Opacity = 1
        BorderField.Opacity = 0.9
        TextblockValue.Text = TrimLongGroupingName(SetterValue)
        TextblockValue.ToolTip = SetterValue
        ButtonSelect.Content = modResource.GetResValue("CLEAR_PROPERTYSETTER", "Clear")
        ButtonSelect.Tag = "X"
    End Sub

#End Region ' iMenuChild Methods

    Private Sub RowsCollapse()

    End Sub

    Private Sub LoadMeasureColumns()
        Try

            ' Selecting the Columns tab and forcing layout lays out its list boxes before
            ' GetToggleButton is asked for the buttons inside their items.
            If tcRowColumns.SelectedIndex <> 1 Then
                tcRowColumns.SelectedIndex = 1
                tcRowColumns.UpdateLayout()
            End If
            lstDataItems.UpdateLayout()
            lstCustomItems.UpdateLayout()

            ddcHost.ClearChildren()


            Dim mysource As ReportColumnSimple
            Dim blnMatch As Boolean = False

            ' Saved columns are replayed in their saved order, so the panels are rebuilt in the
            ' same order. Spacer entries add a spacer panel directly.
            For Each mysource In DataSource.MeasureColumns
                blnMatch = False
                If mysource.Type = ReportColumnSimple.eReportColumnSimpleType.Spacer Then
                    AddSpacerPanelNew(ddcHost, "DataColumn", modResource.GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
                Else
                    ' The index into DataSource.DataColumns is also used to index
                    ' lstDataItems.Items, so both must list the same columns in the same order.
                    ' The first name match wins.
                    For i As Integer = 0 To DataSource.DataColumns.Count - 1
                        If DataSource.DataColumns(i).Name = mysource.Name Then
                            Dim tb As ToggleButton = GetToggleButton(lstDataItems.Items(i), lstDataItems)
                            tb.IsChecked = True
                            ClickToggleButton(tb, "DataColumn")
                            blnMatch = True
                            Exit For
                        End If
                    Next

                    ' Custom columns are searched only when no data column has the name. A saved
                    ' column found in neither list is skipped without error.
                    If Not blnMatch Then
                        For i As Integer = 0 To DataSource.CustomColumns.Count - 1
                            If DataSource.CustomColumns(i).Name = mysource.Name Then
                                Dim tb As ToggleButton = GetToggleButton(lstCustomItems.Items(i), lstCustomItems)
                                tb.IsChecked = True
                                ClickToggleButton(tb, "CalcColumn")
                                blnMatch = True
                                Exit For
                            End If
                        Next
                    End If
                End If

            Next

        Catch ex As Exception
            If Not Globals.ThisAddIn.mainWizard Is Nothing Then
                AppErrorHandler(ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Else
                ' Just exit.
            End If
        End Try
    End Sub

    Private Sub LoadLeftColumns()
        Try
            ' Visiting tab 0, laying it out and then going back to tab 1 lays out the left-column
            ' list while leaving the Columns tab selected. If tab 0 is already selected, it stays
            ' selected.
            If tcRowColumns.SelectedIndex <> 0 Then
                tcRowColumns.SelectedIndex = 0
                tcRowColumns.UpdateLayout()
                tcRowColumns.SelectedIndex = 1
                tcRowColumns.UpdateLayout()
            End If
            lstDataItemsText.UpdateLayout()
            ddcHostLeft.ClearChildren()

            Dim mysource As ReportColumnSimple

            ' Only DataSource.DataColumns is searched, with its index reused for
            ' lstDataItemsText.Items, so these two must also stay in step. Each match is replayed
            ' through the "LeftColumn" route.
            For Each mysource In DataSource.LeftColumns
                For i As Integer = 0 To DataSource.DataColumns.Count - 1
                    If DataSource.DataColumns(i).Name = mysource.Name Then
                        Dim tb As ToggleButton = GetToggleButton(lstDataItemsText.Items(i), lstDataItemsText)
                        tb.IsChecked = True
                        ClickToggleButton(tb, "LeftColumn")
                        Exit For
                    End If
                Next

            Next
        Catch ex As Exception
            If Not Globals.ThisAddIn.mainWizard Is Nothing Then
                AppErrorHandler(ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Else
                ' Just exit.
            End If
        End Try
    End Sub

    Private Sub LoadRows()
        Try
            ' Uses the same trick as LoadLeftColumns: tab 2 is laid out once so the row lists
            ' exist, then the Columns tab is selected again.
            If tcRowColumns.SelectedIndex <> 2 Then
                tcRowColumns.SelectedIndex = 2
                tcRowColumns.UpdateLayout()
                tcRowColumns.SelectedIndex = 1
                tcRowColumns.UpdateLayout()
            End If
            lstRowDataItems.UpdateLayout()
            lstRowCustomItems.UpdateLayout()
            ddcvHostRows.ClearChildren()

            ' The loading icon stays visible until LoadRowsComplete hides and removes it.
            loadIconRows.Visibility = Windows.Visibility.Visible
            ' The row item counter is reset before LoadRowItem is queued at Background priority,
            ' so the queued row work starts from zero.
            gIntRowItemDelegateCounter = 0

            Dim newDelegate As New TheDelegate(AddressOf LoadRowItem)
            Me.Dispatcher.BeginInvoke(newDelegate, Threading.DispatcherPriority.Background)

        Catch ex As Exception
            If Not Globals.ThisAddIn.mainWizard Is Nothing Then
                AppErrorHandler(ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Else
                ' Just exit.
            End If
        End Try
    End Sub


End Class
