' Loads a report layout's saved rows into the rows host one row per dispatcher callback, and
' handles this control's load, mouse, tab and save events. LoadRows forces the tab controls
' through a layout pass, clears the host and queues LoadRowItem. Each LoadRowItem call handles the
' row at gIntRowItemDelegateCounter and queues either the next call or LoadRowsComplete. The
' shared flags gBlnLoading and gBlnLoadingTabControl let the mouse and tab-selection handlers
' ignore input while loading or while tabs are switched in code.
Imports Blacklight.Wpf.Controls
Imports MeldeRen.Evdavia.Engines
Imports MeldeRen.Evdavia.Engines.cEvdaviaWizard
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports System.Windows.Media.Animation
Imports System.Windows.Input

Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Starts row loading and returns at once; rows appear later as the queued LoadRowItem calls
    ''' run.
    ''' </summary>
    Private Sub LoadRows()

        Try

            ' Raised so that tcRowColumns_SelectionChanged skips HighlightArea and search-grid
            ' changes while the tabs below are switched in code.
            Me.gBlnLoadingTabControl = True

            ' Selecting each tab and calling UpdateLayout forces a synchronous layout pass, so the
            ' rows tabs and their lists are built before LoadRowItem looks up toggle buttons. The
            ' sequence selects outer tab 3, inner tabs 1 and 0, then outer tabs 2 and 0. It runs
            ' only when the rows tab is not already selected. If the rows tab is already selected,
            ' the selection is left as it is.
            If Me.tcRowColumns.SelectedIndex <> 3 Then
                Me.tcRowColumns.SelectedIndex = 3
                Me.tcRows.SelectedIndex = 1
                Me.tcRows.UpdateLayout()
                Me.tcRows.SelectedIndex = 0
                Me.tcRows.UpdateLayout()
                Me.tcRowColumns.UpdateLayout()
                Me.tcRowColumns.SelectedIndex = 2
                Me.tcRowColumns.UpdateLayout()
                Me.tcRowColumns.SelectedIndex = 0
            End If

            Me.lstRowDataItems.UpdateLayout()
            Me.lstRowCustomItems.UpdateLayout()

            ' Cleared before any row is queued, so tab changes after this point are handled
            ' normally.
            Me.gBlnLoadingTabControl = False

            ' Emptied first so that reloading does not add a second panel for each row.
            Me.ddcvHostRows.ClearChildren()

            ' Made visible while the queued row work runs.
            loadIconRows.Visibility = Visibility.Visible

            ' Reset the delegate counter
            gIntRowItemDelegateCounter = 0

            ' Add the row
            Dim Del As New TheDelegate(AddressOf LoadRowItem)

            ' Background priority lets input and rendering run between rows. The counter must be
            ' reset before this call because LoadRowItem reads it as its row index.
            Dispatcher.BeginInvoke(Del, DispatcherPriority.Background, {})

        Catch ex As Exception

            If (Globals.ThisAddIn.mainWizardMetro IsNot Nothing) Then

                AppErrorHandler(ex.Message, "LoadRows")

            End If

        End Try

    End Sub

    '''*****************************************************************************************
    ''' <summary>
    '''     Called by the delegate for adding rows.
    ''' </summary>
    '''*****************************************************************************************

    Private Sub LoadRowItem()

        ' Set only when a data row matches, so the custom-row search runs only for names that are
        ' not data rows.
        Dim blnHandled As Boolean
        Dim strName As String
        Dim xTB As ToggleButton

        Try

            ' With no rows, nothing is indexed and LoadRowsComplete is queued directly. Otherwise
            ' the counter must be below Rows.Count, which holds because the chain stops once the
            ' counter reaches it.
            If (Me.DataSource.Rows.Count > 0) Then

                With Me.DataSource.Rows(gIntRowItemDelegateCounter)

                    blnHandled = False

                    strName = .Name

                    ' A spacer row gets a spacer panel with the "RowGroup" tag and has no toggle
                    ' button to check.
                    If .Type = ReportColumnSimple.eReportColumnSimpleType.Spacer Then
                        AddSpacerPanelNew(ddcvHostRows, "RowGroup", GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
                    Else
                        ' Finds the data row by name, and the first match wins. Its index is also
                        ' used in lstRowDataItems.Items, so that list must hold its items in the
                        ' same order as DataRows.
                        For intIndex As Integer = 0 To Me.DataSource.DataRows.Count - 1
                            If Me.DataSource.DataRows(intIndex).Name = strName Then

                                xTB = GetToggleButton(Me.lstRowDataItems.Items(intIndex), Me.lstRowDataItems)
                                ' The toggle is checked before the panel is added, so the list
                                ' shows the row as selected.
                                xTB.IsChecked = True
                                AddPanelNew(ddcvHostRows, "RowGroup", xTB)
                                blnHandled = True
                                Exit For

                            End If
                        Next

                        ' Custom rows are tried only when no data row matched, and their panels
                        ' use the "RowGroupCustom" tag. A name found in neither list adds no
                        ' panel, but the counter still advances.
                        If Not blnHandled Then

                            For intIndex As Integer = 0 To Me.DataSource.CustomRows.Count - 1
                                If Me.DataSource.CustomRows(intIndex).Name = strName Then

                                    xTB = GetToggleButton(Me.lstRowCustomItems.Items(intIndex), Me.lstRowCustomItems)
                                    xTB.IsChecked = True
                                    AddPanelNew(ddcvHostRows, "RowGroupCustom", xTB)
                                    Exit For

                                End If
                            Next

                        End If

                    End If

                    ' With three rows, the counter is 0, 1 and 2 on successive calls. After the
                    ' third call it becomes 3, equal to Rows.Count, so LoadRowsComplete is queued
                    ' instead of another LoadRowItem.
                    gIntRowItemDelegateCounter += 1

                    If gIntRowItemDelegateCounter = Me.DataSource.Rows.Count Then
                        Dim Del As New TheDelegate(AddressOf LoadRowsComplete)
                        ' ApplicationIdle is a lower priority than Background, so completion runs
                        ' after pending background and input work.
                        Me.ddcvHostRows.Dispatcher.BeginInvoke(Del, DispatcherPriority.ApplicationIdle, {})

                    Else
                        Dim Del As New TheDelegate(AddressOf LoadRowItem)
                        Me.ddcvHostRows.Dispatcher.BeginInvoke(Del, DispatcherPriority.Background, {})
                    End If

                End With

            Else

                Dim Del As New TheDelegate(AddressOf LoadRowsComplete)
                Me.ddcvHostRows.Dispatcher.BeginInvoke(Del, DispatcherPriority.ApplicationIdle, {})

            End If

        Catch ex As Exception

            ' An exception ends the chain: neither the next LoadRowItem nor LoadRowsComplete is
            ' queued. The error is reported only while mainWizardMetro is set.
            If (Globals.ThisAddIn.mainWizardMetro IsNot Nothing) Then

                AppErrorHandler(ex.Message, "LoadRowItem")

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Runs when the control loads. It resets sizing and selects the first tab, then sets every
    ''' caption, tooltip and header through GetResValue(key, fallback text).
    ''' </summary>
    Private Sub WizardReportLayout_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        Try

            ResetSizeChanges()
            Me.tcRowColumns.SelectedIndex = 0

            ' WIZ-9587 07.14.2022 Setting locale correctly for all localized resources.
            Me.tbDescription.Text = GetResValue("EVDAVIAWIZARD_ACCOUNTDESCRIPTIONS", "ACCOUNT DESCRIPTIONS")
            Me.btnMainMenu.Content = GetResValue("MAIN_MENU_WIZARDREPORTLAYOUT", "Main Menu")
            Me.btnClose.Content = GetResValue("BACK_WIZARDREPORTLAYOUT", "Back")

            Me.btnTestPageField.Content = GetResValue("REPORT_FILTER1_WIZARDREPORTLAYOUT", "Report Filter")
            Me.tbReportFilter.Text = GetResValue("REPORT_FILTER2_WIZARDREPORTLAYOUT", "Report Filter")
            Me.tbPageFieldDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            Me.btnSelectPageField.Content = GetResValue("SELECT1_WIZARDREPORTLAYOUT", "Select")

            Me.tbReportingTree.Text = GetResValue("REPORTING_TREE_WIZARDREPORTLAYOUT", "Reporting Tree")
            Me.tbReportingTreeDesc.Text = GetResValue("NONE2_WIZARDREPORTLAYOUT", "(none)")
            Me.btnSelectReportingTree.Content = GetResValue("SELECT2_WIZARDREPORTLAYOUT", "Select")

            Me.tbGroupColumnsDesc.Text = GetResValue("NONE3_WIZARDREPORTLAYOUT", "(none)")
            Me.btnSelectColumnGroup.Content = GetResValue("SELECT3_WIZARDREPORTLAYOUT", "Select")

            Me.lblTextColumns.Text = GetResValue("TEXT_COLUMNS1_WIZARDREPORTLAYOUT", "text columns")
            Me.lblColumns.Content = GetResValue("COLUMNS1_WIZARDREPORTLAYOUT", "columns")

            Me.btnAddSpacer.Content = GetResValue("ADD_SPACER1_WIZARDREPORTLAYOUT", "Add Spacer")
            Me.btnAddSpacer.ToolTip = GetResValue("ADD_SPACER1_WIZARDREPORTLAYOUT", "Add Spacer")
            Me.btnClearAllMeasureColumns.Content = GetResValue("CLEAR_ALL1_WIZARDREPORTLAYOUT", "Clear All")
            Me.btnClearAllMeasureColumns.ToolTip = GetResValue("CLEAR_ALL1_WIZARDREPORTLAYOUT", "Clear All")
            Me.tbGroupBy1.Text = GetResValue("EVDAVIAWIZARD_SELECTROWSET", "Select Row Set")
            Me.tbRowGroup1Desc.Text = GetResValue("NONE4_WIZARDREPORTLAYOUT", "(none)")
            Me.btnSelectR1.Content = GetResValue("SELECT4_WIZARDREPORTLAYOUT", "Select")

            Me.lblRows.Content = GetResValue("ROWS1_WIZARDREPORTLAYOUT", "rows")

            Me.tbRowGrouping2.Text = GetResValue("THEN_GROUP_BY1_WIZARDREPORTLAYOUT", "And then group by...")
            Me.tbRowGroup2Desc.Text = GetResValue("NONE5_WIZARDREPORTLAYOUT", "(none)")
            Me.btnSelectR2.Content = GetResValue("SELECT5_WIZARDREPORTLAYOUT", "Select")
            Me.tbThenGroupBy.Text = GetResValue("THEN_GROUP_BY2_WIZARDREPORTLAYOUT", "And then group by...")
            Me.tbRowGroup3Desc.Text = GetResValue("NONE6_WIZARDREPORTLAYOUT", "(none)")
            Me.btnSelectR3.Content = GetResValue("SELECT6_WIZARDREPORTLAYOUT", "Select")
            Me.btnAddSpacerRows.Content = GetResValue("ADD_SPACER2_WIZARDREPORTLAYOUT", "Add Spacer")
            Me.btnAddSpacerRows.ToolTip = GetResValue("ADD_SPACER2_WIZARDREPORTLAYOUT", "Add Spacer")
            Me.btnClearAllRowsColumns.Content = GetResValue("CLEAR_ALL2_WIZARDREPORTLAYOUT", "Clear All")
            Me.btnClearAllRowsColumns.ToolTip = GetResValue("CLEAR_ALL2_WIZARDREPORTLAYOUT", "Clear All")

            Me.tiTextColumns.Header = GetResValue("TEXT_COLUMNS2_WIZARDREPORTLAYOUT", "text columns")
            Me.tiColumns.Header = GetResValue("COLUMNS2_WIZARDREPORTLAYOUT", "columns")
            Me.tiRows.Header = GetResValue("ROWS2_WIZARDREPORTLAYOUT", "rows")

            Me.btnGrouping.Content = GetResValue("AUTO_WIZARDREPORTLAYOUT", "Auto")
            Me.btnQuarters.Content = GetResValue("QUARTERS_WIZARDREPORTLAYOUT", "Quarters")

            Me.btnCancelSearch.ToolTip = GetResValue("REMOVE_SEARCHFILTER_WIZARDREPORTLAYOUT", "Remove Search Filter")
            Me.btnOkSearch.ToolTip = GetResValue("APPLY_SEARCHFILTER_WIZARDREPORTLAYOUT", "Apply Search Filter")

            Me.btnSaveLayout.Content = GetResValue("SAVE_WIZARDREPORTLAYOUT", "Save Layout")
            Me.btnSaveLayout.ToolTip = GetResValue("SAVE_WIZARDREPORTLAYOUT", "Save Layout")

            Me.btnRunReport.Content = GetResValue("GENERATE_LAYOUT_WIZARDREPORTLAYOUT_METRO", "Generate")
            Me.btnRunReport.ToolTip = GetResValue("GENERATE_LAYOUT_WIZARDREPORTLAYOUT_METRO", "Generate")

            Me.btnToggleCollapsedAll.Content = GetResValue("COLLAPSE_ALL_WIZARDREPORTLAYOUT", "Collapse All")
            Me.btnToggleCollapsedAll.ToolTip = GetResValue("COLLAPSE_ALL_WIZARDREPORTLAYOUT", "Collapse All")
            Me.btnLoad.Content = GetResValue("LOAD_WIZARDREPORTLAYOUT", "Load")

            Me.tbSetFirst.Text = GetResValue("EVDAVIAWIZARD_SELECT_A_ROWSET", "Select a Row Set")
            Me.txtSelectField1.Text = GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUTMETRO_SELECT_GROUPBY_FIELD", "Select Group By field:")
            Me.chkShowAccountDetail.Content = GetResValue("EVDAVIAWIZARD_SHOWACCOUNTDETAIL", "Show Account Detail")
            Me.chkShowAccountDetail.ToolTip = GetResValue("EVDAVIAWIZARD_SHOWACCOUNTDETAIL_TOOLTIP", "Selecting this option may slow down the layout generation.")
            Me.chkExcludeZeroDetailRows.ToolTip = GetResValue("EVDAVIAWIZARD_EXCLUDEZEROROWS_TOOLTIP", "This option is only available when Show Account Detail is enabled.")

            Me.chkShowSubtotalsAtBottom.Content = GetResValue("SHOW_SUBTOTALS_BOTTOM_WIZARDREPORTLAYOUT", "Show Subtotals at Bottom")
            Me.chkExcludeZeroDetailRows.Content = GetResValue("EXCLUDE_ZERO_ROWS_BOTTOM_WIZARDREPORTLAYOUT", "Exclude Zero Detail Rows")
            Me.tiLayoutOptions.Header = GetResValue("EVDAVIAWIZARD_LAYOUTOPTIONS", "layout options")
            Me.btnTextColumnsHelp.Content = GetResValue("EVDAVIAWIZARD_HELP", "Help")
            Me.optionsTextBlock.Text = GetResValue("EVDAVIAWIZARD_OPTIONSTEXTBLOCK", "OPTIONS")

            ' WIZ-9815 09.08.2022 Localized menu items and resource items.
            Me.layoutDesign.Header = GetResValue("EVDAVIAWIZARD_LAYOUTDESIGN", "layout design")
            ' Menu item headers, which are localized in the same way as the captions above.
            Me.rowSets.Header = GetResValue("EVDAVIAWIZARD_ROWSETS", "row sets")
            Me.tbGroupBy.Text = GetResValue("EVDAVIAWIZARD_GROUPBY", "Group by")
            Me.tbGroupBy.ToolTip = GetResValue("EVDAVIAWIZARD_GROUPBY", "Group by")
            Me.btnClearColumnGroup.Content = GetResValue("EVDAVIAWIZARD_CLEARCOLUMNGROUP", "clear")
            Me.btnClearColumnGroup.ToolTip = GetResValue("EVDAVIAWIZARD_CLEARCOLUMNGROUP", "clear")

            Me.btnLayoutOptionsHelp.Content = GetResValue("EVDAVIAWIZARD_LAYOUTOPTIONSHELP", "Help")
            Me.btnLayoutOptionsHelp.ToolTip = GetResValue("EVDAVIAWIZARD_LAYOUTOPTIONSHELP", "Help")
            ' This overwrites the Content set from EVDAVIAWIZARD_HELP above, so the later key
            ' wins.
            Me.btnTextColumnsHelp.Content = GetResValue("EVDAVIAWIZARD_TEXTCOLUMNSHELP", "Help")
            Me.btnTextColumnsHelp.ToolTip = GetResValue("EVDAVIAWIZARD_TEXTCOLUMNSHELP", "Help")
            Me.btnColumnsHelp.Content = GetResValue("EVDAVIAWIZARD_COLUMNSHELP", "Help")
            Me.btnColumnsHelp.ToolTip = GetResValue("EVDAVIAWIZARD_COLUMNSHELP", "Help")
            Me.btnRowsHelp.Content = GetResValue("EVDAVIAWIZARD_ROWSHELP", "Help")
            Me.btnRowsHelp.ToolTip = GetResValue("EVDAVIAWIZARD_ROWSHELP", "Help")

            Me.btnClearAllTextColumns.Content = GetResValue("EVDAVIAWIZARD_CLEARALLTEXTCOLUMNS", "Clear All")
            Me.btnClearAllTextColumns.ToolTip = GetResValue("EVDAVIAWIZARD_CLEARALLTEXTCOLUMNS", "Clear All")
            Me.btnTextColumnsCommunity.Content = GetResValue("EVDAVIAWIZARD_COMMUNITY", "Community")
            ' These two assignments replace the Content set earlier from CLEAR_ALL1 and
            ' CLEAR_ALL2, while the tooltips keep those earlier keys.
            Me.btnClearAllMeasureColumns.Content = GetResValue("EVDAVIAWIZARD_CLEARALLMEASURECOLUMNS", "Clear All")
            Me.btnClearAllRowsColumns.Content = GetResValue("EVDAVIAWIZARD_CLEARALLROWSCOLUMNS", "Clear All")

            Me.btnAddColumnCalculation.Content = GetResValue("EVDAVIAWIZARD_COLUMNCALCULATION", "Add Calculation")
            Me.btnAddColumnCalculation.ToolTip = GetResValue("EVDAVIAWIZARD_COLUMNCALCULATION", "Add Calculation")
            Me.btnAddRowCalculation.Content = GetResValue("EVDAVIAWIZARD_ROWCALCULATION", "Add Calculation")
            ' The fallback here is "Calculation", not the "Add Calculation" used for the content.
            Me.btnAddRowCalculation.ToolTip = GetResValue("EVDAVIAWIZARD_ROWCALCULATION", "Calculation")
            Me.tabCalculations.Header = GetResValue("EVDAVIAWIZARD_CALCULATIONS", "CALCULATIONS")
            Me.tabCalculationRows.Header = GetResValue("EVDAVIAWIZARD_CALCULATIONROWS", "CALCULATION ROWS")
            Me.tabFormulas.Header = GetResValue("EVDAVIAWIZARD_FORMULAS", "FORMULAS")
            Me.tabAccountRows.Header = GetResValue("EVDAVIAWIZARD_ACCOUNTROWS", "ACCOUNT ROWS")
            Me.btnAddMultiple.Content = GetResValue("EVDAVIAWIZARD_ADDCOLUMNS", "Add Columns")
            Me.tbSearch.Text = GetResValue("EVDAVIAWIZARD_SEARCH", "search")
            Me.btnCancelSearch.Content = GetResValue("EVDAVIAWIZARD_CLEAR", "clear")

            ' These are pre translated resources that we need translated for the contextual menu to work.
            Me.Resources("EditFormulaResource") = GetResValue("EDIT_CALCULATION_WIZARDREPORTLAYOUT", "Edit Calculation")
            Me.Resources("DeleteFormulaResource") = GetResValue("DELETE_CALCULATION_WIZARDREPORTLAYOUT", "Delete Calculation")
            Me.Resources("NewFormulaResource") = GetResValue("NEW_CALCULATION_WIZARDREPORTLAYOUT", "New Calculation")
            Me.Resources("ToggleSwitchSignResource") = GetResValue("TOGGLE_SWITCH_SIGN_WIZARDREPORTLAYOUT", "Toggle Switch Sign")

            ' Stored as resources so that templates and menus that refer to these keys get the
            ' localized strings.
            Me.Resources("LayoutClearText") = GetResValue("EVDAVIAWIZARD_CLEAR", "clear")

            Me.Resources("ReportLayoutHeadingText") = GetResValue("SKIN_REPORT_LAYOUT_HEADING_TEXT", "Layout Generator")

            ' The same metro scroll-viewer template is applied to all three drag-dock hosts.
            Me.ddcHost.SetScrollViewerTemplate(Me.Resources("ScrollViewerControlTemplateMetro"))
            Me.ddcHostLeft.SetScrollViewerTemplate(Me.Resources("ScrollViewerControlTemplateMetro"))
            Me.ddcvHostRows.SetScrollViewerTemplate(Me.Resources("ScrollViewerControlTemplateMetro"))

        Catch ex As Exception
            ' Any failure stops the remaining captions from being set, and the message is
            ' reported.
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' PreviewMouseDown tunnels from this control down to its children. Marking it handled while
    ''' gBlnLoading is set keeps mouse presses from reaching child controls during loading.
    ''' </summary>
    Private Sub WizardReportLayout_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseDown

        If (gBlnLoading) Then
            e.Handled = True
        End If

    End Sub

    Private Sub DataSource_LayoutSaved()

        ' Confirms a successful layout save with a localized message.
        ShowMessage(GetResValue("LAYOUT_SAVED_SUCCESSFULLY_WIZARDREPORTLAYOUT_DATASOURCE_LAYOUTSAVED", "Layout Saved Successfully!"), "")

    End Sub

    Private Sub DataSource_LayoutSaveError(ByVal ErrorMessage As String)

        ' Shows the save error text as given, without localizing it.
        ShowMessage(ErrorMessage, "")

    End Sub

    ''' <summary>
    ''' Clears the toggle state, then adds a spacer to the columns host. GetTag(False) gives the tag
    ''' for the column side. ResizePanel("") then re-sizes the panels.
    ''' </summary>
    Private Sub btnAddSpacer_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnAddSpacer.Click
        ResetToggles()
        AddSpacerPanelNew(ddcHost, GetTag(False), GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
        ResizePanel("")
    End Sub

    Private Sub btnAddSpacerRows_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnAddSpacerRows.Click
        ResetToggles()
        ' The rows variant passes GetTag(True) and targets the rows host.
        AddSpacerPanelNew(ddcvHostRows, GetTag(True), GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
        ResizePanel("")
    End Sub

    ''' <summary>
    ''' Shows information about the clicked panel in txtInfo.
    ''' </summary>
    Private Sub DragPanel_Click(sender As Object, e As MouseButtonEventArgs)

        Dim xDDP As DragDockPanel = DirectCast(sender, DragDockPanel)
        Dim strDDPName As String

        strDDPName = xDDP.Name

        ' Spacer panels are identified by this name fragment and show their name, because they
        ' have no toggle. Other panels show their header instead.
        If (strDDPName.Contains("ddPanelSp___Spacer")) Then

            txtInfo.Text = strDDPName

        Else

            txtInfo.Text = xDDP.Header

        End If

    End Sub

    ''' <summary>
    ''' Removes the panel that was right-clicked. Any open grouping or quarters border is closed
    ''' first.
    ''' </summary>
    Private Sub DragPanel_RightClick(sender As Object, e As MouseButtonEventArgs)

        Dim xDDP As FrameworkElement
        Dim strDDPName As String
        Dim strTag As String
        Dim xTB As ToggleButton


        If (btnGrouping.Tag <> "") Then
            CloseBorderGrouping()
        End If

        If (btnQuarters.Tag <> "") Then
            CloseBorderGroupingQ()
        End If

        xDDP = CType(sender, DragDockPanel)

        strDDPName = xDDP.Name

        strTag = xDDP.Tag

        ' Spacers are removed directly. Other panels are removed by unchecking their toggle, so
        ' the list and the host stay in step.
        If (strDDPName.Contains("ddPanelSp___Spacer")) Then

            RemoveSpacer(strDDPName, strTag)

        Else


            ' Searches the list that belongs to the panel's tag for the toggle whose Tag equals
            ' the panel name. Only the first match is handled, and if none matches nothing is
            ' removed.
            For Each xItem As Object In GetListBox(strTag).Items

                xTB = GetToggleButton(xItem, strTag)

                If Not IsNothing(xTB) Then

                    If CType(xTB.Tag, String) = strDDPName Then

                        xTB.IsChecked = False
                        ' ClickToggleButton acts on the now-unchecked toggle, and the host's
                        ' layout is then updated at once.
                        ClickToggleButton(xTB, strTag)
                        GetDDPHost(strTag).UpdateLayout()

                        Exit For

                    End If

                End If

            Next

        End If

        ' Cleared whether or not a panel was removed.
        txtInfo.Text = ""

    End Sub

    ''' <summary>
    ''' Shows a wait cursor while handling the tab change. The cursor is restored after the Try
    ''' block, so it is reset even when an error is caught.
    ''' </summary>
    Private Sub tcRowColumns_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles tcRowColumns.SelectionChanged

        Me.Cursor = Cursors.Wait

        Try

            ' SelectionChanged bubbles up from nested selectors such as list boxes and tcRows.
            ' This check limits the handler to selection changes of tcRowColumns itself.
            If (e.OriginalSource.Equals(Me.tcRowColumns)) Then

                ' The Nothing checks here and below let the handler run even if it fires before
                ' these named elements are set, as can happen while XAML is still loading.
                If Not (Me.btnGrouping Is Nothing) Then
                    If (Me.btnGrouping.Tag <> "") Then
                        CloseBorderGrouping()
                    End If
                End If


                If Not (gBlnLoading) Then

                    ' Skipped while a filter removal is already in progress. Otherwise the filter
                    ' for the newly selected tab is removed and the stored filter tag is cleared.
                    If Not (gBlnRemovingFilter) Then
                        RemoveCurrentFilter(Me.tcRowColumns.SelectedIndex)
                        If Not Me.txtFilter Is Nothing Then
                            Me.txtFilter.Tag = Nothing
                        End If
                    End If

                    ' The search grid is hidden on every user tab change and shown again only for
                    ' tabs 1 to 3. It stays hidden on the calculations tab and after tab switches
                    ' made in code during loading.
                    If Not Me.gridSearch Is Nothing Then
                        Me.gridSearch.Visibility = Visibility.Collapsed
                    End If

                    If Not gBlnLoadingTabControl Then
                        Select Case Me.tcRowColumns.SelectedIndex
                            Case 0 'calculations
                                HighlightArea("NONE")
                            Case 1 'text columns
                                HighlightArea("TextColumns")
                                If Not Me.gridSearch Is Nothing Then
                                    Me.gridSearch.Visibility = Visibility.Visible
                                End If

                            Case 2 ' columns (measures)
                                HighlightArea("Columns")
                                If Not Me.gridSearch Is Nothing Then
                                    Me.gridSearch.Visibility = Visibility.Visible
                                End If
                            Case 3 'rows
                                HighlightArea("Rows")
                                If Not Me.gridSearch Is Nothing Then
                                    Me.gridSearch.Visibility = Visibility.Visible
                                End If
                        End Select
                    End If
                End If
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

        Me.Cursor = Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Plays a storyboard stored in this control's resources under the given key. Passing Me to
    ''' Begin resolves the storyboard's target names within this control. A key that is missing or
    ''' that names a non-storyboard resource fails here.
    ''' </summary>
    Private Sub RunAnimation(ByVal Name As String)

        'run the animation
        Dim sb As Storyboard = CType(Me.Resources(Name), Storyboard)
        sb.Begin(Me)

    End Sub

    Private Sub btnSaveLayout_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSaveLayout.Click

        ' The button passes False to DoSaveLayout, while SaveLayout passes True and returns the
        ' result.
        DoSaveLayout(False)

    End Sub

    ' WIZ-662
    ' June 21, 2017
    ' Changed this to a Public function so that we could have the option
    ' to validate the layout before allowing the layout to be saved.
    Public Function SaveLayout() As Boolean

        ' When a row set editor is the first child of gridRowSets, it is asked to save its row set
        ' first. A failure there is reported but does not stop the layout save.
        Try
            If Me.gridRowSets.Children.Count > 0 AndAlso TypeOf Me.gridRowSets.Children(0) Is Global.Evdavia.NET.WPFUI.Metro.RowSetEditor Then
                DirectCast(Me.gridRowSets.Children(0), Global.Evdavia.NET.WPFUI.Metro.RowSetEditor).SaveRowSetIfValid()
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

        ' The layout tab control is moved to its first tab before the save runs.
        If Me.tcLayout.SelectedIndex <> 0 Then
            Me.tcLayout.SelectedIndex = 0
        End If

        Return DoSaveLayout(True)

    End Function


    ''' <summary>
    ''' Returns True only when SegmentField is set and the first layout option with the same name,
    ''' compared case-insensitively, has a SelectedIDValues collection that exists and is empty. For
    ''' example, with SegmentField "Region", an option "REGION" with zero selected values gives
    ''' True, and with two selected values gives False.
    ''' </summary>
    Private Function HasGroupByHorizontalAndUsedViaParameterAndNoValuesSelected() As Boolean

        If String.IsNullOrEmpty(SegmentField) Then
            Return False
        End If

        For Each Parameter As cReportOptionItemDataMetro In DataSource.LayoutOptions
            If Not String.IsNullOrEmpty(Parameter.Name) AndAlso
                   Parameter.Name.ToUpper() = SegmentField.ToUpper Then
                ' An option without a SelectedIDValues collection ends the search, and the method
                ' returns False.
                If Parameter.SelectedIDValues Is Nothing Then
                    Exit For
                End If

                If Parameter.SelectedIDValues.Count = 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next

        Return False

    End Function

End Class
