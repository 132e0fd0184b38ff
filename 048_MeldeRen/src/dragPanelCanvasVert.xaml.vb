Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

''' <summary>
''' Holds dragPanelHoriz children in one column. Each child's 1-based PositionIndex matches its
''' place in canvasDD.Children, and its top is derived from that index.
''' </summary>
Public Class dragPanelCanvasVert
    'A control to track multiple dragPanelHoriz controls
    Const SPACE_HEIGHT As Double = 4

    ''' <summary>
    ''' Raised after the panel has already been taken off the canvas.
    ''' </summary>
    Public Event PanelRemoved(ByRef Panel As dragPanelHoriz)
    Public Event RemoveAllPanels()

    ''' <summary>
    ''' Applies only to panels added later; existing panels keep the size and border they were
    ''' created with.
    ''' </summary>
    Private _MetroMode As Boolean 'If the Panel is showing in either metro or WPF mode
    Property MetroMode As Boolean
        Get
            Return _MetroMode
        End Get
        Set(value As Boolean)
            _MetroMode = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.MetroMode = False
    End Sub

    ''' <summary>
    ''' The drag handlers are attached here rather than in the constructor.
    ''' </summary>
    Private Sub dragPanelCanvasVert_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        AddHandler svCanvas.MouseMove, AddressOf svCanvas_MouseMove
        AddHandler canvasDD.MouseMove, AddressOf canvasDD_MouseMove
        AddHandler canvasDD.MouseLeftButtonUp, AddressOf canvasDD_MouseLeftButtonUp
        AddHandler canvasDD.MouseLeave, AddressOf canvasDD_MouseLeave
    End Sub

    Private Sub numberChildren()
        'Purpose:
        '       Numbers all children dragPanel controls depending on their order in the children collection
        'Inputs:
        '       None
        'Returns:
        '       None

        Dim p As Integer
        ' Indexes are 1-based (collection slot + 1). Every layout formula and SwapChildren
        ' subtract 1 to get back to the slot.
        For p = 0 To canvasDD.Children.Count - 1
            If TypeOf canvasDD.Children.Item(p) Is dragPanelHoriz Then
                ' A child that is not a dragPanelHoriz is skipped but still uses up a number.
                AttachedProperties.SetPositionIndex(canvasDD.Children(p), p + 1)
            End If
        Next
    End Sub

    Private Sub positionChildren(Optional ByRef PositionChild As dragPanelHoriz = Nothing, Optional NoAnimation As Boolean = False)
        'Purpose:
        '       To position all children dragPanel controls
        'Inputs:
        '       None
        'Returns:
        '       None

        Dim d As TimeSpan = TimeSpan.FromSeconds(0.3)
        ' With no children, the canvas falls back to the 150 minimum set in the XAML.
        If canvasDD.Children.Count > 0 Then
            'dragPanelHoriz height is fixed
            Dim Height As Double = CType(canvasDD.Children.Item(0), dragPanelHoriz).Height

            ' There are n panels and n + 1 gaps, because there is a gap above the first panel and
            ' below the last. Example: 10 panels of height 24 give 240 + 44 = 284.
            Dim TotalHeight As Double = Height * canvasDD.Children.Count + SPACE_HEIGHT * (canvasDD.Children.Count + 1)
            ' The 150 minimum matches the XAML height, so a short list never shrinks the scroll
            ' area below it.
            If TotalHeight < 150 Then TotalHeight = 150
            canvasDD.Height = TotalHeight

            Dim TopPosition As Double = 0
            Dim p As Integer = -1
            ' Every child must be a dragPanelHoriz, or this loop's cast throws.
            For Each dpChild As dragPanelHoriz In canvasDD.Children
                ' The panel being dragged follows the mouse, so it is left where it is.
                If dpChild IsNot GetSelectedChild(canvasDD) Then
                    p = AttachedProperties.GetPositionIndex(dpChild)
                    ' Example: height 24, index 3 gives 24 * 2 + 4 * 3 = 60.
                    TopPosition = (Height * (p - 1)) + (SPACE_HEIGHT * p)
                    ' Centres the given panel in the viewport.
                    If dpChild Is PositionChild Then svCanvas.ScrollToVerticalOffset(TopPosition - svCanvas.ActualHeight / 2)
                    ' Stores the slot so a later mouse-down can start the drag from it.
                    SetDesiredPosition(dpChild, New Point(5, TopPosition))
                    If NoAnimation = True Then
                        Canvas.SetLeft(dpChild, 5)
                        Canvas.SetTop(dpChild, TopPosition)
                    Else
                        Dim animTipLeft As New DoubleAnimation(5, d)
                        Dim animTipTop As New DoubleAnimation(TopPosition, d)
                        dpChild.BeginAnimation(Canvas.LeftProperty, animTipLeft)
                        dpChild.BeginAnimation(Canvas.TopProperty, animTipTop)
                    End If
                End If
            Next
        Else
            canvasDD.Height = 150
        End If
    End Sub

    ''' <summary>
    ''' Only the child itself and the children after it are moved, because inserting a panel shifts
    ''' only later panels down.
    ''' </summary>
    Private Sub positionChild(ByRef PositionChild As dragPanelHoriz, Optional NoAnimation As Boolean = False, Optional ScrollIntoView As Boolean = False)
        'Purpose:
        '       To position a single child dragPanel controls
        'Inputs:
        '       PositionChild: The dragPanel control that is to be positioned
        'Returns:
        '       None

        Dim d As TimeSpan = TimeSpan.FromSeconds(0.3)

        'dragPanelHoriz height is fixed
        Dim Height As Double = CType(canvasDD.Children.Item(0), dragPanelHoriz).Height

        Dim TotalHeight As Double = Height * canvasDD.Children.Count + SPACE_HEIGHT * (canvasDD.Children.Count + 1)
        If TotalHeight < 150 Then TotalHeight = 150

        canvasDD.Height = TotalHeight

        Dim TopPosition As Double = 0
        Dim p As Integer = -1
        p = AttachedProperties.GetPositionIndex(PositionChild)

        ' A panel added at the end leaves every other panel in place, so only it is moved.
        If p = canvasDD.Children.Count Then
            'Child that is being moved is positioned last
            TopPosition = (Height * (p - 1)) + (SPACE_HEIGHT * p)
            If ScrollIntoView Then svCanvas.ScrollToVerticalOffset(TopPosition - svCanvas.ActualHeight / 2)
            SetDesiredPosition(PositionChild, New Point(5, TopPosition))
            If NoAnimation = True Then
                Canvas.SetLeft(PositionChild, 5)
                Canvas.SetTop(PositionChild, TopPosition)
            Else
                Dim animTipLeft As New DoubleAnimation(5, d)
                Dim animTipTop As New DoubleAnimation(TopPosition, d)
                PositionChild.BeginAnimation(Canvas.LeftProperty, animTipLeft)
                PositionChild.BeginAnimation(Canvas.TopProperty, animTipTop)
            End If
        Else
            'Child that is being moved is not positioned last
            Dim j As Integer
            ' Runs to Count inclusive because indexes are 1-based. Children(j - 1) is slot j.
            For j = p To canvasDD.Children.Count
                TopPosition = (Height * (j - 1)) + (SPACE_HEIGHT * j)
                Dim Child As dragPanelHoriz = CType(canvasDD.Children(j - 1), dragPanelHoriz)
                If ScrollIntoView AndAlso Child Is PositionChild Then svCanvas.ScrollToVerticalOffset(TopPosition - svCanvas.ActualHeight / 2)
                SetDesiredPosition(Child, New Point(5, TopPosition))
                If NoAnimation = True Then
                    Canvas.SetLeft(Child, 5)
                    Canvas.SetTop(Child, TopPosition)
                Else
                    Dim animTipLeft As New DoubleAnimation(5, d)
                    Dim animTipTop As New DoubleAnimation(TopPosition, d)
                    Child.BeginAnimation(Canvas.LeftProperty, animTipLeft)
                    Child.BeginAnimation(Canvas.TopProperty, animTipTop)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' StartIndex may be greater than EndIndex. The step then counts down, so either drag direction
    ''' works.
    ''' </summary>
    Private Sub positionChildren(StartIndex As Integer, EndIndex As Integer)
        'Purpose:
        '       Positions multiple children panels
        'Inputs:
        '       StartIndex: The starting index of the child panel to be positioned
        '       EndIndex:   The end index of the child panel to be positioned
        'Returns:
        '       None

        Dim d As TimeSpan = TimeSpan.FromSeconds(0.3)

        'dragPanelHoriz height is fixed
        Dim Height As Double = CType(canvasDD.Children.Item(0), dragPanelHoriz).Height

        Dim TopPosition As Double = 0
        Dim j As Integer
        Dim IncrementBy As Integer = 1
        If EndIndex < StartIndex Then IncrementBy = -1
        For j = StartIndex To EndIndex Step IncrementBy
            TopPosition = (Height * (j - 1)) + (SPACE_HEIGHT * j)
            Dim Child As dragPanelHoriz = CType(canvasDD.Children(j - 1), dragPanelHoriz)
            If Child IsNot GetSelectedChild(canvasDD) Then
                SetDesiredPosition(Child, New Point(5, TopPosition))
                Dim animTipLeft As New DoubleAnimation(5, d)
                Dim animTipTop As New DoubleAnimation(TopPosition, d)
                Child.BeginAnimation(Canvas.LeftProperty, animTipLeft)
                Child.BeginAnimation(Canvas.TopProperty, animTipTop)
            End If
        Next
    End Sub

    Private Sub dpChild_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        'Purpose:
        '       To handle mouse left click down events of the dragPanel controls
        'Inputs:
        '       sender: The dragPanel control that was clicked
        '       e:      MouseButtonEventArgs
        'Returns:
        '       None

        Dim dpSender As dragPanelHoriz = sender

        ' A click toggles the highlight. Clicking the highlighted panel again removes it, and
        ' clicking another panel moves the highlight.
        If GetSpecialSelectedChild(canvasDD) Is Nothing Then
            'No current child is selected, then select child
            dpSender.PanelSelected = True
            SetSpecialSelectedChild(canvasDD, dpSender)
        ElseIf GetSpecialSelectedChild(canvasDD) Is dpSender Then
            'If the child selected is already selected then clear selection
            ClearSpecialSelection()
        Else
            'There is a current child selected and it is different than the child selected now, then clear selection and select child
            ClearSpecialSelection()
            dpSender.PanelSelected = True
            SetSpecialSelectedChild(canvasDD, dpSender)
        End If

        ' Restarts the panel from its stored slot so a drag begun during an animation does not
        ' jump.
        Dim currentPosition As Point = GetDesiredPosition(dpSender)
        ' The grab point inside the panel, so the panel keeps the same spot under the cursor while
        ' dragged.
        SetMouseOffset(dpSender, e.MouseDevice.GetPosition(dpSender))
        Canvas.SetLeft(dpSender, currentPosition.X)
        Canvas.SetTop(dpSender, currentPosition.Y)
        Panel.SetZIndex(dpSender, 1)
        ' Lets the mouse reach the panels underneath, so their MouseEnter drives the reordering.
        dpSender.IsHitTestVisible = False
        SetSelectedChild(canvasDD, sender)
        ' SubTree capture keeps mouse moves and the button release going to the canvas, even when
        ' the cursor leaves the panel.
        Mouse.Capture(canvasDD, CaptureMode.SubTree)

        ' An animation overrides locally set values. Clearing it lets the SetLeft/SetTop calls
        ' from the mouse move take effect.
        dpSender.BeginAnimation(Canvas.LeftProperty, Nothing)
        dpSender.BeginAnimation(Canvas.TopProperty, Nothing)

    End Sub

    Private Sub dpChild_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)
        'Purpose:
        '       Handles mouse entering another child panel
        'Inputs:
        '       sender: Panel which has been entered
        '       e:      MouseEventArgs
        'Returns:
        '       None

        If GetSelectedChild(canvasDD) IsNot Nothing Then
            Dim dpSelected As dragPanelHoriz = CType(GetSelectedChild(canvasDD), dragPanelHoriz)
            Dim dpSender As dragPanelHoriz = CType(sender, dragPanelHoriz)

            If dpSender IsNot dpSelected Then
                Dim selectedIndex As Integer = AttachedProperties.GetPositionIndex(dpSelected)
                Dim enteredIndex As Integer = AttachedProperties.GetPositionIndex(dpSender)
                If selectedIndex < enteredIndex Then
                    Dim Child1 As UIElement
                    Dim Child2 As UIElement
                    Dim j As Integer
                    ' Walks the dragged panel down one neighbour at a time. Example: selected 2,
                    ' entered 5 swaps 2-3, 3-4 and 4-5, leaving it at 5.
                    For j = selectedIndex To enteredIndex - 1
                        Child1 = canvasDD.Children(j - 1)
                        Child2 = canvasDD.Children(j)
                        SwapChildren(Child1, Child2, j, j + 1)
                    Next
                Else
                    Dim Child1 As UIElement
                    Dim Child2 As UIElement
                    Dim j As Integer
                    ' Walks the dragged panel up one neighbour at a time, the mirror of the loop
                    ' above.
                    For j = selectedIndex To enteredIndex + 1 Step -1
                        Child1 = canvasDD.Children(j - 1)
                        Child2 = canvasDD.Children(j - 2)
                        SwapChildren(Child1, Child2, j, j - 1)
                    Next
                End If
                ' The dragged panel is skipped, so only the panels it passed are animated to their
                ' new slots.
                positionChildren(selectedIndex, enteredIndex)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Callers pass only neighbouring children, and the remove/insert order below depends on that.
    ''' Indexes are 1-based.
    ''' </summary>
    Private Sub SwapChildren(ByRef child1 As UIElement, ByRef child2 As UIElement, ByVal child1Index As Integer, ByVal child2Index As Integer)
        'Purpose:
        '       Swap the position of 2 child panels. This also swaps their postion index values
        'Inputs:
        '       child1:     First child in collection
        '       child2:     Second child in collection
        '       child1Index: The position index of the first child
        '       child2Index: The position index of the second child
        'Returns:
        '       None

        'Remove and insert the elements at their new positions
        canvasDD.Children.Remove(child1)
        canvasDD.Children.Insert(child2Index - 1, child1)
        canvasDD.Children.Remove(child2)
        canvasDD.Children.Insert(child1Index - 1, child2)

        'Reset the postion index values
        AttachedProperties.SetPositionIndex(child1, child2Index)
        AttachedProperties.SetPositionIndex(child2, child1Index)
    End Sub

    Private Sub dpChild_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        'Purpose:
        '       To remove child from panel on mouse right down
        'Inputs:
        '       sender: The dragPanel to remove
        '       e:      MouseButtonEventArgs
        'Returns:
        '       None

        Dim dpSender As dragPanelHoriz = CType(sender, dragPanelHoriz)

        ' The highlight is cleared first so no reference to the removed panel is kept.
        If GetSpecialSelectedChild(canvasDD) Is dpSender Then ClearSpecialSelection()
        canvasDD.Children.Remove(dpSender)

        RaiseEvent PanelRemoved(dpSender)
        dpSender = Nothing

        ' Renumbering must come before positioning, because the layout reads the index.
        numberChildren()
        ' A typed Nothing picks the element overload and scrolls no panel into view.
        Dim dpNothing As dragPanelHoriz = Nothing
        positionChildren(dpNothing)
    End Sub

    Private Sub canvasDD_MouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        'Purpose:
        '       Handles the mouse left button up when child is being dragged
        'Inputs:
        '       sender: The parent canvas control
        '       e:      MouseButtonEventArgs
        'Returns:
        '       None

        If GetSelectedChild(canvasDD) IsNot Nothing Then
            Dim dpSelected As dragPanelHoriz = CType(GetSelectedChild(canvasDD), dragPanelHoriz)
            Panel.SetZIndex(dpSelected, 0)
            dpSelected.IsHitTestVisible = True
            ' Must be cleared before positioning, because positionChildren skips the selected
            ' child.
            SetSelectedChild(canvasDD, Nothing)
            canvasDD.ReleaseMouseCapture()
            ' Animates the dropped panel from where it was let go into its own slot.
            positionChildren(GetPositionIndex(dpSelected), GetPositionIndex(dpSelected))
        End If
    End Sub

    Private Sub canvasDD_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs)
        'Purpose:
        '       To handle the moving of a child panel within the collection
        'Inputs:
        '       sender: The parent canvas control
        '       e:      MouseEventArgs
        'Returns:
        '       None

        Try
            If GetSelectedChild(canvasDD) IsNot Nothing Then
                Dim dpSelected As dragPanelHoriz = CType(GetSelectedChild(canvasDD), dragPanelHoriz)

                Dim currentMouseOffset As Point = GetMouseOffset(dpSelected)
                Dim currentMousePos As Point = e.MouseDevice.GetPosition(canvasDD)
                Dim currentMousePosOnPanel As Point = e.MouseDevice.GetPosition(dpSelected)
                Dim xposi As Double = Math.Abs(currentMouseOffset.X - currentMousePosOnPanel.X)
                Dim yposi As Double = Math.Abs(currentMouseOffset.Y - currentMousePosOnPanel.Y)
                ' Movement of under 2 pixels counts as a click. A real drag drops the highlight.
                If xposi >= 2 Or yposi >= 2 Then
                    ClearSpecialSelection()
                    Dim Top As Double = currentMousePos.Y - currentMouseOffset.Y
                    Dim Left As Double = currentMousePos.X - currentMouseOffset.X
                    ' A move that would push the panel past the left or right edge is ignored, not
                    ' clamped. Top is not limited.
                    If Left >= 0 And Left <= canvasDD.ActualWidth - dpSelected.ActualWidth Then Canvas.SetLeft(dpSelected, Left)
                    Canvas.SetTop(dpSelected, Top)
                End If
            End If
        Catch ex As Exception
            modCommon.AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the canvas drops the panel as if the button were released. The handler does not use
    ''' its event argument.
    ''' </summary>
    Private Sub canvasDD_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs)
        'Purpose:
        '       Handles mouse leaving the parent canvas when a child is being dragged
        'Inputs:
        '       sender: The parent canvas control
        '       e:      MouseEventArgs
        'Returns:
        '       None

        canvasDD_MouseLeftButtonUp(sender, Nothing)
    End Sub

    Private Sub svCanvas_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs)
        'Purpose:
        '       To handle upward and downward scrolling when child is being dragged
        'Inputs:
        '       sender: The scrollviewer control
        '       e:      MouseEventArgs
        'Returns:
        '       None

        If GetSelectedChild(canvasDD) IsNot Nothing Then
            Dim currentMousePosOnCanvas As Point = e.MouseDevice.GetPosition(svCanvas)

            'Scroll the visible viewport when selected control is moved to the top or bottom
            If currentMousePosOnCanvas.Y < 20 AndAlso svCanvas.VerticalOffset > 0 Then
                svCanvas.ScrollToVerticalOffset(svCanvas.VerticalOffset - IIf(currentMousePosOnCanvas.Y < 10, 6, 2))
            End If
            ' The same rule applies at the bottom edge, stopping at ScrollableHeight.
            If currentMousePosOnCanvas.Y > svCanvas.ActualHeight - 20 AndAlso svCanvas.VerticalOffset < svCanvas.ScrollableHeight Then
                svCanvas.ScrollToVerticalOffset(svCanvas.VerticalOffset + IIf(currentMousePosOnCanvas.Y > svCanvas.ActualHeight - 10, 6, 2))
            End If

        End If
    End Sub

    Private Sub ClearSpecialSelection()
        'Purpose:
        '       To clear special selection of child
        'Inputs:
        '       None
        'Returns:
        '       None

        Dim dpSelected As dragPanelHoriz = CType(GetSpecialSelectedChild(canvasDD), dragPanelHoriz)
        If dpSelected IsNot Nothing Then
            dpSelected.PanelSelected = False
            SetSpecialSelectedChild(canvasDD, Nothing)
        End If
    End Sub

    Public Sub AddDragPanel(ByVal Name As String, ByVal Text As String, ByVal Tooltip As String, _
                            ByVal Tag As String, ByRef BackgroundBrush As Brush, ByRef TextBrush As Brush, _
                            ByVal RawData As String, Optional NoAnimation As Boolean = False, Optional BorderBrush As Brush = Nothing)
        'Purpose:
        '       To add a new dragPanel control to the panel
        'Inputs:
        '       Name:               Name of the dragPanel
        '       Text:               WPF only but contains Report ID and Page in EvdaviaxxData
        '       Tooltip:            To show tooltip if any
        '       Tag:                Tag to save control properties
        '       BackgroundBrush:    Background colour of dragPanel
        '       TextBrush:          Font color of text on dragPanel
        '       RawData:            Metro only. Used to track and remove. Contains name of item to retrieve list of subtracks etc for
        '       NoAnimation:        When parent window is switched from metro to wpf mode and vice versa no animation is used
        '       BorderBrush:        WPF only. Border colour for dragPanel
        'Returns:
        '       None

        Dim dp As New dragPanelHoriz
        dp.Name = Name
        dp.Text = Text
        dp.RawData = RawData
        If Me.MetroMode = True Then
            dp.MetroMode = True
            dp.Width = 115
            dp.Height = 30
            If BorderBrush Is Nothing Then
                dp.BorderBrush = New SolidColorBrush(Colors.Gray)
            Else
                dp.BorderBrush = BorderBrush
            End If
        Else
            dp.MetroMode = False
            dp.Width = 115
            dp.Height = 24
            If BorderBrush Is Nothing Then
                dp.BorderBrush = New SolidColorBrush(Colors.Gray)
            Else
                dp.BorderBrush = BorderBrush
            End If
        End If
        dp.ToolTip = Tooltip
        dp.Tag = Tag
        dp.BackgroundColor = BackgroundBrush
        dp.TextColor = TextBrush
        Canvas.SetLeft(dp, 100)
        ' Starts 120 above the visible top, so the new panel slides in from above when animated.
        Canvas.SetTop(dp, svCanvas.VerticalOffset - 120)
        Panel.SetZIndex(dp, 0)
        AddHandler dp.MouseLeftButtonDown, AddressOf dpChild_MouseLeftButtonDown
        AddHandler dp.MouseEnter, AddressOf dpChild_MouseEnter
        AddHandler dp.MouseRightButtonDown, AddressOf dpChild_MouseRightButtonDown

        'Look for existing selected child
        Dim dpSelected As dragPanelHoriz = CType(GetSpecialSelectedChild(canvasDD), dragPanelHoriz)

        'If there is a child selected, then insert the new child just before the selected child
        If dpSelected IsNot Nothing Then
            ' Index - 1 is the highlighted panel's slot. Inserting there pushes the highlighted
            ' panel down by one.
            canvasDD.Children.Insert(AttachedProperties.GetPositionIndex(dpSelected) - 1, dp)
        Else
            canvasDD.Children.Add(dp)
        End If

        ' Numbering must come before positionChild, which reads the new panel's index.
        numberChildren()

        ' Scrolls so the new panel is visible.
        positionChild(dp, NoAnimation, True)
    End Sub

    Public Sub RemovePanel(ByRef button As ToggleButton)
        'Purpose:
        '       To remove a panel based on the toggle button id's raw data
        'Inputs:
        '       button: Toggle button to identify orginal text data
        'Returns:
        '       None

        Dim RawData As String = ToggleButtonExtra.GetContentTwo(button)
        Dim Panel As dragPanelHoriz
        ' Every child must be a dragPanelHoriz for this cast.
        For Each Panel In canvasDD.Children
            If Panel.RawData = RawData Then
                If GetSpecialSelectedChild(canvasDD) Is Panel Then ClearSpecialSelection()
                ' Only the first match is removed.
                canvasDD.Children.Remove(Panel)
                ' Leaving at once is required: removing from the collection during For Each would
                ' throw on the next step.
                Exit For
            End If
        Next

        ' Renumbering and layout run even when nothing matched.
        numberChildren()
        Dim dpNothing As dragPanelHoriz = Nothing
        positionChildren(dpNothing)
    End Sub

    Public Sub RemovePanel(ByVal Name As String)
        'Purpose:
        '       To remove a panel based on it's name
        'Inputs:
        '       Name:   Name of panel
        'Returns:
        '       None

        Dim Panel As dragPanelHoriz
        ' Every child must be a dragPanelHoriz. Only the first panel with this name is removed.
        For Each Panel In canvasDD.Children
            If Panel.Name = Name Then
                If GetSpecialSelectedChild(canvasDD) Is Panel Then ClearSpecialSelection()
                canvasDD.Children.Remove(Panel)
                ' Leaving at once avoids iterating a collection that has just changed.
                Exit For
            End If
        Next

        numberChildren()
        Dim dpNothing As dragPanelHoriz = Nothing
        positionChildren(dpNothing)
    End Sub

    Public Sub ClearChildren()
        'Purpose:
        '       To clear all children panels
        'Inputs:
        '       None
        'Returns:
        '       None

        ClearSpecialSelection()
        ' Raised before Clear, so handlers still see the panels.
        RaiseEvent RemoveAllPanels()
        canvasDD.Children.Clear()
        Dim dpNothing As dragPanelHoriz = Nothing
        ' With no children this resets the canvas height to 150.
        positionChildren(dpNothing)
    End Sub

    ''' <summary>
    ''' Adding or removing here does not number, lay out or wire up the panels.
    ''' </summary>
    Public ReadOnly Property Children() As UIElementCollection
        Get
            Return canvasDD.Children
        End Get
    End Property

    ''' <summary>
    ''' Only the scroll viewer changes. Existing panels keep their mode.
    ''' </summary>
    Public Sub SetScrollViewerTemplate(ByRef ScrollTemplate As ControlTemplate)
        'Purpose:
        '       Sets the template of the scroll viewer (used when changing from metro to wpf mode)
        'Inputs:
        '       ScrollTemplate: The template to set the scrollviewer to
        'Returns:
        '       None

        svCanvas.Template = ScrollTemplate
    End Sub
End Class
