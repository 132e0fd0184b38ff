' Runs the filter and selection side of a report layout wizard control. It keeps a drop-down list
' of filter values in step with DataSource.FilterValues, hosts a PropertySetter for the data
' filter in a sliding sidebar, colours and highlights the current layout area, and narrows the
' item list boxes of the selected tab by a search text. Many toggles keep their open or closed
' state in a Tag, with "X" meaning open and Nothing or "" meaning closed. A search goes through
' ExecuteFilter, which attaches or removes a predicate on the current tab's list boxes and then
' queues LoadMeasureColumnsFilterDispatcher at background priority to re-check toggle buttons for
' panels already placed on the hosts. The PanelRemoved handlers work the other way, unchecking the
' toggle button that matches a removed panel.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class WizardReportLayoutMetro
    Inherits UserControl

#Region "Filter"
    ''' <summary>
    ''' The button's Tag is the open flag for the values border: Nothing means closed, so the click
    ''' opens it and sets "X"; any other Tag closes it and resets the flag.
    ''' </summary>
    Private Sub btnDataFilterValuesToggle_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDataFilterValuesToggle.Click
        If btnDataFilterValuesToggle.Tag = Nothing Then
            OpenBorderFilterValues()
            btnDataFilterValuesToggle.Tag = "X"
        Else
            CloseBorderFilterValues()
            btnDataFilterValuesToggle.Tag = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The list is refilled from DataSource.FilterValues on every open, so it shows the current
    ''' collection even if FilterValuesChanged replaced it while the border was closed.
    ''' </summary>
    Private Sub OpenBorderFilterValues()
        LoadFilterValues(DataSource.FilterValues)
        AnimateBorderFilterValues(True)
    End Sub
    Private Sub CloseBorderFilterValues()
        AnimateBorderFilterValues(False)
    End Sub
    ''' <summary>
    ''' Height goes to 86 when opening and to 0 when closing, over 0.3 seconds; borderValues.Tag
    ''' mirrors the state for other code.
    ''' </summary>
    Private Sub AnimateBorderFilterValues(Open As Boolean)
        Dim daValues As System.Windows.Media.Animation.DoubleAnimation
        Dim duration As Double = 0.3
        If Open Then
            daValues = New System.Windows.Media.Animation.DoubleAnimation(86, TimeSpan.FromSeconds(duration))
            borderValues.Tag = "X"
        Else
            daValues = New System.Windows.Media.Animation.DoubleAnimation(0, TimeSpan.FromSeconds(duration))
            borderValues.Tag = Nothing
        End If
        ' BeginAnimation replaces any height animation still running on borderValues, so a quick
        ' second toggle starts from the current height instead of jumping.
        borderValues.BeginAnimation(HeightProperty, daValues)
    End Sub
    Private Sub btnAddValue_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnAddValue.Click
        ' Plays the IntroValueAsker storyboard from the control's resources and focuses the text
        ' box so the user can type at once.
        CType(Me.Resources("IntroValueAsker"), System.Windows.Media.Animation.Storyboard).Begin(Me)
        txtNewValue.Focus()
    End Sub
    ''' <summary>
    ''' Items are added in collection order so that an index in lstValues is the same index in
    ''' DataSource.FilterValues; btnDeleteValue_Click depends on this.
    ''' </summary>
    Private Sub LoadFilterValues(FilterValues As Collections.ObjectModel.Collection(Of String))
        lstValues.Items.Clear()
        For Each MyValue In FilterValues
            lstValues.Items.Add(MyValue)
        Next
    End Sub
    ''' <summary>
    ''' Shared by the OK button and the Return key. The outro storyboard always plays and the text
    ''' box is always cleared, so an empty entry just closes the asker without adding anything.
    ''' </summary>
    Private Sub ValueEntered()
        CType(Me.Resources("OutroValueAsker"), System.Windows.Media.Animation.Storyboard).Begin(Me)
        Dim Value As String = txtNewValue.Text
        If Value.Length > 0 Then
            ' Only a one-character value is upper-cased, e.g. "a" is stored as "A" while "ab" is
            ' stored as typed.
            If Value.Length = 1 Then Value = UCase(Value)
            ' The value goes to the end of both the collection and the list, which keeps their
            ' indices aligned.
            DataSource.FilterValues.Add(Value)
            lstValues.Items.Add(Value)
        End If
        txtNewValue.Text = ""
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOk.Click
        ValueEntered()
    End Sub
#End Region
#Region "Values"
    ''' <summary>
    ''' PreviewKeyDown tunnels, so Return is seen here before the text box handles the key itself.
    ''' </summary>
    Private Sub txtNewValue_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtNewValue.PreviewKeyDown
        If e.Key = Key.Return Then
            ValueEntered()
        End If
    End Sub
    Private Sub btnDeleteValue_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDeleteValue.Click
        ' SelectedIndex is -1 when nothing is selected, so nothing is removed then.
        If lstValues.SelectedIndex <> -1 Then
            ' The collection entry is removed first; SelectedIndex still points to the same row
            ' because lstValues is unchanged until the next line.
            DataSource.FilterValues.RemoveAt(lstValues.SelectedIndex)
            lstValues.Items.RemoveAt(lstValues.SelectedIndex)
        End If
    End Sub
#End Region
#Region "Sidebar"
    ''' <summary>
    ''' Opening builds a fresh PropertySetter and grows borderFilter to that setter's Height;
    ''' closing shrinks it to 0. Both run over 0.3 seconds, and borderFilter.Tag records the state
    ''' for BorderFilterAnimated.
    ''' </summary>
    Private Sub AnimateBorderFilter(Open As Boolean)
        Dim daEnlarge As System.Windows.Media.Animation.DoubleAnimation
        Dim duration As Double = 0.3
        If Open Then
            Dim MySetter = CreateFilterControl()
            daEnlarge = New System.Windows.Media.Animation.DoubleAnimation(MySetter.Height, TimeSpan.FromSeconds(duration))
            borderFilter.Tag = "X"
        Else
            daEnlarge = New System.Windows.Media.Animation.DoubleAnimation(0, TimeSpan.FromSeconds(duration))
            borderFilter.Tag = Nothing
        End If
        ' The handler is attached to a new animation object on each call, so handlers do not pile
        ' up on one instance.
        AddHandler daEnlarge.Completed, AddressOf BorderFilterAnimated
        borderFilter.BeginAnimation(HeightProperty, daEnlarge)
    End Sub
    ''' <summary>
    ''' Runs when a borderFilter animation ends. The child is dropped only when Tag says closed, so
    ''' the setter stays visible while the border shrinks and is kept if the border was reopened.
    ''' </summary>
    Private Sub BorderFilterAnimated(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsNothing(borderFilter.Tag) Then
            borderFilter.Child = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The setter is created with the localized "Data Filter" title, the current Filter text and
    ''' DataSource.FilterValues. Its four events are wired here, and it is placed into borderFilter
    ''' with the render transform reset to an identity scale of 1.0 by 1.0.
    ''' </summary>
    Private Function CreateFilterControl() As PropertySetter
        Dim MySetter As New PropertySetter
        MySetter.InitPropertySetter(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_DATAFILTER", "Data Filter"), Filter, True, DataSource.FilterValues)
        MySetter.Tag = "Filter"
        AddHandler MySetter.CloseClick, AddressOf FilterCloseClick
        AddHandler MySetter.SetClick, AddressOf FilterSetClick
        AddHandler MySetter.ClearClick, AddressOf FilterClearClick
        AddHandler MySetter.ValuesChanged, AddressOf FilterValuesChanged
        borderFilter.Child = MySetter
        borderFilter.RenderTransform = New ScaleTransform(1.0, 1.0)
        Return MySetter
    End Function
    ''' <summary>
    ''' The whole collection is replaced rather than merged, so the setter's values become the
    ''' source that LoadFilterValues shows next.
    ''' </summary>
    Private Sub FilterValuesChanged(ByVal NewValues As Collections.ObjectModel.Collection(Of String))
        DataSource.FilterValues = NewValues
    End Sub
    Private Sub FilterCloseClick()
        CloseBorderFilter()
    End Sub
    ''' <summary>
    ''' The border is shrunk to 60 before the period selection panel opens, and the setter is passed
    ''' on as the sender.
    ''' </summary>
    Private Sub FilterSetClick(ByVal sender As Object)
        AnimateSetterHeight(True)
        OpenSelectionPanel(gridSelect_SelectionTypes.PeriodsForFilter, sender, Nothing)
    End Sub
    ''' <summary>
    ''' Shorter goes to 60 and otherwise to 150, over 0.4 seconds. This replaces any height
    ''' animation from AnimateBorderFilter on the same border.
    ''' </summary>
    Private Sub AnimateSetterHeight(Shorter As Boolean)
        Dim daGrow As System.Windows.Media.Animation.DoubleAnimation
        If Shorter Then
            daGrow = New System.Windows.Media.Animation.DoubleAnimation(60, New Duration(TimeSpan.FromSeconds(0.4)))
        Else
            daGrow = New System.Windows.Media.Animation.DoubleAnimation(150, New Duration(TimeSpan.FromSeconds(0.4)))
        End If
        borderFilter.BeginAnimation(HeightProperty, daGrow)
    End Sub
    ''' <summary>
    ''' Both the setter's text box and the Filter property are emptied, so the display and the
    ''' stored filter stay in agreement.
    ''' </summary>
    Private Sub FilterClearClick(ByVal sender As PropertySetter)
        sender.SetTextboxValue("")
        Filter = ""
    End Sub
    Private Sub btnFilter_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' A Tag equal to "" counts as closed, so the click opens the border; any other Tag closes
        ' it.
        If btnFilter.Tag = "" Then
            OpenBorderFilter()
        Else
            CloseBorderFilter()
        End If
    End Sub
#End Region
#Region "Gering"
    ''' <summary>
    ''' rectColorLeft.Tag set to "X" marks a colour animation as running, and a new colour change is
    ''' skipped until storyBoard_Complete clears it. The focus indication below still runs, so the
    ''' area switches even while colours are mid-animation.
    ''' </summary>
    Private Sub HighlightArea(Name As String)
        If Not rectColorLeft Is Nothing And Not rectColorRight Is Nothing Then
            If Not rectColorLeft.Tag = "X" Then
                rectColorLeft.Tag = "X"
                Dim sourceBrush As Brush = rectColorLeft.Fill
                Dim origBrush As SolidColorBrush = CType(sourceBrush, SolidColorBrush)
                ' One new brush is shared by both rectangles, so a single animation recolours both
                ' at once.
                Dim backgroundBrush As New SolidColorBrush
                rectColorLeft.Fill = backgroundBrush
                rectColorRight.Fill = backgroundBrush
                ' The storyboard can target the brush only by a registered name. The old
                ' registration is dropped first, and the exception on a first call, when no name
                ' is registered yet, is ignored.
                Try
                    UnregisterName("BrushNewColor")
                Catch ex As Exception
                End Try
                RegisterName("BrushNewColor", backgroundBrush)
                Dim ColorAnimation1 As New System.Windows.Media.Animation.ColorAnimation
                ColorAnimation1.Duration = TimeSpan.FromSeconds(0.3)
                ColorAnimation1.AutoReverse = False
                ColorAnimation1.From = origBrush.Color
                ' "Columns" and "TextColumns" get the same blue, "Rows" green, and any other name,
                ' including "NONE", black.
                Select Case Name
                    Case "Columns"
                        ColorAnimation1.To = System.Windows.Media.Color.FromRgb(38, 118, 234)   'Windows Blue
                    Case "Rows"
                        ColorAnimation1.To = System.Windows.Media.Color.FromRgb(0, 157, 24)  'Windows Green 
                    Case "TextColumns"
                        ColorAnimation1.To = System.Windows.Media.Color.FromRgb(38, 118, 234)
                    Case Else   'NONE
                        ColorAnimation1.To = Colors.Black
                End Select
                Dim storyBoard As New System.Windows.Media.Animation.Storyboard()
                storyBoard.Children.Add(ColorAnimation1)
                System.Windows.Media.Animation.Storyboard.SetTargetName(ColorAnimation1, "BrushNewColor")
                System.Windows.Media.Animation.Storyboard.SetTargetProperty(ColorAnimation1, New PropertyPath(SolidColorBrush.ColorProperty))
                AddHandler storyBoard.Completed, AddressOf storyBoard_Complete
                storyBoard.Begin(Me)
            End If
        End If
        ' The previous area's highlight is reversed before the new one plays, e.g. moving from
        ' "Rows" to "Columns" plays HighlightRowsReverse and then HighlightColumns; "NONE" on
        ' either side skips that step.
        If Not gStrCurrentArea = "NONE" Then
            ToggleFocusIndication(gStrCurrentArea, False)
        End If
        If Not Name = "NONE" Then
            ToggleFocusIndication(Name, True)
        End If
        gStrCurrentArea = Name
    End Sub
    Private Sub storyBoard_Complete(ByVal sender As System.Object, ByVal e As System.EventArgs)
        rectColorLeft.Tag = Nothing
    End Sub
    Private Sub ToggleFocusIndication(Name As String, Highlight As Boolean)
        ' The resource key is "Highlight" plus the area name, with "Reverse" appended to remove
        ' it, e.g. "HighlightColumnsReverse".
        Dim TheName = "Highlight" & Name
        If Highlight = False Then
            TheName += "Reverse"
        End If
        CType(Me.Resources(TheName), System.Windows.Media.Animation.Storyboard).Begin(Me)
    End Sub
#End Region
#Region "Wizard Selection"
    Private Sub btnCloseSelection_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        CloseSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns, True)
    End Sub
#End Region
#Region "Filtering"
    Private Sub txtFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtFilter.KeyDown
        ' Return runs the same path as the search OK button.
        If e.Key = Key.Return Then
            btnOkSearch_Click(Me, New RoutedEventArgs)
        End If
    End Sub
    Private Sub btnOkSearch_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOkSearch.Click
        Me.Cursor = Cursors.Wait
        'test this if we have a radio button
        If spGroupItems.Children.Count > 0 AndAlso TypeOf spGroupItems.Children(0) Is RadioButton Then
            spGroupItems.Tag = "NOEVENT"
            CType(spGroupItems.Children(0), RadioButton).IsChecked = True
        End If
        ' The wait cursor stays for the whole filter pass, including the queued refresh request.
        ExecuteFilter()
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub btnCancelSearch_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCancelSearch.Click
        Me.Cursor = Cursors.Wait
        'test this if we have a radio button
        If spGroupItems.Children.Count > 0 AndAlso TypeOf spGroupItems.Children(0) Is RadioButton Then
            spGroupItems.Tag = "NOEVENT"
            CType(spGroupItems.Children(0), RadioButton).IsChecked = True
        End If
        ' Cancel performs the same radio reset, then empties the search text so ExecuteFilter
        ' removes the filters instead of attaching them.
        txtFilter.Text = ""
        ExecuteFilter()
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Tab index 1 covers the text list, index 2 the data and custom lists, and any other index the
    ''' row lists. With text, a predicate is attached and txtFilter.Tag records the group as 1, 2 or
    ''' 3; with empty text, the predicates are removed. BlnChanged is set in both branches, so the
    ''' refresh is always queued.
    ''' </summary>
    Private Sub ExecuteFilter()
        Dim BlnChanged As Boolean = False
        If txtFilter.Text.Length > 0 Then
            If tcRowColumns.SelectedIndex = 1 Then
                AttachFilter(lstDataItemsText)
                txtFilter.Tag = 1
            ElseIf tcRowColumns.SelectedIndex = 2 Then
                AttachFilter(lstDataItems)
                AttachFilter(lstCustomItems)
                txtFilter.Tag = 2
            Else
                AttachFilter(lstRowDataItems)
                AttachFilter(lstRowCustomItems)
                txtFilter.Tag = 3
            End If
            BlnChanged = True
        Else
            If tcRowColumns.SelectedIndex = 1 Then
                RemoveFilter(lstDataItemsText)
            ElseIf tcRowColumns.SelectedIndex = 2 Then
                RemoveFilter(lstDataItems)
                RemoveFilter(lstCustomItems)
            Else
                RemoveFilter(lstRowDataItems)
                RemoveFilter(lstRowCustomItems)
            End If
            BlnChanged = True
        End If
        If BlnChanged Then
            Dim myDelegate As New TheDelegate(AddressOf LoadMeasureColumnsFilterDispatcher)
            ' Background priority lets the list boxes finish regenerating and laying out their
            ' filtered items before toggle buttons are looked up in them.
            ddcHost.Dispatcher.BeginInvoke(myDelegate, System.Windows.Threading.DispatcherPriority.Background)
        End If
    End Sub
    ''' <summary>
    ''' Index uses the same numbering as txtFilter.Tag: 1 for text, 2 for data and custom, anything
    ''' else for rows. The Nothing checks let it run even when those controls do not exist yet.
    ''' </summary>
    Private Sub RemoveCurrentFilter(ByVal Index As Integer)
        If Not txtFilter Is Nothing Then
            txtFilter.Text = ""
        End If
        If Index = 1 Then
            If Not lstDataItemsText Is Nothing Then
                RemoveFilter(lstDataItemsText)
            End If
        ElseIf Index = 2 Then
            If Not lstDataItems Is Nothing Then
                RemoveFilter(lstDataItems)
            End If
            If Not lstCustomItems Is Nothing Then
                RemoveFilter(lstCustomItems)
            End If
        Else    'DATA
            If Not lstRowDataItems Is Nothing Then
                RemoveFilter(lstRowDataItems)
            End If
            If Not lstRowCustomItems Is Nothing Then
                RemoveFilter(lstRowCustomItems)
            End If
        End If
        Dim myDelegate As New TheDelegate(AddressOf LoadMeasureColumnsFilterDispatcher)
        ddcHost.Dispatcher.BeginInvoke(myDelegate, System.Windows.Threading.DispatcherPriority.Background)
    End Sub
    Private Sub AttachFilter(ByVal List As ListBox)
        ' Assigning a predicate to the item collection makes WPF re-evaluate FilterItems for every
        ' item, so running again with new text re-filters the list.
        List.Items.Filter = CType(AddressOf FilterItems, Predicate(Of Object))
    End Sub
    Private Sub RemoveFilter(ByVal List As ListBox)
        ' Filter is cleared only when one is set, which avoids a needless refresh of an unfiltered
        ' list.
        If Not List.Items.Filter Is Nothing Then
            List.Items.Filter = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The current txtFilter text is read on every call. Empty text lets every item through.
    ''' Otherwise only cReportLayoutItemDataMetro items whose DisplayName contains the text,
    ''' ignoring case, pass, e.g. "rev" matches "Revenue"; any other item type is hidden.
    ''' </summary>
    Private Function FilterItems(ByVal param As Object) As Boolean
        Dim txtSearchText As String = txtFilter.Text
        Dim TheItem As Evdavia.Engines.cReportLayoutItemDataMetro = TryCast(param, Evdavia.Engines.cReportLayoutItemDataMetro)
        Dim blnRetVal As Boolean = False
        If String.IsNullOrEmpty(txtSearchText) Then
            blnRetVal = True
        Else
            If Not TheItem Is Nothing AndAlso TheItem.DisplayName.ToLower.Contains(txtSearchText.ToLower) Then
                blnRetVal = True
            End If
        End If
        Return blnRetVal
    End Function
    ''' <summary>
    ''' gBlnRemovingFilter is true only while the reload runs and is reset in Finally even on error;
    ''' errors go to AppErrorHandler rather than to the dispatcher.
    ''' </summary>
    Private Sub LoadMeasureColumnsFilterDispatcher()
        Try
            gBlnRemovingFilter = True
            LoadMeasureColumnsFilter()
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        Finally
            gBlnRemovingFilter = False
        End Try
    End Sub
    ''' <summary>
    ''' For the column and row tabs, the inner tab control is switched to tab 1 and then tab 0, with
    ''' a layout pass after each, and then restored to its original index. This puts both inner tabs
    ''' through layout before their list boxes are updated and scanned.
    ''' </summary>
    Private Sub LoadMeasureColumnsFilter()
        Dim OrigSelectedIndex As Integer
        If tcRowColumns.SelectedIndex = 1 Then
            lstDataItemsText.UpdateLayout()
        ElseIf tcRowColumns.SelectedIndex = 2 Then
            OrigSelectedIndex = tcColumns.SelectedIndex
            tcColumns.SelectedIndex = 1
            tcColumns.UpdateLayout()
            tcColumns.SelectedIndex = 0
            tcColumns.UpdateLayout()
            tcColumns.SelectedIndex = OrigSelectedIndex
            lstDataItems.UpdateLayout()
            lstCustomItems.UpdateLayout()
        Else
            OrigSelectedIndex = tcRows.SelectedIndex
            tcRows.SelectedIndex = 1
            tcRows.UpdateLayout()
            tcRows.SelectedIndex = 0
            tcRows.UpdateLayout()
            tcRows.SelectedIndex = OrigSelectedIndex
            lstRowDataItems.UpdateLayout()
            lstRowCustomItems.UpdateLayout()
        End If
        If tcRowColumns.SelectedIndex = 1 Then
            ' Spacer panels are skipped, and only panels whose Tag matches the tab's list are used
            ' to re-check that list's toggle buttons.
            For Each MyPanel As dragPanel In ddcHostLeft.Children
                If Not MyPanel.Name.StartsWith("ddPanelSp___Spacer") Then
                    If MyPanel.Tag = "LeftColumn" Then
                        UpdateGridButton(lstDataItemsText, MyPanel.Name, MyPanel.Text)
                    End If
                End If
            Next
        ElseIf tcRowColumns.SelectedIndex = 2 Then
            For Each MyPanel As dragPanel In ddcHost.Children
                If Not MyPanel.Name.StartsWith("ddPanelSp___Spacer") Then
                    If MyPanel.Tag = "DataColumn" Then
                        UpdateGridButton(lstDataItems, MyPanel.Name, MyPanel.Text)
                    ElseIf MyPanel.Tag = "CalcColumn" Then
                        UpdateGridButton(lstCustomItems, MyPanel.Name, MyPanel.Text)
                    End If
                End If
            Next
        Else
            For Each MyPanel As dragPanelHoriz In ddcvHostRows.Children
                If Not MyPanel.Name.StartsWith("ddPanelSp___Spacer") Then
                    If MyPanel.Tag = "RowGroup" Then
                        UpdateGridButton(lstRowDataItems, MyPanel.Name, MyPanel.Text)
                    ElseIf MyPanel.Tag = "RowGroupCustom" Then
                        UpdateGridButton(lstRowCustomItems, MyPanel.Name, MyPanel.Text)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The button content is compared to the panel header ignoring case. Matching buttons are
    ''' checked and get the panel name in Tag, while non-matching buttons are left as they are and
    ''' never unchecked. Items for which no toggle button is returned are skipped.
    ''' </summary>
    Private Sub UpdateGridButton(ByRef List As ListBox, ByVal PanelName As String, ByVal PanelHeader As String)
        Dim MyToggleButton As Primitives.ToggleButton
        For Each item In List.Items
            MyToggleButton = GetToggleButton(item, List)
            If Not IsNothing(MyToggleButton) AndAlso CStr(MyToggleButton.Content).ToLower = PanelHeader.ToLower Then
                MyToggleButton.Tag = PanelName
                MyToggleButton.IsChecked = True
            End If
        Next
    End Sub
#End Region
    Private Sub btnSelectReportingTree_Click(sender As Object, e As RoutedEventArgs) Handles btnSelectReportingTree.Click
        Try
            ' A Tag of Nothing means no reporting tree is chosen, so the click opens the picker.
            ' Any other Tag clears the choice and restores the "(none)" text and the Select
            ' caption.
            If btnSelectReportingTree.Tag = Nothing Then    'no RT selected
                ' Using disposes the dialog form once it is closed. ReportingTreeField and the
                ' button state change only when the dialog returns OK.
                Using MyForm = New frmInputSelect(GetTreeNamesList, GetResValue("SELECT_A_REPORTING_TREE_WIZARDREPORTLAYOUT_BTNSELECTREPORTINGTREE_CLICK", "Select a Reporting Tree"))
                    MyForm.ShowDialog()
                    If MyForm.DialogResult = Forms.DialogResult.OK Then
                        ReportingTreeField = MyForm.InputValue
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
    ''' Open grouping borders are closed first, a non-empty Tag meaning open. A spacer panel is only
    ''' removed from the host. For any other panel, the list chosen by the panel's Tag is searched
    ''' for the toggle button whose second content equals the panel's RawData; only the first match
    ''' is unchecked and passed to ClickToggleButton.
    ''' </summary>
    Private Sub ddcHost_PanelRemoved(ByRef Panel As dragPanel)
        If Not btnGrouping.Tag = "" Then
            CloseBorderGrouping()
        End If
        If Not btnQuarters.Tag = "" Then
            CloseBorderGroupingQ()
        End If
        Dim PanelName As String = Panel.Name
        Dim PanelText As String = Panel.RawData
        Dim PanelTag As String = Panel.Tag
        If PanelName.Contains("ddPanelSp___Spacer") Then
            ddcHost.RemovePanel(PanelName)
        Else
            Dim ContentTwo As String
            Dim MyToggleButton As Primitives.ToggleButton
            For Each item In GetListBox(PanelTag).Items
                MyToggleButton = GetToggleButton(item, PanelTag)
                If Not IsNothing(MyToggleButton) Then
                    ContentTwo = ToggleButtonExtra.GetContentTwo(MyToggleButton)
                    Dim Name As String = CStr(MyToggleButton.Tag)
                    If PanelText = ContentTwo Then
                        MyToggleButton.IsChecked = False
                        ClickToggleButton(MyToggleButton, PanelTag)
                        Exit For
                    End If
                End If
            Next
        End If
        txtInfo.Text = ""
    End Sub
    ''' <summary>
    ''' Every checked data and calc toggle button is unchecked and passed to ClickToggleButton, and
    ''' unchecked ones are left alone. An open GroupingCenterMetro is then refreshed from
    ''' lstDataItems so its selections match.
    ''' </summary>
    Private Sub ddcHost_RemoveAllPanels()
        Dim MyToggleButton As Primitives.ToggleButton
        For Each item In lstDataItems.Items
            MyToggleButton = GetToggleButton(item, "DataColumn")
            If Not IsNothing(MyToggleButton) Then
                If MyToggleButton.IsChecked Then
                    MyToggleButton.IsChecked = False
                    ClickToggleButton(MyToggleButton, "DataColumn")
                End If
            End If
        Next
        For Each item In lstCustomItems.Items
            MyToggleButton = GetToggleButton(item, "CalcColumn")
            If Not IsNothing(MyToggleButton) Then
                If MyToggleButton.IsChecked Then
                    MyToggleButton.IsChecked = False
                    ClickToggleButton(MyToggleButton, "CalcColumn")
                End If
            End If
        Next
        txtInfo.Text = ""
        If Not borderGrouping.Child Is Nothing AndAlso TypeOf borderGrouping.Child Is GroupingCenterMetro Then
            CType(borderGrouping.Child, GroupingCenterMetro).RefreshSelections(lstDataItems)
        End If
    End Sub
#Region "ddcHostLeft"
    ''' <summary>
    ''' Same steps as ddcHost_PanelRemoved, for panels removed from ddcHostLeft; spacer panels are
    ''' removed from that host.
    ''' </summary>
    Private Sub ddcHostLeft_PanelRemoved(ByRef Panel As dragPanel)
        If Not btnGrouping.Tag = "" Then
            CloseBorderGrouping()
        End If
        If Not btnQuarters.Tag = "" Then
            CloseBorderGroupingQ()
        End If
        Dim PanelName As String = Panel.Name
        Dim PanelText As String = Panel.RawData
        Dim PanelTag As String = Panel.Tag
        If PanelName.Contains("ddPanelSp___Spacer") Then
            ddcHostLeft.RemovePanel(PanelName)
        Else
            Dim ContentTwo As String
            Dim MyToggleButton As Primitives.ToggleButton
            For Each item In GetListBox(PanelTag).Items
                MyToggleButton = GetToggleButton(item, PanelTag)
                If Not IsNothing(MyToggleButton) Then
                    ContentTwo = ToggleButtonExtra.GetContentTwo(MyToggleButton)
                    Dim Name As String = CStr(MyToggleButton.Tag)
                    If PanelText = ContentTwo Then
                        MyToggleButton.IsChecked = False
                        ClickToggleButton(MyToggleButton, PanelTag)
                        Exit For
                    End If
                End If
            Next
        End If
        txtInfo.Text = ""
    End Sub
#End Region
#Region "ddcvHostRows"
    ''' <summary>
    ''' Same steps as ddcHost_PanelRemoved, for horizontal panels removed from ddcvHostRows; spacer
    ''' panels are removed from that host.
    ''' </summary>
    Private Sub ddcvHostRows_PanelRemoved(ByRef Panel As dragPanelHoriz)
        If Not btnGrouping.Tag = "" Then
            CloseBorderGrouping()
        End If
        If Not btnQuarters.Tag = "" Then
            CloseBorderGroupingQ()
        End If
        Dim PanelName As String = Panel.Name
        Dim PanelText As String = Panel.RawData
        Dim PanelTag As String = Panel.Tag
        If PanelName.Contains("ddPanelSp___Spacer") Then
            ddcvHostRows.RemovePanel(PanelName)
        Else
            Dim ContentTwo As String
            Dim MyToggleButton As Primitives.ToggleButton
            For Each item In GetListBox(PanelTag).Items
                MyToggleButton = GetToggleButton(item, PanelTag)
                If Not IsNothing(MyToggleButton) Then
                    ContentTwo = ToggleButtonExtra.GetContentTwo(MyToggleButton)
                    Dim Name As String = CStr(MyToggleButton.Tag)
                    If PanelText = ContentTwo Then
                        MyToggleButton.IsChecked = False
                        ClickToggleButton(MyToggleButton, PanelTag)
                        Exit For
                    End If
                End If
            Next
        End If
        txtInfo.Text = ""
    End Sub
#End Region
End Class
