' Drives the drop-down grouping panel hosted in borderGrouping and applies its selections to the
' data-item list. Four toggle buttons open either a GroupingCenter or a GroupingCenterQuarters,
' and opening one first closes whichever other panel is open. The open state lives in each
' button's Tag ("X" when open, "" when closed) and in borderGrouping.Tag. The hosted control
' raises events that return here; each handler walks the realized items of GetListBox(""), finds
' each item's "tbThis" toggle button and flips it through ClickToggleButton. After a group
' selection, ddcHost is checked, and the measure columns are cleared when only spacer panels
' remain.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Partial Public Class WizardReportLayout
    Inherits UserControl

    ''' <summary>
    ''' A Tag of "" means this panel is closed. Any open grouping or quarters panel is closed first,
    ''' because both kinds share borderGrouping and the new control replaces its Child.
    ''' </summary>
    Private Sub btnQuarters_Click(sender As Object, e As RoutedEventArgs) Handles btnQuarters.Click
        If btnQuarters.Tag = "" Then
            ' CloseBorderGrouping resets both grouping buttons together, so calling it for either
            ' of them is enough.
            If btnGrouping.Tag <> "" Then CloseBorderGrouping()
            If btnGroupingCustom.Tag <> "" Then CloseBorderGrouping()
            ' Closing the custom quarters panel first leaves only this quarters button marked once
            ' it opens.
            If btnQuartersCustom.Tag <> "" Then CloseBorderGroupingQ()
            OpenBorderGroupingQ(False)
        Else
            CloseBorderGroupingQ()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of btnQuarters_Click for the custom quarters button, passing True so this button
    ''' records the open state.
    ''' </summary>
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
    ''' Custom picks which of the two buttons records the open state with Tag "X". The other button
    ''' stays unmarked, and the animation then builds and shows the panel.
    ''' </summary>
    Private Sub OpenBorderGrouping(ByVal Custom As Boolean)

        If Custom Then
            btnGroupingCustom.Tag = "X"
            btnGroupingCustom.IsChecked = True
        Else
            btnGrouping.Tag = "X"
            btnGrouping.IsChecked = True
        End If

        AnimateBorderGrouping(True, Custom)
    End Sub

    ''' <summary>
    ''' Both buttons are reset whichever one was open, so the next click on either sees Tag "" and
    ''' opens again. The Child is removed only later, when the closing animation completes.
    ''' </summary>
    Private Sub CloseBorderGrouping()
        AnimateBorderGrouping(False)
        btnGrouping.IsChecked = False
        btnGrouping.Tag = ""
        btnGroupingCustom.IsChecked = False
        btnGroupingCustom.Tag = ""
    End Sub

    Private Sub OpenBorderGroupingQ(ByVal Custom As Boolean)

        If Custom Then
            btnQuartersCustom.Tag = "X"
            btnQuartersCustom.IsChecked = True
        Else
            btnQuarters.Tag = "X"
            btnQuarters.IsChecked = True
        End If

        AnimateBorderGroupingQ(True, Custom)
    End Sub

    Private Sub CloseBorderGroupingQ()
        AnimateBorderGroupingQ(False)
        btnQuarters.IsChecked = False
        btnQuarters.Tag = ""
        btnQuartersCustom.IsChecked = False
        btnQuartersCustom.Tag = ""
    End Sub

    ''' <summary>
    ''' Opening builds a fresh GroupingCenterQuarters as the border's Child and animates
    ''' borderGrouping.Height to that control's Height over 0.3 seconds. Closing animates Height to
    ''' 0. borderGrouping.Tag serves as the open flag: it holds the border's Canvas.Top while open
    ''' and Nothing once closed, and BorderGroupingAnimated reads it on completion.
    ''' </summary>
    Private Sub AnimateBorderGroupingQ(ByVal Open As Boolean, Optional ByVal Custom As Boolean = False)
        'Should've done this to begin with but isn't that what it's like.
        Dim cont As GroupingCenterQuarters
        Dim anim As DoubleAnimation
        Dim totalTime As Double = 0.3

        If Open Then 'Opening
            cont = CreateGroupingControlQ()
            Dim _top As Double = borderGrouping.GetValue(Canvas.TopProperty)
            anim = New DoubleAnimation(cont.Height, TimeSpan.FromSeconds(totalTime))
            borderGrouping.Tag = _top
        Else 'Closing
            anim = New DoubleAnimation(0, TimeSpan.FromSeconds(totalTime))
            borderGrouping.Tag = Nothing
        End If

        ' The completion handler reads Tag at that moment rather than the Open argument. If a
        ' closing animation completes after the panel has been reopened, Tag is set again and the
        ' new child is kept.
        AddHandler anim.Completed, AddressOf BorderGroupingAnimated
        ' BeginAnimation replaces any animation already running on Height and starts from the
        ' current animated value. A close followed straight away by an open therefore continues
        ' smoothly from the present height.
        borderGrouping.BeginAnimation(FrameworkElement.HeightProperty, anim)
    End Sub

    ''' <summary>
    ''' Same as AnimateBorderGroupingQ but hosts a GroupingCenter. Both write the same
    ''' borderGrouping Height and Tag, so only one kind of panel is shown at a time.
    ''' </summary>
    Private Sub AnimateBorderGrouping(ByVal Open As Boolean, Optional ByVal Custom As Boolean = False)
        'Should've done this to begin with but isn't that what it's like.
        Dim cont As GroupingCenter
        Dim anim As DoubleAnimation
        Dim totalTime As Double = 0.3

        If Open Then 'Opening
            cont = CreateGroupingControl()
            Dim _top As Double = borderGrouping.GetValue(Canvas.TopProperty)
            anim = New DoubleAnimation(cont.Height, TimeSpan.FromSeconds(totalTime))
            borderGrouping.Tag = _top
        Else 'Closing
            anim = New DoubleAnimation(0, TimeSpan.FromSeconds(totalTime))
            borderGrouping.Tag = Nothing
        End If

        AddHandler anim.Completed, AddressOf BorderGroupingAnimated
        borderGrouping.BeginAnimation(FrameworkElement.HeightProperty, anim)
    End Sub

    ''' <summary>
    ''' Builds the panel over the default list box; the second InitGroupingCenter argument is True
    ''' only when that list box is named lstDataItemsText. Each event of the control is routed to a
    ''' handler below. The RenderTransform is reset to an identity ScaleTransform, so the new child
    ''' starts unscaled.
    ''' </summary>
    Private Function CreateGroupingControl() As GroupingCenter

        Dim cont As New GroupingCenter()
        Dim lb As ListBox = GetListBox("")
        cont.InitGroupingCenter(lb, lb.Name = "lstDataItemsText")
        AddHandler cont.CloseClick, AddressOf GroupingCloseClick
        AddHandler cont.SelectAll, AddressOf GroupingSelectAll
        AddHandler cont.DeselectAll, AddressOf GroupingDeselectAll
        AddHandler cont.GroupSelect, AddressOf GroupingGroupSelect
        AddHandler cont.MultiGroupSelect, AddressOf GroupingMultiGroupSelect
        borderGrouping.Child = cont
        borderGrouping.RenderTransform = New ScaleTransform(1, 1)

        Return cont
    End Function

    ''' <summary>
    ''' Quarter variant of CreateGroupingControl, wiring close, quarter and half events instead of
    ''' the select events.
    ''' </summary>
    Private Function CreateGroupingControlQ() As GroupingCenterQuarters
        'Should've done this to begin with but isn't that what it's like.
        Dim cont As New GroupingCenterQuarters()
        Dim lb As ListBox = GetListBox("")
        cont.InitGroupingCenter(lb, lb.Name = "lstDataItemsText")
        AddHandler cont.CloseClick, AddressOf GroupingQCloseClick
        AddHandler cont.QuarterSelect, AddressOf GroupingQuarterClick
        AddHandler cont.HalfSelect, AddressOf GroupingHalfClick
        borderGrouping.Child = cont
        borderGrouping.RenderTransform = New ScaleTransform(1, 1)

        Return cont
    End Function

    ''' <summary>
    ''' Text names the group, and Quarter is "1" to "4". The quarter becomes a list of its three
    ''' months as two-digit strings, and each realized item that IsGroupItem matches to Text with a
    ''' group value in that list is switched to the Checked state.
    ''' </summary>
    Private Sub GroupingQuarterClick(Text As String, Quarter As String, Checked As Boolean)
        Mouse.SetCursor(Cursors.Wait)

        'Determine first/last month of quarter selected
        Dim _startMonth As Integer = 0
        Dim _endMonth As Integer = 0
        Dim _ArrayGroupItems As String = ""

        Select Case Quarter
            Case "1"
                _startMonth = 1
            Case "2"
                _startMonth = 4
            Case "3"
                _startMonth = 7
            Case "4"
                _startMonth = 10
        End Select
        ' Example: Quarter "2" gives start 4, end 6 and the list "04,05,06". Any other Quarter
        ' value leaves start at 0, giving "00,01,02".
        _endMonth = _startMonth + 2
        For N As Integer = _startMonth To _endMonth
            ' Months under 10 get a leading zero. DoesArrayContain compares strings exactly, so a
            ' group value of "4" would not match "04".
            _ArrayGroupItems = _ArrayGroupItems + IIf(N < 10, "0" & N, N & "") '0` or 1
            If (N <> _endMonth) Then _ArrayGroupItems = _ArrayGroupItems + ","
        Next

        'Here we go
        For Each item In GetListBox("").Items
            Dim tb As System.Windows.Controls.Primitives.ToggleButton = Nothing

            'Figure out if the item is in the text box
            'Easy way: container from item
            Dim LBoxItem As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(item)
            If Not IsNothing(LBoxItem) Then
                Dim dt As DataTemplate = LBoxItem.ContentTemplate
                ' The button is found by name in the item's template, reached through the
                ' container's first visual child. That child must be a Border whose Child is the
                ' ContentPresenter, or the cast fails.
                Dim cp As ContentPresenter = CType(VisualTreeHelper.GetChild(LBoxItem, 0), Border).Child
                tb = dt.FindName("tbThis", cp)
                Dim ContentThis As String = CStr(tb.Content)
                Dim ContentTwo As String = ToggleButtonExtra.GetContentTwo(tb)
                Dim OutGroupItem As String = ""

                ' IsGroupItem is given the item's two contents. When it returns True, OutGroupItem
                ' is read as the item's group value and tested against the month list.
                If modCommon.IsGroupItem(Text, ContentThis, ContentTwo, OutGroupItem) Then
                    If DoesArrayContain(_ArrayGroupItems, OutGroupItem) Then
                        ' Only buttons whose state differs are changed, so ClickToggleButton runs
                        ' once per real change and never for an item already in the wanted state.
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
            End If

        Next

        Mouse.SetCursor(Cursors.Arrow)
    End Sub

    ''' <summary>
    ''' Splits on commas and compares each part exactly, case and leading zeros included. For
    ''' example, "05" is found in "04,05,06" but "5" is not.
    ''' </summary>
    Private Function DoesArrayContain(ByVal StringArray As String, ByVal value As String) As Boolean
        Dim _items() As String = StringArray.Split(","c)

        For I As Integer = 0 To _items.Length - 1
            If _items(I) = value Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Works like GroupingQuarterClick but for half-years: "1" selects months 01 to 06 and "2"
    ''' selects 07 to 12.
    ''' </summary>
    Private Sub GroupingHalfClick(Text As String, Half As String, Checked As Boolean)
        Mouse.SetCursor(Cursors.Wait)

        'Determine first/last month of half selected
        Dim _startMonth As Integer = 0
        Dim _endMonth As Integer = 0
        Dim _ArrayGroupItems As String = ""

        Select Case Half
            Case "1"
                _startMonth = 1
            Case "2"
                _startMonth = 7
        End Select
        ' Example: Half "2" gives an end of 7 + 5 = 12 and the list "07,08,09,10,11,12". Any other
        ' value gives "00" to "05".
        _endMonth = _startMonth + 5
        For N As Integer = _startMonth To _endMonth
            _ArrayGroupItems = _ArrayGroupItems + IIf(N < 10, "0" & N, N & "") '0` or 1
            If (N <> _endMonth) Then _ArrayGroupItems = _ArrayGroupItems + ","
        Next

        'Here we go
        For Each item In GetListBox("").Items
            Dim tb As ToggleButton = Nothing

            'Figure out if the item is in the text box
            'Easy way: container from item
            Dim LBoxItem As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(item)
            If Not IsNothing(LBoxItem) Then
                Dim dt As DataTemplate = LBoxItem.ContentTemplate
                Dim cp As ContentPresenter = CType(VisualTreeHelper.GetChild(LBoxItem, 0), Border).Child
                tb = dt.FindName("tbThis", cp)
                Dim ContentThis As String = CStr(tb.Content)
                Dim ContentTwo As String = ToggleButtonExtra.GetContentTwo(tb)
                Dim OutGroupItem As String = ""

                If modCommon.IsGroupItem(Text, ContentThis, ContentTwo, OutGroupItem) Then
                    If DoesArrayContain(_ArrayGroupItems, OutGroupItem) Then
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
            End If

        Next

        Mouse.SetCursor(Cursors.Arrow)
    End Sub

    ''' <summary>
    ''' Runs when a Height animation finishes. A Nothing Tag means the last request was a close, so
    ''' the collapsed child is dropped; an open panel keeps its child.
    ''' </summary>
    Private Sub BorderGroupingAnimated(ByVal sender As Object, ByVal e As EventArgs)

        If IsNothing(borderGrouping.Tag) Then borderGrouping.Child = Nothing

    End Sub

    Private Sub GroupingCloseClick()
        CloseBorderGrouping()
    End Sub

    Private Sub BorderGroupingAnimatedQ(ByVal sender As Object, ByVal e As EventArgs)
        If IsNothing(borderGrouping.Tag) Then borderGrouping.Child = Nothing
    End Sub

    Private Sub GroupingQCloseClick()
        CloseBorderGroupingQ()
    End Sub

    ''' <summary>
    ''' Checks every realized item's button that is still unchecked, calling ClickToggleButton for
    ''' each change. Items without a generated container are left as they are.
    ''' </summary>
    Private Sub GroupingSelectAll()
        Mouse.SetCursor(Cursors.Wait)
        For Each item In GetListBox("").Items
            Dim tb As System.Windows.Controls.Primitives.ToggleButton = Nothing
            'Figure out if the item is in the text box
            'Easy way: container from item
            Dim LBoxItem As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(item)
            If Not IsNothing(LBoxItem) Then
                Dim dt As DataTemplate = LBoxItem.ContentTemplate
                Dim cp As ContentPresenter = CType(VisualTreeHelper.GetChild(LBoxItem, 0), Border).Child
                tb = dt.FindName("tbThis", cp)
                If Not tb.IsChecked Then
                    tb.IsChecked = True
                    ClickToggleButton(tb, "")
                End If
            End If
        Next

        Mouse.SetCursor(Cursors.Arrow)
    End Sub

    ''' <summary>
    ''' Reverse of GroupingSelectAll: only buttons currently checked are unchecked and passed to
    ''' ClickToggleButton.
    ''' </summary>
    Private Sub GroupingDeselectAll()
        Mouse.SetCursor(Cursors.Wait)

        For Each item In GetListBox("").Items
            Dim tb As System.Windows.Controls.Primitives.ToggleButton = Nothing
            'Figure out if the item is in the text box
            'Easy way: container from item
            Dim LBoxItem As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(item)
            If Not IsNothing(LBoxItem) Then
                Dim dt As DataTemplate = LBoxItem.ContentTemplate
                Dim cp As ContentPresenter = CType(VisualTreeHelper.GetChild(LBoxItem, 0), Border).Child
                tb = dt.FindName("tbThis", cp)
                If tb.IsChecked Then
                    tb.IsChecked = False
                    ClickToggleButton(tb, "")
                End If
            End If

        Next

        Mouse.SetCursor(Cursors.Arrow)
    End Sub

    ''' <summary>
    ''' Like the quarter handler but without a month filter: every realized item that IsGroupItem
    ''' matches to Content is set to the Checked state.
    ''' </summary>
    Private Sub GroupingGroupSelect(ByVal Content As String, ByVal Checked As Boolean)

        Mouse.SetCursor(Cursors.Wait)

        For Each item In GetListBox("").Items
            Dim tb As System.Windows.Controls.Primitives.ToggleButton = Nothing

            'Figure out if the item is in the text box
            'Easy way: container from item
            Dim LBoxItem As ListBoxItem = GetListBox("").ItemContainerGenerator.ContainerFromItem(item)
            If Not IsNothing(LBoxItem) Then
                Dim dt As DataTemplate = LBoxItem.ContentTemplate
                Dim cp As ContentPresenter = CType(VisualTreeHelper.GetChild(LBoxItem, 0), Border).Child
                tb = dt.FindName("tbThis", cp)
                Dim ContentThis As String = CStr(tb.Content)
                Dim ContentTwo As String = ToggleButtonExtra.GetContentTwo(tb)
                Dim OutGroupItem As String = ""

                If modCommon.IsGroupItem(Content, ContentThis, ContentTwo, OutGroupItem) Then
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
        Next item

        ' Each child of ddcHost is read as a dragPanel through the loop variable's type. If there
        ' are no children, or every child's name contains ddPanelSp___Spacer, only spacers remain
        ' and btnClearAllMeasureColumns_Click is invoked.
        Dim AnyOtherSelections As Boolean = False

        For Each _child As dragPanel In ddcHost.Children
            If _child.Name.Contains("ddPanelSp___Spacer") Then
                'do nothing
            Else
                AnyOtherSelections = True
                Exit For
            End If
        Next

        If Not AnyOtherSelections Then
            btnClearAllMeasureColumns_Click(Me, New RoutedEventArgs())
        End If

        Mouse.SetCursor(Cursors.Arrow)

    End Sub

    ''' <summary>
    ''' For each group number from 1 to 12 in turn, toggles the first item of each content whose
    ''' group value equals that number, then adds a spacer column when checking. Example: Content
    ''' {"A","B"} checked toggles A's item 1 and B's item 1, adds a spacer, then handles A's item 2
    ''' and B's item 2, and so on. This gives twelve spacers even where no item matched a number.
    ''' </summary>
    Private Sub GroupingMultiGroupSelect(ByVal Content As List(Of String), ByVal Checked As Boolean)

        Mouse.SetCursor(Cursors.Wait)
        For GroupI As Integer = 1 To 12
            For Each ContentI In Content

                For Each item In GetListBox("").Items
                    ' GetToggleButton returns Nothing for items without a generated container, and
                    ' those items are skipped.
                    Dim tb As System.Windows.Controls.Primitives.ToggleButton = GetToggleButton(item)

                    If Not IsNothing(tb) Then
                        Dim ContentThis As String = CStr(tb.Content)
                        Dim ContentTwo As String = ToggleButtonExtra.GetContentTwo(tb)
                        Dim OutGroupItem As String = ""

                        If modCommon.IsGroupItem(ContentI, ContentThis, ContentTwo, OutGroupItem) Then
                            ' CInt turns the group value into a number, so "04" matches GroupI 4.
                            ' A group value that is not numeric raises an exception here.
                            If CInt(OutGroupItem) = GroupI Then
                                If Checked Then
                                    If Not tb.IsChecked Then
                                        tb.IsChecked = True
                                        ClickToggleButton(tb, "")
                                    End If
                                    ' Exit For leaves only the item loop, so at most one item per
                                    ' content and number is toggled before moving to the next
                                    ' content.
                                    Exit For
                                Else
                                    If tb.IsChecked Then
                                        tb.IsChecked = False
                                        ClickToggleButton(tb, "")
                                    End If
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            ' The spacer's label comes from GetResValue with the key SPACER_WIZARDREPORTLAYOUT. It
            ' follows the toggles for this group number, which keeps the columns in blocks by
            ' number.
            If Checked Then
                AddSpacerPanelNew(ddcHost, "DataColumn", GetResValue("SPACER_WIZARDREPORTLAYOUT", "Spacer"))
            End If
        Next

        ' Same spacer-only check as in GroupingGroupSelect, run once after all twelve numbers.
        Dim AnyOtherSelections As Boolean = False

        For Each _child As dragPanel In ddcHost.Children
            If _child.Name.Contains("ddPanelSp___Spacer") Then
                'do nothing
            Else
                AnyOtherSelections = True
                Exit For
            End If
        Next

        If Not AnyOtherSelections Then
            btnClearAllMeasureColumns_Click(Me, New RoutedEventArgs())
        End If

        Mouse.SetCursor(Cursors.Arrow)

    End Sub

    ''' <summary>
    ''' Finds an item's tbThis button through the list box that GetListBox(Tag) returns. Returns
    ''' Nothing when the item has no generated container.
    ''' </summary>
    Private Function GetToggleButton(ByVal source As Object, Optional ByVal Tag As String = "") As System.Windows.Controls.Primitives.ToggleButton

        Dim tb As System.Windows.Controls.Primitives.ToggleButton = Nothing
        Dim LBoxItem As ListBoxItem = GetListBox(Tag).ItemContainerGenerator.ContainerFromItem(source)

        If Not IsNothing(LBoxItem) Then

            Dim dt As DataTemplate = LBoxItem.ContentTemplate
            Dim cp As ContentPresenter = CType(VisualTreeHelper.GetChild(LBoxItem, 0), Border).Child
            tb = dt.FindName("tbThis", cp)

        End If

        Return tb

    End Function

    ''' <summary>
    ''' Same lookup on a list box passed in directly; the ByRef argument is only read, never
    ''' reassigned.
    ''' </summary>
    Private Function GetToggleButton(ByVal source As Object, ByRef ListBox As ListBox) As System.Windows.Controls.Primitives.ToggleButton

        Dim tb As System.Windows.Controls.Primitives.ToggleButton = Nothing
        Dim LBoxItem As ListBoxItem = ListBox.ItemContainerGenerator.ContainerFromItem(source)

        If Not IsNothing(LBoxItem) Then

            Dim dt As DataTemplate = LBoxItem.ContentTemplate
            Dim cp As ContentPresenter = CType(VisualTreeHelper.GetChild(LBoxItem, 0), Border).Child
            tb = dt.FindName("tbThis", cp)

        End If

        Return tb

    End Function

    Private Sub btnToggleCollapsed_Click(sender As Object, e As RoutedEventArgs) Handles btnToggleCollapsed.Click

    End Sub

    Private Sub btnToggleCollapsedText_Click(sender As Object, e As RoutedEventArgs) Handles btnToggleCollapsedText.Click

    End Sub

    Private Sub btnToggleCollapsedRows_Click(sender As Object, e As RoutedEventArgs) Handles btnToggleCollapsedRows.Click

    End Sub

    Private Sub ResetToggles()

    End Sub

End Class
