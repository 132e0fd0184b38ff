' Builds a panel with one quarter button per group of list entries and passes the clicks on those
' buttons out as events. InitGroupingCenter finds the toggle button of each list box item through
' GetToggleButton. It adds one GroupingQuartersButton for each distinct base text among the
' entries that IsGroupItem12 accepts. A second pass sets each button's four quarter states from
' how the matching entries are checked. The control's height is then sized from the button count.
' Handlers attached in CreateGroupingQuartersButton turn quarter and half clicks into
' QuarterSelect and HalfSelect events that carry the button text, the number and the checked
' state.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Partial Public Class GroupingCenterQuarters

    Public Event CloseClick()
    ''' <summary>
    ''' The quarter number arrives as an Integer in QuartersButton_Quarter_Click and is converted to
    ''' its string form for this String parameter.
    ''' </summary>
    Public Event QuarterSelect(Content As String, Quarter As String, Checked As Boolean)
    Public Event HalfSelect(Content As String, Half As String, Checked As Boolean)

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        RaiseEvent CloseClick()
    End Sub

    ''' <summary>
    ''' With BasicOnly set, both passes are skipped, so the buttons already in wpButtons stay as
    ''' they are and only the height is recomputed.
    ''' </summary>
    Public Sub InitGroupingCenter(ByRef LstControl As ListBox, Optional BasicOnly As Boolean = False)

        Dim ButtonHeight As Double
        Dim WpanelHeight As Double
        Dim ButtonNumber As Integer
        Dim SAText As String
        Dim sContentTwo As String
        Dim sBasic As String
        Dim sQuarter As String
        Dim oQuartersButton As GroupingQuartersButton
        Dim bQ1 As Boolean
        Dim bQ2 As Boolean
        Dim bQ3 As Boolean
        Dim bQ4 As Boolean

        Dim ScrollViewerHeight As Double

        If Not BasicOnly Then

            ' Items whose container or toggle button can't be found are skipped, because
            ' GetToggleButton returns Nothing for them.
            For Each Child In LstControl.Items
                Dim oToggleButton As ToggleButton = GetToggleButton(LstControl, Child)
                If Not IsNothing(oToggleButton) Then

                    SAText = oToggleButton.Content
                    sContentTwo = ToggleButtonExtra.GetContentTwo(oToggleButton)
                    ' The length check runs before IsGroupItem12, so a second content of zero or
                    ' one character is never tested.
                    If (sContentTwo.Length > 1) AndAlso IsGroupItem12(sContentTwo) Then
                        ' Split the Item Content to avoid same Name Error
                        sBasic = RemoveNumericAndMonthText(SAText)
                        ' Entries of one group share one button.
                        If Not wpButtons.Children.OfType(Of GroupingQuartersButton)().Any(Function(b) b.ButtonText = sBasic) Then
                            oQuartersButton = CreateGroupingQuartersButton(sBasic)
                            wpButtons.Children.Add(oQuartersButton)
                        End If
                    End If
                End If
            Next

            ' Second pass: each group button gets its quarter states from every list entry that
            ' IsGroupItem matches to its base text.
            For Each oControl In wpButtons.Children
                If TypeOf oControl Is GroupingQuartersButton Then
                    oQuartersButton = DirectCast(oControl, GroupingQuartersButton)
                    sBasic = oQuartersButton.ButtonText
                    ' Each quarter starts set, and any matching unchecked entry in it clears it,
                    ' so a quarter with no matching entries stays set.
                    bQ1 = True
                    bQ2 = True
                    bQ3 = True
                    bQ4 = True
                    For Each child As Object In LstControl.Items
                        Dim oToggleButton As ToggleButton = GetToggleButton(LstControl, child)
                        If Not IsNothing(oToggleButton) Then
                            SAText = oToggleButton.Content
                            sContentTwo = ToggleButtonExtra.GetContentTwo(oToggleButton)

                            ' This is reset for every item, so the IsNumeric test sees only what
                            ' the IsGroupItem call for this item yields.
                            sQuarter = ""
                            If IsGroupItem(sBasic, SAText, sContentTwo, sQuarter) Then
                                If IsNumeric(sQuarter) Then
                                    If IsQuarter(1, CInt(sQuarter)) Then
                                        ' IsChecked is a nullable Boolean, and Not on Nothing
                                        ' stays Nothing, which an If treats as false. An entry
                                        ' whose state is Nothing therefore does not clear the
                                        ' quarter.
                                        If Not oToggleButton.IsChecked Then
                                            bQ1 = False
                                        End If
                                    End If
                                    If IsQuarter(2, CInt(sQuarter)) Then
                                        If Not oToggleButton.IsChecked Then
                                            bQ2 = False
                                        End If
                                    End If
                                    If IsQuarter(3, CInt(sQuarter)) Then
                                        If Not oToggleButton.IsChecked Then
                                            bQ3 = False
                                        End If
                                    End If
                                    If IsQuarter(4, CInt(sQuarter)) Then
                                        If Not oToggleButton.IsChecked Then
                                            bQ4 = False
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                    oQuartersButton.SetQtr1(bQ1)
                    oQuartersButton.SetQtr2(bQ2)
                    oQuartersButton.SetQtr3(bQ3)
                    oQuartersButton.SetQtr4(bQ4)
                End If
            Next
        End If

        ' Each button takes 62 units (52 of height plus 5 and 5 of margin), plus 42 for the rest
        ' of the layout. For example, 3 buttons give 186 + 42 = 228. With more than 4 buttons the
        ' height is fixed at 290, which equals 4 × 62 + 42.
        ButtonNumber = wpButtons.Children.Count
        ButtonHeight = ButtonNumber * 62
        WpanelHeight = ButtonHeight
        ScrollViewerHeight = 32 + 10
        WpanelHeight += ScrollViewerHeight
        If ButtonNumber > 4 Then
            WpanelHeight = 290
        End If

        Me.Height = WpanelHeight

    End Sub

    ''' <summary>
    ''' This expects the item's first visual child to be a Border whose child is the
    ''' ContentPresenter. It then finds the element named "tbThis" in the item's content template.
    ''' The function returns Nothing when the item has no generated container.
    ''' </summary>
    Private Function GetToggleButton(ByRef ListBox As ListBox, ByRef Child As Object) As ToggleButton

        GetToggleButton = Nothing
        Dim oListBoxItem As ListBoxItem = CType(ListBox.ItemContainerGenerator.ContainerFromItem(Child), ListBoxItem)
        If Not IsNothing(oListBoxItem) Then
            Dim oTemplate As DataTemplate = oListBoxItem.ContentTemplate
            Dim oPresenter As ContentPresenter = CType(CType(VisualTreeHelper.GetChild(oListBoxItem, 0), Border).Child, ContentPresenter)
            GetToggleButton = CType(oTemplate.FindName("tbThis", oPresenter), ToggleButton)
        End If

    End Function

    ''' <summary>
    ''' The margins (7, 5, 7, 5) and height 52 give the 62 units per button that InitGroupingCenter
    ''' uses for sizing.
    ''' </summary>
    Private Function CreateGroupingQuartersButton(Content As String) As GroupingQuartersButton

        Dim oQuartersButton As GroupingQuartersButton

        oQuartersButton = New GroupingQuartersButton() With {
            .Foreground = CType(Me.Resources("DefaultItemForeground"), Brush),
            .Width = 198,
            .ButtonText = Content,
            .ToolTip = Content,
            .Height = 52,
            .Margin = New Thickness(7, 5, 7, 5)
        }
        ' All four quarter events share one handler, which tells the quarters apart by the number
        ' it receives.
        AddHandler oQuartersButton.Quarter1_Click, AddressOf QuartersButton_Quarter_Click
        AddHandler oQuartersButton.Quarter2_Click, AddressOf QuartersButton_Quarter_Click
        AddHandler oQuartersButton.Quarter3_Click, AddressOf QuartersButton_Quarter_Click
        AddHandler oQuartersButton.Quarter4_Click, AddressOf QuartersButton_Quarter_Click

        ' The two half events share a second handler in the same way.
        AddHandler oQuartersButton.Half1_Click, AddressOf QuartersButton_Half_Click
        AddHandler oQuartersButton.Half2_Click, AddressOf QuartersButton_Half_Click

        Return oQuartersButton

    End Function

    Private Sub QuartersButton_Quarter_Click(Text As String, QuarterNumber As Integer, sender As Object, e As System.Windows.RoutedEventArgs)

        ' The checked state is read from the clicked toggle, so the event reports whether the
        ' quarter was turned on or off.
        RaiseEvent QuarterSelect(Text, QuarterNumber, CType(sender, ToggleButton).IsChecked.Value)

    End Sub

    Private Sub QuartersButton_Half_Click(Text As String, HalfNumber As Integer, sender As Object, e As System.Windows.RoutedEventArgs)

        RaiseEvent HalfSelect(Text, HalfNumber, CType(sender, ToggleButton).IsChecked.Value)

    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' The label text is looked up by resource key, with an English text passed along as the
        ' second argument.
        lblQuarterSelection.Content = modResource.GetResValue("QUARTER_SELECTION_GROUPINGCENTERQUARTERS", "Quarter Selection")

    End Sub
End Class
