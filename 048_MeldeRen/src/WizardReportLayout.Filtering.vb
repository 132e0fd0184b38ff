' Backs the filtering and selection parts of the report layout wizard: the data-filter slide-out
' with its list of allowed values, the search box over the item lists, the reporting-tree picker,
' and what happens when panels are dropped from the layout canvases. Open and closed states are
' kept in control Tag values: "X" means open or set, and Nothing or "" means closed, because VB
' treats Nothing as equal to "". The search predicate reads txtFilter.Text live. After a filter is
' attached or removed, a queued background call re-checks the toggle buttons of items that already
' have a panel on the current tab's canvas. Removing a panel finds its toggle button through the
' panel name stored in the button's Tag, then unchecks it.
Imports Evdavia.NET.ReportTreeInterfaces
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Media.Animation
Imports MeldeRen.Evdavia.Engines
Imports System.Collections.ObjectModel
Imports System.Windows.Markup

Partial Public Class WizardReportLayout
    Inherits UserControl

#Region " Controls "

    ''' <summary>
    ''' Fades the message box to transparent over 0.2 seconds but turns off hit testing at once, so
    ''' the fading box cannot catch clicks. It then removes the blocking rectangle and re-enables
    ''' the buttons that showing the message disabled.
    ''' </summary>
    Private Sub HideMessage()
        Dim animation As New DoubleAnimation(0,
                                     System.TimeSpan.FromSeconds(0.2))
        mcMain.BeginAnimation(Controls.Control.OpacityProperty, animation)
        mcMain.IsHitTestVisible = False

        rectBlockerMessage.Visibility = Windows.Visibility.Collapsed
        ToggleButtonsEnabled(Nothing, True)
        gridBottomLeftButtons.IsEnabled = True
    End Sub

    ''' <summary>
    ''' mcMain.Tag names a follow-up action to run once the message is dismissed. HideMessage runs
    ''' first so that the controls are enabled again before a panel is reopened. Any other or empty
    ''' Tag only closes the message.
    ''' </summary>
    Private Sub mcMain_OkClick(Input As String) Handles mcMain.OkClick
        HideMessage()

        If mcMain.Tag IsNot Nothing AndAlso Not String.IsNullOrEmpty(CType(mcMain.Tag, String)) Then
            Select Case CType(mcMain.Tag, String)
                Case "OpenRowGrouping1"
                    btnSelectR1_Click(btnSelectR1, New RoutedEventArgs)
                    Return
                Case "OpenFilterSetter"
                    btnSelectDataFilter_Click(btnSelectDataFilter, New RoutedEventArgs)
                    Return
            End Select
        End If
    End Sub
#End Region

#Region " Controls : Data Filter "

    ''' <summary>
    ''' Toggles between selecting and clearing the filter. A Nothing or "" Tag opens the selection
    ''' panel aimed at tbDataFilterDesc, and the button becomes "Clear". Otherwise Filter is reset
    ''' to "" and the description shows "(none)".
    ''' </summary>
    Private Sub btnSelectDataFilter_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSelectDataFilter.Click
        If btnSelectDataFilter.Tag = Nothing Then
            tbDataFilterDesc.Tag = "Filter"
            OpenSelectionPanel(False, tbDataFilterDesc, btnSelectDataFilter)
            btnSelectDataFilter.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            btnSelectDataFilter.Tag = "X"
        Else
            tbDataFilterDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            Filter = ""

            btnSelectDataFilter.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
            btnSelectDataFilter.Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The "X" Tag is what btnFilter_Click checks to decide that the next click should close the
    ''' setter.
    ''' </summary>
    Private Sub OpenBorderFilter()
        btnFilter.Tag = "X"
        ToggleButtonsEnabled(btnFilter, False)
        AnimateBorderFilter(True)
    End Sub

    ''' <summary>
    ''' A non-empty borderHeading.Tag means a selection panel is still open over the setter. It is
    ''' closed before the setter shrinks away.
    ''' </summary>
    Private Sub CloseBorderFilter()
        If borderHeading.Tag <> "" Then
            CloseSelectionPanel(False, False)
        End If

        AnimateBorderFilter(False)
        ToggleButtonsEnabled(btnFilter, True)
        btnFilter.Tag = ""
    End Sub

    ''' <summary>
    ''' The button's Tag records whether the values strip is open, so each click alternates between
    ''' opening and closing it.
    ''' </summary>
    Private Sub btnDataFilterValuesToggle_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnDataFilterValuesToggle.Click
        If btnDataFilterValuesToggle.Tag = Nothing Then
            OpenBorderFilterValues()
            btnDataFilterValuesToggle.Tag = "X"
        Else
            CloseBorderFilterValues()
            btnDataFilterValuesToggle.Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list from DataSource.FilterValues before it slides open, so it shows the
    ''' current collection even if that collection was replaced in the meantime.
    ''' </summary>
    Private Sub OpenBorderFilterValues()
        LoadFilterValues(DataSource.FilterValues)
        AnimateBorderFilterValues(True)
    End Sub

    Private Sub CloseBorderFilterValues()
        AnimateBorderFilterValues(False)
    End Sub

    ''' <summary>
    ''' Animates the height to 86 when opening and to 0 when closing, over 0.3 seconds. The Tag
    ''' mirrors which way it is heading.
    ''' </summary>
    Private Sub AnimateBorderFilterValues(Open As Boolean)
        Dim seconds As Double = 0.3

        Dim animation As DoubleAnimation
        If Open Then
            animation = New DoubleAnimation(86, System.TimeSpan.FromSeconds(seconds))

            borderValues.Tag = "X"
        Else
            animation = New DoubleAnimation(0, System.TimeSpan.FromSeconds(seconds))

            borderValues.Tag = Nothing
        End If

        borderValues.BeginAnimation(Border.HeightProperty, animation)
    End Sub

    ''' <summary>
    ''' Plays the storyboard that shows the value prompt, then puts the caret in the text box so
    ''' typing can start at once.
    ''' </summary>
    Private Sub btnAddValue_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnAddValue.Click
        CType(Resources("IntroValueAsker"), Storyboard).Begin(Me)
        txtNewValue.Focus()
    End Sub

    ''' <summary>
    ''' Clears the list before adding, so calling it again does not duplicate entries. Item order
    ''' follows the collection, which keeps list indices equal to collection indices.
    ''' </summary>
    Private Sub LoadFilterValues(FilterValues As System.Collections.ObjectModel.Collection(Of String))
        lstValues.Items.Clear()

        For Each sValue As String In FilterValues
            lstValues.Items.Add(sValue)
        Next
    End Sub

    ''' <summary>
    ''' Runs for both OK and Enter. The prompt is dismissed even when the text is empty. A single
    ''' character is upper-cased, so "a" is stored as "A", while "ab" stays as typed. The value is
    ''' added to the collection and the list together, which keeps their indices aligned for
    ''' deletion.
    ''' </summary>
    Private Sub ValueEntered()
        CType(Resources("OutroValueAsker"), Storyboard).Begin(Me)

        Dim sValue As String = txtNewValue.Text
        If sValue.Length > 0 Then
            If sValue.Length = 1 Then
                sValue = UCase(sValue)
            End If

            DataSource.FilterValues.Add(sValue)
            lstValues.Items.Add(sValue)
        End If

        ' Cleared so that the next time the prompt opens it starts empty.
        txtNewValue.Text = ""
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnOk.Click
        ValueEntered()
    End Sub

    ''' <summary>
    ''' PreviewKeyDown catches Enter before the text box handles it, so Enter submits the value
    ''' instead of being typed.
    ''' </summary>
    Private Sub txtNewValue_PreviewKeyDown(sender As System.Object, e As System.Windows.Input.KeyEventArgs) Handles txtNewValue.PreviewKeyDown
        If e.Key = System.Windows.Input.Key.Enter Then
            ValueEntered()
        End If
    End Sub

    ''' <summary>
    ''' Uses one index for both removals, which relies on lstValues and FilterValues holding the
    ''' same items in the same order. With nothing selected (-1), nothing is removed.
    ''' </summary>
    Private Sub btnDeleteValue_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnDeleteValue.Click
        If lstValues.SelectedIndex <> -1 Then
            DataSource.FilterValues.RemoveAt(lstValues.SelectedIndex)
            lstValues.Items.RemoveAt(lstValues.SelectedIndex)
        End If
    End Sub
#End Region

#Region " Animation Routines : Data Filter "

    ''' <summary>
    ''' Opening builds a fresh PropertySetter and animates the border to that control's Height.
    ''' Closing animates to 0. A new animation object is created on each call, and its Completed
    ''' handler decides whether to drop the child.
    ''' </summary>
    Private Sub AnimateBorderFilter(Open As Boolean)
        Dim seconds As Double = 0.3

        Dim animation As DoubleAnimation
        If Open Then
            Dim P As PropertySetter = CreateFilterControl()

            animation = New DoubleAnimation(P.Height, System.TimeSpan.FromSeconds(seconds))

            borderFilter.Tag = "X"
        Else
            animation = New DoubleAnimation(0, System.TimeSpan.FromSeconds(seconds))

            borderFilter.Tag = Nothing
        End If

        AddHandler animation.Completed, AddressOf BorderFilterAnimated
        borderFilter.BeginAnimation(Border.HeightProperty, animation)
    End Sub

    ''' <summary>
    ''' The child is discarded only if the Tag is still Nothing when the closing animation ends. If
    ''' the filter was reopened in the meantime, the Tag is "X" and the new setter is kept.
    ''' </summary>
    Private Sub BorderFilterAnimated(sender As System.Object, e As System.EventArgs)
        If IsNothing(borderFilter.Tag) Then
            borderFilter.Child = Nothing
        End If
    End Sub
#End Region

#Region " PropertySetter Routines : Data Filter "

    ''' <summary>
    ''' Seeds the setter with the current Filter text and DataSource.FilterValues. Its four events
    ''' are routed back to this class. The setter becomes the border's only child, replacing any
    ''' earlier setter, and the scale is reset to 1.
    ''' </summary>
    Private Function CreateFilterControl() As PropertySetter
        Dim P As PropertySetter = New PropertySetter

        P.InitPropertySetter(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_DATAFILTER", "Data Filter"), Filter, True, DataSource.FilterValues)
        P.Tag = "Filter"

        AddHandler P.CloseClick, AddressOf FilterCloseClick
        AddHandler P.SetClick, AddressOf FilterSetClick
        AddHandler P.ClearClick, AddressOf FilterClearClick
        AddHandler P.ValuesChanged, AddressOf FilterValuesChanged

        borderFilter.Child = P
        borderFilter.RenderTransform = New ScaleTransform(1, 1)

        Return P
    End Function

    ''' <summary>
    ''' Replaces the collection reference itself rather than copying items into it.
    ''' </summary>
    Private Sub FilterValuesChanged(NewValues As System.Collections.ObjectModel.Collection(Of String))
        DataSource.FilterValues = NewValues
    End Sub

    Private Sub FilterCloseClick()
        CloseBorderFilter()
    End Sub

    ''' <summary>
    ''' Shrinks the setter to make room, then opens the selection panel aimed at the control that
    ''' raised the event.
    ''' </summary>
    Private Sub FilterSetClick(sender As Object)
        AnimateSetterHeight(True)
        OpenSelectionPanel(False, sender, Nothing)
    End Sub

    ''' <summary>
    ''' Heights are 60 when Shorter is True and 150 otherwise, both animated over 0.4 seconds.
    ''' </summary>
    Private Sub AnimateSetterHeight(Shorter As Boolean)
        Dim animation As DoubleAnimation
        If Shorter Then
            animation = New DoubleAnimation(60, New Duration(System.TimeSpan.FromSeconds(0.4)))
        Else
            animation = New DoubleAnimation(150, New Duration(System.TimeSpan.FromSeconds(0.4)))
        End If

        borderFilter.BeginAnimation(Border.HeightProperty, animation)
    End Sub

    ''' <summary>
    ''' Empties both the setter's text box and the stored Filter, so the two agree.
    ''' </summary>
    Private Sub FilterClearClick(sender As PropertySetter)
        sender.SetTextboxValue("")
        Filter = ""
    End Sub
#End Region

#Region " Button Routines: Data Filter "

    ''' <summary>
    ''' Tag "" (or Nothing, which compares equal) means closed, so the click opens the setter. Any
    ''' other Tag closes it.
    ''' </summary>
    Private Sub btnFilter_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If btnFilter.Tag = "" Then
            OpenBorderFilter()
        Else
            CloseBorderFilter()
        End If
    End Sub
#End Region

#Region " Focus Indication "

    ''' <summary>
    ''' Plays the reverse storyboard for the previously highlighted area and the forward one for the
    ''' new area, then remembers the new area for next time.
    ''' </summary>
    Private Sub HighlightArea(Name As String)
        ToggleFocusIndication(gStrCurrentArea, False)
        ToggleFocusIndication(Name, True)

        gStrCurrentArea = Name
    End Sub

    ''' <summary>
    ''' Storyboard keys are built from the area name. For example, "Rows" maps to "HighlightRows" to
    ''' highlight and "HighlightRowsReverse" to unhighlight. Both keys must exist in Resources.
    ''' </summary>
    Private Sub ToggleFocusIndication(Name As String, Highlight As Boolean)
        Dim n As String = "Highlight" & Name
        If Highlight = False Then
            n = n & "Reverse"
        End If

        Dim s As Storyboard = CType(Resources(n), Storyboard)
        s.Begin(Me)
    End Sub
#End Region

#Region " Display Change Routines "
    ''' <summary>
    ''' Writes the shared width resources, so elements that pick up these keys show the wider item
    ''' buttons.
    ''' </summary>
    Private Sub btnLargeButtons_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnLargeButtons.Click
        Resources("ColumnTBWidth") = dblMaxItemWidth
        Resources("RowTBWidth") = dblMaxItemWidth
    End Sub

    Private Sub btnSmallButtons_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSmallButtons.Click
        Resources("ColumnTBWidth") = dblMinItemWidth
        Resources("RowTBWidth") = dblMinItemWidth
    End Sub

    Private Sub btnCloseSelection_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        CloseSelectionPanel(False, True)
    End Sub
#End Region

#Region " Filtering Routines "


    ''' <summary>
    ''' Enter in the search box behaves like the OK button.
    ''' </summary>
    Private Sub txtFilter_KeyDown(sender As System.Object, e As System.Windows.Input.KeyEventArgs) Handles txtFilter.KeyDown
        If e.Key = Input.Key.Enter Then
            btnOkSearch_Click(Me, New RoutedEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' A wait cursor is shown during the filter, and the arrow is restored afterwards.
    ''' </summary>
    Private Sub btnOkSearch_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnOkSearch.Click
        Me.Cursor = System.Windows.Input.Cursors.Wait
        ExecuteFilter()
        Me.Cursor = System.Windows.Input.Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Clearing the text before ExecuteFilter sends it down the remove-filter branch.
    ''' </summary>
    Private Sub btnCancelSearch_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnCancelSearch.Click
        Me.Cursor = System.Windows.Input.Cursors.Wait
        txtFilter.Text = ""
        ExecuteFilter()
        Me.Cursor = System.Windows.Input.Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Tab 0 filters the text items list, tab 1 filters the data and custom column lists, and every
    ''' other tab filters the row lists. Both branches set bTrigger, so a toggle re-sync is always
    ''' queued. It runs at Background priority, after the filtered lists have been refreshed.
    ''' </summary>
    Private Sub ExecuteFilter()
        Dim bTrigger As Boolean = False

        If txtFilter.Text.Length > 0 Then
            If tcRowColumns.SelectedIndex = 0 Then
                AttachFilter(lstDataItemsText)
            ElseIf tcRowColumns.SelectedIndex = 1 Then
                AttachFilter(lstDataItems)
                AttachFilter(lstCustomItems)
            Else

                AttachFilter(lstRowDataItems)
                AttachFilter(lstRowCustomItems)
            End If
            bTrigger = True
        Else
            If tcRowColumns.SelectedIndex = 0 Then
                RemoveFilter(lstDataItemsText)
            ElseIf tcRowColumns.SelectedIndex = 1 Then
                RemoveFilter(lstDataItems)
                RemoveFilter(lstCustomItems)
            Else
                RemoveFilter(lstRowDataItems)
                RemoveFilter(lstRowCustomItems)
            End If
            bTrigger = True
        End If

        If bTrigger Then
            Dim dlg As New TheDelegate(AddressOf LoadMeasureColumnsFilterDispatcher)
            ddcHost.Dispatcher.BeginInvoke(dlg,
                                           Windows.Threading.DispatcherPriority.Background)
        End If
    End Sub

    ''' <summary>
    ''' Empties the search text and removes the predicate from the current tab's lists. The null
    ''' checks let this run before those controls exist. A toggle re-sync is queued in the same way
    ''' as in ExecuteFilter.
    ''' </summary>
    Private Sub RemoveCurrentFilter(Index As Integer)
        If txtFilter IsNot Nothing Then
            txtFilter.Text = ""
        End If

        If tcRowColumns.SelectedIndex = 0 Then
            If lstDataItemsText IsNot Nothing Then
                RemoveFilter(lstDataItemsText)
            End If
        ElseIf tcRowColumns.SelectedIndex = 1 Then
            If lstDataItems IsNot Nothing Then
                RemoveFilter(lstDataItems)
            End If

            If lstCustomItems IsNot Nothing Then
                RemoveFilter(lstCustomItems)

            End If

        Else
            If lstRowDataItems IsNot Nothing Then
                RemoveFilter(lstRowDataItems)
            End If

            If lstRowCustomItems IsNot Nothing Then
                RemoveFilter(lstRowCustomItems)
            End If
        End If

        Dim dlg As New TheDelegate(AddressOf LoadMeasureColumnsFilterDispatcher)
        ddcHost.Dispatcher.BeginInvoke(dlg, Windows.Threading.DispatcherPriority.Background)

    End Sub

    ''' <summary>
    ''' Assigning a new predicate makes the view evaluate every item again. The predicate reads
    ''' txtFilter.Text when it runs, not when it is attached.
    ''' </summary>
    Private Sub AttachFilter(List As ListBox)
        List.Items.Filter = New Predicate(Of Object)(AddressOf FilterItems)
    End Sub

    Private Sub RemoveFilter(List As ListBox)
        If List.Items.Filter IsNot Nothing Then
            List.Items.Filter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Matches by case-insensitive substring on DisplayName, so "rev" matches "Net Revenue". An
    ''' empty search passes every item. With a search term, items that are not cReportLayoutItemData
    ''' are rejected.
    ''' </summary>
    Private Function FilterItems(param As Object) As Boolean
        Dim sFilter = txtFilter.Text

        Dim pItem = TryCast(param, cReportLayoutItemData)

        Dim bResult As Boolean = False

        If String.IsNullOrEmpty(sFilter) Then
            bResult = True
        ElseIf pItem IsNot Nothing AndAlso pItem.DisplayName.ToLower.Contains(sFilter.ToLower) Then
            bResult = True
        End If

        Return bResult
    End Function

    Private Sub LoadMeasureColumnsFilterDispatcher()
        LoadMeasureColumnsFilter()
    End Sub

    ''' <summary>
    ''' UpdateLayout forces the filtered lists to build their item visuals, so GetToggleButton can
    ''' find the buttons that follow. Each canvas's panels, other than spacers, then check the
    ''' matching button: ddcHostLeft for tab 0, ddcHost for tab 1, and ddcvHostRows otherwise. The
    ''' panel's Tag chooses which list to use.
    ''' </summary>
    Private Sub LoadMeasureColumnsFilter()
        If tcRowColumns.SelectedIndex = 0 Then
            Me.lstDataItemsText.UpdateLayout()
        ElseIf tcRowColumns.SelectedIndex = 1 Then
            Me.lstDataItems.UpdateLayout()
            Me.lstCustomItems.UpdateLayout()
        Else
            Me.lstRowDataItems.UpdateLayout()
            Me.lstRowCustomItems.UpdateLayout()
        End If

        If tcRowColumns.SelectedIndex = 0 Then
            For Each P As dragPanel In ddcHostLeft.Children
                If Not P.Name.StartsWith("ddPanelSp___Spacer") Then
                    If P.Tag = "LeftColumn" Then
                        UpdateGridButton(Me.lstDataItemsText, P.Name, P.Text)
                    End If
                End If
            Next
        ElseIf tcRowColumns.SelectedIndex = 1 Then
            For Each P As dragPanel In ddcHost.Children
                If Not P.Name.StartsWith("ddPanelSp___Spacer") Then
                    If P.Tag = "DataColumn" Then
                        UpdateGridButton(Me.lstDataItems, P.Name, P.Text)
                    ElseIf P.Tag = "CalcColumn" Then
                        UpdateGridButton(Me.lstCustomItems, P.Name, P.Text)
                    End If
                End If
            Next
        Else
            For Each P As dragPanelHoriz In ddcvHostRows.Children
                If Not P.Name.StartsWith("ddPanelSp___Spacer") Then
                    If P.Tag = "RowGroup" Then
                        UpdateGridButton(Me.lstRowDataItems, P.Name, P.Text)
                    ElseIf P.Tag = "RowGroupCustom" Then
                        UpdateGridButton(Me.lstRowCustomItems, P.Name, P.Text)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Matches an item's button to a panel by comparing caption text case-insensitively. The panel
    ''' name stored in the Tag is what the PanelRemoved handlers later use to find this button
    ''' again.
    ''' </summary>
    Private Sub UpdateGridButton(ByRef List As ListBox, PanelName As String, PanelHeader As String)
        For Each consumer As Object In List.Items
            Dim tb As ToggleButton = GetToggleButton(consumer, List)
            If tb IsNot Nothing AndAlso CType(tb.Content, String).ToLower = PanelHeader.ToLower Then
                tb.Tag = PanelName
                tb.IsChecked = True
            End If
        Next
    End Sub
#End Region

#Region " Reporting Tree Routines "

    ''' <summary>
    ''' With no tree chosen, shows a dialog listing the tree names and stores the choice only on OK.
    ''' Cancel leaves everything unchanged. With a tree chosen, the click clears it. Any exception,
    ''' including one from GetTrees, is reported through AppErrorHandler.
    ''' </summary>
    Private Sub btnSelectReportingTree_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSelectReportingTree.Click
        Try
            If btnSelectReportingTree.Tag = Nothing Then
                Using frmDlg = New frmInputSelect(GetTrees(GetReportingTreesPath),
                                                GetResValue("SELECT_A_REPORTING_TREE_WIZARDREPORTLAYOUT_BTNSELECTREPORTINGTREE_CLICK", "Select a Reporting Tree"))

                frmDlg.ShowDialog()

                If frmDlg.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    ReportingTreeField = frmDlg.InputValue

                    tbReportingTreeDesc.Text = ReportingTreeField
                    tbReportingTreeDesc.ToolTip = ReportingTreeField

                    btnSelectReportingTree.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
                    btnSelectReportingTree.Tag = "X"
                End If
                End Using
            Else
                ReportingTreeField = ""

                tbReportingTreeDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
                tbReportingTreeDesc.ToolTip = GetResValue("NONE2_WIZARDREPORTLAYOUT", "(none)")

                btnSelectReportingTree.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
                btnSelectReportingTree.Tag = Nothing
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message, GetResValue("SELECT_REPORTING_TREE_WIZARDREPORTLAYOUT_BTNSELECTREPORTINGTREE_CLICK", "Select Reporting Tree"))
        End Try
    End Sub

    ''' <summary>
    ''' Turns each full tree entry into a bare name by removing treePath and cutting at the last
    ''' dot. For example, treePath followed by "Sales.tree" becomes "Sales". An entry with no dot
    ''' makes Substring throw. The array size follows TreeList().Count, so an empty list gives an
    ''' empty array.
    ''' </summary>
    Function GetTrees(treePath As String) As String()
        Dim MGR As ReportTreeManager = New ReportTreeManager(treePath)
        Dim iCount As Integer = MGR.TreeList().Count
        Dim asTrees(iCount - 1) As String

        For index = 0 To iCount - 1
            Dim treefield As String = MGR.TreeList()(index)

            treefield = treefield.Replace(treePath, "")
            treefield = treefield.Substring(0, treefield.LastIndexOf("."))

            asTrees(index) = treefield
        Next

        Return asTrees
    End Function
#End Region

#Region " dragPanelCanvas / dragPanelCanvasHoriz / dragPanelCanvasVert "

    ''' <summary>
    ''' Any open grouping borders are closed first. Spacer panels are removed directly. For any
    ''' other panel, its toggle button is found by the name stored in the button's Tag, unchecked,
    ''' and passed to ClickToggleButton so the usual deselect logic runs. The search stops after the
    ''' first match.
    ''' </summary>
    Private Sub ddcHost_PanelRemoved(ByRef Panel As dragPanel)
        If btnGrouping.Tag <> "" Then
            CloseBorderGrouping()
        End If

        If btnQuarters.Tag <> "" Then
            CloseBorderGroupingQ()
        End If


        Dim sPanelName As String = Panel.Name
        Dim sControlType As String = CType(Panel.Tag, String)

        If sPanelName.Contains("ddPanelSp___Spacer") Then   'This is wehre we delete the spacer controls in the grid
            ddcHost.RemovePanel(sPanelName)
        Else
            For Each consumer As Object In GetListBox(sControlType).Items
                Dim tb As ToggleButton = GetToggleButton(consumer, sControlType)
                If tb IsNot Nothing Then
                    If CStr(tb.Tag) = sPanelName Then
                        tb.IsChecked = False
                        ClickToggleButton(tb, sControlType)
                        Exit For
                    End If
                End If
            Next
        End If

        txtInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Only the data and custom column lists are swept. Each checked button is unchecked and run
    ''' through ClickToggleButton as if the user had clicked it.
    ''' </summary>
    Private Sub ddcHost_RemoveAllPanels()
        If btnGrouping.Tag <> "" Then
            CloseBorderGrouping()
        End If
        If btnQuarters.Tag <> "" Then
            CloseBorderGroupingQ()
        End If

        For Each consumer As Object In lstDataItems.Items
            Dim tb As ToggleButton = GetToggleButton(consumer, "DataColumn")
            If tb IsNot Nothing Then
                If tb.IsChecked Then
                    tb.IsChecked = False
                    ClickToggleButton(tb, "DataColumn")
                End If
            End If
        Next

        For Each consumer As Object In lstCustomItems.Items
            Dim tb As ToggleButton = GetToggleButton(consumer, "CalcColumn")
            If tb IsNot Nothing Then
                If tb.IsChecked Then
                    tb.IsChecked = False
                    ClickToggleButton(tb, "CalcColumn")
                End If
            End If
        Next

        txtInfo.Text = ""
    End Sub



    ''' <summary>
    ''' Works like ddcHost_PanelRemoved, but spacer panels are removed from ddcHostLeft.
    ''' </summary>
    Private Sub ddcHostLeft_PanelRemoved(ByRef Panel As dragPanel)
        If btnGrouping.Tag <> "" Then
            CloseBorderGrouping()
        End If

        If btnQuarters.Tag <> "" Then
            CloseBorderGroupingQ()
        End If

        Dim sPanelName As String = Panel.Name
        Dim sControlType As String = CType(Panel.Tag, String)

        If sPanelName.Contains("ddPanelSp___Spacer") Then   'This is wehre we delete the spacer controls in the grid
            ddcHostLeft.RemovePanel(sPanelName)
        Else
            For Each consumer As Object In GetListBox(sControlType).Items
                Dim tb As ToggleButton = GetToggleButton(consumer, sControlType)
                If tb IsNot Nothing Then
                    If CStr(tb.Tag) = sPanelName Then
                        tb.IsChecked = False
                        ClickToggleButton(tb, sControlType)
                        Exit For
                    End If
                End If
            Next
        End If

        txtInfo.Text = ""
    End Sub

    ''' <summary>
    ''' Works like the other removal handlers, but for horizontal row panels, with spacers removed
    ''' from ddcvHostRows.
    ''' </summary>
    Private Sub ddcvHostRows_PanelRemoved(ByRef Panel As dragPanelHoriz)
        If btnGrouping.Tag <> "" Then
            CloseBorderGrouping()
        End If

        If btnQuarters.Tag <> "" Then
            CloseBorderGroupingQ()
        End If

        Dim sPanelName As String = Panel.Name
        Dim sControlType As String = CType(Panel.Tag, String)

        If sPanelName.Contains("ddPanelSp___Spacer") Then   'This is wehre we delete the spacer controls in the grid
            ddcvHostRows.RemovePanel(sPanelName)
        Else
            For Each consumer As Object In GetListBox(sControlType).Items
                Dim tb As ToggleButton = GetToggleButton(consumer, sControlType)
                If tb IsNot Nothing Then
                    If CStr(tb.Tag) = sPanelName Then
                        tb.IsChecked = False
                        ClickToggleButton(tb, sControlType)
                        Exit For
                    End If
                End If
            Next
        End If
        txtInfo.Text = ""
    End Sub
#End Region
End Class
