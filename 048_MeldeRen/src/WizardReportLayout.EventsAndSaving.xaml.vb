' Drives the report layout designer's loading, panel interaction, tab switching and saving. Saved
' rows are restored one per dispatcher callback: LoadRowItem handles the entry at
' gIntRowItemDelegateCounter, advances the counter and queues itself again at Background priority
' until the last row, then queues LoadRowsComplete at ApplicationIdle. Saving goes through
' DoSaveLayout, which checks the three panel hosts and rebuilds MeasureColumns, LeftColumns and
' Rows from the panels in their on-screen order. It then copies the grouping fields into
' DataSource and requires an Excel instance before calling DataSource.SaveLayout. gBlnLoading
' suppresses mouse input and tab-change side effects while loading runs, and a non-empty button
' Tag marks a grouping or quarters border as open.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports Blacklight.Wpf.Controls
Imports Evdavia.XLBI
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Evdavia.Core

Partial Public Class WizardReportLayout
    Inherits System.Windows.Controls.UserControl
    Implements iMenuChild

    ''' <summary>
    ''' Restores one saved row per call. gIntRowItemDelegateCounter must already hold a valid index
    ''' into DataSource.Rows, because this method only advances it. With 3 rows, calls run at
    ''' counter 0, 1 and 2. After the third call the counter becomes 3, which equals Rows.Count, so
    ''' LoadRowsComplete is queued instead of another LoadRowItem.
    ''' </summary>
    Private Sub LoadRowItem()
        Try
            If Me.DataSource.Rows.Count > 0 Then
                Dim rrc As ReportColumnSimple = Me.DataSource.Rows(gIntRowItemDelegateCounter)
                Dim blnAdded As Boolean = False
                Dim strName As String = rrc.Name
                ' A spacer matches no list item, so it is added straight to the rows host with the
                ' localized caption.
                If rrc.Type = ReportColumnSimple.eReportColumnSimpleType.Spacer Then 'SPACEER?
                    AddSpacerPanelNew(ddcvHostRows, "RowGroup", GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
                Else
                    'CHECK FOR SIMPLE COLUMN
                    For x As Integer = 0 To Me.DataSource.DataRows.Count - 1
                        ' The index x that matches in DataRows is also used to index
                        ' lstRowDataItems.Items, so the list items must be in the same order as
                        ' DataRows.
                        If Me.DataSource.DataRows(x).Name = strName Then
                            Dim tb As ToggleButton = GetToggleButton(Me.lstRowDataItems.Items(x), Me.lstRowDataItems)
                            ' The toggle is checked before its panel is added, so the list item
                            ' and the new panel agree.
                            tb.IsChecked = True
                            AddPanelNew(Me.ddcvHostRows, "RowGroup", tb)
                            blnAdded = True
                            Exit For
                        End If
                    Next

                    ' A name found in neither list adds nothing, but the counter still advances,
                    ' so such a row is skipped.
                    If Not blnAdded Then 'CHECK FOR CALCULATED COLUMN
                        For x As Integer = 0 To Me.DataSource.CustomRows.Count - 1
                            If Me.DataSource.CustomRows(x).Name = strName Then
                                ' The same index pairing holds between CustomRows and
                                ' lstRowCustomItems. These panels get the "RowGroupCustom" tag
                                ' instead of "RowGroup".
                                Dim tb As ToggleButton = GetToggleButton(Me.lstRowCustomItems.Items(x), Me.lstRowCustomItems)
                                tb.IsChecked = True
                                AddPanelNew(Me.ddcvHostRows, "RowGroupCustom", tb)
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' Each item is a separate BeginInvoke rather than a loop, so the dispatcher can
                ' process input and rendering between items.
                gIntRowItemDelegateCounter += 1
                If gIntRowItemDelegateCounter = Me.DataSource.Rows.Count Then
                    ' ApplicationIdle is below Background priority, so completion runs only after
                    ' the queued background work has drained.
                    Me.ddcvHostRows.Dispatcher.BeginInvoke(New TheDelegate(AddressOf LoadRowsComplete), DispatcherPriority.ApplicationIdle, New Object(-1) {})
                Else
                    Me.ddcvHostRows.Dispatcher.BeginInvoke(New TheDelegate(AddressOf LoadRowItem), DispatcherPriority.Background, New Object(-1) {})
                End If
            Else
                ' With no saved rows, loading goes straight to completion so the finish step still
                ' runs.
                Me.ddcvHostRows.Dispatcher.BeginInvoke(New TheDelegate(AddressOf LoadRowsComplete), DispatcherPriority.ApplicationIdle, New Object(-1) {})
            End If
        Catch ex As Exception
            ' On an exception no further item or completion is queued, and the error is reported
            ' only while the main wizard exists.
            If Not Globals.ThisAddIn.mainWizard Is Nothing Then
                AppErrorHandler(ex.Message, "LoadRowItem")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets sizes, opens the Columns tab and fills every caption and tooltip through GetResValue.
    ''' Each call has an English fallback as its second argument.
    ''' </summary>
    Private Sub WizardReportLayout_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        Try

            ' Tab index 1 is the Columns tab, the second of Text Columns (0), Columns (1) and Rows
            ' (2).
            ResetSizeChanges()

            'LOAD THE PROPER VIEW BY DEFAULT COLUMNS
            tcRowColumns.SelectedIndex = 1

            btnMainMenu.Content = GetResValue("MAIN_MENU_WIZARDREPORTLAYOUT", "Main Menu")
            btnClose.Content = GetResValue("BACK_WIZARDREPORTLAYOUT", "Back")
            btnTestPageField.Content = GetResValue("REPORT_FILTER1_WIZARDREPORTLAYOUT", "Report Filter")
            tbReportFilter.Text = GetResValue("REPORT_FILTER2_WIZARDREPORTLAYOUT", "Report Filter")
            tbPageFieldDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            btnSelectPageField.Content = GetResValue("SELECT1_WIZARDREPORTLAYOUT", "Select")
            tbReportingTree.Text = GetResValue("REPORTING_TREE_WIZARDREPORTLAYOUT", "Reporting Tree")
            tbReportingTreeDesc.Text = GetResValue("NONE2_WIZARDREPORTLAYOUT", "(none)")
            btnSelectReportingTree.Content = GetResValue("SELECT2_WIZARDREPORTLAYOUT", "Select")
            tbGroupBy.Text = GetResValue("GROUP_BY1_WIZARDREPORTLAYOUT", "Group by...")
            tbGroupColumnsDesc.Text = GetResValue("NONE3_WIZARDREPORTLAYOUT", "(none)")
            btnSelectColumnGroup.Content = GetResValue("SELECT3_WIZARDREPORTLAYOUT", "Select")

            lblTextColumns.Text = GetResValue("TEXT_COLUMNS1_WIZARDREPORTLAYOUT", "Text Columns")
            lblColumns.Content = GetResValue("COLUMNS1_WIZARDREPORTLAYOUT", "Columns")
            btnAddSpacer.Content = GetResValue("ADD_SPACER1_WIZARDREPORTLAYOUT", "Add Spacer")
            btnTestSegments.Content = GetResValue("GROUP_BY2_WIZARDREPORTLAYOUT", "Group By")
            btnClearAllMeasureColumns.Content = GetResValue("CLEAR_ALL1_WIZARDREPORTLAYOUT", "Clear All")
            btnToggleTotals.Content = GetResValue("TOTALS_WIZARDREPORTLAYOUT", "Totals")

            tbGroupBy1.Text = GetResValue("GROUP_BY3_WIZARDREPORTLAYOUT", "Group by...")
            tbRowGroup1Desc.Text = GetResValue("NONE4_WIZARDREPORTLAYOUT", "(none)")
            btnSelectR1.Content = GetResValue("SELECT4_WIZARDREPORTLAYOUT", "Select")
            lblRows.Content = GetResValue("ROWS1_WIZARDREPORTLAYOUT", "Rows")

            tbRowGrouping2.Text = GetResValue("THEN_GROUP_BY1_WIZARDREPORTLAYOUT", "And then group by...")
            tbRowGroup2Desc.Text = GetResValue("NONE5_WIZARDREPORTLAYOUT", "(none)")
            btnSelectR2.Content = GetResValue("SELECT5_WIZARDREPORTLAYOUT", "Select")

            tbThenGroupBy.Text = GetResValue("THEN_GROUP_BY2_WIZARDREPORTLAYOUT", "And then group by...")
            tbRowGroup3Desc.Text = GetResValue("NONE6_WIZARDREPORTLAYOUT", "(none)")
            btnSelectR3.Content = GetResValue("SELECT6_WIZARDREPORTLAYOUT", "Select")
            btnAddSpacerRows.Content = GetResValue("ADD_SPACER2_WIZARDREPORTLAYOUT", "Add Spacer")
            btnClearAllRowsColumns.Content = GetResValue("CLEAR_ALL2_WIZARDREPORTLAYOUT", "Clear All")


            tiTextColumns.Header = GetResValue("TEXT_COLUMNS2_WIZARDREPORTLAYOUT", "Text Columns")
            tiColumns.Header = GetResValue("COLUMNS2_WIZARDREPORTLAYOUT", "Columns")
            tiRows.Header = GetResValue("ROWS2_WIZARDREPORTLAYOUT", "Rows")
            btnGrouping.Content = GetResValue("AUTO_WIZARDREPORTLAYOUT", "Auto")
            btnQuarters.Content = GetResValue("QUARTERS_WIZARDREPORTLAYOUT", "Quarters")
            cbSubtotalsBottom.Content = GetResValue("SHOW_SUBTOTALS_BOTTOM_WIZARDREPORTLAYOUT", "Show Subtotals at Bottom")

            tbSearch.Text = GetResValue("SEARCH_WIZARDREPORTLAYOUT", "Search")
            btnCancelSearch.ToolTip = GetResValue("REMOVE_SEARCHFILTER_WIZARDREPORTLAYOUT", "Remove Search Filter")
            btnOkSearch.ToolTip = GetResValue("APPLY_SEARCHFILTER_WIZARDREPORTLAYOUT", "Apply Search Filter")
            btnSaveLayout.Content = GetResValue("SAVE_WIZARDREPORTLAYOUT", "Save")
            btnRunReport.Content = GetResValue("GENERATE_LAYOUT_WIZARDREPORTLAYOUT", "Generate Layout")
            btnToggleCollapsedAll.Content = GetResValue("COLLAPSE_ALL_WIZARDREPORTLAYOUT", "Collapse All")
            btnLoad.Content = GetResValue("LOAD_WIZARDREPORTLAYOUT", "Load")
            tbSetFirst.Text = GetResValue("SET_PRIMARY_GROUPING_LEVEL_WIZARDREPORTLAYOUT", "Set Primary Grouping Level")
            Me.txtSelectField1.Text = GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUT_SELECT_A_FIELD", "Select a field:")
            lstDataItems.ToolTip = GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_FILTER1_ITEMSLIST_PANE_TOOLTIP", "Standard Items")
            lstCustomItems.ToolTip = GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_FILTER2_ITEMSLIST_PANE_TOOLTIP", "Calculated Items")
            ' The row lists reuse the same resource keys as the column lists, so both sets share
            ' one translation.
            lstRowDataItems.ToolTip = GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_FILTER1_ITEMSLIST_PANE_TOOLTIP", "Standard Items")
            lstRowCustomItems.ToolTip = GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_FILTER2_ITEMSLIST_PANE_TOOLTIP", "Calculated Items")

            ' These strings are stored in the control's Resources so that lookups by these keys
            ' get the localized text.
            Resources("EditFormulaResource") = GetResValue("EDIT_FORMULA_WIZARDREPORTLAYOUT", "Edit Formula")
            Resources("DeleteFormulaResource") = GetResValue("DELETE_FORMULA_WIZARDREPORTLAYOUT", "Delete Formula")
            Resources("NewFormulaResource") = GetResValue("NEW_FORMULA_WIZARDREPORTLAYOUT", "New Formula")
            Resources("ToggleSwitchSignResource") = GetResValue("TOGGLE_SWITCH_SIGN_WIZARDREPORTLAYOUT", "Toggle Switch Sign")
            Resources("ReportLayoutHeadingText") = GetResValue("SKIN_REPORT_LAYOUT_HEADING_TEXT", "Report Designer")

            ' All three panel hosts share the scroll viewer template taken from Resources.
            ddcHost.SetScrollViewerTemplate(Resources("ScrollViewerControlTemplate1"))
            ddcHostLeft.SetScrollViewerTemplate(Resources("ScrollViewerControlTemplate1"))
            ddcvHostRows.SetScrollViewerTemplate(Resources("ScrollViewerControlTemplate1"))
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Preview events tunnel from the root, so marking them handled here keeps every child from
    ''' receiving mouse presses while loading.
    ''' </summary>
    Private Sub WizardReportLayout_PreviewMouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.PreviewMouseDown
        If gBlnLoading Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The second ShowMessage argument is empty, unlike the validation messages, which pass an
    ''' identifying key.
    ''' </summary>
    Private Sub DataSource_LayoutSaved()
        ShowMessage(GetResValue("LAYOUT_SAVED_SUCCESSFULLY_WIZARDREPORTLAYOUT_DATASOURCE_LAYOUTSAVED", "Layout Saved Successfully!"), "")
    End Sub

    Private Sub DataSource_LayoutSaveError(ByVal ErrorMessage As String)
        ShowMessage(ErrorMessage, "")
    End Sub

    ''' <summary>
    ''' One width slider drives both column and row item widths through shared resource keys; the
    ''' height slider below does the same for heights.
    ''' </summary>
    Private Sub sliderItemSize_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles sliderItemSize.ValueChanged
        Resources("ColumnTBWidth") = sliderItemSize.Value
        Resources("RowTBWidth") = sliderItemSize.Value
    End Sub

    Private Sub sliderItemSizeHeight_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles sliderItemSizeHeight.ValueChanged
        Resources("ColumnTBHeight") = sliderItemSizeHeight.Value
        Resources("RowTBHeight") = sliderItemSizeHeight.Value
    End Sub

    ''' <summary>
    ''' GetTag(False) supplies the tag for the columns host, and GetTag(True) does the same for the
    ''' rows host in the next handler.
    ''' </summary>
    Private Sub btnAddSpacer_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnAddSpacer.Click
        ResetToggles()
        AddSpacerPanelNew(Me.ddcHost, GetTag(False), GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
        ResizePanel("")
    End Sub

    Private Sub btnAddSpacerRows_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnAddSpacerRows.Click
        ResetToggles()
        AddSpacerPanelNew(Me.ddcvHostRows, GetTag(True), GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
        ResizePanel("")
    End Sub

    ''' <summary>
    ''' Spacer panels are recognized by the "ddPanelSp___Spacer" name fragment and show their name;
    ''' other panels show their header.
    ''' </summary>
    Private Sub DragPanel_Click(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Dim dp As DragDockPanel = sender
        If dp.Name.Contains("ddPanelSp___Spacer") Then
            txtInfo.Text = dp.Name
        Else
            txtInfo.Text = dp.Header
        End If
    End Sub

    ''' <summary>
    ''' Right-clicking removes a panel. Any open grouping or quarters border is closed first. The
    ''' panel's Tag names its source table, which selects the list box and host to search.
    ''' </summary>
    Private Sub DragPanel_RightClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        If Me.btnGrouping.Tag <> "" Then
            CloseBorderGrouping()
        End If
        If Me.btnQuarters.Tag <> "" Then
            CloseBorderGroupingQ()
        End If

        Dim dp As DragDockPanel = sender
        Dim strName As String = dp.Name
        Dim strTable As String = dp.Tag

        ' Spacers have no list toggle, so they are removed directly.
        If strName.Contains("ddPanelSp___Spacer") Then
            RemoveSpacer(strName, strTable)
        Else
            Dim lstListBox As ListBox = GetListBox(strTable)
            For Each lbItem As Object In lstListBox.Items
                ' A list item's toggle is matched to the panel by Tag. Items without a toggle are
                ' skipped.
                Dim tb As ToggleButton = GetToggleButton(lbItem, strTable)
                If Not IsNothing(tb) Then
                    If tb.Tag = strName Then
                        ' Unchecking the toggle and passing it to ClickToggleButton takes the same
                        ' path as clicking the field off in the list.
                        tb.IsChecked = False
                        ClickToggleButton(tb, strTable)
                        ' UpdateLayout re-measures the host at once instead of waiting for the
                        ' next layout pass.
                        GetDDPHost(strTable).UpdateLayout()
                        Exit For
                    End If
                End If
            Next
        End If
        txtInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Both grouping and quarters borders are closed on every tab change. The null checks matter
    ''' because WPF can raise SelectionChanged while the XAML is still loading, before named
    ''' elements are assigned.
    ''' </summary>
    Private Sub tcRowColumns_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles tcRowColumns.SelectionChanged
        Me.Cursor = System.Windows.Input.Cursors.Wait

        If Not Me.btnGrouping Is Nothing Then
            If Me.btnGrouping.Tag <> "" Then
                CloseBorderGrouping()
            End If
        End If
        If Not Me.btnQuarters Is Nothing Then
            If Me.btnQuarters.Tag <> "" Then
                CloseBorderGroupingQ()
            End If
        End If

        ' While loading, only the cursor and borders are touched, so filters, animations and
        ' highlights stay as loading sets them.
        If Not gBlnLoading Then
            RemoveCurrentFilter(tcRowColumns.SelectedIndex)
            If Not Me.borderGroupingButton Is Nothing AndAlso Not Me.borderQuartersButton Is Nothing Then
                RunAnimation("HideAutoButtons")
            End If

            ' Only the Columns tab (index 1) brings the auto buttons back after they are hidden
            ' above.
            Select Case tcRowColumns.SelectedIndex
                Case 1
                    HighlightArea("Columns")
                    If Not Me.borderGroupingButton Is Nothing AndAlso Not Me.borderQuartersButton Is Nothing Then
                        RunAnimation("ShowAutoButtons")
                    End If
                Case 2
                    HighlightArea("Rows")
                Case 0
                    HighlightArea("TextColumns")
            End Select
        End If
        Me.Cursor = System.Windows.Input.Cursors.Arrow
    End Sub

    Private Sub RunAnimation(ByVal Name As String)
        ' The storyboard comes from Resources by key. A missing key yields Nothing, and Begin then
        ' throws.
        Dim sb As System.Windows.Media.Animation.Storyboard = Resources(Name)
        sb.Begin(Me)
    End Sub

    ''' <summary>
    ''' The button save is not silent, so DataSource.SaveLayout gets False for its Silent argument.
    ''' </summary>
    Private Sub btnSaveLayout_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSaveLayout.Click
        DoSaveLayout(False)
    End Sub

    ''' <summary>
    ''' Public silent save that returns whether validation, acquiring Excel and
    ''' DataSource.SaveLayout all succeeded.
    ''' </summary>
    Public Function SaveLayout() As Boolean
        Return DoSaveLayout(True)
    End Function

    ''' <summary>
    ''' The function name holds the result. It starts True and each failed check sets it False
    ''' without leaving, so several messages can appear in one call. For example, a new report with
    ''' no primary row grouping and no columns shows two messages, returns False and writes nothing.
    ''' </summary>
    Private Function DoSaveLayout(ByVal Silent As Boolean) As Boolean
        DoSaveLayout = True
        Try
            Me.Cursor = System.Windows.Input.Cursors.Wait

            ' The primary row grouping field is required only for new reports.
            If gBlnNewReport AndAlso String.IsNullOrEmpty(RowGroupingField1) Then
                ShowMessage(GetResValue("ROW_GROUPING_FIELD_NOT_SET_WIZARDREPORTLAYOUT_DOSAVELAYOUT", "The primary Row Grouping Field has not been Set."), "OpenRowGrouping1")
                Me.Cursor = System.Windows.Input.Cursors.Arrow
                DoSaveLayout = False
            End If

            If Me.ddcHost.Children.Count = 0 Then
                ShowMessage(GetResValue("SELECT_COLUMN_FIELD_WIZARDREPORTLAYOUT_DOSAVELAYOUT", "You must select at least one Column field."), "ColumnsZero")
                Me.Cursor = System.Windows.Input.Cursors.Arrow
                DoSaveLayout = False
            End If

            ' An empty text-column host fails the save without showing any message.
            If Me.ddcHostLeft.Children.Count = 0 Then
                Me.Cursor = System.Windows.Input.Cursors.Arrow
                DoSaveLayout = False
            End If

            If Me.ddcvHostRows.Children.Count = 0 Then
                ShowMessage(GetResValue("SELECT_ROW_FIELD_WIZARDREPORTLAYOUT_DOSAVELAYOUT", "You must select at least one Row field."), "RowsZero")
                Me.Cursor = System.Windows.Input.Cursors.Arrow
                DoSaveLayout = False
            End If

            ' Each list is cleared and refilled in the panels' visual order, so a drag reorder is
            ' saved as shown.
            If DoSaveLayout Then
                Me.DataSource.MeasureColumns.Clear()
                ' Spacers are saved with their display Text, fields with RawData. Both are told
                ' apart by the name fragment.
                For Each dp As dragPanel In Me.ddcHost.Children
                    If dp.Name.Contains("ddPanelSp___Spacer") Then
                        Me.DataSource.MeasureColumns.Add(GetSimpleRC(dp.Text, ReportColumn.ReportColumnType.rctSpacer))
                    Else
                        Me.DataSource.MeasureColumns.Add(GetSimpleRC(dp.RawData, ReportColumn.ReportColumnType.rctNormal))
                    End If
                Next

                Me.DataSource.LeftColumns.Clear()
                For Each dph As dragPanel In Me.ddcHostLeft.Children
                    If dph.Name.Contains("ddPanelSp___Spacer") Then
                        Me.DataSource.LeftColumns.Add(GetSimpleRC(dph.Text, ReportColumn.ReportColumnType.rctSpacer))
                    Else
                        Me.DataSource.LeftColumns.Add(GetSimpleRC(dph.RawData, ReportColumn.ReportColumnType.rctNormal))
                    End If
                Next

                Me.DataSource.Rows.Clear()
                ' Rows host children are iterated as dragPanelHoriz. A child of another type would
                ' throw, and the Catch turns that into a failed save.
                For Each dpc As dragPanelHoriz In Me.ddcvHostRows.Children
                    If dpc.Name.Contains("ddPanelSp___Spacer") Then
                        Me.DataSource.Rows.Add(GetSimpleRC(dpc.Text, ReportColumn.ReportColumnType.rctSpacer))
                    Else
                        Me.DataSource.Rows.Add(GetSimpleRC(dpc.RawData, ReportColumn.ReportColumnType.rctNormal))
                    End If
                Next

                Me.DataSource.PageField = PageField
                Me.DataSource.SegmentField = SegmentField
                Me.DataSource.FilterField = Filter
                Me.DataSource.RowGroupingField2 = RowGroupingField2
                Me.DataSource.RowGroupingField3 = RowGroupingField3

                Me.DataSource.PageFieldDisplay = PageFieldDisplay
                Me.DataSource.SegmentFieldDisplay = SegmentFieldDisplay
                Me.DataSource.RowGroupingField2Display = RowGroupingField2Display
                Me.DataSource.RowGroupingField3Display = RowGroupingField3Display

                Me.DataSource.ReportingTreeField = ReportingTreeField

                ' The global report filename is copied only when DataSource has none and the
                ' global is set.
                If String.IsNullOrEmpty(Me.DataSource.GetReportDefinitionFilename) AndAlso Not String.IsNullOrEmpty(gStrReportFilename) Then
                    Me.DataSource.SetReportDefinitionFilename(gStrReportFilename)
                End If
            End If
        Catch ex As Exception
            ' Any exception during the copy marks the save failed, so the Excel step below is
            ' skipped.
            Me.Cursor = System.Windows.Input.Cursors.Arrow
            DoSaveLayout = False
            AppErrorHandler(ex.Message, "DoSaveLayout1")
        End Try

        ' The Excel object is only checked for Nothing. Saving goes ahead only when an instance
        ' was found.
        If DoSaveLayout Then '// validations done; now bring up Excel to save the layout
            Dim xlApp As Object = Nothing

            Try
                Try
                    ' A failure here shows a message box and leaves xlApp Nothing, which fails the
                    ' save below.
                    xlApp = GetExcelApplication(Globals.ThisAddIn.WorkbookName)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("ERROR_ACQUIRING_EXCEL1_MODCOMMON_EXECUTEREPORT", "Error Acquiring Excel"))
                End Try

                If Not xlApp Is Nothing Then

                    ' The Silent flag is passed through, and a False result from DataSource
                    ' becomes this function's result.
                    If Not Me.DataSource.SaveLayout(Silent) Then DoSaveLayout = False

                    xlApp = Nothing
                Else
                    DoSaveLayout = False
                End If

                Me.Cursor = System.Windows.Input.Cursors.Arrow
            Catch ex As Exception
                Me.Cursor = System.Windows.Input.Cursors.Arrow
                DoSaveLayout = False
                AppErrorHandler(ex.Message, "DoSaveLayout2")
            Finally
                ' The reference is released, then a full collection is forced and finalizers are
                ' awaited so the Excel COM wrapper is finalized now.
                xlApp = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.WaitForFullGCComplete()
            End Try
        End If

    End Function

    Private Function GetSimpleRC(ByVal Name As String, ByVal Type As ReportColumn.ReportColumnType) As ReportColumnSimple
        ' rctNormal maps to Normal, and any other type maps to Spacer. IIf returns Object, which
        ' Option Strict Off lets convert implicitly.
        GetSimpleRC = New ReportColumnSimple(Name, IIf(Type = ReportColumn.ReportColumnType.rctNormal, ReportColumnSimple.eReportColumnSimpleType.Normal, ReportColumnSimple.eReportColumnSimpleType.Spacer))
    End Function

    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The three areas reload in a fixed order: measure columns, then left columns, then rows.
        LoadMeasureColumns()
        LoadLeftColumns()
        LoadRows()
    End Sub

    Private Sub tbThis_ContextMenu_SwitchSign_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim mi As MenuItem = sender
        ' The toggle comes from the context menu's PlacementTarget, reached through the menu
        ' item's Parent.
        Dim cm As ContextMenu = mi.Parent
        Dim tb As ToggleButton = cm.PlacementTarget
        Dim strName As String = tb.Content
        ' Underscores in the caption become spaces before the sign toggle. For example,
        ' "Net_Sales" is passed as "Net Sales".
        strName = strName.Replace("_", " ")
        DataSource.ToggleGroupSetSign(strName)
    End Sub

    Private Sub tbThis_ContextMenu_AddTextColumn_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim mi As MenuItem = sender
        Dim cm As ContextMenu = mi.Parent
        Dim tb As ToggleButton = cm.PlacementTarget

        ' The check prevents a second text-column panel for a field that is already selected.
        If Not tb.IsChecked = True Then
            tb.IsChecked = True
            AddPanelNew(ddcHostLeft, "LeftColumn", tb)
        End If
    End Sub
    Private Sub lstDataItems_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles lstDataItems.PreviewMouseRightButtonDown
        ' Marking the right button handled in the preview stage stops the list box from reacting
        ' to it.
        e.Handled = True
    End Sub
    Private Sub lstCustomItems_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
    End Sub
    Private Sub lstRowDataItems_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
    End Sub
    Private Sub lstRowCustomItems_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Opens the standard grouping border, or closes it if already open. Any other open border is
    ''' closed first: CloseBorderGrouping covers the custom grouping border, and
    ''' CloseBorderGroupingQ covers either quarters border.
    ''' </summary>
    Private Sub btnGrouping_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnGrouping.Click
        If Me.btnGrouping.Tag = "" Then
            If Me.btnGroupingCustom.Tag <> "" Then
                CloseBorderGrouping()
            End If
            If Me.btnQuarters.Tag <> "" Then
                CloseBorderGroupingQ()
            End If
            If Me.btnQuartersCustom.Tag <> "" Then
                CloseBorderGroupingQ()
            End If
            OpenBorderGrouping(False)
        Else
            CloseBorderGrouping()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors btnGrouping_Click for the custom list and opens the border with True instead of
    ''' False.
    ''' </summary>
    Private Sub btnGroupingCustom_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnGroupingCustom.Click
        If Me.btnGroupingCustom.Tag = "" Then
            If Me.btnGrouping.Tag <> "" Then
                CloseBorderGrouping()
            End If
            If Me.btnQuarters.Tag <> "" Then
                CloseBorderGroupingQ()
            End If
            If Me.btnQuartersCustom.Tag <> "" Then
                CloseBorderGroupingQ()
            End If
            OpenBorderGrouping(True)
        Else
            CloseBorderGrouping()
        End If
    End Sub

End Class
