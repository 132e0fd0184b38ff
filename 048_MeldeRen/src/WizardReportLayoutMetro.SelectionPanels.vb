' Handles the wizard's selection overlay for report properties. Buttons and property-setter
' controls call OpenSelectionPanel with a selection type and a target control. The click handler
' for the matching toggle list then calls CloseSelectionPanel, which reads the checked toggle,
' fades the overlay out and returns a value/display pair. The handler writes the display text into
' the control held in rectBlocker.Tag and stores the pair in the report property named by that
' control's Tag string ("PageField", "Filter", "Segments", "RowGrouping1" to "RowGrouping3"). Tags
' also serve as state flags: a button Tag of Nothing or "X" chooses between select and clear, and
' a border Tag tells the height-animation completion handlers whether to drop their child control.
Option Explicit On

Imports Evdavia.NET.Publishing.BroadSpectrum

Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports Evdavia.NET.WpfUi.Publishing
Imports Evdavia.NET.WinUI.ReportingTrees

Imports ValmeVex.Data.ALC

Partial Public Class WizardReportLayoutMetro
    Inherits UserControl
    Implements iMenuChild

    ''' <summary>
    ''' Re-enables the controls that were blocked while choosing. Unless Cancel is set, it hides the
    ''' list for the given type and scans every item's toggle: a checked toggle's ContentTwo and
    ''' Content become elements 0 and 1 of the result, and each toggle is unchecked so the next
    ''' opening starts clean. If several toggles are checked, the last one in list order wins. On
    ''' cancel, or when nothing is checked, both elements stay empty strings, and callers store them
    ''' as they are.
    ''' </summary>
    Private Function CloseSelectionPanel(selectionType As gridSelect_SelectionTypes, Optional Cancel As Boolean = False) As String()
        With Me
            .gridSelect.IsHitTestVisible = False
            ' CloseBorderPageField and CloseBorderRowGrouping2 read an empty heading tag as
            ' meaning no panel is open, so clearing it here keeps them from closing the panel a
            ' second time.
            .borderHeading.Tag = ""
            .btnClearAllRowsColumns.IsHitTestVisible = True
            .btnAddSpacerRows.IsHitTestVisible = True
            .canvasTopButtons.IsEnabled = True

            ' Two slots: index 0 is the stored value and index 1 is the text shown to the user.
            Dim txt(1) As String
            txt(0) = ""
            txt(1) = ""

            If Cancel Then
                ' The cancel path puts the button kept in canvasTopButtons.Tag back to its Select
                ' caption and a Nothing tag. btnSelectPageField_Click and btnSelectR2_Click test
                ' that same state to choose between select and clear.
                If Me.canvasTopButtons.Tag IsNot Nothing Then
                    CType(Me.canvasTopButtons.Tag, Button).Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
                    CType(Me.canvasTopButtons.Tag, Button).Tag = Nothing
                End If
            Else
                ' Only the list matching selectionType is read. RowSets and GroupByFields have
                ' their own lists, and every other type uses lstDataItemsSelect.
                If selectionType = gridSelect_SelectionTypes.RowSets Then
                    .lstRowSetsSelect.Visibility = Windows.Visibility.Hidden
                    For Each rowSet In .lstRowSetsSelect.Items
                        ' Items for which GetToggleButton returns no toggle are skipped.
                        Dim selectToggle As ToggleButton = GetToggleButton(rowSet, .lstRowSetsSelect)
                        If Not IsNothing(selectToggle) Then
                            ' GetValueOrDefault treats an indeterminate (Nothing) state as
                            ' unchecked.
                            If selectToggle.IsChecked.GetValueOrDefault <> False Then
                                txt(0) = selectToggle.GetValue(ToggleButtonExtra.ContentTwoProperty)
                                txt(1) = selectToggle.Content
                            End If
                            selectToggle.IsChecked = False
                        End If
                    Next
                ElseIf selectionType = gridSelect_SelectionTypes.GroupByFields Then
                    .lstHorizontalGroupByItemsSelect.Visibility = Windows.Visibility.Hidden
                    For Each groupingField In .lstHorizontalGroupByItemsSelect.Items
                        Dim selectToggle As ToggleButton = GetToggleButton(groupingField, .lstHorizontalGroupByItemsSelect)
                        If Not IsNothing(selectToggle) Then
                            If selectToggle.IsChecked.GetValueOrDefault <> False Then
                                txt(0) = selectToggle.GetValue(ToggleButtonExtra.ContentTwoProperty)
                                txt(1) = selectToggle.Content
                            End If
                            selectToggle.IsChecked = False
                        End If
                    Next
                Else
                    .lstDataItemsSelect.Visibility = Windows.Visibility.Hidden
                    For Each dataItem In .lstDataItemsSelect.Items
                        Dim selectToggle As ToggleButton = GetToggleButton(dataItem, .lstDataItemsSelect)
                        If Not IsNothing(selectToggle) Then
                            If selectToggle.IsChecked.GetValueOrDefault <> False Then
                                txt(0) = selectToggle.GetValue(ToggleButtonExtra.ContentTwoProperty)
                                txt(1) = selectToggle.Content
                            End If
                            selectToggle.IsChecked = False
                        End If
                    Next
                End If
            End If

            ' The overlay fades to zero opacity over 200 ms. List visibility and gridSelect.Tag
            ' are reset only in daOpacityClose_Completed, so gridSelect.Tag holds the closing type
            ' until the fade ends, while the result is returned at once.
            Dim da As New DoubleAnimation(0, TimeSpan.FromMilliseconds(200))
            AddHandler da.Completed, AddressOf daOpacityClose_Completed
            .gridSelect.Tag = selectionType
            .gridSelect.BeginAnimation(UIElement.OpacityProperty, da)
            Return txt
        End With
    End Function

    ''' <summary>
    ''' Runs when the fade finishes. It hides all three lists whichever one was shown, collapses the
    ''' blocker message and clears gridSelect.Tag.
    ''' </summary>
    Private Sub daOpacityClose_Completed(ByVal sender As Object, ByVal e As EventArgs)
        Me.lstRowSetsSelect.Visibility = Windows.Visibility.Hidden
        Me.lstHorizontalGroupByItemsSelect.Visibility = Windows.Visibility.Hidden
        Me.lstDataItemsSelect.Visibility = Windows.Visibility.Hidden
        Me.rectBlockerMessage.Visibility = Windows.Visibility.Collapsed
        Me.gridSelect.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Shortens names longer than 20 characters to their first 18 plus "...", so a 25-character
    ''' name becomes 21 characters. Names of 20 characters or fewer pass through unchanged. Callers
    ''' put the full text in the tooltip.
    ''' </summary>
    Private Function TrimLongGroupingName(Name As String) As String
        Dim maxCharacters As Integer = 20
        Dim newName As String = ""
        If Len(Name) > maxCharacters Then
            newName = Left(Name, maxCharacters - 2) & "..."
        Else
            newName = Name
        End If
        TrimLongGroupingName = newName
    End Function

    ''' <summary>
    ''' Handler for the data-item list. It takes the pair from CloseSelectionPanel, shows the
    ''' display text on the control held in rectBlocker.Tag and saves the pair into the report
    ''' property named by that control's Tag.
    ''' </summary>
    Private Sub ToggleButtonSelect_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Try
            '1) Get selection

            Dim selected As String() = Me.CloseSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns)
            Dim selectionValue As String = selected(0)
            Dim selectionDisplay As String = selected(1)

            ' Declared as Object so the same late-bound calls (.Text, .Tooltip, .Tag, .CloseMe)
            ' work on whichever control the tag holds. Anything that is not a PropertySetter or
            ' TextBlock is cast as a TextBox, and a failed cast or missing member ends in the
            ' Catch.
            Dim objctButton As Object
            Dim closeOnSave As Boolean
            ' A PropertySetter receives the untrimmed display text through SetTextboxValue. Plain
            ' text controls get the trimmed form, with the full name as the tooltip.
            If TypeOf Me.rectBlocker.Tag Is PropertySetter Then
                objctButton = CType(Me.rectBlocker.Tag, PropertySetter)
                objctButton.SetTextboxValue(selectionDisplay)

            ElseIf TypeOf Me.rectBlocker.Tag Is TextBlock Then
                objctButton = CType(Me.rectBlocker.Tag, TextBlock)
                objctButton.Text = TrimLongGroupingName(selectionDisplay)
                objctButton.Tooltip = selectionDisplay
            Else
                objctButton = CType(Me.rectBlocker.Tag, TextBox)
                objctButton.Text = TrimLongGroupingName(selectionDisplay)
                objctButton.Tooltip = selectionDisplay
            End If

            ' closeOnSave is True on every path, so a PropertySetter target is closed after every
            ' save.
            closeOnSave = True
            ' Filter stores only the value, while the other keys store both value and display. A
            ' tag that matches no case leaves every property unchanged, though the target's text
            ' has already been updated.
            Select Case CStr(objctButton.Tag)
                Case "PageField"
                    Me.PageField = selectionValue
                    Me.PageFieldDisplay = selectionDisplay
                Case "Filter"
                    Me.Filter = selectionValue
                Case "Segments"
                    Me.SegmentField = selectionValue
                    Me.SegmentFieldDisplay = selectionDisplay
                Case "RowGrouping1"
                    Me.RowGroupingField1 = selectionValue
                    Me.RowGroupingField1Display = selectionDisplay
                    ' Choosing the first row grouping reloads the group set from the data source.
                    ' It then switches tcRowColumns to tab index 3 and replaces the tbSetFirst
                    ' prompt with the tcRows area.
                    Me.DataSource.ReloadGroupSet(Me.RowGroupingField1, Me.RowGroupingField1Display)
                    Me.tcRowColumns.SelectedIndex = 3
                    Me.tbSetFirst.Visibility = Windows.Visibility.Collapsed
                    Me.tcRows.Visibility = Windows.Visibility.Visible

                Case "RowGrouping2"
                    Me.RowGroupingField2 = selectionValue
                    Me.RowGroupingField2Display = selectionDisplay

                Case "RowGrouping3"
                    Me.RowGroupingField3 = selectionValue
                    Me.RowGroupingField3Display = selectionDisplay

            End Select

            If closeOnSave = True And TypeOf Me.rectBlocker.Tag Is PropertySetter Then
                objctButton.CloseMe()
            End If

        Catch ex As Exception
            ' Only the exception message reaches AppErrorHandler, and any properties assigned
            ' before the failure stay assigned.
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handler for the row-set list, with the same flow as ToggleButtonSelect_Click. Only the
    ''' RowGrouping1 key stores anything, and it reloads a row set rather than a group set. For any
    ''' other target the text changes but no property does.
    ''' </summary>
    Private Sub ToggleButtonRowSetSelect_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Try
            '1) Get selection

            Dim selected As String() = Me.CloseSelectionPanel(gridSelect_SelectionTypes.RowSets)
            Dim selectionValue As String = selected(0)
            Dim selectionDisplay As String = selected(1)

            Dim objctButton As Object
            Dim closeOnSave As Boolean
            If TypeOf Me.rectBlocker.Tag Is PropertySetter Then
                objctButton = CType(Me.rectBlocker.Tag, PropertySetter)
                objctButton.SetTextboxValue(selectionDisplay)

            ElseIf TypeOf Me.rectBlocker.Tag Is TextBlock Then
                objctButton = CType(Me.rectBlocker.Tag, TextBlock)
                objctButton.Text = TrimLongGroupingName(selectionDisplay)
                objctButton.Tooltip = selectionDisplay
            Else
                objctButton = CType(Me.rectBlocker.Tag, TextBox)
                objctButton.Text = TrimLongGroupingName(selectionDisplay)
                objctButton.Tooltip = selectionDisplay
            End If

            closeOnSave = True
            Select Case CStr(objctButton.Tag)
                Case "RowGrouping1"
                    Me.RowGroupingField1 = selectionValue
                    Me.RowGroupingField1Display = selectionDisplay
                    Me.DataSource.ReloadRowSet(Me.RowGroupingField1, Me.RowGroupingField1Display)
                    Me.tcRowColumns.SelectedIndex = 3
                    Me.tbSetFirst.Visibility = Windows.Visibility.Collapsed
                    Me.tcRows.Visibility = Windows.Visibility.Visible

            End Select

            If closeOnSave = True And TypeOf Me.rectBlocker.Tag Is PropertySetter Then
                objctButton.CloseMe()
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handler for the group-by list. It reads the GroupByFields list and applies the same key
    ''' switch as ToggleButtonSelect_Click, using selected(0) and selected(1) directly.
    ''' </summary>
    Private Sub ToggleButtonGroupBySelect_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Try
            Dim selected As String() = Me.CloseSelectionPanel(gridSelect_SelectionTypes.GroupByFields)


            Dim objctButton As Object
            Dim closeOnSave As Boolean
            If TypeOf Me.rectBlocker.Tag Is PropertySetter Then
                objctButton = CType(Me.rectBlocker.Tag, PropertySetter)
                objctButton.SetTextboxValue(selected(1))
            ElseIf TypeOf Me.rectBlocker.Tag Is TextBlock Then
                objctButton = CType(Me.rectBlocker.Tag, TextBlock)
                objctButton.Text = TrimLongGroupingName(selected(1))
                objctButton.Tooltip = selected(1)
            Else
                objctButton = CType(Me.rectBlocker.Tag, TextBox)
                objctButton.Text = TrimLongGroupingName(selected(1))
                objctButton.Tooltip = selected(1)

            End If

            closeOnSave = True
            ' btnSelectColumnGroup_Click and CreateSegmentsControl both tag their targets
            ' "Segments", so this switch is the path that fills SegmentField.
            Select Case CStr(objctButton.Tag)
                Case "PageField"
                    Me.PageField = selected(0)
                    Me.PageFieldDisplay = selected(1)
                Case "Filter"
                    Me.Filter = selected(0)
                Case "Segments"
                    Me.SegmentField = selected(0)
                    Me.SegmentFieldDisplay = selected(1)

                Case "RowGrouping1"
                    Me.RowGroupingField1 = selected(0)
                    Me.RowGroupingField1Display = selected(1)
                    Me.DataSource.ReloadGroupSet(Me.RowGroupingField1, Me.RowGroupingField1Display)
                    Me.tcRowColumns.SelectedIndex = 3
                    Me.tbSetFirst.Visibility = Windows.Visibility.Collapsed
                    Me.tcRows.Visibility = Windows.Visibility.Visible

                Case "RowGrouping2"
                    Me.RowGroupingField2 = selected(0)
                    Me.RowGroupingField2Display = selected(1)

                Case "RowGrouping3"
                    Me.RowGroupingField3 = selected(0)
                    Me.RowGroupingField3Display = selected(1)

            End Select

            If closeOnSave = True And TypeOf Me.rectBlocker.Tag Is PropertySetter Then
                objctButton.CloseMe()
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try


    End Sub


    Private Sub RowToggleButtonSelect_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Works as a toggle on the button's Tag. Nothing opens the data-item panel for the page field
    ''' and relabels the button Clear; "X" resets the field, its display value and the description
    ''' text, and returns the button to Select.
    ''' </summary>
    Private Sub btnSelectPageField_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnSelectPageField.Click
        If Me.btnSelectPageField.Tag = Nothing Then
            ' The selection handlers switch on this "PageField" tag when this text block is the
            ' target.
            Me.tbPageFieldDesc.Tag = "PageField"
            Me.OpenSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns, Me.tbPageFieldDesc, Me.btnSelectPageField)
            Me.btnSelectPageField.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            Me.btnSelectPageField.Tag = "X"
        Else
            Me.tbPageFieldDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            Me.PageField = ""
            Me.PageFieldDisplay = ""
            Me.btnSelectPageField.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
            Me.btnSelectPageField.Tag = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Opens the page-field editor without checking whether it is already open.
    ''' </summary>
    Private Sub btnTemp_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.OpenBorderPageField()

    End Sub

    ''' <summary>
    ''' Marks the test button open with "X" before the editor is built. btnTestPageField_Click reads
    ''' this tag to choose between open and close.
    ''' </summary>
    Private Sub OpenBorderPageField()
        Me.btnTestPageField.Tag = "X"
        Me.ToggleButtonsEnabled(Me.btnTestPageField, False)
        AnimateBorderPageField(True)
    End Sub
    ''' <summary>
    ''' Closes any open selection panel first so none stays open after the editor collapses. That
    ''' call is not a cancel, so checked toggles are read and unchecked, and the result is
    ''' discarded. Setting the tag back to "" lets the next test-button click reopen the editor.
    ''' </summary>
    Private Sub CloseBorderPageField()
        ' A Nothing tag compares equal to "" in this test, so only a non-empty heading tag counts
        ' as an open panel.
        If Me.borderHeading.Tag <> "" Then
            Me.CloseSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns)
        End If

        AnimateBorderPageField(False)
        Me.ToggleButtonsEnabled(Me.btnTestPageField, True)
        Me.btnTestPageField.Tag = ""
    End Sub

    ''' <summary>
    ''' Opening builds a new PropertySetter and grows the border to that control's Height over 0.3
    ''' s, while closing shrinks it to 0. The border Tag records the requested state ("X" for open,
    ''' Nothing for closed) for BorderPageFieldAnimated.
    ''' </summary>
    Private Sub AnimateBorderPageField(ByVal Open As Boolean)
        Dim animationDuration As Double = 0.3
        Dim animationHeightExpand As DoubleAnimation
        If Open Then
            Dim pf As PropertySetter = CreatePageFieldControl()
            animationHeightExpand = New DoubleAnimation(pf.Height, TimeSpan.FromSeconds(animationDuration))
            Me.borderPageField.Tag = "X"
        Else
            animationHeightExpand = New DoubleAnimation(0, TimeSpan.FromSeconds(animationDuration))
            Me.borderPageField.Tag = Nothing
        End If

        ' Each call creates a new animation with its own handler, so handlers do not pile up on a
        ' single object.
        AddHandler animationHeightExpand.Completed, AddressOf BorderPageFieldAnimated
        Me.borderPageField.BeginAnimation(StackPanel.HeightProperty, animationHeightExpand)
    End Sub
    ''' <summary>
    ''' Reads the Tag when an animation finishes and removes the child only if the last request was
    ''' to close. If the editor was reopened in the meantime, the tag is "X" and the new control
    ''' stays.
    ''' </summary>
    Private Sub BorderPageFieldAnimated(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsNothing(Me.borderPageField.Tag) Then
            Me.borderPageField.Child = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the page-field setter seeded with the current PageField and tags it "PageField" so
    ''' the selection handlers store into PageField. It hooks the setter's close, set and clear
    ''' events, replaces any existing child of the border and resets the border's scale to 1 by 1.
    ''' </summary>
    Private Function CreatePageFieldControl() As PropertySetter
        Dim pageFieldControl As New PropertySetter()
        pageFieldControl.InitPropertySetter(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_PAGEFIELD", "Report Filter"), Me.PageField, False, Nothing)
        pageFieldControl.Tag = "PageField"
        AddHandler pageFieldControl.CloseClick, AddressOf PageFieldCloseClick
        AddHandler pageFieldControl.SetClick, AddressOf PageFieldSetClick
        AddHandler pageFieldControl.ClearClick, AddressOf PageFieldClearClick
        Me.borderPageField.Child = pageFieldControl
        Me.borderPageField.RenderTransform = New ScaleTransform(1, 1)
        Return pageFieldControl
    End Function
    Private Sub PageFieldCloseClick()
        Me.CloseBorderPageField()
    End Sub
    ''' <summary>
    ''' Passes the setter itself as the target with no button to relabel. When it is the control
    ''' held in rectBlocker.Tag, the handlers call its CloseMe after saving.
    ''' </summary>
    Private Sub PageFieldSetClick(ByVal sender As Object)
        Me.OpenSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns, sender, Nothing)
    End Sub
    ''' <summary>
    ''' Empties the setter's text and the PageField value.
    ''' </summary>
    Private Sub PageFieldClearClick(ByVal sender As PropertySetter)
        sender.SetTextboxValue("")
        Me.PageField = ""
    End Sub

    ''' <summary>
    ''' An unset (Nothing) Tag equals "" in this comparison, so the first click opens the editor.
    ''' OpenBorderPageField then sets "X", and CloseBorderPageField sets it back to "".
    ''' </summary>
    Private Sub btnTestPageField_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        If Me.btnTestPageField.Tag = "" Then
            Me.OpenBorderPageField()
        Else
            Me.CloseBorderPageField()
        End If

    End Sub

    ''' <summary>
    ''' Unlike the page-field button, this one always opens the group-by panel; a separate button
    ''' does the clearing.
    ''' </summary>
    Private Sub btnSelectColumnGroup_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSelectColumnGroup.Click
        Me.tbGroupColumnsDesc.Tag = "Segments"
        Me.OpenSelectionPanel(gridSelect_SelectionTypes.GroupByFields, Me.tbGroupColumnsDesc, Me.btnSelectColumnGroup)
    End Sub

    ''' <summary>
    ''' Resets the segment field and its display value, and shows the (none) caption.
    ''' </summary>
    Private Sub btnClearColumnGroup_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.tbGroupColumnsDesc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
        Me.SegmentField = ""
        Me.SegmentFieldDisplay = ""
    End Sub

    ''' <summary>
    ''' Uses the same open/close height animation as AnimateBorderPageField, driven by
    ''' borderSegments.Tag and building a Segments setter.
    ''' </summary>
    Private Sub AnimateBorderSegments(ByVal Open As Boolean)
        Dim animationDuration As Double = 0.3
        Dim animationHeightExpand As DoubleAnimation
        If Open Then
            Dim pf As PropertySetter = CreateSegmentsControl()
            animationHeightExpand = New DoubleAnimation(pf.Height, TimeSpan.FromSeconds(animationDuration))
            Me.borderSegments.Tag = "X"
        Else
            animationHeightExpand = New DoubleAnimation(0, TimeSpan.FromSeconds(animationDuration))
            Me.borderSegments.Tag = Nothing
        End If

        AddHandler animationHeightExpand.Completed, AddressOf BorderSegmentsAnimated
        Me.borderSegments.BeginAnimation(StackPanel.HeightProperty, animationHeightExpand)
    End Sub
    Private Sub BorderSegmentsAnimated(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsNothing(Me.borderSegments.Tag) Then
            Me.borderSegments.Child = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Seeds the setter with the current SegmentField and tags it "Segments", the key the group-by
    ''' handler stores into SegmentField.
    ''' </summary>
    Private Function CreateSegmentsControl() As PropertySetter
        Dim segmentsControl As New PropertySetter()
        segmentsControl.InitPropertySetter(GetResValue("EVDAVIAWIZARD_REPORTLAYOUT_GROUPBY", "Group By"), Me.SegmentField, False, Nothing)
        segmentsControl.Tag = "Segments"
        AddHandler segmentsControl.CloseClick, AddressOf SegmentsCloseClick
        AddHandler segmentsControl.SetClick, AddressOf SegmentsSetClick
        AddHandler segmentsControl.ClearClick, AddressOf SegmentsClearClick
        Me.borderSegments.Child = segmentsControl
        Me.borderSegments.RenderTransform = New ScaleTransform(1, 1)
        Return segmentsControl
    End Function
    Private Sub SegmentsCloseClick()
    End Sub
    ''' <summary>
    ''' Opens the group-by panel with the setter as the target and no button.
    ''' </summary>
    Private Sub SegmentsSetClick(ByVal sender As Object)
        Me.OpenSelectionPanel(gridSelect_SelectionTypes.GroupByFields, sender, Nothing)
    End Sub
    Private Sub SegmentsClearClick(ByVal sender As PropertySetter)
        sender.SetTextboxValue("")
        Me.SegmentField = ""
    End Sub

    ''' <summary>
    ''' Opens the row-set panel straight away when no first grouping is set or no rows are hosted
    ''' yet. Otherwise it asks first, because a new set removes the existing rows.
    ''' </summary>
    Private Sub btnSelectR1_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSelectR1.Click
        Try

            Me.tbRowGroup1Desc.Tag = "RowGrouping1"

            ' Or evaluates both sides, and either an empty RowGroupingField1 or zero children in
            ' ddcvHostRows is enough to skip the question.
            If String.IsNullOrEmpty(Me.RowGroupingField1) Or Me.ddcvHostRows.Children.Count = 0 Then
                Me.OpenSelectionPanel(gridSelect_SelectionTypes.RowSets, Me.tbRowGroup1Desc, Me.btnSelectR1)
            Else
                ' The key "RowGrouping1Set" and the description block go to AskQuestion together
                ' with the caption, message and button texts. RowGrouping1Set below opens the
                ' panel and clears the layout for such a target.
                AskQuestion(GetResValue("EVDAVIAWIZARD_SELECTROWSET", "Select Row Set") + ":",
                            GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUTMETRO_CONFIRMSELECTNEWSET", "Selecting a new row set will remove all rows from this layout. Are you sure you want to select a new set?"),
                            "RowGrouping1Set",
                            Me.tbRowGroup1Desc,
                            GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUTMETRO_CONFIRMSELECTNEWSET_OK", "ok"),
                            GetResValue("EVDAVIAWIZARD_WIZARDREPORTLAYOUTMETRO_CONFIRMSELECTNEWSET_CANCEL", "cancel"))
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the row-set panel for the given target. It then clears all rows and columns by calling
    ''' the clear button's click handler directly with a new RoutedEventArgs.
    ''' </summary>
    Private Sub RowGrouping1Set(ByRef ObjectTag As Object)
        Me.OpenSelectionPanel(gridSelect_SelectionTypes.RowSets, ObjectTag, Nothing)
        Me.btnClearAllRowsColumns_Click(Me.btnClearAllRowsColumns, New RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' ObjectTag is late bound and must offer SetTextboxValue. Clears its text and
    ''' RowGroupingField1, then the whole layout.
    ''' </summary>
    Private Sub RowGrouping1Clear(ByRef ObjectTag As Object)
        ObjectTag.SetTextboxValue("")
        Me.RowGroupingField1 = ""
        Me.btnClearAllRowsColumns_Click(Me.btnClearAllRowsColumns, New RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' The same select/clear toggle as btnSelectPageField_Click, applied to the second row grouping
    ''' with the data-item panel.
    ''' </summary>
    Private Sub btnSelectR2_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnSelectR2.Click
        If Me.btnSelectR2.Tag = Nothing Then
            Me.tbRowGroup2Desc.Tag = "RowGrouping2"
            Me.OpenSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns, Me.tbRowGroup2Desc, Me.btnSelectR2)
            Me.btnSelectR2.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")
            Me.btnSelectR2.Tag = "X"
        Else
            Me.tbRowGroup2Desc.Text = GetResValue("NONE1_WIZARDREPORTLAYOUT", "(none)")
            Me.RowGroupingField2 = ""
            Me.RowGroupingField2Display = ""
            Me.btnSelectR2.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
            Me.btnSelectR2.Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Marks btnRowGrouping2 open with "X", calls ToggleButtonsEnabled with False and starts the
    ''' border opening.
    ''' </summary>
    Private Sub OpenBorderRowGrouping2()
        Me.btnRowGrouping2.Tag = "X"
        Me.ToggleButtonsEnabled(Me.btnRowGrouping2, False)
        AnimateBorderRowGrouping2(True)
    End Sub
    ''' <summary>
    ''' Closes any open selection panel before collapsing the border and calls ToggleButtonsEnabled
    ''' with True. It then resets the button's tag to "" and unchecks it so its pressed look matches
    ''' the closed state.
    ''' </summary>
    Private Sub CloseBorderRowGrouping2()
        If Me.borderHeading.Tag <> "" Then
            Me.CloseSelectionPanel(gridSelect_SelectionTypes.OthersMaybeTheseAreColumns)
        End If

        AnimateBorderRowGrouping2(False)
        Me.ToggleButtonsEnabled(Me.btnRowGrouping2, True)
        Me.btnRowGrouping2.Tag = ""
        Me.btnRowGrouping2.IsChecked = False
    End Sub

End Class
