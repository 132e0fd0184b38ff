' Builds a wrap panel of group buttons from the toggle buttons inside a ListBox's item templates,
' and keeps each group button's checked state in line with the entries it covers.
' InitGroupingCenter must run after the ListBox has generated its item containers, because it
' reaches each toggle button through GetToggleButton. It then sizes the control to the button
' count. Clicks on a group button can propagate its state to other buttons whose inner check box
' is ticked, and the result is reported through GroupSelect or MultiGroupSelect.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Grouping Center Usercontrol
''' </summary>
Public Class GroupingCenter
    Public Event CloseClick()
    Public Event SelectAll()
    Public Event DeselectAll()
    Public Event GroupSelect(ByVal Content As String, ByVal Checked As Boolean)
    ''' <summary>
    ''' Content lists the ButtonText of every affected group, and Checked carries the state they
    ''' were all set to.
    ''' </summary>
    Public Event MultiGroupSelect(ByVal Content As List(Of String), ByVal Checked As Boolean)

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        RaiseEvent CloseClick()
    End Sub

    ''' <summary>
    ''' With BasicOnly set, no buttons are added and no states are synced; only the height is
    ''' recalculated from whatever buttons already exist.
    ''' </summary>
    Public Sub InitGroupingCenter(ByRef LstControl As ListBox, Optional ByVal BasicOnly As Boolean = False)

        If Not BasicOnly Then

            'first add all autos found in list
            For Each ChildTmp In LstControl.Items
                Dim tbTmp As Primitives.ToggleButton = GetToggleButton(LstControl, ChildTmp)

                If Not IsNothing(tbTmp) Then

                    Dim strTag As String = tbTmp.Content
                    Dim strTag2 As String = ToggleButtonExtra.GetContentTwo(tbTmp)

                    ' Only entries whose second content has at least two characters and passes
                    ' IsGroupItem12 produce a button, labelled with RemoveNumericAndMonthText
                    ' applied to the first content.
                    If strTag2.Length > 1 AndAlso IsGroupItem12(strTag2) Then

                        Dim ButtonText As String = RemoveNumericAndMonthText(strTag)

                        Dim bExists As Boolean = False
                        ' The scan also covers buttons left from an earlier call, so calling this
                        ' again adds no duplicates.
                        For Each objTmp As Object In Me.wpButtons.Children
                            If TypeOf objTmp Is GroupingComplexButton AndAlso CType(objTmp, GroupingComplexButton).ButtonText = ButtonText Then bExists = True
                        Next

                        ' One button is added per group; entries with equal button text share it.
                        If Not bExists Then
                            Dim btnTmp As GroupingComplexButton = CreateGroupingComplexButton(ButtonText)
                            Me.wpButtons.Children.Add(btnTmp)
                        End If

                    End If
                End If
            Next

            ' Both lists run parallel to wpButtons.Children by index, so children that are not
            ' GroupingComplexButton keep zero slots that are never read.
            Dim lstDepth As New List(Of Integer)
            Dim lstCount As New List(Of Integer)

            For i = 0 To wpButtons.Children.Count - 1
                lstDepth.Add(0)
                lstCount.Add(0)
            Next

            For Each child In LstControl.Items
                Dim tb As Primitives.ToggleButton = GetToggleButton(LstControl, child)

                If Not IsNothing(tb) Then

                    Dim strTag As String = tb.Content
                    Dim strTag2 As String = ToggleButtonExtra.GetContentTwo(tb)

                    ' One entry can match several buttons and is counted for each of them.
                    For j = 0 To wpButtons.Children.Count - 1

                        If TypeOf wpButtons.Children(j) Is GroupingComplexButton Then

                            If IsGroupItem(CType(wpButtons.Children(j), GroupingComplexButton).ButtonText, strTag, strTag2, "") Then

                                lstCount(j) += 1

                                If tb.IsChecked Then

                                    lstDepth(j) += 1

                                End If

                            End If

                        End If
                    Next
                End If
            Next

            For i = 0 To wpButtons.Children.Count - 1
                If TypeOf wpButtons.Children(i) Is GroupingComplexButton Then
                    ' A button is checked only when every matching entry is checked; a button with
                    ' no matches also ends up checked, since 0 equals 0.
                    If lstCount(i) = lstDepth(i) Then
                        CType(wpButtons.Children(i), GroupingComplexButton).IsButtonChecked = True
                    Else
                        CType(wpButtons.Children(i), GroupingComplexButton).IsButtonChecked = False
                    End If
                End If
            Next

        End If

        ' The count is rounded up to even for two buttons per row: 5 buttons become 6, giving (3 +
        ' 1) * 44 = 176.
        Dim iCount As Integer = wpButtons.Children.Count
        If iCount Mod 2 <> 0 Then iCount = iCount + 1

        Dim dblHeight As Double = (CInt(iCount / 2) + 1) * 44
        Me.Height = dblHeight

    End Sub

    ''' <summary>
    ''' Returns Nothing when WPF has not generated a container for the item, for example a
    ''' virtualized row, so callers skip that item.
    ''' </summary>
    Private Function GetToggleButton(ByRef ListBox As ListBox, ByRef Child As Object) As Primitives.ToggleButton

        Dim ToggleButtonTmp As Primitives.ToggleButton = Nothing

        Dim lbItemTmp As ListBoxItem = CType(ListBox.ItemContainerGenerator.ContainerFromItem(Child), ListBoxItem)

        If Not IsNothing(lbItemTmp) Then

            Dim ItemTemplateTmp As DataTemplate = lbItemTmp.ContentTemplate

            ' Relies on the item container's first visual child being a Border that wraps the
            ' ContentPresenter the template named "tbThis" inside.
            Dim PresenterTmp As ContentPresenter = CType(VisualTreeHelper.GetChild(lbItemTmp, 0), Border).Child

            ToggleButtonTmp = ItemTemplateTmp.FindName("tbThis", PresenterTmp)

        End If

        Return ToggleButtonTmp

    End Function

    ''' <summary>
    ''' Plain buttons made here always report GroupSelect with Checked True, regardless of any prior
    ''' state.
    ''' </summary>
    Private Function CreateGroupingButton(ByVal Content As String) As Button

        Dim Button As New Button

        Button.Foreground = Me.Resources.Item("DefaultItemForeground")

        Button.Style = CType(Me.Resources.Item("GroupingButton"), Style)
        Button.Width = 84
        Button.Content = Content
        Button.ToolTip = Content
        Button.Height = 30
        Button.Margin = New Thickness(7)

        AddHandler Button.Click, AddressOf GroupButton_Click

        Return Button

    End Function

    Private Function CreateGroupingComplexButton(ByVal Content As String) As GroupingComplexButton

        Dim Button As New GroupingComplexButton

        Button.Width = 92
        Button.ButtonText = Content
        Button.ToolTip = Content
        Button.Height = 32
        Button.Margin = New Thickness(7, 5, 7, 5)

        AddHandler Button.Click, AddressOf GroupingComplexButton_Click

        Return Button

    End Function

    Private Sub GroupButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        RaiseEvent GroupSelect(CType(sender, Button).Content, True)

    End Sub

    Private Sub GroupingComplexButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        ' Matching the exact type name ignores clicks from derived types such as a CheckBox inside
        ' the button, so only the main toggle part acts.
        If e.OriginalSource.GetType.ToString = "System.Windows.Controls.Primitives.ToggleButton" Then

            Dim i As Integer = 0
            Dim lstStr As New List(Of String)

            ' Tag holds this marker while states change and events are raised, and is reset to an
            ' empty string afterwards.
            Me.Tag = "XX"

            Dim currentGroupButton As GroupingComplexButton = CType(sender, GroupingComplexButton)

            For Each btnTmp As Object In wpButtons.Children

                If TypeOf btnTmp Is GroupingComplexButton Then

                    Dim btnChild As GroupingComplexButton = CType(btnTmp, GroupingComplexButton)
                    Dim groupButtonClicked = btnTmp.Equals(sender)

                    ' The set is the clicked button plus every button whose inner check box is
                    ' ticked.
                    If btnChild.IsCheckBoxChecked Or groupButtonClicked Then

                        lstStr.Add(btnChild.ButtonText)
                        i += 1

                        ' Each button in the set takes the clicked button's new state, and its
                        ' inner check box is then cleared.
                        If currentGroupButton.IsButtonChecked Then

                            btnChild.CheckButton()

                        Else

                            btnChild.UnCheckButton()

                        End If

                        btnChild.UnCheckInnerCheckBox()

                    End If

                End If

            Next

            ' For example, a click with two other boxes ticked gives i = 3 and raises
            ' MultiGroupSelect with three names; a click alone raises GroupSelect.
            If i > 1 Then
                RaiseEvent MultiGroupSelect(lstStr, currentGroupButton.IsButtonChecked)
            Else
                RaiseEvent GroupSelect(CType(sender, GroupingComplexButton).ButtonText, currentGroupButton.IsButtonChecked)
            End If

            Me.Tag = ""

        End If

    End Sub

    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        ' The label text comes from GetResValue called with this key and "Autos".
        lblAutos.Content = GetResValue("EVDAVIAWIZARD_GROUPINGCENTER_AUTOS", "Autos")

    End Sub

End Class
