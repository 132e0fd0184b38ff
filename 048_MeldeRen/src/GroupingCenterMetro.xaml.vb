' The control builds a panel of year group buttons and a panel of quarter buttons from the toggle
' items in a caller's ListBox. It keeps their check states in line with those items and reports
' the user's choices through events, without changing the list itself. The caller runs
' InitGroupingCenter once the list's item containers exist, and RefreshSelections after the list's
' toggles change. Both panels take one button per item text after RemoveNumericAndMonthText, and
' later scans match items back to buttons through IsGroupItem. A multi-select mode driven by
' checkBox lets several year buttons be marked and then applied together, with Me.Tag set while
' those grouped events are raised.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class GroupingCenterMetro
    Public Event CloseClick()
    Public Event SelectAll()
    Public Event DeselectAll()
    ''' <summary>
    ''' Checked is always True when it comes from a plain grouping button; from a complex button it
    ''' carries that button's state after the click.
    ''' </summary>
    Public Event GroupSelect(ByVal Content As String, ByVal Checked As Boolean)
    ''' <summary>
    ''' Raised instead of GroupSelect when more than one year button took part in one click, with
    ''' the button texts in panel order.
    ''' </summary>
    Public Event MultiGroupSelect(ByVal Content As List(Of String), ByVal Checked As Boolean)
    ''' <summary>
    ''' The quarter or half number arrives as a string, and Checked is the clicked toggle's state
    ''' after the click.
    ''' </summary>
    Public Event QuarterSelect(ByVal Content As String, ByVal Quarter As String, ByVal Checked As Boolean)
    Public Event HalfSelect(ByVal Content As String, ByVal Half As String, ByVal Checked As Boolean)

    ''' <summary>
    ''' OK and the close button raise the same event, so the host cannot tell them apart; choices
    ''' have already been reported through the selection events by then.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click
        RaiseEvent CloseClick()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        ' Raised when close button is clicked
        RaiseEvent CloseClick()
    End Sub

    ''' <summary>
    ''' Years are built before quarters, and each step ends by syncing its own check states. With
    ''' BasicOnly True nothing is added. Neither panel is cleared first, so buttons are appended to
    ''' whatever is already there.
    ''' </summary>
    Public Sub InitGroupingCenter(ByRef LstControl As ListBox, Optional ByVal BasicOnly As Boolean = False)
        'function initializes grouping center, adds needed buttons
        InitYears(LstControl, BasicOnly)
        InitQuarters(LstControl, BasicOnly)
    End Sub

    Private Sub InitYears(ByRef LstControl As ListBox, Optional ByVal BasicOnly As Boolean = False)
        'function looks through list box to find all items labled yearly, then cretes buttons for them
        If Not BasicOnly Then
            Dim AddedNames As New List(Of String)
            For Each Child As Object In LstControl.Items
                'Use container object to get to inner objects to get the button
                Dim thisToggle As System.Windows.Controls.Primitives.ToggleButton = GetToggleButton(LstControl, Child)
                ' GetToggleButton returns Nothing for items whose container has not been
                ' generated, and such items are skipped here and in every later scan.
                If Not IsNothing(thisToggle) Then
                    Dim thisContent As String = CType(thisToggle.Content, String)
                    Dim thistwo As String = ToggleButtonExtra.GetContentTwo(thisToggle)
                    ' Length is read before IsGroupItem12 is called, so the second content must
                    ' not be Nothing, and one-character values never get a button.
                    If thistwo.Length > 1 AndAlso IsGroupItem12(thistwo) Then
                        ' Items whose stripped text is equal share one button.
                        Dim thisContentNoNums = RemoveNumericAndMonthText(thisContent)
                        ' AddedNames keeps first-seen order, so buttons follow the list order of
                        ' each name's first item. Two items whose stripped text is equal get only
                        ' one button.
                        If Not AddedNames.Contains(thisContentNoNums) Then
                            AddedNames.Add(thisContentNoNums)
                            Dim GroupingComplexButtonMetro = CreateGroupingComplexButton(thisContentNoNums)
                            wpButtonsYears.Children.Add(GroupingComplexButtonMetro)
                        End If
                    End If
                End If
            Next

            SetSelectedYearButtons(LstControl)
        End If
    End Sub
    Public Sub RefreshSelections(ByRef LstControl As ListBox)
        'will not remove anything from list of selected items or grouping center
        SetSelectedYearButtons(LstControl)
        SetSelectedQuartersButtons(LstControl)
    End Sub
    ''' <summary>
    ''' For each year button, ListItemsByIndex counts the items that match it and TotalItemsByIndex
    ''' counts the checked ones. The button is checked only when the counts are equal. Example: 3
    ''' matching items with 2 checked gives False, and with all 3 checked gives True. A button that
    ''' matches no item compares 0 = 0 and ends up checked.
    ''' </summary>
    Private Sub SetSelectedYearButtons(ByRef LstControl As ListBox)
        Dim TotalItemsByIndex As New List(Of Integer)
        Dim ListItemsByIndex As New List(Of Integer)

        ' Both lists hold one slot per panel child, so the indexes line up with
        ' wpButtonsYears.Children in both later loops.
        For index = 0 To (wpButtonsYears.Children.Count - 1)
            TotalItemsByIndex.Add(0)
            ListItemsByIndex.Add(0)
        Next
        For Each Child As Object In LstControl.Items
            Dim thisToggle As System.Windows.Controls.Primitives.ToggleButton = GetToggleButton(LstControl, Child)
            If Not IsNothing(thisToggle) Then
                Dim thisContent As String = CType(thisToggle.Content, String)
                Dim thistwo As String = ToggleButtonExtra.GetContentTwo(thisToggle)

                For index = 0 To (wpButtonsYears.Children.Count - 1)
                    If TypeOf wpButtonsYears.Children(index) Is GroupingComplexButtonMetro Then
                        ' An item is tested against every button, so an item matching two buttons
                        ' is counted for both.
                        If IsGroupItem(CType(wpButtonsYears.Children(index), GroupingComplexButtonMetro).ButtonText, thisContent, thistwo, "") Then
                            ListItemsByIndex(index) += 1
                            If thisToggle.IsChecked Then
                                TotalItemsByIndex(index) += 1
                            End If
                        End If
                    End If
                Next
            End If
        Next

        For index = 0 To (wpButtonsYears.Children.Count - 1)
            If TypeOf wpButtonsYears.Children(index) Is GroupingComplexButtonMetro Then
                CType(wpButtonsYears.Children(index), GroupingComplexButtonMetro).IsButtonChecked = TotalItemsByIndex(index) = ListItemsByIndex(index)
            End If
        Next
    End Sub
    Private Sub InitQuarters(ByRef LstControl As ListBox, Optional ByVal BasicOnly As Boolean = False)
        'function looks through list box to find all items labled with quarters, then cretes buttons for them
        If Not BasicOnly Then
            Dim AddedNames As New List(Of String)
            For Each Child As Object In LstControl.Items
                'Use container object to get to inner objects to get the button
                Dim thisToggle As System.Windows.Controls.Primitives.ToggleButton = GetToggleButton(LstControl, Child)
                If Not IsNothing(thisToggle) Then
                    Dim thisContent As String = CType(thisToggle.Content, String)
                    Dim thistwo As String = ToggleButtonExtra.GetContentTwo(thisToggle)
                    ' Same filter and stripping as the years panel, so both panels get the same
                    ' set of names.
                    If thistwo.Length > 1 AndAlso IsGroupItem12(thistwo) Then
                        Dim thisContentNoNums = RemoveNumericAndMonthText(thisContent)
                        If Not AddedNames.Contains(thisContentNoNums) Then
                            AddedNames.Add(thisContentNoNums)
                            Dim GroupingQuartersButtonMetro = CreateGroupingQuartersButton(thisContentNoNums)
                            wpButtonsQuarters.Children.Add(GroupingQuartersButtonMetro)
                        End If
                    End If
                End If
            Next
            SetSelectedQuartersButtons(LstControl)
        End If
    End Sub
    Private Sub SetSelectedQuartersButtons(ByRef LstControl As ListBox)
        ' Each quarter flag starts True and is cleared by any matching item in that quarter that
        ' is not checked. A quarter with no matching items stays True.
        For Each Child As Object In wpButtonsQuarters.Children
            If TypeOf Child Is GroupingQuartersButtonMetro Then
                Dim LstGroupingQuartersButtonMetro As GroupingQuartersButtonMetro = CType(Child, GroupingQuartersButtonMetro)
                Dim thisText As String = LstGroupingQuartersButtonMetro.ButtonText
                Dim Qtr1 As Boolean = True
                Dim Qtr2 As Boolean = True
                Dim Qtr3 As Boolean = True
                Dim Qtr4 As Boolean = True


                For Each PanelChild As Object In LstControl.Items

                    Dim thisToggle As System.Windows.Controls.Primitives.ToggleButton = GetToggleButton(LstControl, PanelChild)
                    If Not IsNothing(thisToggle) Then
                        Dim thisContent As String = CType(thisToggle.Content, String)
                        Dim thistwo As String = ToggleButtonExtra.GetContentTwo(thisToggle)

                        ' thisNum starts empty and IsNumeric("") is False, so the flags only
                        ' change when IsGroupItem leaves a numeric value here.
                        Dim thisNum As String = ""
                        If IsGroupItem(thisText, thisContent, thistwo, thisNum) Then
                            If IsNumeric(thisNum) Then
                                ' Each quarter is tested on its own, so one unchecked item clears
                                ' every flag whose IsQuarter test accepts its number.
                                If IsQuarter(1, CType(thisNum, Integer)) AndAlso Not thisToggle.IsChecked Then
                                    Qtr1 = False
                                End If
                                If IsQuarter(2, CType(thisNum, Integer)) AndAlso Not thisToggle.IsChecked Then
                                    Qtr2 = False
                                End If
                                If IsQuarter(3, CType(thisNum, Integer)) AndAlso Not thisToggle.IsChecked Then
                                    Qtr3 = False
                                End If
                                If IsQuarter(4, CType(thisNum, Integer)) AndAlso Not thisToggle.IsChecked Then
                                    Qtr4 = False
                                End If
                            End If
                        End If
                    End If
                Next
                ' Flags are applied only after every item has been scanned, so one unchecked item
                ' anywhere is enough to leave that quarter off.
                LstGroupingQuartersButtonMetro.SetQtr1(Qtr1)
                LstGroupingQuartersButtonMetro.SetQtr2(Qtr2)
                LstGroupingQuartersButtonMetro.SetQtr3(Qtr3)
                LstGroupingQuartersButtonMetro.SetQtr4(Qtr4)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Goes from the item to its ListBoxItem container, then to the container's first visual child
    ''' cast to a Border, whose Child is taken as the ContentPresenter. The toggle named tbThis is
    ''' then found in the item's ContentTemplate. The item template must give that visual shape and
    ''' set ContentTemplate.
    ''' </summary>
    Private Function GetToggleButton(ByRef ListBox As ListBox, ByRef Child As Object) As Windows.Controls.Primitives.ToggleButton
        Dim thisToggleButton As Windows.Controls.Primitives.ToggleButton = Nothing
        Dim myListBoxItem As ListBoxItem = CType(ListBox.ItemContainerGenerator.ContainerFromItem(Child), ListBoxItem)
        If Not IsNothing(myListBoxItem) Then
            Dim myDataTemplate As DataTemplate = myListBoxItem.ContentTemplate
            Dim myContentPresenter As ContentPresenter = CType(VisualTreeHelper.GetChild(myListBoxItem, 0), Controls.Border).Child
            thisToggleButton = CType(myDataTemplate.FindName("tbThis", myContentPresenter), Windows.Controls.Primitives.ToggleButton)
        End If
        Return thisToggleButton
    End Function

    ''' <summary>
    ''' A click on these plain buttons always reports Checked True, so they can only add a group,
    ''' never remove one.
    ''' </summary>
    Private Function CreateGroupingButton(ByVal Content As String) As Button
        Dim GroupingButton As Button = New Button With {.Foreground = Me.Resources("DefaultItemForeground"), .Style = Me.Resources("GroupingButton"), .Width = 84,
                                                        .Content = Content, .ToolTip = Content, .Height = 30, .Margin = New Thickness(7)}
        AddHandler GroupingButton.Click, AddressOf GroupButton_Click
        Return GroupingButton
    End Function
    Private Sub GroupButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent GroupSelect(CStr(CType(sender, Button).Content), True)
    End Sub

    Private Function CreateGroupingComplexButton(ByVal Content As String) As GroupingComplexButtonMetro
        Dim GroupingComplexButtonMetro As GroupingComplexButtonMetro = New GroupingComplexButtonMetro With {.Width = 92, .ButtonText = Content,
                                                        .ToolTip = Content, .Height = 32, .Margin = New Thickness(7, 5, 7, 5)}
        ' Clicks from anywhere inside the complex button arrive here; GroupingComplexButton_Click
        ' filters them by their original source.
        AddHandler GroupingComplexButtonMetro.Click, AddressOf GroupingComplexButton_Click
        Return GroupingComplexButtonMetro
    End Function
    Private Sub GroupingComplexButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim thisGroupComplexButton As GroupingComplexButtonMetro = CType(sender, GroupingComplexButtonMetro)
        ' In multi-select mode a click only marks the button by copying its state into
        ' IsCheckBoxChecked, and nothing is raised until Apply.
        If checkBox.IsChecked Then
            'Sync group check box with button state
            thisGroupComplexButton.IsCheckBoxChecked = thisGroupComplexButton.IsButtonChecked
        Else
            'Add or remove from Selected columns, update the selected items control
            If TypeOf e.OriginalSource Is Primitives.ToggleButton Then
                ComplexButtonClick(thisGroupComplexButton)
            End If
        End If
    End Sub

    Private Sub ComplexButtonClick(ByRef gcSender As GroupingComplexButtonMetro)
        'this function tests the sender control to see if it is checked.
        Dim GroupsToAdd As Integer = 0
        Dim GroupsAddedList As New List(Of String)
        ' Tag stays "XX" through the loop and the raised events and is reset to empty afterwards,
        ' so handlers of those events can read it.
        Me.Tag = "XX"  'using tag to set a parallel check varibale globally
        For Each Child As Object In wpButtonsYears.Children
            If TypeOf Child Is GroupingComplexButtonMetro Then
                Dim GroupingComplexButtonMetro As GroupingComplexButtonMetro = CType(Child, GroupingComplexButtonMetro)

                Dim thisGCB As Boolean = Child.Equals(gcSender)

                ' Or evaluates both sides, and the sender is included even when it was not marked.
                If GroupingComplexButtonMetro.IsCheckBoxChecked Or thisGCB Then
                    GroupsAddedList.Add(GroupingComplexButtonMetro.ButtonText)

                    GroupsToAdd += 1
                    ' The sender's state is read on every pass, so all included buttons end in
                    ' that same state.
                    If gcSender.IsButtonChecked Then
                        GroupingComplexButtonMetro.CheckButton()
                    Else
                        GroupingComplexButtonMetro.UnCheckButton()
                    End If

                    ' Clearing the mark here keeps checkBox_Unchecked from resetting these buttons
                    ' when Apply leaves multi-select mode.
                    GroupingComplexButtonMetro.IsCheckBoxChecked = False
                End If
            End If
        Next
        ' Example: with 1 button included, GroupSelect carries the sender's text; with 2 or more,
        ' the list goes out instead.
        If GroupsToAdd > 1 Then
            RaiseEvent MultiGroupSelect(GroupsAddedList, gcSender.IsButtonChecked)
        Else
            RaiseEvent GroupSelect(gcSender.ButtonText, gcSender.IsButtonChecked)
        End If
        Me.Tag = ""
    End Sub
    Private Function CreateGroupingQuartersButton(ByVal Content As String) As GroupingQuartersButtonMetro
        Dim GroupingQuartersButtonMetro As GroupingQuartersButtonMetro = New GroupingQuartersButtonMetro With {.Foreground = Me.Resources("DefaultItemForeground"), .Width = 200,
                                                        .ButtonText = Content, .ToolTip = Content, .Height = 80, .Margin = New Thickness(7, 5, 7, 5)}
        ' Four quarter events share one handler and two half events share another; the number
        ' passed with each event tells them apart.
        AddHandler GroupingQuartersButtonMetro.Quarter1_Click, AddressOf QuartersButton_Quarter_Click
        AddHandler GroupingQuartersButtonMetro.Quarter2_Click, AddressOf QuartersButton_Quarter_Click
        AddHandler GroupingQuartersButtonMetro.Quarter3_Click, AddressOf QuartersButton_Quarter_Click
        AddHandler GroupingQuartersButtonMetro.Quarter4_Click, AddressOf QuartersButton_Quarter_Click
        AddHandler GroupingQuartersButtonMetro.Half1_Click, AddressOf QuartersButton_Half_Click
        AddHandler GroupingQuartersButtonMetro.Half2_Click, AddressOf QuartersButton_Half_Click

        Return GroupingQuartersButtonMetro
    End Function
    Private Sub QuartersButton_Quarter_Click(ByVal Text As String, ByVal QuarterNumber As Integer, ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' The quarter number is sent as a string.
        RaiseEvent QuarterSelect(Text, CStr(QuarterNumber), CType(sender, Primitives.ToggleButton).IsChecked.Value)
    End Sub
    Private Sub QuartersButton_Half_Click(ByVal Text As String, ByVal HalfNumber As Integer, ByVal sender As Object, ByVal e As RoutedEventArgs)
        RaiseEvent HalfSelect(Text, CStr(HalfNumber), CType(sender, Primitives.ToggleButton).IsChecked.Value)
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' Each label is set from GetResValue using a resource key and an English text, once the
        ' control has loaded.
        lblHeader.Content = GetResValue("GROUPINGCENTERMETRO_LABELHEADER", "Select Columns:")
        lblQuarters.Header = GetResValue("GROUPINGCENTERMETRO_LABELQUARTERS", "quarters")
        lblYears.Header = GetResValue("GROUPINGCENTERMETRO_LABELYEARS", "years")
        lblQuarterInfo.Text = GetResValue("GROUPINGCENTERMETRO_LABELQUARTERINFO", "Select items to add a column for each period belonging to the groupings below :")
        btnOK.Content = GetResValue("GROUPINGCENTERMETRO_BUTTONOK", "OK")
        lblYearsInfo.Text = GetResValue("GROUPINGCENTERMETRO_LABELYEARINFO", "Select to add columns for each Period of the fiscal year:")
        checkBox.Content = GetResValue("GROUPINGCENTERMETRO_MULTIPLEPERIODS", "Select multiple items and group items by Period")
        btnApplyMultiSelect.Content = GetResValue("GROUPINGCENTERMETRO_BUTTONAPPLY", "Apply")
    End Sub

    ''' <summary>
    ''' Entering multi-select mode disables year buttons that are already checked, so they cannot be
    ''' marked; checkBox_Unchecked enables them again.
    ''' </summary>
    Private Sub checkBox_Checked(sender As Object, e As RoutedEventArgs) Handles checkBox.Checked
        For Each Child As Object In wpButtonsYears.Children
            If TypeOf Child Is GroupingComplexButtonMetro Then
                Dim groupComplexButton = CType(Child, GroupingComplexButtonMetro)
                If groupComplexButton.IsButtonChecked Then
                    groupComplexButton.IsEnabled = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Leaving the mode clears both the mark and the check state of enabled buttons that are still
    ''' marked, and re-enables the buttons disabled on entry.
    ''' </summary>
    Private Sub checkBox_Unchecked(sender As Object, e As RoutedEventArgs) Handles checkBox.Unchecked
        For Each Child As Object In wpButtonsYears.Children
            If TypeOf Child Is GroupingComplexButtonMetro Then
                Dim groupComplexButton = CType(Child, GroupingComplexButtonMetro)
                If groupComplexButton.IsEnabled Then
                    If groupComplexButton.IsCheckBoxChecked Then
                        groupComplexButton.IsCheckBoxChecked = False
                        groupComplexButton.IsButtonChecked = False
                    End If
                Else
                    groupComplexButton.IsEnabled = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only the first marked button is passed, because ComplexButtonClick itself gathers every
    ''' other marked button. Its checked state decides the state for the whole group. With nothing
    ''' marked, Apply only leaves the mode.
    ''' </summary>
    Private Sub btnApplyMultiSelect_Click(sender As Object, e As RoutedEventArgs) Handles btnApplyMultiSelect.Click

        For Each Child As Object In wpButtonsYears.Children
            If TypeOf Child Is GroupingComplexButtonMetro Then
                Dim groupComplexButton = CType(Child, GroupingComplexButtonMetro)
                If groupComplexButton.IsCheckBoxChecked Then
                    ComplexButtonClick(groupComplexButton)
                    Exit For
                End If
            End If
        Next
        ' This runs checkBox_Unchecked. By then the applied buttons have lost their marks, so they
        ' keep their new state, and the disabled buttons are enabled again.
        checkBox.IsChecked = False
    End Sub


End Class
